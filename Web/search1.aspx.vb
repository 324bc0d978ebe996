Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports HighriseEntityFramework
Imports UCHighriseEngineeringTreeview
Imports BusinessLogicLayer
Imports System.Collections.Generic

Partial Public Class Search1
    Inherits System.Web.UI.Page

    Dim objds As DataSet = New DataSet
    Protected WithEvents Body As HtmlControls.HtmlGenericControl = New HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' This instance serves the work order and requisition lookups in PopulateTreeview.
    ''' </summary>
    Dim objTaskBL As TaskBL = New TaskBL

    ''' <summary>
    ''' Handles the Init event of the Page control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        Try

        Catch ex As Exception
            'This will again call ExceptionHandler that has a StackTrace object in it
            ExceptionHandler(ex, New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Load event of the Search control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    Protected Sub Search_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Dim intLibraryNo As Integer

            If Not IsPostBack Then

                '------In future a condition can come.or the user can select whether customer/project/libraryl
                If Not Request.QueryString("LibNo") = String.Empty Then
                    ' Without LibNo, intLibraryNo stays 0 and that value is passed on to the
                    ' library lookups.
                    intLibraryNo = Convert.ToInt32(Request.QueryString("LibNo").ToString())
                End If

                'Load Task Libraries
                PopulateTreeview_LibraryWise(intLibraryNo)
            End If

        Catch ex As Exception
            'This will again call ExceptionHandler that has a StackTrace object in it
            Dim strAdditionalInfo As StringBuilder = New StringBuilder
            ' If the session has no username, this yields just "User=".
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Builds the initial tree for the resource kind named by the NodeType query string. Kinds not
    ''' listed leave the tree empty.
    ''' </summary>
    Private Sub PopulateTreeview_LibraryWise(ByVal intLibraryNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")
        'NodeType selects the resource whose list is to be fetched:
        'Task, Material, Equipment, Labour
        Dim NodeType As New HighriseTreeView.enumNodeTypes
        Dim _blMaterial As BusinessLogicLayer.MaterialLibraryBL
        Dim _blEquipment As BusinessLogicLayer.EquipmentLibraryBL
        Dim _blLabour As BusinessLogicLayer.LabourLibraryBL
        Dim lstMaterials As List(Of MaterialLibrary)
        Dim lstEquipments As List(Of EquipmentLibrary)
        Dim lstLabour As List(Of Labour)

        ' NodeType must be in the query string and be a number. Otherwise the conversion throws
        ' and Search_Load's handler reports it.
        NodeType = CType(Convert.ToInt32(Request.QueryString("NodeType").ToString()), HighriseTreeView.enumNodeTypes)

        Select Case NodeType
            Case HighriseTreeView.enumNodeTypes.TaskType
                ' The task path passes the optional arguments through; on first load they are the
                ' top-level defaults.
                PopulateTreeview(intLibraryNo, objParentNode, intParentNodeNo, strSearchNodeTreeID)


            Case HighriseTreeView.enumNodeTypes.Material
                _blMaterial = New BusinessLogicLayer.MaterialLibraryBL
                lstMaterials = Nothing
                lstMaterials = _blMaterial.GetMaterialListLibraryWise(intLibraryNo, intParentNodeNo)
                'Populate Treeview
                Me.tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Material, lstMaterials, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
            Case HighriseTreeView.enumNodeTypes.Labour
                _blLabour = New BusinessLogicLayer.LabourLibraryBL
                lstLabour = Nothing
                ' Labour is the only branch here that also passes the session GUID to its lookup.
                lstLabour = _blLabour.GetLabourNodeList(SessionManager.GUID, intLibraryNo, intParentNodeNo)
                'Populate Treeview
                Me.tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Labour, lstLabour, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

            Case HighriseTreeView.enumNodeTypes.Equipment
                _blEquipment = New BusinessLogicLayer.EquipmentLibraryBL
                lstEquipments = Nothing
                'Get top level equipments from Equipment Library
                If objParentNode Is Nothing Then
                    lstEquipments = _blEquipment.GetEquipmentsFromLibrary(intLibraryNo, intParentNodeNo)
                Else
                    lstEquipments = _blEquipment.GetEquipmentsFromLibrary(intLibraryNo, intParentNodeNo)
                End If
                'Populate Treeview
                Me.tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Equipment, lstEquipments, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, "-1")

        End Select
    End Sub

    ''' <summary>
    ''' Handles the UCHighriseEngineeringTreeview_TreeNode_Expand event of the tvwTaskLibrary control.
    ''' </summary>
    ''' <param name="objParentNode">The obj parent node.</param>
    ''' <param name="intParentNodeNo">The int parent node no.</param>
    Protected Sub tvwTaskLibrary_UCHighriseEngineeringTreeview_TreeNode_Expand(ByVal objParentNode As System.Web.UI.WebControls.TreeNode, ByVal intParentNodeNo As Integer) Handles tvwTaskLibrary.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            ' Expansion goes through the same library-wise path as the initial load, according to
            ' the NodeType the page was opened with. LibNo must be present and numeric here, or the
            ' exception is caught and shown in lblMessage.
            PopulateTreeview_LibraryWise(Convert.ToInt32(Request.QueryString("LibNo").ToString()), objParentNode, intParentNodeNo)
        Catch ex As Exception
            'This will again call ExceptionHandler that has a StackTrace object in it
            Dim strAdditionalInfo As StringBuilder = New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Handles the UCHighriseEngineeringTreeview_TreeNode_NodeSelected event of the tvwTaskLibrary control.
    ''' </summary>
    ''' <param name="objSelectedNode">The obj selected node.</param>
    Protected Sub tvwTaskLibrary_UCHighriseEngineeringTreeview_TreeNode_NodeSelected(ByVal objSelectedNode As System.Web.UI.WebControls.TreeNode) Handles tvwTaskLibrary.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try
            Dim _blQC As BusinessLogicLayer.QCBL = New BusinessLogicLayer.QCBL
            Dim dtQCList As DataTable = New DataTable 'It will contain data about the particular QC based on whose selected node
            If Not objSelectedNode Is Nothing Then
                ' Node values are expected as "type;number;code". At least three parts are needed,
                ' or indexing part 2 throws and the catch below reports it.
                Dim strNodeData() As String = objSelectedNode.Value.Split(";")
                Dim intNodeNo As Integer = Convert.ToInt32(strNodeData(1))
                Dim nodeType As HighriseTreeView.enumNodeTypes = Convert.ToInt32(strNodeData(0))
                ' Only the text before the first hyphen is returned as the name. For example,
                ' "Slab-Pour-A" returns "Slab".
                Dim NodeText() As String = objSelectedNode.Text.Split("-")

                ' Only nodes carrying a non-blank code return a value and close the window.
                ' Selecting any other node does nothing.
                If strNodeData(2).ToString.Trim <> "" Then
                    Dim sbJavaScript As StringBuilder = New StringBuilder
                    ' The returned string is "NodeType|number|code|name". NodeType comes from the
                    ' query string, not from the node. It is JavaScript-encoded because it is
                    ' placed inside single-quoted script literals below.
                    Dim strReturnValue As String = System.Web.HttpUtility.JavaScriptStringEncode(Request.QueryString("NodeType") & "|" & intNodeNo & "|" & strNodeData(2).ToString.Trim() & "|" & NodeText(0))
                    sbJavaScript.Append("<script type=""text/javascript"" language=""javascript"">")
                    ' Both the opener's and this window's returnValue are set, so the caller can
                    ' read the value whichever way the popup was opened.
                    sbJavaScript.Append("if (window.opener){ window.opener.returnValue = '" & strReturnValue & "';}")
                    sbJavaScript.Append("window.returnValue='" & strReturnValue & "';")
                    sbJavaScript.Append("window.close(); ")
                    sbJavaScript.Append("</script>")
                    ' The script is written straight into the postback response, so it runs as
                    ' soon as the browser loads it and closes the popup.
                    Response.Write(sbJavaScript.ToString().Trim())

                End If


            End If
        Catch ex As Exception
            'This will again call ExceptionHandler that has a StackTrace object in it
            Dim strAdditionalInfo As StringBuilder = New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Populates the treeview with the task library nodes below the given parent node.
    ''' </summary>
    ''' <param name="objParentNode">The obj parent node.</param>
    Private Sub PopulateTreeview(ByVal intLibraryNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")
        Dim objTaskLibrary As TaskLibraryBL = New TaskLibraryBL
        Dim strTaskNo As String
        Dim strCurrentTaskNo As String = ""
        strTaskNo = ""

        ' With no parent node, the top-level tasks of the library are loaded. On first load
        ' intParentNodeNo is 0.
        If objParentNode Is Nothing Then 'When no Parent node is selected, Master Nodes are to be shown
            Dim lstTasks As List(Of ProjectTask)
            lstTasks = Nothing
            lstTasks = objTaskLibrary.GetTaskListFromTaskLibrary(intLibraryNo, intParentNodeNo)

            Me.tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Task, lstTasks, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
        Else
            Dim strNodeData() As String = objParentNode.Value.Split(";")
            Dim intNodeNo As Integer = Convert.ToInt32(strNodeData(1))
            Dim nodeType As HighriseTreeView.enumNodeTypes = Convert.ToInt32(strNodeData(0))
            Dim strTaskNumber As String = ""
            strTaskNumber = strNodeData(2).ToString().Trim()
            Select Case nodeType
                ' Root nodes are expanded the same way as task nodes.
                Case HighriseTreeView.enumNodeTypes.Task, HighriseTreeView.enumNodeTypes.RootNode  ' 31-Root Node id of keep for other library(Task,Equipment,Labour,Resources,materials)

                    Dim lstTasks As List(Of ProjectTask)
                    lstTasks = Nothing
                    ' Task and root nodes load children by the parent number passed in by the
                    ' control. The resource branches below instead use the number parsed from the
                    ' node's own value.
                    lstTasks = objTaskLibrary.GetTaskListFromTaskLibrary(intLibraryNo, intParentNodeNo)

                    Me.tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Task, lstTasks, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
                Case HighriseTreeView.enumNodeTypes.Material
                    Dim lstMaterials As List(Of MaterialLibrary)
                    lstMaterials = Nothing
                    lstMaterials = objTaskLibrary.GetMaterialRequirementFromTaskLibrary(intNodeNo, intLibraryNo)

                    Me.tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Material, lstMaterials, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
                Case HighriseTreeView.enumNodeTypes.Labour
                    Dim lstLabour As List(Of Labour)
                    lstLabour = Nothing
                    lstLabour = objTaskLibrary.GetLabourRequirementFromTaskLibrary(intNodeNo, intLibraryNo)

                    Me.tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Labour, lstLabour, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

                Case HighriseTreeView.enumNodeTypes.Equipment
                    Dim lstEquipments As List(Of EquipmentLibrary)
                    lstEquipments = Nothing
                    lstEquipments = objTaskLibrary.GetEquipmentRequirementFromTaskLibrary(intNodeNo, intLibraryNo)

                    Me.tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Equipment, lstEquipments, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

                Case HighriseTreeView.enumNodeTypes.QC
                    Dim lstQCs As List(Of QualityCheck)
                    lstQCs = Nothing
                    lstQCs = objTaskLibrary.GetQCRequirementFromTaskLibrary(intNodeNo, intLibraryNo)

                    Me.tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.QC, lstQCs, "~\Images\quality-check-group.png", "~\Images\quality-check.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
                Case HighriseTreeView.enumNodeTypes.WorkOrder
                    'Convert the first and third item from string.
                    Dim strNodeDataWorkOrder() As String = strNodeData(2).Split("_")
                    Dim intLibraryNumber As Integer = CInt(strNodeDataWorkOrder(0))
                    Dim intTaskNumber As Integer = CInt(strNodeDataWorkOrder(2))
                    Dim lstWorkOrders As List(Of WorkOrder)
                    lstWorkOrders = Nothing


                    'Get all Workorders added to a task
                    lstWorkOrders = objTaskBL.GetWorkOrdersForTaskAndLabour(intLibraryNumber, intTaskNumber)

                    ' Work order and requisition nodes are given empty image paths.
                    Me.tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.WorkOrder, lstWorkOrders, "", "", objParentNode, strSearchNodeTreeID.ToString().Trim())

                Case HighriseTreeView.enumNodeTypes.Requisition
                    'Convert the first and third item from string.
                    Dim strNodeDataRS() As String = strNodeData(2).Split("_")
                    Dim intLibraryNumber As Integer = CInt(strNodeDataRS(0))
                    Dim intTaskNumber As Integer = CInt(strNodeDataRS(2))

                    Dim lstRequisitions As List(Of Requisition)
                    lstRequisitions = Nothing

                    'Get all Material Requisitions added to a task
                    lstRequisitions = objTaskBL.GetRequisitionsForTaskAndMaterial(intLibraryNumber, intTaskNumber)

                    Me.tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Requisition, lstRequisitions, "", "", objParentNode, strSearchNodeTreeID.ToString().Trim())
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Errors are shown in lblMessage rather than rethrown, so the page still renders after a
    ''' failure.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, ByVal strAdditionalInfo As String)
        Try
            Dim strMessage As StringBuilder = New StringBuilder
            strMessage.Append("User=" & Session("username"))
            ' The callers' info already starts with "User=", so the message carries the user name
            ' twice.
            If (strAdditionalInfo.Length > 0) Then
                strMessage.Append("; Additional Info=" + strAdditionalInfo)
            End If

            Me.lblMessage.Text = Services.ErrorHandlingServiceForPopup(ex, strMessage.ToString())

        Catch exc As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + exc.ToString())
        End Try
    End Sub
End Class
