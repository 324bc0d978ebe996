' Lets a user choose a project, optionally a node in its task tree, one of three variance reports
' and, for two of them, a cost category, then opens that report in a new browser window. Selecting
' a project enables the report radio buttons and loads both the tree and the category list. Tree
' events store the chosen task in hidden fields (hdTaskNo, hdTreeId, hdSelectedItem), and the
' print handler reads those fields back. On print, variance rows are first written through
' ReportBL, and then a startup script opens ReportViewer.aspx with every selection in its query
' string.
Imports System.Data
Imports System.Web
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports BusinessLogicLayer
Imports HighriseEntityFramework

Partial Class ReportPages_TaskVarianceReport
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Page-level TaskBL instance used by GetLibraryNoForProject and PopulateTreeview;
    ''' GetCategoryList declares its own local instance of the same name, which hides this one.
    ''' </summary>
    Dim objTaskBL As New TaskBL

#Region "Page Events"
    ''' <summary>
    ''' Load event of the page. Populates the project list, treeview and report options on first load
    ''' </summary>
    Protected Sub ReportPages_TaskVarianceReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' All initial state is set only on the first request; postbacks keep control state,
            ' and the change handlers below update it.
            If IsPostBack = False Then

                ' The report choices stay disabled until a valid project (value greater than 0) is
                ' selected, either from the query string here or later in
                ' ddlProjectList_SelectedIndexChanged.
                rbtnTaskVariance.Enabled = False
                rbtnMatLabVariance.Enabled = False
                rbtnTaskVarianceSummary.Enabled = False

                'Load the project dropdown
                GetProjectList()

                ' GetProjectList must already have bound the dropdown, because SelectedValue can
                ' only select a project number that is present in the list.
                If Request.QueryString("Projectno") IsNot Nothing Then
                    ddlProjectList.SelectedValue = Convert.ToInt32(Request.QueryString("Projectno"))

                    ' The placeholder item has value 0, so a Projectno of 0 leaves the tree
                    ' unloaded and the report buttons disabled.
                    If ddlProjectList.SelectedValue > 0 Then
                        'Populate treeview 
                        PopulateTreeview(CInt(ddlProjectList.SelectedItem.Value))
                        rbtnTaskVariance.Enabled = True
                        rbtnMatLabVariance.Enabled = True
                        rbtnTaskVarianceSummary.Enabled = True
                    End If
                End If

                ' Runs after the project is restored so that categories come from the selected
                ' project's library.
                GetCategoryList()

                If Request.QueryString("SelectedItem") IsNot Nothing Then
                    ' The string from the query string is compared with the enum values, so
                    ' SelectedItem=2 checks the summary button and SelectedItem=3 checks the
                    ' MatLab button with the category controls hidden.
                    Select Case Request.QueryString("SelectedItem")
                        Case ReportOptions.TaskVariance
                            rbtnTaskVariance.Checked = True
                            If Request.QueryString("SelectedCategory") IsNot Nothing Then
                                lblCategory.Visible = True
                                ddlCategory.Visible = True
                                divDetail.Visible = True

                                ' The category is restored only when a category is also given, and
                                ' only for the two task reports, which are the ones that use it at
                                ' print time.
                                ddlCategory.SelectedValue = Request.QueryString("SelectedCategory")
                            End If
                        Case ReportOptions.TaskVarianceSummary
                            rbtnTaskVarianceSummary.Checked = True
                            If Request.QueryString("SelectedCategory") IsNot Nothing Then
                                lblCategory.Visible = True
                                ddlCategory.Visible = True
                                divDetail.Visible = True

                                ddlCategory.SelectedValue = Request.QueryString("SelectedCategory")
                            End If
                        Case ReportOptions.MatLabVariance
                            rbtnMatLabVariance.Checked = True
                            lblCategory.Visible = False
                            ddlCategory.Visible = False
                            divDetail.Visible = False
                    End Select
                End If

            End If
        Catch ex As Exception
            'annotate the exception with additional information and handle it
            Dim sbErrorInfo As System.Text.StringBuilder = New System.Text.StringBuilder()
            ' Context added to the logged error so that the failure can be traced to a user and
            ' project.
            sbErrorInfo.Append("User=" & Session("username"))
            sbErrorInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sbErrorInfo.ToString)
        End Try
    End Sub

#End Region
#Region "User defined Functions"

    ''' <summary>
    ''' Get the project list from the database
    ''' </summary>
    Private Sub GetProjectList()
        Dim objProjectBL As New ProjectBL
        Dim dtProjectList As New DataTable

        ' The returned table must contain ProjNo and ProjNM columns, which are bound below as
        ' value and text.
        dtProjectList = objProjectBL.GetProjectList("", SessionManager.GUID, Session("UserId").ToString)

        ' If no projects are returned, the dropdown is left unbound and gets no placeholder item.
        If dtProjectList.Rows.Count > 0 Then
            ddlProjectList.DataSource = dtProjectList
            ddlProjectList.DataValueField = dtProjectList.Columns("ProjNo").ToString
            ddlProjectList.DataTextField = dtProjectList.Columns("ProjNM").ToString
            ddlProjectList.DataBind()


            ' The placeholder at index 0 has value 0; the checks on load, on project change, on
            ' print and in GetCategoryList treat 0 as meaning no project is selected.
            Dim lst As ListItem = New ListItem()
            lst.Text = "--Select project--"
            lst.Value = 0
            ddlProjectList.Items.Insert(0, lst)


        End If
    End Sub
    ''' <summary>
    ''' These numbers are also the integers used for intSelectedReport, for ReportId in the viewer
    ''' URL and for the SelectedItem query-string value read on load.
    ''' </summary>
    Private Enum ReportOptions
        TaskVariance = 1
        TaskVarianceSummary = 2
        MatLabVariance = 3
    End Enum
    ''' <summary>
    ''' Print event opens the selected report in the report viewer
    ''' </summary>
    Protected Sub imgbtnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnPrint.Click
        ' Validates the selections, writes the report rows, then builds the viewer URL and
        ' registers a script that opens it.
        Try

            Dim objreportBL As New ReportBL
            Dim script As String
            Dim HostName As String
            Dim FileName As String
            Dim intSelectedReport As Integer

            ' The placeholder value "0" converts to 0, so the user must pick a real project before
            ' anything is written.
            If CDbl(ddlProjectList.SelectedItem.Value) = 0 Then
                lblMessage.Visible = True
                lblMessage.InnerText = "Please select the project"
                Exit Sub
            End If

            ' The buttons are tested in order, so if more than one were checked, the last test
            ' that matches decides; MatLab therefore wins over the others.
            intSelectedReport = 0
            If rbtnTaskVariance.Checked Then
                intSelectedReport = 1
            End If
            If rbtnTaskVarianceSummary.Checked Then
                intSelectedReport = 2
            End If

            If rbtnMatLabVariance.Checked Then
                intSelectedReport = 3
            End If

            If intSelectedReport = 0 Then
                lblMessage.Visible = True
                lblMessage.InnerText = "Please select the report"
                Exit Sub
            End If

            ' The viewer reads this user's variance rows, so they are written for this project first (as on
            ' EngineeringReports, without the date and status filter).
            objreportBL.TaskVaraince_Insert(CInt(hdTaskNo.Value), Convert.ToString(Session("username")), IIf(intSelectedReport = ReportOptions.MatLabVariance, 1, 0),
                                            CInt(ddlProjectList.SelectedItem.Value), Session("CompName").ToString, "", 0, New Date(1900, 1, 1), New Date(2099, 1, 1), SessionManager.GUID, 0)

            ' When no tree node was chosen, the task number becomes the project number followed by
            ' a dot (project 12 gives "12."), and this value is passed to the viewer as Taskno.
            ' The insert above has already run with the original value.
            If hdTaskNo.Value = 0 Then
                hdTaskNo.Value = ddlProjectList.SelectedItem.Value & "."
            End If

            HostName = Session("CompName").ToString
            Dim categoryID As Integer
            ' Only the two task reports send the chosen category; the MatLab report always sends
            ' 0, which matches the reset in rbtnMatLabVariance_CheckedChanged.
            If intSelectedReport = ReportOptions.TaskVariance Or intSelectedReport = ReportOptions.TaskVarianceSummary Then
                categoryID = ddlCategory.SelectedItem.Value
            Else
                categoryID = 0
            End If
            FileName = "VarianceReport"
            ' Free-text values are URL-encoded; for example, a host name "A B" becomes "A+B".
            ' ReportId and SelectedCategory are integers, so they are appended without encoding.
            Dim strReportUrl As String = "../ReportViewer.aspx?hostname=" & HttpUtility.UrlEncode(HostName) & "&FileName=" & HttpUtility.UrlEncode(FileName) & _
                                       "&ProjectNo=" & HttpUtility.UrlEncode(ddlProjectList.SelectedItem.Value) & _
                                        "&ReportId=" & CStr(intSelectedReport) & _
                                       "&login_name=" & HttpUtility.UrlEncode(Convert.ToString(Session("username"))) & _
                                       "&Taskno=" & HttpUtility.UrlEncode(hdTaskNo.Value) & _
                                       "&ProjectName=" & HttpUtility.UrlEncode(ddlProjectList.SelectedItem.Text.Trim) & _
                                       "&SelectedCategory=" & categoryID & _
                                       "&strSelectedItem=" & HttpUtility.UrlEncode(hdSelectedItem.Value)
            ' JavaScriptStringEncode escapes quotes and backslashes in the URL so that they cannot
            ' end the JavaScript string literal passed to window.open.
            script = "<script language ='javascript' type ='text/javascript'>" + "window.open('" & HttpUtility.JavaScriptStringEncode(strReportUrl) & _
                                           "','_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');" & "</script>"

            ' The script runs when the page loads in the browser after this postback; the key "r"
            ' means only one such block is registered for this page type.
            Page.ClientScript.RegisterStartupScript(Me.GetType, "r", script)
        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception
            'annotate the exception with additional information and handle it
            Dim sbErrorInfo As System.Text.StringBuilder = New System.Text.StringBuilder()
            sbErrorInfo.Append("User=" & Session("username"))
            sbErrorInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sbErrorInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Changing the project resets the task selection, so a print right after a project change
    ''' covers the whole project.
    ''' </summary>
    Protected Sub ddlProjectList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlProjectList.SelectedIndexChanged
        lblMessage.Visible = False
        lblMessage.InnerText = String.Empty

        ' The report buttons are enabled only for a real project; the placeholder value 0 disables
        ' them again.
        If ddlProjectList.SelectedValue > 0 Then
            rbtnTaskVariance.Enabled = True
            rbtnMatLabVariance.Enabled = True
            rbtnTaskVarianceSummary.Enabled = True
        Else
            rbtnTaskVariance.Enabled = False
            rbtnMatLabVariance.Enabled = False
            rbtnTaskVarianceSummary.Enabled = False
        End If
        'Populate treeview 
        PopulateTreeview(CInt(ddlProjectList.SelectedItem.Value))
        ' Rebinds the categories, because each project can map to a different library.
        GetCategoryList()

        If ddlProjectList.SelectedValue > 0 Then
            divDetails.Visible = True
        Else
            divDetails.Visible = False
        End If
        ' Clears the node chosen under the previous project; hdTaskNo "0" triggers the
        ' project-number fallback in the print handler.
        lblTaskDetails.Text = "All"
        hdTaskNo.Value = "0"
    End Sub
    ''' <summary>
    ''' Gets the library number for the given project
    ''' </summary>
    ''' <param name="intProjectNo">Project number</param>
    ''' <param name="intGUID">GUID of the current session</param>
    ''' <returns>Library number of the given project</returns>
    Private Function GetLibraryNoForProject(intProjectNo As Integer, intGUID As Integer) As Integer
        ' Passes the call straight to TaskBL; PopulateTreeview stores the result in hdLibno and
        ' uses it to load material, labour and equipment nodes.
        Return objTaskBL.GetLibraryNoForProject(intProjectNo, intGUID)
    End Function
    ''' <summary>
    ''' Populates the treeview control for the given project
    ''' </summary>
    ''' <param name="intProjectNo">Project number</param>
    ''' <param name="objParentNode">Parent node to be exapaned on postback</param>
    ''' <param name="intParentNodeNo">Value of parent node to be expanded</param>
    ''' <param name="strSearchNodeTreeID">TreeID of requested node, when loading from search</param>
    Private Sub PopulateTreeview(intProjectNo As Integer, Optional objParentNode As TreeNode = Nothing, Optional intParentNodeNo As Integer = 0, Optional strSearchNodeTreeID As String = "-1")
        ' With no parent node, the whole task list is loaded for the project; with a parent node,
        ' only the children of that node are loaded, and their kind depends on the type encoded in
        ' the node value.
        Dim intLibraryNo As Integer
        intLibraryNo = GetLibraryNoForProject(intProjectNo, SessionManager.GUID)
        ' The library number is saved to a hidden field so that it survives the postback.
        hdLibno.Value = intLibraryNo
        If objParentNode Is Nothing Then

            Dim lstTaskList As List(Of HighriseEntityFramework.ProjectTask) = Nothing

            ' When called from load or a project change, intParentNodeNo keeps its default of 0.
            lstTaskList = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)

            ' for the PopulateHighriseEngineeringTreeview to show the seleced tree ID as selected, if a search is done
            tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Task, lstTaskList, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString.Trim)


        Else

            Dim strarrParentNodeInfo() As String
            Dim enumParentNodeType As HighriseTreeView.enumNodeTypes
            Dim intParentNodeID As Integer
            Dim strNodeID As String = ""

            ' A node value holds the node type, the numeric ID and the tree ID, separated by
            ' semicolons; for example, "t;42;1.3" gives ID 42 and tree ID "1.3". The value needs
            ' at least three parts, or the index below throws and the exception reaches the
            ' caller's handler.
            strarrParentNodeInfo = objParentNode.Value.Split(";")

            intParentNodeID = Convert.ToInt32(strarrParentNodeInfo(1))
            enumParentNodeType = CType(Convert.ToInt32(strarrParentNodeInfo(0)), HighriseTreeView.enumNodeTypes)
            strNodeID = strarrParentNodeInfo(2).ToString.Trim
            hdTreeId.Value = strNodeID

            Select Case enumParentNodeType
                Case HighriseTreeView.enumNodeTypes.ProjectTask, HighriseTreeView.enumNodeTypes.TentativeProjectTask
                    Dim lstSubTasksWithoutCOs As List(Of HighriseEntityFramework.ProjectTask) = Nothing

                    ' Task and tentative-task children are fetched with intParentNodeNo from the
                    ' expand event, not with the ID parsed from the node value.
                    lstSubTasksWithoutCOs = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)

                    'Sub task node for task node was clicked. Show subtask child nodes
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Task, lstSubTasksWithoutCOs, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case HighriseTreeView.enumNodeTypes.MaterialRequirementsGroup
                    Dim lstMaterialRequirement As List(Of HighriseEntityFramework.MaterialLibrary) = Nothing

                    ' Material, labour and equipment groups are looked up by the parsed task ID
                    ' together with the project's library number.
                    lstMaterialRequirement = objTaskBL.GetMaterialRequirementForTaskAndLibrary(intParentNodeID, intLibraryNo)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.MaterialRequirement, lstMaterialRequirement, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case HighriseTreeView.enumNodeTypes.LabourRequirementsGroup
                    Dim lstLabourRequirement As List(Of HighriseEntityFramework.Labour) = Nothing
                    lstLabourRequirement = objTaskBL.GetLabourRequirementForTaskAndLibrary(intParentNodeID, intLibraryNo)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.LabourRequirement, lstLabourRequirement, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case HighriseTreeView.enumNodeTypes.EquipmentRequirementsGroup
                    Dim lstEquipmentRequirement As List(Of HighriseEntityFramework.EquipmentLibrary) = Nothing

                    lstEquipmentRequirement = objTaskBL.GetEquipmentRequirementForTaskAndLibrary(intParentNodeID, intLibraryNo)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.EquipmentRequirement, lstEquipmentRequirement, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case HighriseTreeView.enumNodeTypes.QualityCheckList
                    Dim lstQCRequirement As List(Of HighriseEntityFramework.QualityCheck) = Nothing

                    ' Quality checks depend only on the task ID, without a library number.
                    lstQCRequirement = objTaskBL.GetQCRequirementForTask(intParentNodeID)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.QualityCheck, lstQCRequirement, "~\Images\quality-check-group.png", "~\Images\quality-check.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case HighriseTreeView.enumNodeTypes.WorkOrder
                    Dim arrstr As String()
                    Dim intWo_Id As Integer
                    Dim intLabour_Id As Integer
                    Dim strWorkorder As String
                    Dim lstWo As List(Of BusinessLogicLayer.WorkOrder) = Nothing

                    ' For work orders, the tree ID part is itself split on underscores: "15_3_8"
                    ' gives work order 15 and labour 8, and the middle part is ignored. It needs
                    ' at least three parts.
                    strWorkorder = strarrParentNodeInfo(2)
                    arrstr = strWorkorder.Split("_")
                    intWo_Id = arrstr(0)
                    intLabour_Id = arrstr(2)

                    lstWo = objTaskBL.GetWorkOrdersForTaskAndLabour(intWo_Id, intLabour_Id)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.WorkOrder, lstWo, "", "", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case HighriseTreeView.enumNodeTypes.Requisition
                    Dim arrstr As String()
                    Dim intReq_Id As Integer
                    Dim strRequisition As String

                    Dim intMaterial_Id As Integer
                    Dim lstReq As List(Of BusinessLogicLayer.Requisition) = Nothing

                    ' Requisition tree IDs use the same underscore layout: the first part is the
                    ' requisition and the third is the material.
                    strRequisition = strarrParentNodeInfo(2)
                    arrstr = strRequisition.Split("_")
                    intReq_Id = arrstr(0)
                    intMaterial_Id = arrstr(2)


                    lstReq = objTaskBL.GetRequisitionsForTaskAndMaterial(intReq_Id, intMaterial_Id)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Requisition, lstReq, "", "", objParentNode, strSearchNodeTreeID.ToString.Trim)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Tree node expand event
    ''' </summary>
    ''' <param name="objParentNode">Parent node to be exapaned on post back</param>
    ''' <param name="intParentNodeNo">Value of parent node to be expanded</param>
    Protected Sub tvw_TreeNode_Expand(ByVal objParentNode As System.Web.UI.WebControls.TreeNode, ByVal intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            ' The value path of the expanded node is kept in a hidden field across the postback.
            hdnNodeValuePath.Value = objParentNode.ValuePath
            'Perform the same actions as page load, except the TreeView is populated with the selected TaskNo
            Dim intProjectNo As Integer = 1

            If ddlProjectList.SelectedItem IsNot Nothing Then
                If Not ddlProjectList.SelectedItem.Value = 0 Then
                    intProjectNo = Convert.ToInt32(ddlProjectList.SelectedItem.Value)
                End If
            End If
            'Populate treeview 
            PopulateTreeview(intProjectNo, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString.Trim)
        Catch ex As Exception
            'annotate the exception with additional information
            Dim sbErrorInfo As System.Text.StringBuilder = New System.Text.StringBuilder()
            sbErrorInfo.Append("User=" & Session("username"))
            sbErrorInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sbErrorInfo.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The selected node event
    ''' </summary>
    ''' <param name="objSelectedNode">Node selected in the treeview</param>
    Protected Sub TreeNodeSelected(ByVal objSelectedNode As System.Web.UI.WebControls.TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try
            Dim objCategoryBudgetBL As New BusinessLogicLayer.CategoryBudgetBL
            Dim dtTask As New DataTable
            Dim arrstr As String()
            Dim strTaskDetails As String = ""


            If Not objSelectedNode Is Nothing Then
                arrstr = objSelectedNode.Value.Split(";")

                ' Uses the same "type;ID;treeID" layout as in PopulateTreeview; the ID becomes the
                ' task number printed, and the node text replaces "All" in the label.
                hdTaskNo.Value = Convert.ToInt32(arrstr(1))
                hdTreeId.Value = arrstr(2).ToString
                lblTaskDetails.Text = objSelectedNode.Text
            End If

            ' The node text is sent to the viewer as strSelectedItem.
            hdSelectedItem.Value = objSelectedNode.Text
        Catch ex As Exception
            'annotate the exception with additional information and handle it
            Dim sbErrorInfo As New System.Text.StringBuilder
            sbErrorInfo.Append("User=" & Session("username"))
            sbErrorInfo.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sbErrorInfo.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Display the error message by using the error handling service
    ''' </summary>
    ''' <param name="ex">Exception</param>
    ''' <param name="strAdditionalInfo">Any additional information</param>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional strAdditionalInfo As String = "")
        Try
            lblMessage.Visible = True
            ' The error service returns the message that is shown in the page label.
            lblMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)

        Catch exInternal As Exception
            ' If showing the message fails as well, the raw exception text is written directly to
            ' the response.
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exInternal.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' The MatLab report does not use a category, so the controls are hidden and the selection is
    ''' set back to the blank item with value 0, which the print handler sends for this report
    ''' anyway.
    ''' </summary>
    Protected Sub rbtnMatLabVariance_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbtnMatLabVariance.CheckedChanged
        lblCategory.Visible = False
        ddlCategory.Visible = False
        ddlCategory.SelectedValue = 0

        divDetail.Visible = False
    End Sub


    ''' <summary>
    ''' Loads the categories for the selected project's library into ddlCategory, with a blank item
    ''' at the top.
    ''' </summary>
    Private Sub GetCategoryList()
        Dim objTaskBL As New TaskBL
        Dim objReportBL As New ReportBL
        Dim dtblList As DataTable
        ' Assigning Nothing to an Integer gives 0.
        Dim intLibNo As Integer = Nothing
        Dim lst As ListItem
        ' For the placeholder project, nothing is loaded, and the dropdown keeps whatever items it
        ' had before.
        If ddlProjectList.SelectedItem.Value > 0 Then
            intLibNo = objTaskBL.GetLibraryNoForProject(CInt(ddlProjectList.SelectedItem.Value), SessionManager.GUID)
            dtblList = objReportBL.GetCategoryListLibraryWise(intLibNo)
            ' The blank item with value 0 is inserted only when categories exist, and it means
            ' that no category is chosen.
            If dtblList.Rows.Count > 0 Then
                ddlCategory.DataSource = dtblList
                ddlCategory.DataTextField = dtblList.Columns("Category_Name").ToString
                ddlCategory.DataValueField = dtblList.Columns("Category_Code").ToString
                ddlCategory.DataBind()

                lst = New ListItem()
                lst.Text = ""
                lst.Value = 0
                ddlCategory.Items.Insert(0, lst)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both task reports reload the category list first, so that the blank item with value 0 is
    ''' present, then show the category controls with that blank item selected.
    ''' </summary>
    Protected Sub rbtnTaskVariance_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbtnTaskVariance.CheckedChanged

        GetCategoryList()

        lblCategory.Visible = True
        ddlCategory.Visible = True
        ddlCategory.SelectedValue = 0
        divDetail.Visible = True
    End Sub

    ''' <summary>
    ''' Same steps as rbtnTaskVariance_CheckedChanged: reload the categories, show the controls and
    ''' select the blank item with value 0.
    ''' </summary>
    Protected Sub rbtnTaskVarianceSummary_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbtnTaskVarianceSummary.CheckedChanged
        GetCategoryList()

        lblCategory.Visible = True
        ddlCategory.Visible = True

        ddlCategory.SelectedValue = 0
        divDetail.Visible = True

    End Sub

#End Region

End Class
