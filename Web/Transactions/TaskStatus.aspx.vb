' Lets a user pick a project, view its tasks either as a checkbox tree that loads child nodes on
' expansion or as a paged grid ordered by start or finish date, and give the checked tasks a new
' status and date. Page_Load fills the project list and the status radio list once, on the first
' request. Changing ddlProject or rdolstViewBy hides the panels and then routes to
' PopulateTreeview or PopulateGrid, depending on the rdolstViewBy value. Selecting a task node, or
' clicking a task button in the grid, loads that task's current status and date into the edit
' controls. imgbtnSave_Click writes the status through TaskBL for each checked tree leaf or grid
' row, and error handlers report through ExceptionHandler.
Imports BusinessLogicLayer
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Web
Imports System.Web.SessionState
Imports HighriseEntityFramework
Imports HighriseTreeView

Partial Public Class Transactions_TaskStatus
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Variables"

    ''' <summary>
    ''' These values are compared directly with rdolstViewBy.SelectedValue, so the radio list items
    ''' must carry the values "0", "1" and "2". UpdateTaskStatusForGridview also tests the literals
    ''' 1 and 2 against these same values.
    ''' </summary>
    Private Enum enmViewBy
        Treeview = 0
        StartDate = 1
        FinishDate = 2
    End Enum

    ' Task Business Layer
    Dim objTaskBL As New TaskBL

#End Region

    ''' <summary>
    ''' The base Page_Load runs before anything else. Controls are filled only on the first request;
    ''' on postbacks the dropdown and radio lists keep their items through view state.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        ' A ThreadAbortException, such as one raised when a response is ended partway through a
        ' request, is ignored so that it is not shown as an error. Any other exception, including
        ' a missing RoleId in the session, is shown in lblErrMessage.
        Try
            Dim intCurrentRecord As Integer = 0
            If (Not IsPostBack) Then
                'Calls a function for the declaration of all dropdownlists in the page.
                SetDefaultValuesForPageControls(Session("RoleId").ToString.Trim)
                ' This is stored in ViewState so that it survives postbacks of this page.
                ViewState.Item("pageindex") = 1
            End If
        Catch tx As Threading.ThreadAbortException
            'Dont throw error for ThreadAbortException
        Catch ex As Exception
            ' Each handler sends the same context string, "User=" followed by the session user
            ' name, to ExceptionHandler.
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    '**************************************************************************************************************************************************
    '****************************************************** Populate treeview group by project ********************************************************
    '**************************************************************************************************************************************************

    ' Name:             ddlProject_SelectedIndexChanged
    ' Inputs:           sender, e
    ' Returns:          None
    ' Description:      Event fired on change of ddlProject dropdown. Displays the tasks of the selected project
    '                   as treeview or as date wise grid, depending on the selected view.
    Protected Sub ddlProject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlProject.SelectedIndexChanged
        ' Every panel and message is reset before the new project is shown, so output from the
        ' previous project or view cannot remain visible.
        Try
            'Hide the treeview, datewise task status , display senction
            divTaskStatusTreeview.Visible = False
            divDateWiseTaskStatus.Visible = False
            divTaskStatus.Visible = False
            lblSuccessMessage.Visible = False
            lblSuccessMessage.InnerText = ""
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""

            ' Index 0 is the "--Select project--" placeholder inserted in
            ' SetDefaultValuesForPageControls. Choosing it leaves everything hidden.
            If (ddlProject.SelectedIndex > 0) Then
                Select Case rdolstViewBy.SelectedValue
                    Case enmViewBy.Treeview
                        'populate treeview
                        divTaskStatus.Visible = True
                        divTaskStatusTreeview.Visible = True
                        PopulateTreeview(ddlProject.SelectedItem.Value)
                    Case enmViewBy.StartDate
                        'populate
                        divTaskStatus.Visible = True
                        divDateWiseTaskStatus.Visible = True
                        ' The order matters. SetPagerFirstPage must run first, because
                        ' PopulateGrid reads PagerCurrentPage to decide which page to fetch.
                        ' PopulatePager runs last, because it uses the PagerMaxPageIndex that
                        ' PopulateGrid sets.
                        GridViewPager1.SetPagerFirstPage()
                        PopulateGrid(enmViewBy.StartDate, ddlProject.SelectedItem.Value)
                        GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
                    Case enmViewBy.FinishDate
                        divTaskStatus.Visible = True
                        divDateWiseTaskStatus.Visible = True
                        GridViewPager1.SetPagerFirstPage()
                        PopulateGrid(enmViewBy.FinishDate, ddlProject.SelectedItem.Value)
                        GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
                End Select
                ' Only this handler makes divDetails visible; the view-by handler does not change
                ' it.
                divDetails.Visible = True
            End If
        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' This method runs in two modes. With only a project number, it loads the root level of the
    ''' tree. When tvw_TreeNode_Expand supplies the expanded node and its number, it loads that
    ''' node's children under it. strSearchNodeTreeID defaults to "-1" and is passed through to the
    ''' tree control unchanged.
    ''' </summary>
    Private Sub PopulateTreeview(ByVal intProjectNo As Integer,
                                 Optional ByVal objParentNode As TreeNode = Nothing,
                                 Optional ByVal intParentNodeNo As Integer = 0,
                                 Optional ByVal strSearchNodeTreeID As String = "-1")
        Dim intLibraryNo As Integer = GetLibraryNoForProject(intProjectNo)
        Dim strTaskGroup As String = ""
        Dim strTaskItem As String = ""

        ' With no parent node this loads the project's top-level tasks. On expansion, only Task
        ' and TaskGroup nodes get children; other node types add nothing.
        If (objParentNode Is Nothing) Then
            Dim ProjectTask_Collection As List(Of ProjectTask) = Nothing

            ' Get the child nodes of project
            ProjectTask_Collection = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)
            ' The check-box hierarchy type is what gives nodes the Checked state that
            ' UpdateTaskStatusForTreeview reads when saving.
            tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Hierarchy_Check_Treeview,
                                                    ProjectTask_Collection,
                                                    "~\Images\Task-group.png",
                                                    "~\Images\Task-Tentative.png",
                                                    objParentNode,
                                                    strSearchNodeTreeID.ToString.Trim)
        Else

            Dim parts As String() = Nothing
            Dim strTaskLibrarySelectedNodeType As HighriseTreeView.enumNodeTypes
            Dim intTaskLibrarySelectedNodeNo As Integer
            Dim strRelativeDir As String = ""
            Dim ProjectTask_Collection As List(Of ProjectTask) = Nothing

            'Get the type and node no for task library treeview
            parts = objParentNode.Value.Split(";"c)
            intTaskLibrarySelectedNodeNo = Convert.ToInt32(parts(1))
            strTaskLibrarySelectedNodeType = Convert.ToInt32(parts(0))
            strRelativeDir = parts(2).ToString.Trim

            Select Case strTaskLibrarySelectedNodeType
                Case HighriseTreeView.enumNodeTypes.Task, HighriseTreeView.enumNodeTypes.TaskGroup
                    ' Get the child nodes of project
                    ProjectTask_Collection = Nothing
                    ' Children are fetched by intParentNodeNo, the number supplied by the expand
                    ' event, and not by the number parsed from the node value.
                    ProjectTask_Collection = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Hierarchy_Check_Treeview,
                                                            ProjectTask_Collection,
                                                            "~\Images\Task-group.png",
                                                            "~\Images\Task-Tentative.png",
                                                            objParentNode,
                                                            strSearchNodeTreeID.ToString.Trim)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The project number falls back to 0 when no item is selected or when the placeholder (value
    ''' 0) is selected. The hidden search id is forwarded so the tree control receives the same
    ''' search target it had before.
    ''' </summary>
    Protected Sub tvw_TreeNode_Expand(ByVal objParentNode As System.Web.UI.WebControls.TreeNode, ByVal intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            Dim intProjectNo As Integer = 0

            If (Not ddlProject.SelectedItem Is Nothing) Then
                If (Not ddlProject.SelectedItem.Value = 0) Then
                    intProjectNo = Convert.ToInt32(ddlProject.SelectedItem.Value)
                End If
            End If

            PopulateTreeview(intProjectNo, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString.Trim)
        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    Private Function GetLibraryNoForProject(ByVal intProjectNo As Integer) As Integer
        ' The library number is looked up for the project together with the GUID of the current
        ' session.
        Return objTaskBL.GetLibraryNoForProject(intProjectNo, SessionManager.GUID)
    End Function

#Region "Set Default Values For Page Controls"
    ' ---------------------------------------------------------------------------
    ' Function declaration for all dropdownlists present in the page.
    ' ---------------------------------------------------------------------------
    Private Sub SetDefaultValuesForPageControls(ByVal strUserName As String)
        ' The project list is filtered by the session GUID and UserId. When the list is empty, the
        ' dropdown is not bound and gets no placeholder, so the SelectedIndex > 0 checks in the
        ' handlers never pass.
        Dim objProjectBL As New ProjectBL()
        Dim dtProject As New DataTable
        dtProject = objProjectBL.GetProjectList(String.Empty, SessionManager.GUID, Session("UserId").ToString)
        'Load Project combo
        If (dtProject.Rows.Count > 0) Then
            ddlProject.DataSource = dtProject
            ddlProject.DataValueField = dtProject.Columns("ProjNo").ToString
            ddlProject.DataTextField = dtProject.Columns("ProjNM").ToString
            ddlProject.DataBind()

            Dim objListItem As New ListItem
            objListItem.Text = "--Select project--"
            ' The placeholder goes in after DataBind at index 0, so real projects start at index
            ' 1.
            objListItem.Value = 0
            ddlProject.Items.Insert(0, objListItem)
        End If

        'Populating task status in rdolstTaskStatus
        Dim intRecordCount As Integer = Constants.TASK_STATUS.Length / 3
        Dim dtTaskStatus As New DataTable
        Dim drTaskStatus As DataRow

        dtTaskStatus.Columns.Add("TaskStatusName", Type.GetType("System.String"))
        dtTaskStatus.Columns.Add("TaskStatusValue", Type.GetType("System.String"))

        For IntRow As Integer = 0 To intRecordCount - 1
            drTaskStatus = dtTaskStatus.NewRow
            drTaskStatus("TaskStatusName") = Constants.TASK_STATUS(IntRow, 0)
            drTaskStatus("TaskStatusValue") = Constants.TASK_STATUS(IntRow, 1)
            dtTaskStatus.Rows.Add(drTaskStatus)
        Next
        rdolstTaskStatus.DataSource = dtTaskStatus
        rdolstTaskStatus.DataValueField = "TaskStatusValue"
        rdolstTaskStatus.DataTextField = "TaskStatusName"
        rdolstTaskStatus.DataBind()
        ' The status with value "1" is the default selection. tvw_TreeNode_NodeSelected resets to
        ' the same value before it loads a task.
        rdolstTaskStatus.SelectedValue = 1

        'Hide the datewise tasks status by default
        divDateWiseTaskStatus.Visible = False
    End Sub
#End Region

#Region "Error Handling"
    ''' <summary>
    ''' The message text shown to the user comes from Services.ErrorHandlingService. If building or
    ''' showing that message throws, the exception text is written straight into the response as a
    ''' fallback.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblSuccessMessage.Visible = False
            lblSuccessMessage.InnerText = ""
            lblErrMessage.Visible = True
            lblErrMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exError As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exError.ToString)
        End Try
    End Sub
#End Region

    '**************************************************************************************************************************************************
    '****************************************************** Save Task Status ********************************************************
    '**************************************************************************************************************************************************

    Protected Sub imgbtnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnSave.Click
        ' Failing validators stop the save before any database update is made.
        Try
            If (Page.IsValid = False) Then
                Exit Sub
            End If

            lblSuccessMessage.Visible = False
            lblSuccessMessage.InnerText = ""
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""

            Select Case rdolstViewBy.SelectedValue
                Case enmViewBy.Treeview

                    'populate treeview
                    Dim boolIsAtLeastOneNodeChecked As Boolean = False
                    ' boolIsAtLeastOneNodeChecked is passed ByRef so that a checked node at any
                    ' depth of the recursion can set it. txtDate is parsed with
                    ' Convert.ToDateTime, so an empty or unparsable date throws and is reported by
                    ' the handler below.
                    UpdateTaskStatusForTreeview(tvw.Nodes, rdolstTaskStatus.SelectedValue, Convert.ToDateTime(txtDate.Text.ToString.Trim), boolIsAtLeastOneNodeChecked)
                    If (boolIsAtLeastOneNodeChecked = False) Then
                        lblErrMessage.Visible = True
                        lblErrMessage.InnerText = "Please select at least one task."
                    End If
                Case enmViewBy.StartDate
                    'populate
                    UpdateTaskStatusForGridview(rdolstTaskStatus.SelectedValue, Convert.ToDateTime(txtDate.Text.ToString.Trim))
                    ' After the update, the grid is fetched again from its first page so that the
                    ' new statuses appear. The tree view branch does not rebuild the tree.
                    GridViewPager1.SetPagerFirstPage()
                    PopulateGrid(enmViewBy.StartDate, ddlProject.SelectedItem.Value)
                    GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
                Case enmViewBy.FinishDate
                    UpdateTaskStatusForGridview(rdolstTaskStatus.SelectedValue, Convert.ToDateTime(txtDate.Text.ToString.Trim))
                    GridViewPager1.SetPagerFirstPage()
                    PopulateGrid(enmViewBy.FinishDate, ddlProject.SelectedItem.Value)
                    GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
            End Select
        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the tree depth-first. A checked node is updated only when it has no child nodes.
    ''' Because children load only on expansion, a checked node that was never expanded counts as a
    ''' leaf and is updated by its own number. A checked node with loaded children is not updated
    ''' itself, but its checked children are.
    ''' </summary>
    Private Sub UpdateTaskStatusForTreeview(ByVal nodes As System.Web.UI.WebControls.TreeNodeCollection,
                                            ByVal intNewTaskStatus As Integer,
                                            ByVal dtDate As Date,
                                            ByRef boolIsAtLeastOneNodeChecked As Boolean)
        Dim ParentNode As Object = Nothing
        Dim CurNode As TreeNode

        Dim parts As String()
        Dim intTaskNo As Integer

        For Each CurNode In nodes
            If CurNode.ChildNodes.Count = 0 And CurNode.Checked = True Then
                'Call update procedure and pass the new task status and task no from the selected nodevalue
                parts = CurNode.Value.Split(";"c)
                ' Only the node number (field 1) is used; the node type in field 0 is not checked
                ' here.
                intTaskNo = Convert.ToInt32(parts(1))

                'Update the task status and startdate/ finishdate
                objTaskBL.UpdateTaskStatus(intTaskNo, intNewTaskStatus, dtDate, Session("username"))
                boolIsAtLeastOneNodeChecked = True

            End If
            'Now recurse through the children
            If CurNode.ChildNodes.Count > 0 Then
                UpdateTaskStatusForTreeview(CurNode.ChildNodes, intNewTaskStatus, dtDate, boolIsAtLeastOneNodeChecked)
            End If
        Next

    End Sub

    '**************************************************************************************************************************************************
    '****************************************************** Populate gridview group by date ********************************************************
    '**************************************************************************************************************************************************

    Private Sub UpdateTaskStatusForGridview(ByVal intNewTaskStatus As Integer,
                                            ByVal dtDate As Date)
        ' The update runs only when a status is selected and the view is StartDate (1) or
        ' FinishDate (2). Only the rows of the grid page currently shown are visited.
        If Not rdolstTaskStatus.SelectedValue Is Nothing Then
            If rdolstViewBy.SelectedValue = 1 Or rdolstViewBy.SelectedValue = 2 Then
                Dim chkSelectTask As CheckBox = Nothing
                Dim objTypeLabel As Label
                Dim boolIsAtLeastOneNodeChecked As Boolean = False

                For Each gvDtwsTaskRow As GridViewRow In gvDatewiseTaskStatus.Rows
                    ' The checkbox and label are found in each row's template. A row without
                    ' chkSelectTask throws, and imgbtnSave_Click reports the error.
                    chkSelectTask = gvDtwsTaskRow.FindControl("chkSelectTask")
                    If chkSelectTask.Checked = True Then
                        objTypeLabel = CType(gvDtwsTaskRow.FindControl("lblTaskNo"), Label)
                        ' A checked row with an empty lblTaskNo still counts as a selection but
                        ' updates nothing.
                        If (Not objTypeLabel.Text.Trim = "") Then
                            objTaskBL.UpdateTaskStatus(Convert.ToInt32(objTypeLabel.Text.Trim), intNewTaskStatus, dtDate, Session("username"))
                        End If
                        boolIsAtLeastOneNodeChecked = True
                    End If
                Next

                ' For the grid, this method sets the "select at least one" message itself. For the
                ' tree, imgbtnSave_Click sets it.
                If (boolIsAtLeastOneNodeChecked = False) Then
                    lblErrMessage.Visible = True
                    lblErrMessage.InnerText = "Please select at least one task."
                End If
            End If
        End If
    End Sub

    Protected Sub tvw_TreeNode_NodeSelected(ByVal objSelectedNode As System.Web.UI.WebControls.TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try
            lblSuccessMessage.Visible = False
            lblSuccessMessage.InnerText = ""
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""

            If (Not objSelectedNode Is Nothing) Then
                Dim parts As String()
                Dim objType As HighriseTreeView.enumNodeTypes
                Dim intTaskNo As Integer
                Dim strType As String
                Dim dtTask As DataTable

                ' The status and date are reset first, so a non-task node, or a task with no
                ' details row, leaves the defaults in place.
                rdolstTaskStatus.SelectedValue = 1
                txtDate.Text = ""

                'Get the type and node no for task library treeview
                strType = ""
                ' Uses the same "type;number;third field" format of node values that
                ' PopulateTreeview parses.
                parts = objSelectedNode.Value.Split(";"c)
                intTaskNo = Convert.ToInt32(parts(1))
                objType = Convert.ToInt32(parts(0))
                strType = parts(2).ToString.Trim


                Select Case objType
                    ' Only plain Task nodes load details. Selecting a TaskGroup node (expanded in
                    ' PopulateTreeview) hides the status panel.
                    Case HighriseTreeView.enumNodeTypes.Task ' Only get task details for tasks, not for the task groups.
                        divTaskStatus.Visible = True
                        dtTask = objTaskBL.GetTaskDetails(intTaskNo)

                        If dtTask Is Nothing = False Then
                            If dtTask.Rows.Count > 0 Then

                                ' Assigning a status value that is not in rdolstTaskStatus throws,
                                ' and the handler below reports the error.
                                rdolstTaskStatus.SelectedValue = Convert.ToInt32(dtTask.Rows(0).Item("Status"))

                                ' The date shown depends on the stored status. Status 4 shows
                                ' ActualStart_Date, status 5 shows Completion_date, and any other
                                ' status shows Start_Date. Each date is formatted day/month/year,
                                ' for example as 05/11/… with the day first.
                                Select Case rdolstTaskStatus.SelectedValue
                                    Case 4
                                        txtDate.Text = Convert.ToDateTime(dtTask.Rows(0).Item("ActualStart_Date")).ToString("dd/MM/yyyy")
                                    Case 5
                                        txtDate.Text = Convert.ToDateTime(dtTask.Rows(0).Item("Completion_date")).ToString("dd/MM/yyyy")
                                    Case Else
                                        txtDate.Text = Convert.ToDateTime(dtTask.Rows(0).Item("Start_Date")).ToString("dd/MM/yyyy")
                                End Select
                            End If
                        End If
                    Case Else
                        divTaskStatus.Visible = False
                End Select

            End If
        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The pager is hidden as well, because PopulateGrid shows it again only when the fetched page
    ''' has rows. When no project is selected, all views stay hidden.
    ''' </summary>
    Protected Sub rdolstViewBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdolstViewBy.SelectedIndexChanged
        Try
            'Hide the treeview, datewise task status , page navigation buttons
            divTaskStatusTreeview.Visible = False
            divDateWiseTaskStatus.Visible = False
            GridViewPager1.Visible = False
            lblSuccessMessage.Visible = False
            lblSuccessMessage.InnerText = ""
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""

            If (ddlProject.SelectedIndex > 0) Then
                Select Case rdolstViewBy.SelectedValue
                    Case enmViewBy.Treeview
                        'populate treeview
                        divTaskStatus.Visible = True
                        divTaskStatusTreeview.Visible = True
                        PopulateTreeview(ddlProject.SelectedItem.Value)
                    Case enmViewBy.StartDate
                        'populate
                        divTaskStatus.Visible = True
                        divDateWiseTaskStatus.Visible = True
                        GridViewPager1.SetPagerFirstPage()
                        PopulateGrid(enmViewBy.StartDate, ddlProject.SelectedItem.Value)
                        GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
                    Case enmViewBy.FinishDate
                        divTaskStatus.Visible = True
                        divDateWiseTaskStatus.Visible = True
                        GridViewPager1.SetPagerFirstPage()
                        PopulateGrid(enmViewBy.FinishDate, ddlProject.SelectedItem.Value)
                        GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
                End Select
            End If
        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches one page of tasks in the order chosen by the view. The dataset is expected to hold
    ''' the page rows in table 0 and the total record count in the first cell of table 1.
    ''' </summary>
    Private Sub PopulateGrid(ByVal enumViewBy As enmViewBy,
                             ByVal intProjectNo As Integer)
        Dim dsTasks As DataSet = Nothing
        Dim dtTasks As New DataTable
        ' The pager's page number is shifted by DataContainerPageIndexPageNumberDifference before
        ' it is sent to the business layer. For example, with a difference of 1, pager page 3 asks
        ' for page 2.
        Dim intCurrentPageNo As Integer = GridViewPager1.PagerCurrentPage - GridViewPager1.DataContainerPageIndexPageNumberDifference

        Select Case enumViewBy
            Case enmViewBy.StartDate
                dsTasks = objTaskBL.GetStartDateWiseTasks(intProjectNo, intCurrentPageNo, GridViewPager1.PagerDataContainerSize)
            Case enmViewBy.FinishDate
                dsTasks = objTaskBL.GetFinishDateWiseTasks(intProjectNo, intCurrentPageNo, GridViewPager1.PagerDataContainerSize)
        End Select

        ' When no dataset comes back, the grid and pager are left as they were.
        If dsTasks Is Nothing = False Then
            ' The pager is hidden first and shown again only when rows exist, so an empty result
            ' leaves it hidden.
            GridViewPager1.Visible = False

            'Calculating total of rows of table to show in pager
            Dim intTotalRecordCount As Integer = 0
            If dsTasks.Tables(1) Is Nothing = False Then
                If dsTasks.Tables(1).Rows.Count > 0 Then
                    intTotalRecordCount = dsTasks.Tables(1).Rows(0).Item(0)
                End If
            End If

            If dsTasks.Tables(0).Rows.Count > 0 Then
                GridViewPager1.PagerRecordCount = intTotalRecordCount
                gvDatewiseTaskStatus.DataSource = dsTasks
                gvDatewiseTaskStatus.DataBind()

                ' The page count is the total divided by the page size, rounded up. For example,
                ' 45 records at 20 per page gives 2.25, which becomes 3 pages.
                Dim dbPageCount As Double = intTotalRecordCount / GridViewPager1.PagerDataContainerSize
                Dim intPageCount As Integer = Math.Ceiling(dbPageCount)
                GridViewPager1.PagerMaxPageIndex = Math.Ceiling(dbPageCount)
                GridViewPager1.Visible = True
            Else
                ' Binding to Nothing clears the rows from the previous project or page.
                gvDatewiseTaskStatus.DataSource = Nothing
                gvDatewiseTaskStatus.DataBind()
            End If
        End If
    End Sub

    '********************************************************************************************************************************
    ' Event fired on clicking navigation buttons
    '***************************************************************************************************************************

    Protected Sub GridViewPager_BindDataContainer() Handles GridViewPager1.BindDataContainer
        'This grid is in edit mode, cancel it
        gvDatewiseTaskStatus.EditIndex = -1
        ' Raised by the pager when the user moves to another page. The grid is rebuilt for the
        ' pager's current page. Any view value other than FinishDate, including Treeview, loads
        ' the start-date grid.
        If rdolstViewBy.SelectedValue = enmViewBy.FinishDate Then
            PopulateGrid(enmViewBy.FinishDate, ddlProject.SelectedItem.Value)
        Else
            PopulateGrid(enmViewBy.StartDate, ddlProject.SelectedItem.Value)
        End If
    End Sub

    ''' <summary>
    ''' Handles the task-name button in the grid and has no Handles clause. The task number comes
    ''' from CommandArgument, and an empty argument leads to a lookup of task 0.
    ''' </summary>
    Protected Sub btnGridTaskName_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim btnGridButton = CType(sender, Button)
        Dim strTaskNo As String = ""
        Dim intTaskNo As Integer = 0

        Dim strCommandName As String = btnGridButton.CommandName
        strTaskNo = btnGridButton.CommandArgument.ToString.Trim
        If (Not (strTaskNo = "")) Then
            intTaskNo = Convert.ToInt32(strTaskNo)
        End If

        ' The status panel is shown before the lookup, so it stays visible even when no details
        ' row is found. Unlike tree selection, the previous status and date are not reset first.
        divTaskStatus.Visible = True
        Dim dtTask As DataTable = objTaskBL.GetTaskDetails(intTaskNo)

        If dtTask Is Nothing = False Then
            If dtTask.Rows.Count > 0 Then
                rdolstTaskStatus.SelectedValue = Convert.ToInt32(dtTask.Rows(0).Item("Status"))

                ' Chooses the date field by the same status rule used for tree nodes:
                ' ActualStart_Date for 4, Completion_date for 5, otherwise Start_Date.
                Select Case rdolstTaskStatus.SelectedValue
                    Case 4
                        txtDate.Text = Convert.ToDateTime(dtTask.Rows(0).Item("ActualStart_Date")).ToString("dd/MM/yyyy")
                    Case 5
                        txtDate.Text = Convert.ToDateTime(dtTask.Rows(0).Item("Completion_date")).ToString("dd/MM/yyyy")
                    Case Else
                        txtDate.Text = Convert.ToDateTime(dtTask.Rows(0).Item("Start_Date")).ToString("dd/MM/yyyy")
                End Select
            End If
        End If

    End Sub

End Class
