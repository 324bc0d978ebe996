' Maintains a task library as a tree of groups and tasks, and links materials, labour, equipment
' and quality checks to tasks. The outer tree tvw shows the chosen library's tasks and their
' linked items. Selecting a node there splits its 'type;number;treeId' value into hidden fields,
' and the later button handlers read those fields rather than the tree. A second tree,
' tvwTaskLibrary, lists the library of the selected item kind so that an entry can be picked and
' linked. Each change goes through a business-layer class, then tvw is reloaded and re-expanded
' along the saved value path.
Imports System.Data
Imports System.Net
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BusinessLogicLayer
Imports DataAccessLayer
Imports HighriseEntityFramework
Imports HighriseTreeView

Public Partial Class Master_Library_TaskLibrary
    Inherits PageBase

    ''' <summary>
    ''' Its values 1, 2 and 3 match the numeric kind that this page passes first to GetLinkages,
    ''' LinkageInsert, LinkageUpdate and LinkageDelete for material, labour and equipment. Those
    ''' calls use the literals rather than this enum, so the two must be kept in step.
    ''' </summary>
    Public Enum TaskName
        Material = 1
        Labour = 2
        Equipment = 3
    End Enum

    ''' <summary>
    ''' Only PopulateTreeview reads this field, for the work-order and requisition branches. The
    ''' locals named objTaskBL and objTaskBl in other methods shadow it, because VB names are
    ''' case-insensitive.
    ''' </summary>
    Dim objTaskBL As New TaskBL

    ''' <summary>
    ''' Stored as its number in hdnNodeTypeToBeAddedOrUpdated. It is set to Group when a library
    ''' root is selected or Add Group is clicked, and to Leaf when Add Task is clicked.
    ''' </summary>
    Public Enum enmNodeTypeToBeAddedOrUpdated
        Group = 0
        Leaf = 1
    End Enum

    ''' <summary>
    ''' Kept in hdnAddNewOrUpdateMode across postbacks. imgbtnAddGroup_Click and imgbtnAdd_Click
    ''' compare it with AddNew to choose between inserting, after a duplicate-name check, and
    ''' updating the node held in hdSelectedDummyNo.
    ''' </summary>
    Public Enum enmAddNewOrUpdateMode
        AddNew = 0
        Update = 1
    End Enum

    ''' <summary>
    ''' Loads one level of the task tree into tvw. A missing parent node means a fresh load of the
    ''' whole tree, which every save and delete handler asks for. A parent node means
    ''' tvw_TreeNode_Expand is filling in children, and the loader is chosen from the type code in
    ''' the node's value. strSearchNodeTreeID is handed to the tree control on every branch, with
    ''' '-1' as the default.
    ''' </summary>
    Private Sub PopulateTreeview(ByVal intLibraryNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")
        Dim objTaskLibraryBL As New TaskLibraryBL
        ' The search popup's context key combines the library number with a fixed 2, so library 4
        ' gives '4|2'. It is reset on every population, so searches follow the library that is
        ' loaded now.
        SearchTaskPopUp.AutoExtenderContextKey = intLibraryNo & "|" & 2
        Dim strParentNodeName As String = ""
        Dim strTaskTreeID As String = ""
        If objParentNode Is Nothing Then
            Dim lstTasks As List(Of ProjectTask) = Nothing
            lstTasks = objTaskLibraryBL.GetTaskListFromTaskLibrary(intLibraryNo, intParentNodeNo)
            tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TaskLibrary, lstTasks, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString.Trim)
        Else
            Dim arrNodeDetails() As String
            Dim eNodeType As enumNodeTypes
            Dim intDummyNodeNo As Integer
            Dim strAdditionInfo As String = ""
            Dim strValue As String = objParentNode.Value
            ' Node values are ';'-separated into a type code, a node number and a tree id. For a
            ' value '<type>;42;15_3_88', intDummyNodeNo is 42 and strAdditionInfo is '15_3_88'. A
            ' value with fewer than three fields makes the indexing here throw.
            arrNodeDetails = strValue.Split(";")
            intDummyNodeNo = Convert.ToInt32(arrNodeDetails(1))
            eNodeType = Convert.ToInt32(arrNodeDetails(0))
            strAdditionInfo = arrNodeDetails(2).ToString().Trim()
            Select Case eNodeType
                ' Expanding a group or a task loads its children with the same call as the top
                ' level. intParentNodeNo, supplied by the tree control's expand event, selects the
                ' level.
                Case enumNodeTypes.TaskNodeForTaskLibrary, enumNodeTypes.TaskForTaskLibrary
                    Dim lstTasks As List(Of ProjectTask) = Nothing
                    lstTasks = objTaskLibraryBL.GetTaskListFromTaskLibrary(intLibraryNo, intParentNodeNo)

                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TaskLibrary, lstTasks, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                ' The item branches load the materials, labour, equipment or quality checks linked
                ' to the node whose number is the value's second field, within the current
                ' library.
                Case enumNodeTypes.MaterialForTaskLibrary
                    Dim lstTaskNodes As List(Of MaterialLibrary) = Nothing
                    lstTaskNodes = objTaskLibraryBL.GetMaterialRequirementFromTaskLibrary(intDummyNodeNo, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TaskLibraryMaterial, lstTaskNodes, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case enumNodeTypes.LabourForTaskLibrary
                    Dim lstTaskNodes As List(Of Labour) = Nothing
                    lstTaskNodes = objTaskLibraryBL.GetLabourRequirementFromTaskLibrary(intDummyNodeNo, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TaskLibraryLabour, lstTaskNodes, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case enumNodeTypes.EquipmentForTaskLibrary
                    Dim lstTaskNodes As List(Of EquipmentLibrary) = Nothing
                    lstTaskNodes = objTaskLibraryBL.GetEquipmentRequirementFromTaskLibrary(intDummyNodeNo, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TaskLibraryEquipment, lstTaskNodes, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case enumNodeTypes.QualityCheckForTaskLibrary
                    Dim lstQualityChecks As List(Of QualityCheck) = Nothing
                    lstQualityChecks = objTaskLibraryBL.GetQCRequirementFromTaskLibrary(intDummyNodeNo, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TaskLibraryQC, lstQualityChecks, "~\Images\quality-check-group.png", "~\Images\quality-check.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case enumNodeTypes.WorkOrderForOrderRec
                    ' The tree id is '_'-separated: part 0 is read as the task number and part 2
                    ' as the labour number, so '15_3_88' looks up work orders for task 15 and
                    ' labour 88. Part 1 is not read. The String-to-Integer assignments use VB's
                    ' implicit conversion and throw on non-numeric parts.
                    Dim arrTask() As String = arrNodeDetails(2).Split("_")
                    Dim intTaskNodeNo As Integer = arrTask(0)
                    Dim intLabourNodeNo As Integer = arrTask(2)
                    Dim lstWorkOrders As List(Of WorkOrder) = Nothing
                    lstWorkOrders = objTaskBL.GetWorkOrdersForTaskAndLabour(intTaskNodeNo, intLabourNodeNo)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.WorkOrderForOrderRec, lstWorkOrders, "", "", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case enumNodeTypes.RequisitionForOrderRec
                    ' Same layout as the work-order case, with part 2 read as the material number.
                    Dim arrTask() As String = arrNodeDetails(2).Split("_")
                    Dim intTaskNodeNo As Integer = arrTask(0)
                    Dim intMaterialNodeNo As Integer = arrTask(2)

                    Dim lstRequisitions As List(Of Requisition) = Nothing
                    lstRequisitions = objTaskBL.GetRequisitionsForTaskAndMaterial(intTaskNodeNo, intMaterialNodeNo)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.RequisitionForOrderRec, lstRequisitions, "", "", objParentNode, strSearchNodeTreeID.ToString.Trim)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Wraps TaskBL.GetLibraryNoForProject with a fresh TaskBL. The local declaration shadows the
    ''' page-level objTaskBL.
    ''' </summary>
    Private Function GetLibraryNoForProject(ByVal intProjectNo As Integer, intGuid As Integer) As Integer
        Dim objTaskBL As New TaskBL
        Return objTaskBL.GetLibraryNoForProject(intProjectNo, intGuid)
    End Function

    ''' <summary>
    ''' Fills the second tree, tvwTaskLibrary, with the library of the item kind chosen in tvw, and
    ''' switches the detail panel to the matching labels and buttons. The kind is read from
    ''' hdNodeSelected, the type code of the last tvw selection, so it must hold a number before
    ''' this runs or the conversion throws. Material and labour pass the search tree id through,
    ''' while equipment and quality check pass '-1'.
    ''' </summary>
    Private Sub PopulateTreeview_LibraryWise(ByVal intLibraryNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")
        ' The material search popup is keyed by the bare library number, unlike the task search's
        ' 'library|2' key.
        SearchMaterialPopUp.AutoExtenderContextKey = intLibraryNo
        Dim eNodeType As enumNodeTypes = Convert.ToInt32(hdNodeSelected.Value)
        Select Case eNodeType
            ' In each library branch divExtrabuttons is hidden, and SearchMaterialPopUp is shown
            ' only for material. The quality-check branch swaps ImageAddTask for ImageAddQC and
            ' hides divExtraDetails.
            Case enumNodeTypes.MaterialForTaskLibrary
                lblLibName.Text = "Material Library"
                lblDummyName.Text = "Material Name"
                Dim objMaterialLibraryBL As New MaterialLibraryBL
                CommonFunctions.SetLibraryMode(5, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                divExtraDetails.Visible = True
                taskLibrarySection.Visible = True
                ImageAddTask.Visible = True
                ImageAddQC.Visible = False
                divExtrabuttons.Visible = False
                Dim lstTaskNodes As List(Of MaterialLibrary) = Nothing
                ' Materials are read by library and parent number. The labour and quality-check
                ' loaders below also take SessionManager.GUID.
                lstTaskNodes = objMaterialLibraryBL.GetMaterialListLibraryWise(intLibraryNo, intParentNodeNo)
                tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TaskLibraryMaterial, lstTaskNodes, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString.Trim)
                SearchMaterialPopUp.Visible = True
            Case enumNodeTypes.LabourForTaskLibrary
                lblLibName.Text = "Labour Library"
                lblDummyName.Text = "Labour Name"
                CommonFunctions.SetLibraryMode(5, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                divExtraDetails.Visible = True
                taskLibrarySection.Visible = True
                ImageAddTask.Visible = True
                ImageAddQC.Visible = False
                divExtrabuttons.Visible = False
                Dim objLabourLibraryBL As New LabourLibraryBL
                Dim lstTaskNodes As List(Of Labour) = Nothing
                lstTaskNodes = objLabourLibraryBL.GetLabourNodeList(SessionManager.GUID, intLibraryNo, intParentNodeNo)
                tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TaskLibraryLabour, lstTaskNodes, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString.Trim)
                SearchMaterialPopUp.Visible = False
            Case enumNodeTypes.EquipmentForTaskLibrary
                lblLibName.Text = "Equipment Library"
                lblDummyName.Text = "Equipment Name"
                CommonFunctions.SetLibraryMode(5, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                divExtraDetails.Visible = True
                taskLibrarySection.Visible = True
                divExtrabuttons.Visible = False
                ImageAddTask.Visible = True
                ImageAddQC.Visible = False
                Dim objEquipmentLibraryBL As New EquipmentLibraryBL
                Dim lstTaskNodes As List(Of EquipmentLibrary) = Nothing
                If objParentNode Is Nothing Then
                    lstTaskNodes = objEquipmentLibraryBL.GetEquipmentsFromLibrary(intLibraryNo, intParentNodeNo)
                Else
                    lstTaskNodes = objEquipmentLibraryBL.GetEquipmentsFromLibrary(intLibraryNo, intParentNodeNo)
                End If
                tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TaskLibraryEquipment, lstTaskNodes, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, "-1")

                SearchMaterialPopUp.Visible = False
            Case enumNodeTypes.QualityCheckForTaskLibrary
                lblLibName.Text = "Quality Check Library"
                lblDummyName.Text = "Quality Check Name"
                CommonFunctions.SetLibraryMode(5, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                divExtraDetails.Visible = False
                taskLibrarySection.Visible = True
                ImageAddTask.Visible = False
                ImageAddQC.Visible = True
                divExtrabuttons.Visible = False
                Dim objQCBL As New QCBL
                Dim lstTaskNodes As List(Of QualityCheck) = Nothing
                ' The quality-check list is read by GUID and parent number only. intLibraryNo is
                ' not passed, so the list does not change with the chosen library.
                lstTaskNodes = objQCBL.GetQCLibrary(SessionManager.GUID, intParentNodeNo)
                tvwTaskLibrary.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TaskLibraryQC, lstTaskNodes, "~\Images\quality-check-group.png", "~\Images\quality-check.png", objParentNode, "-1")
                SearchMaterialPopUp.Visible = False
            ' Any other type hides the link panels. The exception is when hdNodeType shows a
            ' library root, group or task node, whose panel set-up from TreeNodeSelected is left
            ' alone.
            Case Else
                If hdNodeType.Value <> enumNodeTypes.TaskLibrary And hdNodeType.Value <> enumNodeTypes.TaskForTaskLibrary And hdNodeType.Value <> enumNodeTypes.TaskNodeForTaskLibrary Then
                    If eNodeType <> enumNodeTypes.MaterialForTaskLibrary And eNodeType <> enumNodeTypes.LabourForTaskLibrary And eNodeType <> enumNodeTypes.EquipmentForTaskLibrary And eNodeType <> enumNodeTypes.QualityCheckForTaskLibrary Then
                        CommonFunctions.SetLibraryMode(5, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                        divExtraDetails.Visible = False
                        taskLibrarySection.Visible = False
                        ImageAddTask.Visible = False
                        ImageAddQC.Visible = False
                        divExtrabuttons.Visible = False
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Handles expansion in tvw. It clears the messages, reads the library from ddlLibrary (0 while
    ''' nothing or 'Select' is chosen) and loads the expanded node's children.
    ''' Constants.ISTREENODESELECT decides whether a pick from the task search popup may be passed
    ''' as the search tree id; otherwise hdnTaskLibrarySearchNodeTreeID is passed.
    ''' </summary>
    Protected Sub tvw_TreeNode_Expand(ByVal objParentNode As TreeNode, ByVal intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        lblErrorMessage.Visible = False
        lblSelectTaskError.Visible = False
        lblSuccessMessage.Visible = False
        lblErrorMessage.InnerText = ""
        lblSelectTaskError.InnerText = ""
        lblSuccessMessage.InnerText = ""

        Dim intLibraryNo As Integer
        ' The comparison with 0 uses VB's string-to-number conversion. The 'Select' entry carries
        ' value 0 (see FillLibraryList), so intLibraryNo stays 0 for it.
        If ddlLibrary.SelectedItem IsNot Nothing Then
            If ddlLibrary.SelectedItem.Value <> 0 Then
                intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If
        If Constants.ISTREENODESELECT = False Then
            PopulateTreeview(intLibraryNo, objParentNode, intParentNodeNo, hdnTaskLibrarySearchNodeTreeID.Value.ToString.Trim)
        Else
            ' A pick from the task search popup takes priority over the hidden search id.
            If SearchTaskPopUp.SelectedItemValue1 IsNot Nothing Then
                PopulateTreeview(intLibraryNo, objParentNode, intParentNodeNo, Convert.ToString(SearchTaskPopUp.SelectedItemValue1).ToString.Trim)
            Else
                PopulateTreeview(intLibraryNo, objParentNode, intParentNodeNo, hdnTaskLibrarySearchNodeTreeID.Value.ToString.Trim)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Binds the user's libraries, looked up by session GUID, to ddlLibrary with Lib_Name as text
    ''' and Lib_No as value, and puts a 'Select' entry first. With no rows the list is left empty,
    ''' so later reads of SelectedValue return an empty string and Filldropdown does nothing.
    ''' </summary>
    Private Sub FillLibraryList()
        Dim objLibraryManagerBL As New LibraryManagerBL
        Dim dtLibraryList As DataTable
        dtLibraryList = objLibraryManagerBL.GetLibraryList(SessionManager.GUID)
        If (dtLibraryList.Rows.Count > 0) Then
            ddlLibrary.DataSource = dtLibraryList
            ddlLibrary.DataTextField = dtLibraryList.Columns("Lib_Name").ToString()
            ddlLibrary.DataValueField = dtLibraryList.Columns("Lib_No").ToString()
            ddlLibrary.DataBind()
            ' A ListItem created from text alone reports that text as its value. Because the new
            ' entry is the selected one right after binding, its value is set to 0. Other handlers
            ' still check for a value of 'Select' and rewrite it to 0 before converting to
            ' Integer.
            ddlLibrary.Items.Insert(0, "Select")
            ddlLibrary.SelectedItem.Value = 0
        End If
    End Sub


    ''' <summary>
    ''' Handles selection in tvw. It copies the node's type, number and tree id into the hidden
    ''' fields that the button handlers read, sets add or update mode and the panels by type, and
    ''' loads the edit fields. It then fills tvwTaskLibrary and the link detail. While
    ''' ViewState('SaveRecord') is set, only the node whose tree id equals hdnSearchNodeTreeID is
    ''' processed.
    ''' </summary>
    Protected Sub TreeNodeSelected(ByVal objSelectedNode As TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected

        'Hides the messages, if any
        lblErrorMessage.Visible = False
        lblSelectTaskError.Visible = False
        lblSuccessMessage.Visible = False
        lblErrorMessage.InnerText = ""
        lblSelectTaskError.InnerText = ""
        lblSuccessMessage.InnerText = ""

        Dim arrNodeValue(), arrNodeText(), arrTree() As String
        Dim eNodeType As enumNodeTypes
        Dim intNodeNo As Integer
        Dim objTaskLibrary As New TaskLibraryBL
        ' Reset so that types which look up no parent leave 0 here. imgbtnAddGroup_Click and
        ' imgbtnAdd_Click pass this value to TaskLibUpdate.
        hdParentNo.Value = 0
        Dim strSearchNodeTreeID As String = ""
        ' Any open add-unit or add-category box is closed on each selection.
        divAddNewUnit.Visible = False
        divAddNewCategory.Visible = False

        ' ViewState('SaveRecord') is set only around the reloads in imgbtnAddGroup_Click and
        ' SearchTaskPopUp_SearchText_SearchSelected, and is cleared right after them. The Else
        ' branch therefore runs only for selections handled during those calls.
        If ViewState("SaveRecord") Is Nothing Then
            If Not objSelectedNode Is Nothing Then
                Dim strNodeValue As String = objSelectedNode.Value
                arrNodeValue = strNodeValue.Split(";")
                intNodeNo = Convert.ToInt32(arrNodeValue(1))
                strSearchNodeTreeID = arrNodeValue(2).ToString.Trim
                ' Kept for later use: imgbtnPrint_Click and btnexcel_Click send it as Tree_Id, and
                ' imgbtnPasteTreeNode_Click reloads tvw with it after a paste.
                hdnSelectedNodeTreeID.Value = strSearchNodeTreeID
                If arrNodeValue.Length = 3 Then
                    ' Emptied on every tvw selection, so an item must be picked in tvwTaskLibrary
                    ' after the task before a link can be added.
                    hdnSelectedNodeNo.Value = ""
                    hdTreeId.Value = arrNodeValue(2).ToString
                    ' A count of 0 lets imgbtnRemoveGroup_Click delete the group. The count
                    ' reflects the node's child nodes at the moment it was selected.
                    hdChildCount.Value = objSelectedNode.ChildNodes.Count
                    hdNodeSelected.Value = arrNodeValue(0)
                    hdSelectedDummyNo.Value = Convert.ToInt32(arrNodeValue(1))
                    hdNodeType.Value = Convert.ToInt32(arrNodeValue(0))
                    intNodeNo = Convert.ToInt32(arrNodeValue(1))
                    lblGroupHead.Text = "Edit Group"
                    lblTaskHead.Text = "Edit Task"
                    Dim strNodeText As String = objSelectedNode.Text
                    ' The display text is split on '-', and part 0 becomes the name shown in
                    ' txtName through DisplayData. A name containing '-' is cut at the first one,
                    ' so 'Sub-base - Level 2' gives 'Sub'.
                    arrNodeText = strNodeText.Split("-")

                    Dim strTasks As String = arrNodeValue(2)
                    ' The first '_'-separated part of the tree id is kept in hdTaskNo, which
                    ' GetLinkages, LinkageUpdate and LinkageDelete receive as the task number. A
                    ' tree id without '_' is stored whole.
                    Dim arrTasks() As String = strTasks.Split("_")
                    hdTaskNo.Value = arrTasks(0)

                    ' Both fields get the same ValuePath. Save handlers re-expand tvw along
                    ' hdNodeValuePath, and delete handlers re-expand it along the parent part of
                    ' hdNodePath.
                    hdNodeValuePath.Value = objSelectedNode.ValuePath
                    hdNodePath.Value = objSelectedNode.ValuePath
                    eNodeType = Convert.ToInt32(arrNodeValue(0))


                    Select Case eNodeType
                        ' A library root clears the form and sets group add mode, so the next
                        ' group save inserts rather than updates. Paste is offered here.
                        Case enumNodeTypes.TaskLibrary
                            hdnNodeTypeToBeAddedOrUpdated.Value = enmNodeTypeToBeAddedOrUpdated.Group
                            hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew
                            CommonFunctions.ClearControl(Page.Controls)
                            CommonFunctions.SetLibraryMode(2, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                            taskLibrarySection.Visible = False
                            divExtraDetails.Visible = False
                            ImageAddTask.Visible = False
                            ImageAddQC.Visible = False
                            imgbtnPasteTreeNode.Visible = True
                        ' A group sets update mode and loads its name and parent number from the
                        ' stored record, so a save renames this group under the same parent.
                        Case enumNodeTypes.TaskForTaskLibrary
                            hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.Update
                            CommonFunctions.SetLibraryMode(0, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                            taskLibrarySection.Visible = False
                            divExtraDetails.Visible = False
                            ImageAddTask.Visible = False
                            ImageAddQC.Visible = False
                            divExtrabuttons.Visible = False
                            Dim dtOneTaskLib As New DataTable
                            dtOneTaskLib = objTaskLibrary.GetTaskLibrary(intNodeNo)
                            If dtOneTaskLib.Rows.Count > 0 Then
                                txtGroupName.Text = dtOneTaskLib.Rows(0)("Task_Name").ToString.Trim
                                hdParentNo.Value = dtOneTaskLib.Rows(0)("Lib_Parent_No").ToString.Trim
                            End If
                            imgbtnPasteTreeNode.Visible = True
                        ' A task sets update mode and fills the task form from its record.
                        ' Category values are selected only if the dropdown holds them. Unit_No is
                        ' assigned without that check, and setting SelectedValue to a value the
                        ' list lacks throws. The parent number comes from the parent node's value.
                        Case enumNodeTypes.TaskNodeForTaskLibrary
                            hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.Update
                            Dim dtTask As New DataTable
                            CommonFunctions.SetLibraryMode(1, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, False)

                            taskLibrarySection.Visible = False
                            divExtraDetails.Visible = False
                            ImageAddTask.Visible = False
                            ImageAddQC.Visible = False
                            divExtrabuttons.Visible = False
                            dtTask = objTaskLibrary.GetTaskLibrary(intNodeNo)

                            If dtTask.Rows.Count > 0 Then
                                txtTaskName.Text = dtTask.Rows(0)("Task_Name").ToString.Trim
                                If ddlCategory1.Items.FindByValue(dtTask.Rows(0)("Category_Code")) IsNot Nothing Then
                                    ddlCategory1.SelectedValue = dtTask.Rows(0)("Category_Code")
                                End If
                                If Not IsDBNull(dtTask.Rows(0)("Category_Code2")) Then
                                    If ddlCategory2.Items.FindByValue(dtTask.Rows(0)("Category_Code2")) IsNot Nothing Then
                                        ddlCategory2.SelectedValue = dtTask.Rows(0)("Category_Code2")
                                    End If
                                End If
                                ddlUnit.SelectedValue = dtTask.Rows(0)("Unit_No")
                                txtMinQty.Text = dtTask.Rows(0)("Minimum_Qty")
                                txtspecificationdetails.Text = dtTask.Rows(0)("Specification")
                            End If

                            Dim strParent As String = objSelectedNode.Parent.Value

                            arrTree = strParent.Split(";")
                            hdParentNo.Value = Convert.ToInt32(arrTree(1))
                            imgbtnPasteTreeNode.Visible = False
                        ' Any other type sets update mode and records the second field of the
                        ' parent node's value as hdParentNo.
                        Case Else
                            hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.Update
                            Dim strParent As String = objSelectedNode.Parent.Value
                            arrTree = strParent.Split(";")
                            hdParentNo.Value = Convert.ToInt32(arrTree(1))
                    End Select
                    ' Marks that a tvw node is selected. The cut, copy and paste handlers test it,
                    ' and paste uses it as the target number.
                    hdnSelectedNodeNo_1.Value = intNodeNo

                    ' Order matters here. PopulateTreeview_LibraryWise reads hdNodeSelected and
                    ' hdNodeType, and DisplayData reads hdSelectedDummyNo, hdNodeSelected and
                    ' hdTaskNo, so both calls must follow the hidden-field updates above.
                    PopulateTreeview_LibraryWise(ddlLibrary.SelectedValue)
                    DisplayData(arrNodeText(0))
                End If
            End If
        Else
            If Not objSelectedNode Is Nothing Then
                Dim strNodeValue As String = objSelectedNode.Value
                arrNodeValue = strNodeValue.Split(";")
                intNodeNo = Convert.ToInt32(arrNodeValue(1))
                strSearchNodeTreeID = arrNodeValue(2).ToString.Trim
                hdnSelectedNodeTreeID.Value = strSearchNodeTreeID

                ' Any other node that reaches this handler while the flag is set is ignored, so it
                ' cannot overwrite the hidden fields.
                If (arrNodeValue(2).ToString.Trim = hdnSearchNodeTreeID.Value.ToString.Trim) Then

                    ' From here this matches the branch above, except that the task case does not
                    ' load Specification into txtspecificationdetails.
                    If arrNodeValue.Length = 3 Then
                        hdnSelectedNodeNo.Value = ""
                        hdTreeId.Value = arrNodeValue(2).ToString
                        hdChildCount.Value = objSelectedNode.ChildNodes.Count
                        hdNodeSelected.Value = arrNodeValue(0)
                        hdSelectedDummyNo.Value = Convert.ToInt32(arrNodeValue(1))
                        hdNodeType.Value = Convert.ToInt32(arrNodeValue(0))
                        intNodeNo = Convert.ToInt32(arrNodeValue(1))
                        lblGroupHead.Text = "Edit Group"
                        lblTaskHead.Text = "Edit Task"
                        Dim strNodeText As String = objSelectedNode.Text
                        arrNodeText = strNodeText.Split("-")

                        Dim strTasks As String = arrNodeValue(2)
                        Dim arrTasks() As String = strTasks.Split("_")
                        hdTaskNo.Value = arrTasks(0)

                        hdNodeValuePath.Value = objSelectedNode.ValuePath
                        hdNodePath.Value = objSelectedNode.ValuePath
                        eNodeType = Convert.ToInt32(arrNodeValue(0))


                        Select Case eNodeType
                            Case enumNodeTypes.TaskLibrary
                                hdnNodeTypeToBeAddedOrUpdated.Value = enmNodeTypeToBeAddedOrUpdated.Group
                                hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew
                                CommonFunctions.ClearControl(Page.Controls)
                                CommonFunctions.SetLibraryMode(2, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                                taskLibrarySection.Visible = False
                                divExtraDetails.Visible = False
                                ImageAddTask.Visible = False
                                ImageAddQC.Visible = False
                                imgbtnPasteTreeNode.Visible = True

                            Case enumNodeTypes.TaskForTaskLibrary
                                hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.Update
                                CommonFunctions.SetLibraryMode(0, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                                taskLibrarySection.Visible = False
                                divExtraDetails.Visible = False
                                ImageAddTask.Visible = False
                                ImageAddQC.Visible = False
                                divExtrabuttons.Visible = False
                                Dim dtOneTaskLib As New DataTable
                                dtOneTaskLib = objTaskLibrary.GetTaskLibrary(intNodeNo)
                                If dtOneTaskLib.Rows.Count > 0 Then
                                    txtGroupName.Text = dtOneTaskLib.Rows(0)("Task_Name").ToString.Trim
                                    hdParentNo.Value = dtOneTaskLib.Rows(0)("Lib_Parent_No").ToString.Trim
                                End If
                                imgbtnPasteTreeNode.Visible = True
                            Case enumNodeTypes.TaskNodeForTaskLibrary
                                hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.Update
                                Dim dtTask As New DataTable
                                CommonFunctions.SetLibraryMode(1, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, False)

                                taskLibrarySection.Visible = False
                                divExtraDetails.Visible = False
                                ImageAddTask.Visible = False
                                ImageAddQC.Visible = False
                                divExtrabuttons.Visible = False
                                dtTask = objTaskLibrary.GetTaskLibrary(intNodeNo)

                                If dtTask.Rows.Count > 0 Then
                                    txtTaskName.Text = dtTask.Rows(0)("Task_Name").ToString.Trim
                                    If ddlCategory1.Items.FindByValue(dtTask.Rows(0)("Category_Code")) IsNot Nothing Then
                                        ddlCategory1.SelectedValue = dtTask.Rows(0)("Category_Code")
                                    End If
                                    If Not IsDBNull(dtTask.Rows(0)("Category_Code2")) Then
                                        If ddlCategory2.Items.FindByValue(dtTask.Rows(0)("Category_Code2")) IsNot Nothing Then
                                            ddlCategory2.SelectedValue = dtTask.Rows(0)("Category_Code2")
                                        End If
                                    End If
                                    ddlUnit.SelectedValue = dtTask.Rows(0)("Unit_No")
                                    txtMinQty.Text = dtTask.Rows(0)("Minimum_Qty")

                                End If

                                Dim strParent As String = objSelectedNode.Parent.Value

                                arrTree = strParent.Split(";")
                                hdParentNo.Value = Convert.ToInt32(arrTree(1))
                                imgbtnPasteTreeNode.Visible = False
                            Case Else
                                hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.Update
                                Dim strParent As String = objSelectedNode.Parent.Value
                                arrTree = strParent.Split(";")
                                hdParentNo.Value = Convert.ToInt32(arrTree(1))
                        End Select
                        hdnSelectedNodeNo_1.Value = intNodeNo
                        PopulateTreeview_LibraryWise(ddlLibrary.SelectedValue)
                        DisplayData(arrNodeText(0))
                    End If
                End If
            End If
        End If
        ' Registers pageLoadSearch() for the browser to run after each selection's response.
        ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
    End Sub

    ''' <summary>
    ''' Shows the selected node's name and, for a task's linked item, its link data. The OrderRec
    ''' item types set up the panel with quantity editing, which is disabled for quality check. They
    ''' then fetch the link row by kind 1, 2 or 3, library, item number and task number. The first
    ''' row fills txtQtyRed and txtSpecification, which otherwise are set to 0 and empty.
    ''' </summary>
    Private Sub DisplayData(ByVal strName As String)
        Dim dtTaskNodes As DataTable = Nothing
        Dim dtTasks As DataTable
        Dim objTaskLibrary = New TaskLibraryBL
        dtTasks = New DataTable
        If hdSelectedDummyNo.Value <> "" Then
            dtTasks = objTaskLibrary.GetTaskLibrary(hdSelectedDummyNo.Value)
        End If
        txtName.Text = strName
        Dim eNodeType As enumNodeTypes = Convert.ToInt32(hdNodeSelected.Value)
        ' The 'Select' entry may still carry the value 'Select'. It is rewritten to 0 so that the
        ' Integer assignment below does not fail.
        If ddlLibrary.SelectedItem.Value = "Select" Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        Dim intLibraryNo As Integer = ddlLibrary.SelectedItem.Value

        Select Case eNodeType
            Case enumNodeTypes.MaterialForOrderRec
                lblDummyName.Text = "Material Name"
                CommonFunctions.SetLibraryMode(5, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                taskLibrarySection.Visible = False
                divExtraDetails.Visible = True
                ImageAddTask.Visible = False
                ImageAddQC.Visible = False
                divExtrabuttons.Visible = True
                txtQtyRed.Enabled = True
                imgbtnSave.Enabled = True
                dtTaskNodes = New DataTable
                ' The arguments are kind 1 (matching TaskName.Material), the item number from the
                ' selected node, the library, and the task number taken from the tree id.
                dtTaskNodes = objTaskLibrary.GetLinkages(1, hdSelectedDummyNo.Value, intLibraryNo, hdTaskNo.Value)
            Case enumNodeTypes.LabourForOrderRec
                lblDummyName.Text = "Labour Name"
                CommonFunctions.SetLibraryMode(5, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                taskLibrarySection.Visible = False
                divExtraDetails.Visible = True
                ImageAddTask.Visible = False
                ImageAddQC.Visible = False
                divExtrabuttons.Visible = True
                txtQtyRed.Enabled = True
                imgbtnSave.Enabled = True
                dtTaskNodes = New DataTable
                dtTaskNodes = objTaskLibrary.GetLinkages(2, hdSelectedDummyNo.Value, intLibraryNo, hdTaskNo.Value)
            Case enumNodeTypes.EquipmentForOrderRec
                lblDummyName.Text = "Equipment Name"
                CommonFunctions.SetLibraryMode(5, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                taskLibrarySection.Visible = False
                divExtraDetails.Visible = True
                divExtrabuttons.Visible = True
                txtQtyRed.Enabled = True
                imgbtnSave.Enabled = True
                ImageAddTask.Visible = False
                ImageAddQC.Visible = False
                dtTaskNodes = New DataTable
                dtTaskNodes = objTaskLibrary.GetLinkages(3, hdSelectedDummyNo.Value, intLibraryNo, hdTaskNo.Value)
            ' Quality checks have no quantity, so the quantity box and Save are disabled and no
            ' link row is fetched. The fields fall back to 0 and empty below.
            Case enumNodeTypes.QualityCheckForOrderRec
                lblDummyName.Text = "Quality Check Name"
                CommonFunctions.SetLibraryMode(5, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                taskLibrarySection.Visible = False
                divExtraDetails.Visible = True
                divExtrabuttons.Visible = True
                txtQtyRed.Enabled = False
                imgbtnSave.Enabled = False
                ImageAddTask.Visible = False
                ImageAddQC.Visible = False

            Case Else
                If hdNodeType.Value <> enumNodeTypes.TaskLibrary And hdNodeType.Value <> enumNodeTypes.TaskForTaskLibrary And hdNodeType.Value <> enumNodeTypes.TaskNodeForTaskLibrary Then
                    If eNodeType <> enumNodeTypes.MaterialForTaskLibrary And eNodeType <> enumNodeTypes.LabourForTaskLibrary And eNodeType <> enumNodeTypes.EquipmentForTaskLibrary And eNodeType <> enumNodeTypes.QualityCheckForTaskLibrary Then
                        CommonFunctions.SetLibraryMode(5, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                        divExtraDetails.Visible = False
                        taskLibrarySection.Visible = False
                        ImageAddTask.Visible = False
                        ImageAddQC.Visible = False
                        divExtrabuttons.Visible = False
                    End If
                End If
        End Select
        txtQtyRed.Text = 0
        txtSpecification.Text = ""
        If (Not dtTaskNodes Is Nothing) Then
            txtQtyRed.Text = 0
            If dtTaskNodes.Rows.Count > 0 Then
                ' The quantity is rounded to four places and converted back to Decimal, which
                ' keeps the trailing zeros. So 2.5 shows as '2.5000' and 0.123456 as '0.1235'.
                txtQtyRed.Text = Convert.ToDecimal(Format(dtTaskNodes.Rows(0)("Qty_For_Unit_Volume"), "#0.0000").ToString.Trim)
                txtSpecification.Text = dtTaskNodes.Rows(0)("Specification").ToString.Trim()
            End If
        End If
    End Sub


#Region " Page Load "

    ''' <summary>
    ''' Runs before the postback event handlers of the request. A search tree id left in
    ''' hdnTaskLibrarySearchNodeTreeID triggers a full reload of tvw with that id, and the field is
    ''' then reset to '-1'. As a result, click handlers later in the same request read '-1' from it.
    ''' The first request sets up the search popups, fills the library, category and unit lists,
    ''' loads the tree for library 0 and hides the edit panels.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        MyBase.Page_Load(sender, e)
        Try
            'if any node get expand in tree node (tvw) then populate the the data from database
            If hdnTaskLibrarySearchNodeTreeID.Value <> "-1" Then
                If Not ddlLibrary.SelectedItem Is Nothing Then
                    PopulateTreeview(ddlLibrary.SelectedValue, Nothing, 0, hdnTaskLibrarySearchNodeTreeID.Value.ToString.Trim)
                End If

            End If
            hdnTaskLibrarySearchNodeTreeID.Value = "-1"
            If Not IsPostBack Then
                SearchTaskPopUp.SearchType = 25
                SearchMaterialPopUp.SearchType = 2
                ' FillLibraryList must run before Filldropdown, which reads
                ' ddlLibrary.SelectedValue and does nothing while it is empty.
                FillLibraryList()
                Filldropdown()
                PopulateTreeview(0)
                hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew
                CommonFunctions.SetLibraryMode(2, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                taskLibrarySection.Visible = False
                divExtraDetails.Visible = False
                ImageAddTask.Visible = False
                divExtrabuttons.Visible = False
                divAddGroup.Visible = False
                divTaskDetail.Visible = False
            End If
        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub

#End Region

#Region " Exception Handler "

    ''' <summary>
    ''' Shows the text produced by Services.ErrorHandlingService in lblErrorMessage. If that step
    ''' itself throws, the second exception's full text is written straight into the response under
    ''' a red heading.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblErrorMessage.Visible = True
            lblErrorMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exc As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exc.ToString())
        End Try

    End Sub

#End Region


    ''' <summary>
    ''' Rebinds ddlCategory1 (type 1), ddlCategory2 (type 2) and ddlUnit for the selected library.
    ''' Each list gets a '--Select--' entry of value 0 first, so 0 means nothing chosen, and an
    ''' empty result leaves only that entry. Nothing happens while ddlLibrary has no selected value;
    ''' with 'Select' chosen, the queries run for library 0.
    ''' </summary>
    Private Sub Filldropdown()
        Dim objProjBL As New ProjectBL()
        Dim objTaskLib As New TaskLibraryBL
        Dim dt As New DataTable
        Dim objlistitem As System.Web.UI.WebControls.ListItem
        If (Not ddlLibrary.SelectedValue = "") Then
            dt = objTaskLib.GetTaskLibrarCategories(1, Convert.ToInt32(ddlLibrary.SelectedValue))
            If (dt.Rows.Count > 0) Then
                ddlCategory1.DataSource = dt
                ddlCategory1.DataValueField = dt.Columns("Category_Code").ToString()
                ddlCategory1.DataTextField = dt.Columns("Category_Name").ToString()
                ddlCategory1.DataBind()
                objlistitem = New System.Web.UI.WebControls.ListItem
                objlistitem.Value = 0
                objlistitem.Text = "--Select--"
                ddlCategory1.Items.Insert(0, objlistitem)
            Else
                ddlCategory1.Items.Clear()
                objlistitem = New System.Web.UI.WebControls.ListItem
                objlistitem.Value = 0
                objlistitem.Text = "--Select--"
                ddlCategory1.Items.Insert(0, objlistitem)
            End If

            Dim dt1 As New DataTable
            dt1 = objTaskLib.GetTaskLibrarCategories(2, Convert.ToInt32(ddlLibrary.SelectedValue))
            If (dt1.Rows.Count > 0) Then
                ddlCategory2.DataSource = dt1
                ddlCategory2.DataValueField = dt1.Columns("Category_Code").ToString()
                ddlCategory2.DataTextField = dt1.Columns("Category_Name").ToString()
                ddlCategory2.DataBind()
                objlistitem = New System.Web.UI.WebControls.ListItem
                objlistitem.Value = 0
                objlistitem.Text = "--Select--"
                ddlCategory2.Items.Insert(0, objlistitem)
            Else
                ddlCategory2.Items.Clear()
                objlistitem = New System.Web.UI.WebControls.ListItem
                objlistitem.Value = 0
                objlistitem.Text = "--Select--"
                ddlCategory2.Items.Insert(0, objlistitem)
            End If


            Dim dt2 As New DataTable
            If ddlLibrary.SelectedItem.Value = "Select" Then
                ddlLibrary.SelectedItem.Value = 0
            End If
            Dim intLibraryNo As Integer = ddlLibrary.SelectedItem.Value
            dt2 = objTaskLib.GetUnit(intLibraryNo)
            If (dt2.Rows.Count > 0) Then
                ddlUnit.DataSource = dt2
                ddlUnit.DataValueField = dt2.Columns("Unit_No").ToString()
                ddlUnit.DataTextField = dt2.Columns("Unit_Name").ToString()
                ddlUnit.DataBind()
                objlistitem = New System.Web.UI.WebControls.ListItem
                objlistitem.Value = 0
                objlistitem.Text = "--Select--"
                ddlUnit.Items.Insert(0, objlistitem)
            Else
                ddlUnit.Items.Clear()
                objlistitem = New System.Web.UI.WebControls.ListItem
                objlistitem.Value = 0
                objlistitem.Text = "--Select--"
                ddlUnit.Items.Insert(0, objlistitem)
            End If

        End If

    End Sub


#Region " Navigate Button  Events "

    ''' <summary>
    ''' Switching library reloads tvw from the top, returns the form to group add mode with both
    ''' edit panels hidden, and rebinds categories and units for the new library. Choosing 'Select'
    ''' loads library 0.
    ''' </summary>
    Protected Sub ddlLibrary_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlLibrary.SelectedIndexChanged
        Try
            If ddlLibrary.SelectedItem.Value = "Select" Then
                ddlLibrary.SelectedItem.Value = 0
            End If
            lblErrorMessage.Visible = False
            lblErrorMessage.InnerText = ""
            PopulateTreeview(CInt(ddlLibrary.SelectedItem.Value))
            hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew
            CommonFunctions.SetLibraryMode(2, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
            taskLibrarySection.Visible = False
            divExtraDetails.Visible = False
            ImageAddTask.Visible = False
            divExtrabuttons.Visible = False
            divAddGroup.Visible = False
            divTaskDetail.Visible = False
            Filldropdown()
        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            sbException.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the task form for a new task: leaf add mode, cleared controls, and the category and
    ''' unit dropdowns set to '--Select--'. A library must be chosen. imgbtnAdd_Click saves the task
    ''' and reads the mode set here.
    ''' </summary>
    Protected Sub imgbtnAddNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnAddNew.Click
        Try
            If ddlLibrary.SelectedItem.Value = 0 Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please Select Library"
            Else
                divAddNewUnit.Visible = False
                divAddNewCategory.Visible = False
                lblErrorMessage.Visible = False
                lblSelectTaskError.Visible = False
                lblSuccessMessage.Visible = False
                lblErrorMessage.InnerText = ""
                lblSelectTaskError.InnerText = ""
                lblSuccessMessage.InnerText = ""
                hdnNodeTypeToBeAddedOrUpdated.Value = enmNodeTypeToBeAddedOrUpdated.Leaf
                hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew
                CommonFunctions.ClearControl(Page.Controls)
                ' Setting SelectedValue to 0 relies on Filldropdown having inserted the value-0
                ' entry in each list.
                ddlCategory1.SelectedValue = 0
                ddlCategory2.SelectedValue = 0
                ddlUnit.SelectedValue = 0
                CommonFunctions.SetLibraryMode(3, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                taskLibrarySection.Visible = False
                divExtraDetails.Visible = False
                ImageAddTask.Visible = False
                lblTaskHead.Text = "Add Task"
            End If
            ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)

        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the group form in group add mode. imgbtnAddGroup_Click saves the group and reads
    ''' the mode set here.
    ''' </summary>
    Protected Sub imgbtnAddNewGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnAddNewGroup.Click
        Try
            If ddlLibrary.SelectedItem.Value = 0 Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please Select Library"
            Else
                divAddNewUnit.Visible = False
                divAddNewCategory.Visible = False
                lblErrorMessage.Visible = False
                lblSelectTaskError.Visible = False
                lblSuccessMessage.Visible = False
                lblErrorMessage.InnerText = ""
                lblSelectTaskError.InnerText = ""
                lblSuccessMessage.InnerText = ""
                hdnNodeTypeToBeAddedOrUpdated.Value = enmNodeTypeToBeAddedOrUpdated.Group
                hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew
                CommonFunctions.ClearControl(Page.Controls)
                CommonFunctions.SetLibraryMode(2, divTaskDetail, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemove, True)
                taskLibrarySection.Visible = False
                divExtraDetails.Visible = False
                ImageAddTask.Visible = False


                lblGroupHead.Text = "Add Group"
            End If
            ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)

        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Links the item picked in tvwTaskLibrary (hdnSelectedNodeNo) to the task selected in tvw
    ''' (hdSelectedDummyNo), by the kind in hdNodeSelected. Material, labour and equipment are
    ''' refused when the picked name is still the library's top label or the link already exists.
    ''' Quality checks are inserted here without that check. Afterwards tvw is reloaded and
    ''' re-expanded along the saved path.
    ''' </summary>
    Protected Sub ImageAddTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageAddTask.Click
        Try
            lblErrorMessage.Visible = False
            lblSelectTaskError.Visible = False
            lblSuccessMessage.Visible = False

            lblErrorMessage.InnerText = ""
            lblSelectTaskError.InnerText = ""
            lblSuccessMessage.InnerText = ""
            Dim dt As New DataTable

            Dim strExpandednodes As String = hdnTaskLibrarySearchNodeTreeID.Value

            Dim mQty As Decimal
            ' An empty quantity counts as 0. Non-numeric text makes CDec throw, which the Catch
            ' reports.
            If txtQtyRed.Text <> "" Then
                mQty = CDec(txtQtyRed.Text)
            Else
                mQty = 0
            End If
            Dim objTaskLibrary = New TaskLibraryBL
            Dim eNodeType As enumNodeTypes = Convert.ToInt32(hdNodeSelected.Value)
            Select Case eNodeType
                Case enumNodeTypes.MaterialForTaskLibrary
                    ' txtName holds the name of the last node picked in tvwTaskLibrary.
                    ' 'Materials' is taken as the top label, meaning that no material has been
                    ' picked.
                    If txtName.Text.Trim = "Materials" Then
                        lblErrorMessage.Visible = True
                        lblErrorMessage.InnerText = "Select Material "
                        Return
                    Else
                        ' An existing row for this task and item means the link is already there,
                        ' and the handler stops without reloading. An empty hdnSelectedNodeNo
                        ' makes Convert.ToInt32 throw, which the Catch reports.
                        dt = objTaskLibrary.CheckMaterialInLibrary(Convert.ToInt32(hdSelectedDummyNo.Value), Convert.ToInt32(hdnSelectedNodeNo.Value))
                        If dt.Rows.Count = 0 Then
                            objTaskLibrary.LinkageInsert(1, ddlLibrary.SelectedValue, hdSelectedDummyNo.Value, hdnSelectedNodeNo.Value, mQty, Session("username"), txtSpecification.Text.Trim())
                        Else
                            lblErrorMessage.Visible = True
                            lblErrorMessage.InnerText = "The Material Already Exists"
                            Return
                        End If
                    End If
                Case enumNodeTypes.LabourForTaskLibrary
                    If txtName.Text.Trim = "Labours" Then
                        lblErrorMessage.Visible = True
                        lblErrorMessage.InnerText = "Select Labour "
                        Return
                    Else
                        dt = objTaskLibrary.CheckLabourInLibrary(hdSelectedDummyNo.Value, hdnSelectedNodeNo.Value)
                        If dt.Rows.Count = 0 Then
                            objTaskLibrary.LinkageInsert(2, ddlLibrary.SelectedValue, hdSelectedDummyNo.Value, hdnSelectedNodeNo.Value, mQty, Session("username"), txtSpecification.Text.Trim())
                        Else
                            lblErrorMessage.Visible = True
                            lblErrorMessage.InnerText = "The Labour Already Exists"
                            Return
                        End If
                    End If
                Case enumNodeTypes.EquipmentForTaskLibrary
                    If txtName.Text.Trim = "Equipments" Then
                        lblErrorMessage.Visible = True
                        lblErrorMessage.InnerText = "Select Equipment "
                        Return
                    Else
                        dt = objTaskLibrary.CheckEquipmentInLibrary(hdSelectedDummyNo.Value, hdnSelectedNodeNo.Value)
                        If dt.Rows.Count = 0 Then
                            objTaskLibrary.LinkageInsert(3, ddlLibrary.SelectedValue, hdSelectedDummyNo.Value, hdnSelectedNodeNo.Value, mQty, Session("username"), txtSpecification.Text.Trim())
                        Else
                            lblErrorMessage.Visible = True
                            lblErrorMessage.InnerText = "The Equipment Already Exists"
                            Return
                        End If

                    End If
                Case enumNodeTypes.QualityCheckForTaskLibrary
                    ' QCLinkageInsert takes no quantity and uses Session('UserName').
                    ' ImageAddQC_Click is the path that checks for an existing quality-check link
                    ' first.
                    objTaskLibrary.QCLinkageInsert(ddlLibrary.SelectedValue, hdSelectedDummyNo.Value, hdnSelectedNodeNo.Value, Session("UserName"))
            End Select

            ' Reloads the whole tree and reopens it along the value path saved at the last tvw
            ' selection, so the changed task is visible again.
            PopulateTreeview(ddlLibrary.SelectedValue, Nothing, 0, strExpandednodes)

            If hdNodeValuePath.Value IsNot Nothing Then
                tvw.ExpandTreeviewUptoValuePath(hdNodeValuePath.Value.ToString.Trim())
            End If

            ' Reset so that the next link starts at 0.
            txtQtyRed.Text = 0

            lblSuccessMessage.Visible = True
            lblSuccessMessage.InnerText = "Record saved successfully!"

        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub

    ''' ------------------------------------------------------------------------------
    ''' <summary>
    '''  Event which expands the node(s) when a node in the Treeview is expanded
    ''' </summary>
    ''' <param name="objParentNode">Reference to the node being expanded</param>
    ''' ------------------------------------------------------------------------------
    Protected Sub tvwTaskLibrary_UCHighriseEngineeringTreeview_TreeNode_Expand(ByVal objParentNode As TreeNode, ByVal intParentNodeNo As Integer) Handles tvwTaskLibrary.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            lblErrorMessage.Visible = False
            lblSelectTaskError.Visible = False
            lblSuccessMessage.Visible = False

            lblErrorMessage.InnerText = ""
            lblSelectTaskError.InnerText = ""
            lblSuccessMessage.InnerText = ""

            ' The expanded node's path is kept in hdnNodeValuePath, which the inner tree's
            ' selection handler also writes.
            hdnNodeValuePath.Value = objParentNode.ValuePath
            txtQtyRed.Text = String.Empty
            ' A material search pick takes precedence as the node to reveal. Otherwise the
            ' library-search id in hdnSearchNodeTreeIDMaterial is passed.
            If SearchMaterialPopUp.SelectedItemValue1 IsNot Nothing Then
                PopulateTreeview_LibraryWise(ddlLibrary.SelectedValue, objParentNode, intParentNodeNo, Convert.ToString(SearchMaterialPopUp.SelectedItemValue1).ToString.Trim)
            Else
                PopulateTreeview_LibraryWise(ddlLibrary.SelectedValue, objParentNode, intParentNodeNo, hdnSearchNodeTreeIDMaterial.Value.ToString.Trim)
            End If
        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Handles selection in tvwTaskLibrary, the tree of library items. Group nodes of the four item
    ''' kinds are ignored, so only an item can become the link target. For an item, its number goes
    ''' to hdnSelectedNodeNo, read by ImageAddTask_Click and ImageAddQC_Click. Its decoded name goes
    ''' to txtName, which ImageAddTask_Click compares with the top labels.
    ''' </summary>
    Protected Sub tvwTaskLibrary_UCHighriseEngineeringTreeview_TreeNode_NodeSelected(ByVal objSelectedNode As TreeNode) Handles tvwTaskLibrary.UCHighriseEngineeringTreeview_TreeNode_NodeSelected

        Try
            'Hides the messages, if any
            lblErrorMessage.Visible = False
            lblSelectTaskError.Visible = False
            lblSuccessMessage.Visible = False
            lblErrorMessage.InnerText = ""
            lblSelectTaskError.InnerText = ""
            lblSuccessMessage.InnerText = ""
            Dim eNodeType As enumNodeTypes
            Dim intNodeNo As Integer
            Dim objQC As New QCBL
            Dim arrNodeText(), arrNodeValue1() As String
            Dim dtQCDet As New DataTable
            Dim strSearchNodeTreeID As String = ""
            Dim strNodeName As String
            Dim strName As String

            ' ViewState('SaveRecord_MatTree') is set only around the reload in
            ' SearchMaterialPopUp_SearchText_SearchSelected. While it is set, only the node whose
            ' tree id equals hdnSearchNodeTreeIDMaterial is taken.
            If ViewState("SaveRecord_MatTree") Is Nothing Then
                If objSelectedNode IsNot Nothing Then
                    Dim strValue As String = objSelectedNode.Value
                    arrNodeValue1 = strValue.Split(";")
                    intNodeNo = Convert.ToInt32(arrNodeValue1(1))
                    eNodeType = Convert.ToInt32(arrNodeValue1(0))
                    If (eNodeType = enumNodeTypes.MaterialGroupForOrderRec) Or (eNodeType = enumNodeTypes.LabourGroupForOrderRec) Or (eNodeType = enumNodeTypes.EquipmentGroupForOrderRec) Or (eNodeType = enumNodeTypes.QualityCheckGroupForOrderRec) Then
                        Return
                    End If
                    Dim strText As String = objSelectedNode.Text
                    arrNodeText = strText.Split("-")
                    ' Node text holds HTML entities, so decoding turns "&amp;" into "&". The name
                    ' is the part before the first "-".
                    strNodeName = Net.WebUtility.HtmlDecode(arrNodeText(0))
                    ' The specification box is cleared for a fresh pick; the search branch below
                    ' leaves it unchanged.
                    txtSpecification.Text = ""
                    txtName.Text = strNodeName
                    hdnSelectedNodeNo.Value = intNodeNo
                    hdnNodeValuePath.Value = objSelectedNode.ValuePath
                    ' hdnChildCount and hdnNodeType belong to the inner tree and are separate from
                    ' tvw's hdChildCount and hdNodeType.
                    hdnChildCount.Value = objSelectedNode.ChildNodes.Count
                    hdnNodeType.Value = Convert.ToInt32(arrNodeValue1(0))
                End If
            Else
                If objSelectedNode IsNot Nothing Then
                    Dim strValue As String = objSelectedNode.Value
                    arrNodeValue1 = strValue.Split(";")
                    intNodeNo = Convert.ToInt32(arrNodeValue1(1))
                    strSearchNodeTreeID = arrNodeValue1(2).ToString.Trim
                    If (arrNodeValue1(2).ToString.Trim = hdnSearchNodeTreeIDMaterial.Value.ToString.Trim) Then

                        Dim strValue0 As String = objSelectedNode.Value
                        arrNodeValue1 = strValue0.Split(";")
                        intNodeNo = Convert.ToInt32(arrNodeValue1(1))
                        eNodeType = Convert.ToInt32(arrNodeValue1(0))
                        If (eNodeType = enumNodeTypes.MaterialGroupForOrderRec) Or (eNodeType = enumNodeTypes.LabourGroupForOrderRec) Or (eNodeType = enumNodeTypes.EquipmentGroupForOrderRec) Or (eNodeType = enumNodeTypes.QualityCheckGroupForOrderRec) Then
                            Return
                        End If
                        Dim strText_1 As String = objSelectedNode.Text
                        arrNodeText = strText_1.Split("-")
                        strName = Net.WebUtility.HtmlDecode(arrNodeText(0))
                        txtName.Text = strName
                        hdnSelectedNodeNo.Value = intNodeNo
                        hdnNodeValuePath.Value = objSelectedNode.ValuePath
                        hdnChildCount.Value = objSelectedNode.ChildNodes.Count
                        hdnNodeType.Value = Convert.ToInt32(arrNodeValue1(0))
                    End If
                End If
            End If

            ' Registers pageLoadSearchInnerTree() for the browser to run, the inner-tree
            ' counterpart of pageLoadSearch().
            ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearchInnerTree();", True)
        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the group form; nothing happens unless a library is chosen. In add mode it refuses a
    ''' name already used in the library, then inserts a group (argument 9 is 1 here, while tasks
    ''' pass 2) with hdSelectedDummyNo as the node number. In update mode it renames the node in
    ''' hdSelectedDummyNo under hdParentNo. Both paths reload tvw and re-expand the saved path.
    ''' </summary>
    Protected Sub imgbtnAddGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnAddGroup.Click
        Try
            lblErrorMessage.Visible = False
            lblSelectTaskError.Visible = False
            lblSuccessMessage.Visible = False

            lblErrorMessage.InnerText = ""
            lblSelectTaskError.InnerText = ""
            lblSuccessMessage.InnerText = ""

            Dim strExpandednodes As String = hdnTaskLibrarySearchNodeTreeID.Value
            Dim objTaskLibrary = New TaskLibraryBL
            Dim dt As New DataTable
            Dim intDummyNo As Integer
            ' An empty hidden field leaves intDummyNo at 0. A non-numeric value throws on the
            ' implicit conversion.
            If hdSelectedDummyNo.Value <> "" Then
                intDummyNo = hdSelectedDummyNo.Value
            End If

            'Adding New Task Library
            If ddlLibrary.SelectedValue > 0 Then
                lblGroupHead.Text = "Add Group"
                If hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew Then
                    dt = objTaskLibrary.CheckTaskNameAlreadyExists(txtGroupName.Text.Trim, ddlLibrary.SelectedItem.Value)
                    If (dt.Rows.Count > 0) Then
                        ' The duplicate-name message is shown in the success label.
                        lblSuccessMessage.Visible = True
                        lblSuccessMessage.InnerText = "Name already exists."
                        Return
                    End If
                    Dim NewTaskNo As Integer
                    NewTaskNo = objTaskLibrary.TaskLibInsert(txtGroupName.Text, 0, 0, intDummyNo, 0, 0, 0, ddlLibrary.SelectedValue, 1, Nothing, Session("username"), txtSpecification.Text.Trim())
                    ' While the flag is set, TreeNodeSelected ignores every node except the one
                    ' matching hdnSearchNodeTreeID. It is cleared once the reload and re-expansion
                    ' return.
                    ViewState("SaveRecord") = "SaveRecord"
                    PopulateTreeview(ddlLibrary.SelectedValue, Nothing, 0, strExpandednodes)

                    If hdNodeValuePath.Value IsNot Nothing Then
                        tvw.ExpandTreeviewUptoValuePath(hdNodeValuePath.Value.ToString.Trim())
                    End If
                    ViewState("SaveRecord") = Nothing
                    ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
                    lblSuccessMessage.Visible = True
                    lblSuccessMessage.InnerText = "Record saved successfully!"
                Else
                    'Update Task Library
                    objTaskLibrary.TaskLibUpdate(txtGroupName.Text, 0, hdParentNo.Value, 0, 0, ddlLibrary.SelectedValue, 0, intDummyNo, Session("username"))

                    ' The update branch sets hdnSearchNodeTreeID to the captured search id before
                    ' reloading. The add branch leaves that field at its earlier value.
                    hdnSearchNodeTreeID.Value = strExpandednodes
                    ViewState("SaveRecord") = "SaveRecord"
                    PopulateTreeview(ddlLibrary.SelectedValue, Nothing, 0, strExpandednodes)

                    If hdNodeValuePath.Value IsNot Nothing Then
                        tvw.ExpandTreeviewUptoValuePath(hdNodeValuePath.Value.ToString.Trim())
                    End If

                    ViewState("SaveRecord") = Nothing
                    ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)

                    lblSuccessMessage.Visible = True
                    lblSuccessMessage.InnerText = "Record saved successfully!"
                End If
            End If
        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the group selected in tvw only when hdChildCount recorded no child nodes at
    ''' selection. After the delete, tvw is reloaded and opened down to the deleted node's parent.
    ''' The selection is then cleared, so a second click reports 'Please Select Node'.
    ''' </summary>
    Protected Sub imgbtnRemoveGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnRemoveGroup.Click
        Try
            lblErrorMessage.Visible = False
            lblSelectTaskError.Visible = False
            lblSuccessMessage.Visible = False

            lblErrorMessage.InnerText = ""
            lblSelectTaskError.InnerText = ""
            lblSuccessMessage.InnerText = ""

            Dim strExpandednodes As String = hdnTaskLibrarySearchNodeTreeID.Value
            Dim objTaskLibrary = New TaskLibraryBL
            Dim intDummyNo As Integer
            If hdSelectedDummyNo.Value <> "" Then
                intDummyNo = hdSelectedDummyNo.Value
            End If
            Dim strNodePath As String = ""
            ' hdSelectedDummyNo is 0 or empty when nothing is selected. It is also set back to 0
            ' after a successful delete below.
            If intDummyNo = 0 Then
                lblSelectTaskError.Visible = True
                lblSelectTaskError.InnerText = "Please Select Node "
                Return
            End If
            If hdChildCount.Value = 0 Then

                objTaskLibrary.TaskLibDelete(ddlLibrary.SelectedValue, intDummyNo, Session("username"))
                PopulateTreeview(ddlLibrary.SelectedValue, Nothing, 0, strExpandednodes)

                If hdNodePath.Value IsNot Nothing Then
                    Dim strNewSelectNodePath As String = hdNodePath.Value
                    ' The parent path is the value path up to the last '/', so '12/34/56' becomes
                    ' '12/34'. When there is no '/' after the first character, strNodePath stays
                    ' empty and the expand call gets an empty path.
                    If strNewSelectNodePath.IndexOf("/") > 0 Then
                        strNodePath = strNewSelectNodePath.Substring(0, strNewSelectNodePath.LastIndexOf("/"c))
                    End If
                    tvw.ExpandTreeviewUptoValuePath(strNodePath)
                End If
                lblSuccessMessage.Visible = True
                lblSuccessMessage.InnerText = "Record deleted successfully!"

                hdSelectedDummyNo.Value = 0
                txtGroupName.Text = ""

            Else
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "There are task or groups defined below this group. Cannot delete."
                Return
            End If


        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the task form. A unit must be chosen, and that check reports through a browser alert
    ''' rather than the labels. In add mode it refuses a name already in the library, then inserts
    ''' the task with unit, category 1, minimum quantity and specification, and alerts success. In
    ''' update mode it updates the task in hdSelectedDummyNo under hdParentNo, including category 2.
    ''' Both paths reload and re-expand tvw.
    ''' </summary>
    Protected Sub imgbtnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnAdd.Click
        Try
            lblErrorMessage.Visible = False
            lblSelectTaskError.Visible = False
            lblSuccessMessage.Visible = False

            lblErrorMessage.InnerText = ""
            lblSelectTaskError.InnerText = ""
            lblSuccessMessage.InnerText = ""
            Dim dt As New DataTable
            Dim mQty As Decimal
            If txtMinQty.Text <> "" Then
                mQty = CDec(txtMinQty.Text)
            Else
                mQty = 0
            End If
            Dim strExpandednodes As String = hdnTaskLibrarySearchNodeTreeID.Value
            Dim objTaskLibrary = New TaskLibraryBL
            Dim intDummyNo As Integer
            If hdSelectedDummyNo.Value <> "" Then
                intDummyNo = hdSelectedDummyNo.Value
            End If
            'Adding New Task Library
            If ddlLibrary.SelectedValue > 0 Then
                ' Registered before validation, so pageLoadSearch() still runs when the handler
                ' returns early for a missing unit.
                System.Web.UI.ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
                ' An empty unit list also counts as no unit chosen.
                If ddlUnit.Items.Count > 0 Then
                    If ddlUnit.SelectedValue = 0 Then
                        Dim script_checkuncheck As String
                        script_checkuncheck = "alert('Please Select Unit.')"
                        System.Web.UI.ScriptManager.RegisterClientScriptBlock(TryCast(sender, Control), Me.[GetType](), "alert", script_checkuncheck, True)
                        Return
                    End If
                Else
                    Dim script_checkuncheck As String
                    script_checkuncheck = "alert('Please Select Unit.')"
                    System.Web.UI.ScriptManager.RegisterClientScriptBlock(TryCast(sender, Control), Me.[GetType](), "alert", script_checkuncheck, True)
                    Return
                End If

                If hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew Then
                    'Check whether name exists or not
                    dt = objTaskLibrary.CheckTaskNameAlreadyExists(txtTaskName.Text.Trim, ddlLibrary.SelectedItem.Value)
                    If (dt.Rows.Count > 0) Then
                        lblSuccessMessage.Visible = True
                        lblSuccessMessage.InnerText = "Name already exists."
                        Return
                    End If
                    'Insert Task Library
                    Dim NewTaskNo As Integer
                    ' Category 2 is not part of this insert; only TaskLibUpdate receives
                    ' ddlCategory2.SelectedValue.
                    NewTaskNo = objTaskLibrary.TaskLibInsert(txtTaskName.Text, 0, ddlUnit.SelectedValue, intDummyNo, 0, ddlCategory1.SelectedValue, mQty, ddlLibrary.SelectedValue, 2, Nothing, Session("username"), txtspecificationdetails.Text.Trim())

                    PopulateTreeview(ddlLibrary.SelectedValue, Nothing, 0, strExpandednodes)
                    If hdNodeValuePath.Value IsNot Nothing Then
                        tvw.ExpandTreeviewUptoValuePath(hdNodeValuePath.Value.ToString.Trim())
                    End If
                    Dim script_checkuncheck As String
                    script_checkuncheck = "alert('RECORD SAVED SUCCESSFULLY.')"
                    System.Web.UI.ScriptManager.RegisterClientScriptBlock(TryCast(sender, Control), Me.[GetType](), "alert", script_checkuncheck, True)
                Else
                    'Update Task Library
                    objTaskLibrary.TaskLibUpdate(txtTaskName.Text, ddlUnit.SelectedValue, hdParentNo.Value, ddlCategory1.SelectedValue, mQty, ddlLibrary.SelectedValue, ddlCategory2.SelectedValue, intDummyNo, Session("username"))
                    PopulateTreeview(ddlLibrary.SelectedValue, Nothing, 0, strExpandednodes)
                    If hdNodeValuePath.Value IsNot Nothing Then
                        tvw.ExpandTreeviewUptoValuePath(hdNodeValuePath.Value.ToString.Trim())
                    End If

                    lblSuccessMessage.Visible = True
                    lblSuccessMessage.InnerText = "Record modified successfully!"
                End If
            End If
        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the quantity and specification of a task's linked material, labour or equipment. The
    ''' link is identified by kind 1, 2 or 3, the library, the task number in hdTaskNo and the item
    ''' number in hdSelectedDummyNo, as loaded by DisplayData. Other node types skip the update but
    ''' still reload the tree and show the success message.
    ''' </summary>
    Protected Sub imgbtnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnSave.Click
        Try
            lblErrorMessage.Visible = False
            lblSelectTaskError.Visible = False
            lblSuccessMessage.Visible = False

            lblErrorMessage.InnerText = ""
            lblSelectTaskError.InnerText = ""
            lblSuccessMessage.InnerText = ""
            Dim strExpandednodes As String = hdnTaskLibrarySearchNodeTreeID.Value
            Dim mQty As Decimal
            If txtQtyRed.Text <> "" Then
                mQty = CDec(txtQtyRed.Text)
            Else
                mQty = 0
            End If
            Dim objTaskLibrary = New TaskLibraryBL
            Dim eNodeType As enumNodeTypes = Convert.ToInt32(hdNodeSelected.Value)
            Select Case eNodeType
                Case enumNodeTypes.MaterialForOrderRec
                    objTaskLibrary.LinkageUpdate(1, ddlLibrary.SelectedValue, hdTaskNo.Value, hdSelectedDummyNo.Value, mQty, Session("username"), txtSpecification.Text.Trim)
                Case enumNodeTypes.LabourForOrderRec
                    objTaskLibrary.LinkageUpdate(2, ddlLibrary.SelectedValue, hdTaskNo.Value, hdSelectedDummyNo.Value, mQty, Session("username"), txtSpecification.Text.Trim)
                Case enumNodeTypes.EquipmentForOrderRec
                    objTaskLibrary.LinkageUpdate(3, ddlLibrary.SelectedValue, hdTaskNo.Value, hdSelectedDummyNo.Value, mQty, Session("username"), txtSpecification.Text.Trim)
            End Select
            PopulateTreeview(ddlLibrary.SelectedValue, Nothing, 0, strExpandednodes)
            If hdNodeValuePath.Value IsNot Nothing Then
                tvw.ExpandTreeviewUptoValuePath(hdNodeValuePath.Value.ToString().Trim())
            End If
            lblSuccessMessage.Visible = True
            lblSuccessMessage.InnerText = "Record saved successfully!"

        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the link between the task in hdTaskNo and the item selected in tvw, by kind; quality
    ''' checks go through QCLinkageDelete. A selected node is required. Afterwards tvw is reloaded
    ''' and reopened at the removed node's parent.
    ''' </summary>
    Protected Sub imgbtnRemoveAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnRemoveAll.Click
        Try
            lblErrorMessage.Visible = False
            lblSelectTaskError.Visible = False
            lblSuccessMessage.Visible = False

            lblErrorMessage.InnerText = ""
            lblSelectTaskError.InnerText = ""
            lblSuccessMessage.InnerText = ""

            Dim strExpandednodes As String = String.Empty
            If hdnTaskLibrarySearchNodeTreeID.Value <> "" Then
                strExpandednodes = hdnTaskLibrarySearchNodeTreeID.Value
            End If
            Dim intDummyNo As Integer
            If hdSelectedDummyNo.Value <> "" Then
                intDummyNo = hdSelectedDummyNo.Value
            End If
            If intDummyNo = 0 Then
                lblSelectTaskError.Visible = True
                lblSelectTaskError.InnerText = "Please Select Node "
                Return
            End If
            Dim objTaskLibrary = New TaskLibraryBL
            Dim strNodePath As String = ""


            Dim eNodeType As enumNodeTypes = Convert.ToInt32(hdNodeSelected.Value)


            Select Case eNodeType
                Case enumNodeTypes.MaterialForOrderRec
                    objTaskLibrary.LinkageDelete(1, ddlLibrary.SelectedValue, hdTaskNo.Value, hdSelectedDummyNo.Value, Session("username"))
                Case enumNodeTypes.LabourForOrderRec
                    objTaskLibrary.LinkageDelete(2, ddlLibrary.SelectedValue, hdTaskNo.Value, hdSelectedDummyNo.Value, Session("username"))
                Case enumNodeTypes.EquipmentForOrderRec
                    objTaskLibrary.LinkageDelete(3, ddlLibrary.SelectedValue, hdTaskNo.Value, hdSelectedDummyNo.Value, Session("username"))
                Case enumNodeTypes.QualityCheckForOrderRec
                    objTaskLibrary.QCLinkageDelete(ddlLibrary.SelectedValue, hdTaskNo.Value, hdSelectedDummyNo.Value, Session("UserName"))
            End Select

            PopulateTreeview(ddlLibrary.SelectedValue, Nothing, 0, strExpandednodes)
            If hdNodePath.Value IsNot Nothing Then
                Dim strNewSelectNodePath As String = hdNodePath.Value
                If strNewSelectNodePath.IndexOf("/") > 0 Then
                    strNodePath = strNewSelectNodePath.Substring(0, strNewSelectNodePath.LastIndexOf("/"c))
                End If
                tvw.ExpandTreeviewUptoValuePath(strNodePath)
            End If
            lblSuccessMessage.Visible = True
            lblSuccessMessage.InnerText = "Record deleted successfully!"
        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected tvw node with TaskLibDelete without consulting hdChildCount, then
    ''' reloads tvw and reopens it at the parent path. No success message is set.
    ''' </summary>
    Protected Sub imgbtnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnRemove.Click
        Try
            lblErrorMessage.Visible = False
            lblSelectTaskError.Visible = False
            lblSuccessMessage.Visible = False

            lblErrorMessage.InnerText = ""
            lblSelectTaskError.InnerText = ""
            lblSuccessMessage.InnerText = ""
            Dim strExpandednodes As String = hdnTaskLibrarySearchNodeTreeID.Value
            Dim objTaskLibrary = New TaskLibraryBL

            Dim intDummyNo As Integer
            If hdSelectedDummyNo.Value <> "" Then
                intDummyNo = hdSelectedDummyNo.Value
            End If
            If intDummyNo = 0 Then
                lblSelectTaskError.Visible = True
                lblSelectTaskError.InnerText = "Please Select Node "
                Return
            Else
                objTaskLibrary.TaskLibDelete(ddlLibrary.SelectedValue, intDummyNo, Session("username"))
                PopulateTreeview(ddlLibrary.SelectedValue, Nothing, 0, strExpandednodes)
                Dim strNodePath As String = ""
                If hdNodePath.Value IsNot Nothing Then
                    Dim strNewSelectNodePath As String = hdNodePath.Value
                    If strNewSelectNodePath.IndexOf("/") > 0 Then
                        strNodePath = strNewSelectNodePath.Substring(0, strNewSelectNodePath.LastIndexOf("/"c))
                    End If
                    tvw.ExpandTreeviewUptoValuePath(strNodePath)
                End If
            End If


        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Links the quality check picked in tvwTaskLibrary to the selected task when
    ''' CheckQualityInLibrary finds no existing link. If hdNodeSelected holds another type, nothing
    ''' is inserted, yet the tree is reloaded and success is reported.
    ''' </summary>
    Protected Sub ImageAddQC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageAddQC.Click
        Try
            lblErrorMessage.Visible = False
            lblSelectTaskError.Visible = False
            lblSuccessMessage.Visible = False

            lblErrorMessage.InnerText = ""
            lblSelectTaskError.InnerText = ""
            lblSuccessMessage.InnerText = ""
            Dim dt As New DataTable
            Dim strExpandednodes As String = hdnTaskLibrarySearchNodeTreeID.Value

            Dim mQty As Decimal
            ' hdnSelectedNodeNo is emptied on every tvw selection, so a quality check must be
            ' picked in the inner tree after the task is chosen.
            If hdnSelectedNodeNo.Value = "" Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Select quality check "
                Return
            Else
                If txtQtyRed.Text <> "" Then
                    mQty = CDec(txtQtyRed.Text)
                Else
                    mQty = 0
                End If
                Dim objTaskLibrary = New TaskLibraryBL
                Dim eNodeType As enumNodeTypes = Convert.ToInt32(hdNodeSelected.Value)
                Select Case eNodeType
                    Case enumNodeTypes.QualityCheckForTaskLibrary
                        dt = objTaskLibrary.CheckQualityInLibrary(Convert.ToInt32(hdSelectedDummyNo.Value), Convert.ToInt32(hdnSelectedNodeNo.Value))
                        If dt.Rows.Count = 0 Then
                            objTaskLibrary.QCLinkageInsert(ddlLibrary.SelectedValue, hdSelectedDummyNo.Value, hdnSelectedNodeNo.Value, Session("UserName"))
                        Else
                            lblErrorMessage.Visible = True
                            lblErrorMessage.InnerText = "Quality Check Already Exists"
                            Return
                        End If
                End Select
            End If
            PopulateTreeview(ddlLibrary.SelectedValue, Nothing, 0, strExpandednodes)
            If hdNodeValuePath.Value IsNot Nothing Then
                tvw.ExpandTreeviewUptoValuePath(hdNodeValuePath.Value.ToString.Trim())
            End If
            lblSuccessMessage.Visible = True
            lblSuccessMessage.InnerText = "Record saved successfully!"
        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' When a task is picked in the search popup, its tree id is stored in hdnSearchNodeTreeID and
    ''' tvw is reloaded with it as the search id. The SaveRecord flag around the reload makes
    ''' TreeNodeSelected act only on the matching node.
    ''' </summary>
    Protected Sub SearchTaskPopUp_SearchText_SearchSelected() Handles SearchTaskPopUp.SearchText_SearchSelected
        If Not ddlLibrary.SelectedItem Is Nothing And Not SearchTaskPopUp.SelectedItemValue1 Is Nothing Then
            ViewState("SaveRecord") = "SaveRecord"
            hdnSearchNodeTreeID.Value = Convert.ToString(SearchTaskPopUp.SelectedItemValue1).ToString.Trim
            PopulateTreeview(ddlLibrary.SelectedValue, Nothing, 0, Convert.ToString(SearchTaskPopUp.SelectedItemValue1).ToString.Trim)
            ViewState("SaveRecord") = Nothing
            ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
        End If
    End Sub


    ''' <summary>
    ''' Material search counterpart. The picked id goes to hdnSearchNodeTreeIDMaterial,
    ''' tvwTaskLibrary is reloaded from the top for the kind in hdNodeSelected, and
    ''' SaveRecord_MatTree limits the inner tree's selection handler to the matching node.
    ''' </summary>
    Protected Sub SearchMaterialPopUp_SearchText_SearchSelected() Handles SearchMaterialPopUp.SearchText_SearchSelected
        If Not ddlLibrary.SelectedItem Is Nothing And Not SearchMaterialPopUp.SelectedItemValue1 Is Nothing Then
            If SearchMaterialPopUp.SelectedItemValue1 IsNot Nothing Then
                ViewState("SaveRecord_MatTree") = "SaveRecord_MatTree"
                hdnSearchNodeTreeIDMaterial.Value = Convert.ToString(SearchMaterialPopUp.SelectedItemValue1).ToString.Trim
                PopulateTreeview_LibraryWise(ddlLibrary.SelectedValue, Nothing, 0, Convert.ToString(SearchMaterialPopUp.SelectedItemValue1).ToString.Trim)
                ViewState("SaveRecord_MatTree") = Nothing
                ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearchInnerTree();", True)
            End If

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Marks the node selected in tvw for moving by setting the mode to CUT and storing the node's
    ''' tree id and current library. Nothing moves until imgbtnPasteTreeNode_Click.
    ''' </summary>
    Protected Sub imgbtnCutTreeNode_Click(sender As Object, e As EventArgs) Handles imgbtnCutTreeNode.Click
        Try
            hdfCutCopyMode.Value = "CUT"
            lblErrorMessage.Visible = False
            lblSelectTaskError.Visible = False
            lblSuccessMessage.Visible = False

            lblErrorMessage.InnerText = ""
            lblSelectTaskError.InnerText = ""
            lblSuccessMessage.InnerText = ""

            If hdnSelectedNodeNo_1.Value = "" Or hdnSelectedNodeNo_1.Value = "0" Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please select a node to 'Cut'."
                Return
            Else
                hdnCutNodeTreeID.Value = hdTreeId.Value
                hdnLibraryNoForCutNode.Value = ddlLibrary.SelectedValue
            End If
            ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Marks the node selected in tvw for copying by setting the mode to COPY and storing its tree
    ''' id and library for imgbtnPasteTreeNode_Click.
    ''' </summary>
    Protected Sub imgbtnCopyTreeNode_Click(sender As Object, e As EventArgs) Handles imgbtnCopyTreeNode.Click
        Try
            hdfCutCopyMode.Value = "COPY"
            lblErrorMessage.Visible = False
            lblSelectTaskError.Visible = False
            lblSuccessMessage.Visible = False

            lblErrorMessage.InnerText = ""
            lblSelectTaskError.InnerText = ""
            lblSuccessMessage.InnerText = ""

            If hdnSelectedNodeNo_1.Value = "" Or hdnSelectedNodeNo_1.Value = "0" Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please select a node to 'Copy'."
                Return
            Else
                hdnCopyNodeTreeID.Value = hdTreeId.Value
                hdnLibraryNoForCopyNode.Value = ddlLibrary.SelectedValue
            End If
            ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the pending cut or copy to the node selected in tvw. When hdnSelectedNodeType holds
    ''' a type, it must be TaskLibrary or LabourGroupForOrderRec. The source must be set, belong to
    ''' the library now chosen and differ from the target. The move or copy goes to CutPasteTreeNode
    ''' or CopyPasteTreeNode with the target number and the source tree id. Then tvw is reloaded,
    ''' the pending ids and mode are cleared, and a message matching the mode is shown.
    ''' </summary>
    Protected Sub imgbtnPasteTreeNode_Click(sender As Object, e As EventArgs) Handles imgbtnPasteTreeNode.Click
        Try
            lblErrorMessage.Visible = False
            lblSelectTaskError.Visible = False
            lblSuccessMessage.Visible = False

            lblErrorMessage.InnerText = ""
            lblSelectTaskError.InnerText = ""
            lblSuccessMessage.InnerText = ""
            ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
            Dim objTaskBl As New TaskLibraryBL


            ''Validate whether a task group is selected or not.
            If hdnSelectedNodeType.Value.ToString.Trim <> "" Then
                If Not Convert.ToInt32(hdnSelectedNodeType.Value) = enumNodeTypes.LabourGroupForOrderRec And Not Convert.ToInt32(hdnSelectedNodeType.Value) = enumNodeTypes.TaskLibrary Then
                    lblErrorMessage.Visible = True
                    lblErrorMessage.InnerText = "Please select a task group to 'paste' into."
                    Return
                End If
            End If

            If hdfCutCopyMode.Value = "CUT" Then

                ''Validate whether a node is selected to 'cut' or not. 
                If hdnCutNodeTreeID.Value = "" Then
                    lblErrorMessage.Visible = True
                    lblErrorMessage.InnerText = "Please select a node to 'Cut'."
                    Return
                End If

                ''Validate whether the node to paste is selected or not.
                ''The node to 'paste into is defined as the 'CutParent' on the client side.This is assigned to a node value on a node click event.
                If hdnSelectedNodeNo_1.Value = "" Then
                    lblErrorMessage.Visible = True
                    lblErrorMessage.InnerText = "Please select a node to 'Cut'."
                    Return
                End If

                ''Cut-paste will not work across libraries.
                If hdnLibraryNoForCutNode.Value.ToString.Trim = "" Or Not ddlLibrary.SelectedValue = hdnLibraryNoForCutNode.Value Then
                    lblErrorMessage.Visible = True
                    lblErrorMessage.InnerText = "Cut-paste operation is not supported across libraries."
                    Return
                End If


                hdnPasteNodeTreeID.Value = hdnSelectedNodeNo_1.Value

                ''Cut-paste of the same node onto itself will not work.
                If hdnPasteNodeTreeID.Value.Trim = hdnCutNodeTreeID.Value.Trim Then
                    lblErrorMessage.Visible = True
                    lblErrorMessage.InnerText = "Please select a different node to 'paste' into."
                    Return
                End If

                objTaskBl.CutPasteTreeNode(Convert.ToInt32(hdnPasteNodeTreeID.Value), hdnCutNodeTreeID.Value.ToString().Trim)

            ElseIf hdfCutCopyMode.Value = "COPY" Then

                ''Validate whether a node is selected to 'copy' or not. 
                If hdnCopyNodeTreeID.Value = "" Then
                    lblErrorMessage.Visible = True
                    lblErrorMessage.InnerText = "Please select a node to 'Copy'."
                    Return
                End If

                ''Validate whether the node to paste is selected or not.
                If hdnSelectedNodeNo_1.Value = "" Then
                    lblErrorMessage.Visible = True
                    lblErrorMessage.InnerText = "Please select a node to 'Copy'."
                    Return
                End If

                ''Copy-paste will not work across libraries.
                If hdnLibraryNoForCopyNode.Value.ToString.Trim = "" Or Not ddlLibrary.SelectedValue = hdnLibraryNoForCopyNode.Value Then
                    lblErrorMessage.Visible = True
                    lblErrorMessage.InnerText = "Copy-paste operation is not supported across libraries."
                    Return
                End If

                hdnPasteNodeTreeID.Value = hdnSelectedNodeNo_1.Value

                ''Copy-paste of the same node onto itself will not work
                If hdnPasteNodeTreeID.Value.Trim = hdnCopyNodeTreeID.Value.Trim Then
                    lblErrorMessage.Visible = True
                    lblErrorMessage.InnerText = "Please select a different node to 'paste' into."
                    Return
                End If
                objTaskBl.CopyPasteTreeNode(Convert.ToInt32(hdnPasteNodeTreeID.Value), hdnCopyNodeTreeID.Value.ToString().Trim, Session("username"))

            End If
            ' The reload comes before the hidden ids are cleared, because hdnSelectedNodeTreeID is
            ' one of them.
            PopulateTreeview(Convert.ToInt32(ddlLibrary.SelectedValue), Nothing, 0, hdnSelectedNodeTreeID.Value.ToString.Trim)
            ''Reset different hidden paramenters.
            hdnCutNodeTreeID.Value = ""
            hdnPasteNodeTreeID.Value = ""
            hdnSelectedNodeTreeID.Value = ""
            hdnCopyNodeTreeID.Value = ""
            lblSuccessMessage.Visible = True
            lblErrorMessage.Visible = False

            ' The mode is read for the message here and cleared only on the last line.
            If hdfCutCopyMode.Value = "COPY" Then
                lblSuccessMessage.InnerText = "Selected Node Copied Successfully"
            ElseIf hdfCutCopyMode.Value = "CUT" Then
                lblSuccessMessage.InnerText = "Selected Node Moved Successfully"
            Else
                lblSuccessMessage.InnerText = ""
            End If
            lblErrorMessage.InnerText = ""
            hdfCutCopyMode.Value = ""

        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Calls RegenerateTaskLibTreeId for the chosen library and reports success. tvw is not
    ''' reloaded here.
    ''' </summary>
    Protected Sub imgbtnRebuildTreeId_Click(sender As Object, e As EventArgs) Handles imgbtnRebuildTreeId.Click
        Try
            Dim objTaskLibraryBL As New TaskLibraryBL

            If ddlLibrary.SelectedItem.Value = 0 Then
                lblErrorMessage.Visible = True
                lblErrorMessage.InnerText = "Please select library"
                Return
            End If

            objTaskLibraryBL.RegenerateTaskLibTreeId(CInt(ddlLibrary.SelectedItem.Value))
            lblErrorMessage.InnerText = ""
            lblErrorMessage.Visible = False
            lblSuccessMessage.Visible = True
            lblSuccessMessage.InnerText = "Task Library rebuild successfully"

        Catch ex As Exception
            Dim sbException As New StringBuilder
            sbException.Append("User=" & Session("username"))
            ExceptionHandler(ex, sbException.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Session('CatType') tells btnaddcategory_Click which category list the new entry is for: 1
    ''' here, 2 from btnAddCat2_Click.
    ''' </summary>
    Protected Sub btnAddCat_Click(sender As Object, e As EventArgs) Handles btnAddCat.Click
        Session("CatType") = 1
        divAddNewCategory.Visible = True
        lblAddCategory.Text = "Add Category 1"
        divAddNewUnit.Visible = False
    End Sub
    Protected Sub btnAddCat2_Click(sender As Object, e As EventArgs) Handles btnAddCat2.Click
        Session("CatType") = 2
        divAddNewCategory.Visible = True
        lblAddCategory.Text = "Add Category 2"
        divAddNewUnit.Visible = False
    End Sub
    Protected Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        divAddNewCategory.Visible = False
    End Sub

    ''' <summary>
    ''' Adds a category of the type in Session('CatType') to the selected library, after checking
    ''' the matching dropdown for the same name, then rebinds the dropdowns. The check compares each
    ''' ListItem's ToString, which is its text, with the trimmed input, case-sensitively. A missing
    ''' session value converts to 0, which takes the ddlCategory2 check and inserts type 0.
    ''' </summary>
    Protected Sub btnaddcategory_Click(sender As Object, e As EventArgs) Handles btnaddcategory.Click
        Dim objTaskCategoriesBL As New TaskCategoriesBL
        Dim categoryName As String = txtCategory.Text.Trim()
        Dim categoryType As Int32 = Convert.ToInt32(Session("CatType"))

        If ddlLibrary.SelectedValue = 0 Then
            lblErrorMessage.Visible = True
            lblErrorMessage.InnerText = "Please select library"
            Return
        End If

        If categoryType = 1 Then
            For Each item As Object In ddlCategory1.Items
                If item.ToString().Trim() = categoryName Then
                    divCatMsg.Visible = True
                    divCatMsg.InnerText = "Category already exist"
                    Return
                End If
            Next
        Else
            For Each item As Object In ddlCategory2.Items
                If item.ToString().Trim() = categoryName Then
                    divCatMsg.Visible = True
                    divCatMsg.InnerText = "Category already exist"
                    Return
                End If
            Next
        End If

        objTaskCategoriesBL.TaskCategoriesInsert(categoryName, ddlLibrary.SelectedValue, categoryType, SessionManager.GUID, 0)
        Filldropdown()
        divAddNewCategory.Visible = False
        Dim script_checkuncheck As String
        script_checkuncheck = "alert('Category added successfuly.')"
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(TryCast(sender, Control), Me.[GetType](), "alert", script_checkuncheck, True)
        txtCategory.Text = ""
        divCatMsg.Visible = False
        divCatMsg.InnerText = ""
    End Sub


    ''' <summary>
    ''' Opens the unit box and closes the category box, so only one is shown at a time.
    ''' </summary>
    Protected Sub btnAddUnit_Click(sender As Object, e As EventArgs) Handles btnAddUnit.Click
        divAddNewUnit.Visible = True
        divAddNewCategory.Visible = False
    End Sub
    ''' <summary>
    ''' Adds a unit to the selected library unless ddlUnit already lists the same text, then rebinds
    ''' the dropdowns and confirms with a browser alert. The duplicate test is an exact,
    ''' case-sensitive match on the trimmed name, so 'Bag' passes when only 'bag' is listed.
    ''' </summary>
    Protected Sub btnaddNewUnit_Click(sender As Object, e As EventArgs) Handles btnaddNewUnit.Click
        Dim objUnitLibraryBL As New UnitLibraryBL()
        Dim unitName As String = txtUnitName.Text.Trim()

        If ddlLibrary.SelectedValue = 0 Then
            lblErrorMessage.Visible = True
            lblErrorMessage.InnerText = "Please select library"
            Return
        End If

        For Each item As Object In ddlUnit.Items
            If item.ToString().Trim() = unitName Then
                divunitmsg.Visible = True
                divunitmsg.InnerText = "Unit already exist"
                Return
            End If
        Next

        objUnitLibraryBL.UnitLibInsert(unitName, ddlLibrary.SelectedItem.Value, 0, Session("username"))
        Filldropdown()
        divAddNewUnit.Visible = False
        Dim script_checkuncheck As String
        script_checkuncheck = "alert('Unit added successfuly.')"
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(TryCast(sender, Control), Me.[GetType](), "alert", script_checkuncheck, True)
        txtUnitName.Text = ""
        divunitmsg.Visible = False
        divunitmsg.InnerText = ""
    End Sub
    Protected Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        divAddNewUnit.Visible = False
    End Sub

    ''' <summary>
    ''' Opens the task library report in a new browser window for the selected tvw node. With no
    ''' node selected it covers the whole library, and the tree id is the library number with a
    ''' trailing dot ('4.' for library 4). AppSettings 'IsExeceedReportLimit' chooses between an
    ''' encrypted query appended to 'ReportingUrl' and the local ViewReport page with escaped
    ''' parameters. A missing setting reads as False.
    ''' </summary>
    Protected Sub imgbtnPrint_Click(sender As Object, e As EventArgs) Handles imgbtnPrint.Click
        If ddlLibrary.SelectedItem.Value = 0 Then
            lblErrorMessage.Visible = True
            lblErrorMessage.InnerText = "Please Select Library"
            Return
        End If

        Dim objMessage As New URLMessage
        Dim strUrl As String
        Dim ReportParameters As New Dictionary(Of String, Object)
        Dim script_checkuncheck As String
        Dim strNodeTreeID As String = ""

        If ddlLibrary.SelectedItem.Value = 0 Then Return
        ' The library-wide fallback applies when hdSelectedDummyNo is empty or '0', as after
        ' imgbtnRemoveGroup_Click resets it.
        If hdSelectedDummyNo.Value.ToString.Trim = "" Or hdSelectedDummyNo.Value.ToString.Trim = "0" Then
            strNodeTreeID = ddlLibrary.SelectedItem.Value & "."
        Else
            strNodeTreeID = hdnSelectedNodeTreeID.Value.ToString.Trim
        End If

        strUrl = "TaskLibrary"
        If Convert.ToBoolean(System.Configuration.ConfigurationManager.AppSettings("IsExeceedReportLimit")) = True Then
            ' The GUID travels only inside the encrypted query. The local page gets the library,
            ' file name and tree id.
            Dim strEncrypted As String = objMessage.Encrypt("GUID=" & SessionManager.GUID & "&Lib_No=" & ddlLibrary.SelectedItem.Value & "&FileName=" & strUrl & "&Tree_Id=" & strNodeTreeID)
            Dim strReportUrl As String = System.Configuration.ConfigurationManager.AppSettings("ReportingUrl").ToString() & strEncrypted
            ' JavaScriptStringEncode escapes the URL for the single-quoted JavaScript string
            ' inside window.open.
            script_checkuncheck = "<script language ='javascript' type ='text/javascript'>window.open('" + System.Web.HttpUtility.JavaScriptStringEncode(strReportUrl) + "', '_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>"

        Else
            Dim strViewReportUrl As String = "../ReportPages/ViewReport.aspx?Lib_No=" & Uri.EscapeDataString(ddlLibrary.SelectedItem.Value) & "&FileName=" & strUrl & "&Tree_Id=" & Uri.EscapeDataString(strNodeTreeID)
            script_checkuncheck = "<script language ='javascript' type ='text/javascript'>window.open('" + System.Web.HttpUtility.JavaScriptStringEncode(strViewReportUrl) + "','_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>"

        End If

        Me.Page.ClientScript.RegisterStartupScript(Me.[GetType](), "r", script_checkuncheck)

    End Sub

    ''' <summary>
    ''' Exports the task library report for the selected node, or for the whole library, to Excel
    ''' and passes the result to the client function ExportExcel as JSON. The stored procedure is
    ''' called page by page. Table 0 of its result gives Total_Pages, ReportFileName and
    ''' LogoFilePath, and table 2 must have rows or the reply is 'No Record'. Each page becomes one
    ''' file named ReportFileName plus a tick-count stamp, '_' and a five-digit page number, so page
    ''' 3 ends in '_00003'.
    ''' </summary>
    Protected Sub btnexcel_Click(sender As Object, e As EventArgs)
        If ddlLibrary.SelectedItem.Value = 0 Then
            lblErrorMessage.Visible = True
            lblErrorMessage.InnerText = "Please Select Library"
            Return
        End If

        Dim objMessage As New URLMessage
        Dim strUrl As String
        Dim ReportParameters As New Dictionary(Of String, Object)
        Dim strNodeTreeID As String = ""

        If ddlLibrary.SelectedItem.Value = 0 Then Return
        If hdSelectedDummyNo.Value.ToString.Trim = "" Or hdSelectedDummyNo.Value.ToString.Trim = "0" Then
            strNodeTreeID = ddlLibrary.SelectedItem.Value & "."
        Else
            strNodeTreeID = hdnSelectedNodeTreeID.Value.ToString.Trim
        End If

        strUrl = "TaskLibrary"
        Dim objExportExcelResponse As New ExportExcelResponse

        Try
            Dim objDL As New TaskDL()
            Dim objList As New List(Of ExportExcelFileList)
            Dim strClientMessage As String = ""
            Dim isSuccess As Boolean = False
            Dim intPageIndex As Integer = 1
            Dim objDs As New DataSet

            objDs = objDL.SP_ExportEngineeringLibrary_Reports(ddlLibrary.SelectedItem.Value, strNodeTreeID, intPageIndex, "HighriseReports..SP_ENGG_ExpRpt_TaskLib")

            ' The first page's data set is already loaded, so a single page is converted without a
            ' second query.
            If objDs.Tables(2) IsNot Nothing AndAlso objDs.Tables(2).Rows.Count > 0 Then
                Dim intTotalPages As Integer = objDs.Tables(0).Rows(0).Item("Total_Pages").ToString
                Dim obj As New ExportExcelFileList()
                Dim objCollection As New ArrayList
                Dim strRandomNumber As String = DateTime.Now.Ticks.ToString()
                If intTotalPages = 1 Then
                    objCollection = CustomSpreadsheetService.CreateExcelDocument(objDs, objDs.Tables(0).Rows(0).Item("ReportFileName").ToString + strRandomNumber + "_" + intPageIndex.ToString("D5"), objDs.Tables(0).Rows(0).Item("LogoFilePath").ToString)
                    ' CreateExcelDocument returns a list whose item 0 is the success flag, item 1
                    ' the file name placed under 'Temp/', and item 2 the failure message.
                    If objCollection(0) = True Then
                        isSuccess = True
                        obj.FileNmae = "Temp/" & objCollection(1)
                        objList.Add(obj)
                    Else
                        isSuccess = False
                        strClientMessage = objCollection(2)
                    End If
                Else
                    ' With several pages, the procedure is queried again for each page number from
                    ' 1 to Total_Pages. The first failure stops the loop, and the response then
                    ' reports failure without listing the files already made.
                    For intPageIndex = 0 To intTotalPages - 1
                        obj = New ExportExcelFileList
                        objDs = objDL.SP_ExportEngineeringLibrary_Reports(ddlLibrary.SelectedItem.Value, strNodeTreeID, intPageIndex + 1, "HighriseReports..SP_ENGG_ExpRpt_TaskLib")
                        objCollection = CustomSpreadsheetService.CreateExcelDocument(objDs, objDs.Tables(0).Rows(0).Item("ReportFileName").ToString + strRandomNumber + "_" + (intPageIndex + 1).ToString("D5"), objDs.Tables(0).Rows(0).Item("LogoFilePath").ToString)
                        If objCollection(0) = True Then
                            isSuccess = True
                            obj.FileNmae = "Temp/" & objCollection(1)
                            objList.Add(obj)
                        Else
                            isSuccess = False
                            strClientMessage = objCollection(2)
                            Exit For
                        End If
                    Next
                End If
                If isSuccess = True Then
                    objExportExcelResponse.IsSuccess = True
                    objExportExcelResponse.ExportExcelFileList = objList
                Else
                    objExportExcelResponse.IsSuccess = False
                End If
            Else
                objExportExcelResponse.ClientMessage = "No Record"
                objExportExcelResponse.IsSuccess = False
            End If
        Catch ex As Exception
            objExportExcelResponse.IsSuccess = False
            objExportExcelResponse.ClientMessage = ex.Message.ToString
        End Try

        ' Json.NET serializes the response into the script call, so ExportExcel receives
        ' IsSuccess, ClientMessage and ExportExcelFileList.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ajax", "ExportExcel(" & Newtonsoft.Json.JsonConvert.SerializeObject(objExportExcelResponse) & ");", True)

    End Sub
End Class
