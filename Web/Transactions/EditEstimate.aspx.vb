Imports BusinessLogicLayer
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports HighriseEntityFramework
Imports HighriseTreeView
Imports System.Data.SqlClient
Imports System.Text
Imports System.Configuration
Imports System.Web.UI.WebControls.WebControl

Partial Class Transactions_EditEstimate
    Inherits PageBase
    ''' <summary>
    ''' Shared business-layer instance for this page, used for the project-to-library lookup and for
    ''' every task, requirement, work-order and requisition list that PopulateTreeview loads into
    ''' the task tree.
    ''' </summary>
    Private objTaskBL As New TaskBL()
    ''' <summary>
    ''' Runs on every request. When hdnSearchNodeTreeID carries a tree ID other than "-1", the
    ''' library tree is rebuilt around that ID and the field is reset. On the first request only, it
    ''' binds the dropdowns, builds the root task tree, hides the editing panels and sets each
    ''' search popup's library kind. The Help button and panel are hidden at the end on every path,
    ''' including after a caught exception.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Base page load runs before any of this page's work.
        MyBase.Page_Load(sender, e)

        Try
            ' "-1" is the sentinel for "no search pending". Any other value is treated as a tree
            ' ID to focus the library tree on during this postback.
            If hdnSearchNodeTreeID.Value <> "-1" Then
                Dim intProjNo As Integer
                ' With no selected project item, intProjNo stays 0, so the library lookup is asked
                ' for project 0.
                If (ddlProject.SelectedItem IsNot Nothing) Then
                    intProjNo = Convert.ToInt32(ddlProject.SelectedItem.Value)
                End If
                ' Which library is rebuilt depends on hdNodeSelected, not on the project.
                ' PopulateTreeview_LibraryWise converts that field to Int32, so it must already
                ' hold a number or the Catch below reports the error.
                PopulateTreeview_LibraryWise(intProjNo, Nothing, 0, hdnSearchNodeTreeID.Value.ToString.Trim())
            End If
            ' Reset after use, so the focused rebuild happens once per set value and not on every
            ' later postback.
            hdnSearchNodeTreeID.Value = "-1"
            If Not IsPostBack Then
                ' The reason list is bound before SelectedValue is assigned, so the value 2 is
                ' matched against the bound items rather than an empty list.
                FillLibraryList()
                ddlReason.SelectedValue = 2
                ' After FillLibraryList the first project item is the "0" placeholder, so on first
                ' load SelectedValue is "0" and the root task tree is built for project 0. The
                ' value is "" only when no projects were bound.
                If ddlProject.SelectedValue <> "" Then
                    PopulateTreeview(CInt(ddlProject.SelectedValue))
                End If
                ' Editing, library tree, add, save/remove, QC and Help panels all start hidden.
                ' They are shown later by DisplayData and PopulateTreeview_LibraryWise once a
                ' task-tree node is picked.
                divEditEstimate.Visible = False
                divTree.Visible = False
                divAddbutton.Visible = False
                divbuttons.Visible = False
                divQC.Visible = False
                btnHelp.Visible = False
                ' Each popup is told which library it searches. Their autocomplete context keys
                ' are set separately, on every tree build, in PopulateTreeview.
                SearchMaterialPopup.SearchType = SearchType.MaterialLibrary
                SearchLabourPopup.SearchType = SearchType.LabourLibrary
                SearchEquipmentPopup.SearchType = SearchType.EquipmentLibrary
            End If
        Catch ex As Exception
            ' The only context attached to the error is the session user name. The same pattern is
            ' repeated in every handler below.
            Dim sb As New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try
        ' Placed after the Try so Help stays hidden even when loading failed.
        btnHelp.Visible = False
        divHelp.Visible = False
    End Sub

    ''' <summary>
    ''' Resolves the library used by a project for the session GUID. Both tree builders call it on
    ''' each build, so a project change takes effect without any cached value.
    ''' </summary>
    Private Function GetLibraryNoForProject(intProjectNo As Integer, intGUID As Integer) As Integer
        Return objTaskBL.GetLibraryNoForProject(intProjectNo, intGUID)
    End Function

    ''' <summary>
    ''' Shows the formatted error text in lblErrMessage. If formatting or display throws, it writes
    ''' a red heading plus the second exception's text straight into the response instead.
    ''' </summary>
    Private Sub ExceptionHandler(ex As Exception, Optional strAdditionalInfo As String = "")
        Try
            lblErrMessage.Visible = True
            lblErrMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch newex As Exception
            ' The fallback output carries newex, the failure of the handler itself, not the
            ' original exception.
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & newex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Binds the project list for the current session GUID and user, then the reason list. Each
    ''' list gets a "0" placeholder at index 0, but only when rows came back. An empty table leaves
    ''' that list empty with no placeholder. The "0" values are what the add and save handlers test
    ''' for "no reason chosen".
    ''' </summary>
    Private Sub FillLibraryList()
        Dim objLib As New LibraryManagerBL
        Dim objProjBL As New ProjectBL
        Dim dt As New DataTable
        ' Session("UserId").ToString() throws when the session has no UserId. On first load that
        ' is caught by Page_Load's handler.
        dt = objProjBL.GetProjectList("", SessionManager.GUID, Session("UserId").ToString())
        If (dt.Rows.Count > 0) Then
            ddlProject.DataSource = dt
            ' Columns.Item(name).ToString() yields the column name, so binding is by the names
            ' ProjNo and ProjNM. If either column is missing, Item returns Nothing and ToString
            ' throws.
            ddlProject.DataValueField = dt.Columns.Item("ProjNo").ToString()
            ddlProject.DataTextField = dt.Columns.Item("ProjNM").ToString()
            ddlProject.DataBind()
            Dim optionItem As New ListItem
            optionItem.Value = 0
            optionItem.Text = "--Select project--"
            ddlProject.Items.Insert(0, optionItem)
        End If

        Dim dtReason As New DataTable
        Dim projBL As New EditEstimateBL()
        dtReason = projBL.GetReason()
        If (dtReason.Rows.Count > 0) Then
            ddlReason.DataSource = dtReason
            ' Reasons are bound by position, not name: column 1 supplies the text and column 0 the
            ' value, whatever the columns are called.
            ddlReason.DataTextField = dtReason.Columns(1).ToString.Trim()
            ddlReason.DataValueField = dtReason.Columns(0).ToString.Trim()
            ddlReason.DataBind()
            Dim optionItem As New ListItem
            optionItem.Value = 0
            optionItem.Text = "--Select reason--"
            ddlReason.Items.Insert(0, optionItem)
        End If


    End Sub
 
    ''' <summary>
    ''' Builds or expands the task tree tvw. With no parent node it loads the tasks under
    ''' intParentNodeNo, which is 0 for the root. With a parent node, the parent's Value, parsed as
    ''' "type;number;treeId", chooses the child list: tasks, library requirements for a task, QC
    ''' requirements, or work orders and requisitions keyed from the tree ID. strSearchNodeTreeID is
    ''' passed unchanged to the tree control on every branch.
    ''' </summary>
    Private Sub PopulateTreeview(intProjectNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")

        Dim intLibraryNo As Integer
        ' Every build also points the three search popups' autocomplete context at this project's
        ' library. A project change therefore retargets the searches the next time the tree is
        ' built.
        intLibraryNo = GetLibraryNoForProject(intProjectNo, SessionManager.GUID)

        SearchMaterialPopup.AutoExtenderContextKey = intLibraryNo
        SearchLabourPopup.AutoExtenderContextKey = intLibraryNo
        SearchEquipmentPopup.AutoExtenderContextKey = intLibraryNo

        Dim strCurrency As String = ""
        Dim strRate As String = ""
        Try
            ' Root build: intParentNodeNo is 0 when called from page load, project change, save or
            ' delete.
            If objParentNode Is Nothing Then
                Dim lstProjectTask As List(Of ProjectTask) = Nothing
                lstProjectTask = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)
                tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.TaskRequirements, lstProjectTask, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, CStr(strSearchNodeTreeID).ToString.Trim())
            Else
                Dim arrParentNodeValue() As String
                Dim intParentObjectNo As Integer
                Dim enmParentNodeType As enumNodeTypes
                Dim intDummyNo As Integer
                Dim strTreeId As String
                strTreeId = ""
                ' Example: a value "T;42;9_0_42" gives type T, number 42 and tree ID "9_0_42". A
                ' value with fewer than three parts makes the indexing below throw, and the Catch
                ' reports it.
                arrParentNodeValue = objParentNode.Value.Split(";")
                intDummyNo = Convert.ToInt32(arrParentNodeValue(1))
                ' The integer is assigned straight to the enum. A type that matches no Case below
                ' adds no children and raises no error.
                enmParentNodeType = Convert.ToInt32(arrParentNodeValue(0))
                strTreeId = arrParentNodeValue(2).ToString.Trim

                Select Case (enmParentNodeType)
                    ' Task-like parents reload tasks by intParentNodeNo, supplied by the expand
                    ' event, not by the number parsed from the node value.
                    Case enumNodeTypes.Task, enumNodeTypes.ConstructionWorkOrder, enumNodeTypes.TaskGroup
                        Dim lstProjectTask As List(Of ProjectTask) = Nothing
                        lstProjectTask = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)
                        tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.TaskRequirements, lstProjectTask, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, CStr(strSearchNodeTreeID).ToString.Trim())

                    Case enumNodeTypes.MaterialLibrary
                        Dim lstMaterialRequirement As List(Of MaterialLibrary) = Nothing
                        ' For requirement groups, the number field of the parent value is the task
                        ' number. It is paired with the project's library number so only that
                        ' library's items are listed.
                        lstMaterialRequirement = objTaskBL.GetMaterialRequirementForTaskAndLibrary(intDummyNo, intLibraryNo)
                        tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.MaterialRequirement, lstMaterialRequirement, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, CStr(strSearchNodeTreeID).ToString.Trim())

                    Case enumNodeTypes.LabourLibrary
                        Dim lstLabourRequirement As List(Of Labour) = Nothing
                        lstLabourRequirement = objTaskBL.GetLabourRequirementForTaskAndLibrary(intDummyNo, intLibraryNo)
                        tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.LabourRequirement, lstLabourRequirement, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, CStr(strSearchNodeTreeID).ToString.Trim())

                    Case enumNodeTypes.EquipmentLibrary
                        Dim lstEquipmentRequirement As List(Of EquipmentLibrary) = Nothing
                        lstEquipmentRequirement = objTaskBL.GetEquipmentRequirementForTaskAndLibrary(intDummyNo, intLibraryNo)
                        tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.EquipmentRequirement, lstEquipmentRequirement, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, CStr(strSearchNodeTreeID).ToString.Trim())

                    Case enumNodeTypes.QualityCheckLibrary
                        Dim lstQCRequirement As List(Of QualityCheck) = Nothing
                        ' QC requirements are fetched by task number alone; the library number
                        ' plays no part.
                        lstQCRequirement = objTaskBL.GetQCRequirementForTask(intDummyNo)
                        tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.QualityCheckRequirement, lstQCRequirement, "~\Images\quality-check-group.png", "~\Images\quality-check.png", objParentNode, CStr(strSearchNodeTreeID).ToString.Trim())

                    Case enumNodeTypes.WorkOrderLibraryLabour
                        ' The tree ID is split on "_" and needs at least three parts. For labour,
                        ' part 0 is the labour number and part 2 the task number. For example,
                        ' "15_x_88" gives labour 15 and task 88. Part 1 is not read.
                        Dim arrParentNodeDummyNo() As String = arrParentNodeValue(2).Split("_")
                        Dim intLabourNo As Integer
                        Dim intTaskNo As Integer
                        intLabourNo = CInt(arrParentNodeDummyNo(0))
                        intTaskNo = CInt(arrParentNodeDummyNo(2))
                        Dim lstWorkOrders As List(Of BusinessLogicLayer.WorkOrder) = Nothing
                        lstWorkOrders = objTaskBL.GetWorkOrdersForTaskAndLabour(intLabourNo, intTaskNo)
                        ' Work-order and requisition nodes get empty image paths for both group
                        ' and item icons.
                        tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.ConstructionWorkOrderForLabour, lstWorkOrders, "", "", objParentNode, CStr(strSearchNodeTreeID).ToString.Trim())

                    Case enumNodeTypes.WorkOrderLibraryMaterial
                        ' The material branch reads the parts in the opposite order from labour:
                        ' part 0 is the task number and part 2 the material number. For example,
                        ' "88_x_15" gives task 88 and material 15.
                        Dim arrParentNodeDummyNo() As String = arrParentNodeValue(2).Split("_")
                        Dim intMaterialNo As Integer
                        Dim intTaskNo As Integer
                        intTaskNo = CInt(arrParentNodeDummyNo(0))
                        intMaterialNo = CInt(arrParentNodeDummyNo(2))
                        Dim lstRequisitions As List(Of BusinessLogicLayer.Requisition) = Nothing
                        lstRequisitions = objTaskBL.GetRequisitionsForTaskAndMaterial(intTaskNo, intMaterialNo)
                        tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.RequisitionForMaterial, lstRequisitions, "", "", objParentNode, CStr(strSearchNodeTreeID).ToString.Trim())
                End Select
            End If
        Catch ex As Exception
            ' Lookup failures and malformed node values, such as a non-numeric type or too few
            ' parts, end up here and are shown through lblErrMessage.
            Dim sb As New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Expansion of a task-tree node. The project number is taken only when the selected item's
    ''' value is not the "0" placeholder; otherwise it stays 0. No search ID is passed, so the "-1"
    ''' default applies.
    ''' </summary>
    Protected Sub tvw_TreeNode_Expand(objParentNode As TreeNode, intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            Dim intProjNo As Integer
            If (ddlProject.SelectedItem IsNot Nothing) Then
                If ddlProject.SelectedItem.Value <> 0 Then
                    intProjNo = Convert.ToInt32(ddlProject.SelectedItem.Value)
                End If
            End If
            PopulateTreeview(intProjNo, objParentNode, intParentNodeNo)
        Catch ex As Exception
            Dim sb As New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Fills the editing panel for the task-tree node chosen in TreeNodeSelected. For material,
    ''' labour and equipment requirements it fetches the current requirement and pre-fills the
    ''' quantity from the first row's Qty_Required, or 0 when no row exists. A QC requirement shows
    ''' only the QC panel. Types 1001–1004 keep the panel state set by PopulateTreeview_LibraryWise;
    ''' any other type hides every panel. ViewState("selectedNode") must be set beforehand, or
    ''' ToString throws.
    ''' </summary>
    Private Sub DisplayData()
        Dim dt As DataTable = Nothing
        Dim dtReqstnBL As EditEstimateBL = New EditEstimateBL()
        Dim nodeType As enumNodeTypes
        ' hdNodeSelected holds the type part of the node value, already stripped of highlight
        ' markup by TreeNodeSelected, so it converts cleanly to an integer.
        nodeType = Convert.ToInt32(hdNodeSelected.Value)
        lblName.Text = Me.ViewState("selectedNode").ToString
        lblNameHead.Text = "Name"
        Select Case (nodeType)
            Case enumNodeTypes.MaterialRequirement
                lblNameHead.Text = "Material Name"
                divAddbutton.Visible = False
                divbuttons.Visible = True
                divTree.Visible = False
                divEditEstimate.Visible = True
                divQC.Visible = False
                dt = New DataTable()
                ' Requirement lookups take the selected number and the task number, both stored in
                ' hidden fields by TreeNodeSelected. The labour and equipment calls below pass the
                ' raw field strings and rely on implicit conversion.
                dt = dtReqstnBL.GetMaterialRequirement(Convert.ToInt32(hdSelectedDummyNo.Value), Convert.ToInt32(hdTaskNo.Value))
            Case enumNodeTypes.LabourRequirement
                lblNameHead.Text = "Labour Name"
                divAddbutton.Visible = False
                divbuttons.Visible = True
                divTree.Visible = False
                divEditEstimate.Visible = True
                divQC.Visible = False
                dt = New DataTable()
                dt = dtReqstnBL.GetLabourRequirement(hdSelectedDummyNo.Value, hdTaskNo.Value)
            Case enumNodeTypes.EquipmentRequirement
                lblNameHead.Text = "Equipment Name"
                divAddbutton.Visible = False
                divbuttons.Visible = True
                divTree.Visible = False
                divEditEstimate.Visible = True
                divQC.Visible = False
                dt = New DataTable()
                dt = dtReqstnBL.GetEquipmentRequirement(hdSelectedDummyNo.Value, hdTaskNo.Value)

            Case enumNodeTypes.QualityCheckRequirement
                divAddbutton.Visible = False
                divbuttons.Visible = False
                divTree.Visible = False
                divEditEstimate.Visible = False
                divQC.Visible = True
            Case Else
                ' For these four types the panel visibility chosen by PopulateTreeview_LibraryWise
                ' is left as is. Only the heading label and the quantity box change. Type 1004
                ' gets no label of its own, so the heading stays "Name".
                If nodeType <> 1001 And nodeType <> 1003 And nodeType <> 1002 And nodeType <> 1004 Then
                    divAddbutton.Visible = False
                    divbuttons.Visible = False
                    divTree.Visible = False
                    divEditEstimate.Visible = False
                    divQC.Visible = False
                Else
                    If nodeType = 1001 Then
                        lblNameHead.Text = "Material Name"
                    ElseIf nodeType = 1003 Then
                        lblNameHead.Text = "Labour Name"
                    ElseIf nodeType = 1002 Then
                        lblNameHead.Text = "Equipment Name"
                    End If
                    txtEstimateqty.Text = ""
                End If
                ' Both Case Else branches put the reason back to the value 2.
                ddlReason.SelectedValue = 2
        End Select

        ' dt is non-null only after one of the three requirement lookups. In that case remarks are
        ' cleared and the quantity defaults to 0 before any fetched value overwrites it.
        If dt IsNot Nothing Then
            txtRemark.Text = ""

            txtEstimateqty.Text = 0
            ddlReason.SelectedValue = 2

            If (dt.Rows.Count > 0) Then
                ' Only the first row is used, even if the lookup returns several.
                txtEstimateqty.Text = dt.Rows(0)("Qty_Required")
            End If
        End If

    End Sub


    ''' <summary>
    ''' Handles a click in the task tree. It parses the node value "type;number;treeId" and strips
    ''' the two highlight span wrappers. It then stores the type, number, tree ID and task number in
    ''' hidden fields, rebuilds the matching library tree and calls DisplayData. Values without
    ''' exactly three parts hide the editing panels. The two branches on ViewState("SaveRecord")
    ''' differ in one respect: the save branch does not overwrite hdNodePath.
    ''' </summary>
    Protected Sub TreeNodeSelected(objSelectedNode As TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            Dim strarrNodeValues() As String
            Dim strnm As String = ""
            Dim nStr As String
            Dim str As String = ""

            ' SaveRecord is set only while the add and remove handlers rebuild the tree. If a
            ' selection is raised during that rebuild, the node path recorded before the save is
            ' kept for the re-expansion that follows.
            If Me.ViewState("SaveRecord") Is Nothing Then

                If objSelectedNode IsNot Nothing Then

                    strarrNodeValues = objSelectedNode.Value.Split(";")
                    ' Markup must be removed before the type is stored. For example, "<span
                    ' class='sel' …>T</span>" becomes "T", which later converts to an integer in
                    ' DisplayData and PopulateTreeview_LibraryWise.
                    strarrNodeValues(0) = strarrNodeValues(0).Replace("<span class='con' style='color:#2006C9!important' >", "")
                    strarrNodeValues(0) = strarrNodeValues(0).Replace("<span class='sel' style='color:#0099FF!important' >", "")
                    strarrNodeValues(0) = strarrNodeValues(0).Replace("</span>", "")
                    hdName.Value = strarrNodeValues(0)

                    If strarrNodeValues.Length = 3 Then
                        hdnSelectedNodeNo.Value = ""
                        hdNodeSelected.Value = strarrNodeValues(0)
                        ' The conversion rejects a non-integer second part with a FormatException,
                        ' which is caught below.
                        hdSelectedDummyNo.Value = Convert.ToInt32(strarrNodeValues(1))
                        Dim strID() As String = strarrNodeValues(2).Split("_")
                        hdTreeID.Value = strarrNodeValues(2)
                        ' The task number is the first "_" part of the tree ID; for example,
                        ' "42_3_9" gives hdTaskNo "42". hdTaskId keeps the second value part,
                        ' which the add and QC-delete handlers use.
                        hdTaskNo.Value = strID(0)
                        hdTaskId.Value = strarrNodeValues(1)
                        ' Recorded so the add, save and remove handlers can reopen the tree down
                        ' to this node after refreshing it.
                        hdNodePath.Value = objSelectedNode.ValuePath

                        ' Uses the hdNodeSelected just stored. For a type that is not a library,
                        ' no Case matches and tvSelected is left unchanged; only hdLibNo is
                        ' refreshed.
                        PopulateTreeview_LibraryWise(ddlProject.SelectedValue)


                        str = objSelectedNode.Text
                        str = str.Replace("<span class='con' style='color:#2006C9!important' >", "")
                        str = str.Replace("<span class='sel' style='color:#0099FF!important' >", "")
                        str = str.Replace("</span>", "")
                        ' The cleaned display text is put in ViewState before DisplayData runs,
                        ' because DisplayData reads it for lblName.
                        Me.ViewState("selectedNode") = str

                        DisplayData()

                        'Restrict save and show page if not a parent node selected
                    Else
                        ' Nodes whose value does not split into three parts cannot be edited, so
                        ' the editing and library areas are hidden.
                        divTree.Visible = False
                        divEditEstimate.Visible = False
                        divbuttons.Visible = False
                        divAddbutton.Visible = False
                    End If
                End If
            Else
                If objSelectedNode IsNot Nothing Then
                    strarrNodeValues = objSelectedNode.Value.Split(";")
                    strarrNodeValues(0) = strarrNodeValues(0).Replace("<span class='con' style='color:#2006C9!important' >", "")
                    strarrNodeValues(0) = strarrNodeValues(0).Replace("<span class='sel' style='color:#0099FF!important' >", "")
                    strarrNodeValues(0) = strarrNodeValues(0).Replace("</span>", "")
                    hdName.Value = strarrNodeValues(0)

                    If strarrNodeValues.Length = 3 Then
                        hdnSelectedNodeNo.Value = ""
                        hdNodeSelected.Value = strarrNodeValues(0)
                        hdSelectedDummyNo.Value = Convert.ToInt32(strarrNodeValues(1))
                        Dim strID() As String = strarrNodeValues(2).Split("_")
                        hdTreeID.Value = strarrNodeValues(2)
                        hdTaskNo.Value = strID(0)
                        hdTaskId.Value = strarrNodeValues(1)

                        PopulateTreeview_LibraryWise(ddlProject.SelectedValue)

                        nStr = objSelectedNode.Text
                        nStr = nStr.Replace("<span class='con' style='color:#2006C9!important' >", "")
                        nStr = nStr.Replace("<span class='sel' style='color:#0099FF!important' >", "")
                        nStr = nStr.Replace("</span>", "")
                        Me.ViewState("selectedNode") = nStr
                        DisplayData()
                        'Restrict save and show page if not a parent node selected
                    Else
                        divTree.Visible = False
                        divEditEstimate.Visible = False
                        divbuttons.Visible = False
                        divAddbutton.Visible = False
                    End If
                End If

            End If
            ' Startup scripts are keyed by page type and "pageLoad". The library-tree handler uses
            ' the same key, so if both register in one request only the first script is emitted.
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
            lblErrMessage.InnerText = ""
            lblErrMessage.Visible = False
        Catch ex As Exception
            Dim sb As New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the library tree tvSelected for the library kind given by hdNodeSelected. It stores
    ''' the project's library number in hdLibNo and shows the matching panels and search popup, then
    ''' loads the children of intParentNodeNo. strSearchNodeTreeID is handed to the control
    ''' unchanged. hdNodeSelected must hold an integer; for non-library types only hdLibNo changes.
    ''' </summary>
    Private Sub PopulateTreeview_LibraryWise(intProjectNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")

        Dim intLibraryNo As Integer
        intLibraryNo = GetLibraryNoForProject(intProjectNo, SessionManager.GUID)
        hdLibNo.Value = intLibraryNo
        Select Case (Convert.ToInt32(hdNodeSelected.Value))
            Case enumNodeTypes.MaterialLibrary
                lblLibName.Text = "Material Library"
                Dim objBL As New MaterialLibraryBL
                Dim lstMaterials As List(Of MaterialLibrary) = Nothing
                divEditEstimate.Visible = True
                divTree.Visible = True
                divAddbutton.Visible = True
                divbuttons.Visible = False
                ' The material branch stores the SearchType value, while the labour and equipment
                ' branches below store plain numeric literals.
                hdSearch.Value = SearchType.MaterialLibrary
                SearchEquipmentPopup.Visible = False
                SearchLabourPopup.Visible = False
                SearchMaterialPopup.Visible = True

                ' Material items are listed by library and parent node. Labour also passes the
                ' session GUID, and the QC list uses the GUID without the library number.
                lstMaterials = objBL.GetMaterialListLibraryWise(intLibraryNo, intParentNodeNo)

                tvSelected.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.MaterialLibrary, lstMaterials, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, CStr(strSearchNodeTreeID).ToString.Trim())

            Case enumNodeTypes.LabourLibrary
                lblLibName.Text = "Labour Library"
                hdSearch.Value = 4
                SearchEquipmentPopup.Visible = False
                SearchLabourPopup.Visible = True
                SearchMaterialPopup.Visible = False
                Dim objBL As New LabourLibraryBL
                Dim lstLibraryLabour As List(Of Labour) = Nothing
                divEditEstimate.Visible = True
                divTree.Visible = True
                divAddbutton.Visible = True
                divbuttons.Visible = False

                lstLibraryLabour = objBL.GetLabourNodeList(SessionManager.GUID, intLibraryNo, intParentNodeNo)

                tvSelected.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Labour, lstLibraryLabour, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, CStr(strSearchNodeTreeID).ToString.Trim())
            Case enumNodeTypes.EquipmentLibrary
                lblLibName.Text = "Equipment Library"
                hdSearch.Value = 6
                SearchEquipmentPopup.Visible = True
                SearchLabourPopup.Visible = False
                SearchMaterialPopup.Visible = False
                Dim objBL As New EquipmentLibraryBL
                Dim lstEquipmentLibrary As List(Of EquipmentLibrary) = Nothing
                divEditEstimate.Visible = True
                divTree.Visible = True
                divAddbutton.Visible = True
                divbuttons.Visible = False
                ' Both branches make the same call with the same arguments; objParentNode is only
                ' passed through to the control.
                If objParentNode Is Nothing Then
                    lstEquipmentLibrary = objBL.GetEquipmentsFromLibrary(intLibraryNo, intParentNodeNo)
                Else
                    lstEquipmentLibrary = objBL.GetEquipmentsFromLibrary(intLibraryNo, intParentNodeNo)
                End If

                tvSelected.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Equipment, lstEquipmentLibrary, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, CStr(strSearchNodeTreeID).ToString.Trim())

            Case enumNodeTypes.QualityCheckLibrary
                ' The QC library has no quantity entry, so the edit panel and all three search
                ' popups are hidden and only the add button is shown.
                lblLibName.Text = "Quality Check Library"
                divTree.Visible = True
                divEditEstimate.Visible = False
                SearchEquipmentPopup.Visible = False
                SearchLabourPopup.Visible = False
                SearchMaterialPopup.Visible = False
                divAddbutton.Visible = True
                divbuttons.Visible = False
                Dim objBL As New QCBL
                Dim lstQualityCheck As List(Of QualityCheck) = Nothing

                lstQualityCheck = objBL.GetQCLibrary(SessionManager.GUID, intParentNodeNo)

                tvSelected.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.QualityCheck, lstQualityCheck, "~\Images\quality-check-group.png", "~\Images\quality-check.png", objParentNode, CStr(strSearchNodeTreeID).ToString.Trim())
                Dim intChildCount As Integer = tvSelected.Nodes.Count

        End Select
    End Sub
    ''' <summary>
    ''' On a project change, rebuilds the root task tree for the chosen project and hides the
    ''' library tree and edit panel. Help is set visible inside the Try but hidden again after it,
    ''' so it ends hidden on every path.
    ''' </summary>
    Protected Sub ddlProject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlProject.SelectedIndexChanged

        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            ' Picking the "0" placeholder builds the task tree for project 0.
            PopulateTreeview(CInt(ddlProject.SelectedItem.Value), Nothing)
            divTree.Visible = False
            divEditEstimate.Visible = False
            btnHelp.Visible = True
        Catch ex As Exception
            Dim sb As New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try
        btnHelp.Visible = False
        divHelp.Visible = False
    End Sub

    ''' <summary>
    ''' Expansion in the library tree. The node path is recorded first. When
    ''' Constants.ISTREENODESELECT is False, the children load with the pending search ID from the
    ''' hidden field. Otherwise the ID comes from the search popup matching the current library
    ''' kind. Nothing loads when that popup has no selection or the library is QC.
    ''' </summary>
    Protected Sub tvSelected_UCHighriseEngineeringTreeview_TreeNode_Expand(ByVal objParentNode As TreeNode, ByVal intParentNodeNo As Integer) Handles tvSelected.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            hdnNodeValuePath.Value = objParentNode.ValuePath
            If Constants.ISTREENODESELECT = False Then
                PopulateTreeview_LibraryWise(ddlProject.SelectedValue, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString.Trim())
            Else
                Select Case (Convert.ToInt32(hdNodeSelected.Value))
                    Case enumNodeTypes.MaterialLibrary
                        If SearchMaterialPopup.SelectedItemValue1 IsNot Nothing Then
                            PopulateTreeview_LibraryWise(ddlProject.SelectedValue, objParentNode, intParentNodeNo, SearchMaterialPopup.SelectedItemValue1.ToString.Trim())
                        End If
                    Case enumNodeTypes.LabourLibrary
                        If SearchLabourPopup.SelectedItemValue1 IsNot Nothing Then
                            PopulateTreeview_LibraryWise(ddlProject.SelectedValue, objParentNode, intParentNodeNo, SearchLabourPopup.SelectedItemValue1.ToString.Trim())
                        End If
                    Case enumNodeTypes.EquipmentLibrary
                        If SearchEquipmentPopup.SelectedItemValue1 IsNot Nothing Then
                            PopulateTreeview_LibraryWise(ddlProject.SelectedValue, objParentNode, intParentNodeNo, SearchEquipmentPopup.SelectedItemValue1.ToString.Trim())
                        End If
                End Select
            End If

        Catch ex As Exception
            Dim sb As New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Handles a click in the library tree. The four work-order PO node types are ignored. For any
    ''' other node, the text before the first "-" is HTML-decoded and shown as the name. The node
    ''' number, path, child count and type go into hidden fields that imgbtnAddTask validates. The
    ''' quantity box is cleared whether or not a node was given.
    ''' </summary>
    Protected Sub tvSelected_UCHighriseEngineeringTreeview_TreeNode_NodeSelected(ByVal objSelectedNode As TreeNode) Handles tvSelected.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""
            Dim qcBL As New QCBL()
            Dim selectedNodeNo As Integer
            Dim nodeType As enumNodeTypes
            Dim dt As New DataTable
            If objSelectedNode IsNot Nothing Then
                Dim arrNodeData() As String
                arrNodeData = objSelectedNode.Value.Split(";")
                selectedNodeNo = Convert.ToInt32(arrNodeData(1))
                ' The value follows the same "type;number;…" layout as the task tree. A
                ' non-numeric part throws, and the Catch reports it.
                nodeType = Convert.ToInt32(arrNodeData(0))
                If nodeType = enumNodeTypes.WorkOrderOnLibraryMaterialPOFor Or nodeType = enumNodeTypes.WorkOrderOnLibraryLabourPOFor Or nodeType = enumNodeTypes.WorkOrderOnLibraryEquipmentPOFor Or nodeType = enumNodeTypes.WorkOrderOnLibraryQCPOFor Then
                    Exit Sub
                End If
                Dim arrTextValue() As String
                ' Splitting on every "-" means a name with its own hyphen is cut short. For
                ' example, "Steel-Rod - 12mm" shows as "Steel".
                arrTextValue = objSelectedNode.Text.Split("-")
                Dim strNodeName As String = System.Net.WebUtility.HtmlDecode(arrTextValue(0))
                lblName.Text = strNodeName

                ' These four fields carry the library-side choice to imgbtnAddTask. An empty
                ' hdnSelectedNodeNo or hdnNodeType there means "nothing picked".
                hdnSelectedNodeNo.Value = selectedNodeNo
                hdnNodeValuePath.Value = objSelectedNode.ValuePath
                hdnChildCount.Value = objSelectedNode.ChildNodes.Count
                hdnNodeType.Value = Convert.ToInt32(arrNodeData(0))

            End If
            txtEstimateqty.Text = ""
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearchLibraryTree();", True)
        Catch ex As Exception
            Dim sb As New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Adds the chosen library item to the task held in hdTaskId. The library kind comes from
    ''' hdNodeSelected. The amount is the quantity box, or 0 when empty; non-numeric text throws and
    ''' is caught. Each library kind checks three things: a non-group item is chosen, the reason is
    ''' not the "0" placeholder, and a node number exists. Each failed check shows a message and
    ''' exits. After the insert it clears inputs, rebuilds the task tree and reopens the saved path.
    ''' </summary>
    Protected Sub imgbtnAddTask_Click(sender As Object, e As EventArgs) Handles imgbtnAddTask.Click
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""
            ' Read at the start, so the value later passed to PopulateTreeview is the one from
            ' before CommonFunctions.ClearControl runs.
            Dim strID As String = hdTreeID.Value
            Dim amount As Decimal

            Dim objEditBL As New EditEstimateBL()

            If txtEstimateqty.Text <> "" Then
                amount = Convert.ToDecimal(txtEstimateqty.Text)
            Else
                amount = Convert.ToDecimal(0)
            End If
            ' When hdNodeSelected is not one of the four library kinds, no insert is made and
            ' execution continues to the refresh and success steps.
            Select Case (Convert.ToInt32(hdNodeSelected.Value))
                Case enumNodeTypes.MaterialLibrary
                    ' hdnNodeType is compared with the enum's numeric string, for example
                    ' CStr(MaterialGroup), so a group node is rejected as well as an empty
                    ' selection.
                    If hdnNodeType.Value = CStr(enumNodeTypes.MaterialGroup) Or hdnNodeType.Value = "" Then
                        lblErrMessage.Visible = True
                        lblErrMessage.InnerText = "Please Select Material !!"
                        Exit Sub
                    Else
                        If ddlReason.SelectedValue = "0" Then
                            lblErrMessage.Visible = True
                            lblErrMessage.InnerText = "Please Select Reason !!"
                            Exit Sub
                        Else
                            If hdnSelectedNodeNo.Value = "" Then
                                lblErrMessage.Visible = True
                                lblErrMessage.InnerText = "Please Select Material !!"
                                Exit Sub
                            Else
                                ' Arguments are, in order: library item number, task value,
                                ' amount, project, reason, remark, session user name and an empty
                                ' trailing string.
                                objEditBL.MaterialInsert(hdnSelectedNodeNo.Value, hdTaskId.Value, amount, ddlProject.SelectedValue, ddlReason.SelectedValue, txtRemark.Text, Session("username"), "")
                            End If
                        End If
                    End If
                Case enumNodeTypes.LabourLibrary
                    If hdnNodeType.Value = CStr(enumNodeTypes.LabourGroup) Or hdnNodeType.Value = "" Then
                        lblErrMessage.Visible = True
                        lblErrMessage.InnerText = "Please Select Labour !!"
                        Exit Sub
                    Else
                        If ddlReason.SelectedValue = "0" Then
                            lblErrMessage.Visible = True
                            lblErrMessage.InnerText = "Please Select Reason !!"
                            Exit Sub
                        Else
                            If hdnSelectedNodeNo.Value = "" Then
                                lblErrMessage.Visible = True
                                lblErrMessage.InnerText = "Please Select Labour !!"
                                Exit Sub
                            Else
                                objEditBL.LabourInsert(hdnSelectedNodeNo.Value, hdTaskId.Value, amount, ddlProject.SelectedValue, ddlReason.SelectedValue, txtRemark.Text, Session("username"), "")
                            End If
                        End If
                    End If
                Case enumNodeTypes.EquipmentLibrary
                    If hdnNodeType.Value = CStr(enumNodeTypes.EquipmentGroup) Or hdnNodeType.Value = "" Then
                        lblErrMessage.Visible = True
                        lblErrMessage.InnerText = "Please Select Equipment !!"
                        Exit Sub
                    Else
                        If ddlReason.SelectedValue = "0" Then
                            lblErrMessage.Visible = True
                            lblErrMessage.InnerText = "Please Select Reason !!"
                            Exit Sub
                        Else
                            If hdnSelectedNodeNo.Value = "" Then
                                lblErrMessage.Visible = True
                                lblErrMessage.InnerText = "Please Select Equipment !!"
                                Exit Sub
                            Else
                                objEditBL.EquipmentInsert(hdnSelectedNodeNo.Value, hdTaskId.Value, amount, ddlProject.SelectedValue, ddlReason.SelectedValue, txtRemark.Text, Session("username"), "")
                            End If

                        End If
                    End If
                ' QC needs no reason and ignores the amount. It checks for a selected node first,
                ' then rejects QC groups.
                Case enumNodeTypes.QualityCheckLibrary
                    If hdnSelectedNodeNo.Value = "" Then
                        lblErrMessage.Visible = True
                        lblErrMessage.InnerText = "Please Select Quality Check !!"
                        Exit Sub
                    Else
                        If hdnNodeType.Value = CStr(enumNodeTypes.QualityCheckGroup) Or hdnNodeType.Value = "" Then
                            lblErrMessage.Visible = True
                            lblErrMessage.InnerText = "Please Select Quality Check !!"
                            Exit Sub
                        Else
                            ' The task value comes before the QC number here, the reverse of the
                            ' other inserts, followed by fixed flag strings and DateTime.MinValue.
                            objEditBL.QCInsert(hdTaskId.Value, hdnSelectedNodeNo.Value, "Y", "", DateTime.MinValue, "N", "")
                        End If

                    End If
            End Select

            ' Inputs are cleared, then the reason is put back to 2 so the next edit starts with
            ' that default instead of whatever clearing left.
            CommonFunctions.ClearControl(Me.Page.Controls)
            ddlReason.SelectedValue = 2
            'Adding ViewState to identify whether the record is saved or not
            Me.ViewState("SaveRecord") = "SaveRecord"
            ' The SaveRecord flag is set only for this rebuild, so TreeNodeSelected keeps
            ' hdNodePath if the control raises a selection meanwhile. strID, the tree ID captured
            ' at entry, is passed as the search target.
            PopulateTreeview(ddlProject.SelectedValue, Nothing, 0, strID)
            Me.ViewState("SaveRecord") = Nothing
            If hdNodePath.Value IsNot Nothing Then
                Page.MaintainScrollPositionOnPostBack = True
                ' Reopens the task tree down to the node path recorded in TreeNodeSelected, with
                ' scroll position kept across the postback.
                tvw.ExpandTreeviewUptoValuePath(hdNodePath.Value.ToString.Trim())
            End If
            ' The success popup is raised through ShowMessage, on top of the inline label used
            ' elsewhere.
            ShowMessage("Record saved successfully!", "success")
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""
            txtEstimateqty.Text = ""
        Catch ex As Exception
            Dim sb As New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Updates the estimate quantity of the requirement chosen in the task tree. The reason must
    ''' not be the "0" placeholder, or it shows "Select Reason" and exits before any change. Only
    ''' the three requirement types are updated; other types fall through to the refresh. Afterwards
    ''' panels are hidden and the root task tree is rebuilt with no search ID before the saved path
    ''' is reopened. No ClearControl or SaveRecord flag is used here.
    ''' </summary>
    Protected Sub imgbtnSave_Click(sender As Object, e As EventArgs) Handles imgbtnSave.Click
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            Dim ntype As enumNodeTypes
            Dim strID As String = hdTreeID.Value
            Dim amount As Decimal
            Dim objEditBL As New EditEstimateBL()

            If txtEstimateqty.Text <> "" Then
                amount = Convert.ToDecimal(txtEstimateqty.Text)
            Else
                amount = 0
            End If
            ' The string value is compared with the integer 0, so the placeholder "0" matches.
            If ddlReason.SelectedValue = 0 Then
                lblMessage.Visible = True
                lblMessage.InnerText = "Select Reason"
                Exit Sub
            Else

                ntype = Convert.ToInt32(hdNodeSelected.Value)
                Select Case (ntype)
                    Case enumNodeTypes.MaterialRequirement
                        ' Update calls take the selected number and task number from
                        ' TreeNodeSelected, then amount, reason, remark and user.
                        objEditBL.MaterialUpdate(hdSelectedDummyNo.Value, hdTaskNo.Value, amount, ddlReason.SelectedValue, txtRemark.Text, Session("username"), "")
                    Case enumNodeTypes.LabourRequirement
                        objEditBL.LabourUpdate(hdSelectedDummyNo.Value, hdTaskNo.Value, amount, ddlReason.SelectedValue, txtRemark.Text, Session("username"), "")
                    Case enumNodeTypes.EquipmentRequirement
                        objEditBL.EquipmentUpdate(hdSelectedDummyNo.Value, hdTaskNo.Value, amount, ddlReason.SelectedValue, txtRemark.Text, Session("username"), "")

                End Select
            End If

            ddlReason.SelectedValue = 2
            SetVisibility()
            PopulateTreeview(ddlProject.SelectedValue, Nothing, 0)
            If hdNodePath.Value IsNot Nothing Then
                Page.MaintainScrollPositionOnPostBack = True
                tvw.ExpandTreeviewUptoValuePath(hdNodePath.Value.ToString.Trim())
            End If
            lblMessage.Visible = True
            lblMessage.InnerText = "Record modified successfully!"
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""
        Catch ex As Exception
            Dim sb As New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Hides the four editing areas; divQC is not touched.
    ''' </summary>
    Private Sub SetVisibility()
        divEditEstimate.Visible = False
        divTree.Visible = False
        divAddbutton.Visible = False
        divbuttons.Visible = False
    End Sub

    ''' <summary>
    ''' Deletes the requirement chosen in the task tree, dispatched by hdNodeSelected with the same
    ''' keys as the save handler. No reason check is made; the current reason value, placeholder
    ''' included, is passed as is. It then clears inputs, hides panels and rebuilds the root task
    ''' tree under the SaveRecord flag before reopening the saved path.
    ''' </summary>
    Protected Sub imgbtnRemove_Click(sender As Object, e As EventArgs) Handles imgbtnRemove.Click
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            Dim ntype As enumNodeTypes
            Dim strID As String
            strID = hdTreeID.Value
            Dim objEditBL As New EditEstimateBL()
            ntype = Convert.ToInt32(hdNodeSelected.Value)
            Select Case (ntype)
                Case enumNodeTypes.MaterialRequirement
                    objEditBL.MaterialDelete(hdSelectedDummyNo.Value, hdTaskNo.Value, ddlReason.SelectedValue, txtRemark.Text, Session("username"), "")
                Case enumNodeTypes.LabourRequirement
                    objEditBL.LabourDelete(hdSelectedDummyNo.Value, hdTaskNo.Value, ddlReason.SelectedValue, txtRemark.Text, Session("username"), "")
                Case enumNodeTypes.EquipmentRequirement
                    objEditBL.EquipmentDelete(hdSelectedDummyNo.Value, hdTaskNo.Value, ddlReason.SelectedValue, txtRemark.Text, Session("username"), "")
            End Select

            CommonFunctions.ClearControl(Me.Page.Controls)
            ddlReason.SelectedValue = 2
            SetVisibility()
            ' strID is replaced by the node path here, so this rebuild's search argument is the
            ' ValuePath rather than the tree ID read at the start.
            strID = hdNodePath.Value
            Me.ViewState("SaveRecord") = "SaveRecord"
            PopulateTreeview(ddlProject.SelectedValue, Nothing, 0, strID)
            Me.ViewState("SaveRecord") = Nothing
            If hdNodePath.Value IsNot Nothing Then
                Page.MaintainScrollPositionOnPostBack = True
                tvw.ExpandTreeviewUptoValuePath(hdNodePath.Value.ToString.Trim())
            End If
            lblMessage.Visible = True
            lblMessage.InnerText = "Records Deleted Successfully"
        Catch ex As Exception
            Dim sb As New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Removes the QC entry for the task value in hdTaskId, refreshes the root task tree around the
    ''' saved tree ID and hides the QC panel. The check converts the hidden string to a number; an
    ''' empty value throws and is reported through ExceptionHandler.
    ''' </summary>
    Protected Sub imgbtnQCDelete_Click(sender As Object, e As EventArgs) Handles imgbtnQCDelete.Click
        Try
            Dim strID As String
            Dim qcBO As New QCBL()
            If hdTaskId.Value > 0 Then
                strID = hdTreeID.Value
                ' The session is read with the key "UserName" here and "username" elsewhere.
                ' ASP.NET session keys are case-insensitive, so both read the same entry.
                qcBO.QCRemove(hdTaskId.Value, Session("UserName"))
                lblMessage.Visible = True
                lblMessage.InnerText = "Records Deleted Successfully"
                PopulateTreeview(ddlProject.SelectedValue, Nothing, 0, strID)
                divQC.Visible = False
            End If
        Catch ex As Exception
            Dim sb As New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' After a choice in the equipment search, the library tree is rebuilt from the root and
    ''' focused on the chosen item. The library kind is still taken from hdNodeSelected, not from
    ''' which popup fired. The project is 0 when no item is selected.
    ''' </summary>
    Protected Sub SearchEquipmentPopup_SearchText_SearchSelected() Handles SearchEquipmentPopup.SearchText_SearchSelected
        Try
            Dim intProjNo As Integer
            If (ddlProject.SelectedItem IsNot Nothing) Then
                intProjNo = Convert.ToInt32(ddlProject.SelectedItem.Value)
            End If
            If SearchEquipmentPopup.SelectedItemValue1 IsNot Nothing Then
                PopulateTreeview_LibraryWise(intProjNo, Nothing, 0, SearchEquipmentPopup.SelectedItemValue1.ToString.Trim())
            End If

        Catch ex As Exception
            Dim sb As New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the equipment search: rebuild from the root focused on the chosen material,
    ''' with the library kind from hdNodeSelected.
    ''' </summary>
    Protected Sub SearchMaterialPopup_SearchText_SearchSelected() Handles SearchMaterialPopup.SearchText_SearchSelected
        Try
            Dim intProjNo As Integer
            If (ddlProject.SelectedItem IsNot Nothing) Then
                intProjNo = Convert.ToInt32(ddlProject.SelectedItem.Value)
            End If
            If SearchMaterialPopup.SelectedItemValue1 IsNot Nothing Then
                PopulateTreeview_LibraryWise(intProjNo, Nothing, 0, SearchMaterialPopup.SelectedItemValue1.ToString.Trim())
            End If
        Catch ex As Exception
            Dim sb As New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Same flow for labour: nothing happens unless the popup holds a selected value.
    ''' </summary>
    Protected Sub SearchLabourPopup_SearchText_SearchSelected() Handles SearchLabourPopup.SearchText_SearchSelected
        Try
            Dim intProjNo As Integer
            If (ddlProject.SelectedItem IsNot Nothing) Then
                intProjNo = Convert.ToInt32(ddlProject.SelectedItem.Value)
            End If
            If SearchLabourPopup.SelectedItemValue1 IsNot Nothing Then
                PopulateTreeview_LibraryWise(intProjNo, Nothing, 0, SearchLabourPopup.SelectedItemValue1.ToString.Trim())
            End If
        Catch ex As Exception
            Dim sb As New StringBuilder()
            sb.Append("User=" & Session("username"))
            ExceptionHandler(ex, sb.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Emits a client swal() call with an empty title, the message and the type, for example
    ''' "success". The script is wrapped in its own script tags, which is why addScriptTags is
    ''' False. It is registered under the page class type with the key "ajax", so a second call in
    ''' the same request is not emitted.
    ''' </summary>
    Protected Sub ShowMessage(Message As String, MessageType As String)
        Dim ModuleName As String = ConfigurationManager.AppSettings("ModuleName")
        Dim StrScript As String = String.Format("swal({{title:'{0}', text:'{1}', type:'{2}'}});", "", Message, MessageType)
        Dim sb As New StringBuilder()
        sb.Append("<script language='javascript'>")
        sb.Append(StrScript)
        sb.Append("</script>")

        ScriptManager.RegisterStartupScript(Page, Me.GetType(), "ajax", sb.ToString(), False)
    End Sub

End Class
