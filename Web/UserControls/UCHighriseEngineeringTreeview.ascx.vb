Imports System.Text
Imports HighriseTreeView
Imports HighriseEntityFramework
Imports BusinessLogicLayer

''' <summary>
''' The plain library/project tree. Each row of lstNodes becomes a Node whose type comes from the
''' row itself: a group (with children, loaded on demand) or a leaf of its kind (task 31/4,
''' labour 41/40, material 51/50, equipment 61/60, quality check 71/70, requisition 80,
''' work order 90). Same events and search-reopen rules as the context-menu tree. Hierarchy_Check_Treeview
''' gives every node a check box; ProjectTaskList lets a task open (on demand) into its dependencies.
''' </summary>
Public Class UCHighriseEngineeringTreeview
    Inherits System.Web.UI.UserControl

    Protected WithEvents tvHighriseEngineering As Global.HighriseTreeView.HighriseTreeview

    Protected WithEvents lblTVMessage As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Only Hierarchy_Check_Treeview, ProjectTaskList, TaskLibrary, TaskLibraryMaterial and
    ''' TaskLibraryLabour change what this control builds; every other value gives the plain tree.
    ''' </summary>
    Enum TreeviewType
        Task
        TaskTreeview
        SubTaskTreeview
        TaskGroups
        TaskLibrary
        TasksWithoutLibraryDetails
        ProjectTaskList
        ProjectTaskDependency
        BuiltUp
        Hierarchy_Check_Treeview
        Material
        Materials
        MaterialGroup
        MaterialGroups
        MaterialLibrary
        MaterialReq
        MaterialRequirement
        MaterialTreeview
        TaskLibraryMaterial
        Labour
        LabourGroups
        LabourLibrary
        LabourReq
        LabourRequirement
        LabourTreeview
        TaskLibraryLabour
        Equipment
        Equipment_Lib
        EquipmentLibrary
        EquipmentReq
        EquipmentRequirement
        EquipmentTreeview
        TaskLibraryEquipment
        QualityCheck
        QC
        QCTypeLib
        QCTreeview
        TaskLibraryQC
        WorkOrder
        WorkOrders
        WorkOrderTreeview
        WorkOrderForOrderRec
        Requisition
        Requisitions
        RequisitionTreeview
        RequisitionForOrderRec
    End Enum

    ''' <summary>
    ''' Raised when a node marked PopulateOnDemand is expanded, with that node and the number read
    ''' from its Value; a handler can fill it by calling PopulateHighriseEngineeringTreeview with
    ''' the node as objParentNode.
    ''' </summary>
    Delegate Sub UCHighriseEngineeringTreeview_TreeNode_ExpandEventHandler(ByVal objParentNode As TreeNode, ByVal intParentNodeNo As Integer)

    ''' <summary>
    ''' Raised for a user's pick, for a searched row or an ancestor row met while the tree is built,
    ''' and for the node ExpandTreeviewUptoValuePath reaches.
    ''' </summary>
    Delegate Sub UCHighriseEngineeringTreeview_TreeNode_NodeSelectedEventHandler(ByVal objSelectedNode As TreeNode)

    Public Event UCHighriseEngineeringTreeview_TreeNode_Expand As UCHighriseEngineeringTreeview_TreeNode_ExpandEventHandler

    Public Event UCHighriseEngineeringTreeview_TreeNode_NodeSelected As UCHighriseEngineeringTreeview_TreeNode_NodeSelectedEventHandler

    Public ReadOnly Property Nodes As TreeNodeCollection
        Get
            Return tvHighriseEngineering.Nodes
        End Get
    End Property

    ''' <summary>
    ''' Without objParentNode it rebuilds the whole tree under a new root; with one it appends the
    ''' rows under that node, as an on-demand load does.
    ''' </summary>
    Public Sub PopulateHighriseEngineeringTreeview(ByVal tvType As TreeviewType, ByVal lstNodes As Object, ByVal strParentNodeImageURL As String, ByVal strLeafNodeImageURL As String, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal strSearchNodeTreeID As String = "-1")
        Dim objParent As TreeNode = objParentNode
        If objParent Is Nothing Then
            objParent = New Node("All", "0", enumNodeTypes.Root, "", "0")
            ' Clearing first means each call without a parent replaces the tree instead of adding
            ' a second root.
            tvHighriseEngineering.Nodes.Clear()
            objParent.Expand()
            tvHighriseEngineering.Nodes.Add(objParent)
        End If

        If lstNodes IsNot Nothing Then
            ' lstNodes must be enumerable, or this cast throws; a row of a type CreateNode does
            ' not know still becomes a node, with empty text.
            For Each objRow As Object In CType(lstNodes, IEnumerable)
                Dim objNode As Node = CreateNode(objRow, strParentNodeImageURL, strLeafNodeImageURL)
                If tvType = TreeviewType.Hierarchy_Check_Treeview Then objNode.ShowCheckBox = True
                ' The first Value field is the node type number, so only plain tasks match (task
                ' groups are already on demand); the ';' stops a longer type number that starts
                ' with the same digits from matching.
                If tvType = TreeviewType.ProjectTaskList AndAlso objNode.Value.StartsWith(CInt(enumNodeTypes.Task) & ";") Then objNode.PopulateOnDemand = True
                objParent.ChildNodes.Add(objNode)
                ' The node is added to its parent before the search check, so a matched node
                ' already has its full ValuePath when handlers get it.
                AddTaskLibraryChildren(tvType, objRow, objNode)
                ExpandAndPopulateCurrentNodeIfRequired(objNode, strSearchNodeTreeID)
            Next
        End If

        ' Only a full rebuild with no search collapses the tree and selects the root; a search
        ' keeps the path it opened, and an on-demand load leaves the tree as it was.
        If objParentNode Is Nothing And strSearchNodeTreeID.Trim().Equals("-1") Then
            If tvHighriseEngineering.Nodes.Count > 0 Then
                tvHighriseEngineering.CollapseAll()
                tvHighriseEngineering.Nodes(0).Expand()
                tvHighriseEngineering.Nodes(0).Select()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads name, number, tree id and a group flag by the row's type. Example: a Labour row with
    ''' LabourChildNo 2 becomes a LabourGroup node with the parent image, loaded on demand; with 0
    ''' it becomes a Labour leaf.
    ''' </summary>
    Private Function CreateNode(ByVal objRow As Object, ByVal strParentNodeImageURL As String, ByVal strLeafNodeImageURL As String) As Node
        Dim strName As String = "", strNo As String = "0", strTreeID As String = ""
        Dim blnGroup As Boolean
        ' For a row of an unknown type both keep the zero value of enumNodeTypes, so the node gets
        ' that type with number "0" and tree id "".
        Dim enmLeaf, enmGroup As enumNodeTypes
        If TypeOf objRow Is ProjectTask Then
            Dim objTask As ProjectTask = objRow
            strName = objTask.tasknm
            strNo = objTask.TaskNo
            strTreeID = objTask.Tree_Id
            ' A task is a group only when Task_Type equals the TaskGroup node type; the other
            ' kinds decide by a child count, or for quality checks by QCTypeId 1, while
            ' requisitions and work orders are always leaves.
            blnGroup = (objTask.Task_Type = enumNodeTypes.TaskGroup)
            enmLeaf = enumNodeTypes.Task
            enmGroup = enumNodeTypes.TaskGroup
        ElseIf TypeOf objRow Is Labour Then
            Dim objLabour As Labour = objRow
            strName = objLabour.LabourName
            strNo = objLabour.LabourNo
            strTreeID = objLabour.TreeID
            blnGroup = (objLabour.LabourChildNo > 0)
            enmLeaf = enumNodeTypes.Labour
            enmGroup = enumNodeTypes.LabourGroup
        ElseIf TypeOf objRow Is MaterialLibrary Then
            Dim objMaterial As MaterialLibrary = objRow
            strName = objMaterial.MaterialName
            strNo = objMaterial.MaterialNo
            strTreeID = objMaterial.TreeId
            blnGroup = (objMaterial.Librarychildpresent > 0)
            enmLeaf = enumNodeTypes.Material
            enmGroup = enumNodeTypes.MaterialGroup
        ElseIf TypeOf objRow Is EquipmentLibrary Then
            Dim objEquipment As EquipmentLibrary = objRow
            strName = objEquipment.EquipName
            strNo = objEquipment.EquipNo
            strTreeID = objEquipment.TreeId
            blnGroup = (objEquipment.LibChildNo > 0)
            enmLeaf = enumNodeTypes.Equipment
            enmGroup = enumNodeTypes.EquipmentGroup
        ElseIf TypeOf objRow Is QualityCheck Then
            Dim objQC As QualityCheck = objRow
            strName = objQC.QCName
            strNo = objQC.QCLibId
            strTreeID = objQC.TreeId
            blnGroup = (objQC.QCTypeId = 1)
            enmLeaf = enumNodeTypes.QualityCheck
            enmGroup = enumNodeTypes.QualityCheckGroup
        ElseIf TypeOf objRow Is Requisition Then
            Dim objRequisition As Requisition = objRow
            strName = objRequisition.RequisitionName
            strNo = objRequisition.RequisitionID
            strTreeID = objRequisition.TreeID
            enmLeaf = enumNodeTypes.Requisition
        ElseIf TypeOf objRow Is WorkOrder Then
            Dim objWorkOrder As WorkOrder = objRow
            strName = objWorkOrder.WorkOrderName
            strNo = objWorkOrder.WONo
            strTreeID = objWorkOrder.TreeID
            enmLeaf = enumNodeTypes.WorkOrder
        End If

        ' Convert.ToString turns a Nothing name or tree id into "" before Trim, but the chosen
        ' image URL is trimmed directly, so it must not be Nothing.
        Dim objNode As New Node(Convert.ToString(strName).Trim(), strNo, If(blnGroup, enmGroup, enmLeaf), If(blnGroup, strParentNodeImageURL, strLeafNodeImageURL).Trim(), Convert.ToString(strTreeID).Trim())
        objNode.SelectAction = TreeNodeSelectAction.Select
        objNode.PopulateOnDemand = blnGroup
        objNode.ToolTip = Convert.ToString(strName).Trim()
        Return objNode
    End Function

    ''' <summary>
    ''' Task library trees (017): a task holds its Materials, Labours, Equipments and Quality Checks nodes (numbered
    ''' by the task, loaded on demand); there a task's material holds its Requisitions node and its labour its Work
    ''' Orders node (tree ids "task_M_material_REQ_", "task_L_labour_WO_").
    ''' </summary>
    Private Sub AddTaskLibraryChildren(ByVal tvType As TreeviewType, ByVal objRow As Object, ByVal objNode As Node)
        ' Value is read as ';'-separated fields: node type number, node number, tree id.
        Dim arrValue As String() = objNode.Value.Split(";")
        ' Only a task library leaf gets the four category nodes; each carries the task's number
        ' and extends its tree id, e.g. task tree id "12" gives "12_M_" for Materials.
        If tvType = TreeviewType.TaskLibrary AndAlso Not objNode.PopulateOnDemand Then
            AddOnDemandChild(objNode, "Materials", arrValue(1), enumNodeTypes.MaterialForTaskLibrary, arrValue(2) & "_M_")
            AddOnDemandChild(objNode, "Labours", arrValue(1), enumNodeTypes.LabourForTaskLibrary, arrValue(2) & "_L_")
            AddOnDemandChild(objNode, "Equipments", arrValue(1), enumNodeTypes.EquipmentForTaskLibrary, arrValue(2) & "_E_")
            AddOnDemandChild(objNode, "Quality Checks", arrValue(1), enumNodeTypes.QualityCheckForTaskLibrary, arrValue(2) & "_QC_")
        ElseIf tvType = TreeviewType.TaskLibraryMaterial AndAlso TypeOf objRow Is MaterialLibrary AndAlso CType(objRow, MaterialLibrary).TaskNo > 0 Then
            AddOnDemandChild(objNode, "Requisitions", "0", enumNodeTypes.RequisitionForOrderRec, arrValue(2) & "_REQ_")
        ElseIf tvType = TreeviewType.TaskLibraryLabour AndAlso TypeOf objRow Is Labour AndAlso CType(objRow, Labour).TaskNo > 0 Then
            AddOnDemandChild(objNode, "Work Orders", "0", enumNodeTypes.WorkOrderForOrderRec, arrValue(2) & "_WO_")
        End If
    End Sub

    ''' <summary>
    ''' Category nodes get no image and are always PopulateOnDemand, so their children come only
    ''' through the Expand event.
    ''' </summary>
    Private Shared Sub AddOnDemandChild(ByVal objNode As Node, ByVal strText As String, ByVal strNo As String, ByVal enmType As enumNodeTypes, ByVal strTreeID As String)
        Dim objChild As New Node(strText, strNo, enmType, "", strTreeID)
        objChild.SelectAction = TreeNodeSelectAction.Select
        objChild.PopulateOnDemand = True
        objNode.ChildNodes.Add(objChild)
    End Sub

    ''' <summary>
    ''' Does nothing unless the path has a '/' after its first character. Example: "a/b/c" expands
    ''' "a", then "a/b", then "a/b/c", skipping any prefix not found, then selects the full path and
    ''' raises NodeSelected.
    ''' </summary>
    Public Sub ExpandTreeviewUptoValuePath(ByVal strSelectedNodeValuePath As String)
        If strSelectedNodeValuePath.Trim().Equals(String.Empty) = False AndAlso strSelectedNodeValuePath.IndexOf("/") > 0 Then
            Dim strNodeValuePaths As String() = strSelectedNodeValuePath.Split("/")
            Dim strValuePath As New StringBuilder()
            Dim objNode As TreeNode
            For index As Integer = 0 To strNodeValuePaths.Length - 1
                If index > 0 Then strValuePath.Append("/")
                strValuePath.Append(strNodeValuePaths(index))
                ' FindNode matches node values, not texts, and finds a node only if it is already
                ' in the tree when its prefix is reached.
                objNode = tvHighriseEngineering.FindNode(strValuePath.ToString())
                If objNode IsNot Nothing Then objNode.Expand()
            Next
            objNode = tvHighriseEngineering.FindNode(strSelectedNodeValuePath)
            If objNode IsNot Nothing Then
                objNode.Select()
                RaiseEvent UCHighriseEngineeringTreeview_TreeNode_NodeSelected(objNode)
            End If
        End If
    End Sub

    Protected Sub tvHighriseEngineering_TreeNodePopulate(sender As Object, e As System.Web.UI.WebControls.TreeNodeEventArgs) Handles tvHighriseEngineering.TreeNodePopulate
        Try
            Dim strAttrData As String() = e.Node.Value.Split(";")
            ' Example: a Materials node made under task 12 arrives with 12; a Value with no number
            ' in its second field throws, and the error is shown with the node's ValuePath.
            RaiseEvent UCHighriseEngineeringTreeview_TreeNode_Expand(e.Node, CInt(strAttrData(1)))
        Catch ex As Exception
            ExceptionHandler(ex, "NodeValuePath=" & e.Node.ValuePath)
        End Try
    End Sub

    Protected Sub tvHighriseEngineering_SelectedNodeChanged(sender As Object, e As System.EventArgs) Handles tvHighriseEngineering.SelectedNodeChanged
        ' Mono's TreeView also raises this when code selects a node; the event is for a user's pick only.
        If Request.Form("__EVENTTARGET") <> tvHighriseEngineering.UniqueID Then Exit Sub
        Try
            RaiseEvent UCHighriseEngineeringTreeview_TreeNode_NodeSelected(tvHighriseEngineering.SelectedNode)
        Catch ex As Exception
            ExceptionHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the node whose tree id is the searched one, and expands each node whose tree id
    ''' begins it; "-1" means nothing is searched.
    ''' </summary>
    Private Sub ExpandAndPopulateCurrentNodeIfRequired(ByVal tnNode As Node, ByVal strSearchNodeTreeID As String)
        ' Assumes Value has a third field; an empty tree id keeps the node out of the search.
        Dim strCurrentNodeTreeID As String = tnNode.Value.Split(";")(2).Trim()
        Dim strSearch As String = strSearchNodeTreeID.Trim()
        ' Shared flag: each call clears it and sets it only on a match or an ancestor, so a reader
        ' sees the result of the latest call only.
        Constants.ISTREENODESELECT = False
        If strSearch.Equals("-1") Or strCurrentNodeTreeID = "" Then Exit Sub
        If strSearch.Equals(strCurrentNodeTreeID) Then
            Constants.ISTREENODESELECT = True
            tnNode.Select()
            ' Registered under an empty key for the page type, so the page emits this script at
            ' most once however many nodes match.
            Me.Page.ClientScript.RegisterStartupScript(Me.Page.GetType(), "", "MaintainScrollPosition( );", True)
            RaiseEvent UCHighriseEngineeringTreeview_TreeNode_NodeSelected(tnNode)
        ElseIf strSearch.StartsWith(strCurrentNodeTreeID) Then
            Constants.ISTREENODESELECT = True
            RaiseEvent UCHighriseEngineeringTreeview_TreeNode_NodeSelected(tnNode)
            tnNode.Expand()
        End If
    End Sub

    ''' <summary>
    ''' If ErrorHandlingService itself fails, the second exception's full text is written straight
    ''' into the response under a red heading.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblTVMessage.Text = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exc As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exc.ToString())
        End Try
    End Sub
End Class
