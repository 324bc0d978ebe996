' Code-behind for a page that links brands to a material or material group chosen from a library
' tree. Choosing a library loads the tree. Selecting a node, directly or through the search popup,
' stores the node's tree id in hdTreeId and its material number in ViewState, then fills
' gvMaterialBrand with pre-ticked brands. Ticked brands are gathered into a DataTable kept in
' Session("BrandDt") and shown in gvSelectedBrand. Save writes the ticked brands and deletes the
' unticked ones for hdTreeId, and Add always ends by running Save. A shared web method inserts or
' updates a brand record for client script.
Imports System.Web.UI
Imports AjaxControlToolkit
Imports System.Data.SqlClient
Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Text
Imports BusinessLogicLayer
Imports System.Data
Imports System.Configuration

Partial Class Master_Library_MaterialBrands
    Inherits PageBase
    ''' <summary>
    ''' One business-layer instance serves the save, insert and delete calls;
    ''' GetSelectedBrandMaterial declares its own local of the same name instead.
    ''' </summary>
    Dim objMaterialbrand As New BusinessLogicLayer.MaterialBrandBL()
    Dim objds As DataSet
    ''' <summary>
    ''' Used only by GetBrand1. The page object is rebuilt on every request, so this starts as
    ''' Nothing each time Save runs.
    ''' </summary>
    Dim dt1 As DataTable
    Dim mydatatable As DataTable
    ''' <summary>
    ''' On the first request, the library list is bound and a placeholder item goes in at index 0,
    ''' so the page opens with no library chosen and the tree loaded for library 0.
    ''' </summary>
    Protected Overrides Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        If Not IsPostBack Then
            SearchMaterialPopUp.SearchType = SearchPopup.Search_Type.Material
            FillLibraryList()
            ddlLibrary.Items.Insert(0, "--Select Library--")
            ddlLibrary.SelectedIndex = 0


            ' Items.Insert with a string gives the placeholder that same string as its value. It
            ' is overwritten with 0 so the integer library parameter below receives a number.
            If ddlLibrary.SelectedItem.Value = "--Select Library--" Then
                ddlLibrary.SelectedItem.Value = 0
            End If

            PopulateTreeview_LibraryWise(ddlLibrary.SelectedItem.Value)

            ' BrandDt is kept in the user's Session, and every first load replaces it with an empty table.
            Session.Remove("BrandDt")
            Session("BrandDt") = createTable()

        End If
    End Sub
    ''' <summary>
    ''' Loads every brand matching the search box, without the material or status filters that
    ''' GetSelectedBrandMaterial applies.
    ''' </summary>
    Private Sub BindGrid()
        Dim inti As Integer = 0
        objds = New DataSet()
        objds = objMaterialbrand.GetMaterialBrandPagewise(txtSearchName.Text)
        If objds.Tables(0).Rows.Count > 0 Then

            gvMaterialBrand.DataSource = objds
            gvMaterialBrand.DataBind()
            gvMaterialBrand.HeaderRow.TableSection = TableRowSection.TableHeader
        Else
            ' With no results, one blank row is added so the grid binds a row and HeaderRow exists
            ' for the TableSection line. AcceptChanges marks that row as unchanged.
            Dim dr As DataRow = objds.Tables(0).NewRow

            objds.Tables(0).Rows.Add(dr)
            objds.Tables(0).AcceptChanges()
            gvMaterialBrand.DataSource = objds
            gvMaterialBrand.DataBind()
            gvMaterialBrand.HeaderRow.TableSection = TableRowSection.TableHeader

        End If
        ' Re-runs the client function pageLoadSearch after a partial postback. Several handlers
        ' share the key "pageLoad", so a response registers it at most once.
        ScriptManager.RegisterStartupScript(Me.Page, Me.Page.GetType(), "pageLoad", "pageLoadSearch();", True)
    End Sub

    ''' <summary>
    ''' When the list comes back empty, nothing is bound, and Page_Load still inserts the
    ''' placeholder, which then is the only item.
    ''' </summary>
    Private Sub FillLibraryList()
        Dim objLibraryManagerBL As LibraryManagerBL = New LibraryManagerBL()
        Dim dtLibrary As DataTable
        dtLibrary = objLibraryManagerBL.GetLibraryList(SessionManager.GUID)

        If dtLibrary.Rows.Count > 0 Then
            ddlLibrary.DataSource = dtLibrary
            ' Columns(name).ToString() returns the column's name, so the text is Lib_Name and the
            ' value is Lib_No.
            ddlLibrary.DataTextField = dtLibrary.Columns("Lib_Name").ToString()
            ddlLibrary.DataValueField = dtLibrary.Columns("Lib_No").ToString()
            ddlLibrary.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Adds the user, company and project from Session to the error and shows the text returned by
    ''' the error service in lblMessage.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, ByVal strAdditionalInfo As String)
        Try
            Dim sb As New System.Text.StringBuilder()

            sb.Append("User=" & Session("username"))

            sb.Append("; CurrentCompany=" & Session("CurrentCompany"))

            sb.Append("; CurrentProject=" & Session("CurrentProject"))

            ' A Nothing argument would throw here, inside the Try, and the raw-HTML branch below
            ' would run instead.
            If strAdditionalInfo.Length > 0 Then
                sb.Append("; Additional Info=" & strAdditionalInfo)
            End If

            lblMessage.Visible = True
            lblMessage.InnerText = Services.ErrorHandlingService(ex, sb.ToString())
        Catch exc As Exception
            ' Used when building the context or calling the error service fails. The second
            ' exception is written straight into the response.
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exc.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Called with no parent node and parent number 0 to load the top level. The expand handler
    ''' passes the expanded node and its number, so children are fetched one expansion at a time.
    ''' </summary>
    Private Sub PopulateTreeview_LibraryWise(ByVal intLibraryNo As Integer, Optional ByVal objParentNode As TreeNode = Nothing, Optional intParentNodeNo As Integer = 0, Optional strSearchNodeTreeID As String = "-1")
        Dim objMaterialLibraryBL As MaterialLibraryBL = New MaterialLibraryBL()

        ' Gives the search popup's auto-complete the current library number as its context key.
        SearchMaterialPopUp.AutoExtenderContextKey = intLibraryNo

        Dim lstMaterialGroup As List(Of HighriseEntityFramework.MaterialLibrary) = Nothing
        lstMaterialGroup = objMaterialLibraryBL.GetMaterialListLibraryWise(intLibraryNo, intParentNodeNo)
        tvw.PopulateHighriseEngineeringTreeview( _
            UCHighriseEngineeringTreeview.TreeviewType.MaterialGroup, _
            lstMaterialGroup, _
            "~\Images\Material-Group.png", _
            "~\Images\Material.png", _
            objParentNode, _
            strSearchNodeTreeID.ToString().Trim())
    End Sub
    ''' <summary>
    ''' The placeholder's value is replaced by 0 here as well, so the comparison with 0 below
    ''' compares numbers.
    ''' </summary>
    Protected Sub ddlLibrary_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlLibrary.SelectedIndexChanged
        If ddlLibrary.SelectedItem.Value = "--Select Library--" Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        ' Library 0 still reloads the tree and clears the brand grid by binding an empty list.
        If ddlLibrary.SelectedItem.Value = 0 Then
            PopulateTreeview_LibraryWise(ddlLibrary.SelectedItem.Value)
            gvMaterialBrand.DataSource = New List(Of String)()
            gvMaterialBrand.DataBind()
            gvMaterialBrand.HeaderRow.TableSection = TableRowSection.TableHeader
        Else
            PopulateTreeview_LibraryWise(ddlLibrary.SelectedItem.Value)
            lblMaterialDetails.Text = ""
            ' A real library resets the chosen node, the selected-brands table and its grid, so
            ' brands from the previous library cannot be saved against the new tree.
            Session.Remove("BrandDt")
            Session("BrandDt") = createTable()
            gvSelectedBrand.DataSource = Nothing
            gvSelectedBrand.DataBind()
            hdTreeId.Value = ""
            ' Material 0, status 0, page 0 and no name filter fill the brand grid before any node
            ' is chosen.
            GetSelectedBrandMaterial(0, 0, 0, "")
        End If

    End Sub

    ''' <summary>
    ''' Needs a chosen node. It copies the ticked brands into the session table, shows them and
    ''' saves at once.
    ''' </summary>
    Protected Sub imgbtnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnAdd.Click
        lblMessage.Visible = False
        lblMessage.InnerText = ""
        If hdTreeId.Value = "" Then
            lblMessage.Visible = True
            lblMessage.InnerText = "Please select material or material group"
            Exit Sub
        End If
        GetBrand()
        ' GetBrand makes the label visible only when no brand is ticked. That is the signal to
        ' stop before binding and saving.
        If lblMessage.Visible Then Exit Sub
        gvSelectedBrand.DataSource = Session("BrandDt")
        gvSelectedBrand.DataBind()
        ' The Save handler runs with the same arguments, so adding also writes to the database.
        imgbtnSave_Click(sender, e)

    End Sub
    ''' <summary>
    ''' Builds the schema of the session table BrandDt: an Int32 brand id column "Brand" and a
    ''' string column "BrandName".
    ''' </summary>
    Private Function createTable() As DataTable
        Dim mydatatable As New DataTable()
        Dim dc As DataColumn
        dc = New DataColumn()
        dc.DataType = GetType(Int32)
        dc.ColumnName = "Brand"
        mydatatable.Columns.Add(dc)

        dc = New DataColumn()
        dc.DataType = GetType(String)
        dc.ColumnName = "BrandName"
        mydatatable.Columns.Add(dc)


        Return mydatatable
    End Function
    ''' <summary>
    ''' Rebuilds Session("BrandDt") from the ticked checkboxes on the current page of
    ''' gvMaterialBrand, or leaves a message when none is ticked.
    ''' </summary>
    Private Sub GetBrand()

        Dim chk As Boolean = False
        Session.Remove("BrandDt")
        lblMessage.Visible = False
        lblMessage.InnerText = ""
        Dim ds As New DataTable
        ' The session entry was removed just above, so this read gives Nothing and the table built
        ' below is always a new one.
        ds = Session("BrandDt")
        If ds Is Nothing Then
            ds = createTable()
        End If

        ' The first pass only checks whether any box is ticked. With none ticked, the session
        ' entry stays removed and the message is shown.
        For Each row As GridViewRow In gvMaterialBrand.Rows
            Dim chkBrand As CheckBox = TryCast(row.FindControl("chkBrand"), CheckBox)
            If chkBrand.Checked Then
                chk = True
            End If

        Next
        If chk = False Then
            lblMessage.Visible = True
            lblMessage.InnerText = "Select brand details"
            Exit Sub
        End If
        For Each row As GridViewRow In gvMaterialBrand.Rows
            Dim chkBrand As CheckBox = TryCast(row.FindControl("chkBrand"), CheckBox)
            Dim lblId As Label = TryCast(row.FindControl("lblId"), Label)
            Dim lblBrandname As Label = TryCast(row.FindControl("lblBrandname"), Label)

            Dim i As Integer

            If ds IsNot Nothing Then
                For i = 0 To ds.Rows.Count - 1
                    ' Names are compared after trimming. A name already in the table sends control
                    ' to outer, which ends the row loop and stores the table as it stands.
                    If ds.Rows(i)("BrandName").ToString().Trim() = lblBrandname.Text.Trim() Then
                        GoTo outer
                    End If
                Next
            End If
            If chkBrand.Checked Then
                Dim dr As DataRow = ds.NewRow()
                ' The Int32 column converts the label text. An id that is not numeric fails when
                ' the value is assigned.
                dr("Brand") = lblId.Text.Trim()
                dr("BrandName") = lblBrandname.Text.Trim()

                ds.Rows.Add(dr)
                ds.AcceptChanges()

            End If
        Next
outer:
        Session("BrandDt") = ds

    End Sub
    ''' <summary>
    ''' Mirrors GetBrand but keeps the unticked rows of the current grid page in the field dt1 and
    ''' stores them as BrandDt. It never sets lblMessage.
    ''' </summary>
    Private Sub GetBrand1()
        Session.Remove("BrandDt")

        If (dt1 Is Nothing) Then
            dt1 = createTable()
        End If

        For Each row As GridViewRow In gvMaterialBrand.Rows
            Dim chkBrand As CheckBox = TryCast(row.FindControl("chkBrand"), CheckBox)
            Dim lblId As Label = TryCast(row.FindControl("lblId"), Label)
            Dim lblBrandname As Label = TryCast(row.FindControl("lblBrandname"), Label)


            Dim i As Integer

            If dt1 IsNot Nothing Then
                For i = 0 To dt1.Rows.Count - 1
                    If dt1.Rows(i)("BrandName").ToString().Trim() = lblBrandname.Text.Trim() Then
                        GoTo outer
                    End If
                Next
            End If
            ' Only unticked rows are added. For example, of rows A ticked and B unticked, only B
            ' ends up in dt1.
            If chkBrand.Checked = False Then
                Dim dr As DataRow = dt1.NewRow()
                dr("Brand") = lblId.Text.Trim()
                dr("BrandName") = lblBrandname.Text.Trim()

                dt1.Rows.Add(dr)
                dt1.AcceptChanges()

            End If
        Next
outer:
        Session("BrandDt") = dt1

    End Sub

    ''' <summary>
    ''' Loads the children of an expanded tree node for the chosen library, treating the placeholder
    ''' as library 0.
    ''' </summary>
    Protected Sub tvw_UCHighriseEngineeringTreeview_TreeNode_Expand(ByVal parentNode As TreeNode, ByVal intParentNodeNo As Integer) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_Expand
        lblMessage.Visible = False
        lblMessage.InnerText = ""
        If ddlLibrary.SelectedItem.Value = "--Select Library--" Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        Dim intLibraryNo As Integer = ddlLibrary.SelectedItem.Value
        If ddlLibrary.SelectedItem IsNot Nothing Then
            If (ddlLibrary.SelectedItem.Value <> intLibraryNo) Then
                intLibraryNo = System.Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If
        ' hdTreeId is passed as the search id, so the node chosen last is handed to the tree
        ' control while it fills the branch.
        PopulateTreeview_LibraryWise(intLibraryNo, parentNode, intParentNodeNo, hdTreeId.Value)

    End Sub

    ''' <summary>
    ''' Records the chosen node as the material to edit and reloads its brands.
    ''' </summary>
    Protected Sub tvw_UCHighriseEngineeringTreeview_TreeNode_NodeSelected(ByVal objSelectedNode As TreeNode) Handles tvw.UCHighriseEngineeringTreeview_TreeNode_NodeSelected
        lblMessage.Visible = False
        lblMessage.InnerText = ""
        Dim str As String() = Nothing
        Dim pid As Integer
        Dim MatID As String = ""
        If Me.ViewState("SaveRecord") Is Nothing Then '' this code work for when we select and save from tree.
            If objSelectedNode IsNot Nothing Then
                ' Node values are split on semicolons. Field 1 must parse as an integer material
                ' number, and field 2 is the tree id, so "a;42;T7" gives MaterialNo 42 and
                ' hdTreeId "T7". A value with fewer than three parts throws.
                str = objSelectedNode.Value.Split(";")
                pid = Convert.ToInt32(str(1))
                Me.ViewState("MaterialNo") = pid
                hdTreeId.Value = str(2)
                hdnNodeValuePath.Value = objSelectedNode.ValuePath
                lblMaterialDetails.Text = objSelectedNode.Text
                ' Loads the brands with status 0. The status handler then reloads them with the
                ' status chosen in DropDownList1, so that filter decides what is finally shown.
                GetSelectedBrandMaterial(Convert.ToInt32(Me.ViewState("MaterialNo")), 0, 0, "")
                DropDownList1_SelectedIndexChanged(Me, System.EventArgs.Empty)
                MatID = str(2).ToString().Trim()
                ' Remembers the tree id so a later search-driven selection can be matched against
                ' it.
                hdnSearchNodeTreeID.Value = MatID
            End If
        Else ''this code work for save from search result.
            If objSelectedNode IsNot Nothing Then
                str = objSelectedNode.Value.Split(";")
                ' While the search handler has set SaveRecord, only the node whose tree id equals
                ' the searched id is accepted, and any other node is ignored.
                If str(2).ToString().Trim() = hdnSearchNodeTreeID.Value.ToString().Trim() Then
                    pid = Convert.ToInt32(str(1))
                    Me.ViewState("MaterialNo") = pid
                    hdTreeId.Value = str(2)
                    hdnNodeValuePath.Value = objSelectedNode.ValuePath
                    lblMaterialDetails.Text = objSelectedNode.Text
                    GetSelectedBrandMaterial(Convert.ToInt32(Me.ViewState("MaterialNo")), 0, 0, "")
                    DropDownList1_SelectedIndexChanged(Me, System.EventArgs.Empty)
                    MatID = str(2).ToString().Trim()
                End If
            End If
        End If
        ScriptManager.RegisterStartupScript(Me.Page, Me.Page.GetType(), "pageLoad", "pageLoadSearch();", True)
    End Sub

    ''' <summary>
    ''' Writes the ticked brands on the current page of gvSelectedBrand for the chosen node, then
    ''' deletes the unticked brands of gvMaterialBrand's current page.
    ''' </summary>
    Protected Sub imgbtnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgbtnSave.Click
        lblMessage.Visible = False
        lblMessage.InnerText = ""
        Dim materialID As String = String.Empty
        'Us hisab sa material group select kar k save karna hay
        If hdTreeId.Value <> "" Then
            ' The tree id is the key for the material or group in every insert and delete below.
            materialID = hdTreeId.Value

        Else
            lblMessage.Visible = True
            lblMessage.InnerText = "Please select material or material group"
            Exit Sub
        End If

        Dim dt As New DataTable
        ' Keeps a reference to the ticked-brands table before GetBrand1 replaces the session
        ' entry. It is put back below so that BrandDt again holds the ticked brands.
        dt = Session("BrandDt")

        ' Rows holds only the current page of gvSelectedBrand. Brands on other pages of the session
        ' table are not written in this pass.
        For i As Integer = 0 To gvSelectedBrand.Rows.Count - 1
            Dim lblId As String = DirectCast(gvSelectedBrand.Rows(i).FindControl("lblId1"), Label).Text.Trim()
            Dim lblBrandname As String = DirectCast(gvSelectedBrand.Rows(i).FindControl("lblBrandname1"), Label).Text.Trim()
            ' The delete runs before the insert for each material and brand pair, so that pair is
            ' first removed and then written again.
            objMaterialbrand.MaterialBrandDelete(materialID, Convert.ToInt32(lblId))
            objMaterialbrand.MaterialBrandInsert(materialID, Convert.ToInt32(lblId))


        Next
        ' Until the loop below ends, BrandDt and gvSelectedBrand hold the unticked brands instead of the ticked
        ' ones (the ticked ones are shown again after it). For example, a page showing A ticked, B unticked and C ticked inserts A and C
        ' above, then deletes B below.
        GetBrand1()
        gvSelectedBrand.DataSource = Session("BrandDt")
        gvSelectedBrand.DataBind()

        ' Each row now shows an unticked brand, and its link to the material is deleted.
        For i As Integer = 0 To gvSelectedBrand.Rows.Count - 1
            Dim lblId1 As String = DirectCast(gvSelectedBrand.Rows(i).FindControl("lblId1"), Label).Text.Trim()
            Dim lblBrandname1 As String = DirectCast(gvSelectedBrand.Rows(i).FindControl("lblBrandname1"), Label).Text.Trim()
            objMaterialbrand.MaterialBrandDelete(materialID, Convert.ToInt32(lblId1))


        Next
        Session("BrandDt") = dt
        gvSelectedBrand.DataSource = dt
        gvSelectedBrand.DataBind()


        ' Reloads the tree from the root with no search id, then expands it back to the saved
        ' node's value path so that node stays in view.
        PopulateTreeview_LibraryWise(ddlLibrary.SelectedValue, , , "-1") ''''''To refresh the tree after saving the brand

        If Not hdnNodeValuePath.Value Is Nothing Then
            Me.Page.MaintainScrollPositionOnPostBack = True
            tvw.ExpandTreeviewUptoValuePath(hdnNodeValuePath.Value)

        End If

        ' Shows a SweetAlert success box through ShowMessage.
        ShowMessage("Record saved successfully!", "success")

    End Sub
    ''' <summary>
    ''' Reloads the brand grid at the new page, keeping the current material and status. Paging does
    ''' not reapply the text in the search box.
    ''' </summary>
    Protected Sub gvMaterialBrand_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles gvMaterialBrand.PageIndexChanging
        ' Convert.ToUInt32 throws on a negative or non-numeric status value.
        Dim StatusID As Integer = Convert.ToUInt32(Me.DropDownList1.SelectedValue)
        GetSelectedBrandMaterial(Convert.ToUInt32(Me.ViewState("MaterialNo")), StatusID, e.NewPageIndex, "")
        ScriptManager.RegisterStartupScript(Me.Page, Me.Page.GetType(), "pageLoad", "pageLoadSearch();", True)
    End Sub

    ''' <summary>
    ''' Each data row's checkbox calls the client function Selectchildcheckboxes with the client id
    ''' of the header's select-all box.
    ''' </summary>
    Protected Sub gvMaterialBrand_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles gvMaterialBrand.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim chkAll As CheckBox = DirectCast(Me.gvMaterialBrand.HeaderRow.FindControl("chkBrandSelectAll"), CheckBox)
            Dim chkBrand As CheckBox = DirectCast(e.Row.FindControl("chkBrand"), CheckBox)
            ' Overwritten for every row, so after binding it holds the checkbox of the last data
            ' row.
            Session("checkBrandItem") = chkBrand
            chkBrand.Attributes.Add("onclick", "javascript:Selectchildcheckboxes('" + chkAll.ClientID + "');")
        End If
    End Sub
    Protected Sub gvSelectedBrand_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles gvSelectedBrand.PageIndexChanging
        gvSelectedBrand.PageIndex = e.NewPageIndex
        ' Paging rebinds from the session table. Its rows reflect the last add, save or remove.
        gvSelectedBrand.DataSource = Session("BrandDt")
        gvSelectedBrand.DataBind()
    End Sub

    ''' <summary>
    ''' The "Remove" command drops one brand from the session table and deletes its link to hdTreeId
    ''' in the database.
    ''' </summary>
    Protected Sub gvSelectedBrand_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles gvSelectedBrand.RowCommand
        lblMessage.Visible = False
        lblMessage.InnerText = ""
        If e.CommandName = "Remove" Then
            ' The LinkButton that raised the command sits inside its GridViewRow, so
            ' NamingContainer gives the row that holds the id label.
            Dim row As GridViewRow = DirectCast(DirectCast(e.CommandSource, LinkButton).NamingContainer, GridViewRow)

            Dim lblId As String = DirectCast(row.FindControl("lblId1"), Label).Text.Trim()
            Dim dt As New DataTable
            If Session("BrandDt") IsNot Nothing Then
                dt = (Session("BrandDt"))
                For i As Integer = 0 To dt.Rows.Count - 1
                    ' Compares the Int32 cell with the label's string through implicit conversion,
                    ' for example 17 and "17".
                    If dt.Rows(i)("Brand") = lblId Then
                        dt.Rows(i).Delete()
                        dt.AcceptChanges()
                        ' Delete followed by AcceptChanges removes the row at once and shortens
                        ' Rows. Leaving the loop here keeps i from indexing past the new end.
                        Exit For
                    End If
                Next
            End If
            ' The link is removed from the database even when the brand was not found in the
            ' table of this session.
            objMaterialbrand.MaterialBrandDelete(hdTreeId.Value, Convert.ToInt32(lblId))
            ' When Session had no table, the new empty table created above is stored, and the grid
            ' binds empty.
            Session("BrandDt") = dt
            gvSelectedBrand.DataSource = Session("BrandDt")
            gvSelectedBrand.DataBind()
            lblMessage.Visible = True
            lblMessage.InnerText = "Record deleted successfully!"
        End If
    End Sub
    ''' <summary>
    ''' Filters the brand list by the name in txtSearchName for the current material and status,
    ''' starting at page 0.
    ''' </summary>
    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSearch.Click
        lblMessage.Visible = False
        lblMessage.InnerText = ""
        GetSelectedBrandMaterial(Convert.ToUInt32(Me.ViewState("MaterialNo")), Me.DropDownList1.SelectedValue, 0, txtSearchName.Text)
    End Sub


    ''' <summary>
    ''' Registers a jQuery scroll handler that pins the header cells of table.gridview_style at 40px
    ''' from the top once the window scrolls past them. It stores each cell's left position and
    ''' width in attributes before fixing it in place.
    ''' </summary>
    Private Sub FreezeHeaderRowUponScroll()

        'Freeze the grid heading row.
        Dim script As String = "" & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "var gridview_header_top_position = 0;" & vbCrLf & "$(document).ready(function() {" & vbCrLf & " $(window).scroll(function() " & vbCrLf & "{" & vbCrLf & "try{" & vbCrLf & " var jHeaderRow = $('table.gridview_style tr th');" & vbCrLf & "if(gridview_header_top_position == 0)" & vbCrLf & " gridview_header_top_position = jHeaderRow.offset().top;" & vbCrLf & "" & vbCrLf & "if ($(window).scrollTop() >= gridview_header_top_position) " & vbCrLf & " {" & vbCrLf & " //Persist the value of the left, the width and save them in the attribute" & vbCrLf & "jHeaderRow.each(function() {" & vbCrLf & " var jHeaderCell = $(this);" & vbCrLf & "if(jHeaderCell.attr('orginal_left') == null) //Make sure the attribute is assigned in one time deal." & vbCrLf & "{" & vbCrLf & "var left = jHeaderCell.offset().left;" & vbCrLf & "var browserInfo = navigator.userAgent.toLowerCase();" & vbCrLf & "" & vbCrLf & "//The overlapping border between adjacent cells occurs." & vbCrLf & "//There is no absolute solution for that. Must apply the workaround for each browser." & vbCrLf & "if(browserInfo.indexOf('firefox') > -1) //For FireFox" & vbCrLf & "{" & vbCrLf & "jHeaderCell.attr('orginal_left', left - 1); //Must substract 1 pixel for FireFox" & vbCrLf & " jHeaderCell.attr('orginal_width', jHeaderCell.width());" & vbCrLf & "}" & vbCrLf & " else" & vbCrLf & "if(browserInfo.indexOf('ie') > -1 || browserInfo.indexOf('chrome') > -1 || browserInfo.indexOf('opera') > -1)" & vbCrLf & "{" & vbCrLf & "jHeaderCell.attr('orginal_left', left);" & vbCrLf & " //For browswers Chrome, Opera: Add up 1 pixel for the header cell's width" & vbCrLf & " jHeaderCell.attr('orginal_width', jHeaderCell.width() + 1);" & vbCrLf & " }" & vbCrLf & "else" & vbCrLf & "{" & vbCrLf & "jHeaderCell.attr('orginal_left', left);" & vbCrLf & "jHeaderCell.attr('orginal_width', jHeaderCell.width());" & vbCrLf & "}" & vbCrLf & "}" & vbCrLf & "});" & vbCrLf & "" & vbCrLf & "jHeaderRow.each(function() {" & vbCrLf & "var jHeaderCell = $(this);" & vbCrLf & "//var left = jHeaderCell.offset().left;" & vbCrLf & "" & vbCrLf & "jHeaderCell.css('position', 'fixed');" & vbCrLf & "jHeaderCell.css('top', '40px');" & vbCrLf & "" & vbCrLf & "//Restore the left and width after changing cell's position" & vbCrLf & "jHeaderCell.css('left', jHeaderCell.attr('orginal_left') + 'px');" & vbCrLf & "jHeaderCell.css('width', jHeaderCell.attr('orginal_width') + 'px');" & vbCrLf & "});" & vbCrLf & "}" & vbCrLf & "else" & vbCrLf & "{" & vbCrLf & "jHeaderRow.css('position', ''); //Put it back where the orginal position belongs" & vbCrLf & "jHeaderRow.css('top', gridview_header_top_position + 'px');" & vbCrLf & "}" & vbCrLf & "} catch(e) {alert(e);}" & vbCrLf & "});" & vbCrLf & "}); " & vbCrLf & "</script>" & vbCrLf & "    "
        ' The script string carries its own script tags, so addScriptTags is False.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "script_scroll", script, False)

    End Sub
    ''' <summary>
    ''' Reloads the brand grid at page 0 with the chosen status for the current material.
    ''' NodeSelected also calls it directly.
    ''' </summary>
    Protected Sub DropDownList1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DropDownList1.SelectedIndexChanged
        Dim StatusID As Integer = Convert.ToUInt32(Me.DropDownList1.SelectedValue)
        GetSelectedBrandMaterial(Convert.ToUInt32(Me.ViewState("MaterialNo")), StatusID, 0, "")
        ScriptManager.RegisterStartupScript(Me.Page, Me.Page.GetType(), "pageLoad", "pageLoadSearch();", True)
    End Sub
    ''' <summary>
    ''' Binds the same data as BindGrid, including the blank-row case, but without registering the
    ''' client script.
    ''' </summary>
    Protected Sub Bindata(ByVal str As String)
        Dim dt As New DataTable
        objds = New DataSet()
        objds = objMaterialbrand.GetMaterialBrandPagewise(txtSearchName.Text)
        If objds.Tables(0).Rows.Count > 0 Then

            gvMaterialBrand.DataSource = objds
            gvMaterialBrand.DataBind()
            gvMaterialBrand.HeaderRow.TableSection = TableRowSection.TableHeader
        Else
            Dim dr As DataRow = objds.Tables(0).NewRow

            objds.Tables(0).Rows.Add(dr)
            objds.Tables(0).AcceptChanges()
            gvMaterialBrand.DataSource = objds
            gvMaterialBrand.DataBind()
            gvMaterialBrand.HeaderRow.TableSection = TableRowSection.TableHeader

        End If

    End Sub
    'Bind Gridview with brand details
    Public Sub GetSelectedBrandMaterial(ByVal id As Integer, ByVal status As Integer, ByVal p As Integer, brandName As String)

        ' A new business-layer instance is created here and shadows the page field of the same
        ' name.
        Dim objMaterialbrand As MaterialBrandBL = New MaterialBrandBL()
        Dim dt As DataTable

        dt = New DataTable
        ' Brands are filtered by material number, status and name, and the user's GUID from
        ' SessionManager is passed along as well.
        dt = objMaterialbrand.GetBrandList(id, status, brandName, SessionManager.GUID)

        If dt.Rows.Count > 0 Then

            gvMaterialBrand.DataSource = dt

            ' The page index is set before DataBind so that the bind shows the requested page; an
            ' index past the last page is handled by the GridView.
            gvMaterialBrand.PageIndex = p
            gvMaterialBrand.DataBind()
            gvMaterialBrand.HeaderRow.TableSection = TableRowSection.TableHeader
            For Each row As GridViewRow In gvMaterialBrand.Rows

                Dim hdfMaterialNO As HiddenField = TryCast(row.FindControl("hdfMaterialNo"), HiddenField)
                Dim chkBrand As CheckBox = TryCast(row.FindControl("chkBrand"), CheckBox)
                ' A row whose hidden material number is anything but "0" starts ticked, and a row
                ' with "0" starts unticked.
                If hdfMaterialNO.Value <> "0" Then
                    chkBrand.Checked = True
                Else

                    chkBrand.Checked = False

                End If

            Next

        Else
            ' An empty list clears the grid while keeping the requested page index.
            gvMaterialBrand.DataSource = New List(Of String)()
            gvMaterialBrand.PageIndex = p
            gvMaterialBrand.DataBind()

        End If


    End Sub


    ''' <summary>
    ''' Page method called from client script as JSON. It returns "Success-" followed by the id from
    ''' BrandInsertUpdate, or the first SQL error message.
    ''' </summary>
    <WebMethod()> _
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function SaveBrand(ByVal Id As Integer, ByVal Brand As String) As String
        Dim RetID As String
        Dim outstring As String
        Dim mbrands As HighriseEntityFramework.MaterialBrands
        Dim mbrandsbl As MaterialBrandBL
        Try
            mbrands = New HighriseEntityFramework.MaterialBrands
            mbrandsbl = New MaterialBrandBL()
            mbrands.Id = Id
            mbrands.Brand = Brand
            ' Session values are read through HttpContext.Current because a Shared method has no
            ' page instance.
            mbrands.Guid = HttpContext.Current.Session("GUID")
            mbrands.UserName = HttpContext.Current.Session("username")
            RetID = mbrandsbl.BrandInsertUpdate(mbrands)
            outstring = "Success-" & RetID

        Catch ex As SqlException
            ' Only SqlException is caught. Any other exception propagates to the client call.
            outstring = ex.Errors(0).Message
        End Try
        Return outstring
    End Function

    ''' <summary>
    ''' When the search popup returns a material, the tree is rebuilt with that id as the search
    ''' target, and the chosen node becomes the material to save.
    ''' </summary>
    Protected Sub SearchMaterialPopUp_SearchText_SearchSelected() Handles SearchMaterialPopUp.SearchText_SearchSelected
        If (ddlLibrary.SelectedItem.Value = "--Select Library--") Then
            ddlLibrary.SelectedItem.Value = 0
        End If
        Dim intLibraryNo As Integer = ddlLibrary.SelectedItem.Value
        If ddlLibrary.SelectedItem IsNot Nothing Then
            If (ddlLibrary.SelectedItem.Value <> intLibraryNo) Then
                intLibraryNo = System.Convert.ToInt32(ddlLibrary.SelectedItem.Value)
            End If
        End If
        If SearchMaterialPopUp.SelectedItemValue1 IsNot Nothing Then
            ' The flag is set only while the tree repopulates, so a NodeSelected raised during
            ' that call takes the search branch. It is cleared right after.
            Me.ViewState("SaveRecord") = "SaveRecord"
            hdnSearchNodeTreeID.Value = SearchMaterialPopUp.SelectedItemValue1.ToString().Trim()
            hdTreeId.Value = SearchMaterialPopUp.SelectedItemValue1.ToString().Trim()
            PopulateTreeview_LibraryWise(intLibraryNo, Nothing, Nothing, SearchMaterialPopUp.SelectedItemValue1.ToString().Trim())
            Me.ViewState("SaveRecord") = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Shows a SweetAlert dialog with an empty title, the given text and the given type, such as
    ''' "success".
    ''' </summary>
    Protected Sub ShowMessage(ByVal Message As String, ByVal MessageType As String)
        Dim ModuleName As String = ConfigurationManager.AppSettings("ModuleName")
        ' Doubled braces are literal braces in String.Format, so "Saved" and "success" produce
        ' swal({title:'', text:'Saved', type:'success'});.
        Dim cstext1 As String = String.Format("swal({{title:'{0}', text:'{1}', type:'{2}'}});", "", Message, MessageType)
        Dim cstext As StringBuilder = New StringBuilder()
        cstext.Append("<script language='javascript'>")
        cstext.Append(cstext1)
        cstext.Append("</script>")

        ' The script tags are added by hand, so addScriptTags is False. The key "ajax" keeps this
        ' to one dialog per response.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ajax", cstext.ToString(), False)
    End Sub

End Class
