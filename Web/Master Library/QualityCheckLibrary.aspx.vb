Imports System.Data
Imports System.Collections.Generic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Mail
Imports System.Text
Imports System.Web.HttpContext
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports System.Web.HttpServerUtility
Imports System.Web.HttpApplicationState
Imports System.Web.Security
Imports System.Web.UI.Page
Imports System.Web
Imports System.Math
Imports BusinessLogicLayer
Imports VB = Microsoft.VisualBasic

Partial Class Master_Library_QualityCheckLibrary
    Inherits PageBase

#Region "Page Load"
    ''' <summary>
    ''' Runs the shared base load first, then only on the first request builds the root level of the
    ''' tree and puts the page in its default group mode; postbacks skip this block so the tree and
    ''' form keep what earlier handlers set.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        Try
            If Not IsPostBack Then
                PopulateTreeview()

                'THIS IS THE BY DEFAULT MODE OF THE PAGE LOAD
                CommonFunctions.SetLibraryMode(CommonFunctions.LibraryMode.GroupVisible, divDetailSection, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemoveQC, True)

                ' These run after SetLibraryMode, so both the detail section and the add-group
                ' area start hidden whatever that call made visible.
                divAddGroup.Visible = False
                divDetailSection.Visible = False
            End If
        Catch tae As Threading.ThreadAbortException
            'Do Nothing
        Catch ex As Exception
            ' Any other failure is reported through ExceptionHandler with the session user name
            ' attached, the same pattern every handler below uses.
            Dim strAdditionalInfo As New System.Text.StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

#End Region

#Region "Invoice Treeview Events"

    ''' <summary>
    ''' Loads one level of the library: with no arguments it fills the root level (parent number 0),
    ''' and with a parent node and number it fills that node's children, so callers rebuild the root
    ''' after any insert, update or delete.
    ''' </summary>
    Private Sub PopulateTreeview(Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0)
        Dim objQCBLL As New QCBL

        Dim dtQCData As List(Of HighriseEntityFramework.QualityCheck) = Nothing
        ' Records are fetched for the current session GUID, so each session only sees the library
        ' rows returned for its GUID and parent number.
        dtQCData = objQCBLL.GetQCLibrary(SessionManager.GUID, intParentNodeNo)
        ' The first image path is passed for group nodes and the second for check nodes; the
        ' fetched list and the optional parent node decide where the new nodes are attached.
        tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.QCTypeLib, dtQCData, "~\Images\quality-check-group.png", "~\Images\quality-check.png", objParentNode, "-1")
    End Sub

    'EXPANDING THE TREEVIEW
    Protected Sub tvw_UCHighriseEngineeringTreeview_TreeNode_Expand(ByVal objParentNode As System.Web.UI.WebControls.TreeNode, ByVal intParentNodeNo As Integer) _
    Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            ' The expanded node's value path is kept in a hidden field so later save and delete
            ' handlers can re-expand the tree to the same place after rebuilding it.
            hdnNodeValuePath.Value = objParentNode.ValuePath
            PopulateTreeview(objParentNode, intParentNodeNo)
        Catch tae As Threading.ThreadAbortException
            'Do Nothing
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the edit form for the clicked node, reading the node type and record number out of the
    ''' node value and then loading the record to decide between group and check details.
    ''' </summary>
    Protected Sub tvw_UCHighriseEngineeringTreeview_TreeNode_NodeSelected(ByVal objSelectedNode As System.Web.UI.WebControls.TreeNode) _
    Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try
            Dim enmNodeType As HighriseTreeView.enumNodeTypes
            Dim intNoLabour As Integer

            lblMessage.Visible = False
            lblMessage.InnerText = ""
            Dim objQCBLL As New QCBL
            Dim dttQC As New DataTable
            Dim arrCode() As String

            ' ViewState SaveRecord is only set by the group save handler while it re-expands the
            ' tree; while it is set, the second branch below loads details only for the node whose
            ' third value field matches the search tree id.
            If ViewState("SaveRecord") Is Nothing Then
                If Not (objSelectedNode Is Nothing) Then
                    'GETTING LABORNO AND NODE TYPE
                    arrCode = objSelectedNode.Value.Split(";")
                    ' The node value is split on semicolons: field 0 is converted to the node type
                    ' and field 1 to the record number, so a value with fewer fields or
                    ' non-numeric fields throws and falls into the generic handler.
                    intNoLabour = Convert.ToInt32(arrCode(1))
                    enmNodeType = Convert.ToInt32(arrCode(0))

                    ' hdnSelectedNodeNo is read later by both save handlers as the parent number
                    ' for inserts and as the record id for updates, and by both remove handlers as
                    ' the record to delete.
                    hdnSelectedNodeNo.Value = intNoLabour
                    'CLEAR THE DETAIL FORM SECTION
                    hdnQCId.Value = CInt(intNoLabour) 'DONT REMOVE THIS USED FOR UPDATION
                    hdnNodeValuePath.Value = objSelectedNode.ValuePath

                    ' The child count captured at selection time is what the remove handlers
                    ' check, so a node can only be deleted when it had no children when it was
                    ' selected.
                    hdnChildCount.Value = objSelectedNode.ChildNodes.Count

                    hdnNodeType.Value = Convert.ToInt32(arrCode(0))
                    CommonFunctions.ClearControl(Me.Page.Controls)

                    ' The record is loaded after the form is cleared so the text boxes below are
                    ' refilled from the database rather than keeping earlier input.
                    dttQC = objQCBLL.GetQualityCheck(CInt(intNoLabour))

                    lblGroupHead.Text = "Edit Group"
                    lblQualityHead.Text = "Edit Quality Check"

                    ' A group only fills the group name; if no row comes back the form stays
                    ' cleared and the mode is left unchanged.
                    If enmNodeType = HighriseTreeView.enumNodeTypes.QC_Grp Then
                        If dttQC IsNot Nothing Then
                            If dttQC.Rows.Count > 0 Then

                                CommonFunctions.SetLibraryMode(CommonFunctions.LibraryMode.GroupDetails, divDetailSection, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemoveQC, True)

                                txtGroupName.Text = dttQC.Rows(0)("QC_Name").ToString().Trim()
                            End If
                        End If
                    End If

                    ' A check fills name, description and document id, and switches the library to
                    ' item details mode.
                    If enmNodeType = HighriseTreeView.enumNodeTypes.QC_Item Then
                        If dttQC IsNot Nothing Then
                            If dttQC.Rows.Count > 0 Then

                                CommonFunctions.SetLibraryMode(CommonFunctions.LibraryMode.ITEMDetails, divDetailSection, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemoveQC, False)

                                txtName.Text = dttQC.Rows(0)("QC_Name").ToString().Trim()
                                txtDescription.Text = dttQC.Rows(0)("QC_Desc").ToString().Trim()
                                txtDocument.Text = dttQC.Rows(0)("QC_Doc_Id").ToString().Trim()
                            End If
                        End If
                    End If
                End If
            Else
                If Not (objSelectedNode Is Nothing) Then
                    'GETTING LABORNO AND NODE TYPE
                    arrCode = objSelectedNode.Value.Split(";")
                    intNoLabour = Convert.ToInt32(arrCode(1))
                    enmNodeType = Convert.ToInt32(arrCode(0))

                    'ONLY IF SEARCH NODE TREE ID FROM SEARCH RESULT IS EQUAL TO THE SELECTED NODE VALUE THEN PERFORM THIS ACTIVITY
                    If arrCode(2).ToString.Trim = hdnSearchNodeTreeID.Value.ToString.Trim Then
                        ' This branch needs a third field in the node value; when it equals
                        ' hdnSearchNodeTreeID, the same steps as the first branch run, otherwise
                        ' the selection leaves the form untouched.
                        hdnSelectedNodeNo.Value = intNoLabour
                        'CLEAR THE DETAIL FORM SECTION
                        hdnQCId.Value = CInt(intNoLabour) 'DONT REMOVE THIS USED FOR UPDATION
                        hdnNodeValuePath.Value = objSelectedNode.ValuePath

                        hdnChildCount.Value = objSelectedNode.ChildNodes.Count

                        hdnNodeType.Value = Convert.ToInt32(arrCode(0))
                        CommonFunctions.ClearControl(Me.Page.Controls)

                        dttQC = objQCBLL.GetQualityCheck(CInt(intNoLabour))

                        lblGroupHead.Text = "Edit Group"
                        lblQualityHead.Text = "Edit Quality Check"

                        If enmNodeType = HighriseTreeView.enumNodeTypes.QC_Grp Then
                            If dttQC IsNot Nothing Then
                                If dttQC.Rows.Count > 0 Then

                                    CommonFunctions.SetLibraryMode(CommonFunctions.LibraryMode.GroupDetails, divDetailSection, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemoveQC, True)

                                    txtGroupName.Text = dttQC.Rows(0)("QC_Name").ToString().Trim()
                                End If
                            End If
                        End If

                        If enmNodeType = HighriseTreeView.enumNodeTypes.QC_Item Then
                            If dttQC IsNot Nothing Then
                                If dttQC.Rows.Count > 0 Then

                                    CommonFunctions.SetLibraryMode(CommonFunctions.LibraryMode.ITEMDetails, divDetailSection, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemoveQC, False)

                                    txtName.Text = dttQC.Rows(0)("QC_Name").ToString().Trim()
                                    txtDescription.Text = dttQC.Rows(0)("QC_Desc").ToString().Trim()
                                    txtDocument.Text = dttQC.Rows(0)("QC_Doc_Id").ToString().Trim()
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' The client function pageLoadSearch is re-registered under the key pageLoad on each
            ' handled request so it runs again after the postback completes.
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        Catch tae As Threading.ThreadAbortException
            'Do Nothing
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try

    End Sub

#End Region

#Region "Exception Handling"

    ''' <summary>
    ''' Shows the message returned by the error handling service in the page label; if that service
    ''' or the label itself throws, the exception text is written straight into the response
    ''' instead.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblMessage.Visible = True
            lblMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exc As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + exc.ToString())
        End Try
    End Sub

#End Region

#Region "Control Utilities"

    ''' <summary>
    ''' Walks the control tree depth first and empties the Text of every TextBox that has an ID,
    ''' descending into any control that has children.
    ''' </summary>
    Private Sub ClearControls(ByVal pageControls As System.Web.UI.ControlCollection)
        For Each ctrl As Control In pageControls
            If Not ctrl.ID Is Nothing Then
                ' FindControl is called with the control's own ID, so a control counts only when
                ' that lookup resolves to a TextBox.
                If TypeOf ctrl.FindControl(ctrl.ID) Is TextBox Then
                    DirectCast(ctrl.FindControl(ctrl.ID), TextBox).Text = ""

                End If
            End If
            If ctrl.HasControls Then
                ClearControls(ctrl.Controls)
            End If
        Next
    End Sub

    Private Sub ShowHideFormControlsForSelectedTreeNode(ByVal enmTreeNodeType As HighriseTreeView.enumNodeTypes, ByVal intNoOfChildren As Integer, _
                                                        ByVal intLabourNo As Integer)
        Select Case enmTreeNodeType
            Case HighriseTreeView.enumNodeTypes.QC_Grp

            Case HighriseTreeView.enumNodeTypes.QC_Item

        End Select
    End Sub

#End Region

#Region "Add button click for Quality Check Group and Quality Check"

    ''' <summary>
    ''' Prepares the form for a new group: clears fields, sets hdnQCId to 0 so the next group save
    ''' inserts, and restores the default group mode.
    ''' </summary>
    Protected Sub imgbtnNewGroup_Click(sender As Object, e As EventArgs) Handles imgbtnNewGroup.Click
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            lblGroupHead.Text = "Add Group"
            CommonFunctions.ClearControl(Me.Page.Controls)
            hdnQCId.Value = 0

            'THIS IS THE BY DEFAULT MODE OF THE PAGE LOAD
            CommonFunctions.SetLibraryMode(CommonFunctions.LibraryMode.GroupVisible, divDetailSection, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemoveQC, True)

            txtGroupName.Text = ""
            txtGroupName.Focus()
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)

        Catch tae As Threading.ThreadAbortException
            'Do Nothing
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a new group when hdnQCId is 0, otherwise updates the selected record, then rebuilds
    ''' the tree and re-expands it to the last stored value path.
    ''' </summary>
    Protected Sub imgbtnSaveGroup_Click(sender As Object, e As EventArgs) Handles imgbtnSaveGroup.Click
        Try
            Dim objQCBL As New QCBL
            Dim objQC As New HighriseEntityFramework.QualityCheck
            Dim dttQC As New DataTable
            Dim intParentQCID As Integer
            lblMessage.Visible = False
            lblMessage.InnerText = ""

            ' The selected node becomes the parent of a new group; with nothing selected the field
            ' is empty, the parent stays 0 and the group is created at the root level.
            If hdnSelectedNodeNo.Value <> "" Then intParentQCID = CInt(hdnSelectedNodeNo.Value)
            If hdnQCId.Value = 0 Then
                'CHECK TO SEE IF QUALITY GROUP NAME ALREADY EXISTS
                dttQC = objQCBL.CheckQualityAlreadyExists(txtGroupName.Text.Trim(), SessionManager.GUID)
                ' The duplicate check uses the trimmed name and the session GUID; any returned row
                ' stops the save with a message and leaves the tree as it was.
                If Not dttQC.Rows.Count > 0 Then
                    objQC.Description = ""
                    objQC.DocumentId = ""
                    objQC.QCName = txtGroupName.Text
                    ' Groups are inserted with type id 1, while the check save handler uses 0.
                    objQC.QCTypeId = 1
                    objQC.QCParentNo = intParentQCID
                    objQCBL.QCInsert(objQC, Session("UserName"), SessionManager.GUID)
                Else
                    lblMessage.Visible = True
                    lblMessage.InnerText = "Name already exists."
                    Exit Sub
                End If
            Else
                objQC.Description = txtDescription.Text
                objQC.DocumentId = txtDocument.Text
                objQC.QCName = txtGroupName.Text
                ' On update the record is identified by hdnSelectedNodeNo, which the selection
                ' handler set to the edited node's own number.
                objQC.QCLibId = intParentQCID

                objQCBL.QCUpdate(objQC, Session("UserName"))
            End If

            ' The tree is rebuilt from the root so the new or renamed group appears before the
            ' expansion below.
            PopulateTreeview()
            ' Setting the search tree id to the stored value path and raising the SaveRecord flag
            ' limits detail loading in the selection handler to the matching node while the tree
            ' is re-expanded.
            hdnSearchNodeTreeID.Value = hdnNodeValuePath.Value
            ViewState("SaveRecord") = "SaveRecord"

            ' Scroll position is kept and the tree is opened down to the last stored path so the
            ' user stays at the edited node.
            If (hdnNodeValuePath.Value IsNot Nothing) Then
                Me.Page.MaintainScrollPositionOnPostBack = True
                tvw.ExpandTreeviewUptoValuePath(hdnNodeValuePath.Value)
            End If

            ' The flag is cleared in the same request, so later selections follow the normal
            ' branch again.
            ViewState("SaveRecord") = Nothing

            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)

            lblMessage.Visible = True
            lblMessage.InnerText = "Record saved successfully!"
        Catch tae As Threading.ThreadAbortException
            'Do Nothing
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same insert-or-update flow as the group save but for a check, using the name, description
    ''' and document text boxes; it does not set the SaveRecord flag or the search tree id.
    ''' </summary>
    Protected Sub imgbtnSaveQC_Click(sender As Object, e As EventArgs) Handles imgbtnSaveQC.Click
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""

            Dim objQCBL As New QCBL
            Dim objQC As New HighriseEntityFramework.QualityCheck
            Dim dttQC As New DataTable
            Dim intParentQCID As Integer

            If hdnSelectedNodeNo.Value <> "" Then intParentQCID = CInt(hdnSelectedNodeNo.Value)

            If hdnQCId.Value = 0 Then
                'CHECK TO SEE IF QUALITY CHECK NAME ALREADY EXISTS
                dttQC = objQCBL.CheckQualityAlreadyExists(txtName.Text.Trim(), SessionManager.GUID)
                ' As with groups, an existing trimmed name for this session GUID blocks the insert
                ' and exits before the tree is rebuilt.
                If Not (dttQC.Rows.Count > 0) Then
                    objQC.Description = txtDescription.Text
                    objQC.DocumentId = txtDocument.Text
                    objQC.QCName = txtName.Text
                    ' Checks are inserted with type id 0, and their parent is the selected node
                    ' number, or 0 at the root when nothing is selected.
                    objQC.QCTypeId = 0
                    objQC.QCParentNo = intParentQCID
                    objQCBL.QCInsert(objQC, Session("UserName"), SessionManager.GUID)
                Else
                    lblMessage.Visible = True
                    lblMessage.InnerText = "Name already exists."
                    Exit Sub
                End If
            Else
                objQC.Description = txtDescription.Text
                objQC.DocumentId = txtDocument.Text
                objQC.QCName = txtName.Text
                objQC.QCLibId = intParentQCID

                objQCBL.QCUpdate(objQC, Session("UserName"))
            End If

            ' Rebuild the root and reopen the tree to the stored path so the saved check is
            ' visible in place.
            PopulateTreeview()
            If (hdnNodeValuePath.Value IsNot Nothing) Then
                Me.Page.MaintainScrollPositionOnPostBack = True
                tvw.ExpandTreeviewUptoValuePath(hdnNodeValuePath.Value)
            End If
            lblMessage.Visible = True
            lblMessage.InnerText = "Record saved successfully!"
        Catch tae As Threading.ThreadAbortException
            'Do Nothing
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub


#End Region

#Region "Add button click for Quality Check"

    ''' <summary>
    ''' Prepares the form for a new check by clearing the fields, focusing the name box and
    ''' switching to item visible mode.
    ''' </summary>
    Protected Sub imgbtnNewQC_Click(sender As Object, e As EventArgs) Handles imgbtnNewQC.Click
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            lblQualityHead.Text = "Add Quality Check"
            hdnQCId.Value = 0 'SET THE QUALITY CHECK ID VALUE AS ZERO FOR NEW INSERTION

            CommonFunctions.ClearControl(Me.Page.Controls)
            txtName.Text = ""
            txtDescription.Text = ""
            txtDocument.Text = ""
            txtName.Focus()

            CommonFunctions.SetLibraryMode(CommonFunctions.LibraryMode.ITEMVisible, divDetailSection, divAddGroup, divButtonGroup, imgbtnRemoveGroup, imgbtnRemoveQC, True)

            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        Catch tae As Threading.ThreadAbortException
            'Do Nothing
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub
#End Region

#Region "Remove QC "

    ''' <summary>
    ''' Deletes the selected check or group when the selection had no children, then rebuilds the
    ''' tree and reopens it at the deleted node's parent.
    ''' </summary>
    Protected Sub imgbtnRemoveQC_Click(sender As Object, e As EventArgs) Handles imgbtnRemoveQC.Click
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""

            Dim objQCBL As New QCBL
            Dim objQC As New HighriseEntityFramework.QualityCheck
            Dim dttQC As DataTable
            Dim intQCLibId As Integer

            If hdnSelectedNodeNo.Value <> "" Then intQCLibId = CInt(hdnSelectedNodeNo.Value)

            ' With no node selected the id stays 0, so the user is asked to select a node and
            ' nothing is deleted.
            If intQCLibId = 0 Then
                lblMessage.Visible = True
                lblMessage.InnerText = "Please Select Node "
                Exit Sub
            End If

            dttQC = New DataTable()
            dttQC = objQCBL.GetQualityCheck(intQCLibId)

            ' A node that had children when selected is never deleted; the user gets a message
            ' instead.
            If hdnChildCount.Value = 0 Then
                objQCBL.QCDelete(intQCLibId, Session("UserName"))
                'CLEAR THE CONTROLS TO expanded VALUE
                Dim strParentValuePath As String = ""
                If (hdnNodeValuePath.Value IsNot Nothing) Then
                    Dim fullpath As String = hdnNodeValuePath.Value
                    ' The parent path is everything before the last slash, e.g. "10/25/31" gives
                    ' "10/25"; a path with no slash (a root node) or a leading slash leaves it
                    ' empty, so only the root level is shown.
                    Dim lineage As Integer = fullpath.IndexOf("/")
                    If lineage > 0 Then
                        strParentValuePath = fullpath.Substring(0, fullpath.LastIndexOf("/"c))
                    End If
                    Me.Page.MaintainScrollPositionOnPostBack = True
                    PopulateTreeview()
                    tvw.ExpandTreeviewUptoValuePath(strParentValuePath)
                End If
                lblMessage.Visible = True
                lblMessage.InnerText = "Record deleted successfully!"
            Else
                lblMessage.Visible = True
                lblMessage.InnerText = "There groups or checks defined below this group. Cannot delete."
                Exit Sub
            End If
        Catch tae As Threading.ThreadAbortException
            'Do Nothing
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub

#End Region

#Region "Remove QG "
    ''' <summary>
    ''' Same delete flow as the check remove handler, but also clears the group name box and reads
    ''' the value path without a Nothing check.
    ''' </summary>
    Protected Sub imgbtnRemoveGroup_Click(sender As Object, e As EventArgs) Handles imgbtnRemoveGroup.Click
        Try
            lblMessage.Visible = False
            lblMessage.InnerText = ""

            Dim objQCBL As New QCBL
            Dim objQC As New HighriseEntityFramework.QualityCheck
            Dim dttQC As DataTable
            Dim intQCLibId As Integer

            If hdnSelectedNodeNo.Value <> "" Then intQCLibId = CInt(hdnSelectedNodeNo.Value)

            ' Unlike the check remove handler, an empty selection exits silently without a
            ' message.
            If intQCLibId = 0 Then
                Exit Sub
            End If

            dttQC = New DataTable()
            dttQC = objQCBL.GetQualityCheck(intQCLibId)

            If hdnChildCount.Value = 0 Then
                objQCBL.QCDelete(intQCLibId, Session("UserName"))
                txtGroupName.Text = ""
                'CLEAR THE CONTROLS TO expanded VALUE
                Dim strParentValuePath As String = ""
                Dim fullpath As String = hdnNodeValuePath.Value
                ' The parent path is found the same way as for checks: cut at the last slash when
                ' a slash appears after the first character, otherwise empty.
                Dim lineage As Integer = fullpath.IndexOf("/")
                If lineage > 0 Then
                    strParentValuePath = fullpath.Substring(0, fullpath.LastIndexOf("/"c))
                End If
                PopulateTreeview()
                Me.Page.MaintainScrollPositionOnPostBack = True
                tvw.ExpandTreeviewUptoValuePath(strParentValuePath)
                lblMessage.Visible = True
                lblMessage.InnerText = "Record deleted successfully!"
            Else
                lblMessage.Visible = True
                lblMessage.InnerText = "There Groups or Checks defined below this Group. Cannot delete"
                Exit Sub
            End If
        Catch tae As Threading.ThreadAbortException
            'Do Nothing
        Catch ex As Exception
            Dim strAdditionalInfo As New System.Text.StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString)
        End Try
    End Sub
#End Region

End Class
