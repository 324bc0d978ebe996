Imports System.Data
Imports System.Text
Imports BusinessLogicLayer
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.SessionState
Imports HighriseEntityFramework
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.Web.Script.Serialization
Imports System.Web.Services
Imports System.Web

Partial Class QC_QCTriggerBrowse
    Inherits PageBase
    Implements IRequiresSessionState
    ''' <summary>
    ''' Collects client-side script snippets while a request's event handlers run;
    ''' Page_PreRenderComplete emits the whole string once, so a handler only needs to append a
    ''' statement ending in a semicolon.
    ''' </summary>
    Dim strRegisterClientScript As String = ""

    ''' <summary>
    ''' Called back by the pager when the user moves between pages. It clears any row edit, then
    ''' rebinds the current page in whichever mode ChkAllDetails selects. It does not repopulate the
    ''' pager; the pager drives this call itself.
    ''' </summary>
    Protected Sub GridViewPager_BindDataContainer() Handles GridViewPager.BindDataContainer
        gvQcTriggerBrowse.EditIndex = -1
        If ChkAllDetails.Checked = True Then
            BindGridviewWithDetails()
        Else
            Me.BindGridview()
        End If

    End Sub

    ''' <summary>
    ''' Rebinds after rows change, then repopulates the pager at the page it was already on, so the
    ''' page links reflect the new record count.
    ''' </summary>
    Private Sub GridRowEventGridBinding()
        If ChkAllDetails.Checked = True Then
            BindGridviewWithDetails()
        Else
            Me.BindGridview()
        End If
        Me.GridViewPager.PopulatePager(Me.GridViewPager.PagerCurrentPage)
    End Sub

    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        Dim manager As New ScriptManager
        manager = ScriptManager.GetCurrent(Page)
        ' Makes the export button do a full postback instead of a partial one, because
        ' ExportToExcel replaces the response with a file attachment that a partial-page update
        ' could not deliver.
        manager.RegisterPostBackControl(imgbtnExportToExcel)
        MyBase.Page_Load(sender, e)
        Try
            ' On first load the grid and pager stay hidden until a search or refresh binds data.
            If Not IsPostBack Then
                divGrid.Visible = False
                GridViewPager.PopulatePager(GridViewPager.PagerHide)
            End If

            ' Client script leaves "treeId|display text" here when a WBS node is chosen, and "-1"
            ' means nothing is pending. For example, "12|Block A" sets the label to "Block A" and
            ' hdTreeId to "12". A value with no "|" makes values(1) throw, and the catch below
            ' reports it.
            If hdnWBSFilterInfo.Value <> "-1" Then
                Dim values As String() = hdnWBSFilterInfo.Value.Split("|")
                lblWBSFilterInfo.Text = values(1).ToString.Trim
                hdTreeId.Value = values(0)
            End If
            ' Both hidden fields go back to "-1" on every load, so a client-side selection is
            ' applied only once.
            hdnWBSFilterInfo.Value = "-1"
            hdnSearchList.Value = "-1"
            ' Same "treeId|text" handoff as above, for the destination tree used when copying
            ' triggers.
            If hdnWBSFilterInfoCopyTrigger.Value <> "-1" Then
                Dim copytrigger As String() = hdnWBSFilterInfoCopyTrigger.Value.Split("|")
                lblWBSFilterInfo1.Text = copytrigger(1).ToString.Trim
                hdCopyQCTreeId.Value = copytrigger(0)
            End If
            hdnWBSFilterInfoCopyTrigger.Value = "-1"
            hdnSearchListCopyTrigger.Value = "-1"
        Catch ex As Exception
            ' Every handler reports failures the same way: the session user name is attached as
            ' context and the message goes to lblErrorMsg.
            Dim strbExceptionInfo As New StringBuilder()
            strbExceptionInfo.Append("User=" & Page.Session("username"))
            ExceptionHandler(ex, strbExceptionInfo.ToString)

        End Try

    End Sub

    Protected Sub imgbtnRefresh_Click(sender As Object, e As System.EventArgs) Handles imgbtnRefresh.Click
        Try
            InitialGridBind()
        Catch ex As Exception
            Dim strbExceptionInfo As New StringBuilder()
            strbExceptionInfo.Append("User=" & Page.Session("username"))
            ExceptionHandler(ex, strbExceptionInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a fresh search. It resets the pager to its first page and initial container size
    ''' before binding, so a changed filter or mode never lands on a page number that no longer
    ''' exists.
    ''' </summary>
    Private Sub InitialGridBind()
        GridViewPager.PagerDataContainerSize = GridViewPager.PagerInitialDataContainerSize
        GridViewPager.PagerCurrentPage = GridViewPager.FirstPage
        If ChkAllDetails.Checked = True Then
            BindGridviewWithDetails()
        Else
            Me.BindGridview()
        End If
        Me.GridViewPager.PopulatePager(Me.GridViewPager.PagerCurrentPage)
    End Sub

    Private Sub BindGridview()

        Try
            ' Converts the pager's page number into the data-container index that the business
            ' layer expects. The pager supplies the offset between the two.
            Dim DataContainerCurrentIndex As Integer = Me.GridViewPager.PagerCurrentPage - Me.GridViewPager.DataContainerPageIndexPageNumberDifference

            Dim ds As New DataSet
            Dim objBs As QCTriggerBrowseBL = New QCTriggerBrowseBL()
            Dim DatacontainerRowCount As Integer = 0
            Dim dtBrowse As DataTable = New DataTable()
            ' Every filter value comes from hidden fields that client script fills in. Table 0
            ' holds the rows for this window and table 1 holds the total record count in its first
            ' cell.
            ds = objBs.GetQCTriggerBrowse(hdProjectId.Value, hdQcTriggerType.Value, hdTask.Value, hdLibLabourTask.Value, hdQcList.Value, hdSpotList.Value, hdCheckedBy.Value, hdApprovedBy.Value, hdTreeId.Value, DataContainerCurrentIndex, Me.GridViewPager.PagerDataContainerSize)

            ' The pager stays hidden unless table 0 returns rows below.
            Me.GridViewPager.Visible = False
            If (Not ds.Tables(1) Is Nothing) AndAlso (ds.Tables(1).Rows.Count > 0) Then
                ' Stores the total count for the pager, which it uses when it builds page links.
                Me.GridViewPager.PagerRecordCount = CType(ds.Tables(1).Rows(0).Item(0), Integer)
                Me.lblRecordCount.Text = "Total Record : " & Me.GridViewPager.PagerRecordCount.ToString
            End If

            If Not ds Is Nothing Then

                dtBrowse = ds.Tables(0)
                If ds.Tables(0).Rows.Count > 0 Then
                    divGrid.Visible = True
                    gvQcTriggerBrowse.DataSource = ds
                    gvQcTriggerBrowse.DataBind()
                    ' Puts the header row inside a thead element instead of the table body.
                    gvQcTriggerBrowse.HeaderRow.TableSection = TableRowSection.TableHeader
                    ' The page count is the record count divided by the container size, rounded
                    ' up. For example, 45 records with 20 per container give 2.25, so the maximum
                    ' page index is 3.
                    Dim MaxPageNumber As Double = CDec(Me.GridViewPager.PagerRecordCount) / Me.GridViewPager.PagerDataContainerSize
                    Dim MaxPageIndex As Integer = CType(System.Math.Ceiling(MaxPageNumber), Integer)
                    Me.GridViewPager.PagerMaxPageIndex = CType(System.Math.Ceiling(MaxPageNumber), Integer)
                    Me.GridViewPager.Visible = True
                Else
                    ' An empty result binds Nothing so old rows disappear. divGrid keeps whatever
                    ' visibility it already had.
                    gvQcTriggerBrowse.DataSource = Nothing
                    gvQcTriggerBrowse.DataBind()

                End If
            End If
        Catch ex As Exception
            Dim strbException As New StringBuilder()
            strbException.Append("User=" & Page.Session("username"))
            ExceptionHandler(ex, strbException.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Shows the message produced by Services.ErrorHandlingService in lblErrorMsg. If that call
    ''' itself fails, it writes a raw error heading and the second exception straight into the
    ''' response.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            Me.lblErrorMsg.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch e As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & e.ToString())
        End Try
    End Sub

    Protected Sub imgbtnWBSFilter_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbtnWBSFilter.Click
        Try
            ' The WBS tree needs a project, so an empty value or "0" stops here with a message.
            If hdProjectId.Value = String.Empty Or hdProjectId.Value = "0" Then
                lblErrorMsg.InnerHtml = "Please select project"
                lblErrorMsg.Attributes.Add("style", "display:block")
                Exit Sub
            End If
            ' Counts the comma-separated parts of the project value. "5" gives 1 and "5,7" gives
            ' 2, and both continue. "5,7,9" gives 3 and is rejected.
            Dim ProjectCount As Integer = hdProjectId.Value.Split(",").Length
            If ProjectCount > 2 Then
                lblErrorMsg.Attributes.Add("style", "display:block")
                lblErrorMsg.InnerText = "WBS is available only for single project selection"
                Exit Sub
            End If
            lblErrorMsg.Visible = False
            lblErrorMsg.InnerText = String.Empty
            ' Opens the tree popup for the chosen project. Its NodeSelected event later fills the
            ' filter fields.
            WbsTreePopUpQC1.InitiateWBSTree(hdProjectId.Value, SessionManager.GUID)
        Catch ex As Exception
            Dim strbExceptionInfo As New StringBuilder()
            strbExceptionInfo.Append("User=" & Page.Session("username"))
            ExceptionHandler(ex, strbExceptionInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Records the chosen node. hdTreeId is passed as the tree filter on the next bind, and the
    ''' label shows the node's text.
    ''' </summary>
    Protected Sub WBSTreePopUp1_NodeSelected() Handles WbsTreePopUpQC1.NodeSelected
        Try
            lblWBSFilterInfo.Text = WbsTreePopUpQC1.SelectedNodeText
            hdTreeId.Value = WbsTreePopUpQC1.SelectedNodeTreeId
            hd_TreeName.Value = WbsTreePopUpQC1.SelectedNodeText
        Catch ex As Exception
            ExceptionHandler(ex, New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name)
        End Try
    End Sub

    Protected Sub img_btnWBSFilterForCopyQCTrigger_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles img_btnWBSFilterForCopyQCTrigger.Click
        Try

            ' Uses the same part-count rule as the main WBS filter, but there is no empty-project
            ' check on this path.
            Dim ProjectCount As Integer = hdCopyTriggerProjectId.Value.Split(",").Length
            If ProjectCount > 2 Then
                lblErrorMsg.Attributes.Add("style", "display:block")
                lblErrorMsg.InnerText = "WBS is available only for single project selection"
                Exit Sub
            End If
            lblErrorMsg.Visible = False
            lblErrorMsg.InnerText = String.Empty

            WbsTreePopUpQC2.InitiateWBSTree(hdCopyTriggerProjectId.Value, SessionManager.GUID)
        Catch ex As Exception
            Dim strbExceptionInfo As New StringBuilder()
            strbExceptionInfo.Append("User=" & Page.Session("username"))
            ExceptionHandler(ex, strbExceptionInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the destination node for the copy. SaveQCData later receives the tree id as ToTreeId
    ''' through the client's JSON.
    ''' </summary>
    Protected Sub WBSTreePopUp2_NodeSelected() Handles WbsTreePopUpQC2.NodeSelected
        Try
            lblWBSFilterInfo1.Text = WbsTreePopUpQC2.SelectedNodeText
            hdCopyQCTreeId.Value = WbsTreePopUpQC2.SelectedNodeTreeId
            hdCopyQCTreeName.Value = WbsTreePopUpQC2.SelectedNodeText
        Catch ex As Exception
            ExceptionHandler(ex, New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name)
        End Try

    End Sub

    Protected Sub btnDelete_Click(sender As Object, e As System.EventArgs) Handles btnDelete.Click
        Try
            ' Deletes each checked row separately, using the trigger id in its hidden field. One
            ' success message is appended per deleted row, so checking three rows queues three
            ' message boxes.
            For Each row As GridViewRow In gvQcTriggerBrowse.Rows
                Dim ckhBox As CheckBox = row.FindControl("chkTask")
                If ckhBox.Checked = True Then
                    Dim hd As HiddenField = row.FindControl("hdQCT_Id")
                    Dim blObj As BusinessLogicLayer.QCTriggerBrowseBL = New BusinessLogicLayer.QCTriggerBrowseBL()
                    blObj.QcTriggerDelete(CType(hd.Value, Integer), SessionManager.GUID)
                    strRegisterClientScript += "MsgBox('success', 'Deleted Sucessfully');"
                    btnDelete.Enabled = False
                End If

            Next
            ' Runs only if every delete succeeded. If one throws, rows deleted before it stay
            ' deleted and the grid is not rebound.
            GridRowEventGridBinding()
        Catch ex As Exception
            Dim strbExceptionInfo As New StringBuilder()
            strbExceptionInfo.Append("User=" & Page.Session("username"))
            ExceptionHandler(ex, strbExceptionInfo.ToString)
        End Try
    End Sub


    Protected Sub Page_PreRenderComplete(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRenderComplete
        ' PreRenderComplete runs after all postback event handlers, so this single registration
        ' under the key "ajax" carries every message they appended. An empty string registers no
        ' visible action.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ajax", strRegisterClientScript, True)
    End Sub


    Protected Sub imgbtnExportToExcel_Click(sender As Object, e As EventArgs) Handles imgbtnExportToExcel.Click
        Try
            ' Response.End in ExportToExcel raises ThreadAbortException to stop the page. It is
            ' caught and ignored here so a successful download is not reported as an error.
            ExportToExcel()
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' The handler is called twice, and the label ends up holding the result of the second
            ' call, which carries the user name.
            ExceptionHandler(ex, New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name)
            Dim strbExceptionInfo As New StringBuilder()
            strbExceptionInfo.Append("User=" & Page.Session("username"))
            ExceptionHandler(ex, strbExceptionInfo.ToString)
        End Try

    End Sub

    Private Sub ExportToExcel()
        Dim objBs As QCTriggerBrowseBL = New QCTriggerBrowseBL()
        Dim DatacontainerRowCount As Integer = 0
        ' Passes 0 for both the container index and the size and reads table 2, not the paged
        ' table 0. When table 2 has no rows nothing is written and the page renders normally.
        Dim ds As DataSet = objBs.GetQCTriggerBrowse(hdProjectId.Value, hdQcTriggerType.Value, hdTask.Value, hdLibLabourTask.Value, hdQcList.Value, hdSpotList.Value, hdCheckedBy.Value, hdApprovedBy.Value, hdTreeId.Value, 0, 0)
        If ds.Tables(2).Rows.Count > 0 Then
            Dim dt As DataTable = ds.Tables(2)
            ' DataColumnCollection.Remove throws if a column is absent, so the stored procedure's
            ' result must keep all these column names.
            dt.Columns.Remove("QCT_Id")
            dt.Columns.Remove("Task_No")
            dt.Columns.Remove("QCT_Type_No")
            dt.Columns.Remove("QCList_Id")
            dt.Columns.Remove("SpotList_Id")
            dt.Columns.Remove("Cat_Id1")
            dt.Columns.Remove("Cat_Id2")
            ' Renames the remaining columns to the header text users see in the spreadsheet.
            dt.Columns("ROW_NUM").ColumnName = "Sr No."
            dt.Columns("Lib_labTaskName").ColumnName = "Labour/Lib.Task"
            dt.Columns("TaskNm").ColumnName = "Task"
            dt.Columns("QCL_Name").ColumnName = "QcList"
            dt.Columns("Spot_Name").ColumnName = "SpotList"
            dt.Columns("Cat_Name1").ColumnName = "Checked By"
            dt.Columns("Cat_Name2").ColumnName = "Approved By"
            dt.Columns("Due_Days").ColumnName = "Due Days"
            dt.Columns("Expiry_in_Days").ColumnName = "Expiry(In Days)"

            dt.AcceptChanges()
            ' Discards any buffered page output so the download holds only the table. The header
            ' gives it an .xls file name, although the content is tab-separated text.
            Response.ClearContent()
            Response.AddHeader("content-disposition",
             "attachment; filename=QcTriggerBrowse.xls")
            Response.ContentType =
             "application/ms-excel"

            ' A tab goes before every column except the first, and each line ends with a line
            ' feed. The header line and each data row are built this way.
            Dim tab As String = ""
            For Each dc As DataColumn In dt.Columns
                Response.Write(tab + dc.ColumnName)
                tab = vbTab
            Next
            Response.Write(vbLf)

            For Each dr As DataRow In dt.Rows
                tab = ""
                For j As Integer = 0 To dt.Columns.Count - 1
                    Response.Write(tab + dr(j).ToString)
                    tab = vbTab
                Next
                Response.Write(vbLf)
            Next

            ' Ends the response so no page markup follows the data. This raises the
            ' ThreadAbortException that the click handler ignores.
            Response.End()
        End If
    End Sub

    Protected Sub ChkAllDetails_CheckedChanged(sender As Object, e As System.EventArgs) Handles ChkAllDetails.CheckedChanged
        Try
            ' Switching between the summary and detail views restarts at page one, because the two
            ' result sets can have different sizes.
            InitialGridBind()
        Catch ex As Exception
            Dim strbExceptionInfo As New StringBuilder()
            strbExceptionInfo.Append("User=" & Page.Session("username"))
            ExceptionHandler(ex, strbExceptionInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors BindGridview but calls GetQCTriggerBrowseDetails. It relies on the same layout: rows
    ''' in table 0 and the total count in table 1.
    ''' </summary>
    Private Sub BindGridviewWithDetails()

        Try
            Dim DataContainerCurrentIndex As Integer = Me.GridViewPager.PagerCurrentPage - Me.GridViewPager.DataContainerPageIndexPageNumberDifference

            Dim ds As New DataSet
            Dim objBs As QCTriggerBrowseBL = New QCTriggerBrowseBL()
            Dim DatacontainerRowCount As Integer = 0
            Dim dtBrowse As DataTable = New DataTable()
            ' Takes the same filters and paging window as the summary bind, so switching modes
            ' keeps the current filter.
            ds = objBs.GetQCTriggerBrowseDetails(hdProjectId.Value, hdQcTriggerType.Value, hdTask.Value, hdLibLabourTask.Value, hdQcList.Value, hdSpotList.Value, hdCheckedBy.Value, hdApprovedBy.Value, hdTreeId.Value, DataContainerCurrentIndex, Me.GridViewPager.PagerDataContainerSize)

            Me.GridViewPager.Visible = False
            If (Not ds.Tables(1) Is Nothing) AndAlso (ds.Tables(1).Rows.Count > 0) Then
                Me.GridViewPager.PagerRecordCount = CType(ds.Tables(1).Rows(0).Item(0), Integer)
                Me.lblRecordCount.Text = "Total Record : " & Me.GridViewPager.PagerRecordCount.ToString
            End If

            If Not ds Is Nothing Then

                dtBrowse = ds.Tables(0)
                If ds.Tables(0).Rows.Count > 0 Then
                    divGrid.Visible = True
                    gvQcTriggerBrowse.DataSource = ds
                    gvQcTriggerBrowse.DataBind()
                    gvQcTriggerBrowse.HeaderRow.TableSection = TableRowSection.TableHeader
                    ' The same round-up as the summary bind. For example, 41 records at 20 per
                    ' container give 3 pages.
                    Dim MaxPageNumber As Double = CDec(Me.GridViewPager.PagerRecordCount) / Me.GridViewPager.PagerDataContainerSize
                    Dim MaxPageIndex As Integer = CType(System.Math.Ceiling(MaxPageNumber), Integer)
                    Me.GridViewPager.PagerMaxPageIndex = CType(System.Math.Ceiling(MaxPageNumber), Integer)
                    Me.GridViewPager.Visible = True
                Else
                    gvQcTriggerBrowse.DataSource = Nothing
                    gvQcTriggerBrowse.DataBind()

                End If
            End If
        Catch ex As Exception
            Dim strbException As New StringBuilder()
            strbException.Append("User=" & Page.Session("username"))
            ExceptionHandler(ex, strbException.ToString)

        End Try


    End Sub

#Region "WebMethods"

    ''' <summary>
    ''' These page methods are static, so they cannot touch page controls. True enables session
    ''' access. Each one returns a JSON string that the client must parse again after the
    ''' framework's own serialization.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function getProjectListByName() As Object
        Dim objBL As New QcTriggerBL
        Dim dataTable As New DataTable
        ' The project list is limited by the UserName stored in session. Without a session value,
        ' CStr gives Nothing and that is passed to the business layer as is.
        dataTable = objBL.GetProjectList(CStr(HttpContext.Current.Session("UserName")), SessionManager.GUID)

        Dim strJson As String = JsonConvert.SerializeObject(dataTable)
        getProjectListByName = strJson
    End Function

    <WebMethod(True)> _
    Public Shared Function GetAllQcList() As Object
        Dim objBL As New QcTriggerBL
        Dim dataTable As New DataTable
        dataTable = objBL.GetAllQcList(SessionManager.GUID)

        Dim strJson As String = JsonConvert.SerializeObject(dataTable)
        GetAllQcList = strJson
    End Function

    <WebMethod(True)> _
    Public Shared Function GetAllSpotList() As Object
        Dim objBL As New QcTriggerBL
        Dim dataTable As New DataTable
        dataTable = objBL.GetAllSpotList(SessionManager.GUID)

        Dim strJson As String = JsonConvert.SerializeObject(dataTable)
        GetAllSpotList = strJson
    End Function


    ''' <summary>
    ''' Passes the project id and a type code straight through. The caller's values select what
    ''' comes back.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function GetQCApprover_Checker(ByVal ProjectId As Integer, ByVal Type As Integer) As Object
        Dim objBL As New QCTriggerBrowseBL
        Dim dataTable As New DataTable
        dataTable = objBL.GetQCApprover_Checker(ProjectId, Type)

        Dim strJson As String = JsonConvert.SerializeObject(dataTable)
        GetQCApprover_Checker = strJson
    End Function

    ''' <summary>
    ''' Looks up tasks for a category and a labour or library task id. The result is the DataTable
    ''' serialized as a JSON array of row objects.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function GetQcTask(ByVal Category As Integer, ByVal LabourLibTaskId As Integer) As Object
        Dim objBL As New QCTriggerBrowseBL
        Dim dataTable As New DataTable
        dataTable = objBL.GetQcTask(Category, LabourLibTaskId)

        Dim strJson As String = JsonConvert.SerializeObject(dataTable)
        GetQcTask = strJson
    End Function

    ''' <summary>
    ''' Looks up categories by project, trigger type and type, and serializes them the same way.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function GetQcTaskCategory(ProjectId As Integer, TriggerType As Integer, Type As Integer) As Object
        Dim objBL As New QCTriggerBrowseBL
        Dim dataTable As New DataTable
        dataTable = objBL.GetQcTaskCategory(ProjectId, TriggerType, Type)

        Dim strJson As String = JsonConvert.SerializeObject(dataTable)
        GetQcTaskCategory = strJson
    End Function

    ''' <summary>
    ''' Looks up library tasks by category and type, using the same serialization pattern.
    ''' </summary>
    <WebMethod(True)> _
    Public Shared Function GetQcTaskLibByCategory(ByVal Category As Integer, ByVal Type As Integer) As Object
        Dim objBL As New QCTriggerBrowseBL
        Dim dataTable As New DataTable
        dataTable = objBL.GetQcTaskLibByCategory(Category, Type)

        Dim strJson As String = JsonConvert.SerializeObject(dataTable)
        GetQcTaskLibByCategory = strJson
    End Function

    ''' <summary>
    ''' Receives the client's object as an already deserialized dictionary.
    ''' JavaScriptSerializer.ConvertToType maps it onto QcTriggerEntity by property name.
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    Public Shared Function SaveQCData(ByVal objQCJson As Object) As Object
        Try

            Dim objJSS As New JavaScriptSerializer
            Dim objQcEntity As QcTriggerEntity = objJSS.ConvertToType(Of QcTriggerEntity)(objQCJson)
            Dim QcBL As New QCTriggerBrowseBL


            ' Copies triggers from the source project and tree to the destination project and
            ' tree. UserName and CompName are read from session, not from the client's object.
            QcBL.SaveQCData(objQcEntity.Project_Id, objQcEntity.TreeId, objQcEntity.ToProject_Id, objQcEntity.ToTreeId, objQcEntity.LibLabourTask, HttpContext.Current.Session("UserName"), HttpContext.Current.Session("CompName"))

            'Return sucess msg
            Return "{""Result"":""Success""}"


        Catch ex As Exception

            ' Returns an error object. For a SqlException the message is that exception's first
            ' error, otherwise it is the exception's own Message. The text is inserted unescaped
            ' between quotes.
            Return "{""Result"":""Error"",""ErrorDesc"":""" & If(TryCast(ex, SqlClient.SqlException)?.Errors(0).Message, ex.Message) & """}"

        End Try

    End Function
#End Region


End Class
