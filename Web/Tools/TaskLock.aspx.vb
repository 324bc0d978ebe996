' Code-behind for a page where a user picks a project, browses its tasks in the tree control tvw,
' and reads or writes lock flags for the selected task through the chkTaskLock checkbox list, or
' sets or clears all locks of a project at once. Page_Load fills the project dropdown. A project
' change builds the root tree level and clears selection state. Expanding a node loads its
' children by node type. Selecting a node loads its flags into the checkboxes and keeps the task
' number and tree id in hidden fields. Save then reads those hidden fields, so it depends on a
' node having been selected first.
Imports System.Text
Imports System.Web.UI.WebControls

Partial Class Tools_TaskLock
    Inherits PageBase

    ''' <summary>
    ''' Binds the projects returned for the session GUID and current user; when the query returns no
    ''' rows nothing is bound and no placeholder is inserted, so the dropdown stays empty.
    ''' </summary>
    Private Sub FillDropdownList()
        Dim dt As New DataTable
        Dim objBsProject As New BusinessLogicLayer.ProjectBL
        dt = objBsProject.GetProjectList("", SessionManager.GUID, Session("UserId").ToString())
        If (dt.Rows.Count > 0) Then
            ddlProject.DataSource = dt
            ' Columns are taken by position, so the query's first column must be the id and its
            ' second the display text.
            ddlProject.DataTextField = dt.Columns(1).ToString.Trim
            ddlProject.DataValueField = dt.Columns(0).ToString.Trim
            ddlProject.DataBind()

            'To add a Default Selected Value
            Dim item As New ListItem
            item.Text = "--Select project--"
            item.Value = "0"
            ' The placeholder's "0" is the value every click handler compares against to reject a
            ' missing project choice.
            ddlProject.Items.Insert(0, item)

        End If
    End Sub

    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)

        ' Binding only on the first request lets view state keep the items and the user's
        ' selection across postbacks; rebinding would reset the selection to the placeholder.
        If Not IsPostBack Then

            FillDropdownList()

        End If
    End Sub
    ''' <summary>
    ''' Applies a lock to the whole project by passing the project id with a trailing dot and the
    ''' flag 1 to ResetTaskLock; imgbtnResetLockAll_Click is the same path with flag 0.
    ''' </summary>
    Protected Sub imgbtnLockAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnLockAll.Click
        lblMessage.Visible = False
        lblMessage.InnerText = ""

        Dim intValue As Integer
        Dim objTaskLockBL As New BusinessLogicLayer.TaskLockBL
        Dim strProjectID As String
        Dim intProjectId As Integer
        Dim objBsTask As New BusinessLogicLayer.TaskBL

        intProjectId = 0
        strProjectID = String.Empty
        intValue = 1
        ' The string value is compared numerically, so the placeholder "0" stops the handler here
        ' with a prompt.
        If ddlProject.SelectedItem.Value = 0 Then
            lblMessage.Visible = True
            lblMessage.InnerText = "Select project"
            Exit Sub
        End If

        ' For project 42 this builds "42.", the form ResetTaskLock receives.
        strProjectID = ddlProject.SelectedItem.Value & "."

        If strProjectID <> String.Empty Then
            objTaskLockBL.ResetTaskLock(strProjectID, intValue)
        End If
        lblMessage.Visible = True
        lblMessage.InnerText = "Lock applied successfully"
    End Sub
    ''' <summary>
    ''' Same flow as imgbtnLockAll_Click, but the flag 0 is sent to ResetTaskLock.
    ''' </summary>
    Protected Sub imgbtnResetLockAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnResetLockAll.Click
        lblMessage.Visible = False
        lblMessage.InnerText = ""

        Dim intValue As Integer
        Dim objTaskLockBL As New BusinessLogicLayer.TaskLockBL
        Dim strProjectID As String
        Dim intProjectId As Integer
        Dim objBsTask As New BusinessLogicLayer.TaskBL

        intProjectId = 0
        strProjectID = String.Empty
        intValue = 0
        If ddlProject.SelectedItem.Value = 0 Then
            lblMessage.Visible = True
            lblMessage.InnerText = "Select project"
            Exit Sub
        End If

        strProjectID = ddlProject.SelectedItem.Value & "."

        If strProjectID <> String.Empty Then
            objTaskLockBL.ResetTaskLock(strProjectID, intValue)
        End If
        lblMessage.Visible = True
        lblMessage.InnerText = "Reset Lock successfully"
    End Sub
    ''' <summary>
    ''' Builds one tree level. With no parent node it loads the project's top tasks; with a parent
    ''' it decodes the parent's Value and picks the child query by node type. The library number is
    ''' looked up on every call, including the branches that do not use it.
    ''' </summary>
    Private Sub PopulateTreeview(ByVal intProjectNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")
        Dim intLibraryNo As Integer
        intLibraryNo = GetLibraryNoForProject(intProjectNo, SessionManager.GUID)
        Dim objTaskBL As New BusinessLogicLayer.TaskBL
        Dim strParentLibraryID As String = ""
        Dim strLibraryID As String = ""

        If objParentNode Is Nothing Then
            Dim lstTask As List(Of HighriseEntityFramework.ProjectTask) = Nothing

            ' The root level is keyed by project and intParentNodeNo, which is 0 when called from
            ' the project change.
            lstTask = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)
            tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TasksWithoutLibraryDetails, lstTask, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

        Else
            '' start of extended part here

            Dim strValuePath() As String
            Dim intNodeNo As Integer
            Dim enumNodeType As HighriseTreeView.enumNodeTypes
            Dim strNodeText As String = "" 'contains the mcode for most nodes

            Dim strCurrentNodeValue_temp As String = objParentNode.Value
            ' Node values have the form "type;number;text": the type as the integer of
            ' enumNodeTypes, then the node number, then the text. A value with fewer than three
            ' parts throws here, and the expand handler catches it.
            strValuePath = strCurrentNodeValue_temp.Split(";")
            intNodeNo = Convert.ToInt32(strValuePath(1))
            enumNodeType = CType(Convert.ToInt32(strValuePath(0)), HighriseTreeView.enumNodeTypes)
            strNodeText = strValuePath(2).ToString.Trim

            Select Case enumNodeType

                ' Task and task group nodes reuse the root query, keyed by the intParentNodeNo
                ' passed in by the tree control rather than by the number parsed from the value.
                Case HighriseTreeView.enumNodeTypes.Task, HighriseTreeView.enumNodeTypes.TaskGroup

                    Dim lstTask As List(Of HighriseEntityFramework.ProjectTask) = Nothing

                    lstTask = objTaskBL.GetTaskListFromTaskTbl(intProjectNo, intParentNodeNo)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.TasksWithoutLibraryDetails, lstTask, "~\Images\Task-group.png", "~\Images\Task-Tentative.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case (HighriseTreeView.enumNodeTypes.Material)

                    Dim lstMaterial As List(Of HighriseEntityFramework.MaterialLibrary) = Nothing

                    ' Material, labour and equipment children depend on both the node number and
                    ' the project's library number; quality check children below use only the node
                    ' number.
                    lstMaterial = objTaskBL.GetMaterialRequirementForTaskAndLibrary(intNodeNo, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Materials, lstMaterial, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case (HighriseTreeView.enumNodeTypes.Labour)

                    Dim lstLabour As List(Of HighriseEntityFramework.Labour) = Nothing

                    lstLabour = objTaskBL.GetLabourRequirementForTaskAndLibrary(intNodeNo, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Labour, lstLabour, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case (HighriseTreeView.enumNodeTypes.Equipment)

                    Dim lstEquipment As List(Of HighriseEntityFramework.EquipmentLibrary) = Nothing

                    lstEquipment = objTaskBL.GetEquipmentRequirementForTaskAndLibrary(intNodeNo, intLibraryNo)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Equipment, lstEquipment, "~\Images\Equipments-Group.png", "~\Images\Equipments.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

                Case (HighriseTreeView.enumNodeTypes.QualitySafetyCheck)

                    Dim lstQC As List(Of HighriseEntityFramework.QualityCheck) = Nothing

                    lstQC = objTaskBL.GetQCRequirementForTask(intNodeNo)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.QC, lstQC, "~\Images\quality-check-group.png", "~\Images\quality-check.png", objParentNode, strSearchNodeTreeID.ToString.Trim)
                Case (HighriseTreeView.enumNodeTypes.WorkOrdersForLabour)
                    Dim arr() As String
                    Dim intRequisitionNo, intLabourNo As Integer
                    ' The text segment is split on underscores, and only elements 0 and 2 are
                    ' used. For "15_x_7" the requisition is 15 and the labour number is 7.
                    ' Non-numeric parts throw during the implicit conversion to Integer.
                    arr = strValuePath(2).Split("_")
                    intRequisitionNo = arr(0)
                    intLabourNo = arr(2)
                    Dim lstWorkOrders As List(Of BusinessLogicLayer.WorkOrder) = Nothing
                    lstWorkOrders = objTaskBL.GetWorkOrdersForTaskAndLabour(intRequisitionNo, intLabourNo)
                    ' Empty image paths are passed for work orders and requisitions, unlike the
                    ' library-based branches above.
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.WorkOrders, lstWorkOrders, "", "", objParentNode, strSearchNodeTreeID.ToString.Trim)
                Case (HighriseTreeView.enumNodeTypes.RequisitionsForMaterial)
                    Dim arr() As String
                    Dim intRequisitionNo, intMaterialNo As Integer
                    ' The same underscore layout as the labour case: element 0 is the requisition
                    ' number and element 2 is the material number.
                    arr = strValuePath(2).Split("_")
                    intRequisitionNo = arr(0)
                    intMaterialNo = arr(2)
                    Dim lstRequisitions As List(Of BusinessLogicLayer.Requisition) = Nothing
                    lstRequisitions = objTaskBL.GetRequisitionsForTaskAndMaterial(intRequisitionNo, intMaterialNo)
                    tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Requisitions, lstRequisitions, "", "", objParentNode, strSearchNodeTreeID.ToString.Trim)

            End Select

            '' end of extended part

        End If
    End Sub

    ''' <summary>
    ''' Raised by the tree control when a node expands. The project number stays 0 if no item or the
    ''' placeholder is selected, and the tree is still populated with 0.
    ''' </summary>
    Protected Sub tvw_TreeNode_Expand(ByVal objParentNode As System.Web.UI.WebControls.TreeNode, ByVal intParentNodeNo As Int32) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        Dim intProjectNo As Integer

        Try

            ' The expanded node's ValuePath is kept in a hidden field so it is available on the
            ' client after the postback.
            hdnNodeValuePath.Value = objParentNode.ValuePath

            If Not (ddlProject.SelectedItem Is Nothing) Then

                If Not ddlProject.SelectedItem.Value = 0 Then
                    intProjectNo = Convert.ToInt32(ddlProject.SelectedItem.Value)
                End If

            End If

            ' The search node id from the hidden field is forwarded unchanged to the tree control
            ' through PopulateTreeview.
            PopulateTreeview(intProjectNo, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString.Trim)

        Catch ex As Exception
            Dim objStringBuilder As New StringBuilder

            objStringBuilder.Append("User=" & Session("username"))
            ' Any failure during expansion is reported through ExceptionHandler, tagged with the
            ' session user name.
            ExceptionHandler(ex, objStringBuilder.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Thin wrapper that creates a TaskBL per call to resolve the project's library number for the
    ''' child queries in PopulateTreeview.
    ''' </summary>
    Private Function GetLibraryNoForProject(ByVal intProjectNo As Integer, ByVal guid As Integer) As Integer
        Dim objTaskBL As New BusinessLogicLayer.TaskBL
        Return objTaskBL.GetLibraryNoForProject(intProjectNo, guid)
    End Function

    ''' <summary>
    ''' Fills the checkboxes from the stored lock row of the selected task. Columns L0 to L6 map by
    ''' position to checkbox items 0 to 6, so the list needs at least seven items. A zero unchecks
    ''' an item and any other value checks it.
    ''' </summary>
    Protected Sub TreeNodeSelected(ByVal objSelectedNode As TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try

            Dim strArray() As String
            Dim objTaskLock As New BusinessLogicLayer.TaskLockBL
            Dim dt As New DataTable
            Dim strTreeId As String = ""
            If Not objSelectedNode Is Nothing Then
                Dim strCurrentNodeValue As String = objSelectedNode.Value

                strArray = strCurrentNodeValue.Split(";")
                ' Convert.ToInt32 makes a non-numeric node number throw before anything is stored;
                ' the task number and tree text then persist in hidden fields for
                ' imgbtnSave_Click.
                hdTaskNo.Value = Convert.ToInt32(strArray(1))
                hdTreeId.Value = strArray(2).ToString()

                dt = objTaskLock.GetTaskLock(hdTaskNo.Value)
                ' If no row comes back the checkboxes keep their previous state. If several rows
                ' come back, each overwrites the last, so the final row decides.
                If dt.Rows.Count > 0 Then
                    For Each dr As DataRow In dt.Rows
                        If dr("L0") = 0 Then
                            chkTaskLock.Items(0).Selected = False
                        Else
                            chkTaskLock.Items(0).Selected = True
                        End If
                        If dr("L1") = 0 Then
                            chkTaskLock.Items(1).Selected = False
                        Else
                            chkTaskLock.Items(1).Selected = True
                        End If
                        If dr("L2") = 0 Then
                            chkTaskLock.Items(2).Selected = False
                        Else
                            chkTaskLock.Items(2).Selected = True
                        End If

                        If dr("L3") = 0 Then
                            chkTaskLock.Items(3).Selected = False
                        Else
                            chkTaskLock.Items(3).Selected = True
                        End If
                        If dr("L4") = 0 Then
                            chkTaskLock.Items(4).Selected = False
                        Else
                            chkTaskLock.Items(4).Selected = True
                        End If
                        If dr("L5") = 0 Then
                            chkTaskLock.Items(5).Selected = False
                        Else
                            chkTaskLock.Items(5).Selected = True
                        End If
                        If dr("L6") = 0 Then
                            chkTaskLock.Items(6).Selected = False
                        Else
                            chkTaskLock.Items(6).Selected = True
                        End If
                    Next
                End If
            End If

        Catch ex As Exception

            '' Handle this exception. 

            Dim objStringBuilder As New StringBuilder

            objStringBuilder.Append("User=" & Session("username"))
            objStringBuilder.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, objStringBuilder.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Shows the message built by ErrorHandlingService in lblMessage. If building or showing it
    ''' fails, the secondary exception text is written straight into the response as a red heading.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")

        Try
            lblMessage.Visible = True
            lblMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch x As Exception
            Me.Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & x.ToString())
        End Try

    End Sub
    ''' <summary>
    ''' Writes one lock flag per checkbox for the selected task. The tree id comes from GetTreeId
    ''' when a row exists; otherwise the node text held in hdTreeId is used. Seven items with three
    ''' checked give seven TaskLock calls, three with 1 and four with 0.
    ''' </summary>
    Protected Sub imgbtnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnSave.Click
        lblMessage.Visible = False
        lblMessage.InnerText = ""

        Dim strTreeID As String
        Dim intValue, intLibraryNo As Integer
        Dim objTaskLockBL As New BusinessLogicLayer.TaskLockBL
        strTreeID = hdTreeId.Value

        If ddlProject.SelectedItem.Value = 0 Then
            lblMessage.Visible = True
            lblMessage.InnerText = "Select project"
            Exit Sub
        End If
        If strTreeID <> String.Empty Then
            Dim dt As DataTable
            dt = objTaskLockBL.GetTreeId(hdTaskNo.Value)
            If dt.Rows.Count > 0 Then
                ' The database tree_id overrides the text taken from the node value.
                strTreeID = dt.Rows(0)("tree_id")
            End If
            For intCount As Integer = 0 To chkTaskLock.Items.Count - 1
                If chkTaskLock.Items(intCount).Selected Then
                    intValue = 1
                Else
                    intValue = 0
                End If
                ' Each item's Value is converted implicitly to the library number. This handler
                ' has no Try block, so a non-numeric value raises an unhandled exception.
                intLibraryNo = chkTaskLock.Items(intCount).Value
                objTaskLockBL.TaskLock(strTreeID, intLibraryNo, intValue)
            Next
            lblMessage.Visible = True
            lblMessage.InnerText = "Records saved successfully"
        Else

            ' With no node selected, the behaviour depends on hdCheckTreeId. A value of 1 writes 0
            ' for every item under the tree id "0.", and 2 leaves without writing; no message is
            ' shown in either case, and any other value does nothing.
            If hdCheckTreeId.Value = 1 Then
                strTreeID = "0."
                intValue = 0
                For intCount As Integer = 0 To chkTaskLock.Items.Count - 1
                    intLibraryNo = chkTaskLock.Items(intCount).Value
                    objTaskLockBL.TaskLock(strTreeID, intLibraryNo, intValue)
                Next
            ElseIf hdCheckTreeId.Value = 2 Then
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the tree from its root for the newly chosen project. The string value is converted
    ''' to the Integer parameter, so the placeholder gives project 0.
    ''' </summary>
    Protected Sub ddlProject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlProject.SelectedIndexChanged

        PopulateTreeview(ddlProject.SelectedItem.Value, Nothing, 0, "-1")
        lblMessage.Visible = False
        lblMessage.InnerText = ""

        ' Unchecking every item and clearing both hidden fields means a later Save takes the
        ' no-selection branch until a node in the new tree is selected.
        For Each items As ListItem In chkTaskLock.Items
            items.Selected = False
        Next
        hdTreeId.Value = String.Empty
        hdTaskNo.Value = String.Empty
        divDetails.Visible = True

    End Sub

    Protected Sub chkTaskLock_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkTaskLock.SelectedIndexChanged

    End Sub
End Class
