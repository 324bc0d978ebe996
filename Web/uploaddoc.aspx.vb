Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.IO

Public Class UploadDoc
    Inherits PageBase
    Implements IRequiresSessionState

    Protected WithEvents lblSuccessMessage As HtmlGenericControl
    Protected WithEvents lblErrorMessage As HtmlGenericControl
    Protected WithEvents FileUpload1 As FileUpload
    Protected WithEvents btn_upload As Button
    Protected WithEvents txtRemark As TextBox
    Protected WithEvents RequiredFieldValidator1 As RequiredFieldValidator
    Protected WithEvents UpdatePanel1 As UpdatePanel
    Protected WithEvents UpdtProgress As UpdateProgress
    Protected WithEvents gvDocument As GridView
    ''' <summary>
    ''' Holds the upload folder read from the document service during an upload, so SaveDocument can
    ''' find the newly saved file and rename it.
    ''' </summary>
    Protected WithEvents hdFilePaths As HiddenField
    ''' <summary>
    ''' Document type name, taken from the DocType query value. It forms the middle part of stored
    ''' file names in the form reference id, underscore, type, underscore, original name.
    ''' </summary>
    Protected WithEvents HdDocType As HiddenField
    Protected WithEvents HdDocReferenceID As HiddenField
    ''' <summary>
    ''' Numeric document type id, sent to the service for both the folder lookup and the document
    ''' list.
    ''' </summary>
    Protected WithEvents hdDocTypeID As HiddenField
    ''' <summary>
    ''' Set to 1 while the grid shows only the placeholder row and reset to 0 on every parameterless
    ''' bind.
    ''' </summary>
    Protected WithEvents hdIsFirstRecord As HiddenField

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
        Catch ex As Exception
            'set exception in error handler
            ExceptionHandler(ex, (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The folder lookup must come first because SaveAs writes into it. SaveDocument then renames
    ''' that written file, so it must run after SaveAs. The grid is rebound last so the new row
    ''' appears.
    ''' </summary>
    Protected Sub btn_upload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_upload.Click

        Dim ds As DataSet
        Dim strFullFileName As String
        Dim objDocManagement As New DocumentManagementService.DocumentManagementService()
        ' The folder lookup runs even when no file was posted. It converts the type id with CInt,
        ' which throws if the hidden field is empty or not numeric.
        ds = objDocManagement.GetDocumentPath(CInt(hdDocTypeID.Value), SessionManager.GUID)

        If (FileUpload1.HasFile) Then
            Dim isExists As Boolean = False
            strFullFileName = FileUpload1.PostedFile.FileName.ToString()

            ' The folder is read from the third column of the first returned row. An empty result
            ' throws here, and this line sits outside the Try below.
            Dim strFilePath As String = CStr(ds.Tables(0).Rows(0).Item(2))
            hdFilePaths.Value = strFilePath

            Dim intI As Integer

            Dim UploadedImages As HttpFileCollection = Me.Request.Files
            intI = 0


            ' Only the first file in the request is processed, whatever the count of uploaded
            ' files.
            Dim PostedImage As HttpPostedFile = UploadedImages.Item(0)

            Try
                ' A zero-length upload ends the handler with no message.
                If PostedImage.ContentLength > 0 Then
                    'check file exist
                    If CheckFileExist(HdDocReferenceID.Value & "_" & HdDocType.Value.Trim & "_" & Path.GetFileName(PostedImage.FileName)) Then
                        ' The duplicate check uses the stored form of the name, not the name the
                        ' user picked. For example, reference 12, type Invoice and file a.pdf give
                        ' 12_Invoice_a.pdf, which matches what SaveDocument records.
                        lblErrorMessage.Visible = True
                        lblErrorMessage.InnerText = "File Already Exist"
                        Exit Sub
                    Else
                        lblErrorMessage.Visible = False
                        lblErrorMessage.InnerText = ""
                        ' Path.GetFileName reduces a client-supplied path to its bare file name.
                        ' The file is written under that name and renamed afterwards.
                        PostedImage.SaveAs(strFilePath.Trim + "\" + Path.GetFileName(PostedImage.FileName))

                        SaveDocument(FileUpload1.FileName, txtRemark.Text.Trim)

                        ' The grid is rebound for the current type and reference, so the new
                        ' document appears.
                        FillGrid(hdDocTypeID.Value, FileUpload1.FileName, txtRemark.Text, CInt(HdDocReferenceID.Value))
                    End If
                End If
            Catch ex As Exception
                Dim objUserDetail As New Text.StringBuilder
                objUserDetail.Append("User=" & Session("username"))
                ExceptionHandler(ex, objUserDetail.ToString())
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Only the rows currently bound in gvDocument are checked, using the trimmed text of each
    ''' row's lblFileName label. Neither the folder on disk nor the database is consulted.
    ''' </summary>
    Private Function CheckFileExist(ByVal strFileName As String) As Boolean
        Dim lblfileName As Label
        For Each gvrow As GridViewRow In gvDocument.Rows
            lblfileName = gvrow.FindControl("lblFileName")
            If lblfileName.Text.Trim = strFileName.Trim Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns an empty table with no rows and four columns: Srno and filesize as Int32, FilePath
    ''' and FileName as String.
    ''' </summary>
    Public Function createTable() As DataTable
        Dim dt As New DataTable()
        Dim col As DataColumn
        col = New DataColumn
        col.DataType = GetType(System.Int32)
        col.ColumnName = "Srno"
        dt.Columns.Add(col)
        col = New DataColumn
        col.DataType = GetType(System.String)
        col.ColumnName = "FilePath"
        dt.Columns.Add(col)
        col = New DataColumn
        col.DataType = GetType(System.String)
        col.ColumnName = "FileName"
        dt.Columns.Add(col)
        col = New DataColumn
        col.DataType = GetType(System.Int32)
        col.ColumnName = "filesize"
        dt.Columns.Add(col)
        Return dt
    End Function

    ''' <summary>
    ''' WriteXml with True also writes child tables. The XML text is kept in Session under XMLdt so
    ''' it outlives this request.
    ''' </summary>
    Private Sub MakeXML(ByVal dt As DataTable)

        Dim objStringWriter As New StringWriter
        dt.WriteXml(objStringWriter, True)

        Session("XMLdt") = objStringWriter.ToString()
    End Sub
    'function filling grid view with blank values if no record found
    Private Sub FillGrid()

        Dim objDocManagement As DocumentManagementService.DocumentManagementService
        Dim ds As New DataSet
        Dim dt As New DataTable()
        Dim intDocRef As Integer
        Dim strDocType As String
        ' The hidden field string is implicitly converted to Integer, so an empty or non-numeric
        ' reference throws. Page_Load catches that and shows it.
        intDocRef = HdDocReferenceID.Value
        strDocType = hdDocTypeID.Value
        hdIsFirstRecord.Value = 0
        objDocManagement = New DocumentManagementService.DocumentManagementService()
        dt = objDocManagement.GetDocumentDetails(strDocType.Trim, intDocRef, SessionManager.GUID).Tables(0)
        ' With no documents, a single row is added with Doc_Id -1 and empty text, so the grid
        ' still renders its columns. gvDocument_RowDataBound recognises the -1 in the first cell
        ' and hides that row's button.
        If dt.Rows.Count = 0 Then
            hdIsFirstRecord.Value = 1
            Dim dr As DataRow = dt.NewRow()
            dr.Item("Doc_Id") = -1
            dr.Item("Doc_Type") = ""
            dr.Item("Location") = ""
            dr.Item("Remark") = ""
            dt.Rows.Add(dr)
        End If
        gvDocument.DataSource = dt
        gvDocument.DataBind()
    End Sub
    'method bind gridview
    Private Sub FillGrid(ByVal strDocTypeId As String, ByVal strFileName As String, ByVal strRemark As String, ByVal intDocRef As Integer)


        Dim dt As New DataTable()
        Dim ds As New DataSet

        Dim objDocManagement As New DocumentManagementService.DocumentManagementService()
        ' Unlike the parameterless overload, this one adds no placeholder row and leaves
        ' hdIsFirstRecord unchanged. An empty result therefore binds an empty grid.
        dt = objDocManagement.GetDocumentDetails(strDocTypeId, intDocRef, SessionManager.GUID).Tables(0)
        gvDocument.DataSource = dt
        gvDocument.DataBind()

    End Sub
    'function save document to DB
    Private Sub SaveDocument(ByVal strFileName As String, ByVal strRemark As String)

        Dim objDocManagement As New DocumentManagementService.DocumentManagementService()
        Dim intResult As Integer
        Dim objArray As New List(Of String)
        objArray = New List(Of String)
        Dim strNewFilName As String

        ' Builds the same stored name that the upload handler checks for, for example
        ' 12_Invoice_a.pdf.
        strNewFilName = HdDocReferenceID.Value & "_" & HdDocType.Value.ToString.Trim & "_" & strFileName.Trim

        ' The current path is hdFilePaths joined directly to the trimmed name. RenameFile takes
        ' only a new file name, so the file stays in its folder.
        My.Computer.FileSystem.RenameFile(hdFilePaths.Value.Trim & strFileName.Trim, strNewFilName)
        ' The service receives five strings in this fixed order: 0, type id, reference id, stored
        ' file name, remark. The integer 0 is converted to the string 0 by the list.
        objArray.Add(0)
        objArray.Add(hdDocTypeID.Value)
        objArray.Add(HdDocReferenceID.Value)
        objArray.Add(strNewFilName)
        objArray.Add((strRemark))
        intResult = objDocManagement.SaveDocument(objArray.ToArray(), SessionManager.GUID)
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, and before the button and grid event handlers.
    ''' The grid is therefore always rebound from the service before an upload or row command is
    ''' handled.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        Dim ds As New DataSet
        Dim dt As New DataTable()
        Try

            ' With one query parameter or none, the hidden fields keep whatever values they
            ' already hold. Each field is overwritten only when its query value is non-empty.
            If Request.QueryString.Count > 1 Then
                If Request.QueryString.Item("DocRefID") <> "" Then
                    HdDocReferenceID.Value = Request.QueryString.Item("DocRefID")
                End If

                If Request.QueryString.Item("DocType") <> "" Then
                    HdDocType.Value = Request.QueryString.Item("DocType")
                End If

                If Request.QueryString.Item("DocTypeId") <> "" Then
                    hdDocTypeID.Value = Request.QueryString.Item("DocTypeId")
                End If
            End If
            FillGrid()

        Catch ex As Exception
            'set exception in error handler
            Dim objUserDetail As New Text.StringBuilder
            objUserDetail.Append("User=" & Session("username"))
            objUserDetail.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, objUserDetail.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Method is used to set error messages in popup
    ''' </summary>
    ''' <param name="ex"></param>
    ''' <param name="strAdditionalInfo"></param>
    ''' <remarks></remarks>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        ' The message comes from Services.ErrorHandlingService. If showing it fails, a red heading
        ' and the secondary exception's full text are written straight into the response.
        Try
            lblErrorMessage.Visible = True
            lblErrorMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exp As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + exp.ToString)
        End Try
    End Sub

    Protected Sub gvDocument_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles gvDocument.RowCommand
        Try
            ' CommandArgument holds the row index within the currently bound rows of gvDocument.
            If e.CommandName = "Delete" Then
                Dim strResult As Integer
                Dim gRow As GridViewRow
                Dim ds As DataSet
                Dim filepaths As String
                Dim index As Integer
                Dim lblFileName As Label
                Dim objDocManagement As New DocumentManagementService.DocumentManagementService()
                strResult = 0
                index = Convert.ToInt32(e.CommandArgument)
                Dim row As GridViewRow = gvDocument.Rows(index)
                gRow = gvDocument.Rows(index)
                lblFileName = DirectCast(gvDocument.Rows(index).FindControl("lblFileName"), Label)
                ' The folder is looked up again rather than read from hdFilePaths, because that
                ' field is only filled during an upload.
                ds = objDocManagement.GetDocumentPath(CInt(hdDocTypeID.Value), SessionManager.GUID)
                filepaths = ds.Tables(0).Rows(0).Item(2)

                ' The first cell holds the document id. It stays readable although
                ' gvDocument_RowCreated hides it, and it is implicitly converted to Integer.
                Dim docID As Integer = gRow.Cells(0).Text
                Dim strFilename As String = lblFileName.Text.Trim
                filepaths = filepaths.Trim + "\" + strFilename

                strResult = objDocManagement.RemoveDocument(docID, SessionManager.GUID)
                ' The file is deleted from disk only when the service reports a positive result. A
                ' file already missing is skipped without error.
                If strResult > 0 Then
                    If System.IO.File.Exists(filepaths) Then
                        System.IO.File.Delete(filepaths)
                    End If

                End If

                ' Rebinding through the parameterless overload brings back the placeholder row
                ' once the last document is removed.
                FillGrid()

            End If
            ' Selecting a row returns 1: plus the stored file name, for example
            ' 1:12_Invoice_a.pdf. The value is set as returnValue on both the opener and this
            ' window, then the window closes. JavaScriptStringEncode keeps quotes in the name from
            ' ending the script string.
            If e.CommandName = "Select" Then

                Dim strFileName As String
                Dim gRow As GridViewRow
                Dim index As Integer = Convert.ToInt32(e.CommandArgument)
                gRow = gvDocument.Rows(index)
                Dim lblFileName As Label = DirectCast(gvDocument.Rows(index).FindControl("lblFileName"), Label)
                strFileName = lblFileName.Text.Trim
                Dim strresponse As New Text.StringBuilder
                strresponse.Append("<script type=""text/javascript"" language=""javascript"">")
                strresponse.Append("if (window.opener){ window.opener.returnValue = '1:" + HttpUtility.JavaScriptStringEncode(strFileName) + "';}")
                strresponse.Append("window.returnValue='1:" + HttpUtility.JavaScriptStringEncode(strFileName) + "';")
                strresponse.Append("window.close(); ")
                strresponse.Append("</script>")
                Response.Write(strresponse.ToString.Trim)
            End If
        Catch ex As Exception
            Dim objUserDetail As New Text.StringBuilder
            objUserDetail.Append("User=" & Session("username"))
            ExceptionHandler(ex, objUserDetail.ToString())
        End Try

    End Sub

    Protected Sub gvDocument_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvDocument.RowCreated

        ' The first three columns are hidden for header and data rows alike, so headers and cells
        ' stay aligned. The hidden cells still carry their text for the other handlers.
        If e.Row.RowType = DataControlRowType.DataRow Or e.Row.RowType = DataControlRowType.Header Then
            e.Row.Cells(0).Visible = False
            e.Row.Cells(1).Visible = False
            e.Row.Cells(2).Visible = False
        End If
    End Sub

    Protected Sub gvDocument_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvDocument.RowDataBound
        Dim btn As Button
        If e.Row.RowType = DataControlRowType.DataRow Then
            ' Only the -1 placeholder row loses its sixth-cell button, which is cast implicitly to
            ' Button. Real rows keep it.
            If e.Row.Cells(0).Text = "-1" Then
                btn = e.Row.Cells(5).Controls(0)
                btn.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletion is performed in gvDocument_RowCommand. Handling this event stops the GridView from
    ''' throwing for an unhandled RowDeleting when the built-in Delete command fires.
    ''' </summary>
    Protected Sub gvDocument_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles gvDocument.RowDeleting

    End Sub
End Class
