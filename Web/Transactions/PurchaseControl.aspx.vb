#Region "NameSpaces Used In This Page"
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Collections.Generic
Imports HighriseEntityFramework
Imports BusinessLogicLayer
Imports System.Text
#End Region

Partial Class Transactions_PurchaseControl
    Inherits PageBase
#Region "Declarations"
    ''' <summary>
    ''' Holds the DataSet from the most recent BindGrid call; each call replaces it, and only
    ''' BindGrid reads it.
    ''' </summary>
    Private objds As DataSet
    ''' <summary>
    ''' BindGrid uses this business object for its four purchase control queries, and the Save click
    ''' uses it for both insert/update calls.
    ''' </summary>
    Dim objPCBL As New PurchaseControlBL
#End Region

    Public Sub LoadHeaderLock()
    End Sub

    ''' <summary>
    ''' On the first request the library dropdown is filled once and kept across postbacks by view
    ''' state. The search popup's type is set again on every request to match the Material/Labour
    ''' radio choice.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        If Not IsPostBack Then
            ' Adds the "multiple" attribute to the project list so the browser renders it as a
            ' multi-select. BindGrid reads every selected item from it.
            ProjectCheckList.Attributes.Add("multiple", "multiple")
            FillLibraryList()
        End If

        ' A radio value of 0 means Material; any other value is handled as Labour, and the same
        ' test is repeated in every handler below.
        If rbtnLibrary.SelectedItem.Value = 0 Then
            SearchPopUp.SearchType = UserControls_SearchPopup.enumSearchBoxType.PurchaseControlMaterial
        Else
            SearchPopUp.SearchType = UserControls_SearchPopup.enumSearchBoxType.PurchaseControlLabour
        End If

        LoadHeaderLock()
    End Sub
#Region "Functions"

    ''' <summary>
    ''' Loads one level of the material or labour tree for the given library. The default arguments
    ''' (no parent node, parent number 0, search id "-1") load the root level; the expand handler
    ''' passes a parent node to load that node's children. The search id is handed to the tree
    ''' control along with the list.
    ''' </summary>
    Private Sub PopulateTreeview_LibraryWise(ByVal intLibraryType As Integer, ByVal intLibraryNo As Integer, _
            Optional ByVal objParentNode As TreeNode = Nothing, Optional ByVal intParentNodeNo As Integer = 0, Optional ByVal strSearchNodeTreeID As String = "-1")
        Dim objMaterialLibraryBL As New MaterialLibraryBL
        ' Passes the library number to the search popup as its context key, so the popup follows
        ' whichever library was used last.
        Me.SearchPopUp.AutoExtenderContextKey = intLibraryNo
        'Check For Material Type
        If intLibraryType = 0 Then
            'Load Material Treeview
            Dim colMaterialList As List(Of MaterialLibrary) = Nothing
            colMaterialList = objMaterialLibraryBL.GetMaterialListLibraryWise(intLibraryNo, intParentNodeNo)
            tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.MaterialTreeview, colMaterialList, "~\Images\Material-Group.png", "~\Images\Material.png", objParentNode, strSearchNodeTreeID.ToString().Trim())
        Else
            'Load Labour Treeview
            Dim colLabourList As List(Of Labour) = Nothing
            Dim objLabourLibraryBL As New LabourLibraryBL
            colLabourList = objLabourLibraryBL.GetLabourNodeList(SessionManager.GUID, intLibraryNo, intParentNodeNo)
            tvw.PopulateHighriseEngineeringTreeview(UCHighriseEngineeringTreeview.TreeviewType.LabourTreeview, colLabourList, "~\Images\labour-Group.png", "~\Images\Labour.png", objParentNode, strSearchNodeTreeID.ToString().Trim())

        End If
    End Sub

    ''' <summary>
    ''' Fetches one page of purchase control rows for the selected tree node and projects, then
    ''' sizes the pager from the total count. It depends on the hidden fields that the node
    ''' selection handler fills: hdGroup, hdNodeSelected and hdTreeId. Rows can only show a tax
    ''' scheme dropdown once BindTaxSchemeName has cached the scheme list.
    ''' </summary>
    Private Sub BindGrid()
        PurchaseDetails.Visible = True
        Dim intStartIndex As Integer = GridViewPager1.PagerCurrentPage - GridViewPager1.DataContainerPageIndexPageNumberDifference
        objds = New DataSet
        Dim ProjName As String = ""

        Dim li As System.Web.UI.WebControls.ListItem
        Dim TotalNoOfRecords As Integer = 0

        ' Builds the project filter as a string that starts with a comma. For example, selected
        ' values 3 and 7 give ",3,7"; with nothing selected the string stays empty.
        If ProjectCheckList.Items.Count > 0 Then
            For Each li In ProjectCheckList.Items
                If (li.Selected) Then
                    ProjName += "," + li.Value()
                End If
            Next
        End If

        If rbtnLibrary.SelectedValue = 0 Then

            lblHead.Text = "Selected Material"
            lblMatLabName.Text = "Material Name"


            ' The first segment of the selected node's value decides the query. When it equals 51,
            ' the group query is used with the tree id and session GUID; otherwise the single-node
            ' query is used with the node number.
            If hdGroup.Value = 51 Then
                objds = objPCBL.GetMaterialGroupPurchaseControl(ProjName, hdTreeId.Value.Trim(), intStartIndex, GridViewPager1.PagerDataContainerSize, SessionManager.GUID)
            Else
                objds = objPCBL.GetMaterialPurchaseControl(ProjName, hdNodeSelected.Value, intStartIndex, GridViewPager1.PagerDataContainerSize)
            End If
        Else

            lblHead.Text = "Selected Labour"
            lblMatLabName.Text = "Labour Name"

            ' Same choice for labour, where the group query is used when the first segment equals
            ' 41.
            If hdGroup.Value = 41 Then
                objds = objPCBL.GetLabourGroupPurchaseControl(ProjName, hdTreeId.Value.Trim(), intStartIndex, GridViewPager1.PagerDataContainerSize, SessionManager.GUID)
            Else
                objds = objPCBL.GetLabourPurchaseControl(ProjName, hdNodeSelected.Value, intStartIndex, GridViewPager1.PagerDataContainerSize)
            End If
        End If
        ' The pager stays hidden unless a page of data is bound below.
        GridViewPager1.Visible = False
        TotalNoOfRecords = 0
        ' The total record count is read from the first cell of the second result table. If that
        ' table is missing or empty, the total stays 0.
        If objds.Tables.Count > 1 Then
            If objds.Tables(1) IsNot Nothing Then
                If objds.Tables(1).Rows.Count > 0 Then
                    TotalNoOfRecords = CInt(objds.Tables(1).Rows(0).Item(0))

                End If
            End If
        End If
        If objds.Tables(0).Rows.Count > 0 Then
            ' The grid is rebound only when the first table has more than 10 columns. With rows
            ' but fewer columns, the grid keeps its previous binding and the pager stays hidden.
            If objds.Tables(0).Columns.Count > 10 Then

                GridViewPager1.PagerRecordCount = TotalNoOfRecords
                gvPurchaseControl.DataSource = objds
                gvPurchaseControl.DataBind()
                ' These settings render the header row inside a thead section and the footer row
                ' inside a tfoot section.
                gvPurchaseControl.UseAccessibleHeader = True
                gvPurchaseControl.HeaderRow.TableSection = TableRowSection.TableHeader
                gvPurchaseControl.FooterRow.TableSection = TableRowSection.TableFooter
                ' The last page index is the total divided by the page size, rounded up. For
                ' example, 45 records with a page size of 10 give 4.5, which rounds up to 5.
                Dim MaxPage As Double = CDec(TotalNoOfRecords) / CDec(GridViewPager1.PagerDataContainerSize)
                Dim MaxPageIndex As Integer = CInt(Math.Ceiling(MaxPage))

                GridViewPager1.PagerMaxPageIndex = CInt(Math.Ceiling(MaxPage))
                GridViewPager1.Visible = True
            End If
        Else
            ' With no rows, the grid is bound to Nothing so that no earlier rows are left on
            ' screen.
            gvPurchaseControl.DataSource = Nothing
            gvPurchaseControl.DataBind()
            gvPurchaseControl.UseAccessibleHeader = True
        End If
    End Sub

    Protected Sub lnk_btnSelectprojects_Click(sender As Object, e As EventArgs) Handles lnk_btnSelectprojects.Click
        Try
            BindGrid()
            ''Call jQuery function to stored selected values.
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        Catch ex As Exception
            ''Store Exception Message
            Dim strAdditionalInfo As New StringBuilder
            ' Only the session user name is added to the logged details; the message itself is
            ' shown through ExceptionHandler.
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' The placeholder is inserted with the same text as its value, "-Select Library-". That is why
    ''' other handlers compare SelectedItem.Value against that string. If the library table has no
    ''' rows, the dropdown is left unbound.
    ''' </summary>
    Private Sub FillLibraryList()
        Dim DtblSector As DataTable
        Dim objLibraryMngBl As New LibraryManagerBL
        DtblSector = objLibraryMngBl.GetLibraryList(SessionManager.GUID)
        If DtblSector.Rows.Count > 0 Then
            ddlLibrary.DataSource = DtblSector
            ddlLibrary.DataTextField = DtblSector.Columns("Lib_Name").ToString()
            ddlLibrary.DataValueField = DtblSector.Columns("Lib_No").ToString()
            ddlLibrary.DataBind()
            ddlLibrary.Items.Insert(0, "-Select Library-")

        End If

    End Sub

#End Region
#Region "Treeview & Grid Events"

    ''' <summary>
    ''' Reloads the root of the tree for the newly chosen type. It hides the results panel and
    ''' clears the search text so nothing from the previous type stays on screen.
    ''' </summary>
    Protected Sub rbtnLibrary_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rbtnLibrary.SelectedIndexChanged
        Dim intLibraryNo As Integer
        ' Uses library 0 when nothing is chosen or the placeholder is chosen, so PopulateTreeview
        ' always receives a number.
        If ddlLibrary.SelectedValue = "" Or ddlLibrary.SelectedValue = "-Select Library-" Then
            intLibraryNo = 0
        Else
            intLibraryNo = Me.ddlLibrary.SelectedValue
        End If

        PopulateTreeview_LibraryWise(CInt(Me.rbtnLibrary.SelectedValue), intLibraryNo, Nothing, 0, "-1")
        PurchaseDetails.Visible = False
        Dim TextSearch As TextBox = CType(SearchPopUp.FindControl("txtsearch"), TextBox)
        TextSearch.Text = ""
    End Sub

    Protected Sub gvPurchaseControl_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvPurchaseControl.RowCreated
        If rbtnLibrary.SelectedValue = 1 Then
        End If
        ' Renames grid column 4 to match the chosen type. This runs for every created row, so the
        ' header follows the radio setting even when the grid is rebuilt on a paging postback.
        If rbtnLibrary.SelectedValue = 0 Then
            gvPurchaseControl.Columns(4).HeaderText = "Material"
        Else
            gvPurchaseControl.Columns(4).HeaderText = "Labour"
        End If
    End Sub

    Protected Sub tvw_UCHighriseEngineeringTreeview_TreeNode_Expand(ByVal objParentNode As System.Web.UI.WebControls.TreeNode, ByVal intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        If rbtnLibrary.SelectedValue = 0 Then
            Dim intSortOrderNo As Integer = 0
            ' Saves the expanded node's path before loading its children.
            hdNodePath.Value = objParentNode.ValuePath
            ' In material mode the dropdown value goes to CInt as it is, so it must already be
            ' numeric here.
            PopulateTreeview_LibraryWise(CInt(Me.rbtnLibrary.SelectedValue), CInt(ddlLibrary.SelectedItem.Value), objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value)
        Else
            hdNodePath.Value = objParentNode.ValuePath
            ' In labour mode the placeholder item's value is overwritten with 0 before conversion,
            ' so CInt succeeds when no library is chosen.
            If ddlLibrary.SelectedItem.Value = "-Select Library-" Then
                ddlLibrary.SelectedItem.Value = 0
            End If
            Dim intLibraryNo As Integer = CInt(ddlLibrary.SelectedItem.Value)
            If ddlLibrary.SelectedItem IsNot Nothing Then
                If ddlLibrary.SelectedItem.Value <> intLibraryNo Then
                    intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
                End If
            End If

            PopulateTreeview_LibraryWise(CInt(Me.rbtnLibrary.SelectedValue), intLibraryNo, objParentNode, intParentNodeNo, hdnSearchNodeTreeID.Value)
        End If
    End Sub

    ''' <summary>
    ''' Handles a click on a tree node. The node value must hold at least three parts separated by
    ''' semicolons: group code, node number and tree id. These parts are copied into hidden fields,
    ''' the pager is reset to its first page, the tax schemes are cached, and the grid is bound.
    ''' </summary>
    Protected Sub tvw_UCHighriseEngineeringTreeview_TreeNode_NodeSelected(ByVal objSelectedNode As System.Web.UI.WebControls.TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        lblMessage.Visible = False
        lblMessage.InnerText = ""
        Dim terms() As String
        ' ViewState("SaveRecord") is set only while SearchPopUp_SearchText_SearchSelected is
        ' repopulating the tree, and it is cleared right afterwards. So the Else branch runs only
        ' for selections raised during that call.
        If Me.ViewState("SaveRecord") Is Nothing Then
            If objSelectedNode IsNot Nothing Then
                terms = objSelectedNode.Value.Split(";")
                hdNodeSelected.Value = terms(1)

                hdNodePath.Value = objSelectedNode.ValuePath
                hdGroup.Value = terms(0)
                hdTreeId.Value = terms(2)
                GridViewPager1.SetPagerFirstPage()
                ' The tax scheme list must be cached before BindGrid, because each row's
                ' RowDataBound reads it from the cache.
                BindTaxSchemeName()
                BindGrid()
                lblName.Text = objSelectedNode.Text.Trim
                GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
            End If
        Else
            If objSelectedNode IsNot Nothing Then
                terms = objSelectedNode.Value.Split(";")
                ' During a search repopulation, only the node whose tree id equals the searched id
                ' loads the grid; all other nodes are ignored.
                If terms(2).ToString.Trim = Me.hdnSearchNodeTreeID.Value.ToString.Trim Then
                    hdNodeSelected.Value = terms(1)
                    hdNodePath.Value = objSelectedNode.ValuePath
                    hdGroup.Value = terms(0)
                    hdTreeId.Value = terms(2)
                    GridViewPager1.SetPagerFirstPage()
                    BindTaxSchemeName()
                    BindGrid()
                    lblName.Text = objSelectedNode.Text.Trim
                    GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
                End If
            End If
        End If

        ' Re-runs the client function pageLoadSearch after this postback, as the other grid
        ' refresh handlers also do.
        ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
    End Sub
    ''' <summary>
    ''' Fetches the tax schemes for the current session GUID and stores them in the application
    ''' cache under the fixed key "TaxSchemeList". The old entry is removed first, so every row
    ''' bound afterwards sees the fresh list.
    ''' </summary>
    Sub BindTaxSchemeName()
        ''This function is used to get list of tax scheme
        Try
            Dim objProjTaxSchemeBL As New TaxSchemeBL
            Dim collProjTaxSchemeId As List(Of TaxScheme)
            collProjTaxSchemeId = objProjTaxSchemeBL.GetTaxSchemeName(SessionManager.GUID)
            Me.Cache.Remove("TaxSchemeList")
            Me.Cache("TaxSchemeList") = collProjTaxSchemeId

        Catch ex As Exception
            ex.ToString()

        End Try
    End Sub
    ''' <summary>
    ''' For each data row, fills the tax scheme dropdown from the cached list and adds a "Select"
    ''' item with value 0 at the top. The saved scheme is then selected from the row's hidden field,
    ''' or "Select" when that field is empty. If the cached list is empty, the dropdown is left
    ''' unbound.
    ''' </summary>
    Protected Sub gvPurchaseControl_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvPurchaseControl.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                Dim ddlTaxScheme As DropDownList = TryCast(e.Row.FindControl("ddlTaxScheme"), DropDownList)
                Dim hdfTaxScheme As HiddenField = TryCast(e.Row.FindControl("hdfTaxScheme"), HiddenField)


                Dim collProjTaxSchemeId As List(Of TaxScheme) = CType(Me.Cache("TaxSchemeList"), List(Of TaxScheme))
                If collProjTaxSchemeId.Count > 0 Then
                    ddlTaxScheme.DataSource = collProjTaxSchemeId
                    ddlTaxScheme.DataTextField = "Tax_Scheme_Name"
                    ddlTaxScheme.DataValueField = "Tax_Scheme_Id"
                    ddlTaxScheme.DataBind()
                    Dim objControlListItem As ListItem = New ListItem()
                    objControlListItem.Value = 0
                    objControlListItem.Text = "Select"
                    ddlTaxScheme.Items.Insert(0, objControlListItem)
                    If hdfTaxScheme.Value <> "" Then
                        ddlTaxScheme.SelectedValue = hdfTaxScheme.Value
                    Else
                        ddlTaxScheme.SelectedValue = 0
                    End If
                End If
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Function to rebind data grid and pager when any control is clicked
    ''' </summary>
    ''' <remarks>When click on simple or advance search execute this function</remarks>
    Protected Sub GridViewPager_BindDataContainer() Handles GridViewPager1.BindDataContainer
        ' Leaving edit mode before the rebind means a paging change never opens a row for editing.
        gvPurchaseControl.EditIndex = -1
        BindGrid()
        ''Call jQuery function to stored selected values.
        ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
    End Sub

    ''' <summary>
    ''' Shows the message returned by the error handling service in the page label. If that call
    ''' fails, the raw error is written straight into the response as an HTML heading and text.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            lblMessage.Visible = True
            lblMessage.InnerText = Services.ErrorHandlingService(ex, strAdditionalInfo)
        Catch exError As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exError.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Saves every visible grid row with one insert/update call per row. The entries in each list
    ''' are positional, so adding, removing or moving an entry shifts every later value. Material
    ''' rows send 26 entries and labour rows send 12.
    ''' </summary>
    Protected Sub imgbtnSave_Click(sender As Object, e As EventArgs) Handles imgbtnSave.Click
        Dim insertList As ArrayList
        lblMessage.Visible = False
        lblMessage.InnerText = ""
        For Each objGridViewRow As GridViewRow In gvPurchaseControl.Rows
            insertList = New ArrayList
            Dim TextRate As TextBox = TryCast(objGridViewRow.FindControl("txtRate"), TextBox)

            Dim LabelProjectId As Label = TryCast(objGridViewRow.FindControl("lblProjId"), Label)
            Dim LabelMaterialId As Label = TryCast(objGridViewRow.FindControl("lblMaterialId"), Label)
            Dim LabelLabourId As Label = TryCast(objGridViewRow.FindControl("lblLabourId"), Label)
            Dim ddlTaxScheme As DropDownList = TryCast(objGridViewRow.FindControl("ddlTaxScheme"), DropDownList)
            Dim lblTaxAmount As Label = TryCast(objGridViewRow.FindControl("lblTaxAmount"), Label)
            Dim hdfTaxAmount As HiddenField = TryCast(objGridViewRow.FindControl("hdfTaxAmount"), HiddenField)
            Dim lblPriceIncludingTax As Label = TryCast(objGridViewRow.FindControl("lblPriceIncludingtax"), Label)
            Dim hdfPriceIncludingTax As HiddenField = TryCast(objGridViewRow.FindControl("hdfPriceIncludingtax"), HiddenField)
            ' Material mode. For a group node (hdGroup = 51), the list starts with 0, then the
            ' library, the row's material id and the row's project. For a single node, the node
            ' number takes the first and third positions.
            If rbtnLibrary.SelectedValue = 0 Then
                If hdGroup.Value = 51 Then
                    insertList.Add(0)
                    insertList.Add(ddlLibrary.SelectedItem.Value)
                    ' Val reads only the leading numeric part of the label text, so "12.5abc"
                    ' gives 12.5 and non-numeric text gives 0.
                    insertList.Add(Val(LabelMaterialId.Text))
                    insertList.Add(Val(LabelProjectId.Text))

                Else
                    insertList.Add(hdNodeSelected.Value)
                    insertList.Add(ddlLibrary.SelectedItem.Value)
                    insertList.Add(hdNodeSelected.Value)
                    insertList.Add(Val(LabelProjectId.Text))

                End If
                insertList.Add(1)
                insertList.Add(0)
                insertList.Add(0)
                insertList.Add(0)
                insertList.Add(0)
                insertList.Add(0)
                insertList.Add(0)
                insertList.Add(0)
                insertList.Add(Session("username"))
                insertList.Add(Session("CompName").ToString())
                insertList.Add(Now)
                insertList.Add(0)
                ' Empty hidden totals are sent as 0. Non-empty ones are sent as the raw string
                ' from the hidden field.
                If hdfPriceIncludingTax.Value = "" Then
                    insertList.Add(0)

                Else
                    insertList.Add(hdfPriceIncludingTax.Value)

                End If
                insertList.Add(0)
                insertList.Add(0)
                insertList.Add(0)
                insertList.Add(0)
                insertList.Add(0)
                insertList.Add(0)


                ' A blank rate is sent as 0; otherwise Val converts the typed text.
                If TextRate.Text.Trim = "" Then
                    insertList.Add(0)

                Else
                    insertList.Add(Val(TextRate.Text))
                End If
                ' Because "Select" carries value 0, a row with no scheme chosen sends 0 as its
                ' scheme.
                insertList.Add(ddlTaxScheme.SelectedItem.Value)
                If hdfTaxAmount.Value = "" Then
                    insertList.Add(0)
                Else
                    insertList.Add(hdfTaxAmount.Value)
                End If
                objPCBL.InsertUpdatePurchaseControl(insertList)
            Else
                ' Labour mode. For a group node (hdGroup = 41), the row's labour id is used;
                ' otherwise the selected node number is used. The project id follows.
                If hdGroup.Value = 41 Then
                    insertList.Add(Val(LabelLabourId.Text))
                Else
                    insertList.Add(hdNodeSelected.Value)
                End If
                insertList.Add(Val(LabelProjectId.Text))
                insertList.Add(1)
                insertList.Add(0)
                insertList.Add(0)
                If hdfPriceIncludingTax.Value = "" Then
                    insertList.Add(0)

                Else
                    insertList.Add(hdfPriceIncludingTax.Value)

                End If
                insertList.Add(Session("username"))
                insertList.Add(Session("CompName").ToString())
                insertList.Add(Now)
                If TextRate.Text.Trim = "" Then
                    insertList.Add(0)
                Else
                    insertList.Add(Val(TextRate.Text))
                End If
                insertList.Add(ddlTaxScheme.SelectedItem.Value)
                If hdfTaxAmount.Value = "" Then
                    insertList.Add(0)
                Else
                    insertList.Add(hdfTaxAmount.Value)
                End If
                objPCBL.InsertUpdateLabourControl(insertList)
            End If
            ' The success message is set inside the loop, so it appears only when the grid has at
            ' least one row.
            lblMessage.Visible = True
            lblMessage.InnerText = "Record(s) saved successfully!"
        Next
        ' After saving, the grid returns to page 1 and is reloaded so the stored values are shown.
        GridViewPager1.SetPagerFirstPage()
        BindGrid()
        GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)

        ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
    End Sub

    ''' <summary>
    ''' Reloads the tree root for the newly chosen library, hides the results, refreshes the project
    ''' lists and clears the search box.
    ''' </summary>
    Protected Sub ddlLibrary_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlLibrary.SelectedIndexChanged
        ' The placeholder's value is replaced with 0 so the CInt below does not fail.
        If ddlLibrary.SelectedItem.Value = "-Select Library-" Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        PopulateTreeview_LibraryWise(CInt(Me.rbtnLibrary.SelectedValue), CInt(ddlLibrary.SelectedItem.Value), Nothing, 0, "-1")

        PurchaseDetails.Visible = False
        fillprojectddl()
        Dim TextSearch As TextBox = CType(SearchPopUp.FindControl("txtsearch"), TextBox)
        TextSearch.Text = ""

    End Sub

    ''' <summary>
    ''' Loads the projects for the selected library and current user. They fill both the
    ''' single-select project dropdown and the multi-select list that BindGrid filters on. If no
    ''' projects are returned, neither list is changed.
    ''' </summary>
    Private Sub fillprojectddl()
        Dim DtblProject As DataTable
        If ddlLibrary.SelectedValue = "-Select Library-" Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        Dim intLibraryNo As Integer = CInt(ddlLibrary.SelectedItem.Value)
        Dim objPurchaseControlBL As New BusinessLogicLayer.PurchaseControlBL
        DtblProject = objPurchaseControlBL.GetProjectList(intLibraryNo, "", Session("UserId"), SessionManager.GUID)
        If DtblProject.Rows.Count > 0 Then
            ddlProject.DataSource = DtblProject
            ddlProject.DataTextField = DtblProject.Columns("ProjNM").ToString()
            ddlProject.DataValueField = DtblProject.Columns("ProjNo").ToString()
            ddlProject.DataBind()
            ' A "Select" entry is added at the top of the dropdown and its value is set to 0.
            ddlProject.Items.Insert(0, "Select")
            ddlProject.SelectedItem.Value = 0
            Dim x As ListItem
            ' Each project is appended to the multi-select list already selected, so BindGrid
            ' covers every project of the library by default.
            For Each dr As DataRow In DtblProject.Rows
                x = New ListItem(dr("ProjNM").ToString(), dr("ProjNo").ToString())
                x.Selected = True
                ProjectCheckList.Items.Add(x)

            Next

        End If


    End Sub

    ''' <summary>
    ''' BindGrid takes its projects from the multi-select list, not from this dropdown, so only a
    ''' rebind results from this change.
    ''' </summary>
    Protected Sub ddlProject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlProject.SelectedIndexChanged

        BindGrid()
    End Sub

    ''' <summary>
    ''' When a suggestion is picked in the search popup, the flag and the searched tree id are set,
    ''' and the tree is rebuilt from the root with that id. NodeSelected then loads the grid only
    ''' for the matching node, and the flag is cleared once the tree is rebuilt.
    ''' </summary>
    Protected Sub SearchPopUp_SearchText_SearchSelected() Handles SearchPopUp.SearchText_SearchSelected
        ''' This function is called on click of any auto extender values.Populate treeview.
        If ddlLibrary.SelectedItem.Value = "-Select Library-" Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        Dim intLibraryNo As Integer = CInt(ddlLibrary.SelectedItem.Value)
        Dim intLibraryType As Integer = CInt(Me.rbtnLibrary.SelectedItem.Value)
        If ddlLibrary.SelectedItem IsNot Nothing Then
            If ddlLibrary.SelectedItem.Value <> intLibraryNo Then
                intLibraryNo = Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If
        ' Nothing happens unless the popup returned a selected value.
        If Not Me.SearchPopUp.SelectedItemValue1 Is Nothing Then
            Me.ViewState("SaveRecord") = "SaveRecord"
            Me.hdnSearchNodeTreeID.Value = Me.SearchPopUp.SelectedItemValue1.ToString.Trim

            PopulateTreeview_LibraryWise(intLibraryType, intLibraryNo, Nothing, 0, Me.SearchPopUp.SelectedItemValue1.ToString.Trim)
            ' Clearing the flag stops later ordinary node clicks from being filtered by the
            ' searched id.
            Me.ViewState("SaveRecord") = Nothing
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "pageLoad", "pageLoadSearch();", True)
        End If

    End Sub
#End Region

End Class
