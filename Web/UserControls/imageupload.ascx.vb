Imports System
Imports System.data
Imports System.web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Reflection
Imports System.Diagnostics
Imports System.Xml.XPath

Partial Class UserControls_ImageUpload
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' The Try is empty, so the Catch never runs; its pattern passes the current method's name as
    ''' the extra error detail.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        Try
        Catch ex As Exception
            ExceptionHandler(ex, New StackTrace().GetFrame(0).GetMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after Page_Load has rebuilt the session table, so the row that createTable adds builds
    ''' on this request's fresh copy.
    ''' </summary>
    Protected Sub btn_upload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_upload.Click
        Dim objDocService As New DocumentManagementService.DocumentManagementService
        ' This service call sits before the Try, so an exception it throws is not handled by this
        ' method's Catch.
        Dim ds As DataSet = objDocService.GetDocumentPath(DocTypeID, SessionManager.GUID)
        Dim filename As String

        Try
            If FileUpload1.HasFile Then
                filename = FileUpload1.PostedFile.FileName.ToString
                Dim IsSaved As Boolean = False
                ' The target folder is read from the third column of the first row of the first
                ' returned table; an empty result raises an exception that the Catch handles.
                Dim filepath As String = ds.Tables(0).Rows(0).Item(2)
                Dim i As Integer
                Dim files As HttpFileCollection = Request.Files
                i = 0
                ' Only the first posted file is processed, whatever the number of files in the
                ' request.
                Dim file As HttpPostedFile = files(0)

                ' A file is saved only if it has content and CommonFunctions.IsImageFileName
                ' accepts its name; Path.GetFileName drops any client-side folder part before the
                ' name is joined to the server folder.
                If file.ContentLength > 0 AndAlso CommonFunctions.IsImageFileName(file.FileName) Then
                    file.SaveAs(filepath.Trim + "\" + System.IO.Path.GetFileName(file.FileName))
                    ' Records the upload in the session XML table; this needs the XML that
                    ' FillGrid stored during Page_Load.
                    createTable(DocType, FileUpload1.FileName, "Image Uploaded", DocReferenceID)

                End If
                ' Clearing DocType in ViewState makes Page_Load skip the session reset and reload
                ' on later postbacks.
                DocType = Nothing
                divimageUpload.Visible = False
            Else
            End If
            ' BubbleClick is raised whether or not a file was posted or saved, but not when an
            ' exception was caught.
            OnBubbleClick(e)
        Catch ex As Exception
            ' User and project names from the session go along with the exception as context.
            Dim strLoginDetail As New System.Text.StringBuilder
            strLoginDetail.Append("User=" & Session("username"))
            strLoginDetail.Append("; CurrentProject=" & Session("CurrentProject"))

            ExceptionHandler(ex, strLoginDetail.ToString)
        End Try


    End Sub


    ''' <summary>
    ''' Shows the message from Services.ErrorHandlingServiceForPopup in the label; if that fails,
    ''' the second error is written straight into the response.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As System.Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblErrorMessage.Visible = True
            lblErrorMessage.InnerText = Services.ErrorHandlingServiceForPopup(ex, strAdditionalInfo)


        Catch ex1 As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & ex1.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Builds an empty four-column table (Srno and filesize as Integer, FilePath and FileName as
    ''' String) and adds no rows.
    ''' </summary>
    Public Function createTable() As DataTable


        Dim table As New DataTable
        Dim column As DataColumn


        ' Create new DataColumn, set DataType, 
        ' ColumnName and add to DataTable.    
        column = New DataColumn()
        column.DataType = GetType(Integer)
        column.ColumnName = "Srno"

        ' Add the Column to the DataColumnCollection.
        table.Columns.Add(column)


        ' Create second column.
        column = New DataColumn()
        column.DataType = GetType(String)
        column.ColumnName = "FilePath"
        table.Columns.Add(column)


        ' Create third column.
        column = New DataColumn()
        column.DataType = GetType(String)
        column.ColumnName = "FileName"
        table.Columns.Add(column)


        ' Create fourth column.
        column = New DataColumn()
        column.DataType = GetType(Integer)
        column.ColumnName = "filesize"
        table.Columns.Add(column)

        Return table

    End Function

    Private Sub MakeXML(ByVal dt As DataTable)
        Dim sw As New StringWriter()
        ' The True argument writes the table's hierarchy, not its schema, so ReadXml infers the
        ' columns again when it reads the string back.
        dt.WriteXml(sw, True)
        Session("ImageXMLTable") = sw.ToString()
    End Sub
    ''' <summary>
    ''' Parses the session XML into a local DataSet that is discarded when the method returns.
    ''' </summary>
    Private Sub bindGrid()
        Dim ds As New DataSet()
        Dim table As New DataTable

        If Session("ImageXMLTable") IsNot Nothing Then
            Dim sr As New StringReader(CType(Session("ImageXMLTable"), String))
            ds.ReadXml(sr)
        End If

    End Sub

    ''' <summary>
    ''' Loads existing documents for DocType and DocReferenceID and stores them as session XML; the
    ''' hidden field marks whether the stored table holds only a placeholder.
    ''' </summary>
    Private Sub FillGrid()
        Dim ds As New DataSet()
        Dim DocRefID As Integer
        Dim DocTypeReference As String

        DocRefID = DocReferenceID
        DocTypeReference = DocType
        Dim table As New DataTable
        hdIsFirstRecord.Value = 0
        If DocTypeReference IsNot Nothing Then

            Dim objDocumentService As New DocumentManagementService.DocumentManagementService()
            table = objDocumentService.GetDocumentDetails(DocTypeReference, DocRefID, SessionManager.GUID).Tables(0)

            ' With no documents, a placeholder row with Doc_Id -1 is added and the hidden field
            ' set to 1, so createTable can remove it later.
            If table.Rows.Count = 0 Then
                hdIsFirstRecord.Value = 1
                Dim dRow As DataRow
                dRow = table.NewRow()
                dRow.Item("Doc_Id") = -1
                dRow.Item("Doc_Type") = ""
                dRow.Item("Location") = ""
                dRow.Item("Remark") = ""
                table.Rows.Add(dRow)
            End If
            MakeXML(table)
        End If
    End Sub
    ''' <summary>
    ''' Example: with no documents stored, the placeholder is removed, the count drops to 0, and one
    ''' row with Doc_Id 0 is added; with two existing rows, the flag is 0, the count stays 2, and
    ''' nothing is added.
    ''' </summary>
    Private Sub createTable(strDocType As String, strFileName As String, strRemark As String, intDocRef As Integer)

        Dim ds As New DataSet()
        Dim table As New DataTable()

        Dim sr As New StringReader(CType(Session("ImageXMLTable"), String))
        ds.ReadXml(sr)
        table = ds.Tables(0)

        If hdIsFirstRecord.Value = 1 Then
            table.Rows.RemoveAt(0)
            hdIsFirstRecord.Value = 0
            table.AcceptChanges()
        End If
        If table.Rows.Count < 1 Then
            Dim dRow As DataRow
            dRow = table.NewRow()
            dRow.Item("Doc_Id") = 0
            dRow.Item("Doc_Type") = strDocType
            dRow.Item("Location") = strFileName
            dRow.Item("Remark") = strRemark
            table.Rows.Add(dRow)
        End If
        MakeXML(table)
    End Sub

    ''' <summary>
    ''' DocReferenceID, DocType and DocTypeID live in ViewState so they survive postbacks; unset
    ''' integer keys read back as 0 and an unset DocType as Nothing.
    ''' </summary>
    Property DocReferenceID() As Integer
        Set(ByVal value As Integer)
            ViewState("DocReferenceID") = value
        End Set
        Get


            Return CInt(ViewState("DocReferenceID"))
        End Get
    End Property

    Property DocType() As String
        Set(ByVal value As String)
            ViewState("DocType") = value
        End Set
        Get

            Return CStr(ViewState("DocType"))
        End Get
    End Property

    Property DocTypeID() As Integer
        Set(ByVal value As Integer)
            ViewState("DocTypeID") = value
        End Set
        Get

            Return CInt(ViewState("DocTypeID"))
        End Get
    End Property

    ''' <summary>
    ''' While DocType is set, every request, postbacks included, clears the session table and
    ''' rebuilds it from the service.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ds As New DataSet()
        Dim table As New DataTable
        Try
            If DocType IsNot Nothing Then
                Session("ImageXMLTable") = Nothing
                FillGrid()
                bindGrid()
            End If


        Catch ex As Exception
            Dim strLoginDetail As New System.Text.StringBuilder
            strLoginDetail.Append("User=" & Session("username"))
            strLoginDetail.Append("; CurrentProject=" & Session("CurrentProject"))

            ExceptionHandler(ex, strLoginDetail.ToString)
        End Try
    End Sub
    Protected Sub btnOk2_Click(sender As Object, e As EventArgs) Handles btnOk2.Click
        divimageUpload.Visible = False
    End Sub

    ''' <summary>
    ''' Lets the hosting page react once an upload click finishes without error.
    ''' </summary>
    Public Event BubbleClick As EventHandler

    Protected Sub OnBubbleClick(ByVal e As System.EventArgs)
        RaiseEvent BubbleClick(Me, e)
    End Sub

    Protected Overrides Sub OnInit(e As System.EventArgs)
        InitializeComponent()
        MyBase.OnInit(e)
    End Sub

    Private Sub InitializeComponent()
    End Sub

End Class
