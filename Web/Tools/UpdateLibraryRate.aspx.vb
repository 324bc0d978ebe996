' Lets a user browse a material or labour library as a tree, filter its rate history by date
' range, rate list and update-rate option, and review the results in a paged grid. From the grid
' the user can write new rates back to the rate master, or stage the visible rows for a report
' opened in a new window. The radio list rbtnLibrary picks the kind (0 for material, anything else
' for labour), and every loader branches on it. Hidden fields carry state between postbacks:
' hdNodeSelected holds the selected node's tree id ("0" for the root), hdnSearchNodeTreeID holds a
' pending search hit ("-1" for none), and hdnDummySearchNodeTreeID keeps the last hit so later
' binds stay on it. Grid refreshes follow one order: reset the pager to page one, call BindGrid,
' then PopulatePager with the counts BindGrid stored.
Imports System.Data
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Tools_UpdateLibraryRate
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

#Region " Page global variables "
    ''' <summary>
    ''' Filled by BindGrid on each bind: Tables(0) holds one page of rate rows and Tables(1) a
    ''' single cell with the total record count. A new page instance serves each request, so nothing
    ''' in it survives a postback.
    ''' </summary>
    Dim objds As DataSet
#End Region

#Region " Load Library list "
    ''' <summary>
    ''' Function for load the library list.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillLibraryList()

        Dim dtLibrary As DataTable
        Dim objLibraryManagerBL As BusinessLogicLayer.LibraryManagerBL = New BusinessLogicLayer.LibraryManagerBL()
        ' The library list is fetched for the current session's GUID.
        dtLibrary = objLibraryManagerBL.GetLibraryList(SessionManager.GUID)
        ' With no rows the dropdown is left as it was; callers then read an empty SelectedValue
        ' and fall back to library number 0.
        If dtLibrary.Rows.Count > 0 Then
            ddlLibrary.DataSource = dtLibrary
            ' Lib_Name becomes the visible text and Lib_No the value that every other handler
            ' converts to the library number.
            ddlLibrary.DataTextField = dtLibrary.Columns("Lib_Name").ToString()
            ddlLibrary.DataValueField = dtLibrary.Columns("Lib_No").ToString()
            ddlLibrary.Items.Insert(0, "Select")
            ddlLibrary.DataBind()
        End If
    End Sub

#End Region

#Region " Common error handling "
    ''' <summary>
    ''' Procedure to show all the exception(s), Content
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        ' Puts the text returned by Services.ErrorHandlingService in lblMessage; that service
        ' receives the exception and the context string (user name, sometimes the current
        ' project).
        Try
            lblMessage.Visible = True
            lblMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch ex1 As Exception
            ' If reporting itself fails, the second exception's full text is written straight into
            ' the response under a red heading, so the failure still reaches the page.
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & ex1.ToString)
        End Try
    End Sub
#End Region

#Region " Treeview Population "
    ''' <summary>
    ''' Procedure to populate the tree
    ''' </summary>
    ''' <param name="objParentNode">TreeNode</param>
    ''' <param name="intParentNodeNo">Parent node ID</param>
    ''' <remarks></remarks>
    Private Sub PopulateTreeview_LibraryWise(ByVal intLibraryType As Integer, ByVal intLibraryNo As Integer, _
                                    Optional ByVal objParentNode As TreeNode = Nothing, _
                                    Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")
        ' Loads one level of the tree for the given library: with objParentNode Nothing and
        ' intParentNodeNo 0 the root level, otherwise the children of that node. Type 0 reads
        ' material groups and items, any other value labour; strSearchNodeTreeID goes to the tree
        ' control trimmed, "-1" when no search hit is pending.
        Try

            ' Both popups get the library number as their context key before the kind is checked,
            ' so the hidden popup carries it too.
            SearchMaterialPopUp.AutoExtenderContextKey = intLibraryNo
            SearchLabourPopUp.AutoExtenderContextKey = intLibraryNo
            Dim MaterialLibraryBL As BusinessLogicLayer.MaterialLibraryBL = New BusinessLogicLayer.MaterialLibraryBL()
            ' Only the popup matching the chosen kind is made visible, so a material search is not
            ' offered over a labour tree or the reverse.
            If intLibraryType = 0 Then
                Dim lstMaterialLibrary As List(Of HighriseEntityFramework.MaterialLibrary) = Nothing
                ' The material query takes only the library and parent node; the labour query
                ' below also takes the session GUID.
                lstMaterialLibrary = MaterialLibraryBL.GetMaterialListLibraryWise(intLibraryNo, intParentNodeNo)
                SearchLabourPopUp.Visible = False
                SearchMaterialPopUp.Visible = True
                tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Material, lstMaterialLibrary, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString.Trim())
            Else
                Dim lstLabourLibrary As List(Of HighriseEntityFramework.Labour)
                Dim LabourLibraryBL As BusinessLogicLayer.LabourLibraryBL = New BusinessLogicLayer.LabourLibraryBL()
                lstLabourLibrary = Nothing
                lstLabourLibrary = LabourLibraryBL.GetLabourNodeList(SessionManager.GUID, intLibraryNo, intParentNodeNo)
                SearchLabourPopUp.Visible = True
                SearchMaterialPopUp.Visible = False
                tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Labour, lstLabourLibrary, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString.Trim())
            End If
        Catch ex As Exception
            ' Errors go to ExceptionHandler with the user name attached instead of escaping to the
            ' caller.
            Dim ExceptionString As StringBuilder = New StringBuilder()
            ExceptionString.Append("User=" & Session("username"))
            ExceptionHandler(ex, ExceptionString.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Material-only tree loader used when a search hit must be shown. Unlike
    ''' PopulateTreeview_LibraryWise it leaves the popups and their context keys alone and has no
    ''' Try block, so exceptions reach the caller's handler.
    ''' </summary>
    Private Sub PopulateTreeview_LibraryWise1(ByVal intLibraryNo As Integer, _
                                   Optional ByVal objParentNode As TreeNode = Nothing, _
                                   Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")
        Dim lstMaterialLibrary As List(Of HighriseEntityFramework.MaterialLibrary)
        Dim MaterialLibraryBL As BusinessLogicLayer.MaterialLibraryBL = New BusinessLogicLayer.MaterialLibraryBL()
        lstMaterialLibrary = Nothing
        lstMaterialLibrary = MaterialLibraryBL.GetMaterialListLibraryWise(intLibraryNo, intParentNodeNo)
        tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Material, lstMaterialLibrary, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString.Trim())
    End Sub

    ''' <summary>
    ''' Labour counterpart of PopulateTreeview_LibraryWise1: it reads labour nodes for the session
    ''' GUID, library and parent node, draws them with the labour icons, and also lets exceptions
    ''' pass to the caller.
    ''' </summary>
    Private Sub PopulateTreeview(ByVal intLibraryNo As Integer, _
                                     Optional ByVal objParentNode As TreeNode = Nothing, _
                                     Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")
        Dim lstLabourLibrary As List(Of HighriseEntityFramework.Labour)
        Dim LabourLibraryBL As BusinessLogicLayer.LabourLibraryBL = New BusinessLogicLayer.LabourLibraryBL()
        lstLabourLibrary = Nothing
        lstLabourLibrary = LabourLibraryBL.GetLabourNodeList(SessionManager.GUID, intLibraryNo, intParentNodeNo)
        tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.Labour, lstLabourLibrary, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString.Trim())
    End Sub
#End Region

#Region " Page Load Event "
    ''' <summary>
    ''' Handles the Page.Load event.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The base page's load runs first, before this page reads any controls.
        MyBase.Page_Load(sender, e)
        Try
            ' First request only: set defaults, fill the library list, then load the dropdowns and
            ' tree that depend on it.
            If Not Page.IsPostBack Then
                ' 2 is the value rbtnLibrary_SelectedIndexChanged also stores for material; labour
                ' uses 4.
                hdSearchPageType.Value = 2
                ' The date filter starts as the last 31 days, written as dd/MM/yyyy; BindGrid
                ' later parses these texts back into dates.
                txtFromRate.Text = Format(Now.AddDays(-31), "dd/MM/yyyy")
                txtToDate.Text = Format(Now, "dd/MM/yyyy")
                ' FillLibraryList must run before SetDefaultValues, because the rate-list dropdown
                ' is loaded for ddlLibrary.SelectedValue.
                FillLibraryList()
                SetDefaultValues()
                SearchMaterialPopUp.SearchType = 2
                SearchLabourPopUp.SearchType = 17
                Dim intLibraryNo As Integer
                ' An empty selection, as when no libraries were returned, maps to library 0 so the
                ' tree still loads; otherwise the selected value string is converted to an integer
                ' implicitly.
                If ddlLibrary.SelectedValue = "" Then
                    intLibraryNo = 0
                Else
                    intLibraryNo = ddlLibrary.SelectedValue
                End If
                ' The root level is loaded with no parent and no pending search hit.
                PopulateTreeview_LibraryWise(rbtnLibrary.SelectedValue, intLibraryNo, Nothing, 0, "-1")
                'Load grid
                hdNodeSelected.Value = 0
                ' The grid is not bound directly here; the pager is set to page one and rebuilt
                ' from its current page.
                GridViewPager1.SetPagerFirstPage()
                GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
            End If
            ' Runs on every request, postbacks included. When a search hit is pending, the tree is
            ' rebuilt around it for the current kind and library before the postback event
            ' handlers run.
            If hdnSearchNodeTreeID.Value <> "-1" Then
                Dim toolLibID As Integer = 0
                ' The library number defaults to 0 when no item is selected.
                If ddlLibrary.SelectedItem IsNot Nothing Then
                    If ddlLibrary.SelectedItem.Value <> toolLibID Then
                        toolLibID = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                    End If
                End If
                If rbtnLibrary.SelectedValue = 0 Then
                    PopulateTreeview_LibraryWise1(toolLibID, Nothing, 0, hdnSearchNodeTreeID.Value.ToString().Trim())
                Else
                    PopulateTreeview(toolLibID, Nothing, 0, hdnSearchNodeTreeID.Value.ToString().Trim())
                End If
            End If
            ' The pending hit is cleared once the tree has used it, so a later request rebuilds
            ' the tree only if a handler sets it again. BindGrid can still restore the last hit
            ' from hdnDummySearchNodeTreeID.
            hdnSearchNodeTreeID.Value = "-1"
        Catch ex As Threading.ThreadAbortException
            'Swallow it
        Catch ex As Exception
            ' Load failures are logged with both the user name and the current project from
            ' session.
            Dim ExceptionString As StringBuilder = New StringBuilder()
            ExceptionString.Append("User=" & Session("username"))
            ExceptionString.Append("; CurrentProject=" & Session("CurrentProject"))
            ExceptionHandler(ex, ExceptionString.ToString())
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds the update-rate and rate-list dropdowns for the kind chosen in rbtnLibrary; it is
    ''' called on first load, on node selection and on library change.
    ''' </summary>
    Private Sub SetDefaultValues()
        SetDropdownValues(rbtnLibrary.SelectedValue)
    End Sub

    ''' <summary>
    ''' intVal 0 loads material master rates into ddlRateList and any other value loads labour
    ''' master rates; ddlUpdateRate gets the same four options for either kind.
    ''' </summary>
    Private Sub SetDropdownValues(ByVal intVal As Integer)
        Try
            Dim objUpdateLibraryRateBL As BusinessLogicLayer.UpdateLibraryRateBL = New BusinessLogicLayer.UpdateLibraryRateBL()
            Dim dtUpdateLibrary As New DataTable

            ': FILL DROPDOWN FOR UPDATE RATE LIST
            dtUpdateLibrary.Columns.Add("List", Type.GetType("System.String"))
            ' The in-memory table has a text column List and an integer column Type, bound as the
            ' dropdown's text and value.
            dtUpdateLibrary.Columns.Add("Type", Type.GetType("System.Int32"))
            ' Rows 0 to 3 of Constants.Update_Library_Rate_List are copied, column 0 as text and
            ' column 1 as value, so that array needs at least four rows and two columns.
            For i As Integer = 0 To 3
                dtUpdateLibrary.Rows.Add()
                ' Each new row is filled through Rows.Count - 1, the row just added.
                dtUpdateLibrary.Rows(dtUpdateLibrary.Rows.Count - 1).Item("List") = Constants.Update_Library_Rate_List(i, 0)
                dtUpdateLibrary.Rows(dtUpdateLibrary.Rows.Count - 1).Item("Type") = Constants.Update_Library_Rate_List(i, 1)
            Next
            If (dtUpdateLibrary.Rows.Count > 0) Then
                ddlUpdateRate.DataSource = dtUpdateLibrary
                ddlUpdateRate.DataTextField = dtUpdateLibrary.Columns(0).ToString()
                ddlUpdateRate.DataValueField = dtUpdateLibrary.Columns(1).ToString()
                ddlUpdateRate.DataBind()
                ' The "Select" entry with value 0 is inserted after DataBind so the bind cannot
                ' remove it; imgbtnReset_Click relies on value 0 existing.
                Dim objListItem As New ListItem
                objListItem.Text = "Select"
                objListItem.Value = 0
                ddlUpdateRate.Items.Insert(0, objListItem)
            End If

            'FILL RATE LIST DROP DOWN
            If intVal = 0 Then
                Dim dtMaterialMasterRate As New DataTable
                ' Without a selected library the master-rate query is skipped and the list keeps
                ' its existing items.
                If ddlLibrary.SelectedValue <> "" Then
                    dtMaterialMasterRate = objUpdateLibraryRateBL.GetMaterialMasterRate(ddlLibrary.SelectedValue)
                    ddlRateList.DataSource = dtMaterialMasterRate
                    ' Column 1 of the returned table is shown and column 0 stored as the value, so
                    ' the query's column order matters, not its column names.
                    ddlRateList.DataTextField = dtMaterialMasterRate.Columns(1).ToString.Trim
                    ddlRateList.DataValueField = dtMaterialMasterRate.Columns(0).ToString.Trim
                    ddlRateList.DataBind()
                End If
                ' BindGrid passes ddlRateList.SelectedValue to the rate query, so this entry's 0
                ' reaches the query when no rate list is picked.
                Dim objListItem As New ListItem
                objListItem.Text = "Select"
                objListItem.Value = 0
                ddlRateList.Items.Insert(0, objListItem)
            Else
                Dim dtLaMasterRate As New DataTable
                If ddlLibrary.SelectedValue <> "" Then
                    ' The labour branch mirrors the material one with GetLabourMasterRate.
                    dtLaMasterRate = objUpdateLibraryRateBL.GetLabourMasterRate(ddlLibrary.SelectedValue)
                    ddlRateList.DataSource = dtLaMasterRate
                    ddlRateList.DataTextField = dtLaMasterRate.Columns(1).ToString.Trim
                    ddlRateList.DataValueField = dtLaMasterRate.Columns(0).ToString.Trim
                    ddlRateList.DataBind()
                End If
                Dim objListItem As New ListItem
                objListItem.Text = "Select"
                objListItem.Value = 0
                ddlRateList.Items.Insert(0, objListItem)
            End If
        Catch ex As Exception
            Dim ExceptionString As StringBuilder = New StringBuilder()
            ExceptionString.Append("User=" & Session("username"))
            ExceptionHandler(ex, ExceptionString.ToString())
        End Try
    End Sub

#Region " Options Changed"
    ''' <summary>
    ''' Switching between material and labour resets the date range, the tree, both dropdowns and
    ''' the grid, and collapses the results pane.
    ''' </summary>
    Protected Sub rbtnLibrary_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbtnLibrary.SelectedIndexChanged
        Try
            txtFromRate.Text = Format(Now.AddDays(-31), "dd/MM/yyyy")
            txtToDate.Text = Format(Now, "dd/MM/yyyy")

            ' hdSearchPageType records the kind: 2 for material, 4 for labour.
            If rbtnLibrary.SelectedValue = 0 Then
                hdSearchPageType.Value = 2
            Else
                hdSearchPageType.Value = 4
            End If
            Dim intLibraryNo As Integer
            If ddlLibrary.SelectedValue = "" Then
                intLibraryNo = 0
            Else
                intLibraryNo = ddlLibrary.SelectedValue
            End If
            'populate tree
            PopulateTreeview_LibraryWise(rbtnLibrary.SelectedValue, intLibraryNo, Nothing, 0, "-1")
            ' The dropdowns are rebuilt before the grid bind, so BindGrid reads their reset
            ' values.
            SetDropdownValues(rbtnLibrary.SelectedValue)
            'populate grid
            GridViewPager1.SetPagerFirstPage()
            ' The pager is moved to page one before BindGrid, since BindGrid derives the page it
            ' requests from PagerCurrentPage. PopulatePager comes after because it needs the
            ' record count BindGrid stored.
            BindGrid()
            GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
            ' Pane 0 is shown and the search-result pane hidden until imgbtnRefresh_Click opens
            ' it.
            MyAccordion.SelectedIndex = 0
            AccordionPane2.Visible = False
            lblTaskDetails.Text = "All"
        Catch ex As Exception
            Dim ExceptionString As StringBuilder = New StringBuilder()
            ExceptionString.Append("User=" & Session("username"))
            ExceptionHandler(ex, ExceptionString.ToString())
        End Try
    End Sub
#End Region

#Region " Treeview events and methods "

    ''' <summary>
    ''' Loads the children of an expanded node on demand, keeping the current kind, library and
    ''' pending search hit.
    ''' </summary>
    Protected Sub tvw_UCHighriseEngineeringTreeview_TreeNode_Expand(ByVal objParentNode As System.Web.UI.WebControls.TreeNode, ByVal intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        Try
            If rbtnLibrary.SelectedValue = 0 Then
                Dim intLibraryNo As Integer = 0
                ' The expanded node's ValuePath is kept in hdNodePath.
                hdNodePath.Value = objParentNode.ValuePath
                If Constants.ISTREENODESELECT = False Then
                    ' For material, the selected library's value is converted implicitly, so a
                    ' selected item is required here.
                    PopulateTreeview_LibraryWise(rbtnLibrary.SelectedValue, ddlLibrary.SelectedItem.Value, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value)
                Else
                    PopulateTreeview_LibraryWise(rbtnLibrary.SelectedValue, ddlLibrary.SelectedItem.Value, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value)
                End If
            Else
                hdNodePath.Value = objParentNode.ValuePath
                ' For labour, the library number falls back to 0 when nothing is selected.
                Dim toolLibID As Integer = 0
                If ddlLibrary.SelectedItem IsNot Nothing Then
                    If ddlLibrary.SelectedItem.Value <> toolLibID Then
                        toolLibID = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                    End If
                End If
                If Constants.ISTREENODESELECT = False Then
                    PopulateTreeview_LibraryWise(rbtnLibrary.SelectedValue, toolLibID, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value)
                Else
                    PopulateTreeview_LibraryWise(rbtnLibrary.SelectedValue, toolLibID, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value)
                End If
            End If
        Catch ex As Exception
            Dim ExceptionString As StringBuilder = New StringBuilder()
            ExceptionString.Append("User=" & Session("username"))
            ExceptionHandler(ex, ExceptionString.ToString())
        End Try

    End Sub


#End Region

#Region " Treeview selection events and methods "

    ''' <summary>
    ''' Handles a tree node selection: it records the node, resets the dropdowns and rebinds the
    ''' grid for it, unless a search hit is driving the tree and this node is not that hit.
    ''' </summary>
    Protected Sub tvw_UCHighriseEngineeringTreeview_TreeNode_NodeSelected(ByVal objSelectedNode As System.Web.UI.WebControls.TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        Try
            Dim objUpdateLibraryRateBL As BusinessLogicLayer.UpdateLibraryRateBL = New BusinessLogicLayer.UpdateLibraryRateBL()
            Dim str As String = ""
            ' Clearing lblSearchResult and showing pane 0 removes the results heading set by
            ' imgbtnRefresh_Click.
            lblSearchResult.Text = ""
            MyAccordion.SelectedIndex = 0
            ' ViewState("SaveRecord") is Nothing for ordinary clicks; the search handlers set it
            ' while a hit is shown, and BindGrid sets it after a search-driven material bind.
            If ViewState("SaveRecord") Is Nothing Then
                If (Not objSelectedNode Is Nothing) Then
                    SetDefaultValues()
                    ' Node values are ';'-separated, and the third part is the tree id BindGrid
                    ' filters on; "a;b;12" stores "12". A value with fewer than three parts throws
                    ' and is reported by the Catch below.
                    Dim strNode() As String = objSelectedNode.Value.Split(";")
                    hdNodeSelected.Value = strNode(2)
                    hdNodePath.Value = objSelectedNode.ValuePath
                    ' The node text is kept in MatLabName for the report window opened by
                    ' imgbtnPrint_Click.
                    MatLabName.Value = objSelectedNode.Text

                    'reset pager
                    GridViewPager1.SetPagerFirstPage()
                    'Populate grid

                    BindGrid()
                    GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
                    ' The node text becomes the grid's caption; the root uses "All".
                    lblTaskDetails.Text = objSelectedNode.Text
                End If
            Else


                ' In search mode every selected node still updates hdNodeSelected, but the grid is
                ' rebound only for the node whose tree id equals hdnSearchNodeTreeID. With hit
                ' "12", node "a;b;12" binds and "a;b;13" does not.
                If (Not objSelectedNode Is Nothing) Then
                    SetDefaultValues()
                    Dim strNode() As String = objSelectedNode.Value.Split(";")
                    hdNodeSelected.Value = strNode(2)
                    If strNode(2).ToString().Trim() = hdnSearchNodeTreeID.Value.ToString().Trim() Then
                        hdNodePath.Value = objSelectedNode.ValuePath
                        MatLabName.Value = objSelectedNode.Text

                        'reset pager
                        GridViewPager1.SetPagerFirstPage()
                        'Populate grid

                        BindGrid()
                        GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
                        lblTaskDetails.Text = objSelectedNode.Text
                    End If
                End If
            End If
            ' pageLoadSearch() runs in the browser after each selection; the fixed key "pageLoad"
            ' registers it once per request even when several handlers add it.
            ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
        Catch ex As Exception
            Dim ExceptionString As StringBuilder = New StringBuilder()
            ExceptionString.Append("User=" & Session("username"))
            ExceptionHandler(ex, ExceptionString.ToString())
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Fetches one page of rates for the selected node (or a search hit) and the current filters,
    ''' then binds gvLibraryRates and stores the pager's record and page counts. When no rows
    ''' return, the print and update buttons are hidden.
    ''' </summary>
    Private Sub BindGrid()
        ' The requested page is the pager's current page minus its index offset: page 3 with an
        ' offset of 1 asks for page 2.
        Dim RequiredRecPage As Integer = GridViewPager1.PagerCurrentPage - GridViewPager1.DataContainerPageIndexPageNumberDifference
        ' With no pending hit, the last hit saved in hdnDummySearchNodeTreeID is restored, so
        ' paging and refreshes after a search keep filtering on the searched node until both
        ' fields are reset to "-1".
        If hdnSearchNodeTreeID.Value = "-1" Then
            hdnSearchNodeTreeID.Value = hdnDummySearchNodeTreeID.Value
        End If
        Dim objUpdateLibraryRateBL As BusinessLogicLayer.UpdateLibraryRateBL = New BusinessLogicLayer.UpdateLibraryRateBL()
        ' The root ("All", tree id 0) stands for the selected library, whose tree ids begin with its number.
        Dim strTreeId As String = IIf(hdNodeSelected.Value = "0", ddlLibrary.SelectedValue & ".", hdNodeSelected.Value)
        ' For material, a search hit replaces the node tree id; the hit is saved back to the dummy
        ' field and ViewState("SaveRecord") is set. The labour branch always filters by strTreeId.
        If rbtnLibrary.SelectedValue = 0 Then
            objds = New DataSet()
            If hdnSearchNodeTreeID.Value <> "-1" Then
                ' Both dates are parsed with Convert.ToDateTime under the thread's current culture
                ' and sent as yyyy-MM-dd; the pager's page size sets how many rows one call
                ' returns.
                objds = objUpdateLibraryRateBL.GetMaterialLibraryRate(hdnSearchNodeTreeID.Value, Convert.ToDateTime(txtFromRate.Text).ToString("yyyy-MM-dd"), Convert.ToDateTime(txtToDate.Text).ToString("yyyy-MM-dd"), ddlRateList.SelectedValue, ddlUpdateRate.SelectedValue, RequiredRecPage, GridViewPager1.PagerDataContainerSize)
                hdnDummySearchNodeTreeID.Value = hdnSearchNodeTreeID.Value
                ViewState("SaveRecord") = "SaveRecord"
            Else
                objds = objUpdateLibraryRateBL.GetMaterialLibraryRate(strTreeId, Convert.ToDateTime(txtFromRate.Text).ToString("yyyy-MM-dd"), Convert.ToDateTime(txtToDate.Text).ToString("yyyy-MM-dd"), ddlRateList.SelectedValue, ddlUpdateRate.SelectedValue, RequiredRecPage, GridViewPager1.PagerDataContainerSize)
            End If
        Else
            objds = New DataSet()
            objds = objUpdateLibraryRateBL.GetLabourLibraryRate(strTreeId, Convert.ToDateTime(txtFromRate.Text).ToString("yyyy-MM-dd"), Convert.ToDateTime(txtToDate.Text).ToString("yyyy-MM-dd"), ddlRateList.SelectedValue, ddlUpdateRate.SelectedValue, RequiredRecPage, GridViewPager1.PagerDataContainerSize)
        End If
        ' The pager stays hidden unless rows come back.
        GridViewPager1.Visible = False

        'Showing zero records
        Dim intTotRecordCount As Integer = 0

        ' The total across all pages is the first cell of Tables(1); with no row there it stays 0.
        If objds.Tables(1) IsNot Nothing Then
            If objds.Tables(1).Rows.Count > 0 Then
                intTotRecordCount = CInt(objds.Tables(1).Rows(0).Item(0))
            End If
        End If

        'Binding the Grid and showing the records
        If objds.Tables(0).Rows.Count > 0 Then

            GridViewPager1.PagerRecordCount = intTotRecordCount

            gvLibraryRates.DataSource = objds
            gvLibraryRates.DataBind()
            ' Marking the header row as TableHeader renders it in a thead section, apart from the
            ' data rows.
            gvLibraryRates.HeaderRow.TableSection = TableRowSection.TableHeader

            ' Decimal.Divide keeps the fraction so a last partial page counts: 45 records at 20
            ' per page give 2.25, rounded up to 3.
            Dim TotalPage As Double = Decimal.Divide(intTotRecordCount, GridViewPager1.PagerDataContainerSize)
            Dim intTotalPage As Integer = Math.Ceiling(TotalPage)
            GridViewPager1.PagerMaxPageIndex = Math.Ceiling(TotalPage)

            GridViewPager1.Visible = True
            imgbtnPrint.Visible = True
            imgbtnUpdate.Visible = True
        Else
            ' Binding Nothing clears rows left from an earlier bind.
            gvLibraryRates.DataSource = Nothing
            gvLibraryRates.DataBind()
            imgbtnPrint.Visible = False
            imgbtnUpdate.Visible = False
        End If

        ' Every bind shows the result area and clears lblMessage, so an error shown earlier in the
        ' same request disappears once the grid binds.
        divResult.Visible = True
        lblMessage.Visible = False 'Remove if any existing message
        lblMessage.InnerText = ""

    End Sub

    ''' <summary>
    ''' Changing the update-rate option rebinds from page one with the new filter.
    ''' </summary>
    Protected Sub ddlUpdateRate_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlUpdateRate.SelectedIndexChanged
        Try
            GridViewPager1.SetPagerFirstPage()
            BindGrid()
            GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
        Catch ex As Exception
            Dim ExceptionString As StringBuilder = New StringBuilder()
            ExceptionString.Append("User=" & Session("username"))
            ExceptionHandler(ex, ExceptionString.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Writes each non-empty rate typed into txtSelectedRate back to the material or labour rate
    ''' master, then rebinds and clears the search state.
    ''' </summary>
    Protected Sub imgbtnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnUpdate.Click
        Try
            Dim objUpdateLibraryRateBL As BusinessLogicLayer.UpdateLibraryRateBL = New BusinessLogicLayer.UpdateLibraryRateBL()
            lblMessage.Visible = False
            lblMessage.InnerText = ""
            Dim item As GridViewRow
            Dim txtSelectedRate As TextBox
            Dim lblLabourID, lblMaterialId As Label
            ' Only rows of the grid's current page exist here, so only those rates are saved.
            For Each item In gvLibraryRates.Rows
                txtSelectedRate = CType(item.FindControl("txtSelectedRate"), TextBox)
                lblMaterialId = CType(item.FindControl("lblMaterialId"), Label)
                lblLabourID = CType(item.FindControl("lblLabourId"), Label)
                ' Empty boxes are skipped. Text that is not a number makes Convert.ToDecimal
                ' throw, which stops the loop with earlier rows already written and goes to
                ' ExceptionHandler.
                If txtSelectedRate.Text = String.Empty Then
                    Continue For
                Else
                    If rbtnLibrary.SelectedValue = 0 Then
                        ' Val reads the id label's leading number, giving 0 for empty text.
                        objUpdateLibraryRateBL.UpdateMaterialRateMaster(Convert.ToDecimal(txtSelectedRate.Text), Val(lblMaterialId.Text))
                    Else
                        objUpdateLibraryRateBL.UpdateLabourRateMaster(Convert.ToDecimal(txtSelectedRate.Text), Val(lblLabourID.Text))
                    End If
                End If
            Next
            ' The message is shown by a client script, so the lblMessage clearing in BindGrid does
            ' not hide it.
            ShowMessage("Record saved successfully!", "success")

            GridViewPager1.SetPagerFirstPage()
            ' This bind still runs with the search hit, because SaveRecord and both search fields
            ' are reset only afterwards; later binds cover the selected node again.
            BindGrid()
            ViewState("SaveRecord") = Nothing
            hdnSearchNodeTreeID.Value = "-1"
            hdnDummySearchNodeTreeID.Value = "-1"
            GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
            ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
        Catch ex As Exception
            Dim ExceptionString As StringBuilder = New StringBuilder()
            ExceptionString.Append("User=" & Session("username"))
            ExceptionHandler(ex, ExceptionString.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds with the current filters and opens the search-result pane, titled from
    ''' lblTaskDetails, e.g. " - For All" at the root.
    ''' </summary>
    Protected Sub imgbtnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnRefresh.Click
        Try
            GridViewPager1.SetPagerFirstPage()
            BindGrid()
            GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
            divResult.Visible = True
            MyAccordion.SelectedIndex = 1
            AccordionPane2.Visible = True
            lblSearchResult.Text = " - For " & lblTaskDetails.Text
            ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
        Catch ex As Exception
            Dim ExceptionString As StringBuilder = New StringBuilder()
            ExceptionString.Append("User=" & Session("username"))
            ExceptionHandler(ex, ExceptionString.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Returns to the root, rebinds, then resets the filters, tree, caption and dates.
    ''' </summary>
    Protected Sub imgbtnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnReset.Click
        Try
            hdNodeSelected.Value = 0
            'Load grid
            GridViewPager1.SetPagerFirstPage()
            ' The grid is bound before the dropdowns and dates are reset, so this bind uses the
            ' filters set before the reset.
            BindGrid()
            GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
            ' Hidden after BindGrid, because BindGrid makes divResult visible.
            divResult.Visible = False

            MyAccordion.SelectedIndex = 0
            AccordionPane2.Visible = False
            ' Value 0 matches the "Select" entries SetDropdownValues inserts.
            ddlRateList.SelectedValue = 0
            ddlUpdateRate.SelectedValue = 0
            PopulateTreeview_LibraryWise(rbtnLibrary.SelectedValue, ddlLibrary.SelectedItem.Value, Nothing, 0, "-1")
            lblTaskDetails.Text = "All"
            txtFromRate.Text = Format(Now.AddDays(-31), "dd/MM/yyyy")
            txtToDate.Text = Format(Now, "dd/MM/yyyy")
        Catch ex As Exception
            Dim ExceptionString As StringBuilder = New StringBuilder()
            ExceptionString.Append("User=" & Session("username"))
            ExceptionHandler(ex, ExceptionString.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' A new library reloads the tree root, the popups' context key and the dropdowns; the grid is
    ''' not rebound here.
    ''' </summary>
    Protected Sub ddlLibrary_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlLibrary.SelectedIndexChanged
        Try
            PopulateTreeview_LibraryWise(rbtnLibrary.SelectedValue, ddlLibrary.SelectedItem.Value, Nothing, 0, "-1")
            MyAccordion.SelectedIndex = 0
            AccordionPane2.Visible = False
            lblTaskDetails.Text = "All"
            SetDefaultValues()
        Catch ex As Exception
            Dim ExceptionString As StringBuilder = New StringBuilder()
            ExceptionString.Append("User=" & Session("username"))
            ExceptionHandler(ex, ExceptionString.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Handles the pager's request to rebind for its current page; the edit index is cleared first
    ''' so no row stays in edit mode.
    ''' </summary>
    Protected Sub GridViewPager_BindDataContainer() Handles GridViewPager1.BindDataContainer
        gvLibraryRates.EditIndex = -1
        BindGrid()
        ' UseAccessibleHeader makes the header render as th cells, the cells the scrolling-header
        ' script selects.
        gvLibraryRates.UseAccessibleHeader = True
    End Sub

    ''' <summary>
    ''' Stages the grid's current rows for a report, then opens the material or labour rate report
    ''' in a new browser window.
    ''' </summary>
    Protected Sub imgbtnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnPrint.Click
        Try
            Dim Message As New URLMessage
            Dim objUpdateLibraryRateBL As BusinessLogicLayer.UpdateLibraryRateBL = New BusinessLogicLayer.UpdateLibraryRateBL()

            ' Nothing happens without a selected library or with an empty grid.
            If ddlLibrary.SelectedValue = 0 Then
                Exit Sub
            End If

            If gvLibraryRates.Rows.Count = 0 Then Exit Sub

            ' Staged rows for this user name and company are deleted before the new rows are
            ' inserted.
            objUpdateLibraryRateBL.MatLabLibRateDelete(Session("username"), Session("CompName").ToString())
            Dim item As GridViewRow
            Dim txtSelectedRate As TextBox
            Dim lblLabourID, lblMaterialId, lblName, lblLatestRate, lblLowestRate, lblHighestRate, lblLibraryRate As Label

            For Each item In Me.gvLibraryRates.Rows
                lblMaterialId = CType(item.FindControl("lblMaterialId"), Label)
                lblLabourID = CType(item.FindControl("lblLabourId"), Label)
                lblName = CType(item.FindControl("lblName"), Label)
                lblLatestRate = CType(item.FindControl("lblLatestRate"), Label)
                lblLowestRate = CType(item.FindControl("lblLowestRate"), Label)
                lblHighestRate = CType(item.FindControl("lblHighestRate"), Label)
                lblLibraryRate = CType(item.FindControl("lblLibraryRate"), Label)
                txtSelectedRate = CType(item.FindControl("txtSelectedRate"), TextBox)


                ' MatLabLibRateInsert reads ten values by position: library, material or labour
                ' id, name, latest, lowest, highest and library rate, selected rate, user name and
                ' company. Val turns empty labels or text boxes into 0.
                Dim listIn As ArrayList = New ArrayList
                listIn.Add(ddlLibrary.SelectedValue)
                If rbtnLibrary.SelectedValue = 0 Then
                    listIn.Add(Val(lblMaterialId.Text))
                Else
                    listIn.Add(Val(lblLabourID.Text))
                End If
                listIn.Add(lblName.Text.Trim)
                listIn.Add(Val(lblLatestRate.Text))
                listIn.Add(Val(lblLowestRate.Text))
                listIn.Add(Val(lblHighestRate.Text))
                listIn.Add(Val(lblLibraryRate.Text))
                listIn.Add(Val(txtSelectedRate.Text))
                listIn.Add(Session("username"))
                listIn.Add(Session("CompName").ToString())
                objUpdateLibraryRateBL.MatLabLibRateInsert(listIn)
            Next

            Dim strReportName As String = ""
            If rbtnLibrary.SelectedValue = 0 Then
                strReportName = "material_Rate"
            Else
                strReportName = "Labour_Rate"
            End If

            'performance
            Dim script As String
            ' The appSettings key is read as spelled. A missing key gives Nothing, which
            ' Convert.ToBoolean turns into False, choosing the ReportViewer.aspx route.
            Dim isExceedReportLimit As Boolean = Convert.ToBoolean(System.Configuration.ConfigurationManager.AppSettings("IsExeceedReportLimit"))
            If isExceedReportLimit = True Then
                ' The reporting route also sends the session GUID, user and company; the whole
                ' query string is encrypted with URLMessage.Encrypt and appended to the
                ' ReportingUrl setting.
                Dim myReportURL As String = "GUID=" + CStr(SessionManager.GUID) + "&FileName=" + strReportName + "&Report_FromDate=" + txtFromRate.Text + "&Report_ToDate=" + txtToDate.Text + "&Lib_Name=" + ddlLibrary.SelectedItem.Text + "&RateList_Name=" + ddlRateList.SelectedItem.Text + "&MatLab_Name=" + MatLabName.Value + "&username=" & Session("username") & "&CompName=" & Session("CompName")

                Dim encryptUrl = Message.Encrypt(myReportURL)
                Dim reportUrl As String = System.Configuration.ConfigurationManager.AppSettings("ReportingUrl").ToString()
                Dim UrlWithEncryptedParams As String = reportUrl + encryptUrl

                script = "window.open('" + System.Web.HttpUtility.JavaScriptStringEncode(UrlWithEncryptedParams) + "', '_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');"
            Else
                ' The local viewer gets each parameter UrlEncoded, and the whole URL is
                ' JavaScriptStringEncoded before it goes inside the quoted window.open call.
                Dim viewerUrl As String = "../ReportViewer.aspx?FileName=" + System.Web.HttpUtility.UrlEncode(strReportName) + "&Report_FromDate=" + System.Web.HttpUtility.UrlEncode(txtFromRate.Text) + "&Report_ToDate=" + System.Web.HttpUtility.UrlEncode(txtToDate.Text) + "&Lib_Name=" + System.Web.HttpUtility.UrlEncode(ddlLibrary.SelectedItem.Text) + "&RateList_Name=" + System.Web.HttpUtility.UrlEncode(ddlRateList.SelectedItem.Text) + "&MatLab_Name=" + System.Web.HttpUtility.UrlEncode(MatLabName.Value) + " "
                script = "window.open('" + System.Web.HttpUtility.JavaScriptStringEncode(viewerUrl) + "','_blank', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');"
            End If
            ' Registered against the update panel so the script runs after a partial postback.
            ScriptManager.RegisterStartupScript(UpPnlUpdateLibraryRate, GetType(String), "r", script, True)

        Catch ex As Exception
            Dim ExceptionString As StringBuilder = New StringBuilder()
            ExceptionString.Append("User=" & Session("username"))
            ExceptionHandler(ex, ExceptionString.ToString())
        End Try
    End Sub

#Region "Search popup implementation functionality"
    ''' <summary>
    ''' Event raised when a search suggestion is selected from the search suggestion dropdown table
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub SearchMaterialPopup_SearchText_SearchSelected() Handles SearchMaterialPopUp.SearchText_SearchSelected
        ' Rebuilds the material tree around the chosen suggestion; the library number defaults to
        ' 0 when none is selected.
        Try            'Populate tree
            Dim toolLibID As Integer = 0
            If ddlLibrary.SelectedItem IsNot Nothing Then
                If ddlLibrary.SelectedItem.Value <> toolLibID Then
                    toolLibID = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If

            ' Without a chosen suggestion nothing changes.
            If SearchMaterialPopUp.SelectedItemValue1 IsNot Nothing Then
                ' SaveRecord is set only for the rebuild, so any NodeSelected raised during it
                ' takes the search branch. The hit stays in hdnSearchNodeTreeID for that
                ' comparison.
                ViewState("SaveRecord") = "SaveRecord"
                hdnSearchNodeTreeID.Value = SearchMaterialPopUp.SelectedItemValue1.ToString.Trim()
                PopulateTreeview_LibraryWise1(toolLibID, Nothing, 0, SearchMaterialPopUp.SelectedItemValue1.ToString.Trim())
                ViewState("SaveRecord") = Nothing
                ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
            End If
        Catch ex As Exception
            Dim ExceptionString As StringBuilder = New StringBuilder()
            ExceptionString.Append("User=" & Session("username"))
            ExceptionHandler(ex, ExceptionString.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Labour counterpart: the same steps with the labour popup and PopulateTreeview.
    ''' </summary>
    Protected Sub SearchLabourPopup_SearchText_SearchSelected() Handles SearchLabourPopUp.SearchText_SearchSelected
        Try            'Populate tree
            Dim toolLibID As Integer = 0
            If ddlLibrary.SelectedItem IsNot Nothing Then
                If ddlLibrary.SelectedItem.Value <> toolLibID Then
                    toolLibID = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If

            If SearchLabourPopUp.SelectedItemValue1 IsNot Nothing Then
                ViewState("SaveRecord") = "SaveRecord"
                hdnSearchNodeTreeID.Value = SearchLabourPopUp.SelectedItemValue1.ToString.Trim()
                PopulateTreeview(toolLibID, Nothing, 0, SearchLabourPopUp.SelectedItemValue1.ToString.Trim())
                ViewState("SaveRecord") = Nothing
                ScriptManager.RegisterStartupScript(Page, Page.GetType, "pageLoad", "pageLoadSearch();", True)
            End If
        Catch ex As Exception
            Dim ExceptionString As StringBuilder = New StringBuilder()
            ExceptionString.Append("User=" & Session("username"))
            ExceptionHandler(ex, ExceptionString.ToString())
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Registers a client script that pins the grid's header cells when the window scrolls past
    ''' them and restores their normal position when scrolled back.
    ''' </summary>
    Private Sub FreezeHeaderRowUponScroll()
        ' On the first scroll the header's top offset is saved. Past that offset each th gets a
        ' fixed position 40px from the top, using a left and width stored once in attributes and
        ' adjusted by 1 pixel for some browsers, since fixed cells lose their layout position.
        Dim script As String = "
<script type=""text/javascript"">
var gridview_header_top_position = 0;
$(document).ready(function() {
 $(window).scroll(function() 
{
try{
 var jHeaderRow = $('table.gridview_style tr th');
if(gridview_header_top_position == 0)
 gridview_header_top_position = jHeaderRow.offset().top;

if ($(window).scrollTop() >= gridview_header_top_position) 
 {
 //Persist the value of the left, the width and save them in the attribute
jHeaderRow.each(function() {
 var jHeaderCell = $(this);
if(jHeaderCell.attr('orginal_left') == null) //Make sure the attribute is assigned in one time deal.
{
var left = jHeaderCell.offset().left;
var browserInfo = navigator.userAgent.toLowerCase();

//The overlapping border between adjacent cells occurs.
//There is no absolute solution for that. Must apply the workaround for each browser.
if(browserInfo.indexOf('firefox') > -1) //For FireFox
{
jHeaderCell.attr('orginal_left', left - 1); //Must substract 1 pixel for FireFox
 jHeaderCell.attr('orginal_width', jHeaderCell.width());
}
 else
if(browserInfo.indexOf('ie') > -1 || browserInfo.indexOf('chrome') > -1 || browserInfo.indexOf('opera') > -1)
{
jHeaderCell.attr('orginal_left', left);
 //For browswers Chrome, Opera: Add up 1 pixel for the header cell's width
 jHeaderCell.attr('orginal_width', jHeaderCell.width() + 1);
 }
else
{
jHeaderCell.attr('orginal_left', left);
jHeaderCell.attr('orginal_width', jHeaderCell.width());
}
}
});

jHeaderRow.each(function() {
var jHeaderCell = $(this);
//var left = jHeaderCell.offset().left;

jHeaderCell.css('position', 'fixed');
jHeaderCell.css('top', '40px');

//Restore the left and width after changing cell's position
jHeaderCell.css('left', jHeaderCell.attr('orginal_left') + 'px');
jHeaderCell.css('width', jHeaderCell.attr('orginal_width') + 'px');
});
}
else
{
jHeaderRow.css('position', ''); //Put it back where the orginal position belongs
jHeaderRow.css('top', gridview_header_top_position + 'px');
}
} catch(e) {alert(e);}
});
}); 
</script>
    "
        ' The script carries its own script tags, hence False for addScriptTags; the key
        ' "script_scroll" limits it to one registration per request.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "script_scroll", script, False)
    End Sub

#Region "Show Message"

    ''' <summary>
    ''' Shows Message in a swal popup of the given type, for example "success", with an empty title.
    ''' </summary>
    Protected Sub ShowMessage(ByVal Message As String, ByVal MessageType As String)

        Dim moduleName As String = System.Configuration.ConfigurationManager.AppSettings("ModuleName")
        ' Message is placed unescaped between single quotes, so it must not contain a single quote
        ' or backslash.
        Dim stringMessage As String = String.Format("swal({{title:'{0}', text:'{1}', type:'{2}'}});", "", Message, MessageType)
        Dim finalMessage As New System.Text.StringBuilder()
        finalMessage.Append("<script language='javascript'>")
        finalMessage.Append(stringMessage)
        finalMessage.Append("</script>")
        ' Because of the fixed key "ajax", only the first ShowMessage of a request is registered.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ajax", finalMessage.ToString(), False)

    End Sub

#End Region
End Class
