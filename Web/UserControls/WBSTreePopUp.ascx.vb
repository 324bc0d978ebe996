' Provides a popup tree from which a node is picked out of a library, with its settings and the
' last pick kept in ViewState so they survive postbacks. A click on imgSearch builds the root
' level through PopulateTreeview_LibraryWise, which chooses the data source from NodeType.
' Expanding a node calls PopulateTreeview, which loads that node's children according to the type
' encoded in the node's own value. Clicking a node stores its id, tree id and text in the
' properties and txtSearch, hides divSearch, and then raises NodeSelected. Every handler sends
' failures to ExceptionHandler, which shows the message in lblMessage.
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Diagnostics
Imports BusinessLogicLayer
Imports System.Web.UI
Imports HighriseEntityFramework
Imports HighriseTreeView
Public Partial Class UserControls_WBSTreePopUp
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Selects which library the root level is read from, compared against
    ''' HighriseTreeView.enumNodeTypes; when never set, the ViewState value is Nothing and reads
    ''' back as 0.
    ''' </summary>
    Public Property NodeType() As Integer
        Get
            Return ViewState("NodeType")
        End Get
        Set(ByVal value As Integer)
            ViewState("NodeType") = value
        End Set
    End Property

    ''' <summary>
    ''' Library number used both for the root load and for every later expansion; imgSearch_Click
    ''' loads nothing while it is 0 or unset.
    ''' </summary>
    Public Property LibNo() As Integer
        Get
            Return ViewState("LibNo")
        End Get
        Set(ByVal value As Integer)
            ViewState("LibNo") = value
        End Set
    End Property

    ''' <summary>
    ''' Third field of the last selected node's value, trimmed; stays Nothing until a node with a
    ''' non-blank third field is picked.
    ''' </summary>
    Public Property TreeId() As String
        Get
            Return ViewState("TreeId")
        End Get
        Set(ByVal value As String)
            ViewState("TreeId") = value
        End Set
    End Property

    ''' <summary>
    ''' Id of the last selected node (field 1 of its value), set just before NodeSelected is raised.
    ''' </summary>
    Public Property TaskId() As Integer
        Get
            Return ViewState("TaskId")
        End Get
        Set(ByVal value As Integer)
            ViewState("TaskId") = value
        End Set
    End Property

    ''' <summary>
    ''' Pipe-joined summary of the last pick: for NodeType 3, a node value "3;42;ABC" and text
    ''' "Excavation-Phase 1", it becomes "3|42|ABC|Excavation".
    ''' </summary>
    Public Property SearchList() As String
        Get
            Return ViewState("SearchList")
        End Get
        Set(ByVal value As String)
            ViewState("SearchList") = value
        End Set
    End Property

    ''' <summary>
    ''' Raised only after the selection properties are filled, so a handler can read TaskId, TreeId
    ''' and SearchList.
    ''' </summary>
    Public Event NodeSelected()

    ''' <summary>
    ''' Used only for the work order and requisition lookups under task labour and task material
    ''' nodes.
    ''' </summary>
    Dim objTaskBL As New TaskBL()
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
        Catch ex As Exception

            ' Frame 0 of a new StackTrace is this method, so its name ("Page_Init") is passed as
            ' the additional info.
            ExceptionHandler(ex, New StackTrace().GetFrame(0).GetMethod().Name)

        End Try
    End Sub
#Region "Private Methods"
    ''' <summary>
    ''' Builds the root level for the library type in NodeType; each matched case also shows
    ''' divSearch, and a NodeType matching no case loads nothing and leaves divSearch as it was.
    ''' </summary>
    Private Sub PopulateTreeview_LibraryWise(ByVal intLibraryNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")

        Dim intNodeType As HighriseTreeView.enumNodeTypes
        ' The Integer from ViewState is converted and then held as the enum so the Select Case can
        ' match the named node types.
        intNodeType = Convert.ToInt32(NodeType)

        Select Case intNodeType

            Case HighriseTreeView.enumNodeTypes.Task

                ' The Task case ignores the parent arguments and always asks PopulateTreeview for
                ' the root, which loads the task list when no parent node is given.
                PopulateTreeview(intLibraryNo, Nothing, 0, "-1")

                Me.divSearch.Visible = True

            Case HighriseTreeView.enumNodeTypes.Material

                Dim objMaterialLibraryBL As MaterialLibraryBL = New MaterialLibraryBL
                Dim lstMaterial As List(Of MaterialLibrary) = Nothing

                lstMaterial = objMaterialLibraryBL.GetMaterialListLibraryWise(intLibraryNo, intParentNodeNo)
                ' Parent number 0 from the search click returns the top-level material groups; the
                ' search tree id is passed through trimmed.
                tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Material, lstMaterial, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Me.divSearch.Visible = True

            Case HighriseTreeView.enumNodeTypes.Labour

                Dim objLabourLibraryBL As LabourLibraryBL = New LabourLibraryBL
                Dim lstLabour As List(Of Labour) = Nothing

                ' Unlike the other libraries, the labour lookup also takes the session GUID along
                ' with the library and parent numbers.
                lstLabour = objLabourLibraryBL.GetLabourNodeList(SessionManager.GUID, intLibraryNo, intParentNodeNo)
                tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Labour, lstLabour, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Me.divSearch.Visible = True

            Case HighriseTreeView.enumNodeTypes.Equipments

                Dim objEquipmentLibraryBL As EquipmentLibraryBL = New EquipmentLibraryBL
                Dim lstEquipments As List(Of EquipmentLibrary) = Nothing
                If objParentNode Is Nothing Then
                    lstEquipments = objEquipmentLibraryBL.GetEquipmentsFromLibrary(intLibraryNo, intParentNodeNo)
                Else
                    lstEquipments = objEquipmentLibraryBL.GetEquipmentsFromLibrary(intLibraryNo, intParentNodeNo)
                End If

                ' The equipment tree always receives "-1" as the search tree id, whatever value
                ' was passed in.
                tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Equipment_Lib, lstEquipments, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, "-1")

                Me.divSearch.Visible = True

        End Select

    End Sub

#End Region


    Protected Sub tvwTaskLibrary_UCHighriseEngineeringTreeview_TreeNode_Expand(ByVal objParentNode As System.Web.UI.WebControls.TreeNode, ByVal intParentNodeNo As Integer) Handles tvwTaskLibrary.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try

            ' Children are loaded on demand using the stored LibNo; what gets loaded depends on
            ' the expanded node's type, not on NodeType.
            PopulateTreeview(Convert.ToInt32(LibNo.ToString), objParentNode, intParentNodeNo, "-1")

        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try

    End Sub

    Protected Sub tvwTaskLibrary_UCHighriseEngineeringTreeview_TreeNode_NodeSelected(ByVal objSelectedNode As System.Web.UI.WebControls.TreeNode) Handles tvwTaskLibrary.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try
            Dim QCBLObj As New QCBL()
            Dim dtQuality As New DataTable
            If objSelectedNode IsNot Nothing Then
                ' Node values hold "type;id;treeId"; a value with fewer than three parts throws
                ' here or below, and the Catch passes the error to ExceptionHandler.
                Dim strNodeInfo() As String = objSelectedNode.Value.Split(";")
                Dim intNodeID As Integer = Convert.ToInt32(strNodeInfo(1))
                Dim intNodeType As HighriseTreeView.enumNodeTypes = Convert.ToInt32(strNodeInfo(0))


                ' Only the text before the first "-" is kept, untrimmed, so "Slab - Level 2"
                ' yields "Slab " with its trailing space.
                Dim strNodeText() As String = objSelectedNode.Text.Split("-")


                ' Nodes whose third field is blank after trimming are not selectable: no state
                ' changes and no event is raised.
                If strNodeInfo(2).ToString.Trim <> "" Then

                    SearchList = NodeType & "|" & intNodeID & "|" & strNodeInfo(2).ToString.Trim & "|" & strNodeText(0)
                    txtSearch.Text = strNodeText(0)
                    TaskId = intNodeID
                    ' The hidden field receives the node id, the same value stored in TaskId.
                    hdLibraryNo.Value = intNodeID
                    TreeId = strNodeInfo(2).ToString.Trim

                    ' Hiding the search panel closes the popup's tree area once a pick is made.
                    Me.divSearch.Visible = False


                    RaiseEvent NodeSelected()
                End If

            End If
        Catch ex As Exception

            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' With no parent node, the task list for the library is loaded at the given parent number.
    ''' With a parent, the parent's value "type;id;treeId" decides what comes next. Requirement
    ''' lists under a task are keyed by the task id taken from the node. Library lists are keyed by
    ''' intParentNodeNo. A type that matches no case adds nothing.
    ''' </summary>
    Private Sub PopulateTreeview(ByVal intLibraryNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")

        Dim objTaskLibraryBL As New TaskLibraryBL
        Dim TaskTree As String
        Dim RootNodeName As String = ""
        TaskTree = ""

        If objParentNode Is Nothing Then
            Dim lstTask As List(Of ProjectTask) = Nothing
            lstTask = objTaskLibraryBL.GetTaskListFromTaskLibrary(intLibraryNo, intParentNodeNo)
            tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Task, lstTask, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString.Trim)
        Else
            RootNodeName = ""
            Dim strTaskNodeInfo() As String = objParentNode.Value.Split(";")
            Dim intTaskId As Integer = Convert.ToInt32(strTaskNodeInfo(1))
            Dim intNodeType As HighriseTreeView.enumNodeTypes = Convert.ToInt32(strTaskNodeInfo(0))
            ' RootNodeName takes the third field, which the TaskLabour and TaskMaterial cases also
            ' split below.
            RootNodeName = strTaskNodeInfo(2).ToString.Trim

            Select Case intNodeType
                Case HighriseTreeView.enumNodeTypes.Task, HighriseTreeView.enumNodeTypes.Child_Task
                    Dim lstTask As List(Of ProjectTask) = Nothing
                    lstTask = objTaskLibraryBL.GetTaskListFromTaskLibrary(intLibraryNo, intParentNodeNo)
                    tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Task, lstTask, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case HighriseTreeView.enumNodeTypes.Material
                    Dim lstMaterial As List(Of MaterialLibrary) = Nothing
                    ' Material, labour, equipment and quality-check requirements are fetched by
                    ' the node's task id and the library number; intParentNodeNo is not used for
                    ' these.
                    lstMaterial = objTaskLibraryBL.GetMaterialRequirementFromTaskLibrary(intTaskId, intLibraryNo)
                    tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Material, lstMaterial, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case HighriseTreeView.enumNodeTypes.Labour
                    Dim lstLabour As List(Of Labour) = Nothing
                    lstLabour = objTaskLibraryBL.GetLabourRequirementFromTaskLibrary(intTaskId, intLibraryNo)
                    tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Labour, lstLabour, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case HighriseTreeView.enumNodeTypes.Equipments
                    Dim lstEquipment As List(Of EquipmentLibrary) = Nothing
                    lstEquipment = objTaskLibraryBL.GetEquipmentRequirementFromTaskLibrary(intTaskId, intLibraryNo)
                    tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Equipment_Lib, lstEquipment, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, strSearchNodeTreeID.ToString.Trim)
                Case HighriseTreeView.enumNodeTypes.QualityCheck
                    Dim lstQualityCheck As List(Of QualityCheck) = Nothing
                    lstQualityCheck = objTaskLibraryBL.GetQCRequirementFromTaskLibrary(intTaskId, intLibraryNo)
                    tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.QualityCheck, lstQualityCheck, "~\Images\quality-check-group.png", "~\Images\quality-check.png", objParentNode, strSearchNodeTreeID.ToString.Trim)
                Case HighriseTreeView.enumNodeTypes.TaskLabour
                    ' The third field is split on "_": element 0 is the labour id and element 2
                    ' the task id, with element 1 skipped, so "5_x_12" gives LabourID 5 and TaskId
                    ' 12. Non-numeric parts fail in the implicit conversion and the error reaches
                    ' the caller's Catch.
                    Dim LabourInfo As String = strTaskNodeInfo(2)
                    Dim Tasklabour() As String = LabourInfo.Split("_")
                    Dim LabourID As Integer
                    ' This local TaskId shadows the ViewState property inside this case, so the
                    ' assignment does not change the stored selection.
                    Dim TaskId As Integer
                    LabourID = Tasklabour(0)
                    TaskId = Tasklabour(2)
                    Dim lstTaskLabour As List(Of WorkOrder) = Nothing
                    lstTaskLabour = objTaskBL.GetWorkOrdersForTaskAndLabour(LabourID, TaskId)
                    ' Work order and requisition nodes are added with empty image paths.
                    tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.WorkOrder, lstTaskLabour, "", "", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case HighriseTreeView.enumNodeTypes.TaskMaterial
                    Dim MaterialInfo As String = strTaskNodeInfo(2)
                    ' The order here is the reverse of TaskLabour: element 0 is the task id and
                    ' element 2 the material id, so "12_x_7" gives TaskId 12 and MaterialID 7.
                    Dim TaskMaterial() As String = MaterialInfo.Split("_")
                    Dim TaskId, MaterialID As Integer
                    TaskId = TaskMaterial(0)
                    MaterialID = TaskMaterial(2)
                    Dim lstTaskmaterial As List(Of Requisition) = Nothing
                    lstTaskmaterial = objTaskBL.GetRequisitionsForTaskAndMaterial(TaskId, MaterialID)
                    tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Requisition, lstTaskmaterial, "", "", objParentNode, strSearchNodeTreeID.ToString.Trim)
                ' The three library cases reload a library level below the expanded node by
                ' intParentNodeNo, the same way the root load does.
                Case HighriseTreeView.enumNodeTypes.Materials_Lib
                    Dim lstMaterial As List(Of MaterialLibrary) = Nothing
                    Dim objMaterialLibraryBL As MaterialLibraryBL = New MaterialLibraryBL
                    lstMaterial = objMaterialLibraryBL.GetMaterialListLibraryWise(intLibraryNo, intParentNodeNo)
                    tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Material, lstMaterial, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString.Trim)
                Case HighriseTreeView.enumNodeTypes.Labour_Lib
                    Dim objLabourLibraryBL As LabourLibraryBL = New LabourLibraryBL
                    Dim lstLabour As List(Of Labour) = Nothing
                    lstLabour = objLabourLibraryBL.GetLabourNodeList(SessionManager.GUID, intLibraryNo, intParentNodeNo)
                    tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Labour, lstLabour, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case HighriseTreeView.enumNodeTypes.Equipments_Lib

                    Dim objEquipmentLibraryBL As EquipmentLibraryBL = New EquipmentLibraryBL
                    Dim lstEquipments As List(Of EquipmentLibrary) = Nothing
                    If objParentNode Is Nothing Then
                        lstEquipments = objEquipmentLibraryBL.GetEquipmentsFromLibrary(intLibraryNo, intParentNodeNo)
                    Else
                        lstEquipments = objEquipmentLibraryBL.GetEquipmentsFromLibrary(intLibraryNo, intParentNodeNo)
                    End If

                    ' Unlike the root equipment load, this passes the search tree id through.
                    tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Equipment_Lib, lstEquipments, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

            End Select
        End If
    End Sub
    ''' <summary>
    ''' Builds "User=&lt;name&gt;" plus "; Additional Info=&lt;text&gt;" when that text is not
    ''' empty, and passes it to the popup error service. The service's result is shown in
    ''' lblMessage.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, ByVal strAdditionalInfo As String)
        Try
            Dim strEx As New StringBuilder
            strEx.Append("User=" & Session("username"))

            If strAdditionalInfo.Length > 0 Then strEx.Append("; Additional Info=" & strAdditionalInfo)

            lblMessage.Text = Services.ErrorHandlingServiceForPopup(ex, strEx.ToString)
        Catch exe As Exception
            ' If reporting itself fails, a red heading and the secondary exception's full text are
            ' written straight into the response.
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exe.ToString)
        End Try
    End Sub
    Protected Sub UserControls_WBSTreePopUp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub
    Protected Sub imgSearch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgSearch.Click
        Try

            ' The root is rebuilt from scratch with parent 0 and search tree id "-1"; the text in
            ' txtSearch is not passed to the load.
            If LibNo > 0 Then
                PopulateTreeview_LibraryWise(LibNo, Nothing, 0, "-1")
            End If

        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)

        End Try

    End Sub
    Protected Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        ' Closing only hides the panel; the ViewState selection and txtSearch keep their values.
        Me.divSearch.Visible = False
    End Sub
End Class
