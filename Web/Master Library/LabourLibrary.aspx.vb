' Maintains a tree of labour groups and labour items inside a chosen library, letting the user
' browse, search, add, edit, remove, move, print and export nodes. Every tree rebuild goes through
' PopulateTreeview, which asks LabourLibraryBL for the nodes under a parent and hands them to the
' tree control together with the tree ID of a node to locate. State between postbacks is kept in
' hidden fields: selected node number, tree ID, value path, node type, add-or-update mode and the
' cut node. Node selection writes those fields, and the save, remove, cut and paste handlers read
' them, so a node must be selected first. While the ViewState key "SaveRecord" is set during a
' rebuild after a save or search, the selection handler acts only on the node whose tree ID equals
' hdnSearchNodeTreeID. Shared web methods return page and control lists as JSON and store which
' controls are mandatory.
Imports HighriseTreeView
Imports BusinessLogicLayer
Imports System.Web.Services
Imports System.Web.HttpContext
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports System.Web.Script.Services
Imports HighriseEntityFramework
Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Page whose controls are bound to one library at a time; the library dropdown's value 0 is the
''' "no library" placeholder, and most handlers refuse to act or fall back to top-level behaviour
''' when it is selected.
''' </summary>
Public Class LabourLibrary
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Error and success banners; most handlers hide and empty both before acting and then show
    ''' exactly one of them with a message.
    ''' </summary>
    Protected WithEvents lblErrMessage As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblSuccessMessage As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents ddlLibrary As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Image1 As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents HdEquipmentID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Search popup; its SelectedItemValue1 holds the tree ID of the chosen search result, which is
    ''' passed on as the node to locate when the tree is rebuilt.
    ''' </summary>
    Protected WithEvents SearchLabourPopUp As UserControls_SearchPopup
    Protected WithEvents imgbtnSearch As Global.System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents imgbtnAddGroup As Global.System.Web.UI.WebControls.Button
    Protected WithEvents imgbtnAddLabour As Global.System.Web.UI.WebControls.Button
    Protected WithEvents imgbtnPrint As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnexcel As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents divButtonGroup As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgbtnCutTreeNode As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgbtnPasteTreeNode As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents divButtonGroup_CutPaste As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divGroupButtons As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' Tree control that raises the expand and node-selected events handled below; it is filled
    ''' only through PopulateTreeview and reopened through ExpandTreeviewUptoValuePath.
    ''' </summary>
    Protected WithEvents tvw As UCHighriseEngineeringTreeview
    Protected WithEvents lblGroupHead As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtGroupName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents imgbtnSaveGroup As Global.System.Web.UI.WebControls.Button
    Protected WithEvents imgbtnRemoveGroup As Global.System.Web.UI.WebControls.Button
    Protected WithEvents divGroupDetailsAndButtons As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblLabourHead As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtLabourName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlUnit As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtLabourRate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlTaxScheme As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblTaxAmount As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Hidden copy of the tax amount; unlike the label, it posts back, so the save methods read
    ''' this value rather than lblTaxAmount.
    ''' </summary>
    Protected WithEvents hdfTaxAmount As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents lblPriceIncludingtax As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Hidden copy of the price including tax; UpdateGroupOrLabour stores it as the labour rate,
    ''' and a failed unit check copies it back into its label.
    ''' </summary>
    Protected WithEvents hdfPriceIncludingtax As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents ddlEmploymentType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtEOQ As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblCategory1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlCategory1 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblCategory2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlCategory2 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblCategory3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlCategory3 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents imgbtnSaveLabour As Global.System.Web.UI.WebControls.Button
    Protected WithEvents imgbtnRemoveLabour As Global.System.Web.UI.WebControls.Button
    Protected WithEvents divLabourDetailsAndButtons As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' Tree ID of the node to locate on the next rebuild; Page_Load resets it to "-1" on every
    ''' request, and the save and search handlers set it just before rebuilding.
    ''' </summary>
    Protected WithEvents hdnSearchNodeTreeID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Value path of the node last expanded or selected; after an update the tree is reopened to
    ''' this path, and after a removal to the path one level up.
    ''' </summary>
    Protected WithEvents hdnNodeValuePath As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Number of the selected node; adds use it as the parent, updates and removals use it as the
    ''' target, and "" or "0" counts as nothing selected.
    ''' </summary>
    Protected WithEvents hdnSelectedNodeNo As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hdnChildCount As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Holds an enmNodeTypeToBeAddedOrUpdated value as integer text; the save and remove handlers
    ''' pass it back, converted implicitly, to choose group or leaf handling.
    ''' </summary>
    Protected WithEvents hdnNodeTypeToBeAddedOrUpdated As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Holds an enmAddNewOrUpdateMode value as integer text; the save handlers compare it with
    ''' AddNew to choose between inserting a record and updating the selected one.
    ''' </summary>
    Protected WithEvents hdnAddNewOrUpdateMode As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hdnSearchPopupPageType As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hdnSelectedNodeTreeID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Tree ID of the node marked by Cut; it is emptied after a successful paste, so each cut
    ''' allows one paste.
    ''' </summary>
    Protected WithEvents hdnCutNodeTreeID As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Library number in force when the node was cut; paste compares it with the current selection
    ''' to keep moves inside one library.
    ''' </summary>
    Protected WithEvents hdnLibraryNoForCutNode As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Node type of the selected node as integer text; paste uses it to require a group or root as
    ''' the destination.
    ''' </summary>
    Protected WithEvents hdnSelectedNodeType As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hdnTreeScrollPosition As Global.System.Web.UI.WebControls.HiddenField

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

#Region "Enumerators"

    ''' <summary>
    ''' Master when no real library is chosen (dropdown index -1 or 0), Library otherwise; Library
    ''' mode shows and fills the three category dropdowns, Master hides them.
    ''' </summary>
    Enum enmLibraryOrMasterMode
        Master = 0
        Library = 1
    End Enum

    ''' <summary>
    ''' Kind of record a save or remove acts on: Group for ROOT or GROUP selections and the Add
    ''' Group button, Leaf for LABOUR selections and the Add Labour button.
    ''' </summary>
    Enum enmNodeTypeToBeAddedOrUpdated
        Group = 0
        Leaf = 1
    End Enum

    ''' <summary>
    ''' AddNew is set by selecting the root and by the add buttons; selecting a group or labour sets
    ''' Update, so a save then rewrites that record.
    ''' </summary>
    Enum enmAddNewOrUpdateMode
        AddNew = 0
        Update = 1
    End Enum

#End Region

#Region "Global Variables"
    ''' <summary>
    ''' Shared by the instance handlers; the Shared web methods cannot reach it and create their
    ''' own.
    ''' </summary>
    Dim objLabourLibraryBL As New LabourLibraryBL()
#End Region

#Region "Page Events"
    ''' <summary>
    ''' Runs before the control event handlers, so the reset of hdnSearchNodeTreeID below happens
    ''' before any save or search handler sets it again for its own rebuild.
    ''' </summary>
    Protected Overrides Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)

        Try
            hdnSearchPopupPageType.Value = UserControls_SearchPopup.enmSearchPugeType.EngineeringPage
            ' Items.Insert with only text creates an item whose Value equals its text, so a
            ' "Select" value is rewritten to 0 before the value is read as an Integer.
            If hdnSearchNodeTreeID.Value <> "-1" Then
                Dim intLibNo As Integer
                If ddlLibrary.SelectedItem.Value = "Select" Then
                    Me.ddlLibrary.SelectedItem.Value = 0
                End If
                intLibNo = ddlLibrary.SelectedItem.Value
                If Not ddlLibrary.SelectedItem Is Nothing Then
                    If ddlLibrary.SelectedItem.Value <> intLibNo Then
                        intLibNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                    End If
                End If
            End If

            ' Clears any posted search ID, so locating a node applies only to a request whose
            ' handler sets it again.
            hdnSearchNodeTreeID.Value = "-1"
            ' Only on the first request are the search type set and the library list, lookups and
            ' form defaults loaded; postbacks rely on view state.
            If Not IsPostBack Then
                SearchLabourPopUp.SearchType = UserControls_SearchPopup.enmSearchType.Labour
                SetDefaultValuesForPageControls()
            End If
        Catch exThread As Threading.ThreadAbortException

        Catch ex As Exception
            ' Other failures are shown through ExceptionHandler, tagged with the session's user
            ' name.
            Dim sb As New Text.StringBuilder
            sb.Append("User=" & Me.Session("username"))
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub
#End Region


#Region "Tree Events"
    ''' <summary>
    ''' Loads the children of a node the user expands and remembers that node's value path so later
    ''' saves can reopen the tree to it.
    ''' </summary>
    Protected Sub tvw_TreeNode_Expand(objParentNode As System.Web.UI.WebControls.TreeNode, intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            hdnNodeValuePath.Value = objParentNode.ValuePath
            Dim intLibNo As Integer
            If ddlLibrary.SelectedItem.Value = "Select" Then
                Me.ddlLibrary.SelectedItem.Value = 0
            End If
            intLibNo = ddlLibrary.SelectedItem.Value
            If Not ddlLibrary.SelectedItem Is Nothing Then
                If ddlLibrary.SelectedItem.Value <> intLibNo Then
                    intLibNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If
            ' When Constants.ISTREENODESELECT is on and the search popup has a selection, that
            ' result's tree ID is passed as the node to locate; otherwise the hidden search
            ' field's value is used.
            If Constants.ISTREENODESELECT = True Then
                If Not SearchLabourPopUp.SelectedItemValue1 Is Nothing Then
                    PopulateTreeview(intLibNo, objParentNode, intParentNodeNo, SearchLabourPopUp.SelectedItemValue1.ToString.Trim)
                Else
                    PopulateTreeview(intLibNo, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString.Trim)
                End If
            Else
                PopulateTreeview(intLibNo, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value.ToString.Trim)
            End If
        Catch ex As Exception
            Dim sb As New Text.StringBuilder
            sb.Append("User=" & Me.Session("username"))
            ExceptionHandler(ex, sb.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Turns a clicked node into page state and fills the matching edit form. A node value has
    ''' three ';'-separated fields, node type, node number and tree ID, so a value whose second
    ''' field is "42" sets hdnSelectedNodeNo to "42".
    ''' </summary>
    Protected Sub tvw_TreeNode_NodeSelected(objSelectedNode As System.Web.UI.WebControls.TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try
            lblErrMessage.Visible = False
            lblSuccessMessage.Visible = False
            lblErrMessage.InnerText = ""
            lblSuccessMessage.InnerText = ""

            Dim arrNodeDetails() As String
            Dim enmTreeNodeType As HighriseTreeView.enumNodeTypes
            Dim intNodeNo As Integer
            Dim strTreeID As String = ""
            ' No save or search is rebuilding the tree, so any selected node is taken as the
            ' user's choice.
            If Me.ViewState("SaveRecord") Is Nothing Then
                If Not objSelectedNode Is Nothing Then

                    arrNodeDetails = objSelectedNode.Value.Split(CType(";", Char))
                    intNodeNo = Convert.ToInt32(arrNodeDetails(1))
                    enmTreeNodeType = CType(Convert.ToInt32(arrNodeDetails(0)), HighriseTreeView.enumNodeTypes)
                    strTreeID = arrNodeDetails(2).ToString.Trim
                    hdnSelectedNodeNo.Value = intNodeNo
                    hdnNodeValuePath.Value = objSelectedNode.ValuePath
                    hdnChildCount.Value = objSelectedNode.ChildNodes.Count
                    hdnSelectedNodeTreeID.Value = strTreeID
                    hdnSelectedNodeType.Value = CType(enmTreeNodeType, Integer)

                    ' Add, print and paste are offered by default and hidden again below for a
                    ' labour leaf, so nothing can be added, printed or pasted under a leaf.
                    imgbtnAddGroup.Visible = True
                    imgbtnAddLabour.Visible = True
                    imgbtnPrint.Visible = True
                    imgbtnPasteTreeNode.Visible = True

                    ' Selecting an existing node means edit; only the root switches back to AddNew
                    ' below, because saving on the root inserts a new group under it.
                    hdnAddNewOrUpdateMode.Value = CType(enmAddNewOrUpdateMode.Update, Integer)

                    Select Case enmTreeNodeType
                        ' The root has no record of its own, so the form is cleared and the group
                        ' form opened for a new group whose parent is the root's node number.
                        Case HighriseTreeView.enumNodeTypes.ROOT
                            hdnNodeTypeToBeAddedOrUpdated.Value = CType(enmNodeTypeToBeAddedOrUpdated.Group, Integer)
                            hdnAddNewOrUpdateMode.Value = CType(enmAddNewOrUpdateMode.AddNew, Integer)
                            ClearControls(Me.Page.Controls)
                            CommonFunctions.SetLibraryMode(enmLibraryMode.New, Me.divLabourDetailsAndButtons, Me.divGroupDetailsAndButtons, Me.divGroupButtons, Me.imgbtnRemoveGroup, Me.imgbtnRemoveLabour, True)
                        Case HighriseTreeView.enumNodeTypes.GROUP
                            hdnNodeTypeToBeAddedOrUpdated.Value = CType(enmNodeTypeToBeAddedOrUpdated.Group, Integer)
                            CommonFunctions.SetLibraryMode(enmLibraryMode.Edit, Me.divLabourDetailsAndButtons, Me.divGroupDetailsAndButtons, Me.divGroupButtons, Me.imgbtnRemoveGroup, Me.imgbtnRemoveLabour, True)
                            lblGroupHead.Text = "Edit Group"
                        Case HighriseTreeView.enumNodeTypes.LABOUR
                            hdnNodeTypeToBeAddedOrUpdated.Value = CType(enmNodeTypeToBeAddedOrUpdated.Leaf, Integer)
                            ' Labour nodes open the labour form; the final False passed to
                            ' SetLibraryMode differs from the group cases, and divGroupButtons is
                            ' then forced visible.
                            CommonFunctions.SetLibraryMode(enmLibraryMode.EditFromLibraryMainPage, Me.divLabourDetailsAndButtons, Me.divGroupDetailsAndButtons, Me.divGroupButtons, Me.imgbtnRemoveGroup, Me.imgbtnRemoveLabour, False)
                            lblLabourHead.Text = "Edit Labour"
                            divGroupButtons.Visible = True
                            Me.imgbtnAddGroup.Visible = False
                            Me.imgbtnAddLabour.Visible = False
                            Me.imgbtnPrint.Visible = False
                            Me.imgbtnPasteTreeNode.Visible = False
                    End Select

                    Dim intLibNo As Integer
                    If ddlLibrary.SelectedItem.Value = "Select" Then
                        Me.ddlLibrary.SelectedItem.Value = 0
                    End If
                    intLibNo = ddlLibrary.SelectedItem.Value
                    If Not ddlLibrary.SelectedItem Is Nothing Then
                        If ddlLibrary.SelectedItem.Value <> intLibNo Then
                            intLibNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                        End If
                    End If
                    ' Loads the stored record into the form, using the library number read just
                    ' above.
                    DisplayLabourDataForNode(enmTreeNodeType, intNodeNo, intLibNo)
                End If
            Else
                ' A save or search is rebuilding the tree; only the node whose tree ID equals
                ' hdnSearchNodeTreeID is taken as selected, and every other node is ignored.
                If Not objSelectedNode Is Nothing Then

                    arrNodeDetails = objSelectedNode.Value.Split(CType(";", Char))
                    intNodeNo = Convert.ToInt32(arrNodeDetails(1))
                    enmTreeNodeType = CType(Convert.ToInt32(arrNodeDetails(0)), HighriseTreeView.enumNodeTypes)
                    strTreeID = arrNodeDetails(2).ToString.Trim
                    If arrNodeDetails(2).ToString.Trim = hdnSearchNodeTreeID.Value.ToString.Trim Then
                        hdnSelectedNodeNo.Value = intNodeNo
                        hdnNodeValuePath.Value = objSelectedNode.ValuePath
                        hdnChildCount.Value = objSelectedNode.ChildNodes.Count
                        hdnSelectedNodeTreeID.Value = strTreeID
                        hdnSelectedNodeType.Value = CType(enmTreeNodeType, Integer)

                        imgbtnAddGroup.Visible = True
                        imgbtnAddLabour.Visible = True
                        imgbtnPrint.Visible = True
                        imgbtnPasteTreeNode.Visible = True

                        hdnAddNewOrUpdateMode.Value = CType(enmAddNewOrUpdateMode.Update, Integer)

                        Select Case enmTreeNodeType
                            Case HighriseTreeView.enumNodeTypes.ROOT
                                hdnNodeTypeToBeAddedOrUpdated.Value = CType(enmNodeTypeToBeAddedOrUpdated.Group, Integer)
                                hdnAddNewOrUpdateMode.Value = CType(enmAddNewOrUpdateMode.AddNew, Integer)
                                ClearControls(Me.Page.Controls)
                                CommonFunctions.SetLibraryMode(enmLibraryMode.New, Me.divLabourDetailsAndButtons, Me.divGroupDetailsAndButtons, Me.divGroupButtons, Me.imgbtnRemoveGroup, Me.imgbtnRemoveLabour, True)
                            Case HighriseTreeView.enumNodeTypes.GROUP
                                hdnNodeTypeToBeAddedOrUpdated.Value = CType(enmNodeTypeToBeAddedOrUpdated.Group, Integer)
                                CommonFunctions.SetLibraryMode(enmLibraryMode.Edit, Me.divLabourDetailsAndButtons, Me.divGroupDetailsAndButtons, Me.divGroupButtons, Me.imgbtnRemoveGroup, Me.imgbtnRemoveLabour, True)
                                lblGroupHead.Text = "Edit Group"
                            Case HighriseTreeView.enumNodeTypes.LABOUR
                                hdnNodeTypeToBeAddedOrUpdated.Value = CType(enmNodeTypeToBeAddedOrUpdated.Leaf, Integer)
                                CommonFunctions.SetLibraryMode(enmLibraryMode.EditFromLibraryMainPage, Me.divLabourDetailsAndButtons, Me.divGroupDetailsAndButtons, Me.divGroupButtons, Me.imgbtnRemoveGroup, Me.imgbtnRemoveLabour, False)
                                lblLabourHead.Text = "Edit Labour"
                                divGroupButtons.Visible = True
                                Me.imgbtnAddGroup.Visible = False
                                Me.imgbtnAddLabour.Visible = False
                                Me.imgbtnPrint.Visible = False
                                Me.imgbtnPasteTreeNode.Visible = False
                        End Select

                        Dim intLibNo As Integer
                        If ddlLibrary.SelectedItem.Value = "Select" Then
                            Me.ddlLibrary.SelectedItem.Value = 0
                        End If
                        intLibNo = ddlLibrary.SelectedItem.Value
                        If Not ddlLibrary.SelectedItem Is Nothing Then
                            If ddlLibrary.SelectedItem.Value <> intLibNo Then
                                intLibNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                            End If
                        End If
                        DisplayLabourDataForNode(enmTreeNodeType, intNodeNo, intLibNo)
                    End If
                End If
            End If
            ' Re-runs the client-side pageLoadSearch function after every selection postback.
            ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)

        Catch ex As Exception
            Dim sb As New Text.StringBuilder
            sb.Append("User=" & Me.Session("username"))
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub
#End Region

#Region "Dropdown Events"

    ''' <summary>
    ''' Switching libraries rebuilds the tree from the top level with no node to locate, reloads the
    ''' lookup lists and hides both edit forms, so a form from the previous library cannot be saved
    ''' into the new one.
    ''' </summary>
    Protected Sub ddlLibrary_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlLibrary.SelectedIndexChanged
        Try

            ' Value 0 is the "Select" placeholder; the tree is still rebuilt for library 0, but
            ' the error banner is cleared only for a real library.
            If ddlLibrary.SelectedItem.Value = 0 Then
                PopulateTreeview(0, Nothing, 0, "-1")
            Else
                PopulateTreeview(ddlLibrary.SelectedValue, Nothing, 0, "-1")

                lblErrMessage.InnerText = ""
                lblErrMessage.Visible = False
            End If

            SetFormMode(enmLibraryOrMasterMode.Library)

            divGroupDetailsAndButtons.Visible = False
            divLabourDetailsAndButtons.Visible = False


        Catch ex As Exception
            Dim sb As New Text.StringBuilder
            sb.Append("User=" & Me.Session("username"))
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub

#End Region

#Region "Library"
    ''' <summary>
    ''' Binds the libraries available to the session's GUID and puts a "Select" placeholder first.
    ''' With nothing yet selected, a DropDownList reports index 0 as selected, so SelectedItem here
    ''' is the new placeholder and its value becomes 0, the number every handler tests for "no
    ''' library".
    ''' </summary>
    Private Sub FillLibraryDropdown()
        Dim objLibraryBL As New LibraryManagerBL
        Dim dtblLibraryList As DataTable = objLibraryBL.GetLibraryList(SessionManager.GUID)
        If dtblLibraryList.Rows.Count > 0 Then
            ddlLibrary.DataSource = dtblLibraryList
            ddlLibrary.DataTextField = dtblLibraryList.Columns("Lib_Name").ToString
            ddlLibrary.DataValueField = dtblLibraryList.Columns("Lib_No").ToString
            ddlLibrary.DataBind()
            ddlLibrary.Items.Insert(0, "Select")
            ddlLibrary.SelectedItem.Value = 0
        Else
            ddlLibrary.Items.Insert(0, "Select")
            ddlLibrary.SelectedItem.Value = 0
        End If
    End Sub

#End Region

#Region "Form Mode"
    ''' <summary>
    ''' Index -1 (empty list) and index 0 (the placeholder) both mean Master; any later index means
    ''' Library.
    ''' </summary>
    Private Function GetLibraryOrMasterMode() As enmLibraryOrMasterMode
        If ddlLibrary.SelectedIndex = -1 Or ddlLibrary.SelectedIndex = 0 Then
            Return enmLibraryOrMasterMode.Master
        Else
            Return enmLibraryOrMasterMode.Library
        End If
    End Function

    ''' <summary>
    ''' Shows or hides the category dropdowns for the mode and rebinds the lookup dropdowns for the
    ''' selected library. Result tables are read by position: 0 employment types, 1 units, 2 to 4
    ''' categories 1 to 3, 5 tax schemes; the first five use column 0 as value and column 1 as text.
    ''' </summary>
    Private Sub SetFormMode(enumFormMode As enmLibraryOrMasterMode)
        Dim objLabourLibraryBL As New LabourLibraryBL
        Dim dtLookups As New DataSet
        Dim intLibNo As Integer
        Select Case enumFormMode
            Case enmLibraryOrMasterMode.Library
                intLibNo = ddlLibrary.SelectedItem.Value
                lblCategory1.Visible = True
                lblCategory2.Visible = True
                ddlCategory1.Visible = True
                ddlCategory2.Visible = True
                lblCategory3.Visible = True
                ddlCategory3.Visible = True
            Case enmLibraryOrMasterMode.Master
                intLibNo = ddlLibrary.SelectedItem.Value
                lblCategory1.Visible = False
                lblCategory2.Visible = False
                ddlCategory1.Visible = False
                ddlCategory2.Visible = False
                lblCategory3.Visible = False
                ddlCategory3.Visible = False
        End Select
        ' Lookups are fetched only for a real library; with the placeholder the new DataSet has no
        ' tables, so the block below is skipped and every dropdown keeps the items it already had.
        If ddlLibrary.SelectedItem.Value = 0 Then
        Else
            dtLookups = objLabourLibraryBL.GetLabourLookupsDataAsperLib(intLibNo, SessionManager.GUID)
        End If
        If dtLookups.Tables.Count > 0 Then
            ddlEmploymentType.DataSource = dtLookups.Tables(0)
            ddlEmploymentType.DataValueField = dtLookups.Tables(0).Columns(0).ToString()
            ddlEmploymentType.DataTextField = dtLookups.Tables(0).Columns(1).ToString()
            ddlEmploymentType.DataBind()
            ' Each lookup list starts with a blank item of value 0; ClearControls resets dropdowns
            ' to that value, DisplayLabourDataForNode falls back to it, and the labour save
            ' rejects it for the unit.
            Dim liAll As New ListItem
            liAll.Text = ""
            liAll.Value = 0
            ddlEmploymentType.Items.Insert(0, liAll)

            ddlUnit.DataSource = dtLookups.Tables(1)
            ddlUnit.DataValueField = dtLookups.Tables(1).Columns(0).ToString()
            ddlUnit.DataTextField = dtLookups.Tables(1).Columns(1).ToString()
            ddlUnit.DataBind()
            liAll = New ListItem
            liAll.Text = ""
            liAll.Value = 0
            ddlUnit.Items.Insert(0, liAll)

            ' Category lists are bound only in Library mode, so in Master mode tables 2 to 4 are
            ' not read even if returned.
            If enumFormMode = enmLibraryOrMasterMode.Library Then
                ddlCategory1.DataSource = dtLookups.Tables(2)
                ddlCategory1.DataValueField = dtLookups.Tables(2).Columns(0).ToString()
                ddlCategory1.DataTextField = dtLookups.Tables(2).Columns(1).ToString()
                ddlCategory1.DataBind()
                liAll = New ListItem
                liAll.Text = ""
                liAll.Value = 0
                ddlCategory1.Items.Insert(0, liAll)

                ddlCategory2.DataSource = dtLookups.Tables(3)
                ddlCategory2.DataValueField = dtLookups.Tables(3).Columns(0).ToString()
                ddlCategory2.DataTextField = dtLookups.Tables(3).Columns(1).ToString()
                ddlCategory2.DataBind()
                liAll = New ListItem
                liAll.Text = ""
                liAll.Value = 0
                ddlCategory2.Items.Insert(0, liAll)

                ddlCategory3.DataSource = dtLookups.Tables(4)
                ddlCategory3.DataValueField = dtLookups.Tables(4).Columns(0).ToString()
                ddlCategory3.DataTextField = dtLookups.Tables(4).Columns(1).ToString()
                ddlCategory3.DataBind()
                liAll = New ListItem
                liAll.Text = ""
                liAll.Value = 0
                ddlCategory3.Items.Insert(0, liAll)

            End If

            ' Tax schemes are bound by named columns, unlike the positional columns used above.
            ddlTaxScheme.DataSource = dtLookups.Tables(5)
            ddlTaxScheme.DataTextField = dtLookups.Tables(5).Columns("Tax_Scheme_Name").ToString()
            ddlTaxScheme.DataValueField = dtLookups.Tables(5).Columns("Tax_Scheme_Id").ToString()
            ddlTaxScheme.DataBind()
            liAll = New ListItem
            liAll.Text = ""
            liAll.Value = 0
            ddlTaxScheme.Items.Insert(0, liAll)

        End If
    End Sub

#End Region

#Region "TreeView"

    ''' <summary>
    ''' Fetches the nodes below intParentNodeNo in the given library and hands them to the tree
    ''' control with the group and labour icons. Callers pass no parent node and number 0 to rebuild
    ''' the whole tree, or the expanded node and its number to fill in its children; "-1" is passed
    ''' when no node is to be located. The library number also becomes the search popup's context
    ''' key.
    ''' </summary>
    Private Sub PopulateTreeview(intLibraryNo As Integer, Optional objParentNode As System.Web.UI.WebControls.TreeNode = Nothing, Optional intParentNodeNo As Integer = 0, Optional strSearchNodeTreeID As String = "-1")
        Dim lstLabour As List(Of HighriseEntityFramework.Labour) = Nothing
        SearchLabourPopUp.AutoExtenderContextKey = intLibraryNo
        lstLabour = objLabourLibraryBL.GetLabourNodeList(SessionManager.GUID, intLibraryNo, intParentNodeNo)
        tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.LabourLibrary,
                                            lstLabour, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString.Trim)

    End Sub
#End Region

#Region "Common Code"
    ''' <summary>
    ''' First-request setup; the library list must be filled before SetFormMode, which reads
    ''' ddlLibrary.SelectedItem, and with the placeholder selected SetFormMode fetches no lookups.
    ''' </summary>
    Private Sub SetDefaultValuesForPageControls()

        FillLibraryDropdown()

        SetFormMode(enmLibraryOrMasterMode.Library)

        ' Selected node 0 with Group and AddNew means an immediate save would add a top-level
        ' group.
        Me.hdnSelectedNodeNo.Value = 0
        Me.hdnNodeTypeToBeAddedOrUpdated.Value = CType(enmNodeTypeToBeAddedOrUpdated.Group, Integer)
        Me.hdnAddNewOrUpdateMode.Value = CType(enmAddNewOrUpdateMode.AddNew, Integer)

        ClearControls(Me.Page.Controls)

    End Sub

    ''' <summary>
    ''' Walks the whole control tree recursively, emptying every TextBox and setting every
    ''' DropDownList except ddlLibrary to value 0. Setting SelectedValue to a value not in a
    ''' non-empty list throws, so each such dropdown needs the blank value-0 item that SetFormMode
    ''' inserts. Controls without an ID are not reset, but their children are still visited.
    ''' </summary>
    Private Sub ClearControls(pageControls As ControlCollection)
        Dim txtControl As TextBox
        Dim ddlControl As DropDownList

        For Each ctl As System.Web.UI.Control In pageControls
            If Not ctl.ID Is Nothing Then
                If TypeOf (ctl.FindControl(ctl.ID)) Is TextBox Then
                    txtControl = CType(ctl.FindControl(ctl.ID), TextBox)
                    txtControl.Text = ""
                End If


                If TypeOf (ctl.FindControl(ctl.ID)) Is DropDownList Then
                    ddlControl = CType(ctl.FindControl(ctl.ID), DropDownList)
                    ' The library choice is kept so clearing the form never changes which library
                    ' the tree shows.
                    If Not "ddlLibrary".Equals(ddlControl.ID) Then
                        ddlControl.SelectedValue = 0
                    End If

                End If
            End If
            If ctl.HasControls Then
                ClearControls(ctl.Controls)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Clears the form first so values from the previously selected node cannot remain, then reads
    ''' the node's details row. A group fills only its name; a labour fills name, rates, tax values,
    ''' quantity and every lookup dropdown. A root or an empty result leaves the form cleared.
    ''' </summary>
    Private Sub DisplayLabourDataForNode(enmTreeNodeType As HighriseTreeView.enumNodeTypes, intNodeNo As Integer, intLibraryNo As Integer)
        Dim drLabourDetails As DataRow
        ClearControls(Me.Page.Controls)

        Dim dtQualType As DataTable = objLabourLibraryBL.GetLabourDetails(intNodeNo, intLibraryNo)

        If Not dtQualType Is Nothing Then
            If dtQualType.Rows.Count > 0 Then
                Select Case enmTreeNodeType
                    Case HighriseTreeView.enumNodeTypes.GROUP
                        Me.txtGroupName.Text = dtQualType.Rows(0)("Labour_name").ToString.Trim()

                    Case HighriseTreeView.enumNodeTypes.LABOUR
                        drLabourDetails = dtQualType.Rows(0)

                        Me.txtLabourName.Text = drLabourDetails("Labour_name").ToString.Trim()
                        ' Amounts are formatted with two decimals, so a stored rate of 12.5 shows
                        ' as "12.50" and 0.456 as "0.46".
                        Me.txtLabourRate.Text = Format(drLabourDetails("LabourRate_Basic"), "#0.00")
                        ' Each stored id is selected only if the dropdown contains it; an id of 7
                        ' missing from the tax list selects the blank value-0 item instead. The
                        ' ids must be numeric text, or Convert.ToInt32 throws into the caller's
                        ' Catch.
                        If Not ddlTaxScheme.Items.FindByValue(Convert.ToInt32(drLabourDetails("Tax_Scheme_Id").ToString.Trim())) Is Nothing Then
                            ddlTaxScheme.SelectedValue = Convert.ToInt32(drLabourDetails("Tax_Scheme_Id").ToString.Trim())
                        Else
                            ddlTaxScheme.SelectedValue = 0
                        End If
                        lblTaxAmount.Text = Format(drLabourDetails("Tax_Amt"), "#0.00")
                        lblPriceIncludingtax.Text = Format(drLabourDetails("Labour_Rate"), "#0.00")
                        ' The hidden copies receive the same figures as the labels because the
                        ' save methods read the hidden fields.
                        hdfTaxAmount.Value = Format(drLabourDetails("Tax_Amt"), "#0.00")
                        hdfPriceIncludingtax.Value = Format(drLabourDetails("Labour_Rate"), "#0.00")
                        Me.txtEOQ.Text = Format(drLabourDetails("Minimum_Work_Qty"), "#0.00")
                        If Not ddlEmploymentType.Items.FindByValue(Convert.ToInt32(drLabourDetails("Type_of_Emp").ToString.Trim())) Is Nothing Then
                            ddlEmploymentType.SelectedValue = Convert.ToInt32(drLabourDetails("Type_of_Emp").ToString.Trim())
                        Else
                            ddlEmploymentType.SelectedValue = 0
                        End If
                        If Not Me.ddlUnit.Items.FindByValue(Convert.ToInt32(drLabourDetails("Unit_No").ToString.Trim())) Is Nothing Then
                            Me.ddlUnit.SelectedValue = Convert.ToInt32(drLabourDetails("Unit_No").ToString.Trim())
                        Else
                            Me.ddlUnit.SelectedValue = 0
                        End If
                        If Not ddlCategory1.Items.FindByValue(Convert.ToInt32(drLabourDetails("LCat1").ToString.Trim())) Is Nothing Then
                            Me.ddlCategory1.SelectedValue = Convert.ToInt32(drLabourDetails("LCat1").ToString.Trim())
                        Else
                            Me.ddlCategory1.SelectedValue = 0
                        End If
                        If Not ddlCategory2.Items.FindByValue(Convert.ToInt32(drLabourDetails("LCat2").ToString.Trim())) Is Nothing Then
                            Me.ddlCategory2.SelectedValue = Convert.ToInt32(drLabourDetails("LCat2").ToString.Trim())
                        Else
                            Me.ddlCategory2.SelectedValue = 0
                        End If
                        If Not ddlCategory3.Items.FindByValue(Convert.ToInt32(drLabourDetails("LCat3").ToString.Trim())) Is Nothing Then
                            Me.ddlCategory3.SelectedValue = Convert.ToInt32(drLabourDetails("LCat3").ToString.Trim())
                        Else
                            Me.ddlCategory3.SelectedValue = 0
                        End If

                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the message produced by Services.ErrorHandlingService in the error banner; if
    ''' producing that message fails, the raw exception text is written straight into the response.
    ''' </summary>
    Private Sub ExceptionHandler(ex As Exception, Optional strAdditionalInfo As String = "")
        Try
            lblErrMessage.Visible = True
            lblErrMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exp As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + exp.ToString())
        End Try

    End Sub


#End Region

#Region "Group: Add/ Update / Delete"
    ''' <summary>
    ''' Opens an empty group form for a new group. The parent will be whatever node
    ''' hdnSelectedNodeNo holds when Save is pressed, and the tax labels and hidden fields are
    ''' zeroed so the form starts from 0.
    ''' </summary>
    Protected Sub imgbtnAddGroup_Click(sender As Object, e As EventArgs) Handles imgbtnAddGroup.Click
        Try
            If ddlLibrary.SelectedItem.Value = 0 Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please Select Library"
            Else
                lblSuccessMessage.Visible = False
                lblErrMessage.Visible = False
                lblSuccessMessage.InnerText = ""
                lblErrMessage.InnerText = ""

                lblGroupHead.Text = "Add Group"

                Me.hdnNodeTypeToBeAddedOrUpdated.Value = CType(enmNodeTypeToBeAddedOrUpdated.Group, Integer)
                Me.hdnAddNewOrUpdateMode.Value = CType(enmAddNewOrUpdateMode.AddNew, Integer)
                ClearControls(Me.Page.Controls)
                lblTaxAmount.Text = 0
                lblPriceIncludingtax.Text = 0
                hdfTaxAmount.Value = 0
                hdfPriceIncludingtax.Value = 0
                CommonFunctions.SetLibraryMode(enmLibraryMode.New, Me.divLabourDetailsAndButtons, Me.divGroupDetailsAndButtons, Me.divGroupButtons, Me.imgbtnRemoveGroup, Me.imgbtnRemoveLabour, True)
            End If

        Catch ex As Exception
            Dim sb As New Text.StringBuilder
            sb.Append("User=" & Me.Session("username"))
            ExceptionHandler(ex, sb.ToString)
        End Try

    End Sub

    Protected Sub imgBtnSaveGroup_Click(sender As Object, e As EventArgs) Handles imgbtnSaveGroup.Click
        Dim intLibNo As Integer
        Dim dictGroupAddResult As Dictionary(Of String, Object)
        Dim intNewNodeNo As Integer
        Dim strNewTreeID As String

        Try
            lblSuccessMessage.Visible = False
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""
            lblSuccessMessage.InnerText = ""

            intLibNo = ddlLibrary.SelectedItem.Value
            If Not ddlLibrary.SelectedItem Is Nothing Then
                If ddlLibrary.SelectedItem.Value <> intLibNo Then
                    intLibNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If
            ' VB converts the hidden field's text to a number for this comparison, so "0" means
            ' AddNew.
            If hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew Then

                dictGroupAddResult = AddNewGroupOrLabour(hdnNodeTypeToBeAddedOrUpdated.Value)
                ' Nothing comes back when no node is selected or the name already exists; the
                ' error text set inside AddNewGroupOrLabour is then left showing.
                If Not dictGroupAddResult Is Nothing Then
                    intNewNodeNo = Convert.ToInt32(dictGroupAddResult("@Labour_No"))
                    strNewTreeID = dictGroupAddResult("@Tree_ID").ToString.Trim
                    If UpdateGroupOrLabour(hdnNodeTypeToBeAddedOrUpdated.Value, intNewNodeNo) = True Then
                        ' The new group becomes the selected node, so a following add goes beneath
                        ' it.
                        hdnSelectedNodeNo.Value = intNewNodeNo
                        hdnSearchNodeTreeID.Value = strNewTreeID.ToString.Trim
                        ' While this flag is set during the rebuild, the selection handler acts
                        ' only on the node carrying the new tree ID; it is cleared straight after
                        ' so later clicks are handled normally.
                        Me.ViewState("SaveRecord") = "SaveRecord"
                        PopulateTreeview(intLibNo, Nothing, 0, hdnSearchNodeTreeID.Value.ToString.Trim)
                        Me.ViewState("SaveRecord") = Nothing
                        ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
                        lblSuccessMessage.Visible = True
                        lblErrMessage.Visible = False
                        lblSuccessMessage.InnerText = "Record saved successfully!"
                        lblErrMessage.InnerText = ""
                    Else
                        lblSuccessMessage.Visible = False
                        lblErrMessage.Visible = True
                        lblSuccessMessage.InnerText = ""
                        lblErrMessage.InnerText = "There was an error while saving the record."
                    End If
                End If
            Else
                If (UpdateGroupOrLabour(hdnNodeTypeToBeAddedOrUpdated.Value)) Then
                    ' After an update the whole tree is rebuilt from the top level, so the
                    ' remembered value path is needed to reopen the edited branch.
                    PopulateTreeview(intLibNo, Nothing, 0, "-1")
                    If hdnNodeValuePath.Value IsNot Nothing Then
                        tvw.ExpandTreeviewUptoValuePath(hdnNodeValuePath.Value.ToString.Trim)
                    End If
                    lblSuccessMessage.Visible = True
                    lblErrMessage.Visible = False
                    lblSuccessMessage.InnerText = "Record modified successfully!"
                    lblErrMessage.InnerText = ""
                Else
                    lblSuccessMessage.Visible = False
                    lblErrMessage.Visible = True
                    lblSuccessMessage.InnerText = ""
                    lblErrMessage.InnerText = "There was an error while saving the record."
                End If
            End If

        Catch ex As Exception
            Dim sb As New Text.StringBuilder
            sb.Append("User=" & Me.Session("username"))
            ExceptionHandler(ex, sb.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the labour form the same way as the group save, with an extra check that a unit is
    ''' chosen; unlike the group save, the new node does not become hdnSelectedNodeNo.
    ''' </summary>
    Protected Sub imgbtnSaveLabour_Click(sender As Object, e As EventArgs) Handles imgbtnSaveLabour.Click
        Dim intLibNo As Integer
        Dim dictGroupAddResult As Dictionary(Of String, Object)
        Dim intNewNodeNo As Integer
        Dim strNewTreeID As String
        Try
            lblSuccessMessage.Visible = False
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""
            lblSuccessMessage.InnerText = ""

            If ddlLibrary.SelectedItem.Value = "Select" Then
                Me.ddlLibrary.SelectedItem.Value = 0
            End If
            ' intLibNo starts at 0, so the comparison below loads the library number whenever a
            ' real library is selected and leaves 0 for the placeholder.
            intLibNo = intLibNo
            If Not ddlLibrary.SelectedItem Is Nothing Then
                If ddlLibrary.SelectedItem.Value <> intLibNo Then
                    intLibNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If

            ' An empty unit list or the blank value-0 item stops the save. Label text changed in
            ' the browser does not post back, so the tax labels are refilled from their hidden
            ' copies before returning.
            If Me.ddlUnit.Items.Count > 0 Then
                If ddlUnit.SelectedValue = 0 Then
                    lblErrMessage.Visible = True
                    lblErrMessage.InnerText = "Please Select Unit"
                    ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
                    lblTaxAmount.Text = hdfTaxAmount.Value
                    lblPriceIncludingtax.Text = hdfPriceIncludingtax.Value
                    Return
                End If
            Else
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please Select Unit"
                ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
                lblTaxAmount.Text = hdfTaxAmount.Value
                lblPriceIncludingtax.Text = hdfPriceIncludingtax.Value
                Return
            End If

            If hdnAddNewOrUpdateMode.Value = enmAddNewOrUpdateMode.AddNew Then
                dictGroupAddResult = AddNewGroupOrLabour(hdnNodeTypeToBeAddedOrUpdated.Value)
                If Not dictGroupAddResult Is Nothing Then
                    intNewNodeNo = Convert.ToInt32(dictGroupAddResult("@Labour_No"))
                    strNewTreeID = dictGroupAddResult("@Tree_ID").ToString.Trim
                    If UpdateGroupOrLabour(hdnNodeTypeToBeAddedOrUpdated.Value, intNewNodeNo) = True Then
                        hdnSearchNodeTreeID.Value = strNewTreeID.ToString.Trim
                        Me.ViewState("SaveRecord") = "SaveRecord"
                        PopulateTreeview(intLibNo, Nothing, 0, hdnSearchNodeTreeID.Value.ToString.Trim)
                        Me.ViewState("SaveRecord") = Nothing
                        ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)

                        lblSuccessMessage.Visible = True
                        lblErrMessage.Visible = False
                        lblSuccessMessage.InnerText = "Record saved successfully!"
                        lblErrMessage.InnerText = ""
                    Else
                        lblSuccessMessage.Visible = False
                        lblErrMessage.Visible = True
                        lblSuccessMessage.InnerText = ""
                        lblErrMessage.InnerText = "There was an error while saving the record."
                    End If
                End If
            Else
                If (UpdateGroupOrLabour(hdnNodeTypeToBeAddedOrUpdated.Value)) Then
                    PopulateTreeview(intLibNo, Nothing, 0, "-1")
                    If hdnNodeValuePath.Value IsNot Nothing Then
                        tvw.ExpandTreeviewUptoValuePath(hdnNodeValuePath.Value.ToString.Trim)
                    End If
                    lblSuccessMessage.Visible = True
                    lblErrMessage.Visible = False
                    lblSuccessMessage.InnerText = "Record modified successfully!"
                    lblErrMessage.InnerText = ""
                Else
                    lblSuccessMessage.Visible = False
                    lblErrMessage.Visible = True
                    lblSuccessMessage.InnerText = ""
                    lblErrMessage.InnerText = "There was an error while saving the record."
                End If
            End If
        Catch ex As Exception
            Dim sb As New Text.StringBuilder
            sb.Append("User=" & Me.Session("username"))
            ExceptionHandler(ex, sb.ToString)
            ' The client function is re-run on failure as well, so the page's client-side state is
            ' restored whatever happened.
            ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)

        End Try

    End Sub

    ''' <summary>
    ''' Opens an empty labour form as a Leaf add under the currently selected node; SetLibraryMode
    ''' is called with Insert here, where Add Group uses New.
    ''' </summary>
    Protected Sub imgbtnAddLabour_Click(sender As Object, e As EventArgs) Handles imgbtnAddLabour.Click
        Try
            If ddlLibrary.SelectedItem.Value = 0 Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please Select Library"
            Else
                lblSuccessMessage.Visible = False
                lblErrMessage.Visible = False
                lblSuccessMessage.InnerText = ""
                lblErrMessage.InnerText = ""

                lblLabourHead.Text = "Add Labour"

                Me.hdnNodeTypeToBeAddedOrUpdated.Value = CType(enmNodeTypeToBeAddedOrUpdated.Leaf, Integer)
                Me.hdnAddNewOrUpdateMode.Value = CType(enmAddNewOrUpdateMode.AddNew, Integer)
                ClearControls(Me.Page.Controls)
                lblTaxAmount.Text = 0
                lblPriceIncludingtax.Text = 0
                hdfTaxAmount.Value = 0
                hdfPriceIncludingtax.Value = 0
                CommonFunctions.SetLibraryMode(enmLibraryMode.Insert, Me.divLabourDetailsAndButtons, Me.divGroupDetailsAndButtons, Me.divGroupButtons, Me.imgbtnRemoveGroup, Me.imgbtnRemoveLabour, True)
            End If


        Catch ex As Exception
            Dim sb As New Text.StringBuilder
            sb.Append("User=" & Me.Session("username"))
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected group, which requires a selected tree ID other than "" or "0". On
    ''' success the tree is rebuilt and reopened at the parent, the name box is emptied and the
    ''' selected node goes back to 0, the parent number PopulateTreeview uses for the top level.
    ''' </summary>
    Protected Sub imgbtnRemoveGroup_Click(sender As Object, e As EventArgs) Handles imgbtnRemoveGroup.Click
        Dim intLibNo As Integer
        Dim strNodeValuePath As String
        Dim strNewValuePath As String

        Try
            lblSuccessMessage.Visible = False
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""
            lblSuccessMessage.InnerText = ""

            If hdnSelectedNodeTreeID.Value = "" Or hdnSelectedNodeTreeID.Value = "0" Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please select a node."
                Exit Sub
            End If

            If Me.ddlLibrary.SelectedItem.Value = "Select" Then
                Me.ddlLibrary.SelectedItem.Value = 0
            End If
            intLibNo = Me.ddlLibrary.SelectedItem.Value
            If Not ddlLibrary.SelectedItem Is Nothing Then
                If ddlLibrary.SelectedItem.Value <> intLibNo Then
                    intLibNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If
            If (RemoveGroupOrLabour(hdnNodeTypeToBeAddedOrUpdated.Value) = True) Then

                PopulateTreeview(intLibNo, Nothing, 0, "-1")
                strNewValuePath = ""
                If Not hdnNodeValuePath.Value Is Nothing Then
                    strNodeValuePath = hdnNodeValuePath.Value.ToString.Trim
                    ' Drops the last path segment to reach the parent, so "a/b/c" becomes "a/b"; a
                    ' path with no "/" after its first character becomes "", which reopens
                    ' nothing.
                    If strNodeValuePath.IndexOf("/") > 0 Then
                        strNewValuePath = strNodeValuePath.Substring(0, strNodeValuePath.LastIndexOf("/"c))
                    End If
                    tvw.ExpandTreeviewUptoValuePath(strNewValuePath)
                End If
                lblSuccessMessage.Visible = True
                lblErrMessage.Visible = False
                lblSuccessMessage.InnerText = "Record deleted successfully!"
                lblErrMessage.InnerText = ""
                Me.txtGroupName.Text = ""
                hdnSelectedNodeNo.Value = 0
            Else
                'Allow controls to retain values, INCASE the group contains child nodes and the user intends to remove all child nodes first and then delete the group itself.
            End If

        Catch ex As Exception
            Dim sb As New Text.StringBuilder
            sb.Append("User=" & Me.Session("username"))
            ExceptionHandler(ex, sb.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected labour, which requires a selected node number other than "" or "0";
    ''' unlike group removal, the form fields and hdnSelectedNodeNo keep their values after success.
    ''' </summary>
    Protected Sub imgbtnRemoveLabour_Click(sender As Object, e As EventArgs) Handles imgbtnRemoveLabour.Click
        Dim intLibNo As Integer
        Dim strNodeValuePath As String
        Dim strNewValuePath As String

        Try
            lblSuccessMessage.Visible = False
            lblErrMessage.Visible = False
            lblErrMessage.InnerText = ""
            lblSuccessMessage.InnerText = ""

            If hdnSelectedNodeNo.Value = "" Or hdnSelectedNodeNo.Value = "0" Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please select a node."
                Exit Sub
            End If
            If Me.ddlLibrary.SelectedItem.Value = "Select" Then
                Me.ddlLibrary.SelectedItem.Value = 0
            End If
            intLibNo = Me.ddlLibrary.SelectedItem.Value
            If Not ddlLibrary.SelectedItem Is Nothing Then
                If ddlLibrary.SelectedItem.Value <> intLibNo Then
                    intLibNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If
            If (RemoveGroupOrLabour(hdnNodeTypeToBeAddedOrUpdated.Value) = True) Then

                PopulateTreeview(intLibNo, Nothing, 0, "-1")
                strNewValuePath = ""
                If Not hdnNodeValuePath.Value Is Nothing Then
                    strNodeValuePath = hdnNodeValuePath.Value.ToString.Trim
                    ' Same parent-path trimming as group removal: "a/b/c" becomes "a/b", and a
                    ' path with no "/" after its first character becomes "".
                    If strNodeValuePath.IndexOf("/") > 0 Then
                        strNewValuePath = strNodeValuePath.Substring(0, strNodeValuePath.LastIndexOf("/"c))
                    End If
                    tvw.ExpandTreeviewUptoValuePath(strNewValuePath)
                End If
                lblSuccessMessage.Visible = True
                lblErrMessage.Visible = False
                lblSuccessMessage.InnerText = "Record deleted successfully!"
                lblErrMessage.InnerText = ""
            Else
                'Allow controls to retain values, INCASE the group contains child nodes and the user intends to remove all child nodes first and then delete the group itself.
            End If


        Catch ex As Exception
            Dim sb As New Text.StringBuilder
            sb.Append("User=" & Me.Session("username"))
            ExceptionHandler(ex, sb.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts a new node under the selected node and returns the business layer's result
    ''' dictionary, or Nothing when no node is selected or the name already exists in the library.
    ''' Only name, parent, child flag, library and tax fields carry real values; the other fields
    ''' are zeros or "", and the save handlers write the full details afterwards through
    ''' UpdateGroupOrLabour.
    ''' </summary>
    Private Function AddNewGroupOrLabour(enumNodeTypeToBeAdded As enmNodeTypeToBeAddedOrUpdated) As Dictionary(Of String, Object)
        Dim intParentNodeNo As Integer
        Dim intLibraryNo As Integer
        Dim intExpand As Integer
        Dim objLabour As HighriseEntityFramework.Labour
        Dim strNodeName As String = ""

        If hdnSelectedNodeNo.Value.ToString.Trim = "" Then
            lblErrMessage.Visible = True
            lblErrMessage.InnerText = "Please select a node."
            Return Nothing
        End If
        strNodeName = ""
        intExpand = 0
        If Me.ddlLibrary.SelectedItem.Value = "Select" Then
            Me.ddlLibrary.SelectedItem.Value = 0
        End If
        intLibraryNo = ddlLibrary.SelectedItem.Value
        If Not ddlLibrary.SelectedItem Is Nothing Then
            If ddlLibrary.SelectedItem.Value <> intLibraryNo Then
                intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If

        ' Groups get 1 in LabourChildNo and labour leaves 0, and the name comes from the text box
        ' of the matching form.
        Select Case enumNodeTypeToBeAdded
            Case enmNodeTypeToBeAddedOrUpdated.Group
                intExpand = 1
                strNodeName = txtGroupName.Text.Trim()
            Case enmNodeTypeToBeAddedOrUpdated.Leaf
                strNodeName = txtLabourName.Text.Trim
                intExpand = 0
        End Select
        ' The duplicate check covers the whole library by name, so a group and a labour item
        ' cannot share a name.
        If objLabourLibraryBL.LabourAlreadyExists(SessionManager.GUID, strNodeName, intLibraryNo) = True Then
            lblErrMessage.Visible = True
            lblErrMessage.InnerText = "Name already exists."
            Return Nothing
        End If

        ' The selected node becomes the parent; non-numeric text here throws into the calling
        ' handler's Catch.
        intParentNodeNo = Convert.ToInt32(hdnSelectedNodeNo.Value.ToString.Trim)
        objLabour = New HighriseEntityFramework.Labour()

        objLabour.LabourName = strNodeName
        objLabour.LabourTypeNo = intParentNodeNo
        objLabour.LabourChildNo = intExpand
        objLabour.MinimumWorkQuantity = 0
        objLabour.TypeOfEmp = 0
        objLabour.LibraryNo = intLibraryNo
        objLabour.LabourRate = 0
        objLabour.UnitNo = 0
        objLabour.MasterNo = 0
        objLabour.LabourNo = 0
        objLabour.TreeID = ""
        ' Val reads the leading number and ignores the rest, so "12.5 " gives 12.5, "1,200" gives
        ' 1 and "abc" gives 0.
        objLabour.LabourRate_Basic = Val(txtLabourRate.Text.Trim)
        objLabour.Tax_Scheme_Id = ddlTaxScheme.SelectedItem.Value
        objLabour.Tax_Amt = Val(Me.hdfTaxAmount.Value)
        Return objLabourLibraryBL.AddNewLabourAndDetails(objLabour, Me.Session("username"))

    End Function

    ''' <summary>
    ''' Writes the whole form onto one labour record and returns the business layer's success flag.
    ''' intLabourNo is the record just inserted by an add; 0 means update the selected node instead.
    ''' The group or labour name is chosen by node type, while every other field is read from the
    ''' labour form whichever type is saved.
    ''' </summary>
    Private Function UpdateGroupOrLabour(enumNodeTypeToBeAdded As enmNodeTypeToBeAddedOrUpdated, Optional intLabourNo As Integer = 0) As Boolean
        Dim strLabourName As String = ""
        Dim UpdateResults As Boolean = False
        Dim objLabour As HighriseEntityFramework.Labour
        Dim intLibraryNo As Integer
        Dim intLNo As Integer

        strLabourName = ""
        UpdateResults = False

        Select Case enumNodeTypeToBeAdded
            Case enmNodeTypeToBeAddedOrUpdated.Group
                strLabourName = txtGroupName.Text.Trim()
            Case enmNodeTypeToBeAddedOrUpdated.Leaf
                strLabourName = txtLabourName.Text.Trim
        End Select

        ' Checked after the name is read but before anything is sent; an empty selection returns
        ' False with an error banner.
        If hdnSelectedNodeNo.Value.ToString.Trim = "" Then
            lblErrMessage.Visible = True
            lblErrMessage.InnerText = "Please select a node."
            Return UpdateResults
        End If

        If Me.ddlLibrary.SelectedItem.Value = "Select" Then
            Me.ddlLibrary.SelectedItem.Value = 0
        End If
        intLibraryNo = ddlLibrary.SelectedItem.Value
        If Not ddlLibrary.SelectedItem Is Nothing Then
            If ddlLibrary.SelectedItem.Value <> intLibraryNo Then
                intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If

        If intLabourNo <> 0 Then
            intLNo = intLabourNo
        Else
            intLNo = Convert.ToInt32(hdnSelectedNodeNo.Value.ToString.Trim)
        End If
        objLabour = New HighriseEntityFramework.Labour()

        objLabour.LibraryNo = intLibraryNo
        objLabour.LabourNo = intLNo
        objLabour.LabourName = strLabourName
        ' IIf evaluates both branches and returns Object, which VB converts to each property's
        ' type; an empty quantity box gives 0, and "2.5" is converted to that type.
        objLabour.MinimumWorkQuantity = IIf(Me.txtEOQ.Text.Trim = "", 0, Me.txtEOQ.Text.Trim)
        ' The stored labour rate is the tax-inclusive price from the hidden field, while
        ' LabourRate_Basic below is the pre-tax rate typed into the text box.
        objLabour.LabourRate = IIf(Me.hdfPriceIncludingtax.Value = "", 0, Me.hdfPriceIncludingtax.Value)
        objLabour.UnitNo = IIf(Me.ddlUnit Is Nothing, 0, Me.ddlUnit.SelectedValue)
        objLabour.TypeOfEmp = IIf(Me.ddlEmploymentType Is Nothing, 0, Me.ddlEmploymentType.SelectedValue)
        objLabour.LabourCategory1 = IIf(Me.ddlCategory1.SelectedValue.ToString.Trim = "", 0, Me.ddlCategory1.SelectedValue)
        objLabour.LabourCategory2 = IIf(Me.ddlCategory2.SelectedValue.ToString.Trim = "", 0, Me.ddlCategory2.SelectedValue)
        objLabour.LabourCategory3 = IIf(Me.ddlCategory3.SelectedValue.ToString.Trim = "", 0, Me.ddlCategory3.SelectedValue)

        objLabour.LabourRate_Basic = Val(txtLabourRate.Text.Trim)
        objLabour.Tax_Scheme_Id = ddlTaxScheme.SelectedItem.Value
        objLabour.Tax_Amt = Val(Me.hdfTaxAmount.Value)
        UpdateResults = objLabourLibraryBL.UpdateLabourDetails(objLabour, CType(Me.Session("username"), String))
        Return UpdateResults

    End Function

    ''' <summary>
    ''' Deletes the selected node after a type-specific check: a group only when
    ''' AllowLabourGroupDelete accepts its tree ID, a labour only when AllowLabourDelete accepts its
    ''' number for the user. Every refusal sets its own banner and returns False, so callers only
    ''' need to act on True.
    ''' </summary>
    Private Function RemoveGroupOrLabour(enumNodeTypeToBeAdded As enmNodeTypeToBeAddedOrUpdated) As Boolean
        Dim intLabourNodeNo As Integer = 0
        Dim blnDeleteResults As Boolean = False
        Dim objLabour As New HighriseEntityFramework.Labour

        blnDeleteResults = False
        If hdnSelectedNodeNo.Value.ToString.Trim = "" Or hdnSelectedNodeNo.Value.ToString.Trim = "0" Then
            lblErrMessage.Visible = True
            lblErrMessage.InnerText = "Please select a node."
            Return blnDeleteResults
        End If

        Select Case enumNodeTypeToBeAdded
            Case enmNodeTypeToBeAddedOrUpdated.Group
                ' An accepted check falls through to the shared delete below.
                If objLabourLibraryBL.AllowLabourGroupDelete(hdnSelectedNodeTreeID.Value.ToString.Trim) = True Then
                Else
                    lblErrMessage.Visible = True
                    lblErrMessage.InnerText = "There are groups or labours below this group. Cannot delete."
                    Return False
                End If
            Case enmNodeTypeToBeAddedOrUpdated.Leaf
                If objLabourLibraryBL.AllowLabourDelete(Convert.ToInt32(hdnSelectedNodeNo.Value.ToString.Trim), CType(Me.Session("username"), String)) = True Then
                Else
                    lblErrMessage.Visible = True
                    lblErrMessage.InnerText = "This labour is being used elsewhere. Cannot delete."
                    Return False
                End If
        End Select

        ' Both groups and labours are deleted by node number, though the group check above uses
        ' the tree ID.
        intLabourNodeNo = Convert.ToInt32(hdnSelectedNodeNo.Value.ToString.Trim)

        If objLabourLibraryBL.DeleteLabour(intLabourNodeNo, CType(Me.Session("username"), String)) = True Then
            blnDeleteResults = True
        Else
            lblErrMessage.Visible = True
            lblErrMessage.InnerText = "There was an error while deleting the record."
            blnDeleteResults = False
        End If
        Return blnDeleteResults

    End Function

#End Region

#Region "Print"
    ''' <summary>
    ''' Opens the library report in a new browser window for the selected node or, with no node
    ''' selected, for the whole library.
    ''' </summary>
    Protected Sub imgbtnPrint_Click(sender As Object, e As EventArgs) Handles imgbtnPrint.Click
        If Me.ddlLibrary.SelectedItem.Value = 0 Then
            lblErrMessage.Visible = True
            lblErrMessage.InnerText = "Please Select Library"
            Exit Sub
        End If

        Dim objURLMessage As New URLMessage
        Dim strEncData As String
        Dim objDictionary As New Dictionary(Of String, Object)
        Dim strReportPath As String
        Dim strTreeID As String

        Dim javaScript As String
        strTreeID = ""
        If Me.ddlLibrary.SelectedItem.Value = 0 Then
            Exit Sub
        Else
            ' With no selected node the report tree ID is the library number followed by a dot, so
            ' library 5 gives "5.".
            If hdnSelectedNodeTreeID.Value = "" Or hdnSelectedNodeTreeID.Value = "0" Then
                strTreeID = Me.ddlLibrary.SelectedItem.Value & "."
            Else
                strTreeID = hdnSelectedNodeTreeID.Value.ToString.Trim
            End If
        End If

        strReportPath = "LabourLibrary"
        ' When this setting is True the parameters are encrypted by URLMessage and appended to the
        ' configured reporting address; a missing setting reads as False and the local ViewReport
        ' page is used with URL-encoded parameters.
        If Convert.ToBoolean(ConfigurationManager.AppSettings("IsExeceedReportLimit")) Then
            strEncData = objURLMessage.Encrypt("GUID=" & SessionManager.GUID & "&Lib_No=" & Me.ddlLibrary.SelectedItem.Value & "&FileName=" & strReportPath & "&Tree_Id=" & strTreeID)
            Dim strURL As String = ConfigurationManager.AppSettings("ReportingUrl").ToString()
            Dim strDomain As String = strURL & strEncData
            ' JavaScriptStringEncode escapes the address so it can sit inside the single-quoted
            ' string passed to window.open.
            javaScript = "<script language ='javascript' type ='text/javascript'>window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(strDomain) & "', '_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>"
        Else
            Dim strViewReportUrl As String = "../ReportPages/ViewReport.aspx?Lib_No=" & System.Web.HttpUtility.UrlEncode(Me.ddlLibrary.SelectedItem.Value) & "&FileName=" & strReportPath & "&Tree_Id=" & System.Web.HttpUtility.UrlEncode(strTreeID)
            javaScript = "<script language ='javascript' type ='text/javascript'>window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(strViewReportUrl) & "','_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>"
        End If
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "r", javaScript)
    End Sub


#End Region

#Region "Cut-Paste"


    ''' <summary>
    ''' Only records which node and library were cut; nothing moves until Paste is pressed.
    ''' </summary>
    Protected Sub imgbtnCutTreeNode_Click(sender As Object, e As EventArgs) Handles imgbtnCutTreeNode.Click
        Try
            If hdnSelectedNodeTreeID.Value = "" Or hdnSelectedNodeTreeID.Value = "0" Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please select a node to 'Cut'."
                Exit Sub
            End If

            hdnCutNodeTreeID.Value = hdnSelectedNodeTreeID.Value
            hdnLibraryNoForCutNode.Value = ddlLibrary.SelectedValue
        Catch ex As Exception
            Dim sb As New Text.StringBuilder
            sb.Append("User=" & Me.Session("username"))
            ExceptionHandler(ex, sb.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the cut node under the selected node once all checks pass, in order: something was
    ''' cut, both nodes are in the same library, a destination is selected, the destination is a
    ''' group or the root, and it is not the cut node itself. Each failure shows its message and
    ''' re-runs the client function.
    ''' </summary>
    Protected Sub imgbtnPasteTreeNode_Click(sender As Object, e As EventArgs) Handles imgbtnPasteTreeNode.Click
        Try
            If Me.hdnCutNodeTreeID.Value = "" Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please select a node to 'Cut'."
                ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
                Exit Sub
            End If

            If Me.hdnLibraryNoForCutNode.Value.ToString.Trim = "" Or ddlLibrary.SelectedValue <> Me.hdnLibraryNoForCutNode.Value Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Cut-paste operation is not supported across libraries."
                ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
                Exit Sub
            End If

            If Me.hdnSelectedNodeTreeID.Value = "" Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please select a node to 'Paste' into."
                ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
                Exit Sub
            End If

            ' The type check runs only when a type is known; an empty hdnSelectedNodeType skips
            ' it.
            If hdnSelectedNodeType.Value.ToString.Trim <> "" Then
                If CType(HighriseTreeView.enumNodeTypes.GROUP, Integer) <> Convert.ToInt32(hdnSelectedNodeType.Value) And CType(HighriseTreeView.enumNodeTypes.ROOT, Integer) <> Convert.ToInt32(hdnSelectedNodeType.Value) Then
                    lblErrMessage.Visible = True
                    lblErrMessage.InnerText = "Please select a labour group to 'paste' into."
                    ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
                    Exit Sub
                End If
            End If

            If Me.hdnSelectedNodeTreeID.Value.Trim = Me.hdnCutNodeTreeID.Value.Trim Then
                lblErrMessage.Visible = True
                lblErrMessage.InnerText = "Please select a different node to 'paste' into."
                ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
                Exit Sub
            End If

            ' The destination is passed by node number and the cut node by tree ID.
            objLabourLibraryBL.CutPasteTreeNode(Convert.ToInt32(hdnSelectedNodeNo.Value), Me.hdnCutNodeTreeID.Value.ToString.Trim, Convert.ToInt32(ddlLibrary.SelectedItem.Value), Me.Session("username"))

            ' The rebuild locates the destination node, and clearing the cut tree ID after it
            ' means a second paste needs a new cut.
            Call PopulateTreeview(Convert.ToInt32(ddlLibrary.SelectedValue), Nothing, 0, hdnSelectedNodeTreeID.Value.ToString.Trim)

            Me.hdnCutNodeTreeID.Value = ""


            lblSuccessMessage.Visible = True
            lblErrMessage.Visible = False
            lblSuccessMessage.InnerText = "Data Moved Successfully"
            lblErrMessage.InnerText = ""
        Catch ex As Exception
            Dim sb As New Text.StringBuilder
            sb.Append("User=" & Me.Session("username"))
            ExceptionHandler(ex, sb.ToString)
        End Try

    End Sub


#End Region

#Region "Search Popup"

    ''' <summary>
    ''' Rebuilds the tree so the chosen search result is located, setting the "SaveRecord" flag for
    ''' the rebuild so the selection handler acts only on the node with that tree ID.
    ''' </summary>
    Protected Sub SearchLabourPopUp_SearchText_SearchSelected() Handles SearchLabourPopUp.SearchText_SearchSelected
        Dim intLibNo As Integer
        If ddlLibrary.SelectedItem.Value = "Select" Then
            Me.ddlLibrary.SelectedItem.Value = 0
        End If
        intLibNo = ddlLibrary.SelectedItem.Value
        If Not ddlLibrary.SelectedItem Is Nothing Then
            If ddlLibrary.SelectedItem.Value <> intLibNo Then
                intLibNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If
        If Not SearchLabourPopUp.SelectedItemValue1 Is Nothing Then
            Me.ViewState("SaveRecord") = "SaveRecord"
            hdnSearchNodeTreeID.Value = SearchLabourPopUp.SelectedItemValue1.ToString.Trim
            PopulateTreeview(intLibNo, Nothing, 0, SearchLabourPopUp.SelectedItemValue1.ToString.Trim)
            Me.ViewState("SaveRecord") = Nothing

            ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
        End If
    End Sub

#End Region

#Region "Web Method"


    ''' <summary>
    ''' Shared page method with no page instance, so it builds its own business object; the table
    ''' goes to the client as a Json.NET string, which the caller has to parse again.
    ''' </summary>
    <WebMethod(EnableSession:=True)>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)>
    Public Shared Function GetPageList() As String

        Dim objLabourLibraryBL As New LabourLibraryBL()
        Dim dt As DataTable
        dt = objLabourLibraryBL.GetPageList(enmWebPageNames.LABOURLIBRARY)

        Return JsonConvert.SerializeObject(dt)
    End Function

    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)>
    <WebMethod(EnableSession:=True)>
    Public Shared Function GetControlsList(PageNo As String) As String

        Dim objLabourLibraryBL As New LabourLibraryBL()
        Dim dt As DataTable
        dt = objLabourLibraryBL.GetControlsList(Val(PageNo), SessionManager.GUID)
        Return JsonConvert.SerializeObject(dt)
    End Function

    <WebMethod(EnableSession:=True)>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)>
    Public Shared Function SaveControls(objControls As Object) As Boolean
        Dim bool As Boolean = False
        Dim ser As New System.Web.Script.Serialization.JavaScriptSerializer
        Dim result As Boolean = False
        Dim objPageControls = ser.ConvertToType(Of PageControlsList)(objControls)
        Dim dt As New DataTable
        Dim objLabourLibraryBL As New LabourLibraryBL
        dt.Columns.AddRange(New DataColumn() {
                New DataColumn("CId", GetType(Integer)),
                New DataColumn("IsMandatory", GetType(Boolean))
            })
        For Each PageControl As PageControls In objPageControls.PageControls
            dt.Rows.Add(New Object() {PageControl.CId, PageControl.IsMandatory})

        Next

        Dim i As Integer = objLabourLibraryBL.SaveControls(dt, SessionManager.GUID)
        If i > 0 Then
            bool = True
        End If
        Return bool
    End Function
#End Region
#Region "Export Excel"
    ''' <summary>
    ''' Exports the selected node, or with none the whole library using the same "number." tree ID
    ''' as printing, to one or more spreadsheet files and hands the result to the client function
    ''' ExportExcel as JSON.
    ''' </summary>
    Protected Sub btnexcel_Click(sender As Object, e As EventArgs)
        If Me.ddlLibrary.SelectedItem.Value = 0 Then
            lblErrMessage.Visible = True
            lblErrMessage.InnerText = "Please Select Library"
            Exit Sub
        End If
        Dim objURLMessage As New URLMessage
        Dim objDictionary As New Dictionary(Of String, Object)
        Dim strReportPath As String
        Dim strTreeID As String
        strTreeID = ""
        If Me.ddlLibrary.SelectedItem.Value = 0 Then
            Exit Sub
        Else
            If hdnSelectedNodeTreeID.Value = "" Or hdnSelectedNodeTreeID.Value = "0" Then
                strTreeID = Me.ddlLibrary.SelectedItem.Value & "."
            Else
                strTreeID = hdnSelectedNodeTreeID.Value.ToString.Trim
            End If
        End If
        strReportPath = "LabourLibrary"
        Dim objResponseExcel As HighriseEntityFramework.ExportExcelResponse
        Dim ExportExcelFileList As HighriseEntityFramework.ExportExcelFileList
        objResponseExcel = New HighriseEntityFramework.ExportExcelResponse
        Try
            Dim ObjTaskDL As New DataAccessLayer.TaskDL
            Dim lstExcelFiles As New List(Of HighriseEntityFramework.ExportExcelFileList)
            Dim strMessage As String = ""
            Dim blnFlag As Boolean = False
            Dim intPage As Integer = 1
            Dim ds As New DataSet
            ' Table 0 of each result holds Total_Pages, ReportFileName and LogoFilePath in its
            ' first row, and table 2 must have rows for the export to go ahead.
            ds = ObjTaskDL.SP_ExportEngineeringLibrary_Reports(Me.ddlLibrary.SelectedItem.Value, strTreeID, intPage, "HighriseReports..SP_ENGG_ExpRpt_LabLib")
            If ds.Tables(2) IsNot Nothing AndAlso ds.Tables(2).Rows.Count > 0 Then

                Dim TotalPage As Integer = ds.Tables(0).Rows(0)("Total_Pages").ToString()
                ExportExcelFileList = New HighriseEntityFramework.ExportExcelFileList
                Dim result As New ArrayList
                ' One timestamp is shared by every file of this export, and each name ends in the
                ' page padded to five digits, so page 3 gives "_00003".
                Dim strTicks As String = DateTime.Now.Ticks.ToString()
                ' A single page reuses the result already fetched; otherwise every page is fetched
                ' again from page 1, and a Total_Pages of 0 runs the loop no times, leaving the
                ' export unsuccessful.
                If TotalPage = 1 Then
                    result = CustomSpreadsheetService.CreateExcelDocument(ds, ds.Tables(0).Rows(0)("ReportFileName").ToString() + strTicks + "_" + intPage.ToString("D5"), ds.Tables(0).Rows(0)("LogoFilePath").ToString())
                    ' CreateExcelDocument returns a list whose item 0 is the success flag, item 1
                    ' the file name and item 2 the failure message.
                    If result(0) = True Then
                        blnFlag = True
                        ExportExcelFileList.FileNmae = "Temp/" & result(1)
                        lstExcelFiles.Add(ExportExcelFileList)
                    Else
                        blnFlag = False
                        strMessage = result(2)
                    End If
                Else
                    For intPage = 0 To TotalPage - 1
                        ExportExcelFileList = New HighriseEntityFramework.ExportExcelFileList
                        ds = ObjTaskDL.SP_ExportEngineeringLibrary_Reports(Me.ddlLibrary.SelectedItem.Value, strTreeID, intPage + 1, "HighriseReports..SP_ENGG_ExpRpt_LabLib")
                        result = CustomSpreadsheetService.CreateExcelDocument(ds, ds.Tables(0).Rows(0)("ReportFileName").ToString() + strTicks + "_" + (intPage + 1).ToString("D5"), ds.Tables(0).Rows(0)("LogoFilePath").ToString())
                        If result(0) = True Then
                            blnFlag = True
                            ExportExcelFileList.FileNmae = "Temp/" & result(1)
                            lstExcelFiles.Add(ExportExcelFileList)
                        Else
                            blnFlag = False
                            strMessage = result(2)
                            ' The first failed page ends the loop, so files already produced stay
                            ' in the list but the response is marked unsuccessful.
                            Exit For
                        End If
                    Next
                End If

                If blnFlag = True Then
                    objResponseExcel.IsSuccess = True
                    objResponseExcel.ExportExcelFileList = lstExcelFiles
                Else
                    objResponseExcel.IsSuccess = False
                End If
            Else
                objResponseExcel.ClientMessage = "No Record"
                objResponseExcel.IsSuccess = False
            End If

        Catch ex As Exception
            objResponseExcel.IsSuccess = False
            objResponseExcel.ClientMessage = ex.Message.ToString()
        End Try


        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ajax", "ExportExcel(" + JsonConvert.SerializeObject(objResponseExcel) + ");", True)

    End Sub
#End Region
    ''' <summary>
    ''' Shape SaveControls expects from the client: a list named PageControls.
    ''' </summary>
    Public Class PageControlsList
        Public Property PageControls As List(Of PageControls)

    End Class
    ''' <summary>
    ''' One control setting for SaveControls: control id and whether it is mandatory, written to the
    ''' CId and IsMandatory columns in that order.
    ''' </summary>
    Public Class PageControls
        Public Property CId As Integer
        Public Property IsMandatory As Boolean
    End Class
End Class
