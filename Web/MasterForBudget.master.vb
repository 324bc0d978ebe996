' Drives a budget master page where the user picks a project from a drop-down and browses that
' project's tasks and their material, labour, equipment, quality-check, work-order and requisition
' children in a tree control. The project list is bound once on the first request. Choosing a
' project stores it in session and fills the tree's root task level. Expanding a node raises an
' event whose handler decodes the node's semicolon-separated value to decide which list to fetch
' from a shared task business object and hand to the tree. Selecting a node copies parts of its
' value into session, and errors in both tree handlers are logged and reported through one helper.
Imports BusinessLogicLayer
Imports HighriseTreeView
Imports HighriseEntityFramework
Imports System.Text

Partial Public Class MasterForBudget
    Inherits System.Web.UI.MasterPage
    ''' <summary>
    ''' Shared by every tree population call on this page instance, so it is created again with the
    ''' page on each request.
    ''' </summary>
    Dim objTaskBL As New BusinessLogicLayer.TaskBL()

    Protected Sub MasterForBudget_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Binding only on the first request keeps the user's chosen project from being replaced by
        ' a freshly bound list on postbacks.
        If (Not IsPostBack) Then
            GetProjectList()
        End If
    End Sub

    Private Sub GetProjectList()
        Dim objProjectList As New BusinessLogicLayer.ProjectBL()
        Dim dt As New System.Data.DataTable

        ' Needs a UserId in session; the empty first argument and the session GUID are passed
        ' straight through to the project query.
        dt = objProjectList.GetProjectList("", SessionManager.GUID, Session("UserId").ToString)
        ' When no projects come back, the drop-down stays unbound and gets no blank entry.
        If (dt.Rows.Count > 0) Then
            ddlProject.DataSource = dt
            ddlProject.DataValueField = dt.Columns("ProjNo").ToString()
            ddlProject.DataTextField = dt.Columns("ProjNM").ToString()
            ddlProject.DataBind()
            ' A blank entry with value 0 goes on top after binding, so no project starts selected;
            ' the expand handler treats 0 as no selection and falls back to project 1.
            Dim item As New System.Web.UI.WebControls.ListItem
            item.Text = ""
            item.Value = 0
            ddlProject.Items.Insert(0, item)


        End If
    End Sub

    Protected Sub ddlProject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlProject.SelectedIndexChanged
        ' The value is kept in session as the item's string, then the tree is rebuilt from its
        ' root with parent number 0 and search id "-1". Picking the blank entry passes project 0.
        Session("ProjectNo") = ddlProject.SelectedItem.Value
        PopulateTreeview(CInt(ddlProject.SelectedItem.Value), Nothing, 0, "-1")
    End Sub

    ''' <summary>
    ''' Fills one level of the tree. With no parent node it loads the project's top tasks; otherwise
    ''' the parent's value is read as "type;parentId;id", and the type picks which child list to
    ''' fetch and which icons to use.
    ''' </summary>
    Private Sub PopulateTreeview(ByVal intProjectNo As Integer, Optional ByVal objParentNode As System.Web.UI.WebControls.TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")
        Dim intLibraryCode As Integer

        ' The library number is fetched on every call, though only the material, labour and
        ' equipment branches use it.
        intLibraryCode = GetLibraryNoForProject(intProjectNo, SessionManager.GUID)

        Dim strTypeName As String = ""
        Dim strTypeNo As String = ""
        If (objParentNode Is Nothing) Then
            Dim lstTaskForSelectedProject As List(Of ProjectTask) = Nothing
            lstTaskForSelectedProject = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)

            tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Task, lstTaskForSelectedProject, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
        Else
            ' For example "3;12;AB" gives type 3, parent id 12 and id "AB"; a value with fewer
            ' than three parts throws an index error that reaches the caller.
            Dim values As String() = objParentNode.Value.Split(";")
            Dim intParentID As Integer = Convert.ToInt32(values(1))
            Dim objNodeType As HighriseTreeView.enumNodeTypes = CType(Convert.ToInt32(values(0)), HighriseTreeView.enumNodeTypes)
            Dim strID As String = ""
            strID = values(2).ToString().Trim()
            Select Case objNodeType
                ' Folders and tasks look up child tasks by the node number from the event, not by
                ' the parent id parsed from the value.
                Case HighriseTreeView.enumNodeTypes.ProjectFolder, HighriseTreeView.enumNodeTypes.ProjectTask

                    Dim lstTaskForSelectedProject As List(Of ProjectTask) = Nothing
                    lstTaskForSelectedProject = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Task, lstTaskForSelectedProject, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
                ' Material, labour and equipment requirements are fetched by parent id together
                ' with the library number, while quality checks use the parent id alone.
                Case HighriseTreeView.enumNodeTypes.Material
                    Dim lstMaterial As List(Of MaterialLibrary) = Nothing
                    lstMaterial = objTaskBL.GetMaterialRequirementForTaskAndLibrary(intParentID, intLibraryCode)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Material, lstMaterial, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
                Case HighriseTreeView.enumNodeTypes.Labour
                    Dim lstLabour As List(Of Labour) = Nothing
                    lstLabour = objTaskBL.GetLabourRequirementForTaskAndLibrary(intParentID, intLibraryCode)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Labour, lstLabour, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
                Case HighriseTreeView.enumNodeTypes.Equipment
                    Dim lstEquipment As List(Of EquipmentLibrary) = Nothing
                    lstEquipment = objTaskBL.GetEquipmentRequirementForTaskAndLibrary(intParentID, intLibraryCode)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Equipment, lstEquipment, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
                Case HighriseTreeView.enumNodeTypes.QualityCheck
                    Dim lstQualitycheck As List(Of QualityCheck) = Nothing
                    lstQualitycheck = objTaskBL.GetQCRequirementForTask(intParentID)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.QualityCheck, lstQualitycheck, "~\Images\quality-check-group.png", "~\Images\quality-check.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
                ' The third part is itself underscore-separated: for "34_x_56" the task is 34 and
                ' the labour library number 56, with the middle part ignored. Work orders and
                ' requisitions get no icons.
                Case HighriseTreeView.enumNodeTypes.LabourWorkOrders
                    Dim strAttributeValues As String = values(2)
                    Dim arrAttributeValues As String() = strAttributeValues.Split("_")
                    Dim intTaskNo As Integer = CInt(arrAttributeValues(0))
                    Dim intCodeLibLabourNo As Integer = CInt(arrAttributeValues(2))
                    Dim lstWorkOrders As List(Of WorkOrder) = Nothing

                    lstWorkOrders = objTaskBL.GetWorkOrdersForTaskAndLabour(intTaskNo, intCodeLibLabourNo)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.WorkOrder, lstWorkOrders, "", "", objParentNode, strSearchNodeTreeID.ToString().Trim())

                ' Same underscore layout as work orders, with the last part read as the material
                ' library number. Any node type not listed in this Select adds no children.
                Case HighriseTreeView.enumNodeTypes.MaterialRequisitions
                    Dim strAttributeValues As String = values(2)
                    Dim arrAttributeValues As String() = strAttributeValues.Split("_")
                    Dim intTaskNo As Integer = CInt(arrAttributeValues(0))
                    Dim intCodeLibMaterialNo As Integer = CInt(arrAttributeValues(2))

                    Dim lstRequisitions As List(Of Requisition) = Nothing

                    lstRequisitions = objTaskBL.GetRequisitionsForTaskAndMaterial(intTaskNo, intCodeLibMaterialNo)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Requisition, lstRequisitions, "", "", objParentNode, strSearchNodeTreeID.ToString().Trim())


            End Select
        End If
    End Sub

    Protected Sub tvw_TreeNode_Expand(ByVal objParentNode As System.Web.UI.WebControls.TreeNode, ByVal intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            'The hidden field below is used to Select the treeview node after returning after postback
            hdnNodeValuePath.Value = objParentNode.ValuePath
            'Populate treeview but  pass the hidden field that stores the tag for the current row in treeview as an optional parameter
            'Whenever the treeview is populated, the system checks the nodes that needs to be expanded from the list of tags
            'passed. So nodes get expanded and finally the highlighted node is selected from the saved value path
            'of the node stored in the hdnNodeValuePath hidden field 
            Dim ProjectNo As Integer = 1
            ' Project 1 is used when nothing or the blank entry is selected; otherwise the
            ' drop-down's value is converted to an integer.
            If Not Me.ddlProject.SelectedItem Is Nothing Then
                If Me.ddlProject.SelectedItem.Value <> 0 Then
                    ProjectNo = Convert.ToInt32(Me.ddlProject.SelectedItem.Value)
                End If
            End If

            ' The search tree id comes from hdnSearchNodeTreeID, trimmed, rather than the "-1"
            ' used when a project is first chosen.
            PopulateTreeview(ProjectNo, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString().Trim())
        Catch ex As Exception
            ' Failures are not rethrown: they are logged with the session user name and the
            ' configured connection string, and a heading is written to the response.
            Dim strUser As New StringBuilder
            strUser.Append("User=" & Session("username"))
            strUser.Append("; Connstr=" & System.Configuration.ConfigurationManager.ConnectionStrings("HighriseEnggWebConnectionString").ToString())
            ExceptionHandler(ex, strUser.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Returns 64 for any project and GUID; both arguments are ignored.
    ''' </summary>
    Private Function GetLibraryNoForProject(ByVal intProjectNo As Integer, ByVal intGuid As Integer) As Integer
        Return 64
    End Function

    ''' <summary>
    ''' Stores the second part of the selected node's value as an integer TaskNo and the third part
    ''' as TreeId in session; a null node leaves both untouched.
    ''' </summary>
    Protected Sub TreeNodeSelected(ByVal objSelectedNode As System.Web.UI.WebControls.TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Dim strHighriseNodeAttributeValues As String()
        Try
            Dim strTypeName As String = ""
            If Not objSelectedNode Is Nothing Then
                strHighriseNodeAttributeValues = objSelectedNode.Value.Split(";")
                ' A non-numeric second part throws before either session value is written, so both
                ' keep their earlier values.
                Session("TaskNo") = Convert.ToInt32(strHighriseNodeAttributeValues(1))
                Session("TreeId") = strHighriseNodeAttributeValues(2).ToString()

            End If
        Catch ex As Exception
            Dim strUser As New StringBuilder
            strUser.Append("User=" & Session("username"))
            ' Unlike the expand handler, this log line also carries the current project from
            ' session.
            strUser.Append("; CurrentProject=" & Session("CurrentProject"))
            strUser.Append("; Connstr=" & System.Configuration.ConfigurationManager.ConnectionStrings("HighriseEnggWebConnectionString").ToString())
            ExceptionHandler(ex, strUser.ToString())
        End Try


    End Sub

    ''' <summary>
    ''' Passes the exception and extra text to the error handling service, then writes a fixed red
    ''' heading. If logging itself throws, the heading is written together with that second
    ''' exception's full text, and the original exception is not shown.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            Services.ErrorHandlingService(ex, strAdditionalInfo)
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />")
        Catch ex1 As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & ex1.ToString())
        End Try
    End Sub
End Class
