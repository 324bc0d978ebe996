Imports System.Data
Imports System.IO
Imports System.Text
Imports System.Web
Imports DocumentManagementService
Imports System.Data.SqlClient

Partial Class UploadImage
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return HttpContext.Current.Profile
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(HttpContext.Current.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
        Catch ex As Exception
            ExceptionHandler(ex, New StackTrace().GetFrame(0).GetMethod.Name)
        End Try
    End Sub

    Protected Sub btn_upload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_upload.Click
        'Set up the objects of web service 
        Dim service As New DocumentManagementService.DocumentManagementService
        ' The path lookup runs before the Try, so an exception here, including CInt on an empty
        ' hidden field, is not caught by the handler below.
        Dim dsFilePath As DataSet = service.GetDocumentPath(CInt(hdDocTypeID.Value), SessionManager.GUID)
        Dim strFileName As String

        Try
            If FileUpload1.HasFile Then
                strFileName = FileUpload1.PostedFile.FileName.ToString()
                Dim strFilePath As String
                Dim blnIsUpdate As Boolean = False


                ' The save folder is read from the third column of the first row of the first
                ' returned table; an empty result throws and ends up in the Catch.
                strFilePath = dsFilePath.Tables(0).Rows(0).Item(2)

                Dim hfc As HttpFileCollection = Request.Files
                Dim iUploadedCnt As Integer = 0
                ' Only the first file in the request collection is checked and saved, even when
                ' more were posted.
                Dim filPhoto As HttpPostedFile = hfc(0)
                ' Zero-length posts and names that fail the image-name check are skipped without a
                ' message, yet the popup is still closed below.
                If filPhoto.ContentLength > 0 AndAlso CommonFunctions.IsImageFileName(filPhoto.FileName) Then
                    ' Only the file-name part of the client path is kept, so C:\pics\a.jpg is
                    ' saved as <folder>\a.jpg, replacing any file of that name already there.
                    filPhoto.SaveAs(strFilePath.Trim + "\" + System.IO.Path.GetFileName(filPhoto.FileName))

                    ' The upload is recorded only in the session XML table built by FillGrid.
                    createTable(HdDocType.Value, FileUpload1.FileName, "Image Uploaded", CInt(HdDocReferenceID.Value))

                End If


                ' The script is written to the response so the browser closes the popup once the
                ' request finishes.
                Dim sb As New StringBuilder
                sb.Append("<script type=""text/javascript"">")
                sb.Append(" window.close(); ")
                sb.Append("</script>")
                Response.Write(sb.ToString.Trim)
            End If

        Catch ex As Exception
            ' The session user and project are added to the error report so the failure can be
            ' traced.
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            strAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' The error text from the popup error service is shown in the label; if that call fails, the
    ''' raw exception text is written to the response instead.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblErrorMessage.Visible = True
            lblErrorMessage.InnerText = Services.ErrorHandlingServiceForPopup(ex, strAdditionalInfo)
        Catch ex2 As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + ex2.ToString)
        End Try
    End Sub

#Region "Document Library"



    ''' <summary>
    ''' Builds an empty table with four typed columns; it shares its name with the four-argument
    ''' overload below, which works on the session XML instead.
    ''' </summary>
    Function createTable() As DataTable
        'This code section create the datatable object which is used for storing.
        Dim objDt1 As New DataTable
        Dim objDc As DataColumn

        objDc = New DataColumn
        objDc.DataType = GetType(System.Int32)
        objDc.ColumnName = "Srno"
        objDt1.Columns.Add(objDc)

        objDc = New DataColumn
        objDc.DataType = GetType(System.String)
        objDc.ColumnName = "FilePath"
        objDt1.Columns.Add(objDc)

        objDc = New DataColumn
        objDc.DataType = GetType(System.String)
        objDc.ColumnName = "FileName"
        objDt1.Columns.Add(objDc)

        objDc = New DataColumn
        objDc.DataType = GetType(System.Int32)
        objDc.ColumnName = "filesize"
        objDt1.Columns.Add(objDc)

        Return (objDt1)
    End Function

    '########################################################################
    '----All of the actual data storage work is done here
    Private Sub MakeXML(ByVal dt As DataTable)
        ' The table is serialized without an inline schema, so later reads infer the columns from
        ' the XML elements.
        Dim strWriter As New StringWriter
        dt.WriteXml(strWriter, True)
        ' The session key ImageXMLTable is the state that FillGrid, createTable and bindGrid share
        ' across requests.
        Session("ImageXMLTable") = strWriter.ToString

    End Sub

    Private Sub bindGrid()
        Dim DS As New DataSet
        Dim DT As New DataTable
        ' The stored XML is parsed into a new DataSet on every request, and the result is not kept
        ' after the method ends.
        Dim XMLstream As New StringReader(Session("ImageXMLTable"))
        DS.ReadXml(XMLstream)

    End Sub


    Private Sub FillGrid()
        Dim objDs As New DataSet
        Dim objDt As DataTable
        Dim intDocRef As Int32 = CInt(HdDocReferenceID.Value)
        Dim strDocType As String = HdDocType.Value
        Dim service As DocumentManagementService.DocumentManagementService
        objDt = New DataTable
        Dim dr As DataRow
        ' The flag is reset before the fetch, so it is 1 only when the placeholder row below is
        ' added.
        hdIsFirstRecord.Value = CStr(0)

        service = New DocumentManagementService.DocumentManagementService
        objDt = service.GetDocumentDetails(strDocType, intDocRef, SessionManager.GUID).Tables(0)

        ' With no existing documents, a placeholder row with Doc_Id -1 is added so the XML keeps a
        ' row the table can be read back from, and the flag tells createTable to drop it.
        If objDt.Rows.Count = 0 Then
            hdIsFirstRecord.Value = CStr(1)
            dr = objDt.NewRow()
            dr.Item("Doc_Id") = -1
            dr.Item("Doc_Type") = ""
            dr.Item("Location") = ""
            dr.Item("Remark") = ""
            objDt.Rows.Add(dr)

        End If

        MakeXML(objDt)

    End Sub


    Private Sub createTable(ByVal strDocType As String, ByVal strFileName As String, ByVal strRemark As String, ByVal intDocRef As Int32)
        Dim objDt As New DataTable
        Dim objDs As DataSet
        objDs = New DataSet
        ' The table is rebuilt from the session XML that FillGrid wrote.
        Dim XMLstream As New StringReader(Session("ImageXMLTable"))
        objDs.ReadXml(XMLstream)

        objDt = objDs.Tables(0)

        ' The placeholder is removed only when FillGrid flagged it; AcceptChanges commits the
        ' removal so the row count below reflects it.
        If hdIsFirstRecord.Value = 1 Then
            objDt.Rows.RemoveAt(0)
            hdIsFirstRecord.Value = CStr(0)
            objDt.AcceptChanges()
        End If

        ' A row is added only when the table is empty, so after the placeholder is removed the
        ' upload becomes the single row, while with existing documents no row is added.
        If objDt.Rows.Count < 1 Then
            Dim dr As DataRow
            dr = objDt.NewRow()
            dr.Item("Doc_Id") = 0
            dr.Item("Doc_Type") = strDocType
            dr.Item("Location") = strFileName
            dr.Item("Remark") = strRemark
            objDt.Rows.Add(dr)
        End If

        MakeXML(objDt)


    End Sub

#End Region

    Protected Overrides Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)

        Dim objDs As New DataSet
        Dim objDt As New DataTable

        Try
            ' The hidden fields are only set when the query string has more than one key, and each
            ' keeps its earlier value when its key is missing or empty.
            If Request.QueryString.Count > 1 Then

                If Request.QueryString("DocRefID") <> "" Then
                    HdDocReferenceID.Value = Request.QueryString("DocRefID")
                End If


                If Request.QueryString("DocType") <> "" Then
                    HdDocType.Value = Request.QueryString("DocType")
                End If

                If Request.QueryString("DocTypeId") <> "" Then
                    hdDocTypeID.Value = Request.QueryString("DocTypeId")
                End If


            End If

            ' On the first load the session table is cleared and rebuilt from the service;
            ' postbacks reuse the XML already held in session.
            If Not IsPostBack Then
                Session("ImageXMLTable") = Nothing

                FillGrid()

            End If
            ' This runs on every request, after FillGrid on the first load.
            bindGrid()


        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            strAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

End Class
