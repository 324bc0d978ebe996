Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Master_Library_CategoryBudgetDemo
    Inherits PageBase

    ''' <summary>
    ''' Runs the base page's load first. It then fills the project list only on the first request,
    ''' so a postback keeps the user's choice as restored from view state.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        If Not IsPostBack Then
            Me.BindProject()
        End If

    End Sub
    ''' <summary>
    ''' Fills ddlProject from the business layer's project query. The first returned table supplies
    ''' the items, keyed by ProjNo and shown as ProjNM. The first cell of the second table is read
    ''' as a row count when that table has rows.
    ''' </summary>
    Public Sub BindProject()
        Dim ProjectBL As BusinessLogicLayer.ProjectBL = New BusinessLogicLayer.ProjectBL()
        Dim ds As New DataSet()
        Dim dt As DataTable
        ds = ProjectBL.GetAllProjects("", 0, 10000, "", SessionManager.GUID, Me.Session("UserId"))
        Dim rowcount As Integer = 0
        If ds.Tables(1) IsNot Nothing Then
            If ds.Tables(1).Rows.Count > 0 Then
                rowcount = CInt(ds.Tables(1).Rows(0)(0))
            End If
        End If
        dt = ds.Tables(0)
        ddlProject.DataSource = dt
        ddlProject.DataValueField = dt.Columns("ProjNo").ToString()
        ddlProject.DataTextField = dt.Columns("ProjNM").ToString()
        ddlProject.DataBind()
        ' The placeholder is inserted after DataBind because binding replaces the item list. At
        ' index 0 with value 0 it becomes the default selection.
        Dim item As New ListItem()
        item.Text = "Select Project"
        item.Value = 0
        ddlProject.Items.Insert(0, item)
    End Sub
    ''' <summary>
    ''' Page method called from client script. It reports the names of the first six columns of the
    ''' budget table for the given project and task, with Id holding each column's zero-based
    ''' position, for example Id 0 for the first column.
    ''' </summary>
    <System.Web.Services.WebMethod()> _
    Public Shared Function GetAllCol(intProject As Integer, intTaskNo As Integer) As BudgetModelName()
        Dim objProjectBL As BusinessLogicLayer.ProjectBL = New BusinessLogicLayer.ProjectBL()
        Dim dt As New DataTable
        Dim obj_List As New List(Of BudgetModelName)
        Dim intcol As Integer
        Dim obj_BudgetModel As BudgetModelName
        dt = objProjectBL.GetTaskBudgetDetails(intProject, intTaskNo)
        ' The column count is fixed at six. A returned table with fewer columns makes
        ' dt.Columns(i) throw, and any columns past the sixth are not reported.
        intcol = 6
        For i As Integer = 0 To intcol - 1
            obj_BudgetModel = New BudgetModelName()
            obj_BudgetModel.Id = i

            obj_BudgetModel.Name = dt.Columns(i).ColumnName
            obj_List.Add(obj_BudgetModel)
        Next
        Return obj_List.ToArray()
    End Function
    ''' <summary>
    ''' Page method returning one BudgetModel per row of the budget table. Task number 0 takes the
    ''' first branch and any other number the second. Each row's ParentId is the task number that
    ''' was passed in.
    ''' </summary>
    <System.Web.Services.WebMethod()> _
    Public Shared Function GetAllData(intProject As Integer, intTaskNo As Integer) As BudgetModel()
        Dim projectBL As BusinessLogicLayer.ProjectBL = New BusinessLogicLayer.ProjectBL()
        Dim dt As New DataTable
        Dim obj_List As New List(Of BudgetModel)
        Dim obj_BudgetModel As BudgetModel
        Dim strTreeID As String
        Dim intParentTreeCnt As Integer
        Dim intChildTreeCnt As Integer
        If intTaskNo = 0 Then 'Level 1
            dt = projectBL.GetTaskBudgetDetails(intProject, intTaskNo)
            For i As Integer = 0 To dt.Rows.Count - 1
                obj_BudgetModel = New BudgetModel()
                obj_BudgetModel.Id = dt.Rows(i)("Task_No").ToString()
                obj_BudgetModel.Task_Name = dt.Rows(i)("Task_Name").ToString()
                obj_BudgetModel.ParentId = intTaskNo

                ' LevelId is the number of dots in Tree_id minus one. For example, "1.2.3" splits
                ' into three parts, giving 2 dots and LevelId 1, while a Tree_id with no dot gives
                ' LevelId -1.
                strTreeID = dt.Rows(i)("Tree_id").ToString()
                intParentTreeCnt = (strTreeID).Split(".").Length - 1
                intChildTreeCnt = intParentTreeCnt - 1
                obj_BudgetModel.LevelId = intChildTreeCnt.ToString()

                ' Task_type "31" marks a group. Groups get the group image whatever their status,
                ' while tasks get an image picked by Task_Status_Id.
                If dt.Rows(i)("Task_type").ToString() = "31" Then ' we have chekin that it is group or not
                    obj_BudgetModel.NodeType = "Group"
                    obj_BudgetModel.ImageUrl = GetImage(obj_BudgetModel.NodeType, dt.Rows(i)("Task_Status_Id").ToString())
                Else
                    obj_BudgetModel.NodeType = "Task"
                    obj_BudgetModel.ImageUrl = GetImage(obj_BudgetModel.NodeType, dt.Rows(i)("Task_Status_Id").ToString())
                End If

                ' Budget figures are passed on in their string form, so a database null becomes an
                ' empty string rather than zero.
                obj_BudgetModel.Budget_Amt = dt.Rows(i)("Budget_Amt").ToString()
                obj_BudgetModel.Budget_Approved = dt.Rows(i)("Budget_Approved").ToString()
                obj_BudgetModel.Budget_Allocated = dt.Rows(i)("Budget_Allocated").ToString()
                obj_BudgetModel.Budget_Balance = dt.Rows(i)("Budget_Balance").ToString()
                ' Only this branch copies the task number into Task_No as well as Id.
                obj_BudgetModel.Task_No = dt.Rows(i)("Task_No").ToString()
                obj_List.Add(obj_BudgetModel)
            Next
        ElseIf intTaskNo <> 0 Then 'Level 2
            ' Builds each row with the same mapping as the first branch, including the LevelId and
            ' image rules.
            dt = projectBL.GetTaskBudgetDetails(intProject, intTaskNo)
            For i As Integer = 0 To dt.Rows.Count - 1
                obj_BudgetModel = New BudgetModel()
                obj_BudgetModel.Id = dt.Rows(i)("Task_No").ToString()
                obj_BudgetModel.Task_Name = dt.Rows(i)("Task_Name").ToString()
                obj_BudgetModel.ParentId = intTaskNo

                strTreeID = dt.Rows(i)("Tree_id").ToString()
                intParentTreeCnt = (strTreeID).Split(".").Length - 1
                intChildTreeCnt = intParentTreeCnt - 1
                obj_BudgetModel.LevelId = intChildTreeCnt.ToString()

                If dt.Rows(i)("Task_type").ToString() = "31" Then
                    obj_BudgetModel.NodeType = "Group"
                    obj_BudgetModel.ImageUrl = GetImage(obj_BudgetModel.NodeType, dt.Rows(i)("Task_Status_Id").ToString())
                Else
                    obj_BudgetModel.NodeType = "Task"
                    obj_BudgetModel.ImageUrl = GetImage(obj_BudgetModel.NodeType, dt.Rows(i)("Task_Status_Id").ToString())
                End If

                obj_BudgetModel.Budget_Amt = dt.Rows(i)("Budget_Amt").ToString()
                obj_BudgetModel.Budget_Approved = dt.Rows(i)("Budget_Approved").ToString()
                obj_BudgetModel.Budget_Allocated = dt.Rows(i)("Budget_Allocated").ToString()
                obj_BudgetModel.Budget_Balance = dt.Rows(i)("Budget_Balance").ToString()
                obj_List.Add(obj_BudgetModel)
            Next
        End If
        Return obj_List.ToArray()
    End Function
    ''' <summary>
    ''' Maps node type and status to an image address. Groups share one image and statuses "1" to
    ''' "5" each pick a task image. Any other status, including an empty one, falls back to the same
    ''' image as "1".
    ''' </summary>
    Private Shared Function GetImage(NodeTpe As String, Status As String) As String
        Dim url As String = ""
        If NodeTpe = "Group" Then
            url = "http://webhost.example/ProjectPortal/Images/Task-group.png"
        Else
            Select Case Status
                Case "1"
                    url = "http://webhost.example/ProjectPortal/Images/Task-Tentative.png"
                Case "2"
                    url = "http://webhost.example/ProjectPortal/Images/Task-Normal.png"
                Case "3"
                    url = "http://webhost.example/ProjectPortal/Images/Task-Confirm.png"
                Case "4"
                    url = "http://webhost.example/ProjectPortal/Images/Task-Started.png"
                Case "5"
                    url = "http://webhost.example/ProjectPortal/Images/Task-Completed.png"
                Case Else
                    url = "http://webhost.example/ProjectPortal/Images/Task-Tentative.png"
            End Select
        End If
        Return url
    End Function
    ''' <summary>
    ''' Row shape returned to client script by GetAllData. Every property is a string, including the
    ''' ids, the level and the budget amounts.
    ''' </summary>
    Public Class BudgetModel
        Public Property Id As String
        Public Property Task_Name As String
        Public Property Budget_Amt As String
        Public Property Budget_Approved As String
        Public Property Budget_Allocated As String
        Public Property Budget_Balance As String
        Public Property ParentId As String
        Public Property LevelId As String
        Public Property NodeType As String
        Public Property ImageUrl As String
        Public Property Task_No As String

    End Class
    ''' <summary>
    ''' Column descriptor returned by GetAllCol. Id is the zero-based column position and Name is
    ''' that column's name in the table.
    ''' </summary>
    Public Class BudgetModelName
        Public Property Id As String
        Public Property Name As String

    End Class
End Class
