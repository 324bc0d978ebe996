' Fills a project dropdown on the first request and then builds a task tree for the chosen project
' in the tvw control. Choosing a project rebuilds the top level of the tree. Expanding a node
' calls PopulateTreeview again with that node, and the node's Value decides whether child tasks or
' a task's dependencies are loaded. A hidden search field makes every load rebuild the tree while
' its value is not "-1". Each handler passes its exceptions to ExceptionHandler, which logs the
' error and writes an error heading into the response.
Imports System
Imports System.Text
Imports System.Web.UI
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports HighriseTreeView

Partial Class Transactions_ProjectSchedule
    Inherits PageBase

    ''' <summary>
    ''' Task business object created once per page instance and shared by GetLibraryNoForProject and
    ''' every PopulateTreeview call.
    ''' </summary>
    Dim objTaskBL As New BusinessLogicLayer.TaskBL
    Dim objTaskLib As New BusinessLogicLayer.TaskLibraryBL

    Protected Overrides Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        Try
            If Not IsPostBack Then
                FillProjectList()
            End If

            ' "-1" marks that no search node is pending; any other value rebuilds the tree on each
            ' load, postbacks included, and passes the value on as the search tree ID.
            If hdnSearchNodeTreeID.Value <> "-1" Then
                Dim intProjectNo As Integer = 0
                If Me.ddlProject.SelectedItem IsNot Nothing Then
                    ' If the "Select" placeholder is chosen, its value 0 is passed as the project
                    ' number.
                    PopulateTreeview(CInt(Me.ddlProject.SelectedValue), Nothing, Nothing, hdnSearchNodeTreeID.Value.ToString.Trim)
                End If

            End If
        Catch ex As Exception
            Dim sbAddInfo As New StringBuilder()
            sbAddInfo.Append("User=" & Me.Session("username"))
            ExceptionHandler(ex, sbAddInfo.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Fill Project List in combo
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillProjectList()
        Dim dt As New DataTable
        Dim objProjectBL As New BusinessLogicLayer.ProjectBL
        ' The list is filtered by the session GUID and the current user's id.
        dt = objProjectBL.GetProjectList("", SessionManager.GUID, Me.Session("UserId").ToString)
        If Not IsNothing(dt) Then
            If dt.Rows.Count > 0 Then
                ' The dropdown is cleared and rebuilt only when rows come back; a null or empty
                ' table leaves the existing items in place.
                Me.ddlProject.Items.Clear()
                Me.ddlProject.Items.Add(New ListItem("Select", CStr(0)))
                ' AppendDataBoundItems keeps the placeholder at the top, ahead of the bound
                ' project rows.
                ddlProject.AppendDataBoundItems = True
                ddlProject.DataSource = dt
                ddlProject.DataValueField = "ProjNo"
                ddlProject.DataTextField = "ProjNM"
                ddlProject.DataBind()
            End If
        End If

    End Sub
    Protected Sub ddlProject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlProject.SelectedIndexChanged
        Try
            ' This is a top-level rebuild: no parent node, parent number 0 and the default search
            ' ID "-1".
            PopulateTreeview(CInt(Me.ddlProject.SelectedItem.Value), Nothing, Nothing)
        Catch ex As Exception
            Dim sbAddInfo As New StringBuilder()
            sbAddInfo.Append("User=" & Me.Session("username"))
            sbAddInfo.Append("; CurrentProject=" & Me.Session("CurrentProject"))
            ExceptionHandler(ex, sbAddInfo.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Logs through the error service and then shows a red heading. If logging itself throws, the
    ''' heading is written together with that second exception's text.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            Services.ErrorHandlingService(ex, strAdditionalInfo)
            Me.Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />")
        Catch exNew As Exception
            Me.Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exNew.ToString)
        End Try

    End Sub
    Private Function GetLibraryNoForProject(intProjectNo As Integer, guid As Integer) As Integer
        Return objTaskBL.GetLibraryNoForProject(intProjectNo, guid)

    End Function
    ''' <summary>
    ''' With no parent node, the top-level tasks are loaded. Otherwise the parent node's type
    ''' chooses what to load beneath it.
    ''' </summary>
    Private Sub PopulateTreeview(ByVal intProjectNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing _
                                 , Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")

        Dim intLibraryNo As Integer = GetLibraryNoForProject(intProjectNo, SessionManager.GUID)
        Dim strSearchString As String = ""

        ' With a null parent, tvw adds the task list at the root, using tasks whose parent number
        ' is intParentNodeNo.
        If (objParentNode Is Nothing) Then
            Dim listTaskList As List(Of HighriseEntityFramework.ProjectTask)
            listTaskList = Nothing
            listTaskList = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)
            tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.ProjectTaskList, listTaskList, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString.Trim)
        Else
            Dim ObjectInfoOfParentNode As String() 'Array containing node type and object code
            Dim NodeTypeOfParentNode As HighriseTreeView.enumNodeTypes
            Dim ObjectCodeOfParentNode As Integer
            Dim strValueofParentNode As String = ""
            strValueofParentNode = objParentNode.Value
            ' The Value is expected to read "type;code;search". For example, "5;42;abc" gives type
            ' 5, object code 42 and search text "abc". A value with fewer than three parts throws,
            ' and the caller's Catch handles it.
            ObjectInfoOfParentNode = strValueofParentNode.Split(";"c)
            ObjectCodeOfParentNode = Convert.ToInt32(ObjectInfoOfParentNode(1))
            NodeTypeOfParentNode = CType(Convert.ToInt32(ObjectInfoOfParentNode(0)), HighriseTreeView.enumNodeTypes)
            strSearchString = ObjectInfoOfParentNode(2).ToString.Trim
            Select Case NodeTypeOfParentNode

                ' Group and task-list nodes load child tasks by intParentNodeNo, the number that
                ' came with the expand event.
                Case HighriseTreeView.enumNodeTypes.ProjectGroup, HighriseTreeView.enumNodeTypes.ProjectTaskList
                    Dim listTaskList As List(Of HighriseEntityFramework.ProjectTask)
                    listTaskList = Nothing
                    listTaskList = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.ProjectTaskList, listTaskList, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                ' Task nodes load dependencies by the object code parsed from the Value, shown
                ' with the material icons. Other node types add nothing.
                Case HighriseTreeView.enumNodeTypes.ProjectTask
                    Dim listDependencies As List(Of HighriseEntityFramework.ProjectTask)
                    listDependencies = Nothing
                    listDependencies = objTaskBL.GetDependencies(ObjectCodeOfParentNode)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.ProjectTaskDependency, listDependencies, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

            End Select
        End If

    End Sub

    Protected Sub tvw_TreeNode_Expand(objParentNode As TreeNode, intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand

        Try
            ' Falls back to project 1 when nothing is selected or the "Select" placeholder (0) is
            ' chosen.
            Dim intProjectNo As Integer = 1

            If Me.ddlProject.SelectedItem IsNot Nothing Then
                If Me.ddlProject.SelectedItem.Value <> 0 Then
                    intProjectNo = Convert.ToInt32(Me.ddlProject.SelectedItem.Value)
                End If
            End If
            PopulateTreeview(intProjectNo, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString.Trim)

        Catch ex As Exception
            Dim sbAddInfo As New StringBuilder()
            sbAddInfo.Append("User=" & Me.Session("username"))
            ExceptionHandler(ex, sbAddInfo.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Selecting a node has no effect on this page.
    ''' </summary>
    Protected Sub TreeNodeSelected(objSelectedNode As TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
    End Sub


End Class
