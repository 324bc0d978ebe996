' Shows a popup work-breakdown tree of a project's tasks and lets the user pick a task, a task
' group or the root. InitiateWBSTree opens the popup and loads the top-level tasks. Each expand
' event calls PopulateTreeview, which reads the parent node's semicolon-separated value to choose
' which child list to fetch from the task business layer. A node click records the chosen node in
' hidden fields, and the Select button copies those into view-state properties before raising
' NodeSelected to the host. InitiateWBSTree must run first, because expansion and selection read
' the ProjectID it stores.
Imports System.Web.UI.WebControls

Partial Public Class UserControls_WbsTreePopUpQC
    Inherits System.Web.UI.UserControl

#Region "Class Variables"

    ''' <summary>
    ''' One business-layer instance serves every data fetch in this control, and a new one is
    ''' created with each control instance.
    ''' </summary>
    Private objTasksBL As New BusinessLogicLayer.TaskBL

#End Region

#Region "Protected Functions"

    ''' <summary>
    ''' Nothing is loaded here; the tree is filled only through InitiateWBSTree and the expand
    ''' handler.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    ''' <summary>
    ''' A thin pass-through to the business layer. PopulateTreeview calls it on every call, even for
    ''' branches that never use the library number.
    ''' </summary>
    Private Function GetLibraryNoForProject(intProjectNo As Integer, intGUID As Integer) As Integer
        Dim LibraryNo As Integer
        LibraryNo = objTasksBL.GetLibraryNoForProject(intProjectNo, intGUID)
        Return LibraryNo
    End Function

    ''' <summary>
    ''' Loads one level of the tree. With no parent node it loads the project's tasks as top-level
    ''' nodes; with a parent it picks the child list from the parent's node type.
    ''' strSearchNodeTreeID is passed on trimmed to the tree control in every branch, and callers
    ''' pass "-1" when there is no saved tree id.
    ''' </summary>
    Private Sub PopulateTreeview(ByVal intProjectNo As Integer, intGUID As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")

        Dim intLibraryNo As Integer
        intLibraryNo = GetLibraryNoForProject(intProjectNo, intGUID)

        Dim strTreeText As String
        Dim strTreeValue As String
        strTreeText = ""
        strTreeValue = ""

        'Populate the treeview for Task and task group as parent nodes
        If objParentNode Is Nothing Then
            Dim listTask As List(Of HighriseEntityFramework.ProjectTask) = Nothing
            listTask = objTasksBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)

            tvTasks.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TaskTreeview, listTask, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString.Trim())
        Else
            'Populate the Treeview for [labour,equip,material,qc] using the parent node as Task group
            Dim aryTreeValues() As String
            Dim intNodeType As HighriseTreeView.enumNodeTypes
            Dim intNodeNo As Integer

            Dim strChildNodeType As String
            strChildNodeType = ""

            ' Node values have the form "type;number;treeId". For example, "3;42;5_1_9" gives type
            ' 3, node number 42 and tree id "5_1_9". A value with fewer than three segments throws
            ' IndexOutOfRangeException.
            Dim strTreeNodeValue As String = objParentNode.Value

            aryTreeValues = strTreeNodeValue.Split(";")
            intNodeNo = Convert.ToInt32(aryTreeValues(1))
            intNodeType = Convert.ToInt32(aryTreeValues(0))
            strChildNodeType = aryTreeValues(2).ToString.Trim
            ' Node types with no Case below get no children loaded.
            Select Case intNodeType
                Case HighriseTreeView.enumNodeTypes.TaskGroup, HighriseTreeView.enumNodeTypes.Tasks

                    Dim listTask As List(Of HighriseEntityFramework.ProjectTask) = Nothing
                    ' Sub-tasks are looked up by the intParentNodeNo that came with the expand
                    ' event, not by the number parsed from the node value.
                    listTask = objTasksBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)
                    tvTasks.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.SubTaskTreeview, listTask, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString.Trim())

                Case HighriseTreeView.enumNodeTypes.Material_Group

                    Dim listMaterial As List(Of HighriseEntityFramework.MaterialLibrary) = Nothing
                    ' Material, labour and equipment requirements are filtered by both the parsed
                    ' node number and the project's library number; the QC case below uses only
                    ' the node number.
                    listMaterial = objTasksBL.GetMaterialRequirementForTaskAndLibrary(intNodeNo, intLibraryNo)
                    tvTasks.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.MaterialTreeview, listMaterial, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString.Trim())

                Case HighriseTreeView.enumNodeTypes.Labour_Group

                    Dim listLabour As List(Of HighriseEntityFramework.Labour) = Nothing
                    listLabour = objTasksBL.GetLabourRequirementForTaskAndLibrary(intNodeNo, intLibraryNo)
                    tvTasks.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.LabourTreeview, listLabour, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString.Trim())

                Case HighriseTreeView.enumNodeTypes.Equipment_Group

                    Dim listEquipmentLibrary As List(Of HighriseEntityFramework.EquipmentLibrary) = Nothing
                    listEquipmentLibrary = objTasksBL.GetEquipmentRequirementForTaskAndLibrary(intNodeNo, intLibraryNo)
                    tvTasks.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.EquipmentTreeview, listEquipmentLibrary, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, strSearchNodeTreeID.ToString.Trim())

                Case HighriseTreeView.enumNodeTypes.QC_Group
                    Dim listQualityCheck As List(Of HighriseEntityFramework.QualityCheck) = Nothing
                    listQualityCheck = objTasksBL.GetQCRequirementForTask(intNodeNo)
                    tvTasks.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.QCTreeview, listQualityCheck, "~\Images\quality-check-group.png", "~\Images\quality-check.png", objParentNode, strSearchNodeTreeID.ToString.Trim())
                Case HighriseTreeView.enumNodeTypes.Labour_Resources

                    ' For resource nodes the third value segment is split on underscores: part 0
                    ' is the task number and part 2 the library number. For example, "12_4_30"
                    ' gives task 12 and library 30. The strings convert implicitly to Integer, so
                    ' a non-numeric part or fewer than three parts throws.
                    Dim strtemp As String
                    strtemp = aryTreeValues(2)
                    Dim pattern() As String = strtemp.Split("_")
                    Dim intTaskNo, intLabourLibraryNo As Integer
                    intTaskNo = pattern(0)
                    intLabourLibraryNo = pattern(2)
                    Dim listWorkOrder As List(Of BusinessLogicLayer.WorkOrder) = Nothing
                    listWorkOrder = objTasksBL.GetWorkOrdersForTaskAndLabour(intTaskNo, intLabourLibraryNo)
                    ' Work-order and requisition nodes are given empty image paths.
                    tvTasks.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.WorkOrderTreeview, listWorkOrder, "", "", objParentNode, strSearchNodeTreeID.ToString.Trim())
                ' Parsing matches the labour case, but the result feeds requisitions instead of
                ' work orders.
                Case HighriseTreeView.enumNodeTypes.Material_Resource
                    Dim strtemp As String
                    strtemp = aryTreeValues(2)
                    Dim pattern() As String = strtemp.Split("_")
                    Dim intTaskNo, intMaterialLibraryNo As Integer
                    intTaskNo = pattern(0)
                    intMaterialLibraryNo = pattern(2)
                    Dim listRequisitions As List(Of BusinessLogicLayer.Requisition) = Nothing
                    listRequisitions = objTasksBL.GetRequisitionsForTaskAndMaterial(intTaskNo, intMaterialLibraryNo)
                    tvTasks.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.RequisitionTreeview, listRequisitions, "", "", objParentNode, strSearchNodeTreeID.ToString.Trim())
            End Select
        End If 'If objParentNode=Nothing
    End Sub

#End Region

#Region "Events raised by the user control"
    ''' <summary>
    ''' Runs when the tree control reports an expand. Constants.ISTREENODESELECT decides whether the
    ''' saved SelectedNodeTreeId is passed on or "-1" is used instead. Project and GUID both come
    ''' from view state, so both must be set before any expand.
    ''' </summary>
    Protected Sub tvTasks_TreeNode_Expand(objParentNode As System.Web.UI.WebControls.TreeNode, intParentNodeNo As Integer) Handles tvTasks.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            Dim intProjectNo As Integer = 1
            If Constants.ISTREENODESELECT = False Then
                PopulateTreeview(CInt(ProjectID), CInt(GUID), objParentNode, intParentNodeNo, "-1")
            Else ' Select the expand after search
                PopulateTreeview(CInt(ProjectID), CInt(GUID), objParentNode, intParentNodeNo, (SelectedNodeTreeId.ToString.Trim()))
            End If

        Catch ex As Exception
            ' Errors go to the host through ControlException instead of leaving the event handler.
            RaiseEvent ControlException(ex)
        End Try
    End Sub

    Protected Sub TreeNodeSelected(ByVal objSelectedNode As TreeNode) Handles tvTasks.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        ' The popup is shown again on every click so that it stays open after the postback.
        ModalSearchPopup2.Show()
        Dim aryTreeValues() As String
        Dim aryTreetext() As String
        Dim intNodeNo As Integer
        Dim intNodeType As Integer
        Dim strTreeNodeId As String = ""
        ' With a null node the hidden fields keep their earlier values, and the check below uses
        ' those.
        If Not objSelectedNode Is Nothing Then
            Dim strTreeNodeValue As String = objSelectedNode.Value
            aryTreeValues = strTreeNodeValue.Split(";")
            intNodeNo = Convert.ToInt32(aryTreeValues(1))
            strTreeNodeId = aryTreeValues(2).ToString()

            Dim strTreeNodeText As String = objSelectedNode.Text
            aryTreetext = strTreeNodeText.Split("-")
            intNodeType = Convert.ToInt32(aryTreeValues(0))
            ' The hidden fields carry the click over to btnSelect_Click, which runs on a later
            ' postback.
            hdTaskNo.Value = intNodeNo
            hdTreeId.Value = strTreeNodeId
            hdNodeType.Value = intNodeType
            hdSelectedNode.Value = objSelectedNode.Text.Trim()
        End If
        ' Only TaskGroup, Tasks and Root may be chosen; the string field is compared with the enum
        ' values through implicit conversion. Any other type disables Select and shows the
        ' message.
        If (hdNodeType.Value = HighriseTreeView.enumNodeTypes.TaskGroup Or hdNodeType.Value = HighriseTreeView.enumNodeTypes.Tasks Or hdNodeType.Value = HighriseTreeView.enumNodeTypes.Root) Then 'FOR TaskGroup/Task MODE
            lblErrorMsg.Visible = False
            lblErrorMsg.InnerText = ""
            btnSelect.Enabled = True
        Else
            lblErrorMsg.Visible = True
            lblErrorMsg.InnerText = "You should select Task or Task Group only"
            btnSelect.Enabled = False
        End If

    End Sub

#End Region

#Region "Public Functions"


    ''' <summary>
    ''' Raised both on a valid selection and on close, so handlers can't tell the two apart from the
    ''' event alone; after a close the Selected* properties keep their earlier values.
    ''' </summary>
    Public Event NodeSelected()
    Public Event ControlException(ex As Exception)

    'Initiates treeview control
    Public Sub InitiateWBSTree(ProjectNo As String, intGUID As Integer)
        ' Clears the error state and enables Select before showing the popup, so a message from an
        ' earlier opening doesn't carry over.
        btnSelect.Enabled = True
        lblErrorMsg.Visible = False
        lblErrorMsg.InnerText = ""
        ModalSearchPopup2.Show()
        ProjectID = ProjectNo
        ' A tree id saved from an earlier selection is passed on; otherwise "-1" is used. intGUID
        ' serves only this top-level load, and expansion later reads the GUID property, which this
        ' method does not set.
        If IsNothing(SelectedNodeTreeId) Then
            PopulateTreeview(CInt(ProjectID), intGUID, Nothing, 0, "-1")
        Else
            PopulateTreeview(CInt(ProjectID), intGUID, Nothing, 0, (SelectedNodeTreeId.ToString.Trim()))
        End If
        ' Marking the node type as Root lets Select succeed before any node has been clicked.
        hdNodeType.Value = HighriseTreeView.enumNodeTypes.Root

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' These properties are kept in ViewState so they survive this control's postbacks; unset
    ''' values come back as Nothing.
    ''' </summary>
    Public Property ProjectID() As String
        Get
            Return ViewState("ProjectID")
        End Get
        Set(ByVal value As String)
            ViewState("ProjectID") = value
        End Set
    End Property
    Public Property GUID() As String
        Get
            Return ViewState("GUID")
        End Get
        Set(ByVal value As String)
            ViewState("GUID") = value
        End Set
    End Property

    Public Property SelectedNodeText() As String
        Get
            Return ViewState("SelectedNodeText")
        End Get
        Set(ByVal value As String)
            ViewState("SelectedNodeText") = value
        End Set
    End Property
    Public Property SelectedNodeValue() As String
        Get
            Return ViewState("SelectedNodeValue")
        End Get
        Set(ByVal value As String)
            ViewState("SelectedNodeValue") = value
        End Set
    End Property

    ''' <summary>
    ''' An unset value converts from Nothing to 0.
    ''' </summary>
    Public Property SelectedNodeType() As Integer
        Get
            Return ViewState("SelectedNodeType")
        End Get
        Set(ByVal value As Integer)
            ViewState("SelectedNodeType") = value
        End Set
    End Property
    Public Property SelectedNodeTreeId() As String
        Get
            Return ViewState("SelectedNodeTreeId")
        End Get
        Set(ByVal value As String)
            ViewState("SelectedNodeTreeId") = value
        End Set
    End Property

#End Region

#Region "User Control Events"

    Protected Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        Try
            lblErrorMsg.Visible = False
            lblErrorMsg.InnerText = ""
            If (hdNodeType.Value = HighriseTreeView.enumNodeTypes.TaskGroup Or hdNodeType.Value = HighriseTreeView.enumNodeTypes.Tasks Or hdNodeType.Value = HighriseTreeView.enumNodeTypes.Root) Then 'FOR TaskGroup/Task MODE
                ' Picking the node whose text is "All" replaces the tree id with the trimmed
                ' project id plus a dot; for example, project " 15 " gives "15.".
                If hdSelectedNode.Value = "All" Then
                    hdTreeId.Value = ProjectID.Trim() + "."
                End If
                ' The hidden fields are copied into view state before NodeSelected is raised, so
                ' handlers read the new values through the Selected* properties.
                SelectedNodeTreeId = hdTreeId.Value
                SelectedNodeText = hdSelectedNode.Value
                SelectedNodeValue = hdTaskNo.Value
                SelectedNodeType = hdNodeType.Value
                RaiseEvent NodeSelected()
            Else
                ' The popup is shown again so that the message is visible after the postback.
                ModalSearchPopup2.Show()
                lblErrorMsg.Visible = True
                lblErrorMsg.InnerText = "You should select Task or Task Group only"
            End If
        Catch ex As Exception
            RaiseEvent ControlException(ex)
        End Try
    End Sub
    Protected Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' Hides the popup and raises NodeSelected without changing any Selected* property.
            ModalSearchPopup2.Hide()
            RaiseEvent NodeSelected()
        Catch ex As Exception
            RaiseEvent ControlException(ex)
        End Try
    End Sub
#End Region

End Class
