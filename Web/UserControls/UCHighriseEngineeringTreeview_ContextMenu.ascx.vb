Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports HighriseTreeView
Imports BusinessLogicLayer
Imports HighriseEntityFramework

''' <summary>
''' Apart from its two child controls the class keeps no fields; the only outside state it writes is
''' Constants.ISTREENODESELECT, set in ExpandAndPopulateCurrentNodeIfRequired.
''' </summary>
Public Class UserControls_UCHighriseEngineeringTreeview_ContextMenu
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' The wrapped tree; its TreeNodePopulate and SelectedNodeChanged events are handled below
    ''' through WithEvents, and the Nodes and UCShowCheckboxes properties pass straight through to
    ''' it.
    ''' </summary>
    Protected WithEvents tvHighriseEngineering As Global.HighriseTreeView.HighriseTreeview

    ''' <summary>
    ''' Receives the text returned by Services.ErrorHandlingService when one of the tree event
    ''' handlers fails.
    ''' </summary>
    Protected WithEvents lblTVMessage As Global.System.Web.UI.WebControls.Label

#Region "Declaration of Enum TreeviewType and Delegate UCHighriseEngineeringTreeview_TreeNode_Expand"

    ''' <summary>
    ''' Chooses which branch of PopulateHighriseEngineeringTreeview builds the nodes, and therefore
    ''' which list type lstNodes must hold. Only the first thirteen members have their own values (0
    ''' to 12); every later member is an alias set equal to one of them, so passing MaterialOfTask
    ''' runs exactly the MaterialRequirements branch.
    ''' </summary>
    Enum TreeviewType
        Task
        Labour
        Material
        Equipment
        QualityCheck
        TaskRequirements
        LabourRequirements
        MaterialRequirements
        Requisitions
        WorkOrders
        TaskLibrary
        ProjectSchedule
        Dependency
        ''' <summary>
        ''' Aliases start here; Select Case compares values, so an alias always lands in the branch
        ''' of the member it equals.
        ''' </summary>
        ProjectTasks = Task
        PrjTask = Task
        ProjectTaskTreeView = Task
        ''' <summary>
        ''' LibraryTree_Project equals TaskRequirements, so it produces task leaves with the four
        ''' Materials, Labours, Equipments and Quality Checks sub-branches.
        ''' </summary>
        LibraryTree_Project = TaskRequirements
        MaterialLibrary = Material
        MaterialLibraryTreeView = Material
        MaterialOfTask = MaterialRequirements
        MaterialRequirement = MaterialRequirements
        LibraryTree_Material = MaterialRequirements
        LabourTreeView = Labour
        LabourOfTask = LabourRequirements
        LabourRequirement = LabourRequirements
        LibraryTree_Labour = LabourRequirements
        EquipmentLibrary = Equipment
        EquipmentLibraryTreeView = Equipment
        ''' <summary>
        ''' EquipmentOfTask and EquipmentRequirement equal plain Equipment, so equipment leaves get
        ''' no child placeholder, unlike the labour and material requirement views.
        ''' </summary>
        EquipmentOfTask = Equipment
        EquipmentRequirement = Equipment
        LibraryTree_Equipment = Equipment
        ''' <summary>
        ''' QualityCheckRequirement likewise falls into the plain QualityCheck branch.
        ''' </summary>
        QualityCheckTreeView = QualityCheck
        QualityCheckRequirement = QualityCheck
        LibraryTree_QualityCheck = QualityCheck
        WorkOrder = WorkOrders
        WorkOrderTreeView = WorkOrders
        LabourWorkOrder = WorkOrders
        ConstructionWorkOrderForLabour = WorkOrders
        LibraryTree_WorkOrder = WorkOrders
        Requisition = Requisitions
        RequisitionTreeView = Requisitions
        MaterialRequisition = Requisitions
        RequisitionForMaterial = Requisitions
        LibraryTree_Requisition = Requisitions
    End Enum

    ''' <summary>
    ''' Signature of the Expand event: the node being populated on demand and the integer read from
    ''' the second ';' field of its Value.
    ''' </summary>
    Delegate Sub UCHighriseEngineeringTreeview_TreeNode_ExpandEventHandler(ByVal objParentNode As TreeNode, ByVal intParentNodeNo As Integer)

    ''' <summary>
    ''' Signature of the NodeSelected event; the node may come from a user click or from a selection
    ''' or expansion made by this control's own code.
    ''' </summary>
    Delegate Sub UCHighriseEngineeringTreeview_TreeNode_NodeSelectedEventHandler(ByVal objSelectedNode As TreeNode)

#End Region

#Region "Page Variables, Events and Proprties"

    ''' <summary>
    ''' Raised from TreeNodePopulate, but only for the container node types listed there; a handler
    ''' can add children by calling PopulateHighriseEngineeringTreeview with this node as
    ''' objParentNode.
    ''' </summary>
    Public Event UCHighriseEngineeringTreeview_TreeNode_Expand As UCHighriseEngineeringTreeview_TreeNode_ExpandEventHandler


    ''' <summary>
    ''' Raised by SelectedNodeChanged, ExpandTreeviewUptoValuePath and
    ''' ExpandAndPopulateCurrentNodeIfRequired, so handlers also run for nodes that were only
    ''' expanded as ancestors of a searched node.
    ''' </summary>
    Public Event UCHighriseEngineeringTreeview_TreeNode_NodeSelected As UCHighriseEngineeringTreeview_TreeNode_NodeSelectedEventHandler


    ''' <summary>
    ''' Exposes the live node collection of the inner tree, so callers can read or change nodes
    ''' directly.
    ''' </summary>
    Public ReadOnly Property Nodes As TreeNodeCollection
        Get
            Return tvHighriseEngineering.Nodes
        End Get
    End Property

    ''' <summary>
    ''' Write-only: the current setting can only be read back from the inner tree.
    ''' </summary>
    Public WriteOnly Property UCShowCheckboxes As TreeNodeTypes
        Set(value As TreeNodeTypes)
            tvHighriseEngineering.ShowCheckBoxes = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Adds one TreeNode per item of lstNodes, choosing the entity type, the leaf-or-parent test,
    ''' the node type and the images from tvType. With objParentNode omitted, the tree is cleared
    ''' and rebuilt under a new expanded "All" root; with it given, children are appended under that
    ''' node and the rest of the tree is untouched. lstNodes must be a List of the entity type that
    ''' matches the branch. A strSearchNodeTreeID of "-1" means no search; any other value is
    ''' checked against each added node that goes through ExpandAndPopulateCurrentNodeIfRequired.
    ''' </summary>
    Public Sub PopulateHighriseEngineeringTreeview(ByVal tvType As TreeviewType, ByVal lstNodes As Object, ByVal strParentNodeImageURL As String, ByVal strLeafNodeImageURL As String, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal strSearchNodeTreeID As String = "-1")
        Dim lstProjectTasks As List(Of ProjectTask) = Nothing
        Dim objProjectTask As ProjectTask
        Dim objTask As System.Web.UI.WebControls.TreeNode
        Dim strNodeImageURL As String
        Dim lstLabours As List(Of Labour) = Nothing
        Dim objLabour As Labour
        Dim objLabourDet As System.Web.UI.WebControls.TreeNode
        Dim lstMaterialLibraries As List(Of MaterialLibrary) = Nothing
        Dim objMaterialLibrary As MaterialLibrary
        Dim objMaterial As System.Web.UI.WebControls.TreeNode
        Dim lstEquipmentLibraries As List(Of EquipmentLibrary) = Nothing
        Dim objEquipmentLibrary As EquipmentLibrary
        Dim objEquipment As System.Web.UI.WebControls.TreeNode
        Dim lstQualityChecks As List(Of QualityCheck) = Nothing
        Dim objQualityCheck As QualityCheck
        Dim objQC As System.Web.UI.WebControls.TreeNode
        Dim objParent As System.Web.UI.WebControls.TreeNode
        ' No parent given means a full rebuild, so existing nodes are discarded before the new
        ' root is added.
        If objParentNode Is Nothing Then
            ' Root with text "All", id "0" and tree id "0"; it becomes Nodes(0), which the final
            ' block may expand and select.
            objParent = New Node("All", "0", enumNodeTypes.enmAll, "", "0")
            tvHighriseEngineering.Nodes.Clear()
            ' Expanded so its first level shows; the final block may still collapse everything and
            ' re-expand only this root.
            objParent.Expand()
            tvHighriseEngineering.Nodes.Add(objParent)
        Else
            ' Incremental mode used for on-demand population: the new nodes become children of the
            ' node handed back by the host.
            objParent = objParentNode
        End If

        Select Case tvType
            Case TreeviewType.Task
                ' TryCast gives Nothing if lstNodes is not a List(Of ProjectTask), and the For
                ' Each below then throws, so the caller must match the list type to tvType.
                lstProjectTasks = TryCast(lstNodes, List(Of ProjectTask))
                For Each objProjectTask In lstProjectTasks
                    objTask = New System.Web.UI.WebControls.TreeNode
                    ' Task_Type 4 becomes a selectable leaf task and 31 becomes a parent that
                    ' loads its children on demand; these two literals are the only values this
                    ' branch turns into a Node.
                    Select Case objProjectTask.Task_Type
                        Case 4
                            ' Starts from the caller's leaf image and lets a recognised TaskStatus
                            ' replace it. A Started task shows Task-Started.png whatever
                            ' strLeafNodeImageURL holds, while a status not listed keeps the leaf
                            ' image.
                            strNodeImageURL = strLeafNodeImageURL.ToString().Trim()
                            Select Case objProjectTask.Status
                                Case TaskStatus.Tentative
                                    strNodeImageURL = "~\Images\Task-Tentative.png"
                                Case TaskStatus.Normal
                                    strNodeImageURL = "~\Images\Task-Normal.png"
                                Case TaskStatus.Confirm
                                    strNodeImageURL = "~\Images\Task-Confirm.png"
                                Case TaskStatus.Started
                                    strNodeImageURL = "~\Images\Task-Started.png"
                                Case TaskStatus.Completed
                                    strNodeImageURL = "~\Images\Task-Completed.png"
                            End Select

                            ' The text is HTML-encoded because tree node text is emitted as
                            ' markup, while the tooltip uses the raw trimmed name; the last
                            ' argument is the tree id later compared with strSearchNodeTreeID.
                            objTask = New Node(HttpUtility.HtmlEncode(objProjectTask.tasknm.ToString()), objProjectTask.TaskNo.ToString(), enumNodeTypes.enmTask, strNodeImageURL, objProjectTask.Tree_Id.ToString().Trim())
                            objTask.SelectAction = TreeNodeSelectAction.Select
                            ' Leaves never raise TreeNodePopulate.
                            objTask.PopulateOnDemand = False
                            objTask.ToolTip = objProjectTask.tasknm.Trim().ToString()

                        Case 31
                            objTask = New Node(HttpUtility.HtmlEncode(objProjectTask.tasknm.ToString()), objProjectTask.TaskNo.ToString(), enumNodeTypes.enmParent, strParentNodeImageURL.ToString().Trim(), objProjectTask.Tree_Id.ToString().Trim())
                            objTask.SelectAction = TreeNodeSelectAction.Select
                            ' PopulateOnDemand makes expanding this node raise TreeNodePopulate,
                            ' which this control forwards as the Expand event so the host can fill
                            ' it.
                            objTask.PopulateOnDemand = True
                            objTask.ToolTip = objProjectTask.tasknm.Trim().ToString()
                    End Select
                    objParent.ChildNodes.Add(objTask)
                    ' Selects this node when the search tree id equals its tree id, or expands it
                    ' when the search id starts with its tree id.
                    ExpandAndPopulateCurrentNodeIfRequired(objTask, objProjectTask.Tree_Id.ToString().Trim(), strSearchNodeTreeID)
                Next

            ' Labour rows with LabourChildNo 0 become enmLabour leaves and rows with a positive
            ' count become enmParentLabour folders loaded on demand; the material and equipment
            ' branches below apply the same split to Librarychildpresent and LibChildNo.
            Case TreeviewType.Labour
                lstLabours = TryCast(lstNodes, List(Of Labour))
                For Each objLabour In lstLabours

                    objLabourDet = New System.Web.UI.WebControls.TreeNode
                    Select Case True
                        Case objLabour.LabourChildNo = 0
                            objLabourDet = New Node(HttpUtility.HtmlEncode(objLabour.LabourName.ToString().Trim()), objLabour.LabourNo.ToString().Trim(), enumNodeTypes.enmLabour, strLeafNodeImageURL.Trim(), objLabour.TreeID.ToString().Trim())
                            objLabourDet.SelectAction = TreeNodeSelectAction.Select
                            objLabourDet.PopulateOnDemand = False
                            objLabourDet.ToolTip = objLabour.LabourName.Trim().ToString()

                        Case objLabour.LabourChildNo > 0
                            objLabourDet = New Node(HttpUtility.HtmlEncode(objLabour.LabourName.ToString().Trim()), objLabour.LabourNo.ToString().Trim(), enumNodeTypes.enmParentLabour, strParentNodeImageURL.Trim(), objLabour.TreeID.ToString().Trim())
                            objLabourDet.SelectAction = TreeNodeSelectAction.Select
                            objLabourDet.PopulateOnDemand = True
                            objLabourDet.ToolTip = objLabour.LabourName.Trim().ToString()
                    End Select

                    objParent.ChildNodes.Add(objLabourDet)
                    ExpandAndPopulateCurrentNodeIfRequired(objLabourDet, objLabour.TreeID.ToString().Trim(), strSearchNodeTreeID)
                Next

            Case TreeviewType.Material
                lstMaterialLibraries = TryCast(lstNodes, List(Of MaterialLibrary))
                For Each objMaterialLibrary In lstMaterialLibraries
                    objMaterial = New System.Web.UI.WebControls.TreeNode
                    Select Case True
                        Case objMaterialLibrary.Librarychildpresent = 0
                            objMaterial = New Node(HttpUtility.HtmlEncode(objMaterialLibrary.MaterialName.ToString().Trim()), objMaterialLibrary.MaterialNo.ToString().Trim(), enumNodeTypes.enmMaterial, strLeafNodeImageURL.Trim(), objMaterialLibrary.TreeId.ToString().Trim())
                            objMaterial.SelectAction = TreeNodeSelectAction.Select
                            objMaterial.PopulateOnDemand = False
                            objMaterial.ToolTip = objMaterialLibrary.MaterialName.Trim().ToString()

                        Case objMaterialLibrary.Librarychildpresent > 0
                            objMaterial = New Node(HttpUtility.HtmlEncode(objMaterialLibrary.MaterialName.ToString().Trim()), objMaterialLibrary.MaterialNo.ToString().Trim(), enumNodeTypes.enmParentMaterial, strParentNodeImageURL.Trim(), objMaterialLibrary.TreeId.ToString().Trim())
                            objMaterial.SelectAction = TreeNodeSelectAction.Select
                            objMaterial.PopulateOnDemand = True
                            objMaterial.ToolTip = objMaterialLibrary.MaterialName.Trim().ToString()
                    End Select


                    objParent.ChildNodes.Add(objMaterial)
                    ExpandAndPopulateCurrentNodeIfRequired(objMaterial, objMaterialLibrary.TreeId.ToString().Trim(), strSearchNodeTreeID)
                Next

            Case TreeviewType.Equipment
                lstEquipmentLibraries = TryCast(lstNodes, List(Of EquipmentLibrary))
                For Each objEquipmentLibrary In lstEquipmentLibraries
                    objEquipment = New System.Web.UI.WebControls.TreeNode
                    Select Case True
                        Case objEquipmentLibrary.LibChildNo = 0
                            objEquipment = New Node(HttpUtility.HtmlEncode(objEquipmentLibrary.EquipName.ToString().Trim()), objEquipmentLibrary.EquipNo.ToString().Trim(), enumNodeTypes.enmEquipment, strLeafNodeImageURL.Trim(), objEquipmentLibrary.TreeId.ToString().Trim())
                            objEquipment.SelectAction = TreeNodeSelectAction.Select
                            objEquipment.PopulateOnDemand = False
                            objEquipment.ToolTip = objEquipmentLibrary.EquipName.Trim().ToString()

                        Case objEquipmentLibrary.LibChildNo > 0
                            objEquipment = New Node(HttpUtility.HtmlEncode(objEquipmentLibrary.EquipName.ToString().Trim()), objEquipmentLibrary.EquipNo.ToString().Trim(), enumNodeTypes.enmParentEquipment, strParentNodeImageURL.Trim(), objEquipmentLibrary.TreeId.ToString().Trim())
                            objEquipment.SelectAction = TreeNodeSelectAction.Select
                            objEquipment.PopulateOnDemand = True
                            objEquipment.ToolTip = objEquipmentLibrary.EquipName.Trim().ToString()
                    End Select
                    objParent.ChildNodes.Add(objEquipment)
                    ExpandAndPopulateCurrentNodeIfRequired(objEquipment, objEquipmentLibrary.TreeId.ToString().Trim(), strSearchNodeTreeID)
                Next

            ' Quality checks split on QCTypeId instead of a child count: 0 gives a leaf and 1
            ' gives a parent loaded on demand.
            Case TreeviewType.QualityCheck
                lstQualityChecks = TryCast(lstNodes, List(Of QualityCheck))
                For Each objQualityCheck In lstQualityChecks
                    objQC = New System.Web.UI.WebControls.TreeNode
                    Select Case True
                        Case objQualityCheck.QCTypeId = 0
                            objQC = New Node(HttpUtility.HtmlEncode(objQualityCheck.QCName.ToString().Trim()), objQualityCheck.QCLibId.ToString().Trim(), enumNodeTypes.enmQualityCheck, strLeafNodeImageURL.Trim(), objQualityCheck.TreeId.ToString().Trim())
                            objQC.SelectAction = TreeNodeSelectAction.Select
                            objQC.PopulateOnDemand = False
                            objQC.ToolTip = objQualityCheck.QCName.Trim().ToString()

                        Case objQualityCheck.QCTypeId = 1
                            objQC = New Node(HttpUtility.HtmlEncode(objQualityCheck.QCName.ToString().Trim()), objQualityCheck.QCLibId.ToString().Trim(), enumNodeTypes.enmParentQualityCheck, strParentNodeImageURL.Trim, objQualityCheck.TreeId.ToString().Trim())
                            objQC.SelectAction = TreeNodeSelectAction.Select
                            objQC.PopulateOnDemand = True
                            objQC.ToolTip = objQualityCheck.QCName.Trim().ToString()
                    End Select
                    objParent.ChildNodes.Add(objQC)
                    ExpandAndPopulateCurrentNodeIfRequired(objQC, objQualityCheck.TreeId.ToString().Trim(), strSearchNodeTreeID)
                Next
            ' Task requirements view: tasks whose Task_Type equals TreeNodeValues.ValueNeutralNode
            ' become leaves carrying four fixed sub-branches, and those equal to
            ' TreeNodeValues.ParentNode become on-demand folders.
            Case TreeviewType.TaskRequirements
                lstProjectTasks = TryCast(lstNodes, List(Of ProjectTask))
                For Each objProjectTask In lstProjectTasks
                    objTask = New System.Web.UI.WebControls.TreeNode
                    Select Case objProjectTask.Task_Type
                        Case TreeNodeValues.ValueNeutralNode
                            strNodeImageURL = strLeafNodeImageURL.ToString().Trim()
                            Select Case objProjectTask.Status
                                Case TaskStatus.Tentative
                                    strNodeImageURL = "~\Images\Task-Tentative.png"
                                Case TaskStatus.Normal
                                    strNodeImageURL = "~\Images\Task-Normal.png"
                                Case TaskStatus.Confirm
                                    strNodeImageURL = "~\Images\Task-Confirm.png"
                                Case TaskStatus.Started
                                    strNodeImageURL = "~\Images\Task-Started.png"
                                Case TaskStatus.Completed
                                    strNodeImageURL = "~\Images\Task-Completed.png"
                            End Select

                            ' Unlike the plain Task view, PopulateOnDemand is not set here,
                            ' because the task's children are created right below.
                            objTask = New Node(HttpUtility.HtmlEncode(objProjectTask.tasknm.ToString()), objProjectTask.TaskNo.ToString(), enumNodeTypes.enmTask, strNodeImageURL, objProjectTask.Tree_Id.ToString().Trim())
                            objTask.SelectAction = TreeNodeSelectAction.Select
                            objTask.ToolTip = objProjectTask.tasknm.Trim().ToString()


                            ' The four placeholders use the task's TaskNo as id and load on
                            ' demand. Their tree ids append _M_, _L_, _E_ or _QC_ to the task's
                            ' tree id, so a task with tree id T1 gets a Materials node T1_M_.
                            ' Their node types are among those TreeNodePopulate forwards, so
                            ' opening one raises the Expand event.
                            Dim objMaterialsNode, objLaboursNode, objEquipmentsNode, objQualityChecksNode As Node
                            objMaterialsNode = New Node("Materials", objProjectTask.TaskNo.ToString(), enumNodeTypes.TaskMaterials, "", objProjectTask.Tree_Id.ToString().Trim() + "_M_")
                            objMaterialsNode.SelectAction = TreeNodeSelectAction.Select
                            objMaterialsNode.PopulateOnDemand = True
                            objTask.ChildNodes.Add(objMaterialsNode)

                            objLaboursNode = New Node("Labours", objProjectTask.TaskNo.ToString(), enumNodeTypes.TaskLabours, "", objProjectTask.Tree_Id.ToString().Trim() + "_L_")
                            objLaboursNode.SelectAction = TreeNodeSelectAction.Select
                            objLaboursNode.PopulateOnDemand = True
                            objTask.ChildNodes.Add(objLaboursNode)

                            objEquipmentsNode = New Node("Equipments", objProjectTask.TaskNo.ToString(), enumNodeTypes.TaskEquipments, "", objProjectTask.Tree_Id.ToString().Trim() + "_E_")
                            objEquipmentsNode.SelectAction = TreeNodeSelectAction.Select
                            objEquipmentsNode.PopulateOnDemand = True
                            objTask.ChildNodes.Add(objEquipmentsNode)

                            objQualityChecksNode = New Node("Quality Checks", objProjectTask.TaskNo.ToString(), enumNodeTypes.TaskQualityChecks, "", objProjectTask.Tree_Id.ToString().Trim() + "_QC_")
                            objQualityChecksNode.SelectAction = TreeNodeSelectAction.Select
                            objQualityChecksNode.PopulateOnDemand = True
                            objTask.ChildNodes.Add(objQualityChecksNode)

                        Case TreeNodeValues.ParentNode
                            objTask = New Node(HttpUtility.HtmlEncode(objProjectTask.tasknm.ToString()), objProjectTask.TaskNo.ToString(), enumNodeTypes.enmParent, strParentNodeImageURL.Trim(), objProjectTask.Tree_Id.ToString().Trim())
                            objTask.SelectAction = TreeNodeSelectAction.Select
                            objTask.PopulateOnDemand = True
                            objTask.ToolTip = objProjectTask.tasknm.Trim().ToString()

                    End Select
                    ' Splits the node's Value on ';' and compares the first field numerically with
                    ' TreeNodeValues to choose the CSS classes of a span wrapped around the text;
                    ' a first field that matches neither value leaves the text unwrapped.
                    Dim strNodeValues As String() = objTask.Value.Split(";")
                    If CDbl(strNodeValues(0)) = TreeNodeValues.ParentNode Then
                        ' HtmlDecode turns the encoded pieces back into literal tags, so a parent
                        ' named Level 2 ends up with the Text "<span class='con conNode' > Level 2
                        ' </span>", while the name itself stays encoded from the constructor.
                        objTask.Text = HttpUtility.HtmlDecode("&lt;span class='" & "con conNode" & "' &gt; ") & objTask.Text & HttpUtility.HtmlDecode(" &lt;/span&gt;")
                    ElseIf CDbl(strNodeValues(0)) = TreeNodeValues.ValueNeutralNode Then
                        ' Leaf tasks get the classes "sel conNode" instead of "con conNode".
                        objTask.Text = HttpUtility.HtmlDecode("&lt;span class='" & "sel conNode" & "' &gt; ") & objTask.Text & HttpUtility.HtmlDecode(" &lt;/span&gt;")
                    End If
                    objParent.ChildNodes.Add(objTask)

                    ExpandAndPopulateCurrentNodeIfRequired(objTask, objProjectTask.Tree_Id.ToString().Trim(), strSearchNodeTreeID)
                Next

            ' Labour requirements: leaves get a "Work Orders" placeholder of type LabourWorkOrders
            ' with id "0" and a tree id ending in _WO_, and parents load on demand as in the plain
            ' Labour view.
            Case TreeviewType.LabourRequirements
                lstLabours = TryCast(lstNodes, List(Of Labour))
                For Each objLabour In lstLabours

                    objLabourDet = New System.Web.UI.WebControls.TreeNode
                    Select Case True
                        Case objLabour.LabourChildNo = 0
                            objLabourDet = New Node(HttpUtility.HtmlEncode(objLabour.LabourName.ToString().Trim()), objLabour.LabourNo.ToString().Trim(), enumNodeTypes.enmLabour, strLeafNodeImageURL.Trim(), objLabour.TreeID.ToString().Trim())
                            objLabourDet.SelectAction = TreeNodeSelectAction.Select
                            objLabourDet.ToolTip = objLabour.LabourName.Trim().ToString()

                            Dim objWorkOrder As Node
                            objWorkOrder = New Node("Work Orders", "0", enumNodeTypes.LabourWorkOrders, "", objLabour.TreeID.ToString().Trim() + "_WO_")
                            objWorkOrder.SelectAction = TreeNodeSelectAction.Select
                            objWorkOrder.PopulateOnDemand = True
                            objLabourDet.ChildNodes.Add(objWorkOrder)

                        Case objLabour.LabourChildNo > 0
                            objLabourDet = New Node(HttpUtility.HtmlEncode(objLabour.LabourName.ToString().Trim()), objLabour.LabourNo.ToString().Trim(), enumNodeTypes.enmParentLabour, strParentNodeImageURL.Trim(), objLabour.TreeID.ToString().Trim())
                            objLabourDet.SelectAction = TreeNodeSelectAction.Select
                            objLabourDet.PopulateOnDemand = True
                            objLabourDet.ToolTip = objLabour.LabourName.Trim().ToString()

                    End Select

                    objParent.ChildNodes.Add(objLabourDet)
                    ExpandAndPopulateCurrentNodeIfRequired(objLabourDet, objLabour.TreeID.ToString().Trim(), strSearchNodeTreeID)
                Next
            ' Material requirements: leaves get a "Requisitions" placeholder of type
            ' MaterialRequisitions with a tree id ending in _REQ_, and parents behave as in the
            ' plain Material view.
            Case TreeviewType.MaterialRequirements
                lstMaterialLibraries = TryCast(lstNodes, List(Of MaterialLibrary))
                For Each objMaterialLibrary In lstMaterialLibraries
                    objMaterial = New System.Web.UI.WebControls.TreeNode
                    Select Case True
                        Case objMaterialLibrary.Librarychildpresent = 0
                            objMaterial = New Node(HttpUtility.HtmlEncode(objMaterialLibrary.MaterialName.ToString().Trim()), objMaterialLibrary.MaterialNo.ToString().Trim(), enumNodeTypes.enmMaterial, strLeafNodeImageURL.Trim(), objMaterialLibrary.TreeId.ToString().Trim())
                            objMaterial.SelectAction = TreeNodeSelectAction.Select
                            objMaterial.ToolTip = objMaterialLibrary.MaterialName.Trim().ToString()

                            Dim objRequisition As Node
                            objRequisition = New Node("Requisitions", "0", enumNodeTypes.MaterialRequisitions, "", objMaterialLibrary.TreeId.ToString().Trim() + "_REQ_")
                            objRequisition.SelectAction = TreeNodeSelectAction.Select
                            objRequisition.PopulateOnDemand = True
                            objMaterial.ChildNodes.Add(objRequisition)

                        Case objMaterialLibrary.Librarychildpresent > 0
                            objMaterial = New Node(HttpUtility.HtmlEncode(objMaterialLibrary.MaterialName.ToString().Trim()), objMaterialLibrary.MaterialNo.ToString().Trim(), enumNodeTypes.enmParentMaterial, strParentNodeImageURL.Trim(), objMaterialLibrary.TreeId.ToString().Trim())
                            objMaterial.SelectAction = TreeNodeSelectAction.Select
                            objMaterial.PopulateOnDemand = True
                            objMaterial.ToolTip = objMaterialLibrary.MaterialName.Trim().ToString()
                    End Select

                    objParent.ChildNodes.Add(objMaterial)
                    ExpandAndPopulateCurrentNodeIfRequired(objMaterial, objMaterialLibrary.TreeId.ToString().Trim(), strSearchNodeTreeID)
                Next

            ' Requisitions, work orders and dependencies are flat lists of leaves. None of these
            ' three branches calls ExpandAndPopulateCurrentNodeIfRequired, so a search id never
            ' selects or expands the nodes added here.
            Case TreeviewType.Requisitions
                Dim lstRequisitions As List(Of Requisition)
                Dim objRequisition As Requisition
                lstRequisitions = TryCast(lstNodes, List(Of Requisition))
                For Each objRequisition In lstRequisitions
                    Dim objRequi As New System.Web.UI.WebControls.TreeNode
                    objRequi = New Node(HttpUtility.HtmlEncode(objRequisition.RequisitionName.ToString().Trim()), objRequisition.RequisitionID.ToString().Trim(), enumNodeTypes.Requisitions, strLeafNodeImageURL.Trim(), objRequisition.TreeID.ToString().Trim())
                    objRequi.SelectAction = TreeNodeSelectAction.Select
                    objRequi.PopulateOnDemand = False
                    objRequi.ToolTip = objRequisition.RequisitionName.Trim().ToString()

                    objParent.ChildNodes.Add(objRequi)
                Next

            ' Each work order becomes a leaf keyed by WONo, with its own TreeID as tree id.
            Case TreeviewType.WorkOrders
                Dim lstWorkOrders As List(Of WorkOrder)
                Dim objWorkOrder As WorkOrder
                lstWorkOrders = TryCast(lstNodes, List(Of WorkOrder))
                For Each objWorkOrder In lstWorkOrders
                    Dim objWO As New System.Web.UI.WebControls.TreeNode
                    objWO = New Node(HttpUtility.HtmlEncode(objWorkOrder.WorkOrderName.ToString().Trim()), objWorkOrder.WONo.ToString().Trim(), enumNodeTypes.WorkOrder, strLeafNodeImageURL.Trim(), objWorkOrder.TreeID.ToString().Trim())
                    objWO.SelectAction = TreeNodeSelectAction.Select
                    objWO.PopulateOnDemand = False
                    objWO.ToolTip = objWorkOrder.WorkOrderName.Trim().ToString()

                    objParent.ChildNodes.Add(objWO)

                Next

            ' Every dependency task is added as an enmNode leaf, whatever its Task_Type.
            Case TreeviewType.Dependency
                Dim lstDependTasks As List(Of ProjectTask)
                Dim objDependTask As ProjectTask
                lstDependTasks = TryCast(lstNodes, List(Of ProjectTask))
                For Each objDependTask In lstDependTasks
                    Dim objDependencyTask As New System.Web.UI.WebControls.TreeNode
                    objDependencyTask = New Node(HttpUtility.HtmlEncode(objDependTask.tasknm.ToString().Trim()), objDependTask.TaskNo.ToString().Trim(), enumNodeTypes.enmNode, strLeafNodeImageURL.Trim(), objDependTask.Tree_Id.ToString().Trim())
                    objDependencyTask.SelectAction = TreeNodeSelectAction.Select
                    objDependencyTask.PopulateOnDemand = False
                    objDependencyTask.ToolTip = objDependTask.tasknm.Trim().ToString()

                    objParent.ChildNodes.Add(objDependencyTask)
                Next

            ' Task library: Task_Type is compared with enumFolderTypes. Library items become
            ' leaves with the same four placeholder branches as the requirements view, and Folder
            ' items become on-demand parents; no span wrapper is added in this view.
            Case TreeviewType.TaskLibrary
                lstProjectTasks = TryCast(lstNodes, List(Of ProjectTask))
                For Each objProjectTask In lstProjectTasks
                    objTask = New System.Web.UI.WebControls.TreeNode
                    Select Case objProjectTask.Task_Type
                        Case enumFolderTypes.Library
                            objTask = New Node(HttpUtility.HtmlEncode(objProjectTask.tasknm.ToString()), objProjectTask.TaskNo.ToString(), enumNodeTypes.enmTask, strLeafNodeImageURL.Trim(), objProjectTask.Tree_Id.ToString().Trim())
                            objTask.SelectAction = TreeNodeSelectAction.Select
                            objTask.ToolTip = objProjectTask.tasknm.Trim().ToString()


                            Dim objMaterialsNode, objLaboursNode, objEquipmentsNode, objQualityChecksNode As Node
                            objMaterialsNode = New Node("Materials", objProjectTask.TaskNo.ToString(), enumNodeTypes.TaskMaterials, "", objProjectTask.Tree_Id.ToString().Trim() + "_M_")
                            objMaterialsNode.SelectAction = TreeNodeSelectAction.Select
                            objMaterialsNode.PopulateOnDemand = True
                            objTask.ChildNodes.Add(objMaterialsNode)

                            objLaboursNode = New Node("Labours", objProjectTask.TaskNo.ToString(), enumNodeTypes.TaskLabours, "", objProjectTask.Tree_Id.ToString().Trim() + "_L_")
                            objLaboursNode.SelectAction = TreeNodeSelectAction.Select
                            objLaboursNode.PopulateOnDemand = True
                            objTask.ChildNodes.Add(objLaboursNode)

                            objEquipmentsNode = New Node("Equipments", objProjectTask.TaskNo.ToString(), enumNodeTypes.TaskEquipments, "", objProjectTask.Tree_Id.ToString().Trim() + "_E_")
                            objEquipmentsNode.SelectAction = TreeNodeSelectAction.Select
                            objEquipmentsNode.PopulateOnDemand = True
                            objTask.ChildNodes.Add(objEquipmentsNode)

                            objQualityChecksNode = New Node("Quality Checks", objProjectTask.TaskNo.ToString(), enumNodeTypes.TaskQualityChecks, "", objProjectTask.Tree_Id.ToString().Trim() + "_QC_")
                            objQualityChecksNode.SelectAction = TreeNodeSelectAction.Select
                            objQualityChecksNode.PopulateOnDemand = True
                            objTask.ChildNodes.Add(objQualityChecksNode)

                        Case enumFolderTypes.Folder
                            objTask = New Node(HttpUtility.HtmlEncode(objProjectTask.tasknm.ToString()), objProjectTask.TaskNo.ToString(), enumNodeTypes.enmParent, strParentNodeImageURL.Trim(), objProjectTask.Tree_Id.ToString().Trim())
                            objTask.SelectAction = TreeNodeSelectAction.Select
                            objTask.PopulateOnDemand = True
                            objTask.ToolTip = objProjectTask.tasknm.Trim().ToString()

                    End Select

                    objParent.ChildNodes.Add(objTask)

                    ExpandAndPopulateCurrentNodeIfRequired(objTask, objProjectTask.Tree_Id.ToString().Trim(), strSearchNodeTreeID)
                Next

            ' Project schedule: leaf tasks carry a single on-demand "Dependencies" placeholder of
            ' type TaskDependencies with tree id suffix _D_, instead of the four requirement
            ' branches.
            Case TreeviewType.ProjectSchedule
                lstProjectTasks = TryCast(lstNodes, List(Of ProjectTask))
                For Each objProjectTask In lstProjectTasks
                    objTask = New System.Web.UI.WebControls.TreeNode
                    Select Case objProjectTask.Task_Type
                        Case TreeNodeValues.ValueNeutralNode
                            strNodeImageURL = strLeafNodeImageURL.ToString().Trim()
                            Select Case objProjectTask.Status
                                Case TaskStatus.Tentative
                                    strNodeImageURL = "~\Images\Task-Tentative.png"
                                Case TaskStatus.Normal
                                    strNodeImageURL = "~\Images\Task-Normal.png"
                                Case TaskStatus.Confirm
                                    strNodeImageURL = "~\Images\Task-Confirm.png"
                                Case TaskStatus.Started
                                    strNodeImageURL = "~\Images\Task-Started.png"
                                Case TaskStatus.Completed
                                    strNodeImageURL = "~\Images\Task-Completed.png"
                            End Select

                            objTask = New Node(HttpUtility.HtmlEncode(objProjectTask.tasknm.ToString()), objProjectTask.TaskNo.ToString(), enumNodeTypes.enmTask, strNodeImageURL, objProjectTask.Tree_Id.ToString().Trim())
                            objTask.SelectAction = TreeNodeSelectAction.Select
                            objTask.ToolTip = objProjectTask.tasknm.Trim().ToString()

                            Dim objDependency As Node
                            objDependency = New Node("Dependencies", objProjectTask.TaskNo.ToString(), enumNodeTypes.TaskDependencies, "", objProjectTask.Tree_Id.ToString().Trim() + "_D_")
                            objDependency.SelectAction = TreeNodeSelectAction.Select
                            objDependency.PopulateOnDemand = True
                            objTask.ChildNodes.Add(objDependency)

                        Case TreeNodeValues.ParentNode
                            objTask = New Node(HttpUtility.HtmlEncode(objProjectTask.tasknm.ToString()), objProjectTask.TaskNo.ToString(), enumNodeTypes.enmParent, strParentNodeImageURL.Trim(), objProjectTask.Tree_Id.ToString().Trim())
                            objTask.SelectAction = TreeNodeSelectAction.Select
                            objTask.PopulateOnDemand = True
                            objTask.ToolTip = objProjectTask.tasknm.Trim().ToString()
                    End Select

                    objParent.ChildNodes.Add(objTask)

                    ExpandAndPopulateCurrentNodeIfRequired(objTask, objProjectTask.Tree_Id.ToString().Trim(), strSearchNodeTreeID)
                Next
        End Select

        ' Only a full rebuild with no search resets the view. With a search id, the expansions and
        ' selection made during the loop are kept, and incremental calls never reach this block.
        If objParentNode Is Nothing And strSearchNodeTreeID.ToString().Trim().Equals("-1") Then
            If tvHighriseEngineering.Nodes IsNot Nothing Then
                If tvHighriseEngineering.Nodes.Count > 0 Then
                    ' CollapseAll also closes nodes expanded during the loop, leaving only the
                    ' root's first level open with the root selected; no NodeSelected event is
                    ' raised for this selection.
                    tvHighriseEngineering.CollapseAll()
                    tvHighriseEngineering.Nodes(0).Expand()
                    tvHighriseEngineering.Nodes(0).Select()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Expands each ancestor along a '/'-separated value path, then selects the final node and
    ''' raises NodeSelected for it. The first '/' must come after the first character, so an empty
    ''' path, a single value with no '/', or a path starting with '/' is ignored entirely and
    ''' nothing is selected.
    ''' </summary>
    Public Sub ExpandTreeviewUptoValuePath(ByVal strSelectedNodeValuePath As String)
        If strSelectedNodeValuePath.Trim().Equals(String.Empty) = False Then
            If strSelectedNodeValuePath.IndexOf("/") > 0 Then
                Dim strNodeValuePaths As String() = strSelectedNodeValuePath.Split("/")
                Dim strValuePath As StringBuilder = New StringBuilder()
                Dim objNode As TreeNode
                Dim intCount As Integer = strNodeValuePaths.Length

                ' Builds growing prefixes and expands each node found: for 0/12/57 it expands 0,
                ' then 0/12, then 0/12/57 itself. Prefixes with no matching node are skipped.
                For index As Integer = 1 To intCount
                    If index > 1 Then
                        strValuePath.Append("/")
                    End If
                    strValuePath.Append(strNodeValuePaths(index - 1))

                    objNode = tvHighriseEngineering.FindNode(strValuePath.ToString())
                    If objNode IsNot Nothing Then
                        objNode.Expand()
                    End If
                Next

                ' The final lookup uses the whole original path, so nothing is selected and no
                ' event is raised unless that full path exists in the tree as it stands.
                objNode = tvHighriseEngineering.FindNode(strSelectedNodeValuePath)
                If objNode IsNot Nothing Then
                    objNode.Select()
                    RaiseEvent UCHighriseEngineeringTreeview_TreeNode_NodeSelected(objNode)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when a PopulateOnDemand node is expanded. The node Value is split on ';': the first
    ''' field, read with Val, is the node type, and the second is converted to the Integer id passed
    ''' on. A Value beginning 12;345 gives type 12 and id 345. Only the listed folder and
    ''' placeholder types are forwarded as the Expand event.
    ''' </summary>
    Protected Sub tvHighriseEngineering_TreeNodePopulate(sender As Object, e As System.Web.UI.WebControls.TreeNodeEventArgs) Handles tvHighriseEngineering.TreeNodePopulate
        Try
            Dim strTaskAttr As String = e.Node.Value
            Dim strAttrData As String() = strTaskAttr.Split(";")
            Dim enmNodeType As enumNodeTypes = Val(strAttrData(0))
            ' Implicit String-to-Integer conversion: a missing or non-numeric second field throws
            ' and lands in the Catch, as does a Value with no ';' at all.
            Dim intNodeID As Integer = strAttrData(1)

            ' Or does not short-circuit, so every comparison runs. A new on-demand node type must
            ' be added to this list, or expanding it will never reach the host.
            If enmNodeType = enumNodeTypes.enmParent Or enmNodeType = enumNodeTypes.enmParentLabour Or enmNodeType = enumNodeTypes.enmParentMaterial Or enmNodeType = enumNodeTypes.enmParentEquipment Or enmNodeType = enumNodeTypes.enmParentQualityCheck Or enmNodeType = enumNodeTypes.TaskMaterials Or enmNodeType = enumNodeTypes.TaskLabours Or enmNodeType = enumNodeTypes.TaskEquipments Or enmNodeType = enumNodeTypes.TaskQualityChecks Or enmNodeType = enumNodeTypes.MaterialRequisitions Or enmNodeType = enumNodeTypes.LabourWorkOrders Or enmNodeType = enumNodeTypes.TaskDependencies Then
                RaiseEvent UCHighriseEngineeringTreeview_TreeNode_Expand(e.Node, intNodeID)
            End If
        Catch ex As Exception
            ' The error is reported with the node's value path so the message identifies which
            ' node failed.
            Dim strMessageDetail As StringBuilder = New StringBuilder
            If e.Node IsNot Nothing Then
                strMessageDetail.Append("NodeValuePath=" & e.Node.ValuePath)
            End If
            ExceptionHandler(ex, strMessageDetail.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Forwards a user selection as NodeSelected. If sender is not a TreeView, TryCast gives
    ''' Nothing and the resulting exception is reported with an empty detail string. An exception
    ''' thrown by a host handler is also caught here and reported with the selected node's value
    ''' path.
    ''' </summary>
    Protected Sub tvHighriseEngineering_SelectedNodeChanged(sender As Object, e As System.EventArgs) Handles tvHighriseEngineering.SelectedNodeChanged
        Dim objSelectedNode As TreeNode = Nothing
        Try
            objSelectedNode = TryCast(sender, TreeView).SelectedNode
            RaiseEvent UCHighriseEngineeringTreeview_TreeNode_NodeSelected(objSelectedNode)
        Catch ex As Exception
            Dim strMessageDetail As StringBuilder = New StringBuilder
            If objSelectedNode IsNot Nothing Then
                strMessageDetail.Append("NodeValuePath=" & objSelectedNode.ValuePath)
            End If
            ExceptionHandler(ex, strMessageDetail.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the trimmed strSearchNodeTreeID begins with the trimmed
    ''' strSearchInTreeID, meaning the candidate is the searched node or lies on its prefix path;
    ''' either argument empty gives False.
    ''' </summary>
    Private Function IsInSearchPath(ByVal strSearchNodeTreeID As String, ByVal strSearchInTreeID As String) As Boolean
        IsInSearchPath = False
        'Inputs
        '       strSearchNodeTreeID     = the Tree Id of the node that is being searched.
        '       strSearchInTreeID       = the Tree Id in which the strSearchNodeTreeID is being tested in. 
        'Outputs
        '       = True when TreeId is found in strSearchNodeTreeID. 
        Dim intRetVal As Long
        If Not strSearchNodeTreeID = "" And Not strSearchInTreeID = "" Then
            intRetVal = InStr(Trim(strSearchNodeTreeID), Trim(strSearchInTreeID))
            ' InStr gives the 1-based position of the first match, and the Left check accepts only
            ' a match at position 1. For search 001002003 and candidate 001002, InStr is 1 and
            ' Left(...,6) equals the candidate, so the result is True. For candidate 002003, InStr
            ' is 4 and Left(...,9) is the whole search id, so the result is False. The test works
            ' purely on characters, so 12 also counts as a prefix of 123.
            If intRetVal > 0 And (Left(strSearchNodeTreeID, CInt(intRetVal + Len(Trim(strSearchInTreeID)) - 1)) = Trim(strSearchInTreeID)) Then
                IsInSearchPath = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Applies the search to one freshly added node. An exact tree id match selects the node, runs
    ''' the client MaintainScrollPosition startup script and raises NodeSelected. A prefix match,
    ''' tested with IsInSearchPath, expands the node and also raises NodeSelected. A search id of
    ''' "-1" does nothing beyond clearing the flag.
    ''' </summary>
    Private Sub ExpandAndPopulateCurrentNodeIfRequired(ByVal tnNode As Node, ByVal strCurrentNodeTreeID As String, ByVal strSearchNodeTreeID As String)
        '---------------------------------------------------------------------------------------------------------------------------
        '-- Selects and populates a Treeview node on demand
        '-- 
        '-- Passed Values
        '--  tnNode = Current node
        '--  strSearchNodeTreeID = Tree Id of the Node to check and populate on demand
        '--  strCurrentNodeTreeID = Current node tree id
        '---------------------------------------------------------------------------------------------------------------------------
        Constants.ISTREENODESELECT = False
        ' Constants.ISTREENODESELECT is cleared above on every call and set True only by a match,
        ' so after a population loop it reflects just the last node checked.
        If Not strSearchNodeTreeID.ToString().Trim().Equals("-1") Then
            If strSearchNodeTreeID.ToString().Trim().Equals(strCurrentNodeTreeID) Then
                Constants.ISTREENODESELECT = True
                tnNode.Select()
                ' The script is registered with a fixed type and an empty key, so ClientScript
                ' emits it only once per response even if it is registered again.
                Me.Page.ClientScript.RegisterStartupScript(Me.Page.GetType(), "", "MaintainScrollPosition( );", True)
                RaiseEvent UCHighriseEngineeringTreeview_TreeNode_NodeSelected(tnNode)

            ElseIf IsInSearchPath(strSearchNodeTreeID.ToString().Trim(), strCurrentNodeTreeID.ToString().Trim()) Then
                Constants.ISTREENODESELECT = True
                ' Ancestors are only expanded, never selected, yet they still raise NodeSelected,
                ' so handlers see nodes here that are not the tree's SelectedNode.
                tnNode.Expand()
                RaiseEvent UCHighriseEngineeringTreeview_TreeNode_NodeSelected(tnNode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the message built by Services.ErrorHandlingService in lblTVMessage. If building or
    ''' showing it fails, the second exception's full text is written straight into the response
    ''' under an "Error in Application" heading. In neither case is the original exception rethrown.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblTVMessage.Text = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exc As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exc.ToString())
        End Try
    End Sub

End Class
