' Runs a project master page: a paged, searchable grid of projects, an add/edit form with lookup
' dropdowns, and an Excel export of the project list. On the first request it fills the lookups,
' sets default dates and binds the first grid page. Later postbacks switch between the list panel
' (divList) and the form panel (divAdd). The hidden field hdProjectNo carries the project being
' edited across postbacks and decides insert versus update on save. Grid Edit and Delete arrive
' through RowCommand, and the copy checkbox changes both the library source and the extra project
' number passed on save.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Linq
Imports BusinessLogicLayer
Imports HighriseEntityFramework
Imports System.Web.Profile
Imports System.Text
Imports System.Data
Imports System.Configuration
Imports System.Web.UI.WebControls.WebControl
Imports DataAccessLayer
Imports Newtonsoft.Json

Partial Class Master_Library_Project
    Inherits PageBase

    ''' <summary>
    ''' Business object created with each page instance; GetLibraryNoForProject is the only member
    ''' here that uses it.
    ''' </summary>
    Dim objTaskBL As TaskBL = New TaskBL()

    ''' <summary>
    ''' The base Page_Load runs first so that PageBase setup is done before any control is filled.
    ''' Everything else runs only on the first GET, because on postbacks the dropdowns, dates and
    ''' grid keep their values through view state.
    ''' </summary>
    Protected Overrides Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)

        Try
            If (Not IsPostBack) Then

                'Populate Dropdownlist
                Me.FillDropdownList()
                ' Default dates are today's date in dd/MM/yyyy, the same format GetProjectDetails
                ' writes back when a project is loaded.
                Me.txtSanctionDate.Text = Convert.ToDateTime(Now.Date).ToString("dd/MM/yyyy")
                Me.txtStartDate.Text = Convert.ToDateTime(Now.Date).ToString("dd/MM/yyyy")
                Me.txtFinishDate.Text = Convert.ToDateTime(Now.Date).ToString("dd/MM/yyyy")
                Me.txtRERARegDate.Text = Convert.ToDateTime(Now.Date).ToString("dd/MM/yyyy")
                ' The pager size and page must be reset before GetProjectList, which reads them to
                ' pick the page to fetch. PopulatePager runs after it because it needs the
                ' PagerRecordCount that GetProjectList sets.
                Me.GridViewPager1.PagerDataContainerSize = GridViewPager1.PagerInitialDataContainerSize
                GridViewPager1.PagerCurrentPage = GridViewPager1.FirstPage
                GetProjectList()
                GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)

                'Insert a blank selection in the Dropdown list 
                Dim objProj As ListItem = New ListItem()
                ' ddlProjects has no data items until a library is chosen, so at first it holds
                ' only this "0" placeholder. imgbtnSave_Click reads that value as "no source
                ' project".
                objProj.Text = "-- Select Project --"
                objProj.Value = 0
                Me.ddlProjects.Items.Insert(0, objProj)
            End If
        Catch ex As Exception
            ' Every handler on this page wraps its work the same way and passes the session user
            ' name as extra context for the error service.
            Dim strMessage As New StringBuilder
            strMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strMessage.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Turns an exception into a user-facing message through the error service and shows it as an
    ''' alert. If that path throws too, the inner exception text is written straight into the
    ''' response so the failure is still visible.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            Dim strMessage As String = Services.ErrorHandlingService(ex, strAdditionalInfo)

            Me.ShowMessage(strMessage, "error")
        Catch exInner As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + exInner.ToString())
        End Try

    End Sub

#Region "Populate Dropdown List"
    ''' <summary>
    ''' Binds the lookup dropdowns from a single data set, choosing each table by position: 0
    ''' companies, 2 and 3 the two category lists, 4 statuses, 5 local bodies and 6 states. A
    ''' dropdown gets its "0" placeholder at index 0 only when its table has rows. The save checks
    ''' on SelectedIndex = 0 depend on that placeholder, and so do the SelectedValue = 0 resets in
    ''' ClearControls and GetProjectDetails.
    ''' </summary>
    Private Sub FillDropdownList()
        Dim objBLProject = New ProjectBL()
        Dim objDsProject = New DataSet()
        Dim objDtProject = New DataTable()
        objDsProject = objBLProject.GetProjectMasterData(SessionManager.GUID)
        If Not objDsProject Is Nothing Then
            If objDsProject.Tables.Count > 0 Then

                If objDsProject.Tables(0).Rows.Count > 0 Then
                    Me.ddlCompany.DataSource = objDsProject.Tables(0)
                    Me.ddlCompany.DataValueField = objDsProject.Tables(0).Columns("Company_No").ToString
                    Me.ddlCompany.DataTextField = objDsProject.Tables(0).Columns("Name").ToString
                    Me.ddlCompany.DataBind()

                    Dim objCompany As ListItem = New ListItem()
                    objCompany.Text = "-- Select Company --"
                    objCompany.Value = 0
                    Me.ddlCompany.Items.Insert(0, objCompany)
                End If

                ' Bind Library Dropdowonlist
                GetLibrary()


                If objDsProject.Tables(2).Rows.Count > 0 Then
                    Me.ddlCategory1.DataSource = objDsProject.Tables(2)
                    Me.ddlCategory1.DataValueField = objDsProject.Tables(2).Columns("ProjCat_Id").ToString
                    Me.ddlCategory1.DataTextField = objDsProject.Tables(2).Columns("Category").ToString
                    Me.ddlCategory1.DataBind()

                    Dim objCategory As ListItem = New ListItem()
                    objCategory.Text = "-- Select Category 1 --"
                    objCategory.Value = 0
                    Me.ddlCategory1.Items.Insert(0, objCategory)
                End If

                If objDsProject.Tables(3).Rows.Count > 0 Then
                    Me.ddlCategory2.DataSource = objDsProject.Tables(3)
                    Me.ddlCategory2.DataValueField = objDsProject.Tables(3).Columns("ProjCat_Id").ToString
                    Me.ddlCategory2.DataTextField = objDsProject.Tables(3).Columns("Category").ToString
                    Me.ddlCategory2.DataBind()

                    Dim objCategory As ListItem = New ListItem()
                    objCategory.Text = "-- Select Category 2 --"
                    objCategory.Value = 0
                    Me.ddlCategory2.Items.Insert(0, objCategory)
                End If

                If objDsProject.Tables(4).Rows.Count > 0 Then
                    Me.ddlProjectStatus.DataSource = objDsProject.Tables(4)
                    Me.ddlProjectStatus.DataValueField = objDsProject.Tables(4).Columns("ProjStatus_Id").ToString
                    Me.ddlProjectStatus.DataTextField = objDsProject.Tables(4).Columns("ProjStatus").ToString
                    Me.ddlProjectStatus.DataBind()

                    Dim objProjStatus As ListItem = New ListItem()
                    objProjStatus.Text = "-- Select Status --"
                    objProjStatus.Value = 0
                    Me.ddlProjectStatus.Items.Insert(0, objProjStatus)
                End If


                If objDsProject.Tables(5).Rows.Count > 0 Then
                    Me.ddlLocalBody.DataSource = objDsProject.Tables(5)
                    Me.ddlLocalBody.DataValueField = objDsProject.Tables(5).Columns("Location_Id").ToString
                    Me.ddlLocalBody.DataTextField = objDsProject.Tables(5).Columns("Location_Name").ToString
                    Me.ddlLocalBody.DataBind()

                    Dim objLocalbody As ListItem = New ListItem()
                    objLocalbody.Text = "-- Select Local Body --"
                    objLocalbody.Value = 0
                    Me.ddlLocalBody.Items.Insert(0, objLocalbody)
                End If

                If objDsProject.Tables(6).Rows.Count > 0 Then
                    Me.ddlState.DataSource = objDsProject.Tables(6)
                    Me.ddlState.DataValueField = objDsProject.Tables(6).Columns("State_ID").ToString
                    Me.ddlState.DataTextField = objDsProject.Tables(6).Columns("State").ToString
                    Me.ddlState.DataBind()

                    Dim objState As ListItem = New ListItem()
                    objState.Text = "-- Select State --"
                    objState.Value = 0
                    Me.ddlState.Items.Insert(0, objState)

                End If

            End If
        End If
    End Sub
#End Region

#Region "Populate GridView"
    ''' <summary>
    ''' Fetches one page of projects filtered by the search box and binds the grid. The page index
    ''' passed is the pager's current page minus its DataContainerPageIndexPageNumberDifference.
    ''' Table 0 holds the page rows, and table 1, row 0, column 0 holds the total matching count.
    ''' </summary>
    Private Sub GetProjectList()
        Dim objBLProject = New ProjectBL()
        Dim objDsProject = New DataSet()

        Dim index As Integer
        index = GridViewPager1.PagerCurrentPage - GridViewPager1.DataContainerPageIndexPageNumberDifference

        objDsProject = objBLProject.GetAllProjects("", index, GridViewPager1.PagerDataContainerSize, Me.txtSearchName.Text.Trim, SessionManager.GUID, Session("UserId"))

        ' The pager stays hidden unless this page has rows, so an empty search shows no pager.
        GridViewPager1.Visible = False

        Dim recordCount As Integer = 0

        If objDsProject.Tables(1) IsNot Nothing Then
            If objDsProject.Tables(1).Rows.Count > 0 Then
                recordCount = objDsProject.Tables(1).Rows(0)(0)

            End If
        End If

        If objDsProject.Tables(0).Rows.Count > 0 Then
            GridViewPager1.PagerRecordCount = recordCount
            gvProjects.DataSource = objDsProject
            gvProjects.DataBind()
            gvProjects.HeaderRow.TableSection = TableRowSection.TableHeader 'Display Header Row while Scrolling GridView

            ' Page count is the total divided by the page size, rounded up. For example, 45
            ' records with a size of 10 gives 4.5, so the pager's max page index is 5.
            Dim temppagecount As Double = Convert.ToDouble(CDec(recordCount) / GridViewPager1.PagerDataContainerSize)
            Dim pagecount As Integer = System.Math.Ceiling(temppagecount)
            GridViewPager1.PagerMaxPageIndex = System.Math.Ceiling(temppagecount)

            GridViewPager1.Visible = True
        Else


            'Bind Blank Gridview
            Me.gvProjects.DataSource = New List(Of String)()
            Me.gvProjects.DataBind()
            Dim pagevar As String = "<script language ='javascript' type ='text/javascript'>updateTbl()</script>"
            Page.ClientScript.RegisterStartupScript([GetType](), "r", pagevar)

        End If

    End Sub
#End Region

#Region "Populate Project Details"
    ''' <summary>
    ''' Fills the form from the first row returned for the project number and does nothing if no row
    ''' comes back. Library, company and state are selected and then disabled, so an existing
    ''' project keeps them. The lock stays until ClearControls re-enables the dropdowns.
    ''' </summary>
    Private Sub GetProjectDetails(ByVal intProjectNo As Integer)
        Dim dtProject As DataTable
        Dim objBLProject As ProjectBL
        Dim drProject As DataRow
        objBLProject = New ProjectBL()
        dtProject = objBLProject.GetProjectDetails(intProjectNo)
        If dtProject.Rows.Count > 0 Then
            drProject = dtProject.Rows(0)
            Me.hdProjectNo.Value = drProject("Projno").ToString().Trim()
            Me.txtName.Text = drProject("Projnm").ToString.Trim
            If ddlLibrary.Items.FindByValue(drProject("Lib_No")) IsNot Nothing Then
                ddlLibrary.SelectedValue = drProject("Lib_No")
                ddlLibrary.Enabled = False
            End If
            If ddlCompany.Items.FindByValue(drProject("Company_No")) IsNot Nothing Then
                ddlCompany.SelectedValue = drProject("Company_No")
                ddlCompany.Enabled = False
            End If
            ' A null state selects the placeholder. A state found in the list is selected and
            ' locked, while one missing from the list is left as it is here. The second state
            ' block below then falls back to the placeholder.
            If IsDBNull(drProject("State_Id")) Then
                ddlState.SelectedValue = 0
            Else
                If Me.ddlState.Items.FindByValue(drProject("State_Id")) IsNot Nothing Then
                    Me.ddlState.SelectedValue = drProject("State_Id")
                    Me.ddlState.Enabled = False
                End If
            End If
            Me.txtProjectAddress.Text = drProject("Address").ToString.Trim
            Me.txtEngineerInCharge.Text = drProject("Engineer_In_Charge").ToString.Trim
            If Not IsDBNull(drProject("Startdt")) Then
                Me.txtStartDate.Text = Convert.ToDateTime(drProject("Startdt")).ToString("dd/MM/yyyy")
            End If
            Me.txtArchitect.Text = drProject("Architect1").ToString.Trim
            Me.txtStructuralConsultant.Text = drProject("Structural1").ToString.Trim
            Me.txtLegalAdv.Text = drProject("Legal_Adv").ToString.Trim
            Me.ddlProjectStatus.SelectedValue = drProject("Proj_Status").ToString.Trim
            Me.txtLegalAddress.Text = drProject("Legal_Address").ToString.Trim
            Me.txtSiteContactNo.Text = drProject("Site_ContactNo").ToString.Trim
            Me.txtPlotSpec.Text = drProject("Plot_Specification").ToString.Trim
            Me.txtJobNo.Text = drProject("Job_No").ToString.Trim
            Me.txtCSTNo.Text = drProject("CST_No").ToString.Trim
            Me.txtVatNo.Text = drProject("VAT_No").ToString.Trim
            Me.txtECCNo.Text = drProject("ECC_No").ToString.Trim
            ' Areas are shown with two decimals; for example, a stored 1234.5 is displayed as
            ' "1234.50".
            Me.txtBuiltupArea.Text = Format(drProject("Builtup_Area"), "#0.00")
            Me.txtSaleableArea.Text = Format(drProject("Saleable_Area"), "#0.00")
            Me.txtCarpetArea.Text = Format(drProject("Carpet_Area"), "#0.00")
            Me.txtTDR.Text = Format(drProject("TDR_Area"), "#0.00")

            ' Categories and local body fall back to the "0" placeholder when the stored id is not
            ' among the list items. A null local body leaves that dropdown's current selection
            ' untouched.
            If ddlCategory1.Items.FindByValue(drProject("ProjCat_Id1")) IsNot Nothing Then
                Me.ddlCategory1.SelectedValue = drProject("ProjCat_Id1")
            Else
                Me.ddlCategory1.SelectedValue = 0
            End If
            If ddlCategory2.Items.FindByValue(drProject("ProjCat_Id2")) IsNot Nothing Then
                Me.ddlCategory2.SelectedValue = drProject("ProjCat_Id2")
            Else
                Me.ddlCategory2.SelectedValue = 0
            End If
            If Not IsDBNull(drProject("Location_Id")) Then

                If ddlLocalBody.Items.FindByValue(drProject("Location_Id")) IsNot Nothing Then
                    Me.ddlLocalBody.SelectedValue = drProject("Location_Id")
                Else
                    Me.ddlLocalBody.SelectedValue = 0
                End If

            End If


            ' Local body stays editable on edit, unlike library, company and state. A successful
            ' save disables it again.
            Me.ddlLocalBody.Enabled = True
            If IsDBNull(drProject("State_Id")) Then
                ddlState.SelectedValue = 0
            Else
                If Me.ddlState.Items.FindByValue(drProject("State_Id")) IsNot Nothing Then
                    Me.ddlState.SelectedValue = drProject("State_Id")
                Else
                    Me.ddlState.SelectedValue = 0
                End If
            End If
            Me.txtRERARegNo.Text = drProject("RERA_RegNo").ToString.Trim
            ' A null RERA date shows today's date, so saving without changing the field stores
            ' today.
            If IsDBNull(drProject("RERA_RegDate")) Then
                Me.txtRERARegDate.Text = Convert.ToDateTime(Date.Today).ToString("dd/MM/yyyy")
            Else
                Me.txtRERARegDate.Text = Convert.ToDateTime(drProject("RERA_RegDate")).ToString("dd/MM/yyyy")
            End If


            Me.txtPlotArea.Text = Format(drProject("Plot_Area"), "#0.00")
            Me.txtFSI.Text = Format(drProject("FSI"), "#0.00")
            Me.txtSanctionDate.Text = Convert.ToDateTime(drProject("ProjSanction_Date")).ToString("dd/MM/yyyy")

            Me.txtSanctionNo.Text = drProject("ProjSanction_No").ToString.Trim
            If Not IsDBNull(drProject("Finish_Date")) Then
                Me.txtFinishDate.Text = Convert.ToDateTime(drProject("Finish_Date")).ToString("dd/MM/yyyy")
            End If

        End If
    End Sub
#End Region

#Region "Project Add / Edit"
    ''' <summary>
    ''' Validates the form, builds a Project from the controls and inserts or updates it through
    ''' ProjectBL. It then writes user rights for the session role and returns to the list. Each
    ''' failed check shows one error and exits before anything is saved.
    ''' </summary>
    Protected Sub imgbtnSave_Click(sender As Object, e As EventArgs) Handles imgbtnSave.Click
        Try
            Dim ProjectNameNo As Integer
            Dim objBLProject = New ProjectBL()
            Dim objProject = New Project
            If Me.txtName.Text.Trim = "" Then
                ShowMessage("Please enter project name", "error")
                Exit Sub
            End If

            ' Index 0 is the "0" placeholder added when the list was bound, so selecting it counts
            ' as "nothing chosen".
            If Me.ddlCompany.SelectedIndex = 0 Then
                ShowMessage("Please Select Company", "error")
                Exit Sub
            End If

            If Me.ddlLibrary.SelectedIndex = 0 Then
                ShowMessage("Please Select Library", "error")
                Exit Sub
            End If
            If Me.ddlState.SelectedIndex = 0 Then
                ShowMessage("Please Select State", "error")
                Exit Sub
            End If


            ' An empty (or, after New/Reset, "0") hidden project number means a new record. The
            ' duplicate-name check runs only on this branch, so edits are not re-checked.
            If hdProjectNo.Value = "" OrElse hdProjectNo.Value = "0" Then
                objProject.ProjectNo = 0
                Dim isNameExists As Boolean = objBLProject.CheckProjectNameAvailable(Me.txtName.Text.Trim, SessionManager.GUID)
                If isNameExists Then
                    ShowMessage("Project name already exists", "error")
                    Exit Sub
                End If
            Else
                objProject.ProjectNo = hdProjectNo.Value
            End If

            objProject.ProjectName = Me.txtName.Text
            objProject.ProjectShortName = Me.txtshorname.Text.Trim


            If chkbudgetlock.Checked = True Then
                objProject.IsBudgetLock = 1
            Else
                objProject.IsBudgetLock = 0
            End If

            objProject.LibraryNo = ddlLibrary.SelectedItem.Value
            objProject.CompanyNo = ddlCompany.SelectedItem.Value
            objProject.Address = Me.txtProjectAddress.Text.Trim

            objProject.EngineerInCharge = Me.txtEngineerInCharge.Text
            ' An empty date field is stored as 1900/01/01. Otherwise the text is parsed with
            ' Convert.ToDateTime under the current culture, rewritten as yyyy/MM/dd and parsed
            ' again with CDate. The same pattern is used for the sanction and finish dates.
            If Me.txtStartDate.Text.Trim = "" Then
                objProject.Startdt = CDate("1900/01/01")
            Else
                objProject.Startdt = CDate(Convert.ToDateTime(Me.txtStartDate.Text.Trim).ToString("yyyy/MM/dd"))
            End If
            objProject.LevelCount = 0
            objProject.Architect1 = Me.txtArchitect.Text
            objProject.Structural1 = Me.txtStructuralConsultant.Text
            objProject.LegalAdv = Me.txtLegalAdv.Text
            ' SelectedIndex is -1 only when the dropdown has no items at all, for example when its
            ' lookup table was empty. In that case 0 is stored, like the placeholder.
            If Me.ddlProjectStatus.SelectedIndex = -1 Then
                objProject.ProjStatus = 0
            Else
                objProject.ProjStatus = Me.ddlProjectStatus.SelectedItem.Value
            End If
            objProject.LegalAddress = Me.txtLegalAddress.Text
            objProject.SiteContactNo = Me.txtSiteContactNo.Text
            objProject.PlotSpecification = Me.txtPlotSpec.Text
            objProject.JobNo = Me.txtJobNo.Text
            objProject.CSTNo = Me.txtCSTNo.Text
            objProject.VATNo = Me.txtVatNo.Text
            objProject.ECCNo = Me.txtECCNo.Text
            ' Val reads the leading number and ignores anything after it, so "12.5 sq" gives 12.5,
            ' while "" or "abc" gives 0.
            objProject.BuiltupArea = Val(Me.txtBuiltupArea.Text)
            objProject.SaleableArea = Val(Me.txtSaleableArea.Text)
            objProject.CarpetArea = Val(Me.txtCarpetArea.Text)
            objProject.TDRArea = Val(Me.txtTDR.Text)


            If Me.ddlCategory1.SelectedIndex = -1 Then
                objProject.ProjCatId1 = 0
            Else
                objProject.ProjCatId1 = Me.ddlCategory1.SelectedItem.Value
            End If

            If Me.ddlCategory2.SelectedIndex = -1 Then
                objProject.ProjCatId2 = 0
            Else
                objProject.ProjCatId2 = Me.ddlCategory2.SelectedItem.Value
            End If

            If Me.ddlLocalBody.SelectedIndex = -1 Then
                objProject.LocationId = 0
            Else
                objProject.LocationId = Me.ddlLocalBody.SelectedItem.Value
            End If

            objProject.PlotArea = Val(Me.txtPlotArea.Text)
            objProject.FSI = Val(Me.txtFSI.Text)
            If Me.txtSanctionDate.Text.Trim = "" Then
                objProject.ProjSanctionDate = CDate("1900/01/01")
            Else
                objProject.ProjSanctionDate = CDate(Convert.ToDateTime(Me.txtSanctionDate.Text.Trim).ToString("yyyy/MM/dd"))
            End If

            objProject.ProjSanctionNo = Me.txtSanctionNo.Text

            If Me.txtFinishDate.Text.Trim = "" Then
                objProject.FinishDate = CDate("1900/01/01")
            Else
                objProject.FinishDate = CDate(Convert.ToDateTime(Me.txtFinishDate.Text.Trim).ToString("yyyy/MM/dd"))
            End If

            objProject.StateId = ddlState.SelectedValue
            objProject.RERARegNo = Me.txtRERARegNo.Text.Trim

            If Me.txtRERARegDate.Text = "" Then
                ' Unlike the other dates, an entered RERA date goes straight through CDate under
                ' the current culture, without the yyyy/MM/dd round trip.
                objProject.RERARegDate = CDate(Convert.ToDateTime((Now.Date)).ToString("dd/MM/yyyy"))
            Else
                objProject.RERARegDate = CDate(Me.txtRERARegDate.Text.Trim)
            End If

            ' ddlProjects has an empty selected value when it has no items, for example when a
            ' library was never chosen. In that case ProjectNameNo keeps its default 0. Otherwise
            ' it holds the chosen source project.
            If (ddlProjects.SelectedValue = "") Then
                ddlProjects.SelectedValue = 0
            Else
                ProjectNameNo = CInt(ddlProjects.SelectedValue)
            End If

            Dim CompanyName As String = System.Web.HttpContext.Current.Session("CompName")
            ' Insert or update runs only when the session holds a role name. Without it,
            ' nothing is saved and no rights are written.
            If Not Session("RoleName") Is Nothing Then
                If (chkExiProject.Checked = True) Then
                    ' The fourth argument is 1 when the copy checkbox is ticked and 0 otherwise,
                    ' and ProjectNameNo goes with it in both cases. The returned value replaces
                    ' hdProjectNo and is used as the project number for the rights call below.
                    hdProjectNo.Value = objBLProject.InsertUpdateProject(objProject, Session("username"), SessionManager.GUID, 1, ProjectNameNo, CompanyName)

                Else
                    hdProjectNo.Value = objBLProject.InsertUpdateProject(objProject, Session("username"), SessionManager.GUID, 0, ProjectNameNo, CompanyName)

                End If
            Else
                ShowMessage("Record not saved", "error")
                Exit Sub
            End If

            If Not hdProjectNo.Value Is Nothing Then

                ' Writes rights for the session's RoleId against the project number just returned
                ' by the save.
                objBLProject.UserRightsInsertUpdate_ByRoleID(0, Session("RoleId"), 1, 0, hdProjectNo.Value, 1, "")

            End If
            ShowMessage("Record saved successfully!", "success")
            ' The dropdowns are locked and Save is disabled. The Cancel handler then shows the
            ' list again and refreshes the grid, so the saved project appears in it. Only
            ' ClearControls, through New or Reset, unlocks these controls again.
            Me.ddlLibrary.Enabled = False
            Me.ddlCompany.Enabled = False
            Me.ddlState.Enabled = False
            Me.ddlLocalBody.Enabled = False
            imgbtnSave.Enabled = False
            divList.Visible = False
            Me.divAdd.Visible = True
            imgbtnCancel_Click(sender, e)
        Catch ex As Exception
            Dim strMessage As New StringBuilder
            strMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strMessage.ToString)
        End Try
    End Sub
#End Region

#Region "Clear Control Values"
    ''' <summary>
    ''' Clears every control on the page through CommonFunctions.ClearControl, then puts the
    ''' dropdowns back on their "0" placeholders. It also resets hdProjectNo so the next save is
    ''' treated as a new project, and re-enables the dropdowns that an edit or save locked.
    ''' </summary>
    Private Sub ClearControls()
        CommonFunctions.ClearControl(Page.Controls)
        Me.ddlLibrary.SelectedValue = 0
        Me.ddlCompany.SelectedValue = 0
        Me.ddlProjectStatus.SelectedValue = 0
        Me.ddlCategory1.SelectedValue = 0
        Me.ddlCategory2.SelectedValue = 0
        Me.ddlLocalBody.SelectedValue = 0
        ' These dates use VB's default Date-to-String conversion for the current culture, not the
        ' explicit dd/MM/yyyy format that Page_Load uses.
        Me.txtSanctionDate.Text = Now.Date
        Me.txtStartDate.Text = Now.Date
        Me.txtFinishDate.Text = Now.Date

        Me.txtName.Focus()
        hdProjectNo.Value = ""
        Me.hdProjectNo.Value = 0
        ddlLibrary.Enabled = True
        ddlCompany.Enabled = True
        ddlState.Enabled = True
        ddlLocalBody.Enabled = True
    End Sub
#End Region

#Region "Button Click Events"
    Protected Sub imgbtnReset_Click(ByVal sender As Object, e As EventArgs) Handles imgbtnReset.Click
        Try

            ClearControls()
            ' The collapsible panel is expanded both on the server and in its client state, so it
            ' stays open after the postback.
            ProjectCPExtender.Collapsed = False
            ProjectCPExtender.ClientState = False
        Catch ex As Exception
            Dim strMessage As New StringBuilder
            strMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strMessage.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the grid's Edit and Delete link buttons. The row is found through the button's
    ''' NamingContainer, and the project id is read from that row's lblProjectId label.
    ''' Convert.ToInt32 throws on a non-numeric id, and the outer handler reports it.
    ''' </summary>
    Protected Sub gvProjects_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles gvProjects.RowCommand
        Try
            If (e.CommandName = "Edit") Then
                Dim row As GridViewRow = CType(CType(e.CommandSource, LinkButton).NamingContainer, GridViewRow)

                Dim strProjectId As String = CType(row.FindControl("lblProjectId"), Label).Text.Trim



                hdProjectNo.Value = Convert.ToInt32(strProjectId)

                Me.GetProjectDetails(hdProjectNo.Value)

                divList.Visible = False
                divAdd.Visible = True
                imgbtnSave.Enabled = True
                ProjectCPExtender.Collapsed = False
                ProjectCPExtender.ClientState = False

                ' The copy-existing-project option only applies to new projects, so it is hidden
                ' while editing.
                chkExiProject.Visible = False
                lblcopyprj.Visible = False

            ElseIf (e.CommandName = "Delete") Then
                Dim row As GridViewRow = CType(CType(e.CommandSource, LinkButton).NamingContainer, GridViewRow)
                Dim strProjectId As String = CType(row.FindControl("lblProjectId"), Label).Text.Trim
                Dim strProjectName As String = CType(row.FindControl("lblProjectName"), Label).Text.Trim
                hdProjectNo.Value = Convert.ToInt32(strProjectId)

                Try
                    Dim objBLProject = New ProjectBL()
                    Dim DtCheckTask As New DataTable
                    If hdProjectNo.Value = "" Then
                        ShowMessage("Please Select project ", "error")
                        Exit Sub
                    End If
                    ' A project with rows returned by CheckProjectIsUsed is not deleted, and the
                    ' user is told to remove its tasks first.
                    DtCheckTask = objBLProject.CheckProjectIsUsed(hdProjectNo.Value)
                    If DtCheckTask.Rows.Count > 0 Then
                        ShowMessage("Please delete all tasks under the project before deleting Project.", "error")
                        Exit Sub
                    End If
                    ' After the delete the grid is refreshed on the current pager page, and the
                    ' form is cleared so hdProjectNo no longer points at the deleted project.
                    objBLProject.DeleteProject(hdProjectNo.Value, "", Session("UserId"))
                    GetProjectList()
                    ClearControls()
                    txtName.Focus()
                    ShowMessage(strProjectName & "  Project Deleted Successfully!", "success")
                Catch ex As Exception
                    Dim strMessage As New StringBuilder
                    strMessage.Append("User=" & Session("username"))
                    ExceptionHandler(ex, strMessage.ToString)
                End Try
            End If
        Catch ex As Exception
            Dim strMessage As New StringBuilder
            strMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strMessage.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns to the list panel and reloads the current grid page. imgbtnSave_Click also calls it
    ''' after a successful save.
    ''' </summary>
    Protected Sub imgbtnCancel_Click(sender As Object, e As EventArgs) Handles imgbtnCancel.Click
        Try
            divList.Visible = True
            divAdd.Visible = False
            GetProjectList()

        Catch ex As Exception
            Dim strMessage As New StringBuilder
            strMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strMessage.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shows an empty form for a new project. It clears hdProjectNo through ClearControls and makes
    ''' the copy-existing-project option visible again.
    ''' </summary>
    Protected Sub imgbtnNew_Click(sender As Object, e As EventArgs) Handles imgbtnNew.Click
        Try
            divList.Visible = False
            divAdd.Visible = True
            imgbtnSave.Enabled = True
            ClearControls()
            ProjectCPExtender.Collapsed = False
            ProjectCPExtender.ClientState = False
            chkExiProject.Visible = True
            lblcopyprj.Visible = True
        Catch ex As Exception
            Dim strMessage As New StringBuilder
            strMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strMessage.ToString)
        End Try
    End Sub
#End Region

#Region "GridView Event"
    ''' <summary>
    ''' GridView raises RowEditing and RowDeleting for commands named "Edit" and "Delete", and it
    ''' throws if those events are not handled. These empty handlers stop that, while the actual
    ''' work is done in RowCommand.
    ''' </summary>
    Protected Sub gvProjects_RowEditing(sender As Object, e As GridViewEditEventArgs) Handles gvProjects.RowEditing
    End Sub

    Protected Sub gvProjects_RowDeleting(sender As Object, e As GridViewDeleteEventArgs) Handles gvProjects.RowDeleting
    End Sub

    Protected Sub gvProjects_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gvProjects.SelectedIndexChanged

    End Sub
#End Region

#Region "Pager BindDataContainer"
    ''' <summary>
    ''' Raised by the pager when the user changes page. It leaves edit mode, refetches the page the
    ''' pager now points at, and renders the header in a table header section.
    ''' </summary>
    Protected Sub GridViewPager_BindDataContainer() Handles GridViewPager1.BindDataContainer
        Try
            gvProjects.EditIndex = -1
            GetProjectList()
            gvProjects.UseAccessibleHeader = True
            gvProjects.HeaderRow.TableSection = TableRowSection.TableHeader
        Catch ex As Exception
            Dim strMessage As New StringBuilder
            strMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strMessage.ToString)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' A new search starts again from the first page with the initial page size. Without this, a
    ''' narrower filter could ask for a page beyond its results. The sequence is the same as in
    ''' Page_Load.
    ''' </summary>
    Protected Sub btnSearch_Click(sender As Object, e As ImageClickEventArgs) Handles btnSearch.Click
        Try
            Me.GridViewPager1.PagerDataContainerSize = GridViewPager1.PagerInitialDataContainerSize
            GridViewPager1.PagerCurrentPage = GridViewPager1.FirstPage
            GetProjectList()
            GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
        Catch ex As Exception
            Dim strMessage As New StringBuilder
            strMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strMessage.ToString)
        End Try
    End Sub

    Protected Sub txtSearchName_TextChanged(sender As Object, e As EventArgs) Handles txtSearchName.TextChanged
        Try
            Me.GridViewPager1.PagerDataContainerSize = GridViewPager1.PagerInitialDataContainerSize
            GridViewPager1.PagerCurrentPage = GridViewPager1.FirstPage
            GetProjectList()
            GridViewPager1.PopulatePager(GridViewPager1.PagerCurrentPage)
        Catch ex As Exception
            Dim strMessage As New StringBuilder
            strMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strMessage.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the source-project list with the projects of the chosen library, using the session
    ''' user and GUID. A "0" placeholder is added at the top so saving without a choice passes 0.
    ''' </summary>
    Protected Sub ddlLibrary_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlLibrary.SelectedIndexChanged
        Try

            Dim objBLProject = New ProjectBL()
            Dim objDtProject = New DataTable
            Dim objDsProject = New DataTable
            objDtProject = objBLProject.GetProjectAsPerLibrary(ddlLibrary.SelectedValue, "", Session("UserId"), SessionManager.GUID)
            ddlProjects.DataSource = objDtProject
            ddlProjects.DataValueField = objDtProject.Columns("ProjNo").ToString
            ddlProjects.DataTextField = objDtProject.Columns("ProjNM").ToString
            ddlProjects.DataBind()

            Dim objProjectNm As ListItem = New ListItem()
            objProjectNm.Text = "-- Select Project --"
            objProjectNm.Value = 0
            Me.ddlProjects.Items.Insert(0, objProjectNm)
        Catch ex As Exception
            Dim strMessage As New StringBuilder
            strMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strMessage.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Delegates to the page's TaskBL instance to look up a project's library number.
    ''' </summary>
    Private Function GetLibraryNoForProject(ByVal intProjectNo As Integer, ByVal intGUID As Integer) As Integer
        Return objTaskBL.GetLibraryNoForProject(intProjectNo, intGUID)
    End Function

    Protected Sub ddlProjects_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlProjects.SelectedIndexChanged
        Try

            ' Shows the chosen source project's name in lblprojname.
            lblprojname.Text = ddlProjects.SelectedItem.Text

        Catch ex As Exception
            Dim strMessage As New StringBuilder
            strMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strMessage.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Binds ddlLibrary. When the copy checkbox is ticked the lookup is called with 1 instead of
    ''' the session GUID, so the list depends on the checkbox state. The "0" placeholder is added
    ''' only when rows come back.
    ''' </summary>
    Private Sub GetLibrary()
        Dim objBLProject = New ProjectBL()
        Dim objDsProject = New DataSet()
        Dim objDtProject = New DataTable
        Dim intLibraryGuid As Integer
        If chkExiProject.Checked = True Then
            intLibraryGuid = 1
        Else

            intLibraryGuid = SessionManager.GUID
        End If

        objDsProject = objBLProject.GetLibrary(intLibraryGuid)

        If objDsProject.Tables(0).Rows.Count > 0 Then

            Me.ddlLibrary.DataSource = objDsProject.Tables(0)
            Me.ddlLibrary.DataValueField = objDsProject.Tables(0).Columns("Lib_No").ToString
            Me.ddlLibrary.DataTextField = objDsProject.Tables(0).Columns("Lib_Name").ToString
            Me.ddlLibrary.DataBind()

            Dim objLib As ListItem = New ListItem()
            objLib.Text = "-- Select Library --"
            objLib.Value = 0
            Me.ddlLibrary.Items.Insert(0, objLib)
        End If

    End Sub

    ''' <summary>
    ''' Shows or hides the existing-project picker (LIExiProject) and reloads the library list in
    ''' both cases, because GetLibrary's source depends on the checkbox.
    ''' </summary>
    Protected Sub chkExiProject_CheckedChanged(sender As Object, e As EventArgs) Handles chkExiProject.CheckedChanged
        Try


            If chkExiProject.Checked = True Then

                LIExiProject.Visible = True
                GetLibrary()

            Else
                LIExiProject.Visible = False
                GetLibrary()
            End If

        Catch ex As Exception
            Dim strMessage As New StringBuilder
            strMessage.Append("User=" & Session("username"))
            ExceptionHandler(ex, strMessage.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Shows a message as a swal alert with an empty title. The message and type are
    ''' JavaScript-string-encoded so that quotes or line breaks cannot break the script.
    ''' Registration goes through ScriptManager, so it also works on partial postbacks. Every call
    ''' uses the key "ajax", so after the first message in a request, later ones are dropped.
    ''' </summary>
    Protected Sub ShowMessage(Message As String, MessageType As String)
        Dim ModuleName As String = ConfigurationManager.AppSettings("ModuleName")
        Dim cstext1 As String = String.Format("swal({{title:'{0}', text:'{1}', type:'{2}'}});", "", HttpUtility.JavaScriptStringEncode(Message), HttpUtility.JavaScriptStringEncode(MessageType))
        Dim sb As StringBuilder = New StringBuilder()
        sb.Append("<script language='javascript'>")
        sb.Append(cstext1)
        sb.Append("</script>")
        ScriptManager.RegisterStartupScript(Me, [GetType](), "ajax", sb.ToString(), False)

    End Sub
    ''' <summary>
    ''' Exports the filtered project list to one Excel file per report page and sends the result to
    ''' the client-side ExportExcel function as JSON. Table 0, row 0 supplies Total_Pages,
    ''' ReportFileName and LogoFilePath, and the page rows are checked in table 2. Any exception is
    ''' caught and its message is returned to the client instead of an alert.
    ''' </summary>
    Protected Sub btnexcel_Click(sender As Object, e As EventArgs)
        Dim Filename As String = "LabourLibrary"
        Dim excelResponse As ExportExcelResponse = New ExportExcelResponse()
        Try
            Dim ClientMessage As String = ""
            Dim IsSuccess As Boolean = False
            Dim excelFileList As List(Of ExportExcelFileList) = New List(Of ExportExcelFileList)
            Dim objProjectList As ProjectDL = New ProjectDL()
            Dim dsExportProjectList As DataSet = New DataSet()
            Dim PageIndex As Integer = 1
            dsExportProjectList = objProjectList.SP_ExportEngineeringProjectList_Reports(SessionManager.GUID, Me.txtSearchName.Text.Trim, PageIndex, "HighriseReports..SP_ENGG_ExpRpt_ProjectList")
            If Not dsExportProjectList.Tables(2) Is Nothing AndAlso dsExportProjectList.Tables(2).Rows.Count > 0 Then
                Dim Total_Pages As Integer = dsExportProjectList.Tables(0).Rows(0)("Total_Pages").ToString()
                Dim exportExcelFileList_OBJ = New ExportExcelFileList()
                Dim arrList = New ArrayList()
                ' One tick stamp is shared by all pages of an export, so their file names group
                ' together. Each name ends in the page number padded to five digits; for example,
                ' page 3 becomes "_00003".
                Dim DateTicks As String = DateTime.Now.Ticks.ToString()

                If Total_Pages = 1 Then
                    arrList = CustomSpreadsheetService.CreateExcelDocument(dsExportProjectList, dsExportProjectList.Tables(0).Rows(0)("ReportFileName").ToString + DateTicks + "_" + PageIndex.ToString("D5"), dsExportProjectList.Tables(0).Rows(0)("LogoFilePath").ToString())
                    ' CreateExcelDocument returns a success flag at index 0, the file name at
                    ' index 1 and an error message at index 2. Successful files are listed under
                    ' "Temp/".
                    If arrList(0) = True Then
                        IsSuccess = True
                        exportExcelFileList_OBJ.FileNmae = "Temp/" & arrList(1)
                        excelFileList.Add(exportExcelFileList_OBJ)
                    Else
                        IsSuccess = False
                        ClientMessage = arrList(2)
                    End If
                Else

                    ' For more than one page, each page is fetched again by its 1-based number
                    ' before its file is built. The loop stops at the first failed file, and that
                    ' file's message is reported.
                    For PageIndex = 0 To (Total_Pages - 1)

                        exportExcelFileList_OBJ = New ExportExcelFileList()
                        dsExportProjectList = objProjectList.SP_ExportEngineeringProjectList_Reports(SessionManager.GUID, Me.txtSearchName.Text.Trim, PageIndex + 1, "HighriseReports..SP_ENGG_ExpRpt_ProjectList")
                        arrList = CustomSpreadsheetService.CreateExcelDocument(dsExportProjectList, dsExportProjectList.Tables(0).Rows(0)("ReportFileName").ToString + DateTicks + "_" + (PageIndex + 1).ToString("D5"), dsExportProjectList.Tables(0).Rows(0)("LogoFilePath").ToString())

                        If arrList(0) = True Then
                            IsSuccess = True
                            exportExcelFileList_OBJ.FileNmae = "Temp/" & arrList(1)
                            excelFileList.Add(exportExcelFileList_OBJ)
                        Else
                            IsSuccess = False
                            ClientMessage = arrList(2)
                            Exit For
                        End If

                    Next

                End If

                ' The file list is attached only when the last attempted file succeeded. After a
                ' failure, files already built for earlier pages are not returned.
                If IsSuccess Then
                    excelResponse.IsSuccess = True
                    excelResponse.ExportExcelFileList = excelFileList

                Else
                    excelResponse.IsSuccess = False
                End If

            Else
                excelResponse.ClientMessage = "No Record"
                excelResponse.IsSuccess = False
            End If

        Catch ex As Exception
            excelResponse.IsSuccess = False
            excelResponse.ClientMessage = ex.Message.ToString()
        End Try
        ' This runs whether or not the export succeeded, so the client always receives an
        ' IsSuccess flag and, on failure, a message.
        ScriptManager.RegisterStartupScript(Me, [GetType](), "ajax", "ExportExcel(" + JsonConvert.SerializeObject(excelResponse) + ");", True)
    End Sub
End Class
