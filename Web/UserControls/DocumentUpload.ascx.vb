Imports System.Web
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Collections.Generic
Imports System.Text
Imports System.Exception
Imports DocumentManagementService
Imports System.Data
Imports System.Xml

Partial Class DocumentUpload
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Kept in ViewState so it survives postbacks. If it was never set, the stored Nothing converts
    ''' to 0. The page load, the upload click and every grid row event set it to 1.
    ''' </summary>
    Public Property IsPopUp() As Integer
        Get
            Return ViewState("IsPopUp")
        End Get
        Set(ByVal value As Integer)
            ViewState("IsPopUp") = value
        End Set
    End Property
    ''' <summary>
    ''' Identifies the entity whose documents are listed and saved. It is the first part of every
    ''' stored file name and is sent as document_entity_id. The host page must set it before upload
    ''' or listing, because the ViewState default converts to 0.
    ''' </summary>
    Public Property DocRefID() As Integer
        Get
            Return ViewState("DocRefID")
        End Get
        Set(ByVal value As Integer)
            ViewState("DocRefID") = value
        End Set
    End Property
    ''' <summary>
    ''' Selects the folder configuration (GetDocumentPath) and the document list
    ''' (GetPurchaseDocumentDetails). Each data row's lblDocType also shows this value.
    ''' </summary>
    Public Property DocTypeID() As Integer
        Get
            Return ViewState("DocTypeID")
        End Get
        Set(ByVal value As Integer)
            ViewState("DocTypeID") = value
        End Set
    End Property
    ''' <summary>
    ''' Middle part of the stored file name. For example DocRefID 12, DocType "PO" and file "a.pdf"
    ''' give "12_PO_a.pdf".
    ''' </summary>
    Public Property DocType() As String
        Get
            Return ViewState("DocType")
        End Get
        Set(ByVal value As String)
            ViewState("DocType") = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads only the hidden field, so the value comes back from the client on postback.
    ''' The setter writes both the hidden field and ViewState.
    ''' </summary>
    Public Property DocFilePath() As String
        Get
            Return hdDocFilePath.Value
        End Get
        Set(ByVal value As String)
            ViewState("DocFilePath") = value
            hdDocFilePath.Value = value
        End Set
    End Property


    ''' <summary>
    ''' Streams one stored document to the browser as an attachment. It finds the folder for the
    ''' current DocTypeID, reads the whole file into memory, writes it out in 5000-byte blocks and
    ''' then ends the response. If Filename is Nothing or the file does not exist, nothing is sent
    ''' and the page renders normally.
    ''' </summary>
    Private Sub DownloadFile(ByVal Filename As String)
        Dim objDS As New DataSet

        If Not Filename Is Nothing Then
            Dim buffer() As Byte
            Dim fi As FileInfo
            Dim filepath As String
            Dim stream As FileStream

            'identify file that will be shown to the user.
            Dim objDM As New DocumentManagementService.DocumentManagementService
            objDS = objDM.GetDocumentPath(DocTypeID, SessionManager.GUID)
            ' Column 2 of the configuration row holds the folder. It is joined directly to the
            ' name with no separator, unlike the upload and delete paths, which insert "\".
            filepath = objDS.Tables(0).Rows(0)(2).ToString().Trim() & Filename.Trim()

            fi = New System.IO.FileInfo(filepath)
            'read requested file into the memory
            If System.IO.File.Exists(filepath) = True Then
                'sets the stream opening flags to Open and Access so the binary file
                stream = fi.Open(System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
                'buffer to read files
                ReDim buffer(CType(fi.Length, Integer) - 1)
                ' The buffer is sized from the file length converted to Integer. Uploads are
                ' capped at 5 MB, so stored files stay well within that range.
                stream.Read(buffer, 0, CType(fi.Length, Integer))
                stream.Close()

                'manage the stream needed by the user
                Using strm As IO.MemoryStream = New IO.MemoryStream(buffer)
                    Dim blocksize As Integer
                    Dim remainingBytes As Long = strm.Length
                    Dim readBuffer() As Byte
                    Dim byteCount As Integer

                    'size of the download block
                    blocksize = CInt(IIf(remainingBytes >= 5000, 5000, remainingBytes))
                    ReDim readBuffer(CType(remainingBytes, Integer))

                    'download stream
                    Response.Clear()
                    ' Anything the page has already buffered is cleared, so the file bytes and
                    ' these headers are the only output.
                    Response.ClearContent()
                    Response.ClearHeaders()
                    Response.BufferOutput = True
                    Response.AddHeader("Content-Disposition", "attachment; filename=" & fi.Name)
                    ' Content-Length uses the same length the buffer was filled from, so it
                    ' matches the bytes written in full.
                    Response.AddHeader("Content-Length", fi.Length.ToString())
                    Response.ContentType = "application/octet-stream"

                    ' Stops early if the browser disconnects, so the remaining blocks are not
                    ' written to a closed connection.
                    While remainingBytes > 0 And Response.IsClientConnected
                        byteCount = strm.Read(readBuffer, 0, blocksize)
                        Response.OutputStream.Write(readBuffer, 0, byteCount)
                        remainingBytes -= byteCount
                    End While
                    Response.Flush()
                    ' Closing the response means no page markup is appended after the file bytes.
                    Response.Close()


                End Using
            Else

            End If
        End If
    End Sub
    ''' <summary>
    ''' Tells whether a stored name is already listed. It compares trimmed, case-sensitive text
    ''' against each row's lblLocation. Only rows currently bound to gvDocument are checked, so with
    ''' paging only the visible page counts. An empty grid returns False.
    ''' </summary>
    Private Function CheckFileExist(ByVal strFileName As String) As Boolean
        Dim row As GridViewRow
        Dim lblsoloc As Label
        For Each row In gvDocument.Rows

            lblsoloc = DirectCast(row.FindControl("lblLocation"), Label)

            If lblsoloc.Text.Trim() = strFileName.Trim() Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Builds an empty table with two Integer columns (Srno, filesize) and two String columns
    ''' (FilePath, FileName). It holds no rows.
    ''' </summary>
    Public Function createTable() As DataTable
        Dim dtDocument As New DataTable
        Dim col0 As DataColumn = New DataColumn()

        col0.DataType = GetType(Integer)
        col0.ColumnName = "Srno"
        dtDocument.Columns.Add(col0)

        Dim col1 As DataColumn = New DataColumn()
        col1.DataType = GetType(String)
        col1.ColumnName = "FilePath"
        dtDocument.Columns.Add(col1)

        Dim col2 As DataColumn = New DataColumn()

        col2.DataType = GetType(String)
        col2.ColumnName = "FileName"
        dtDocument.Columns.Add(col2)

        Dim col3 As DataColumn = New DataColumn()

        col3.DataType = GetType(Integer)
        col3.ColumnName = "filesize"
        dtDocument.Columns.Add(col3)

        Return dtDocument
    End Function
    ''' <summary>
    ''' Serializes the table and any related child tables as XML text into Session("XMLdt").
    ''' </summary>
    Private Sub MakeXML(ByVal dt As DataTable)
        Dim xmlstr As StringWriter = New StringWriter()
        Dim writer As XmlWriter

        dt.WriteXml(xmlstr, True)
        Session("XMLdt") = xmlstr.ToString
    End Sub

    ''' <summary>
    ''' Binds one page of documents. The pager's current page, adjusted by its index difference, is
    ''' passed with the page size to Services.FilterDataPageWise. That call returns the page rows in
    ''' Tables(0) and the total count in Tables(1).Rows(0)(0).
    ''' </summary>
    Public Sub FillGrid()
        Dim objDS As New DataSet
        Dim intDocRef As Integer
        intDocRef = DocRefID
        Dim holddoctype As String
        ' DocTypeID is an Integer, so this string is never empty (0 becomes "0"), and the service
        ' branch below always runs.
        holddoctype = DocTypeID
        Dim dtDocument As New DataTable
        ' The pager starts hidden and is shown again only once real rows are confirmed.
        hdIsFirstRecord.Value = 0
        GridViewPager.Visible = False
        Dim iPageNumber As Integer
        iPageNumber = GridViewPager.PagerCurrentPage - GridViewPager.DataContainerPageIndexPageNumberDifference
        Dim ds As New DataSet
        Dim objDocumentService As DocumentManagementService.DocumentManagementService = New DocumentManagementService.DocumentManagementService
        If holddoctype.ToString().Trim() <> Nothing Then
            dtDocument = objDocumentService.GetPurchaseDocumentDetails(CInt(holddoctype.Trim()), intDocRef, SessionManager.GUID).Tables(0)
            ds = Services.FilterDataPageWise(dtDocument, iPageNumber, GridViewPager.PagerDataContainerSize)
        End If
        Dim totalCount As Integer = 0
        ' If the count table has no row, totalCount stays 0.
        If Not ds.Tables(1) Is Nothing Then
            If ds.Tables(1).Rows.Count > 0 Then
                totalCount = ds.Tables(1).Rows(0)(0)
            End If
        End If
        Dim dt As New DataTable
        dt = ds.Tables(0)
        If dt.Rows.Count > 0 Then
            GridViewPager.PagerRecordCount = totalCount
            gvDocument.DataSource = dt
            gvDocument.DataBind()
            ' Page count is the ceiling of total divided by page size. For example, 23 records
            ' with a page size of 10 gives 2.3, which rounds up to 3 pages.
            Dim pageNum As Double = Convert.ToDouble(CDec(totalCount) / GridViewPager.PagerDataContainerSize)
            Dim pageCount As Integer = CType(Math.Ceiling(pageNum), Integer)
            GridViewPager.PagerMaxPageIndex = CType(Math.Ceiling(pageNum), Integer)
            ' A first row with Doc_Id -1 is a placeholder rather than a stored document, so the
            ' pager stays hidden for it. RowDataBound also hides that row's button.
            If dt.Rows(0)("Doc_Id").ToString() <> -1 Then
                GridViewPager.Visible = True
            End If
        Else
            ' With no rows the grid is unbound, so stale rows from an earlier request are not
            ' shown.
            GridViewPager.Visible = False
            gvDocument.DataSource = Nothing
            gvDocument.DataBind()
        End If
    End Sub
    ''' <summary>
    ''' Raised by the pager when the page changes. Edit mode is cancelled before the new page is
    ''' bound.
    ''' </summary>
    Protected Sub GridViewPager_BindDataContainer() Handles GridViewPager.BindDataContainer
        gvDocument.EditIndex = -1
        FillGrid()
    End Sub
    ''' <summary>
    ''' Unpaged variant used after an upload. It binds every document for the type and reference and
    ''' leaves pager visibility and counts as they were. CInt throws if strDocTypeId is not numeric.
    ''' </summary>
    Private Sub FillGrid(ByVal strDocTypeId As String, ByVal intDocRef As Integer)
        Dim dtDocument As New DataTable
        Dim ds As New DataSet
        Dim objDocumentService As DocumentManagementService.DocumentManagementService = New DocumentManagementService.DocumentManagementService

        dtDocument = objDocumentService.GetPurchaseDocumentDetails(CInt(strDocTypeId), intDocRef, SessionManager.GUID).Tables(0)
        If dtDocument.Rows.Count > 0 Then
            gvDocument.DataSource = dtDocument
            gvDocument.DataBind()
        Else
            gvDocument.DataSource = Nothing
            gvDocument.DataBind()
        End If

    End Sub

    ''' <summary>
    ''' Completes an upload that btn_upload_Click has already saved to disk under its original name.
    ''' It renames that file to the stored name in the same folder and then records it through the
    ''' service. Any exception is shown through ExceptionHandler with the user and project from
    ''' Session.
    ''' </summary>
    Private Sub SaveDocument(ByVal strFileName As String, ByVal strRemark As String)
        Try
            lblErrorMessage.Visible = False
            lblErrorMessage.InnerText = ""
            Dim objDocumentService As DocumentManagementService.DocumentManagementService = New DocumentManagementService.DocumentManagementService
            Dim sParam As New List(Of String) 'contains param value for insert stored procedure
            Dim iRetVal As Integer
            sParam = New List(Of String)
            Dim strserverPath As String
            ' Example: DocRefID 42, DocType "PO" and file "Quote, v2.pdf" give "42_PO_Quote
            ' v2.pdf" once commas become spaces.
            strserverPath = DocRefID & "_" & DocType.ToString().Trim() & "_" & strFileName.Trim()
            strserverPath = strserverPath.Replace(",", " ")
            ' A duplicate is detected either in the current grid page or on disk in the folder
            ' held by hdFilePaths.
            If CheckFileExist(strserverPath) OrElse System.IO.File.Exists(hdFilePaths.Value.Trim() + strserverPath) Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "File Already Exist"
                ' The rejected upload is removed so it does not stay in the folder under its
                ' original name.
                System.IO.File.Delete(hdFilePaths.Value.Trim() + strFileName.Trim())
                Exit Sub
            Else
                lblErrorMessage.Visible = False
                lblErrorMessage.InnerText = ""
                ' RenameFile takes only a new name, so the file stays in the same folder.
                My.Computer.FileSystem.RenameFile(hdFilePaths.Value.Trim() + strFileName.Trim(), strserverPath)
            End If

            ' Values are positional and must keep this order for SavePurchaseDocumentInsertUpdate.
            ' List(Of String) turns the numbers into text.
            sParam.Add(0) 'document_id
            sParam.Add(DocTypeID)
            sParam.Add(DocRefID) 'document_entity_id
            sParam.Add(strserverPath) 'document_path
            sParam.Add(strRemark) 'document_description

            iRetVal = objDocumentService.SavePurchaseDocumentInsertUpdate(sParam.ToArray(), SessionManager.GUID)
            ' Shows the attach button again; btnAttachDoc_Click hides it when the upload panel
            ' opens.
            btnAttachDoc.Visible = True
        Catch ex As Exception
            Dim sbAdditionalInfo As New System.Text.StringBuilder 'used to get additional information for error handling
            sbAdditionalInfo.Append("User=" & Session("username"))
            sbAdditionalInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sbAdditionalInfo.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Shows the message returned by Services.ErrorHandlingService in lblErrorMessage. If that call
    ''' itself fails, a red heading and the secondary exception text are written straight into the
    ''' response.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblErrorMessage.Visible = True
            lblErrorMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch e1 As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & e1.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Upload flow runs in a fixed order. It reads the folder configuration, requires a posted
    ''' file, enforces the size limit and checks the grid for the stored name. It then writes the
    ''' file under its original name, lets SaveDocument rename and record it, and finally rebinds
    ''' the full list.
    ''' </summary>
    Protected Sub btn_upload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_upload.Click
        Dim strFilesize As String

        Dim objDM As New DocumentManagementService.DocumentManagementService
        Dim objDS As DataSet
        objDS = objDM.GetDocumentPath(DocTypeID, SessionManager.GUID)
        IsPopUp = 1
        lblErrorMessage.Visible = False
        lblErrorMessage.InnerText = ""
        If objDS.Tables(0).Rows.Count = 0 Then
            lblErrorMessage.Visible = True
            lblErrorMessage.InnerText = "Document type configurations not found, Kindly Contact Contoso Support !"
        Else
            If FileUpload1.HasFile Then
                strFilesize = FileUpload1.PostedFile.FileName.ToString()
                Dim docfile As String
                ' The folder is kept in hdFilePaths because SaveDocument reads it from there.
                docfile = objDS.Tables(0).Rows(0)(2)
                Dim iCount As Integer

                hdFilePaths.Value = docfile
                Dim ALFiles As HttpFileCollection = Request.Files
                iCount = 0
                ' Only the first posted file is handled, even if the request carries several.
                Dim uploadedFile As HttpPostedFile = ALFiles(0)

                Try
                    ' 5120 * 1024 = 5,242,880 bytes. Anything larger is rejected before anything
                    ' is written to disk.
                    If uploadedFile.ContentLength > 5120 * 1024 Then
                        lblErrorMessage.Visible = True
                        lblErrorMessage.InnerText = "Document Size Can not be greater than 5 MB"
                        Exit Sub
                    End If
                    '//holding file path for future use
                    If CheckFileExist((DocRefID & "_" & DocType.ToString().Trim() & "_" & Path.GetFileName(uploadedFile.FileName).Trim()).Replace(",", " ")) Then
                        lblErrorMessage.Visible = True
                        lblErrorMessage.InnerText = "File Already Exist"
                        Exit Sub
                    Else
                        lblErrorMessage.Visible = False
                        lblErrorMessage.InnerText = ""
                    End If

                    '### uploading Purchase Document ###
                    uploadedFile.SaveAs(docfile.Trim() & "\" & Path.GetFileName(uploadedFile.FileName))
                    '### Saving Document at DB ###
                    SaveDocument(FileUpload1.FileName, txtRemark.Text.Trim())

                    ' The ViewState values convert implicitly to the overload's String and Integer
                    ' parameters.
                    FillGrid(ViewState("DocTypeID"), ViewState("DocRefID"))
                Catch ex As Exception
                    Dim sbAdditionalInfo As New System.Text.StringBuilder 'used to get additional information for error handling
                    sbAdditionalInfo.Append("User=" & Session("username"))
                    ExceptionHandler(ex, sbAdditionalInfo.ToString())
                End Try
            Else
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Browse File To Upload"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebinds through the paged FillGrid, which reads its page from GridViewPager.
    ''' </summary>
    Protected Sub gvDocument_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles gvDocument.PageIndexChanging
        gvDocument.PageIndex = e.NewPageIndex
        FillGrid()
    End Sub
    ''' <summary>
    ''' Handles the row buttons by command name: Delete removes the record and then the file, Select
    ''' reads the row's location, and DownLoad streams the file.
    ''' </summary>
    Protected Sub gvDocument_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles gvDocument.RowCommand
        IsPopUp = 1
        Try
            If e.CommandName = "Delete" Then
                Dim iRetVal As Integer
                Dim objDM As New DocumentManagementService.DocumentManagementService
                iRetVal = 0

                ' The row is found from the clicked button's naming container, not from
                ' CommandArgument.
                Dim btn As LinkButton = DirectCast(e.CommandSource, LinkButton)
                Dim row As GridViewRow = DirectCast(btn.NamingContainer, GridViewRow)
                Dim rowIndex As Integer = row.RowIndex
                Dim iOffset As Integer
                row = gvDocument.Rows(rowIndex)

                Dim gr As GridViewRow = gvDocument.Rows(rowIndex)
                Dim lblsoloc As Label = DirectCast(gvDocument.Rows(rowIndex).FindControl("lblLocation"), Label)
                Dim lblDocID As Label = DirectCast(gvDocument.Rows(rowIndex).FindControl("lblDoc_Id"), Label)
                Dim objDS As DataSet = objDM.GetDocumentPath(DocTypeID, SessionManager.GUID)
                Dim savelocation, strfname As String
                ' The folder is looked up again for the current DocTypeID and joined to the stored
                ' name with "\".
                savelocation = objDS.Tables(0).Rows(0)(2)
                strfname = lblsoloc.Text.Trim()
                savelocation = savelocation.Trim() & "\" & strfname

                ' The file is deleted only when RemoveDocument reports success (a value above 0),
                ' so a failed database delete leaves the file in place. The grid is rebound either
                ' way.
                iRetVal = objDM.RemoveDocument(CInt(lblDocID.Text), SessionManager.GUID)
                If iRetVal > 0 Then
                    If System.IO.File.Exists(savelocation) Then
                        System.IO.File.Delete(savelocation)
                    End If

                End If
                FillGrid()
            End If

            If e.CommandName = "Select" Then
                Dim index As Integer = Convert.ToInt32(e.CommandArgument)
                Dim GR As GridViewRow = gvDocument.Rows(index)

                Dim lblsoloc As Label = DirectCast(gvDocument.Rows(index).FindControl("lblLocation"), Label)
                Dim savelocation As String
                savelocation = lblsoloc.Text.Trim()


            End If

            ' The match on "DownLoad" is case-sensitive and must equal the button's CommandName
            ' exactly.
            If e.CommandName.ToString().Equals("DownLoad") Then

                Dim btn As LinkButton = DirectCast(e.CommandSource, LinkButton)
                Dim row As GridViewRow = DirectCast(btn.NamingContainer, GridViewRow)
                Dim rowIndex As Integer = row.RowIndex
                row = gvDocument.Rows(rowIndex)

                Dim lnkbtndwd As LinkButton = DirectCast(gvDocument.Rows(rowIndex).FindControl("imgbtnDownload"), LinkButton)
                Dim lblsoloc As Label = DirectCast(gvDocument.Rows(rowIndex).FindControl("lblLocation"), Label)
                Dim savelocation As String
                Dim flinfo() As String
                savelocation = lblsoloc.Text.Trim()
                flinfo = savelocation.Split("\"c)

                Dim lblStatus As Label = DirectCast(gvDocument.Rows(rowIndex).FindControl("lblLocation"), Label)

                ' Passes only the stored name; DownloadFile adds the folder for the current
                ' DocTypeID.
                DownloadFile(savelocation)
            End If
        Catch ex As Exception
            Dim sbAdditionalInfo As New System.Text.StringBuilder 'used to get additional information for error handling
            sbAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbAdditionalInfo.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Hides the first three columns in header and data rows. Hidden cells keep their text on the
    ''' server, so RowDataBound can still read Cells(0).
    ''' </summary>
    Protected Sub gvDocument_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvDocument.RowCreated
        IsPopUp = 1
        If e.Row.RowType = DataControlRowType.DataRow Or e.Row.RowType = DataControlRowType.Header Then
            e.Row.Cells(0).Visible = False
            e.Row.Cells(1).Visible = False
            e.Row.Cells(2).Visible = False
        End If

    End Sub
    ''' <summary>
    ''' For each data row, fills lblDocType, hides the button of placeholder rows and wires the
    ''' download link's client click.
    ''' </summary>
    Protected Sub gvDocument_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvDocument.RowDataBound
        IsPopUp = 1
        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim lblStatus As Label = DirectCast(e.Row.FindControl("lblDocType"), Label)
            lblStatus.Text = DocTypeID
            If e.Row.Cells(0).Text = "-1" Then
                ' Column 5 must render a Button as its first control, or this cast throws.
                Dim btn As Button = DirectCast(e.Row.Cells(5).Controls(0), Button)
                btn.Visible = False
            End If

            Dim docpathDwd As String
            Dim linkbtnDwd As LinkButton
            linkbtnDwd = DirectCast(e.Row.FindControl("imgbtnDownload"), LinkButton)

            Dim lblStatusp As Label = DirectCast(e.Row.FindControl("lblLocation"), Label)
            Dim savelocation As String
            Dim flinfo() As String
            savelocation = lblStatusp.Text.Trim()
            flinfo = savelocation.Split("\"c)
            Dim strScript As New StringBuilder()
            strScript.Append("javascript:")
            strScript.Append(" return ReturnDocuments(")
            ' JavaScriptStringEncode escapes quotes and backslashes in the stored name so the
            ' script literal stays valid. The "return" lets the client ReturnDocuments result
            ' decide whether the postback goes ahead.
            strScript.Append("1,'" & HttpUtility.JavaScriptStringEncode(savelocation) & "'")
            strScript.Append(");")
            linkbtnDwd.Attributes.Add("onclick", strScript.ToString())

        End If
    End Sub

    Protected Sub DocumentUpload_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
    End Sub
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
        Catch ex As Exception

            Dim sbAdditionalInfo As New System.Text.StringBuilder 'used to get additional information for error handling
            sbAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbAdditionalInfo.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Sets IsPopUp to 1 on every request, postbacks included.
    ''' </summary>
    Protected Sub DocumentUpload_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        If Not IsPostBack Then
        End If
        IsPopUp = 1
    End Sub


    ''' <summary>
    ''' A GridView with no data source control throws when a Delete command raises RowDeleting and
    ''' no handler exists. This empty handler prevents that, and the actual deletion happens in
    ''' gvDocument_RowCommand.
    ''' </summary>
    Protected Sub gvDocument_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles gvDocument.RowDeleting


    End Sub
    ''' <summary>
    ''' Opens the upload panel and hides this button until SaveDocument shows it again.
    ''' </summary>
    Protected Sub btnAttachDoc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAttachDoc.Click
        divUpload.Visible = True
        btnAttachDoc.Visible = False

    End Sub

End Class
