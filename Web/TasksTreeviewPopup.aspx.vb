Option Explicit On
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Web.Profile
Imports HighriseTreeView
Imports BusinessLogicLayer
Imports HighriseEntityFramework

Public Class TasksTreeviewPopup
    Inherits PageBase           'PageBase is nothing but a class page(System.Web.UI.Page) used because the properites or methods written in this class file can be used for all the pages throughtout the application
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblHeader As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tvTasks As Global.HighriseTreeView.HighriseTreeview
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Dim objTasksBL As BusinessLogicLayer.TaskBL = New TaskBL
    'Object intialisation for business logic layer class

#Region "ToAccessStateVariablesAndPageErrorHandling"
    Protected ReadOnly Property Profile() As DefaultProfile         'Creates a profile object
        Get
            Return DirectCast(Context.Profile, DefaultProfile)
        End Get
    End Property
    'Variables or values that can be accessed throughout the application using this Application instance property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return DirectCast(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
    'It handles the error that happed all over the application by page(code) level
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try

        Catch ex As Exception
            ExceptionHandler(ex, New StackTrace().GetFrame(0).GetMethod().Name)
        End Try
    End Sub
#End Region

#Region "DisplayPopulateAndSelectActionEventofTaskid"
    '    This Sub routine is used to populate treeview  by calling the populate function of treeviewpage class.
    'Inputs Parameters                                         Outputs
    '1.sender As object                                        Provides Information about the trigger by which the event is called
    '2.e As EventArgs                                          Stores the argument value or info
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        Try
            ' A missing ProjectNo compares equal to String.Empty in VB, so without it the page
            ' shows no tree. Otherwise ViewState is refreshed from the query string on every
            ' request.
            If Request.QueryString("ProjectNo") <> String.Empty Then
                ViewState("ProjectNo") = Request.QueryString("ProjectNo")
                ' Only the first request builds the top level. Later levels are added through
                ' tvTasks_TreeNodePopulate when a group is expanded.
                If Not IsPostBack Then

                    'populate the treeview control at the first level of hierarchy
                    PopulateTasksTreeview()
                End If
            End If

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception

            Dim sbMachineInfo As New StringBuilder
            sbMachineInfo.Append("User=" & Session("username"))
            sbMachineInfo.Append("; Project=" & ViewState("ProjectNo"))

            ExceptionHandler(ex, sbMachineInfo.ToString)
        End Try
    End Sub


    'It handles all the errors  by displaying the menu of pages by calling the exception handler.
    'Inputs Parameters                                      Outputs
    '1.ByVal ex As System.Exception                         It displays the listed menu on all the pages
    Private Sub ExceptionHandler(ByVal ex As System.Exception, Optional strAdditionalInfo As String = "")
        Try
            lblMessage.Text = Services.ErrorHandlingServiceForPopup(ex, strAdditionalInfo)
        Catch exception As System.Exception
            Me.Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exception.ToString())
        End Try
    End Sub

    ''''' Populate treeview called here
    Private Sub PopulateTasksTreeview(Optional objParentNode As TreeNode = Nothing)
        'Check for ViewState
        If ViewState("ProjectNo") Is Nothing Then Exit Sub
        'populate from started level
        Dim lstObjProjs As New List(Of ProjectTask)
        Dim currentProjId As Integer

        Dim objcurrentNode As Object

        ' No parent node means a full rebuild. Parent id 0 asks for the project's top-level tasks
        ' under a fresh "AllTasks" root.
        If objParentNode Is Nothing Then
            lstObjProjs = objTasksBL.GetTaskListFromTaskTbl(ViewState("ProjectNo"), 0)

            'Empty the treeview
            tvTasks.Nodes.Clear()

            'Populate & add the root node manually 
            objcurrentNode = New HighriseTreeView.Node("AllTasks", "0", HighriseTreeView.enumNodeTypes.Root, "", "0")
            objcurrentNode.Expand()
            tvTasks.Nodes.Add(objcurrentNode)

        Else
            ' ''get the project id of the parent node from node value
            Dim parentNodeValue As String = objParentNode.Value
            Dim strNodeValue As String()
            ' This relies on node values of the form "type;key;treeId". The key in the second part
            ' is the parent id for the child query.
            strNodeValue = parentNodeValue.Split(";"c)
            ' Val gives 0 for a non-numeric key, which would fetch the top-level list again under
            ' this node.
            currentProjId = Val(strNodeValue(1))

            lstObjProjs = objTasksBL.GetTaskListFromTaskTbl(ViewState("ProjectNo"), currentProjId)
            objcurrentNode = objParentNode
        End If

        'populate the child node/s of the parent node
        For Each objProj As ProjectTask In lstObjProjs
            ' A Task_Type other than 4 or 31 leaves this as a blank TreeNode, and it is still
            ' added below.
            Dim node As New TreeNode

            Select Case objProj.Task_Type
                Case 4
                    Dim imagePath As String = ""
                    ' A Status outside 1 to 5 leaves imagePath empty.
                    Select Case objProj.Status
                        Case 1
                            imagePath = "~\Images\Task-Tentative.png"
                        Case 2
                            imagePath = "~\Images\Task-Normal.png"
                        Case 3
                            imagePath = "~\Images\Task-Confirm.png"
                        Case 4
                            imagePath = "~\Images\Task-Started.png"
                        Case 5
                            imagePath = "~\Images\Task-Completed.png"
                    End Select
                    node = New HighriseTreeView.Node(objProj.tasknm.ToString, objProj.TaskNo.ToString, HighriseTreeView.enumNodeTypes.Task, imagePath, objProj.Tree_Id.ToString.Trim)
                    node.SelectAction = TreeNodeSelectAction.Select
                    node.PopulateOnDemand = False
                ' Task groups fetch their children only when expanded, by raising
                ' TreeNodePopulate. Plain tasks never populate.
                Case 31
                    Dim imagePath As String = "~\Images\Task-group.png"
                    node = New HighriseTreeView.Node(objProj.tasknm.ToString, objProj.TaskNo.ToString, HighriseTreeView.enumNodeTypes.TaskGroup, imagePath, objProj.Tree_Id.ToString.Trim)
                    node.SelectAction = TreeNodeSelectAction.SelectExpand
                    node.PopulateOnDemand = True

            End Select
            objcurrentNode.ChildNodes.Add(node)
        Next
        ' This runs only after a full rebuild, not after an on-demand load.
        If objParentNode Is Nothing AndAlso Not tvTasks.Nodes Is Nothing Then
            If tvTasks.Nodes.Count > 0 Then
                'Collapse All Nodes
                tvTasks.CollapseAll()
                'Expand 1st Parent Nodes
                tvTasks.Nodes(0).Expand()
            End If
        End If
    End Sub


    Protected Sub tvTasks_SelectedNodeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tvTasks.SelectedNodeChanged
        Try

            Dim selectednode As TreeNode = TryCast(sender, TreeView).SelectedNode
            Dim objTaskLockBL As New BusinessLogicLayer.TaskLockBL

            Dim nodeId As String = selectednode.Value
            Dim strNodeId As String()

            strNodeId = nodeId.Split(";"c)
            ' Only type 4 (task) and type 31 (group) send a value back and close the popup. Any
            ' other type does nothing.
            Dim nodeType As Integer = Val(strNodeId(0))
            ' Unlike the type, the key is converted without Val, so a non-numeric key throws and
            ' goes to the catch below.
            Dim nodeKey As Integer = strNodeId(1)
            Dim treeId As String = strNodeId(2).ToString.Trim
            Dim Vol As Decimal
            ' The volume comes from the first row only. It stays 0 when no row matches the key.
            Dim dt As DataTable = objTaskLockBL.GetTreeId(nodeKey)
            If dt.Rows.Count > 0 Then
                Vol = dt.Rows(0)("VOLOFWORK")
            End If

            If nodeType = 31 Or nodeType = 4 Then
                Dim sb As New StringBuilder
                sb.Append("<script type=""text/javascript"">")
                ' Both strings go inside single-quoted JavaScript literals, so they are encoded to
                ' keep quotes and line breaks from ending the literal.
                Dim jsTreeId As String = System.Web.HttpUtility.JavaScriptStringEncode(treeId)
                Dim jsNodeText As String = System.Web.HttpUtility.JavaScriptStringEncode(selectednode.Text.Trim)
                ' The opener receives "treeId|name". The popup's own returnValue adds the key and
                ' volume, e.g. "T1|57|Design|12.5".
                sb.Append("if (window.opener){ window.opener.returnValue = '" & jsTreeId & "|" & jsNodeText & "';}")
                sb.Append("window.returnValue='" & jsTreeId & "|" & nodeKey & "|" & jsNodeText & "|" & Vol & "';")
                sb.Append(" window.close(); ")
                sb.Append("</script>")
                Response.Write(sb.ToString().Trim)
            End If

        Catch ex As Exception

            Dim sbMachineInfo As New StringBuilder
            sbMachineInfo.Append("User=" & Session("username"))
            sbMachineInfo.Append("; CurrentProject=" & ViewState("ProjectNo"))
            sbMachineInfo.Append("; TaskInfo=" & TryCast(sender, TreeView).SelectedNode.Value.ToString)

            ExceptionHandler(ex, sbMachineInfo.ToString)
        End Try
    End Sub

    Private Sub tvTasks_TreeNodePopulate(ByVal sender As Object, ByVal e As TreeNodeEventArgs) Handles tvTasks.TreeNodePopulate
        Try
            ' Fills the expanded group's children from its own key, using the same routine as the
            ' first load.
            PopulateTasksTreeview(e.Node)
        Catch ex As Exception

            Dim sbMachineInfo As New StringBuilder
            sbMachineInfo.Append("User=" & Session("username"))
            sbMachineInfo.Append("; CurrentProject=" & ViewState("ProjectNo"))
            sbMachineInfo.Append("; TaskInfo=" & e.Node.Value.ToString)

            ExceptionHandler(ex, sbMachineInfo.ToString)
        End Try
    End Sub

#End Region

End Class
