' Lets a user pick a project, browse its task tree, and re-estimate either quantities or costs for
' one chosen tree node or for the whole project. The re-estimate can cover every item, or one
' chosen material, labour or equipment item. The first load fills the project list and the
' re-estimate type list. Changing the project builds the tree's top level and resets the node
' state, the cached item lists and the task list. Changing the type fills the item list from a
' per-session cache. Selecting a tree node stores it in hidden fields, and the two buttons read
' those fields and the other controls, call ReEstimateBL, and then rebuild the tree.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BusinessLogicLayer
Imports System.Text
Imports HighriseTreeView
Imports HighriseEntityFramework
Imports System.Web
Imports System.Web.HttpContext

Partial Public Class Transactions_ReEstimate
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState


#Region "VariableDeclarations"
    ''' <summary>
    ''' Supplies the library number for a project and all of the tree's child lists through
    ''' PopulateTreeview. It is created anew with each page instance.
    ''' </summary>
    Private objTaskBL As New TaskBL
    ''' <summary>
    ''' Supplies the page's lists (task library, item lists, project rate flag) and performs every
    ''' quantity and cost re-estimate call.
    ''' </summary>
    Private objReEstimateBL As New ReEstimateBL

#End Region

#Region "Enumerations"
    ''' <summary>
    ''' The Select Case blocks compare these values with the radio list's SelectedValue string, so a
    ''' branch is taken only when the list items carry the values 1 to 4. The literal 1 to 4 checks
    ''' in rdolstReEstimateType_SelectedIndexChanged depend on the same numbers.
    ''' </summary>
    Private Enum enmReEstimateTypes
        All = 1
        Materials = 2
        Labours = 3
        Equipments = 4
    End Enum
#End Region

#Region "PageEvents"

#Region "PageLoad"

    ''' <summary>
    ''' Defaults are set only on the first request. On postbacks the controls keep their state and
    ''' the event handlers below do the work. The ThreadAbortException catch keeps an ended
    ''' response, such as the abort that Response.End raises, from being reported as an error.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        Try

            Dim intReEstimateCheckId As Integer = 0
            If IsPostBack = False Then
                SetDefaultValuesForPageControls(Session("RoleId").ToString().Trim())
                ' The flag is fetched once per page visit and sent to the browser in a hidden
                ' field. It is not read again on later postbacks.
                hdnAllowReEstimateCompletedAndStartedTasks.Value = objReEstimateBL.AllowReEstimateCompletedAndStartedTasks("", Session("UserId").ToString().Trim())
            End If

        Catch ex2 As Threading.ThreadAbortException
            'already handled
        Catch ex As Exception
            ' Every handler reports failures the same way: the session user name goes in as extra
            ' information, and ExceptionHandler shows the resulting message in lblErrMessage.
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

#End Region

#Region "Events on Page Controls"

#Region "Project Drop down selected index Changed"

    'This event occur when user change project in project dropdown.
    Protected Sub ddlProject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlProject.SelectedIndexChanged
        Try
            lblSuccessMessage.Visible = False
            lblErrMessage.Visible = False
            lblSuccessMessage.InnerText = ""
            lblErrMessage.InnerText = ""
            ' Clearing the tree id here makes both re-estimate buttons refuse to run until a real
            ' project is chosen. A chosen project sets the id to "0" a few lines below.
            hdnSelectedNodeTreeID.Value = ""
            If ddlProject.SelectedIndex > 0 Then
                divReEstimateTreeview.Visible = True
                ' With no parent node, PopulateTreeview loads only the project's top-level tasks.
                ' Deeper levels are loaded later by tvw_TreeNode_Expand.
                PopulateTreeview(CType(ddlProject.SelectedItem.Value, Integer))
                hdnSelectedNodeTreeID.Value = "0"
                hdnSelectedNodeNo.Value = "0"
            Else
                divReEstimateTreeview.Visible = False
            End If

            ' Setting the selection from code does not raise SelectedIndexChanged. For that reason
            ' the item list is disabled by hand below instead of through the type handler.
            rdolstReEstimateType.SelectedValue = 1 'select all 

            ' The item lists are kept in the session under fixed keys, not per project. They are
            ' dropped here so they are reloaded for the newly chosen project on the next type
            ' change.
            Session.Remove("CacheItemListEqui")
            Session.Remove("CacheItemListLab")
            Session.Remove("CacheItemListMat")

            ' No DataBind follows, so any items already in the list stay. The list is only
            ' disabled until a type other than All is chosen.
            ddlItems.DataSource = Nothing
            ddlItems.Enabled = False

            Dim dtTaskLib As New DataTable
            ' With the placeholder project chosen, SelectedValue is "0", so the task list is
            ' loaded for project 0.
            dtTaskLib = objReEstimateBL.GetTaskLibraryList(CType(ddlProject.SelectedValue, Integer))
            ddlTask.DataSource = dtTaskLib
            ddlTask.DataTextField = "Task_Name"
            ddlTask.DataValueField = "Lib_Task_No"
            ddlTask.DataBind()
            ' The blank first entry has value 0. chkTask_CheckedChanged resets to this entry, and
            ' the buttons pass its value as the task number when no task is chosen.
            Dim liTaskLibrary As New ListItem
            liTaskLibrary.Value = 0
            liTaskLibrary.Text = ""
            ddlTask.Items.Insert(0, liTaskLibrary)

            divDetails.Visible = True
            lblTaskDetails.Text = "All"

            Dim dtProjRateType As New DataTable
            ' The first column of the first row decides the check box: 1 shows it, and any other
            ' value hides it. With no rows, the check box keeps whatever visibility it had before.
            dtProjRateType = objReEstimateBL.GetProjectWiseRate(CType(ddlProject.SelectedValue, Integer))
            If dtProjRateType.Rows.Count > 0 Then
                If dtProjRateType.Rows(0).Item(0) = 1 Then
                    chkProjwiseMatRate.Visible = True
                Else
                    chkProjwiseMatRate.Visible = False
                End If
            End If
            ' The project-wise rate choice is always cleared when the project changes, whether or
            ' not the box is shown.
            chkProjwiseMatRate.Checked = False

        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try

    End Sub

#End Region

#Region "Reestimation Type selected index changed [All/Matterials/Labours/Equipemnts]"

    ''' <summary>
    ''' Loads and binds the item list that matches the chosen type. Each list is fetched at most
    ''' once per session and project, because ddlProject_SelectedIndexChanged removes the session
    ''' keys when the project changes.
    ''' </summary>
    Protected Sub rdolstReEstimateType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdolstReEstimateType.SelectedIndexChanged
        Try
            Dim intLibNo As Integer = 0
            If Not ddlProject.SelectedValue Is Nothing Then
                intLibNo = CType(ddlProject.SelectedValue, Integer)
            End If

            ' intLibNo holds the project number from the dropdown. GetLibraryNoForProject turns it
            ' into the number that the three item list loaders receive.
            Dim intProjectNo As Integer = objTaskBL.GetLibraryNoForProject(intLibNo, SessionManager.GUID)
            Dim dtEquipments As New DataTable
            Dim dtMaterials As New DataTable
            Dim dtLabours As New DataTable
            Dim dtQCStagewise As New DataTable
            lblSelected.Text = "Select"
            ' The first stage only fills the session cache and sets labels. Binding happens in the
            ' second stage below. The All case empties the list and disables it, so no item number
            ' is sent for All.
            Select Case rdolstReEstimateType.SelectedValue
                Case enmReEstimateTypes.All
                    ddlItems.Items.Clear()
                    ddlItems.DataSource = Nothing
                    ddlItems.DataBind()
                    ddlItems.Enabled = False
                    chkAddMissingMaterial.Text = "Add Missing For All"
                Case enmReEstimateTypes.Equipments
                    lblSelected.Text = "Select Equipments"
                    divSelectItem.Visible = True
                    If Session("CacheItemListEqui") Is Nothing Then
                        dtEquipments = objReEstimateBL.GetEquipmentLibListForReEstimate(intProjectNo)
                        Session("CacheItemListEqui") = dtEquipments
                    End If
                    ddlItems.Enabled = True
                    chkAddMissingMaterial.Text = "Add Missing Equipments"
                Case enmReEstimateTypes.Labours
                    lblSelected.Text = "Select Labours"
                    divSelectItem.Visible = True
                    If Session("CacheItemListLab") Is Nothing Then
                        dtLabours = objReEstimateBL.GetLabourLibListForReEstimate(intProjectNo)
                        Session("CacheItemListLab") = dtLabours
                    End If
                    ddlItems.Enabled = True
                    chkAddMissingMaterial.Text = "Add Missing Labours"
                Case enmReEstimateTypes.Materials
                    lblSelected.Text = "Select Materials"
                    divSelectItem.Visible = True
                    If Session("CacheItemListMat") Is Nothing Then
                        dtMaterials = objReEstimateBL.GetMaterialLibListForReEstimate(intProjectNo)
                        Session("CacheItemListMat") = dtMaterials
                    End If
                    ddlItems.Enabled = True
                    chkAddMissingMaterial.Text = "Add Missing Materials"

            End Select

            ' Example: the first switch to Labours (3) finds CacheItemListLab empty, loads the
            ' list, and stores it. Here the list is bound with ItemNo as the value and ItemName as
            ' the text. A later switch back to Labours reuses the stored table without calling the
            ' loader.
            If rdolstReEstimateType.SelectedValue <> 1 Then

                If rdolstReEstimateType.SelectedValue = 4 Then
                    If Not Session("CacheItemListEqui") Is Nothing Then
                        dtEquipments = CType(Session("CacheItemListEqui"), DataTable)
                        ddlItems.DataSource = dtEquipments
                        ddlItems.DataValueField = dtEquipments.Columns("ItemNo").ToString()
                        ddlItems.DataTextField = dtEquipments.Columns("ItemName").ToString()
                        ddlItems.DataBind()
                    End If
                ElseIf rdolstReEstimateType.SelectedValue = 3 Then
                    If Not Session("CacheItemListLab") Is Nothing Then
                        dtLabours = CType(Session("CacheItemListLab"), DataTable)
                        ddlItems.DataSource = dtLabours
                        ddlItems.DataValueField = dtLabours.Columns("ItemNo").ToString()
                        ddlItems.DataTextField = dtLabours.Columns("ItemName").ToString()
                        ddlItems.DataBind()
                    End If
                ElseIf rdolstReEstimateType.SelectedValue = 2 Then
                    If Not Session("CacheItemListMat") Is Nothing Then
                        dtMaterials = CType(Session("CacheItemListMat"), DataTable)
                        ddlItems.DataSource = dtMaterials
                        ddlItems.DataValueField = dtMaterials.Columns("ItemNo").ToString()
                        ddlItems.DataTextField = dtMaterials.Columns("ItemName").ToString()
                        ddlItems.DataBind()
                    End If
                End If

                ' The "--Select--" entry has value 0. If the user leaves it selected, 0 is sent as
                ' the item number, which is the same number the cost path's All case passes.
                Dim liSelectItem As New ListItem
                liSelectItem.Text = "--Select--"
                liSelectItem.Value = 0
                ddlItems.Items.Insert(0, liSelectItem)
            End If

            ' Runs the client function pageLoadSearch once the response loads. The same script key
            ' is used in tvw_TreeNode_NodeSelected.
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub
#End Region

#Region "Tree View Node Expand Event"

    'Occurs when node is expanded in highrise treeview in ctrl_highriseEngineeringTreeView control
    Protected Sub tvw_TreeNode_Expand(ByVal objParentNode As TreeNode, ByVal intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        ' Loads the children of an expanded node. The project number falls back to 0 when nothing
        ' or the placeholder is chosen. The current search tree id is passed on to the tree
        ' control.
        Try
            Dim intProjectNo As Integer = 0
            If Not ddlProject.SelectedItem Is Nothing Then
                If ddlProject.SelectedItem.Value <> 0 Then
                    intProjectNo = Convert.ToInt32(ddlProject.SelectedItem.Value)
                End If
            End If
            PopulateTreeview(intProjectNo, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString().Trim())
        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

#End Region

#Region "User Control Event"

    'Occurs when node is selected in treeview in uctreeview control
    Protected Sub tvw_TreeNode_NodeSelected(ByVal objSelectedNode As TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        ' A node's Value has the form "type;number;treeId". The three parts go into hidden fields,
        ' which the re-estimate buttons read on a later postback.
        Try
            lblSuccessMessage.Visible = False
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""
            lblSuccessMessage.InnerText = ""
            Dim strValueArr() As String
            Dim enmObjType As HighriseTreeView.enumNodeTypes
            Dim intObjNo As Integer
            Dim strNodeTreeID As String
            ' SaveRecord is set only while imgbtnReEstimateQty_Click rebuilds the tree. If the
            ' tree raises a selection during that rebuild, this check keeps the stored node
            ' unchanged.
            If ViewState("SaveRecord") Is Nothing Then
                If (Not objSelectedNode Is Nothing) Then
                    strNodeTreeID = ""
                    ' Get no and type from value string.
                    strValueArr = objSelectedNode.Value.Split(";")
                    ' A value with fewer than three parts or non-numeric parts throws here. The
                    ' catch below then shows the error, and the earlier selection stays in the
                    ' hidden fields.
                    intObjNo = Convert.ToInt32(strValueArr(1))
                    enmObjType = Convert.ToInt32(strValueArr(0))
                    strNodeTreeID = strValueArr(2).ToString().Trim()

                    hdnSelectedNodeNo.Value = intObjNo
                    hdnNodeValuePath.Value = objSelectedNode.ValuePath
                    hdnSelectedNodeTreeID.Value = strNodeTreeID
                    hdnSelectedNodeType.Value = enmObjType

                    ' Shows the chosen node's text where the project change wrote "All".
                    lblTaskDetails.Text = objSelectedNode.Text

                End If

            Else

                If (Not objSelectedNode Is Nothing) Then

                    Dim strValuePath As String = ""

                    ' Get no and type from value string.
                    Dim strValueArr2 As String() = objSelectedNode.Value.Split(";")
                    Dim intObjNo2 As Integer = Convert.ToInt32(strValueArr2(1))
                    Dim enmObjType2 As HighriseTreeView.enumNodeTypes = Convert.ToInt32(strValueArr2(0))

                End If

            End If

            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)

        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

#End Region

#Region "ReEstimation Click Event"
    ''' <summary>
    ''' Re-estimates quantities for the chosen node, or for the whole project when the tree id is
    ''' "0". The flags, remark, user, company and task number are all passed to the ReEstimateBL
    ''' method that matches the chosen type.
    ''' </summary>
    Protected Sub imgbtnReEstimateQty_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnReEstimateQty.Click
        Try
            Dim strNodeTreeID As String = ""
            Dim blnAddMissingMaterial As Boolean ''1-Add Missing,0-don't add missing
            Dim blnRemoveExtraMaterial As Boolean ''1-Remove extra,0-don't remove extra
            ' Empty means no project has been picked since the last project change. "0" means no
            ' node is chosen, so the whole project is used, written as the project number and a
            ' dot. Project 12 gives "12.".
            If (hdnSelectedNodeTreeID.Value = "") Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please select at least one task or group."
                Return
            End If
            If (hdnSelectedNodeTreeID.Value = "" Or hdnSelectedNodeTreeID.Value = "0") Then
                strNodeTreeID = ddlProject.SelectedItem.Value.ToString().Trim() & "."
            Else
                strNodeTreeID = hdnSelectedNodeTreeID.Value.ToString().Trim()
            End If

            ' The two check boxes are read into Boolean flags. Add missing and remove extra are
            ' sent to every quantity call, whatever the type.
            If chkAddMissingMaterial.Checked = True Then
                blnAddMissingMaterial = 1
            Else
                blnAddMissingMaterial = 0
            End If
            If chkRemoveExtraMaterial.Checked = True Then
                blnRemoveExtraMaterial = 1
            Else
                blnRemoveExtraMaterial = 0
            End If


            ' Re-estimating all tasks needs a right. The first row returned for the user and
            ' project must have a non-zero "right" column. No rows or a zero value stops here, and
            ' nothing is re-estimated.
            Dim intAllTaskReEstimate As Integer = 0
            If chkAllTasks.Checked Then
                Dim ProjList As DataTable = New DataTable()
                ProjList = Services.GetProcessListByUserId(Session("UserId"), 14, Convert.ToInt32(ddlProject.SelectedValue), 80)
                If (ProjList.Rows.Count = 0) Then
                    lblErrMessage.Visible = True
                    lblErrMessage.InnerText = "Sorry ! You do not have right to Reestimate Quantity for task"
                    Return
                Else
                    If (ProjList.Rows(0).Item("right") = 0) Then
                        lblErrMessage.Visible = True
                        lblErrMessage.InnerText = "Sorry ! You do not have right to Reestimate Quantity for task"
                        Return
                    Else
                        lblErrMessage.Visible = False
                        lblErrMessage.InnerText = ""
                    End If
                End If

                intAllTaskReEstimate = 1
            End If

            ' Only the item-specific types send ddlItems' value. All sends the task number and the
            ' all-tasks flag only.
            Select Case rdolstReEstimateType.SelectedValue
                Case enmReEstimateTypes.All '1
                    objReEstimateBL.ReEstimateAllQty(strNodeTreeID, blnAddMissingMaterial, blnRemoveExtraMaterial, _
                                                     txtRemark.Text, CStr(Session("username")), Session("CompName").ToString(), CType(ddlTask.SelectedValue, Integer), intAllTaskReEstimate)
                Case enmReEstimateTypes.Materials '2
                    objReEstimateBL.ReEstimateMaterialQty(strNodeTreeID, _
                                                          CType(ddlItems.SelectedValue, Integer), blnAddMissingMaterial, blnRemoveExtraMaterial, _
                                                          txtRemark.Text, CStr(Session("username")), Session("CompName").ToString(), CType(ddlTask.SelectedValue, Integer), intAllTaskReEstimate)

                Case enmReEstimateTypes.Labours  '3
                    objReEstimateBL.ReEstimateLabourQty(strNodeTreeID, _
                                                        CType(ddlItems.SelectedValue, Integer), blnAddMissingMaterial, blnRemoveExtraMaterial, _
                                                        txtRemark.Text, CStr(Session("username")), Session("CompName").ToString(), CType(ddlTask.SelectedValue, Integer), intAllTaskReEstimate)

                Case enmReEstimateTypes.Equipments  '4
                    objReEstimateBL.ReEstimateEquipmentQty(strNodeTreeID, _
                                                           CType(ddlItems.SelectedValue, Integer), blnAddMissingMaterial, blnRemoveExtraMaterial, _
                                                           txtRemark.Text, CStr(Session("username")), Session("CompName").ToString(), CType(ddlTask.SelectedValue, Integer), intAllTaskReEstimate)
            End Select
            ' The guard lives only for this rebuild, so the node selection handler can tell a
            ' rebuild-time selection from a user's click. The tree id just re-estimated is passed
            ' as the search id.
            ViewState("SaveRecord") = "SaveRecord"
            PopulateTreeview(CType(ddlProject.SelectedValue, Integer), , , strNodeTreeID)
            ViewState("SaveRecord") = Nothing

            ' These resets and the success message run only when every call above returned. On an
            ' exception, ExceptionHandler shows the error and the inputs keep their values.
            chkAddMissingMaterial.Checked = False
            chkAllTasks.Checked = False
            chkRemoveExtraMaterial.Checked = False
            txtRemark.Text = ""
            lblSuccessMessage.Visible = True

            lblSuccessMessage.InnerText = "Reestimation done successfully !"

        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Re-estimates costs with the same node rules as the quantity button. All-tasks and
    ''' project-wise rate are folded into one mode number, and the missing-item flag is always
    ''' passed as False, because intAddMissingMat stays 0.
    ''' </summary>
    Protected Sub imgbtnReEstimateCost_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbtnReEstimateCost.Click
        Try
            Dim strNodeTreeID As String = ""
            If (hdnSelectedNodeTreeID.Value = "") Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please select at least one task or group."
                Return
            End If
            If (hdnSelectedNodeTreeID.Value = "" Or hdnSelectedNodeTreeID.Value = "0") Then
                strNodeTreeID = ddlProject.SelectedItem.Value.ToString().Trim() & "."
            Else
                strNodeTreeID = hdnSelectedNodeTreeID.Value.ToString().Trim()
            End If
            Dim intAddMissingMat As Integer = 0  ''1-Add Missing
            Dim intAllTasks As Integer = 0
            ' The mode is derived from two boxes. Neither box gives 0, project-wise rate alone
            ' gives 2, all tasks alone gives 1, and both give 3. All tasks first needs the same
            ' right check as the quantity button.
            If chkAllTasks.Checked Then
                Dim ProjList As DataTable = New DataTable()
                ProjList = Services.GetProcessListByUserId(Session("UserId"), 14, Convert.ToInt32(ddlProject.SelectedValue), 80)
                If (ProjList.Rows.Count = 0) Then
                    lblErrMessage.Visible = True
                    lblErrMessage.InnerText = "Sorry ! You do not have right to Reestimate Cost for all task"
                    Return
                Else
                    If (ProjList.Rows(0).Item("right") = 0) Then
                        lblErrMessage.Visible = True
                        lblErrMessage.InnerText = "Sorry ! You do not have right to Reestimate Cost for all task "
                        Return
                    Else
                        lblErrMessage.Visible = False
                        lblErrMessage.InnerText = ""
                    End If
                End If
                If chkProjwiseMatRate.Checked = True Then
                    intAllTasks = 3
                Else
                    intAllTasks = 1
                End If
            Else
                If chkProjwiseMatRate.Checked = True Then
                    intAllTasks = 2
                Else
                    intAllTasks = 0
                End If
            End If

            ' All has no cost call of its own: it re-costs every material, labour and equipment
            ' (item 0).
            Select Case rdolstReEstimateType.SelectedValue
                ' The three calls run in order: material, then labour, then equipment. If one
                ' throws, the later ones are skipped, and nothing here undoes the changes the
                ' earlier calls already made.
                Case enmReEstimateTypes.All '1
                    objReEstimateBL.ReEstimateMaterialCost(strNodeTreeID, 0, txtRemark.Text, CBool(intAddMissingMat), _
                                            CStr(Session("username")), Session("CompName").ToString(), CType(ddlTask.SelectedValue, Integer), intAllTasks)
                    objReEstimateBL.ReEstimateLabourCost(strNodeTreeID, 0, txtRemark.Text, CBool(intAddMissingMat), _
                                           CStr(Session("username")), Session("CompName").ToString(), CType(ddlTask.SelectedValue, Integer), intAllTasks)
                    objReEstimateBL.ReEstimateEquipmentCost(strNodeTreeID, 0, txtRemark.Text, CBool(intAddMissingMat), _
                                           CStr(Session("username")), Session("CompName").ToString(), CType(ddlTask.SelectedValue, Integer), intAllTasks)
                Case enmReEstimateTypes.Materials '2
                    objReEstimateBL.ReEstimateMaterialCost(strNodeTreeID, _
                                            CType(ddlItems.SelectedValue, Integer), txtRemark.Text, CBool(intAddMissingMat), _
                                            CStr(Session("username")), Session("CompName").ToString(), CType(ddlTask.SelectedValue, Integer), intAllTasks)
                Case enmReEstimateTypes.Labours  '3
                    objReEstimateBL.ReEstimateLabourCost(strNodeTreeID, _
                                          CType(ddlItems.SelectedValue, Integer), txtRemark.Text, CBool(intAddMissingMat), _
                                           CStr(Session("username")), Session("CompName").ToString(), CType(ddlTask.SelectedValue, Integer), intAllTasks)

                Case enmReEstimateTypes.Equipments  '4
                    objReEstimateBL.ReEstimateEquipmentCost(strNodeTreeID, _
                                          CType(ddlItems.SelectedValue, Integer), txtRemark.Text, CBool(intAddMissingMat), _
                                           CStr(Session("username")), Session("CompName").ToString(), CType(ddlTask.SelectedValue, Integer), intAllTasks)
            End Select


            ' Rebuilds the tree around the re-costed node the same way the quantity button does,
            ' but without setting the SaveRecord guard.
            PopulateTreeview(CType(ddlProject.SelectedValue, Integer), , , strNodeTreeID)

            chkAddMissingMaterial.Checked = False
            chkAllTasks.Checked = False
            chkRemoveExtraMaterial.Checked = False
            txtRemark.Text = ""
            lblSuccessMessage.Visible = True

            lblSuccessMessage.InnerText = "Reestimation done successfully !"
        Catch ex As Exception
            Dim strAdditionalInfo As New StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

#End Region

#End Region


#End Region

#Region "Methods"

    ''' <summary>
    ''' Builds one level of the tree. With no parent node it loads the project's tasks under
    ''' intParentNodeNo (0 by default). With a parent node it reads the parent's
    ''' "type;number;treeId" value and loads children of a kind chosen by the node type. Node types
    ''' not listed below load nothing. The search id defaults to "-1".
    ''' </summary>
    Private Sub PopulateTreeview(ByVal intProjectNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")

        ' The library number is needed only by the material, labour and equipment branches, but it
        ' is looked up on every call.
        Dim intLibraryNo As Integer = objTaskBL.GetLibraryNoForProject(intProjectNo, SessionManager.GUID)
        Dim strTaskNodeImg As String = ""
        Dim strTaskSpNodeImg As String = ""
        strTaskNodeImg = ""
        strTaskSpNodeImg = ""

        If objParentNode Is Nothing Then
            Dim loProjTaks As List(Of HighriseEntityFramework.ProjectTask) = Nothing

            loProjTaks = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)

            tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.ProjectTasks, loProjTaks, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
        Else
            Dim strValueArr() As String
            Dim enmObjType As HighriseTreeView.enumNodeTypes
            Dim intObjNo As Integer
            Dim strNodeTreeID As String
            strNodeTreeID = ""
            ' Get no and type from value string.
            strValueArr = objParentNode.Value.Split(";")
            intObjNo = Convert.ToInt32(strValueArr(1))
            enmObjType = Convert.ToInt32(strValueArr(0))
            strNodeTreeID = strValueArr(2).ToString().Trim()
            Select Case enmObjType
                Case HighriseTreeView.enumNodeTypes.ProjectFolder, HighriseTreeView.enumNodeTypes.ProjectTaskGroup
                    Dim arrTasks As List(Of HighriseEntityFramework.ProjectTask) = Nothing

                    ' Child tasks are looked up by intParentNodeNo, which comes from the expand
                    ' event, not by the number parsed from the node value.
                    arrTasks = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)

                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.ProjectTasks, arrTasks, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

                Case HighriseTreeView.enumNodeTypes.MaterialOfTask
                    Dim arrMaterials As List(Of HighriseEntityFramework.MaterialLibrary) = Nothing
                    arrMaterials = objTaskBL.GetMaterialRequirementForTaskAndLibrary(intObjNo, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.MaterialOfTask, arrMaterials, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

                Case HighriseTreeView.enumNodeTypes.LabourOfTask
                    Dim arrLabours As List(Of HighriseEntityFramework.Labour) = Nothing
                    arrLabours = objTaskBL.GetLabourRequirementForTaskAndLibrary(intObjNo, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.LabourOfTask, arrLabours, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
                Case HighriseTreeView.enumNodeTypes.EquipmentOfTask
                    Dim arrEquipments As List(Of HighriseEntityFramework.EquipmentLibrary)
                    arrEquipments = Nothing
                    arrEquipments = objTaskBL.GetEquipmentRequirementForTaskAndLibrary(intObjNo, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.EquipmentOfTask, arrEquipments, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
                Case HighriseTreeView.enumNodeTypes.QCStages
                    Dim loTaskQC As List(Of HighriseEntityFramework.QualityCheck) = Nothing
                    loTaskQC = objTaskBL.GetQCRequirementForTask(intObjNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.QualityCheck, loTaskQC, "~\Images\quality-check-group.png", "~\Images\quality-check.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
                Case HighriseTreeView.enumNodeTypes.LabourPayment
                    ' For payment nodes the tree id is split on "_". The first part is the task
                    ' and the third part is the labour or material. Example: "15_2_7" gives task
                    ' 15 and item 7, and the middle part is not used. An id with fewer than three
                    ' parts throws here.
                    Dim strPayId As String = strValueArr(2)
                    Dim arrTemp = strPayId.Split("_")

                    Dim intTaskNo As Integer
                    Dim intLabNo As Integer
                    intTaskNo = CType(arrTemp(0), Integer)
                    intLabNo = CType(arrTemp(2), Integer)

                    Dim arrWorkOrders As List(Of BusinessLogicLayer.WorkOrder) = Nothing
                    arrWorkOrders = objTaskBL.GetWorkOrdersForTaskAndLabour(intTaskNo, intLabNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.WorkOrder, arrWorkOrders, "", "", objParentNode, strSearchNodeTreeID.ToString().Trim())

                Case HighriseTreeView.enumNodeTypes.MaterialPayment
                    Dim strPayId As String = strValueArr(2)
                    Dim arrTemp = strPayId.Split("_")

                    Dim intTaskNo As Integer
                    Dim intMatNo As Integer
                    intTaskNo = CType(arrTemp(0), Integer)
                    intMatNo = CType(arrTemp(2), Integer)

                    Dim arrRequisitions As List(Of BusinessLogicLayer.Requisition) = Nothing

                    arrRequisitions = objTaskBL.GetRequisitionsForTaskAndMaterial(intTaskNo, intMatNo)
                    tvw.PopulateHighriseEngineeringTreeview(UserControls_UCHighriseEngineeringTreeview_ContextMenu.TreeviewType.Requisition, arrRequisitions, "", "", objParentNode, strSearchNodeTreeID.ToString().Trim())

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Binds the user's projects and builds the re-estimate type list from
    ''' Constants.REESTIMATE_TYPES. Each row of that array holds a name at index 0 and a value at
    ''' index 1. It then resets the type, the check boxes, the remark and the item list.
    ''' </summary>
    Private Sub SetDefaultValuesForPageControls(ByVal strUserName As String)
        Dim objProjectBL As New ProjectBL
        Dim dtProject As New DataTable
        dtProject = objProjectBL.GetProjectList("", SessionManager.GUID, Session("UserId").ToString())
        ' The placeholder is added only when projects exist. A user with no projects gets an empty
        ' dropdown.
        If dtProject.Rows.Count > 0 Then
            ddlProject.DataSource = dtProject
            ddlProject.DataValueField = dtProject.Columns("ProjNo").ToString()
            ddlProject.DataTextField = dtProject.Columns("ProjNM").ToString()
            ddlProject.DataBind()

            Dim liProject As New ListItem
            liProject.Text = "--Select project--"
            liProject.Value = 0
            ddlProject.Items.Insert(0, liProject)

        End If

        ' Length counts every cell of the two-column array, so halving it gives the row count. For
        ' example, 4 rows hold 8 cells, which gives 4.
        Dim intTotalReEstimateTypeCount As Integer = CType(Constants.REESTIMATE_TYPES.Length / 2, Integer)

        Dim dtReEstimateTypes As New DataTable
        dtReEstimateTypes.Columns.Add("ReEstimateTypeName", Type.GetType("System.String"))
        dtReEstimateTypes.Columns.Add("ReEstimateTypeValue", Type.GetType("System.String"))
        Dim drReEstimateType As DataRow
        For intCount As Integer = 0 To (intTotalReEstimateTypeCount - 1)
            drReEstimateType = dtReEstimateTypes.NewRow()

            drReEstimateType("ReEstimateTypeName") = Constants.REESTIMATE_TYPES(intCount, 0)
            drReEstimateType("ReEstimateTypeValue") = Constants.REESTIMATE_TYPES(intCount, 1)
            dtReEstimateTypes.Rows.Add(drReEstimateType)

        Next

        rdolstReEstimateType.DataSource = dtReEstimateTypes
        rdolstReEstimateType.DataValueField = "ReEstimateTypeValue"
        rdolstReEstimateType.DataTextField = "ReEstimateTypeName"
        rdolstReEstimateType.DataBind()

        ' All is preselected, matching the disabled item list below.
        rdolstReEstimateType.SelectedValue = 1
        chkAddMissingMaterial.Checked = False
        chkRemoveExtraMaterial.Checked = False
        chkAllTasks.Checked = False

        txtRemark.Text = ""

        ddlItems.DataSource = Nothing
        ddlItems.Enabled = False
    End Sub

    ''' <summary>
    ''' Shows the message returned by Services.ErrorHandlingService. If showing it fails, the raw
    ''' exception text of that second failure is written straight into the response as HTML.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblErrMessage.Visible = True
            lblErrMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch ex2 As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & ex2.ToString)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Unchecking disables the task list and moves it back to the blank value 0 entry that
    ''' ddlProject_SelectedIndexChanged inserts. The buttons then pass task 0.
    ''' </summary>
    Protected Sub chkTask_CheckedChanged(sender As Object, e As EventArgs) Handles chkTask.CheckedChanged
        If chkTask.Checked Then
            ddlTask.Enabled = True


        Else
            ddlTask.Enabled = False
            ddlTask.SelectedValue = 0
        End If
    End Sub
End Class
