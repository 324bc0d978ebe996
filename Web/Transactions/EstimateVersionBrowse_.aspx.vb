Option Explicit On
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BusinessLogicLayer
Imports UtilityManager
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Script.Serialization

Partial Class Transactions_EstimateVersionBrowse_
    Inherits PageBase
    Dim objTaskBL As New TaskBL
    Dim pg As Object
    Public Sub LoadHeaderLock()
    End Sub
    ''' <summary>
    ''' Load handler. The base class load runs first. On postbacks the tree for the chosen search
    ''' type is shown again. On the first request only, the project list, the hidden-field defaults
    ''' and the task tree are set up. Any exception is logged with the session user name and shown
    ''' as an error heading, so it does not propagate.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)

        ' On postback the tree controls are shown again from the radio list's posted value before
        ' any click handler runs, so the tree that matches the chosen search type stays visible
        ' across requests.
        If IsPostBack Then
            SetSearchType(rdbtnSelect.SelectedValue)
            SetSearchType(rdbtnSelect.SelectedValue)
        Else

        End If

        If hdnSearchNodeTreeID.Value <> "-1" Then
            If ddlProject.SelectedItem IsNot Nothing Then


            End If
        End If
        ' This field is reset on every load, so any value it carries is only seen during the
        ' request it arrives with.
        hdnSearchNodeTreeID.Value = "-1"
        Try
            ' The order matters on first load. BindMasters fills ddlProject and its "--Select
            ' project--" placeholder. DefaultSettings seeds the hidden fields that the refresh
            ' path reads later. SetSearchType(0) starts with the task tree and the level picker
            ' visible.
            If Not IsPostBack Then
                BindMasters()
                DefaultSettings()
                GenerateTableForGrid()
                SetSearchType(0)
            End If
            LoadHeaderLock()
        Catch ex As Exception
            ' The session user name is the only context attached to the logged error.
            Dim strBldrAdditionalInfo As New StringBuilder()
            strBldrAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strBldrAdditionalInfo.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Refresh button. It clears and hides the grid and makes sure ViewState holds a tree id to
    ''' search under. It then fills the grid with either the task hierarchy (radio value 0) or
    ''' material, labour or equipment rows, and opens the results accordion pane.
    ''' </summary>
    Protected Sub imgbtnRefresh_Click(sender As Object, e As System.EventArgs) Handles imgbtnRefresh.Click
        Try
            Dim objTaskbl As New BusinessLogicLayer.TaskBL()
            ' The grid is unbound first, so it stays empty and hidden if the fill below finds no
            ' rows or throws.
            gvEstimateVersionBrowse.DataSource = Nothing
            gvEstimateVersionBrowse.DataBind()
            divGrid.Visible = False

            ' When no tree node has been chosen since the last project change or reset, the search
            ' falls back to the project's library root. For example, library number 7 gives the
            ' tree id "7.". That number is also kept in hdLibNo for the recursive child lookups in
            ' GetChildRows.
            If IsNothing(Me.ViewState("TreeId")) Then
                Dim intLibnoforProject As Integer
                intLibnoforProject = objTaskbl.GetLibraryNoForProject(ddlProject.SelectedItem.Value, SessionManager.GUID)
                hdLibNo.Value = intLibnoforProject
                Dim strTreeId As String
                strTreeId = intLibnoforProject & "."
                Me.ViewState("TreeId") = strTreeId.ToString.Trim
            End If

            ' hdTaskNo (0 after DefaultSettings) is passed as both the task number and the parent
            ' id. The level is one more than the dropdown index, so the first entry of ddlLevel
            ' expands one level.
            If (rdbtnSelect.SelectedValue = 0) Then
                FillGridview(hdTaskNo.Value, ddlLevel.SelectedIndex + 1, Me.ViewState("TreeId").ToString.Trim, hdTaskNo.Value)
            Else
                FillMaterialLabAndEquipGrid()
            End If

            ' Pane index 1 is the results pane. ddlProject_SelectedIndexChanged and
            ' imgbtnReset_Click set the index back to 0 and hide AccordionPane2.
            MyAccordion.SelectedIndex = 1
            AccordionPane2.Visible = True
            ' lblName is set to "All" on project change and cleared on reset, so after a project
            ' change the caption reads " - For All".
            lblSearchResult.Text = " - For " + lblName.Text
            LoadHeaderLock()
        Catch ex As Exception
            Dim strBldrAdditionalInfo As New StringBuilder()
            strBldrAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strBldrAdditionalInfo.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grid for the three resource search types. The radio value picks the type code sent
    ''' to the business layer (1 gives 0, 2 gives 1, 3 gives 2). Any other value leaves dt as an
    ''' empty new table, so nothing is bound and the grid stays hidden.
    ''' </summary>
    Private Sub FillMaterialLabAndEquipGrid()
        Dim intverCount As Integer
        Dim objEstimateChangeBrowseBL As New EstimateChangeBrowseBL()
        Dim dt As New DataTable()
        Dim strName As String = ""
        If (rdbtnSelect.SelectedValue = 1) Then
            dt = objEstimateChangeBrowseBL.GetMatLabEqp_EstimateVersionBrowseDetails(ddlProject.SelectedItem.Value, Me.ViewState("TreeId"), 0, hdTreeId.Value)
        End If
        If (rdbtnSelect.SelectedValue = 2) Then
            dt = objEstimateChangeBrowseBL.GetMatLabEqp_EstimateVersionBrowseDetails(ddlProject.SelectedItem.Value, Me.ViewState("TreeId"), 1, hdTreeId.Value)
        End If
        If (rdbtnSelect.SelectedValue = 3) Then
            dt = objEstimateChangeBrowseBL.GetMatLabEqp_EstimateVersionBrowseDetails(ddlProject.SelectedItem.Value, Me.ViewState("TreeId"), 2, hdTreeId.Value)
        End If

        ' CreateGridControls rebuilds the grid columns and writes the project's version count into
        ' ViewState("columnCount"). The totals loop below reads that count back.
        Me.ViewState("columnCount") = 0
        CreateGridControls()

        intverCount = Me.ViewState("columnCount").ToString
        ' A Total row is built only when the lookup returned rows. The returned table needs Qty,
        ' EstimatedCost and ActualCost columns for every version up to the stored count, or the
        ' named column access fails.
        If dt.Rows.Count > 0 Then
            Dim dr As DataRow = dt.NewRow()
            dr("Name") = "Total"

            For col As Integer = 1 To intverCount

                ' With an empty filter, Compute sums the column over every row. For example,
                ' Ver1Qty values 2 and 3 put 5 in the Total row. The else branches write 0 when
                ' Compute returns Nothing.
                Dim EstimatedCost As Object = dt.Compute("Sum(Ver" & col & "Qty)", "")
                If (EstimatedCost IsNot Nothing) Then
                    dr("Ver" & col & "Qty") = EstimatedCost
                Else
                    dr("Ver" & col & "Qty") = 0
                End If

                Dim vol As Object = dt.Compute("Sum(Ver" & col & "EstimatedCost)", "")
                If (vol IsNot Nothing) Then
                    dr("Ver" & col & "EstimatedCost") = vol
                Else
                    dr("Ver" & col & "EstimatedCost") = 0
                End If

                Dim ActualCost As Object = dt.Compute("Sum(Ver" & col & "ActualCost)", "")
                If (ActualCost IsNot Nothing) Then
                    dr("Ver" & col & "ActualCost") = ActualCost
                Else
                    dr("Ver" & col & "ActualCost") = 0
                End If
            Next

            ' The Total row is inserted at index 0 so it renders first, above the detail rows.
            dt.Rows.InsertAt(dr, 0)

            divGrid.Visible = True
            gvEstimateVersionBrowse.DataSource = dt
            gvEstimateVersionBrowse.DataBind()
        End If
    End Sub
    ''' <summary>
    ''' Seeds the hidden fields used by the refresh path. The task number is 0, so FillGridview
    ''' starts from the root, and the task name is "ALL". The tree id starts empty and is passed
    ''' unchanged as the last lookup argument in FillMaterialLabAndEquipGrid.
    ''' </summary>
    Private Sub DefaultSettings()
        hdPageType.Value = 7
        hdSelectedNode.Value = 0
        hdTaskNo.Value = 0
        Dim ds As DataSet
        Dim objDoc As New DocumentManagementService.DocumentManagementService()
        ' The path comes from the third column of the first row returned for the MSPXML document
        ' type. With no rows, the hidden field keeps whatever value it already had.
        ds = objDoc.GetDocumentPath(Constants.DocTypeID.MSPXML, SessionManager.GUID)
        If ds.Tables(0).Rows.Count > 0 Then
            hdMSPXMLServerPath.Value = ds.Tables(0).Rows(0).Item(2)
        End If
        hdTaskName.Value = "ALL"
        hdTreeId.Value = ""
    End Sub

    ''' <summary>
    ''' Builds an empty schema: TaskNo, TaskName and three untyped columns for each of a fixed 12
    ''' versions, giving 2 + 36 = 38 columns in all.
    ''' </summary>
    Private Function GenerateTableForGrid() As DataTable
        ''This function is used to generate the table for grid binding.

        Dim dtGrid As New DataTable()
        Dim intVersionCount As Integer = 12
        ''Build grid table
        dtGrid.Columns.Add("TaskNo")
        dtGrid.Columns.Add("TaskName")

        For i = 1 To intVersionCount
            dtGrid.Columns.Add("Ver" & i & "Qty")
            dtGrid.Columns.Add("Ver" & i & "EstimatedCost")
            dtGrid.Columns.Add("Ver" & i & "ActualCost")
        Next

        dtGrid.AcceptChanges()
        Return dtGrid
    End Function
    ''' <summary>
    ''' Fills ddlProject with the projects returned for the current GUID and user id, using ProjNo
    ''' as value and ProjNM as text. A "--Select project--" item with value 0 goes on top.
    ''' ddlProject_SelectedIndexChanged treats only values above 0 as real projects. When the lookup
    ''' returns Nothing or no rows, the dropdown is left as it was and no placeholder is added.
    ''' </summary>
    Private Sub BindMasters()
        Dim dtProjectList As New DataTable
        Dim objTaskBL As New TaskBL
        Dim objProjectBL As New ProjectBL

        Dim liSelectProject As ListItem

        dtProjectList = objProjectBL.GetProjectList("", SessionManager.GUID, Session("UserId").ToString())

        If Not IsNothing(dtProjectList) Then
            If dtProjectList.Rows.Count > 0 Then
                ddlProject.Items.Clear()
                ddlProject.AppendDataBoundItems = True
                ddlProject.DataSource = dtProjectList
                ddlProject.DataValueField = "ProjNo"
                ddlProject.DataTextField = "ProjNM"
                ddlProject.DataBind()

                liSelectProject = New ListItem()
                liSelectProject.Value = 0
                liSelectProject.Text = "--Select project--"
                ddlProject.Items.Insert(0, liSelectProject)
            End If
        End If
    End Sub
    Private Sub BindGridview(ByVal treeId As String, ByVal parent As Integer)
        CreateGridControls()

        Dim objEstimateChangeBrowseBL As New EstimateChangeBrowseBL
        Dim dt As New DataTable

    End Sub

    ''' <summary>
    ''' Rebuilds the grid's bound columns for the selected project and records its version count in
    ''' ViewState("columnCount"). FillGridview, FillMaterialLabAndEquipGrid, GetChildRows and
    ''' GetResourcesDetails all read that value. The columns are cleared first, so repeated calls in
    ''' one request do not stack duplicates. The layout is a key column, Name, a hidden Tree_Id,
    ''' then Qty, EstimatedCost and ActualCost per version. For example, 2 versions give 3 + 6 = 9
    ''' columns.
    ''' </summary>
    Public Sub CreateGridControls()
        Dim bf As BoundField
        Dim intverCount As Integer = 0
        Dim objEstimateChangeBrowseBL As New EstimateChangeBrowseBL
        Dim dt As New DataTable
        dt = GenerateTableForGrid()
        ' The project's own version count, not the fixed 12 used by GenerateTableForGrid, decides
        ' how many version column groups the grid gets.
        intverCount = objEstimateChangeBrowseBL.GetVersionCountProjectwise(ddlProject.SelectedItem.Value)
        Me.ViewState("columnCount") = intverCount

        gvEstimateVersionBrowse.Columns.Clear()


        bf = New BoundField

        ' The key column binds TaskNo for the task search and MaterialNo for every resource
        ' search. gvEstimateVersionBrowse_RowCreated hides cell 0, so this column is never shown.
        If rdbtnSelect.SelectedValue = 0 Then
            bf.HeaderText = "TaskNo"
            bf.DataField = "TaskNo"
        Else
            bf.HeaderText = "MaterialNo"
            bf.DataField = "MaterialNo"
        End If
        bf.ControlStyle.Width = 150
        bf.Visible = True
        bf.ItemStyle.CssClass = "alignleft"
        gvEstimateVersionBrowse.Columns.Add(bf)

        bf = New BoundField
        bf.HeaderText = "Name"
        bf.DataField = "Name"
        bf.ControlStyle.Width = 200
        bf.ItemStyle.CssClass = "alignleft"
        gvEstimateVersionBrowse.Columns.Add(bf)

        ' An invisible BoundField renders no cells, which the extra header row built in
        ' gvEstimateVersionBrowse_RowCreated depends on for alignment.
        bf = New BoundField
        bf.HeaderText = "Tree_Id"
        bf.DataField = "Tree_Id"
        bf.ControlStyle.Width = 150
        bf.Visible = False
        gvEstimateVersionBrowse.Columns.Add(bf)

        ' Data field names follow the pattern "Ver<i><Measure>", e.g. Ver2EstimatedCost for the
        ' second version. They must match the columns the business layer returns and the names the
        ' Total-row code writes.
        For i = 1 To intverCount

            bf = New BoundField
            bf.HeaderText = "Qty"
            bf.DataField = "Ver" & i & "Qty"
            bf.ControlStyle.Width = 150
            bf.ItemStyle.CssClass = "AlignRightinGridlabel"
            gvEstimateVersionBrowse.Columns.Add(bf)

            bf = New BoundField
            bf.HeaderText = "EstimatedCost"
            bf.DataField = "Ver" & i & "EstimatedCost"
            bf.ControlStyle.Width = 150
            bf.ItemStyle.CssClass = "AlignRightinGridlabel"
            gvEstimateVersionBrowse.Columns.Add(bf)

            bf = New BoundField
            bf.HeaderText = "ActualCost"
            bf.DataField = "Ver" & i & "ActualCost"
            bf.ControlStyle.Width = 150
            bf.ItemStyle.CssClass = "AlignRightinGridlabel"
            gvEstimateVersionBrowse.Columns.Add(bf)

        Next
    End Sub

    ''' <summary>
    ''' Builds the task-hierarchy grid. It fetches the rows under treeId and parentId, and
    ''' GetChildRows expands them depth-first into a clone of that table. A Total row is then placed
    ''' on top.
    ''' </summary>
    Private Sub FillGridview(ByVal taskNo As Long, ByVal level As Integer, ByVal treeId As String, ByVal parentId As Integer)
        Dim intverCount As Integer

        Dim objCategoryBudgetBL As New CategoryBudgetBL
        Dim intProjectNo As Integer
        Dim dtDetails As New DataTable()
        Dim dtChild As New DataTable()
        Dim dblTotalQTy As Integer = 0
        Dim dblTotalAmount As Integer = 0
        Dim intTaskNo As Integer

        intProjectNo = ddlProject.SelectedItem.Value
        intTaskNo = hdTaskNo.Value

        Dim dtNew1 As New DataTable
        Dim objEstimateChangeBrowseBL1 As New EstimateChangeBrowseBL

        Dim dtNew As New DataTable


        Me.ViewState("columnCount") = 0

        ' CreateGridControls must run before GetChildRows. GetChildRows and GetResourcesDetails
        ' size their per-version loops from ViewState("columnCount"), which CreateGridControls
        ' sets.
        CreateGridControls()
        dtNew1 = objEstimateChangeBrowseBL1.GetEstimateVersionBrowseDetails(ddlProject.SelectedItem.Value, treeId, parentId)
        ' Clone copies only the schema. dtNew starts empty and receives rows in display order as
        ' GetChildRows imports each parent followed by its children.
        dtNew = dtNew1.Clone
        GetChildRows(dtNew1, level, dtNew)

        Me.ViewState("columnCount") = 0

        CreateGridControls()
        intverCount = Me.ViewState("columnCount").ToString

        ' When nothing is found, the grid stays hidden and unbound, as imgbtnRefresh_Click left
        ' it.
        If dtNew.Rows.Count = 0 Then
            Exit Sub
        End If

        ' Only rows whose Parent1 equals the first row's Parent1 go into the totals. Resource rows
        ' added by GetResourcesDetails never set Parent1, so they are left out. For example, a
        ' first row with Parent1 5 and Ver1EstimatedCost 100, plus a sibling at 250, gives 350.
        ' Unlike the resource grid, no Qty total is written here.
        Dim drFirst As DataRow = dtNew.Rows(0)
        Dim intVerPare As Integer
        intVerPare = drFirst("Parent1")
        Dim dr As DataRow = dtNew.NewRow()
        dr("Name") = "Total"

        For col As Integer = 1 To intverCount
            Dim vol1 As Object = dtNew.Compute("Sum(Ver" & col & "EstimatedCost)", "Parent1='" & intVerPare & "'")
            If (vol1 IsNot Nothing) Then
                dr("Ver" & col & "EstimatedCost") = vol1
            Else
                dr("Ver" & col & "EstimatedCost") = 0
            End If

            Dim ActualCost1 As Object = dtNew.Compute("Sum(Ver" & col & "ActualCost)", "Parent1='" & intVerPare & "'")
            If (ActualCost1 IsNot Nothing) Then
                dr("Ver" & col & "ActualCost") = ActualCost1
            Else
                dr("Ver" & col & "ActualCost") = 0
            End If
        Next
        dtNew.Rows.InsertAt(dr, 0)
        divGrid.Visible = True
        gvEstimateVersionBrowse.DataSource = dtNew
        gvEstimateVersionBrowse.DataBind()

    End Sub


    ''' <summary>
    ''' Recursively walks task rows and appends each one to estimateVersionbrowseNew with its name
    ''' indented by depth. After each row it either recurses into child tasks or appends the task's
    ''' material, labour and equipment rows beneath it, until the depth reaches intLevelCount. The
    ''' source rows are edited in place before they are imported.
    ''' </summary>
    Private Sub GetChildRows(ByVal dtTable As DataTable, ByVal intLevelCount As Integer, ByVal estimateVersionbrowseNew As DataTable)
        Dim intProjno As Integer
        Dim intTaskno As Integer
        Dim Index As Integer
        Dim strTreeID As String
        Dim strUnderLineNew As String
        Dim strUnderline As String
        Dim intSpaceCount As Integer
        intProjno = ddlProject.SelectedItem.Value
        Dim objEstimateChangeBrowseBL As New EstimateChangeBrowseBL
        Dim dtInsert As DataTable
        For Each dr As DataRow In dtTable.Rows


            intTaskno = dr("Taskno")
            strTreeID = dr("Tree_id")

            Dim intLevel As Integer
            ' The depth comes from the number of dot-separated parts. The space count is parts
            ' minus 2, and the loop adds one "__" for each step from 2 up to that count. For
            ' example, "7.3.2." splits into 4 parts (the trailing dot adds an empty part), so the
            ' count is 2 and one "__" is added. "7.3." gives a count of 1, so the loop does not
            ' run and there is no prefix.
            intLevel = strTreeID.Trim.Split(".").Length
            intSpaceCount = intLevel - 2
            strUnderLineNew = ""
            strUnderline = ""

            For Index = 2 To intSpaceCount
                strUnderline = strUnderLineNew + "__"
                strUnderLineNew = strUnderline
            Next


            ' Rows with task_type 4 also get their unit name in parentheses. Their volofwork is
            ' copied into the Qty column of every version, using the count CreateGridControls
            ' stored.
            If dr("task_type") = 4 Then
                dr("name") = CType(strUnderLineNew, String) & dr("name") & " ( " & dr("unit_name") & " ) "


                Dim TimePeriod As Integer = Me.ViewState("columnCount").ToString

                For i = 1 To TimePeriod
                    dr("Ver" & i & "Qty") = dr("volofwork")

                Next
            Else
                ''Append __ to name
                dr("name") = CType(strUnderLineNew, String) & dr("name")
            End If
            'Insert a row into datatable here and write logic to drilldown.

            estimateVersionbrowseNew.ImportRow(dr)
            ' ImportRow above copies the row with its edited name. Accepting changes right away
            ' leaves every imported row marked Unchanged.
            estimateVersionbrowseNew.AcceptChanges()

            ' Expansion stops once the indent count reaches intLevelCount. For example, with level
            ' 2 a row at count 1 is expanded and a row at count 2 is not. Children are appended
            ' right after their parent, so the grid shows a depth-first outline.
            If intSpaceCount < intLevelCount Then

                ' A row with Task_type 31 is expanded by fetching its children under the library
                ' root "<hdLibNo>.", with the row's Taskno as parent, and recursing into the same
                ' target table. hdLibNo must already hold the project's library number, set by the
                ' project change or the refresh fallback. Any other row gets its resources listed
                ' below it instead.
                If dr("Task_type") = 31 Then


                    dtInsert = objEstimateChangeBrowseBL.GetEstimateVersionBrowseDetails(ddlProject.SelectedItem.Value, hdLibNo.Value & ".", dr("Taskno"))

                    GetChildRows(dtInsert, intLevelCount, estimateVersionbrowseNew)
                Else
                    GetResourcesDetails(ddlProject.SelectedItem.Value, intTaskno, estimateVersionbrowseNew, strUnderLineNew)

                End If

            End If


        Next

    End Sub

    ''' <summary>
    ''' Appends one task's material, labour and equipment lines to dtBudet, in that order. Each line
    ''' is indented one step deeper than the task, with "__" plus an (M), (L) or (E) tag, then the
    ''' name and unit. Every version gets the same Qty and an EstimatedCost of quantity times price,
    ''' formatted to two decimals; ActualCost is left unset. The resource's own number goes into the
    ''' taskno column, and Tree_id is blank.
    ''' </summary>
    Private Sub GetResourcesDetails(ByVal intProjno As Integer, ByVal intTaskno As Integer, ByRef dtBudet As DataTable, ByVal strUnderLineNew As String)
        Dim intCount As Integer

        Dim objCategoryBudgetBL As New CategoryBudgetBL
        Dim dtMaterial As New DataTable()
        Dim dtLabour As New DataTable()
        Dim dtEquipment As New DataTable()
        Dim drMat As DataRow
        Dim drLabour As DataRow
        Dim drEquipment As DataRow

        Dim intMaterialCount As Integer
        Dim strName As String
        'Material Part
        dtMaterial = objCategoryBudgetBL.GetMaterialDetails(1, intTaskno, intProjno)
        If dtMaterial.Rows.Count > 0 Then
            For Each dr As DataRow In dtMaterial.Rows
                drMat = dtBudet.NewRow()
                Dim strMatName As String = ""
                Dim strUnit As String = ""
                Dim decQty As Decimal = 0
                Dim decPrice As Decimal = 0
                ' Val reads the leading numeric part of the text and yields 0 for text that does
                ' not start with a number. A missing quantity or price therefore gives a cost of
                ' 0.00.
                If Not IsDBNull(dr("Material_name").ToString().Trim) Then strMatName = dr("Material_name").ToString().Trim
                If Not IsDBNull(dr("unit_name").ToString().Trim) Then strUnit = dr("unit_name").ToString().Trim
                If Not IsDBNull(dr("v_qty_required").ToString().Trim) Then decQty = Val(dr("v_qty_required").ToString().Trim)
                If Not IsDBNull(dr("v_price_expected").ToString().Trim) Then decPrice = Val(dr("v_price_expected").ToString().Trim)
                drMat("taskno") = dr("Material_No")
                drMat("Tree_id") = ""

                ' For example, indent "__", material name "Cement" and unit "Bag" give the name
                ' "____(M)Cement - Bag".
                strName = strUnderLineNew & "__(M)" & strMatName & " - " & strUnit

                drMat("name") = strName

                intMaterialCount = Me.ViewState("columnCount").ToString

                For i = 1 To intMaterialCount

                    drMat("Ver" & i & "Qty") = decQty
                    ' For example, quantity 4 and price 12.5 put "50.00" in every version's
                    ' EstimatedCost.
                    drMat("Ver" & i & "EstimatedCost") = Format(decQty * decPrice, "#0.00")

                Next
                ' Rows.Add appends at the end, right after the task row GetChildRows just
                ' imported, so the resources stay under their task.
                dtBudet.Rows.Add(drMat)
            Next
        End If


        ' Uses the same per-row mapping as the material part, tagged (L) and keyed by Labour_No.
        dtLabour = objCategoryBudgetBL.GetLabourDetails(1, intTaskno, intProjno)
        If dtLabour.Rows.Count > 0 Then
            For Each dr As DataRow In dtLabour.Rows
                drLabour = dtBudet.NewRow
                Dim strLabourName As String = ""
                Dim strUnit As String = ""
                Dim decQty As Decimal = 0
                Dim decPrice As Decimal = 0
                If Not IsDBNull(dr("labour_name").ToString().Trim) Then strLabourName = dr("labour_name").ToString().Trim
                If Not IsDBNull(dr("unit_name").ToString().Trim) Then strUnit = dr("unit_name").ToString().Trim
                If Not IsDBNull(dr("v_qty_required").ToString().Trim) Then decQty = Val(dr("v_qty_required").ToString().Trim)
                If Not IsDBNull(dr("v_price_expected").ToString().Trim) Then decPrice = Val(dr("v_price_expected").ToString().Trim)


                drLabour("taskno") = dr("Labour_No")
                drLabour("Tree_id") = ""
                strName = strUnderLineNew & "__(L)" & strLabourName & " - " & strUnit
                drLabour("name") = strName

                intCount = Me.ViewState("columnCount").ToString


                For i = 1 To intCount

                    drLabour("Ver" & i & "Qty") = decQty
                    drLabour("Ver" & i & "EstimatedCost") = Format(decQty * decPrice, "#0.00")

                Next
                dtBudet.Rows.Add(drLabour)
            Next
        End If
        'Equipment Part
        dtEquipment = objCategoryBudgetBL.GetEquipmetDetails(1, intTaskno, intProjno)
        ' Uses the same per-row mapping for equipment, tagged (E) and keyed by Equip_No.
        If dtEquipment.Rows.Count > 0 Then
            For Each dr As DataRow In dtEquipment.Rows
                drEquipment = dtBudet.NewRow
                Dim strEquipName As String = ""
                Dim strUnit As String = ""
                Dim decQty As Decimal = 0
                Dim decPrice As Decimal = 0

                drEquipment("taskno") = dr("Equip_No")
                drEquipment("Tree_id") = ""

                If Not IsDBNull(dr("equip_name").ToString().Trim) Then strEquipName = dr("equip_name").ToString().Trim
                If Not IsDBNull(dr("unit_name").ToString().Trim) Then strUnit = dr("unit_name").ToString().Trim
                If Not IsDBNull(dr("v_qty_required").ToString().Trim) Then decQty = Val(dr("v_qty_required").ToString().Trim)
                If Not IsDBNull(dr("v_price_expected").ToString().Trim) Then decPrice = Val(dr("v_price_expected").ToString().Trim)
                strName = strUnderLineNew & "__(E)" & strEquipName & " - " & strUnit

                drEquipment("name") = strName

                intCount = Me.ViewState("columnCount").ToString


                For i = 1 To intCount
                    drEquipment("Ver" & i & "Qty") = decQty
                    drEquipment("Ver" & i & "EstimatedCost") = Format(decQty * decPrice, "#0.00")
                Next
                dtBudet.Rows.Add(drEquipment)
            Next
        End If
        ' Marks all the appended resource rows as Unchanged.
        dtBudet.AcceptChanges()


    End Sub
    ''' <summary>
    ''' Looks up the library number through the page-level objTaskBL field.
    ''' </summary>
    Private Function GetLibraryNoForProject(ByVal intProjectNo As Integer, ByVal guid As Integer) As Integer
        Return objTaskBL.GetLibraryNoForProject(intProjectNo, guid)
    End Function
    ''' <summary>
    ''' Project change. It clears the stored tree id so the next refresh restarts from the new
    ''' project's library root. For a real project (value above 0) it stores the library number in
    ''' hdLibNo and all four tree controls, puts the project in Session("ProjectNo"), shows the
    ''' details section and returns to the search pane. Choosing the placeholder only hides the
    ''' details section.
    ''' </summary>
    Protected Sub ddlProject_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ddlProject.SelectedIndexChanged
        Dim objMSPBL As New MSPBL
        Dim strMpdPath As String
        Try
            Me.ViewState("TreeId") = Nothing
            If ddlProject.SelectedValue > 0 Then
                hdLibNo.Value = GetLibraryNoForProject(CInt(ddlProject.SelectedValue), SessionManager.GUID)
                strMpdPath = objMSPBL.GetMPDPath(ddlProject.SelectedValue)
                If ddlProject.SelectedValue > 0 Then

                    divDetails.Visible = True
                Else
                    divDetails.Visible = False
                End If

                ' Pane 0 is the search pane. AccordionPane2 stays hidden until imgbtnRefresh_Click
                ' shows results.
                MyAccordion.SelectedIndex = 0
                AccordionPane2.Visible = False
                lblName.Text = "All"
                rdbtnSelect.Visible = True
                Session("ProjectNo") = ddlProject.SelectedValue

                WBSEquipmentTree.LibNo = hdLibNo.Value
                WBSLabourTree.LibNo = hdLibNo.Value
                WBSMaterialTree.LibNo = hdLibNo.Value
                WBSTaskTree.LibNo = hdLibNo.Value

            Else
                divDetails.Visible = False
            End If

        Catch ex As Exception
            Dim strBldrAdditionalInfo As New StringBuilder()
            strBldrAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strBldrAdditionalInfo.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Reports the exception through Services.ErrorHandlingService and writes a red "Error in
    ''' Application" heading into the response. If reporting itself throws, the heading is written
    ''' with the text of that second exception appended.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")

        Try
            Services.ErrorHandlingService(ex, strAdditionalInfo)
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">" & _
              "Error in Application</h1> <br />")
        Catch ex1 As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">" & _
              "Error in Application</h1> <br />" & ex1.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Adds a second header row above the grid's own header: one blank cell over the Name column,
    ''' then one cell per project version spanning its three measure columns. For example, 2
    ''' versions give 1 + 2 × 3 = 7 columns, which matches Name plus six version columns, because
    ''' cell 0 is hidden and Tree_Id renders no cell. This only lines up if GetProjectVersionList
    ''' returns as many rows as the version count CreateGridControls used.
    ''' </summary>
    Protected Sub gvEstimateVersionBrowse_RowCreated(sender As Object, e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvEstimateVersionBrowse.RowCreated

        If e.Row.RowType = DataControlRowType.Header Then
            Dim objEstimateChangeBrowseBL As New EstimateChangeBrowseBL
            Dim gv As GridView = CType(sender, GridView)
            Dim gvr As New GridViewRow(0, 0, DataControlRowType.Header, DataControlRowState.Insert)
            Dim cell As New TableCell()
            Dim dt As New DataTable
            cell = New TableCell()
            cell.Text = ""
            cell.CssClass = "alignleft"
            gvr.Cells.Add(cell)

            ' Controls(0) is the grid's inner table. AddAt(0) places the new row before the header
            ' row being created.
            gvEstimateVersionBrowse.Controls(0).Controls.AddAt(0, gvr)


            dt = objEstimateChangeBrowseBL.GetProjectVersionList(ddlProject.SelectedItem.Value)

            For Each dr As DataRow In dt.Rows
                cell = New TableCell
                ' The first column of each version row supplies the header text.
                cell.Text = dr(0).ToString.Trim
                cell.HorizontalAlign = HorizontalAlign.Center
                cell.ColumnSpan = 3
                cell.CssClass = "AlignRightinGridlabel"
                gvr.Cells.Add(cell)
                gvEstimateVersionBrowse.Controls(0).Controls.AddAt(0, gvr)
            Next
            e.Row.Cells(0).Visible = False
        End If
        ' Cell 0 is also hidden in data rows, which keeps the key column out of every rendered
        ' row.
        If e.Row.RowType = DataControlRowType.DataRow Then
            e.Row.Cells(0).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Reset button. It unbinds and hides the grid, zeroes the selected task, material, labour and
    ''' equipment ids, and clears the tree id so the next refresh falls back to the project root. It
    ''' then restores level 1, returns to the search pane and shows the task tree again.
    ''' </summary>
    Protected Sub imgbtnReset_Click(sender As Object, e As EventArgs) Handles imgbtnReset.Click
        gvEstimateVersionBrowse.DataSource = Nothing
        gvEstimateVersionBrowse.DataBind()
        divGrid.Visible = False

        Me.ViewState("TaskId") = 0
        Me.ViewState("MaterialId") = 0
        Me.ViewState("LabourId") = 0
        Me.ViewState("EquipId") = 0
        Me.ViewState("TreeId") = Nothing

        liLevel.Visible = True
        ddlLevel.SelectedValue = 1

        divGrid.Visible = False
        MyAccordion.SelectedIndex = 0
        AccordionPane2.Visible = False
        SetSearchType(0)
        lblName.Text = ""
        lblSearchResult.Text = ""
    End Sub

    ''' <summary>
    ''' Script-callable shared method. Being Shared, it cannot reach the page instance serving the
    ''' request. It builds a separate page instance, runs SetSearchType on it with the given value
    ''' and always returns True.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function GetCurrentTime(ByVal name As Integer) As Boolean
        Dim objPage As Transactions_EstimateVersionBrowse_
        objPage = New Transactions_EstimateVersionBrowse_()
        objPage.pg = objPage
        objPage.SetSearchType(name)
        Return True
    End Function

    ''' <summary>
    ''' Shows the single tree control that matches the search type (0 task, 1 material, 2 labour, 3
    ''' equipment) and hides the others; 4 hides all of them. The level picker liLevel is shown only
    ''' with the task tree, since only the task search uses ddlLevel. Each case sets the visible
    ''' tree's NodeType from its hidden list field. Every case tests only WBSTaskTree for Nothing,
    ''' and a value outside 0 to 4 changes nothing.
    ''' </summary>
    Private Sub SetSearchType(ByVal SearchType As Integer)
        Select Case SearchType
            Case 0
                If Not IsNothing(WBSTaskTree) Then
                    WBSTaskTree.Visible = True
                    WBSMaterialTree.Visible = False
                    WBSLabourTree.Visible = False
                    WBSEquipmentTree.Visible = False
                    liLevel.Visible = True
                    WBSTaskTree.NodeType = hdTaskList.Value
                End If
            Case 1
                If Not IsNothing(WBSTaskTree) Then
                    WBSTaskTree.Visible = False
                    WBSMaterialTree.Visible = True
                    WBSLabourTree.Visible = False
                    WBSEquipmentTree.Visible = False
                    liLevel.Visible = False
                    WBSMaterialTree.NodeType = hdMaterialList.Value
                End If
            Case 2
                If Not IsNothing(WBSTaskTree) Then
                    WBSTaskTree.Visible = False
                    WBSMaterialTree.Visible = False
                    WBSLabourTree.Visible = True
                    WBSEquipmentTree.Visible = False
                    liLevel.Visible = False
                    WBSLabourTree.NodeType = hdLabourList.Value
                End If
            Case 3
                If Not IsNothing(WBSTaskTree) Then
                    WBSTaskTree.Visible = False
                    WBSMaterialTree.Visible = False
                    WBSLabourTree.Visible = False
                    WBSEquipmentTree.Visible = True
                    liLevel.Visible = False
                    WBSEquipmentTree.NodeType = hdEquipmentList.Value
                End If

            Case 4
                If Not IsNothing(WBSTaskTree) Then
                    WBSTaskTree.Visible = False
                    WBSMaterialTree.Visible = False
                    WBSLabourTree.Visible = False
                    WBSEquipmentTree.Visible = False
                    liLevel.Visible = False
                End If
        End Select
    End Sub
    Protected Sub rdbtnSelect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rdbtnSelect.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Storing the node's TreeId makes the next refresh search under that node instead of the
    ''' project library root.
    ''' </summary>
    Protected Sub WBSTaskTree_NodeSelected() Handles WBSTaskTree.NodeSelected
        Me.ViewState("TaskId") = WBSTaskTree.TaskId
        Me.ViewState("TreeId") = WBSTaskTree.TreeId
    End Sub
    ''' <summary>
    ''' Selecting a resource node zeroes the other two resource ids, so only one of material, labour
    ''' or equipment is set at a time. The task id is left as it was.
    ''' </summary>
    Protected Sub WBSMaterialTree_NodeSelected() Handles WBSMaterialTree.NodeSelected
        Me.ViewState("MaterialId") = WBSMaterialTree.TaskId
        Me.ViewState("TreeId") = WBSMaterialTree.TreeId
        Me.ViewState("LabourId") = 0
        Me.ViewState("EquipId") = 0
    End Sub
    Protected Sub WBSLabourTree_NodeSelected() Handles WBSLabourTree.NodeSelected
        Me.ViewState("LabourId") = WBSLabourTree.TaskId
        Me.ViewState("TreeId") = WBSLabourTree.TreeId
        Me.ViewState("EquipId") = 0
        Me.ViewState("MaterialId") = 0
    End Sub
    Protected Sub WBSEquipmentTree_NodeSelected() Handles WBSEquipmentTree.NodeSelected
        Me.ViewState("EquipId") = WBSEquipmentTree.TaskId
        Me.ViewState("TreeId") = WBSEquipmentTree.TreeId
        Me.ViewState("MaterialId") = 0
        Me.ViewState("LabourId") = 0
    End Sub

    Private Sub FreezeHeaderRowUponScroll()

        Dim strScript As String = "" & vbNewLine & _
                                "<script type=""text/javascript"">" & vbNewLine & _
                                "var gridview_header_top_position = 0;" & vbNewLine & _
                                "$(document).ready(function() {" & vbNewLine & _
                                " $(window).scroll(function() " & vbNewLine & _
                                "{" & vbNewLine & _
                                "" & "try{" & vbNewLine & _
                                " var jHeaderRow = $('table.gridview_style tr th');" & vbNewLine & _
                                "if(gridview_header_top_position == 0)" & vbNewLine & _
                                " gridview_header_top_position = jHeaderRow.offset().top;" & vbNewLine & _
                                vbNewLine & _
                                "if ($(window).scrollTop() >= gridview_header_top_position) " & vbNewLine & _
                                " {" & vbNewLine & _
                                " //Persist the value of the left, the width and save them in the attribute" & vbNewLine & _
                                "jHeaderRow.each(function() {" & vbNewLine & _
                                " var jHeaderCell = $(this);" & vbNewLine & _
                                "if(jHeaderCell.attr('orginal_left') == null) //Make sure the attribute is assigned in one time deal." & vbNewLine & _
                                "{" & vbNewLine & _
                                "var left = jHeaderCell.offset().left;" & vbNewLine & _
                                "var browserInfo = navigator.userAgent.toLowerCase();" & vbNewLine & _
                                vbNewLine & _
                                "//The overlapping border between adjacent cells occurs." & vbNewLine & _
                                "//There is no absolute solution for that. Must apply the workaround for each browser." & vbNewLine & _
                                "if(browserInfo.indexOf('firefox') > -1) //For FireFox" & vbNewLine & _
                                "{" & vbNewLine & _
                                "jHeaderCell.attr('orginal_left', left - 1); //Must substract 1 pixel for FireFox" & vbNewLine & _
                                " jHeaderCell.attr('orginal_width', jHeaderCell.width());" & vbNewLine & _
                                "}" & vbNewLine & _
                                " else" & vbNewLine & _
                                "if(browserInfo.indexOf('ie') > -1 || browserInfo.indexOf('chrome') > -1 || browserInfo.indexOf('opera') > -1)" & vbNewLine & _
                                "{" & vbNewLine & _
                                "jHeaderCell.attr('orginal_left', left);" & vbNewLine & _
                                " //For browswers Chrome, Opera: Add up 1 pixel for the header cell's width" & vbNewLine & _
                                " jHeaderCell.attr('orginal_width', jHeaderCell.width() + 1);" & vbNewLine & _
                                " }" & vbNewLine & _
                                "else" & vbNewLine & _
                                "{" & vbNewLine & _
                                "jHeaderCell.attr('orginal_left', left);" & vbNewLine & _
                                "jHeaderCell.attr('orginal_width', jHeaderCell.width());" & vbNewLine & _
                                "}" & vbNewLine & _
                                "}" & vbNewLine & _
                                "});" & vbNewLine & vbNewLine & _
                                "jHeaderRow.each(function() {" & vbNewLine & _
                                "var jHeaderCell = $(this);" & vbNewLine & _
                                "//var left = jHeaderCell.offset().left;" & vbNewLine & _
                                vbNewLine & _
                                "jHeaderCell.css('position', 'fixed');" & vbNewLine & _
                                "jHeaderCell.css('top', '40px');" & vbNewLine & _
                                vbNewLine & _
                                "//Restore the left and width after changing cell's position" & vbNewLine & _
                                "jHeaderCell.css('left', jHeaderCell.attr('orginal_left') + 'px');" & vbNewLine & _
                                "jHeaderCell.css('width', jHeaderCell.attr('orginal_width') + 'px');" & vbNewLine & _
                                "});" & vbNewLine & _
                                "}" & vbNewLine & _
                                "else" & vbNewLine & _
                                "{" & vbNewLine & _
                                "jHeaderRow.css('position', ''); //Put it back where the orginal position belongs" & vbNewLine & _
                                "jHeaderRow.css('top', gridview_header_top_position + 'px');" & vbNewLine & _
                                "}" & vbNewLine & _
                                "} catch(e) {alert(e);}" & vbNewLine & _
                                "});" & vbNewLine & _
                                "}); " & vbNewLine & _
                                "</script>" & vbNewLine & _
                                "    "
        ScriptManager.RegisterStartupScript(Page, Me.GetType(), "script_scroll", strScript, False)
    End Sub

    ''' <summary>
    ''' Binds DropDownList1 to the project's versions through a column computed by the expression
    ''' 'Version ' + Version_No + ' ' + Version_Date. That column is used as both value and text.
    ''' </summary>
    Public Sub GetVersion(ByVal proj_no As Integer)
        Dim objbl As New EditEstimateBL
        Dim dt As New DataTable

        dt = objbl.GetVersion(proj_no)
        dt.Columns.Add("Version", GetType(String), "'Version '+ Version_No + ' ' + Version_Date")

        DropDownList1.DataSource = dt
        DropDownList1.DataValueField = "Version"
        DropDownList1.DataTextField = "Version"
        DropDownList1.DataBind()


    End Sub

    ''' <summary>
    ''' JSON web method for the estimate version grid. When UserCanAccessProject returns False, it
    ''' returns an empty JSON array. Otherwise it returns a list whose first element maps each
    ''' column name to itself, like a header row. Each following element holds one data row as
    ''' strings, with DBNull becoming "". The Parent = 0 and Parent &lt;&gt; 0 branches run the same
    ''' steps.
    ''' </summary>
    <WebMethod()> _
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)>
    Public Shared Function GetAllData(ByVal ProjNo As Integer, ByVal Parent As Integer, _
                                      ByVal Type As Integer, ByVal Level As Integer, _
                                      ByVal FromDate As Date, ByVal ToDate As Date, _
                                      ByVal UserNm As String, ByVal HostNm As String, _
                                      ByVal SelectType As Integer, ByVal Report_id As Integer, ByVal LibItemNo As Integer) As String
        Dim ProjectBL As New ProjectBL()
        Dim dt As New DataTable
        Level = 1
        Dim count1 As Integer
        Dim ColCount As Integer = 0
        Dim index1 As Integer
        Dim intRowCount As Integer
        Dim intColCount As Integer

        Dim dict As Dictionary(Of String, String)
        Dim rows As New List(Of Dictionary(Of String, String))()

        Dim serializer As New JavaScriptSerializer()
        Dim s As String
        Dim cnt As Integer = 0

        If Not UserCanAccessProject(ProjNo) Then
            Return serializer.Serialize(rows)
        End If

        If (Parent = 0) Then
            dt = ProjectBL.GetEstimateVersionDetails(ProjNo, Parent, SelectType, LibItemNo)

            dict = New Dictionary(Of String, String)


            For Each column As DataColumn In dt.Columns
                ' At most 500 columns are copied into each dictionary. Later columns are dropped
                ' from both the header and the rows.
                If cnt < 500 Then
                    dict.Add(column.ColumnName, column.ColumnName)
                    cnt = cnt + 1
                Else : Exit For
                End If
            Next
            ' Dictionary.Add throws on a duplicate key. A result set that already has a ParentId
            ' or LevelId column therefore makes the call fail.
            dict.Add("ParentId", "ParentId")
            dict.Add("LevelId", "LevelId")
            rows.Add(dict)

            For Each dRow As DataRow In dt.Rows
                cnt = 0
                dict = New Dictionary(Of String, String)


                For Each column As DataColumn In dt.Columns

                    If cnt < 500 Then
                        If IsDBNull(dRow(column)) Then
                            dict.Add(column.ColumnName, "")
                        Else
                            dict.Add(column.ColumnName, dRow(column).ToString())
                        End If

                        cnt = cnt + 1
                    Else : Exit For
                    End If

                Next
                ' Every row carries, as ParentId, the Parent argument it was requested with.
                dict.Add("ParentId", Parent.ToString())

                Dim strTreeId As String
                Dim intDotCount As Integer
                Dim intLevelId As Integer

                ' LevelId is the number of dots in Tree_id minus one. For example, "7.3.2." has 3
                ' dots and gives 2, while "7." gives 0.
                strTreeId = dRow("Tree_id").ToString()
                intDotCount = strTreeId.Split(".").Length - 1
                intLevelId = intDotCount - 1
                dict.Add("LevelId", intLevelId.ToString())
                rows.Add(dict)
            Next
        ElseIf (Parent <> 0) Then
            dt = ProjectBL.GetEstimateVersionDetails(ProjNo, Parent, SelectType, LibItemNo)

            dict = New Dictionary(Of String, String)


            For Each column As DataColumn In dt.Columns
                If cnt < 500 Then
                    dict.Add(column.ColumnName, column.ColumnName)
                    cnt = cnt + 1
                Else : Exit For
                End If
            Next
            dict.Add("ParentId", "ParentId")
            dict.Add("LevelId", "LevelId")
            rows.Add(dict)

            For Each dRow As DataRow In dt.Rows
                cnt = 0
                dict = New Dictionary(Of String, String)


                For Each column As DataColumn In dt.Columns

                    If cnt < 500 Then
                        If IsDBNull(dRow(column)) Then
                            dict.Add(column.ColumnName, "")
                        Else
                            dict.Add(column.ColumnName, dRow(column).ToString())
                        End If

                        cnt = cnt + 1
                    Else : Exit For
                    End If

                Next
                dict.Add("ParentId", Parent.ToString())

                Dim strTreeId As String
                Dim intDotCount As Integer
                Dim intLevelId As Integer

                strTreeId = dRow("Tree_id").ToString()
                intDotCount = strTreeId.Split(".").Length - 1
                intLevelId = intDotCount - 1
                dict.Add("LevelId", intLevelId.ToString())
                rows.Add(dict)
            Next
        End If

        s = serializer.Serialize(rows)
        Return serializer.Serialize(rows)
    End Function

    ''' <summary>
    ''' Returns the WBS rows below Parent for the project as a JSON array of objects keyed by column
    ''' name.
    ''' </summary>
    <WebMethod()> _
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)>
    Public Shared Function GetProjectWBS(ByVal ProjNo As Integer, ByVal Parent As Integer) As String

        Dim ProjectBL As New ProjectBL()
        Dim dt As New DataTable
        dt = ProjectBL.GetProjectWBS(ProjNo, Parent)
        Return DataTableToJSONWithJavaScriptSerializer(dt)

    End Function

    Private Shared Function GetImage(ByVal NodeTpe As String, ByVal Status As String) As String
        Dim strImageUrl As String = ""

        If NodeTpe = "Group" Then
            strImageUrl = "http://webhost.example/ProjectApp/Images/Task-group.png"
        Else
            Select Case (Status)
                Case "1"
                    strImageUrl = "http://webhost.example/ProjectApp/Images/Task-Tentative.png"
                Case "2"
                    strImageUrl = "http://webhost.example/ProjectApp/Images/Task-Normal.png"
                Case "3"
                    strImageUrl = "http://webhost.example/ProjectApp/Images/Task-Confirm.png"
                Case "4"
                    strImageUrl = "http://webhost.example/ProjectApp/Images/Task-Started.png"
                Case "5"
                    strImageUrl = "http://webhost.example/ProjectApp/Images/Task-Completed.png"
                Case Else
                    strImageUrl = "http://webhost.example/ProjectApp/Images/Task-Tentative.png"
            End Select
        End If
        Return strImageUrl
    End Function
    ''' <summary>
    ''' Turns each row into a dictionary of column names and values in column order, then serializes
    ''' the list; an empty table yields "[]". Values are passed as their raw objects, so the
    ''' serializer decides their JSON form.
    ''' </summary>
    Public Shared Function DataTableToJSONWithJavaScriptSerializer(ByVal table As DataTable) As String
        Dim jsSerializer As New JavaScriptSerializer()
        Dim parentRow As New List(Of Dictionary(Of String, Object))()
        Dim childRow As Dictionary(Of String, Object)
        For Each row As DataRow In table.Rows
            childRow = New Dictionary(Of String, Object)()
            For Each col As DataColumn In table.Columns
                childRow.Add(col.ColumnName, row(col))
            Next

            parentRow.Add(childRow)

        Next
        Return jsSerializer.Serialize(parentRow)
    End Function
End Class
