Imports System.Data
Imports BusinessLogicLayer
Imports System.Web.UI
Imports System.Text
Imports System.Web.UI.WebControls
Imports System.Collections.Generic

Partial Class Transactions_WBS_Budget_
    Inherits PageBase
    ''' <summary>
    ''' Shared business-logic instance used only by GetLibraryNoForProject; BindMasters declares a
    ''' local variable with the same name, so it does not go through this field.
    ''' </summary>
    Dim objTaskBL As New TaskBL



    Public Sub LoadHeaderLock()

    End Sub

    ''' <summary>
    ''' The base Page_Load runs first, so anything it prepares is ready before the trees and
    ''' controls are set up here.
    ''' </summary>
    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)

        ' Load runs before control change events. The library number given to the four trees is
        ' therefore the hdLibNo value posted back, which ddlProject_SelectedIndexChanged stored on
        ' an earlier request. It is reassigned on every request, postbacks included, because the
        ' tree controls are not told otherwise which library to read.
        WBSEquipmentTree.LibNo = hdLibNo.Value
        WBSLabourTree.LibNo = hdLibNo.Value
        WBSMaterialTree.LibNo = hdLibNo.Value
        WBSTaskTree.LibNo = hdLibNo.Value


        ' First request only: fills the version list for project 0, the template list, and a
        ' default date range from sixty days ago to today.
        If (IsPostBack = False) Then
            GetVersion(0)
            LoadTemplates()
            ' The implicit Date-to-String conversion uses the current culture's format. These
            ' texts are what the client later hands to GetAllData, which converts them back the
            ' same implicit way.
            txtFromDate.Text = Date.Today.AddDays(-60)
            txtToDate.Text = Date.Today
        End If

        Dim intSearchID As Integer
        If Me.hdnSearchNodeTreeID.Value <> "-1" Then
            intSearchID = 0
            If Me.ddlProject.SelectedItem IsNot Nothing Then
            End If
        End If
        ' The hidden search-node value is put back to "-1" on every request, so a value posted by
        ' the client affects only the request that carries it.
        Me.hdnSearchNodeTreeID.Value = "-1"

        Try
            ' Order matters on first load: BindMasters fills ddlProject before anything reads a
            ' selected project, and SetSearchType(0) shows the task tree to match the default
            ' search type.
            If IsPostBack = False Then

                BindMasters()
                DefaultSettings()
                GenerateTableForGrid()
                SetSearchType(0)

            End If

            ' Runs on every request inside the same Try, so an exception it raises is logged and
            ' reported like one from the first-load setup.
            LoadHeaderLock()

        Catch ex As Exception
            ' The only extra context logged with a page-load failure is the session user name.
            Dim objStrBuilder As New StringBuilder
            objStrBuilder.Append("User=" & Session("username"))
            ExceptionHandler(ex, objStrBuilder.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Builds the per-version grid for one resource kind. rdbtnSelect value 1 means material, 2
    ''' labour and 3 equipment. Any other value leaves dtGrid as an empty table, so the Rows.Count
    ''' check below skips binding and the grid keeps whatever it showed before.
    ''' </summary>
    Private Sub FillMaterialLabAndEquipGrid()
        Dim obj As EstimateChangeBrowseBL
        obj = New EstimateChangeBrowseBL()

        Dim dtGrid As DataTable
        dtGrid = New DataTable()
        Dim strUnderLine As String = ""


        If rdbtnSelect.SelectedValue = 1 Then
            dtGrid = obj.GetMatLabEqp_EstimateVersionBrowseDetails(ddlProject.SelectedItem.Value, ViewState("TreeId"), SearchEntityType.Material, hdTreeId.Value)
        End If

        If rdbtnSelect.SelectedValue = 2 Then
            dtGrid = obj.GetMatLabEqp_EstimateVersionBrowseDetails(ddlProject.SelectedItem.Value, ViewState("TreeId"), SearchEntityType.Labor, hdTreeId.Value)
        End If
        If rdbtnSelect.SelectedValue = 3 Then
            dtGrid = obj.GetMatLabEqp_EstimateVersionBrowseDetails(ddlProject.SelectedItem.Value, ViewState("TreeId"), SearchEntityType.Equipment, hdTreeId.Value)
        End If

        ' CreateGridControls replaces this with the project's version count and rebuilds the grid
        ' columns. The loops below run once per version and rely on that count.
        ViewState("columnCount") = 0
        CreateGridControls()
        ' The ViewState value goes through ToString and then through an implicit conversion to
        ' Integer.
        Dim columnCount As Integer = ViewState("columnCount").ToString()

        If dtGrid.Rows.Count > 0 Then

            ' Builds the "Total" row. Each version column is the sum of that column over every
            ' data row, since Compute's empty filter selects all rows. Example: with two versions
            ' and Ver1Qty values 3 and 5, the total's Ver1Qty is 8.
            Dim newRow = dtGrid.NewRow()
            newRow("Name") = "Total"

            For i As Integer = 1 To columnCount
                Dim objExpectedQty = dtGrid.Compute("Sum(Ver" & CStr(i) & "Qty)", "")
                Dim objExpectedCost = dtGrid.Compute("Sum(Ver" & CStr(i) & "EstimatedCost)", "")


                Dim objActualCost = dtGrid.Compute("Sum(Ver" & CStr(i) & "ActualCost)", "")

                If objExpectedQty IsNot Nothing Then
                    newRow("Ver" & CStr(i) & "Qty") = objExpectedQty
                Else
                    newRow("Ver" & CStr(i) & "Qty") = 0
                End If
                If objExpectedCost IsNot Nothing Then
                    newRow("Ver" & CStr(i) & "EstimatedCost") = objExpectedCost
                Else
                    newRow("Ver" & CStr(i) & "EstimatedCost") = 0
                End If
                If objActualCost IsNot Nothing Then
                    newRow("Ver" & CStr(i) & "ActualCost") = objActualCost
                Else
                    newRow("Ver" & CStr(i) & "ActualCost") = 0
                End If

            Next
            ' The total is inserted at position 0 so it shows as the first grid row.
            ' imgbtnPrint_Click starts its loop at row 1 so that it skips this row.
            dtGrid.Rows.InsertAt(newRow, 0)
            divGrid.Visible = True
            gvEstimateVersionBrowse.DataSource = dtGrid
            gvEstimateVersionBrowse.DataBind()
        End If


    End Sub
    ''' <summary>
    ''' Sets the hidden fields the client script reads on first load. hdTaskName "ALL" is later
    ''' passed to the report viewer URL, and hdTreeId "" is the tree filter used by
    ''' FillMaterialLabAndEquipGrid.
    ''' </summary>
    Private Sub DefaultSettings()

        hdPageType.Value = PageType.WBS
        hdSelectedNode.Value = 0
        hdTaskNo.Value = 0

        Dim dsDocumentPath As DataSet
        Dim objDMS As New DocumentManagementService.DocumentManagementService
        ' Looks up the stored path for the MSP XML document type for this session. The third
        ' column (index 2) of the first returned row is taken as the server path.
        dsDocumentPath = objDMS.GetDocumentPath(Constants.DocTypeID.MSPXML, SessionManager.GUID)
        ' With no rows, hdMSPXMLServerPath keeps its markup or previously posted value.
        If dsDocumentPath.Tables(0).Rows.Count > 0 Then
            hdMSPXMLServerPath.Value = dsDocumentPath.Tables(0).Rows(0).Item(2)
        End If
        hdTaskName.Value = "ALL"
        hdTreeId.Value = ""

    End Sub

    ' To Generate table with required version numbers.....

    Private Function GenerateTableForGrid() As DataTable

        ' The schema is always 2 key columns plus 3 per version for 12 versions, 38 untyped
        ' (string) columns in all, whatever the project's real version count is.
        Dim dtGrid As New DataTable
        Dim Count As Integer = 12

        dtGrid.Columns.Add("TaskNo")
        dtGrid.Columns.Add("TaskName")

        For i As Integer = 1 To Count
            dtGrid.Columns.Add("Ver" & CStr(i) & "Qty")
            dtGrid.Columns.Add("Ver" & CStr(i) & "EstimatedCost")
            dtGrid.Columns.Add("Ver" & CStr(i) & "ActualCost")
        Next

        dtGrid.AcceptChanges()
        Return dtGrid
    End Function
    ''' <summary>
    ''' Loads the projects visible to the current user and session GUID into ddlProject. When the
    ''' list is Nothing or empty, the dropdown is left untouched.
    ''' </summary>
    Private Sub BindMasters()
        Dim dtProjectList As New DataTable
        Dim objListItem As ListItem
        Dim objTaskBL As New BusinessLogicLayer.TaskBL
        Dim objBLProject As New ProjectBL

        ' Session("UserId").ToString throws if the session has no user id. Page_Load's Try then
        ' reports it.
        dtProjectList = objBLProject.GetProjectList("", SessionManager.GUID, Session("UserId").ToString)

        If Not IsNothing(dtProjectList) Then
            If dtProjectList.Rows.Count > 0 Then


                ' Items are cleared before binding because AppendDataBoundItems is True. Without
                ' the clear, a rebind would add the projects a second time.
                ddlProject.Items.Clear()
                ddlProject.AppendDataBoundItems = True
                ddlProject.DataSource = dtProjectList
                ddlProject.DataValueField = "ProjNo"
                ddlProject.DataTextField = "ProjNM"
                ddlProject.DataBind()

                ' The placeholder has value 0 and is inserted after DataBind so it sits at the
                ' top. ddlProject_SelectedIndexChanged ignores values not greater than 0, and
                ' imgbtnReset_Click selects 0 to return here.
                objListItem = New ListItem
                objListItem.Value = 0
                objListItem.Text = "--Select project--"
                ddlProject.Items.Insert(0, objListItem)

            End If
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the grid columns through CreateGridControls. No data is fetched or bound in this
    ''' method.
    ''' </summary>
    Private Sub BindGridview(ByVal treeId As String, ByVal parent As Integer)


        CreateGridControls()

        Dim objEstimateVersionBrowseBL As New EstimateChangeBrowseBL()
        Dim estimateVersionbrowse As New DataTable


    End Sub
    ''' <summary>
    ''' Defines the grid columns from the selected project's version count and stores that count in
    ''' ViewState("columnCount"). FillMaterialLabAndEquipGrid, FillGridview, GetChildRows,
    ''' GetResourcesDetails and imgbtnPrint_Click all read it. The grid ends up with 3 + 3 ×
    ''' versions columns. With 2 versions that is 9 columns, and cells 3 to 8 hold the version
    ''' values.
    ''' </summary>
    Sub CreateGridControls()

        Dim objEstimateChangeBrowseBL As EstimateChangeBrowseBL
        objEstimateChangeBrowseBL = New EstimateChangeBrowseBL()
        Dim VersionCount As Integer = 0
        Dim dtbl As DataTable
        dtbl = New DataTable()

        dtbl = GenerateTableForGrid()

        ' Needs ddlProject to have a selected item, because SelectedItem.Value is read directly.
        VersionCount = objEstimateChangeBrowseBL.GetVersionCountProjectwise(ddlProject.SelectedItem.Value)
        ViewState("columnCount") = VersionCount
        ' Clearing first stops repeated calls within one request from stacking duplicate columns.
        gvEstimateVersionBrowse.Columns.Clear()
        Dim col As New BoundField()
        ' A search type of 0 (tasks) keys rows by TaskNo. Every other type keys them by
        ' MaterialNo.
        If rdbtnSelect.SelectedValue = 0 Then
            col.HeaderText = "TaskNo"
            col.DataField = "TaskNo"
        Else
            col.HeaderText = "MaterialNo"
            col.DataField = "MaterialNo"
        End If

        col.ControlStyle.Width = 150


        col.Visible = True
        col.ItemStyle.CssClass = "alignleft"
        gvEstimateVersionBrowse.Columns.Add(col)

        col = New BoundField()
        col.HeaderText = "Name"
        col.DataField = "Name"
        col.ControlStyle.Width = 200
        col.ItemStyle.CssClass = "alignleft"

        gvEstimateVersionBrowse.Columns.Add(col)
        col = New BoundField()
        col.HeaderText = "Tree_Id"
        col.DataField = "Tree_Id"
        col.ControlStyle.Width = 150
        ' Tree_Id is bound but hidden. imgbtnPrint_Click reads this position (cell 2) as the tree
        ' id it sends to the report table.
        col.Visible = False
        gvEstimateVersionBrowse.Columns.Add(col)

        ' Each version gets a Qty, EstimatedCost and ActualCost column, in that order. Their
        ' headers carry no version label. gvEstimateVersionBrowse_RowCreated adds a header row
        ' above them with one cell spanning each group of three.
        For i As Integer = 1 To VersionCount
            col = New BoundField()
            col.HeaderText = "Qty"
            col.DataField = "Ver" & i & "Qty"
            col.ControlStyle.Width = 150
            col.ItemStyle.CssClass = "AlignRightinGridlabel"
            gvEstimateVersionBrowse.Columns.Add(col)

            col = New BoundField()
            col.HeaderText = "EstimatedCost"
            col.DataField = "Ver" & i & "EstimatedCost"
            col.ControlStyle.Width = 150
            col.ItemStyle.CssClass = "AlignRightinGridlabel"
            gvEstimateVersionBrowse.Columns.Add(col)


            col = New BoundField()
            col.HeaderText = "ActualCost"
            col.DataField = "Ver" & i & "ActualCost"
            col.ControlStyle.Width = 150
            col.ItemStyle.CssClass = "AlignRightinGridlabel"
            gvEstimateVersionBrowse.Columns.Add(col)
        Next

    End Sub

    ''' <summary>
    ''' Shows the task hierarchy under parentId for the chosen tree, expanded to the depth given by
    ''' level, with a total row on top. GetChildRows does the recursive flattening into a copy of
    ''' the fetched table's schema.
    ''' </summary>
    Private Sub FillGridview(ByVal taskNo As Int64, ByVal level As Integer, ByVal treeId As String, ByVal parentId As Integer)
        Dim columnCount As Integer
        Dim obj As CategoryBudgetBL
        obj = New CategoryBudgetBL()
        Dim intProjno As Integer = ddlProject.SelectedItem.Value
        Dim intTaskno As Integer = hdTaskNo.Value
        Dim dt As New DataTable
        Dim dtBudet As New DataTable
        Dim intTaskLevel As Integer
        Dim intSequence_No As Integer
        intTaskLevel = 0
        intSequence_No = 0
        Dim objEstimateVersionBrowseBL As New EstimateChangeBrowseBL()

        Dim estimateVersionbrowse As New DataTable
        Dim estimateVersionbrowseNew As New DataTable

        ' CreateGridControls must run before GetChildRows because GetChildRows reads
        ' ViewState("columnCount") to fill each version's quantity. The second call after
        ' flattening rebuilds the columns again before binding.
        ViewState("columnCount") = 0
        CreateGridControls()

        estimateVersionbrowse = objEstimateVersionBrowseBL.GetEstimateVersionBrowseDetails(ddlProject.SelectedItem.Value, treeId, parentId)

        ' Clone copies only the schema, so the flattened table starts empty and GetChildRows adds
        ' rows in display order.
        estimateVersionbrowseNew = estimateVersionbrowse.Clone()

        GetChildRows(estimateVersionbrowse, level, estimateVersionbrowseNew)

        ViewState("columnCount") = 0
        CreateGridControls()
        columnCount = ViewState("columnCount").ToString()

        ' Rows.Count is used as a Boolean, so any nonzero count counts as True.
        If estimateVersionbrowseNew.Rows.Count Then
            Dim dtrTaskCodes As DataRow = estimateVersionbrowseNew.Rows(0)
            ' The total only sums rows that share the first row's Parent1. Example: if the first
            ' row's Parent1 is 5, the filter is "Parent1='5'". Resource rows added by
            ' GetResourcesDetails never set Parent1, so they fall outside this filter. Only cost
            ' columns are summed, so the Total row's quantity columns stay empty.
            Dim parent1 As Integer = dtrTaskCodes("Parent1")
            Dim newRow = estimateVersionbrowseNew.NewRow()
            newRow("Name") = "Total"


            For i As Integer = 1 To columnCount
                Dim objExpectedCost = estimateVersionbrowseNew.Compute("Sum(Ver" & CStr(i) & "EstimatedCost)", "Parent1='" & parent1 & "'")
                Dim objActualCost = estimateVersionbrowseNew.Compute("Sum(Ver" & CStr(i) & "ActualCost)", "Parent1='" & parent1 & "'")

                If objExpectedCost IsNot Nothing Then
                    newRow("Ver" & CStr(i) & "EstimatedCost") = objExpectedCost
                Else
                    newRow("Ver" & CStr(i) & "EstimatedCost") = 0
                End If
                If objActualCost IsNot Nothing Then
                    newRow("Ver" & CStr(i) & "ActualCost") = objActualCost
                Else
                    newRow("Ver" & CStr(i) & "ActualCost") = 0
                End If

            Next
            estimateVersionbrowseNew.Rows.InsertAt(newRow, 0)
            divGrid.Visible = True
            gvEstimateVersionBrowse.DataSource = estimateVersionbrowseNew
            gvEstimateVersionBrowse.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Walks dtTable depth-first and copies each row into estimateVersionbrowseNew, with its name
    ''' indented by depth. A task row is followed by its fetched child rows. Any other row type is
    ''' followed by its material, labour and equipment rows. It only goes deeper while a row's level
    ''' is below intLevelCount.
    ''' </summary>
    Private Sub GetChildRows(ByVal dtTable As DataTable, ByVal intLevelCount As Integer, ByVal estimateVersionbrowseNew As DataTable)

        Dim intProjno As Integer = ddlProject.SelectedItem.Value
        Dim obj As New EstimateChangeBrowseBL
        Dim intTaskno As Integer
        Dim intTaskLevel As Integer
        Dim intSequence_No As Integer
        Dim Tree_Id As String
        Dim intCount As Integer
        Dim strUnderLine As String
        Dim strUnderLineNew As String
        Dim i As Integer
        Dim dtBudet As DataTable
        For Each dtrTaskCodes As DataRow In dtTable.Rows

            intTaskno = dtrTaskCodes("Taskno")

            Tree_Id = dtrTaskCodes("Tree_id")
            intCount = Tree_Id.Trim.Split(".").Length
            intTaskLevel = intCount - 2
            strUnderLine = ""
            strUnderLineNew = ""

            ' Adds "__" once for each level from 2 up. Level 2 gives "__" and level 3 gives
            ' "____". Levels 0 and 1 run no iterations and stay unindented. strUnderLineNew is
            ' what gets used, and it stays "" when the loop does not run.
            For i = 2 To intTaskLevel
                strUnderLineNew = strUnderLine & "__"
                strUnderLine = strUnderLineNew
            Next

            ' Task-category rows get their unit shown in brackets. Each version's quantity is set
            ' to the row's volofwork, since the fetched data carries no per-version quantity for
            ' them.
            If dtrTaskCodes.Item("task_type") = SearchEntityType.TaskCategory Then
                dtrTaskCodes.Item("name") = strUnderLineNew & dtrTaskCodes.Item("name") & " ( " & dtrTaskCodes.Item("unit_name") & " ) "
                'column Count
                Dim columnCount As Integer
                columnCount = ViewState("columnCount").ToString()
                For j As Integer = 1 To columnCount
                    dtrTaskCodes.Item("Ver" & CStr(j) & "Qty") = dtrTaskCodes.Item("volofwork")
                Next
            Else
                dtrTaskCodes.Item("name") = strUnderLineNew & dtrTaskCodes.Item("name")
            End If

            ' The source row is changed in place before ImportRow copies it, so dtTable also ends
            ' up holding the indented names. AcceptChanges after each import marks every copied
            ' row as unchanged.
            estimateVersionbrowseNew.ImportRow(dtrTaskCodes)
            estimateVersionbrowseNew.AcceptChanges()
            If intTaskLevel < intLevelCount Then
                ' The type is compared with TaskType.Task here, but with
                ' SearchEntityType.TaskCategory above. A task is expanded by fetching its children
                ' with its Tree_Id and Taskno. Any other type gets resource rows appended directly
                ' beneath it.
                If dtrTaskCodes.Item("Task_type") = TaskType.Task Then
                    dtBudet = obj.GetEstimateVersionBrowseDetails(ddlProject.SelectedItem.Value, Tree_Id, dtrTaskCodes.Item("Taskno"))
                    GetChildRows(dtBudet, intLevelCount, estimateVersionbrowseNew)
                Else
                    Call GetResourcesDetails(ddlProject.SelectedItem.Value, intTaskno, estimateVersionbrowseNew, strUnderLineNew)
                End If
            End If

        Next

    End Sub
    ''' <summary>
    ''' Appends one row per material, labour and equipment line of the task to dtBudet. Each name is
    ''' one "__" deeper than the task and prefixed (M), (L) or (E). Every version gets the same
    ''' quantity, and estimated cost = quantity × expected price. ActualCost columns are not set for
    ''' these rows.
    ''' </summary>
    Private Sub GetResourcesDetails(ByVal intProjno As Integer, ByVal intTaskno As Integer, ByRef dtBudet As DataTable, ByVal strUnderLineNew As String)

        Dim obj As New CategoryBudgetBL
        Dim drNew As DataRow
        Dim strName As String
        Dim dblQty As Decimal
        Dim dblExpcost As Decimal
        Dim dblActualcost As Decimal
        Dim strActualDate As String
        Dim dblActualQty As Decimal
        Dim intTaskLevel As Integer
        Dim intSequence_No As Integer
        Dim strUnitName As String
        Dim dtResources As New DataTable
        Dim dtMaterial As New DataTable
        Dim dtLabour As New DataTable
        Dim dtEquipment As New DataTable

        dtMaterial = obj.GetMaterialDetails(1, intTaskno, intProjno)

        If dtMaterial.Rows.Count > 0 Then


            For Each drResources As DataRow In dtMaterial.Rows

                drNew = dtBudet.NewRow()

                strName = ""
                strUnitName = ""

                dblExpcost = 0
                dblQty = 0

                ' For materials each raw field is checked for DBNull, so a missing name, unit,
                ' quantity or price stays "" or 0.
                If Not IsDBNull(drResources.Item("Material_name")) Then
                    strName = drResources.Item("Material_name").ToString().Trim()
                End If
                If Not IsDBNull(drResources.Item("unit_name")) Then
                    strUnitName = drResources.Item("unit_name").ToString().Trim()
                End If
                If Not IsDBNull(drResources.Item("v_qty_required")) Then
                    ' Val reads the leading numeric part of the text and returns 0 when there is
                    ' none. Its Double result is stored in a Decimal.
                    dblQty = Val(drResources.Item("v_qty_required").ToString().Trim())
                End If
                If Not IsDBNull(drResources.Item("v_price_expected")) Then
                    dblExpcost = Val(drResources.Item("v_price_expected").ToString().Trim())
                End If

                drNew.Item("taskno") = drResources.Item("Material_No")
                ' Resource rows carry an empty Tree_id, which keeps them apart from task rows.
                ' imgbtnPrint_Click later sends it as the grid's tree id cell.
                drNew.Item("Tree_id") = ""

                Dim strmaterialname As String
                strmaterialname = strUnderLineNew + "__" + "(M)" + strName + " - " + strUnitName
                drNew.Item("name") = strmaterialname

                'column Count
                Dim columnCount As Integer
                columnCount = ViewState("columnCount").ToString()
                For i As Integer = 1 To columnCount
                    drNew.Item("Ver" & CStr(i) & "Qty") = dblQty
                    ' The cost is stored as text formatted to two decimals. Example: quantity 4 at
                    ' price 12.5 gives "50.00".
                    drNew.Item("Ver" & CStr(i) & "EstimatedCost") = Format(dblQty * dblExpcost, "#0.00")
                Next

                dtBudet.Rows.Add(drNew)

            Next
        End If
        dtLabour = obj.GetLabourDetails(1, intTaskno, intProjno)

        If dtLabour.Rows.Count > 0 Then

            For Each drResources As DataRow In dtLabour.Rows

                drNew = dtBudet.NewRow()

                strName = ""
                strUnitName = ""
                dblExpcost = 0
                dblQty = 0
                ' Here the test is on the ToString result, which is never DBNull, so the
                ' assignment always runs. A DBNull field becomes "" and Val turns "" into 0, which
                ' ends the same as the material checks.
                If Not IsDBNull(drResources.Item("labour_name").ToString().Trim()) Then
                    strName = drResources.Item("labour_name").ToString().Trim()
                End If
                If Not IsDBNull(drResources.Item("unit_name").ToString().Trim()) Then
                    strUnitName = drResources.Item("unit_name").ToString().Trim()
                End If
                If Not IsDBNull(drResources.Item("v_qty_required").ToString().Trim()) Then
                    dblQty = Val(drResources.Item("v_qty_required").ToString().Trim())
                End If
                If Not IsDBNull(drResources.Item("v_price_expected").ToString().Trim()) Then
                    dblExpcost = Val(drResources.Item("v_price_expected").ToString().Trim())
                End If

                drNew.Item("taskno") = drResources.Item("Labour_No")
                drNew.Item("Tree_id") = ""

                Dim strLabourName As String
                strLabourName = strUnderLineNew + "__" + "(L)" + strName + " - " + strUnitName
                drNew.Item("name") = strLabourName

                'column Count
                Dim columnCount As Integer
                columnCount = ViewState("columnCount").ToString()
                For i As Integer = 1 To columnCount
                    drNew.Item("Ver" & CStr(i) & "Qty") = dblQty
                    drNew.Item("Ver" & CStr(i) & "EstimatedCost") = Format(dblQty * dblExpcost, "#0.00")
                Next

                dtBudet.Rows.Add(drNew)

            Next
        End If
        dtEquipment = obj.GetEquipmetDetails(1, intTaskno, intProjno)

        If dtEquipment.Rows.Count > 0 Then

            For Each drResources As DataRow In dtEquipment.Rows

                drNew = dtBudet.NewRow()
                ' The key and empty Tree_id are set before the fields are read. The row is still
                ' only added after its name and version values are filled.
                drNew.Item("taskno") = drResources.Item("Equip_No")
                drNew.Item("Tree_id") = ""
                strName = ""
                strUnitName = ""
                dblExpcost = 0
                dblQty = 0
                ' Same pattern as for labour: the string test always passes, and a DBNull field
                ' becomes "" or 0.
                If Not IsDBNull(drResources.Item("equip_name").ToString().Trim()) Then
                    strName = drResources.Item("equip_name").ToString().Trim()
                End If
                If Not IsDBNull(drResources.Item("unit_name").ToString().Trim()) Then
                    strUnitName = drResources.Item("unit_name").ToString().Trim()
                End If
                If Not IsDBNull(drResources.Item("v_qty_required").ToString().Trim()) Then
                    dblQty = Val(drResources.Item("v_qty_required").ToString().Trim())
                End If
                If Not IsDBNull(drResources.Item("v_price_expected").ToString().Trim()) Then
                    dblExpcost = Val(drResources.Item("v_price_expected").ToString().Trim())
                End If


                Dim strEquipmentName As String
                strEquipmentName = strUnderLineNew + "__" + "(E)" + strName + " - " + strUnitName
                drNew.Item("name") = strEquipmentName

                'column Count
                Dim columnCount As Integer
                columnCount = ViewState("columnCount").ToString()
                For i As Integer = 1 To columnCount
                    drNew.Item("Ver" & CStr(i) & "Qty") = dblQty
                    drNew.Item("Ver" & CStr(i) & "EstimatedCost") = Format(dblQty * dblExpcost, "#0.00")
                Next

                dtBudet.Rows.Add(drNew)

            Next
        End If
        ' Marks all appended resource rows as unchanged, matching the rows that GetChildRows
        ' imports.
        dtBudet.AcceptChanges()

    End Sub

    ''' <summary>
    ''' Returns the library number of the project for the current session GUID. The project change
    ''' handler puts it into hdLibNo for the tree controls.
    ''' </summary>
    Private Function GetLibraryNoForProject(ByVal intProjectNo As Integer) As Integer

        Return objTaskBL.GetLibraryNoForProject(intProjectNo, SessionManager.GUID)

    End Function

    ''' <summary>
    ''' Acts only on a real project (value above the 0 placeholder). It stores the library number
    ''' for the trees, shows the details panel, returns the accordion to its first pane with pane 2
    ''' hidden, and labels the selection "All".
    ''' </summary>
    Protected Sub ddlProject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlProject.SelectedIndexChanged
        Dim objMSPBL As New MSPBL
        Try

            ' SelectedValue is a string, so this is an implicit numeric comparison.
            If ddlProject.SelectedValue > 0 Then

                hdLibNo.Value = GetLibraryNoForProject(CInt(ddlProject.SelectedValue))

                Dim strPath As String = objMSPBL.GetMPDPath(ddlProject.SelectedValue)

                If ddlProject.SelectedValue > 0 Then
                    divDetails.Visible = True

                Else
                    divDetails.Visible = False

                End If
                MyAccordion.SelectedIndex = 0
                AccordionPane2.Visible = False

                lblName.Text = "All"
            End If

        Catch ex As Exception
            Dim objStrBuilder As New StringBuilder
            objStrBuilder.Append("User=" & Session("username"))
            ExceptionHandler(ex, objStrBuilder.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the exception and context to the error service, then writes a red "Error in
    ''' Application" heading into the response. If the error service itself throws, the heading is
    ''' followed by that second exception's full text.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
            Services.ErrorHandlingService(ex, strAdditionalInfo)
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1>")
        Catch ex1 As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" + ex1.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' For the header row, builds an extra header row: one blank cell, then one cell per project
    ''' version, each spanning three columns. The first cell of both header and data rows is hidden,
    ''' so the blank cell sits over Name and each version cell sits over its Qty, EstimatedCost and
    ''' ActualCost columns. The version list from GetProjectVersionList must match the count from
    ''' CreateGridControls for the spans to line up.
    ''' </summary>
    Protected Sub gvEstimateVersionBrowse_RowCreated(sender As Object, e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvEstimateVersionBrowse.RowCreated
        If e.Row.RowType = DataControlRowType.Header Then
            Dim objEstimateVersionBrowseBL As New EstimateChangeBrowseBL()
            Dim dtTable As New DataTable
            Dim objGridView As GridView = DirectCast(sender, GridView)
            Dim objGridViewRowHeader As New GridViewRow(0, 0, DataControlRowType.Header, DataControlRowState.Insert)
            Dim objTableCellTotal As New TableCell()
            objTableCellTotal = New TableCell()
            objTableCellTotal.Text = ""
            objTableCellTotal.CssClass = "alignleft"

            objGridViewRowHeader.Cells.Add(objTableCellTotal)
            ' Inserted at position 0 of the grid's inner table so it comes before the standard
            ' header row. It is inserted there again after each version cell is added, so it stays
            ' at the top.
            gvEstimateVersionBrowse.Controls(0).Controls.AddAt(0, objGridViewRowHeader)

            dtTable = objEstimateVersionBrowseBL.GetProjectVersionList(ddlProject.SelectedItem.Value)

            For Each dtr As DataRow In dtTable.Rows

                objTableCellTotal = New TableCell()
                objTableCellTotal.Text = dtr(0).ToString().Trim()
                objTableCellTotal.HorizontalAlign = HorizontalAlign.Center

                objTableCellTotal.ColumnSpan = 3

                objTableCellTotal.CssClass = "AlignRightinGridlabel"


                objGridViewRowHeader.Cells.Add(objTableCellTotal)
                gvEstimateVersionBrowse.Controls(0).Controls.AddAt(0, objGridViewRowHeader)
            Next

            ' Hides the TaskNo or MaterialNo column in the header. The data-row branch below hides
            ' the same column in every body row.
            e.Row.Cells(0).Visible = False
        End If
        If e.Row.RowType = DataControlRowType.DataRow Then
            e.Row.Cells(0).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Puts the page back to its initial state: empty grid, cleared tree selections, level 1, task
    ''' search type, and both dropdowns on their placeholder items ("Select" is inserted by
    ''' LoadTemplates).
    ''' </summary>
    Protected Sub imgbtnReset_Click(sender As Object, e As EventArgs) Handles imgbtnReset.Click

        gvEstimateVersionBrowse.DataSource = Nothing
        gvEstimateVersionBrowse.DataBind()
        ViewState("TaskId") = 0
        ViewState("MaterialId") = 0
        ViewState("LabourId") = 0
        ViewState("EquipId") = 0
        ViewState("TreeId") = ""
        Me.liLevel.Visible = True
        Me.ddlLevel.SelectedValue = 1
        divGrid.Visible = False

        MyAccordion.SelectedIndex = 0
        AccordionPane2.Visible = False
        SetSearchType(0)

        lblName.Text = ""
        lblSearchResult.Text = ""
        ddlProject.SelectedValue = 0
        drpTemplate.SelectedValue = "Select"
    End Sub

    ''' <summary>
    ''' Copies the grid into the report table and opens the report viewer. Earlier rows for this
    ''' user and GUID are deleted first, then one insert is made per grid row except the Total row
    ''' at index 0.
    ''' </summary>
    Protected Sub imgbtnPrint_Click(sender As Object, e As EventArgs) Handles imgbtnPrint.Click
        Try
            ' VB's And evaluates both sides, and the method leaves only when both the project and
            ' the task number are 0.
            If ddlProject.SelectedItem.Value = 0 And hdTaskNo.Value = 0 Then

                Exit Sub

            End If

            If gvEstimateVersionBrowse.Rows.Count = 0 Then
                Exit Sub
            End If

            Dim objValues As ArrayList
            Dim objEstimateVersionBrowseBL As New EstimateChangeBrowseBL()
            Dim strParameter As String
            Dim iCount As Integer
            Dim iTotalcount As Integer
            Dim strReportType As String
            objEstimateVersionBrowseBL.RptEstimateversion_Delete(Session("username"), SessionManager.GUID)
            Dim i, cnt As Integer
            Dim grdRow As GridViewRow
            ' Starts at 1 so the Total row added at position 0 is not sent to the report.
            For cnt = 1 To gvEstimateVersionBrowse.Rows.Count - 1
                grdRow = gvEstimateVersionBrowse.Rows(cnt)
                objValues = New ArrayList
                ' Each row's values are: key cell, name cell, "u", 16 version slots, user name,
                ' company, tree id cell, project number, 0. That makes 24 values in total.
                objValues.Add(grdRow.Cells(0).Text)
                objValues.Add(grdRow.Cells(1).Text)
                objValues.Add("u")
                i = 3
                Dim columnCount As Integer
                columnCount = ViewState("columnCount").ToString()
                ' Reads version cells from index 3 in steps of three. "&nbsp;" is how the grid
                ' renders an empty cell, so it is sent as 0. A fourth value of 0 is appended per
                ' version, giving four slots each. iCount stops the loop after four versions (16
                ' slots).
                For j As Integer = 1 To columnCount
                    If grdRow.Cells(i).Text = "&nbsp;" Then
                        objValues.Add(0)
                    Else
                        objValues.Add(grdRow.Cells(i).Text)
                    End If
                    If grdRow.Cells(i + 1).Text = "&nbsp;" Then
                        objValues.Add(0)
                    Else
                        objValues.Add(grdRow.Cells(i + 1).Text)
                    End If
                    If grdRow.Cells(i + 2).Text = "&nbsp;" Then
                        objValues.Add(0)
                    Else
                        objValues.Add(grdRow.Cells(i + 2).Text)
                    End If
                    objValues.Add(0)
                    iCount = iCount + 4
                    i = i + 3
                    If iCount >= 16 Then
                        Exit For
                    End If
                Next
                ' Pads the row to 16 version slots. Example: 2 versions fill 8 slots, so 8 zeros
                ' follow. With 4 or more versions the range is empty and nothing is added.
                For j As Integer = 1 To 16 - (columnCount * 4)
                    objValues.Add(0)
                Next
                objValues.Add(Session("username"))
                objValues.Add(Session("CompName").ToString())
                If grdRow.Cells(2).Text = "&nbsp;" Then
                    objValues.Add(0)
                Else
                    objValues.Add(grdRow.Cells(2).Text)
                End If

                objValues.Add(ddlProject.SelectedValue)
                objValues.Add(0)
                objEstimateVersionBrowseBL.RptEstimateversion_Insert(objValues)

                ' Reset per row, because the cap check above counts slots for the current row
                ' only.
                iCount = 0
            Next
            strReportType = "Rpt_Estimateversion"

            ' Project and task names are URL-encoded and then JavaScript-string-encoded, because
            ' they go inside a quoted JavaScript string that is also a URL. The report name and
            ' project id are added as they are.
            strParameter = "<script language ='javascript' type ='text/javascript'>window.open('../ReportViewer.aspx?TaskName=" + System.Web.HttpUtility.JavaScriptStringEncode(System.Web.HttpUtility.UrlEncode(hdTaskName.Value)) + "&FileName=" + strReportType + "&Project_Id=" + Me.ddlProject.SelectedItem.Value + "&ProjectName=" + System.Web.HttpUtility.JavaScriptStringEncode(System.Web.HttpUtility.UrlEncode(Me.ddlProject.SelectedItem.Text)) & "','" & "_blank" & "', 'toolbar=yes, scrollbars=yes, resizable=yes, top=0, left=0, width=1000, height=650');</script>"

            ' Registered as a startup script, so the browser opens the report window when the
            ' postback response loads.
            Page.ClientScript.RegisterStartupScript(Me.[GetType](), "r", strParameter)
        Catch ex As Exception
            Dim objStrBuilder As New StringBuilder
            objStrBuilder.Append("User=" & Session("username"))
            ExceptionHandler(ex, objStrBuilder.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Shows exactly one tree: 0 task, 1 material, 2 labour, 3 equipment. This is the same
    ''' numbering rdbtnSelect uses in CreateGridControls and FillMaterialLabAndEquipGrid. Only the
    ''' task tree shows the level selector. Values outside 0 to 3 change nothing.
    ''' </summary>
    Private Sub SetSearchType(ByVal SearchType As Integer)

        Select Case SearchType

            Case 0
                WBSTaskTree.Visible = True
                WBSMaterialTree.Visible = False
                WBSLabourTree.Visible = False
                WBSEquipmentTree.Visible = False
                liLevel.Visible = True
                ' Each tree's node type comes from its own hidden field, which the page markup or
                ' client script fills.
                WBSTaskTree.NodeType = hdTaskList.Value
            Case 1
                WBSTaskTree.Visible = False
                WBSMaterialTree.Visible = True
                WBSLabourTree.Visible = False
                WBSEquipmentTree.Visible = False
                liLevel.Visible = False
                WBSMaterialTree.NodeType = hdMaterialList.Value

            Case 2
                WBSTaskTree.Visible = False
                WBSMaterialTree.Visible = False
                WBSLabourTree.Visible = True
                WBSEquipmentTree.Visible = False
                liLevel.Visible = False
                WBSLabourTree.NodeType = hdLabourList.Value

            Case 3
                WBSTaskTree.Visible = False
                WBSMaterialTree.Visible = False
                WBSLabourTree.Visible = False
                WBSEquipmentTree.Visible = True
                liLevel.Visible = False
                WBSEquipmentTree.NodeType = hdEquipList.Value
        End Select

    End Sub
    Protected Sub rdbtnSelect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rdbtnSelect.SelectedIndexChanged
        ' The radio list's string value is converted to Integer implicitly before it is passed on.
        SetSearchType(rdbtnSelect.SelectedValue)
    End Sub
    ''' <summary>
    ''' Keeps the selected task and its tree path in ViewState for later requests. The resource ids
    ''' are left as they are.
    ''' </summary>
    Protected Sub WBSTaskTree_NodeSelected() Handles WBSTaskTree.NodeSelected

        ViewState("TaskId") = WBSTaskTree.TaskId
        ViewState("TreeId") = WBSTaskTree.TreeId

    End Sub
    ''' <summary>
    ''' Each resource handler clears the other two resource ids, so at most one of material, labour
    ''' or equipment is nonzero after a resource selection. TreeId is what
    ''' FillMaterialLabAndEquipGrid filters on.
    ''' </summary>
    Protected Sub WBSMaterialTree_NodeSelected() Handles WBSMaterialTree.NodeSelected

        ViewState("MaterialId") = WBSMaterialTree.TaskId
        ViewState("TreeId") = WBSMaterialTree.TreeId
        ViewState("LabourId") = 0
        ViewState("EquipId") = 0

    End Sub
    Protected Sub WBSLabourTree_NodeSelected() Handles WBSLabourTree.NodeSelected


        ViewState("LabourId") = WBSLabourTree.TaskId
        ViewState("TreeId") = WBSLabourTree.TreeId
        ViewState("EquipId") = 0
        ViewState("MaterialId") = 0

    End Sub
    Protected Sub WBSEquipmentTree_NodeSelected() Handles WBSEquipmentTree.NodeSelected

        ViewState("EquipId") = WBSEquipmentTree.TaskId
        ViewState("TreeId") = WBSEquipmentTree.TreeId
        ViewState("MaterialId") = 0
        ViewState("LabourId") = 0

    End Sub

    ''' <summary>
    ''' Registers a jQuery script that keeps the header cells of a table with class gridview_style
    ''' in view. Once the window scrolls past the header's first recorded top, each th is fixed 40px
    ''' from the top at its saved left and width. Above that point the header goes back into the
    ''' normal flow. The page must load jQuery.
    ''' </summary>
    Private Sub FreezeHeaderRowUponScroll()
        Dim strScript As String = "" & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "var gridview_header_top_position = 0;" & vbCrLf & "$(document).ready(function() {" & vbCrLf & " $(window).scroll(function() " & vbCrLf & "{" & vbCrLf & "try{" & vbCrLf & " var jHeaderRow = $('table.gridview_style tr th');" & vbCrLf & "if(gridview_header_top_position == 0)" & vbCrLf & " gridview_header_top_position = jHeaderRow.offset().top;" & vbCrLf & vbCrLf & "if ($(window).scrollTop() >= gridview_header_top_position) " & vbCrLf & " {" & vbCrLf & " //Persist the value of the left, the width and save them in the attribute" & vbCrLf & "jHeaderRow.each(function() {" & vbCrLf & " var jHeaderCell = $(this);" & vbCrLf & "if(jHeaderCell.attr('orginal_left') == null) //Make sure the attribute is assigned in one time deal." & vbCrLf & "{" & vbCrLf & "var left = jHeaderCell.offset().left;" & vbCrLf & "var browserInfo = navigator.userAgent.toLowerCase();" & vbCrLf & vbCrLf & "//The overlapping border between adjacent cells occurs." & vbCrLf & "//There is no absolute solution for that. Must apply the workaround for each browser." & vbCrLf & "if(browserInfo.indexOf('firefox') > -1) //For FireFox" & vbCrLf & "{" & vbCrLf & "jHeaderCell.attr('orginal_left', left - 1); //Must substract 1 pixel for FireFox" & vbCrLf & " jHeaderCell.attr('orginal_width', jHeaderCell.width());" & vbCrLf & "}" & vbCrLf & " else" & vbCrLf & "if(browserInfo.indexOf('ie') > -1 || browserInfo.indexOf('chrome') > -1 || browserInfo.indexOf('opera') > -1)" & vbCrLf & "{" & vbCrLf & "jHeaderCell.attr('orginal_left', left);" & vbCrLf & " //For browswers Chrome, Opera: Add up 1 pixel for the header cell's width" & vbCrLf & " jHeaderCell.attr('orginal_width', jHeaderCell.width() + 1);" & vbCrLf & " }" & vbCrLf & "else" & vbCrLf & "{" & vbCrLf & "jHeaderCell.attr('orginal_left', left);" & vbCrLf & "jHeaderCell.attr('orginal_width', jHeaderCell.width());" & vbCrLf & "}" & vbCrLf & "}" & vbCrLf & "});" & vbCrLf & vbCrLf & "jHeaderRow.each(function() {" & vbCrLf & "var jHeaderCell = $(this);" & vbCrLf & "//var left = jHeaderCell.offset().left;" & vbCrLf & vbCrLf & "jHeaderCell.css('position', 'fixed');" & vbCrLf & "jHeaderCell.css('top', '40px');" & vbCrLf & vbCrLf & "//Restore the left and width after changing cell's position" & vbCrLf & "jHeaderCell.css('left', jHeaderCell.attr('orginal_left') + 'px');" & vbCrLf & "jHeaderCell.css('width', jHeaderCell.attr('orginal_width') + 'px');" & vbCrLf & "});" & vbCrLf & "}" & vbCrLf & "else" & vbCrLf & "{" & vbCrLf & "jHeaderRow.css('position', ''); //Put it back where the orginal position belongs" & vbCrLf & "jHeaderRow.css('top', gridview_header_top_position + 'px');" & vbCrLf & "}" & vbCrLf & "} catch(e) {alert(e);}" & vbCrLf & "});" & vbCrLf & "}); " & vbCrLf & "</script>" & vbCrLf & "    "

        ' The "script_scroll" key lets a second registration within the same request be ignored
        ' rather than emitted twice.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "script_scroll", strScript, False)
    End Sub

    ''' <summary>
    ''' Fills DropDownList1 with the project's versions. A computed "Version" column joins 'Version
    ''' ', the version number and its date, and it is used as both the value and the text.
    ''' </summary>
    Public Sub GetVersion(proj_no As Integer)
        Dim obj As New EditEstimateBL()
        Dim dt As New DataTable()
        dt = obj.GetVersion(proj_no)
        dt.Columns.Add("Version", GetType(String), "'Version '+ Version_No + ' ' + Version_Date")
        DropDownList1.DataSource = dt
        DropDownList1.DataValueField = "Version"
        DropDownList1.DataTextField = "Version"
        DropDownList1.DataBind()


    End Sub

    ''' <summary>
    ''' Binds the saved report templates for this session, then inserts "Select" at 0 and "Add New
    ''' Template" at 1. Their values equal their text, which is what the template handlers compare
    ''' SelectedValue against.
    ''' </summary>
    Private Sub LoadTemplates()
        Dim objProjectBL As New ProjectBL
        Dim dtTemplates As New DataTable

        dtTemplates = objProjectBL.LoadTemplates(SessionManager.GUID)

        If Not dtTemplates Is Nothing And dtTemplates.Rows.Count > 0 Then

            drpTemplate.DataSource = dtTemplates
            drpTemplate.DataTextField = "Report_Title"
            drpTemplate.DataValueField = "Report_id"
            drpTemplate.DataBind()
            ' The string indexes are converted to integers by Items.Insert's parameter type.
            drpTemplate.Items.Insert("0", "Select")
            drpTemplate.Items.Insert("1", "Add New Template")

        Else
            drpTemplate.DataSource = dtTemplates
            drpTemplate.DataTextField = "Report_Title"
            drpTemplate.DataValueField = "Report_id"
            drpTemplate.DataBind()
            drpTemplate.Items.Insert("0", "Select")
            drpTemplate.Items.Insert("1", "Add New Template")

        End If
    End Sub

    ''' <summary>
    ''' In effect the edit link is disabled only while "Select" is chosen. Both "Add New Template"
    ''' and a saved template enable it.
    ''' </summary>
    Protected Sub drpTemplate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles drpTemplate.SelectedIndexChanged
        Dim id As Integer
        Dim templateid As String
        If Integer.TryParse(drpTemplate.SelectedValue, id) Then
            templateid = drpTemplate.SelectedValue
        Else
            templateid = 0
        End If
        If drpTemplate.SelectedValue = "Add New Template" Then
            lnkUpdateTemplate.Enabled = True

        End If
        If drpTemplate.SelectedValue = "Select" Then
            lnkUpdateTemplate.Enabled = False
        Else
            lnkUpdateTemplate.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Loads the field list for report p1 into the popup's DataList. lnkUpdateTemplate_Click passes
    ''' 0 for a new template.
    ''' </summary>
    Private Sub LoadTemplatePopUpData(ByVal p1 As Integer)
        Dim objProjectBL As New ProjectBL
        Dim dtTemplates As New DataTable
        dtTemplates = objProjectBL.LoadPopUpTemplateData(p1)

        If Not dtTemplates Is Nothing And dtTemplates.Rows.Count > 0 Then
            dlTemplates.DataSource = dtTemplates
            dlTemplates.DataBind()

        End If
    End Sub

    ''' <summary>
    ''' Prepares the template popup. "Add New Template" opens an empty new-mode form. Any other
    ''' choice opens modify mode prefilled with the selected template's name. The field list for
    ''' that report id is then shown in the modal popup.
    ''' </summary>
    Protected Sub lnkUpdateTemplate_Click(sender As Object, e As EventArgs) Handles lnkUpdateTemplate.Click
        Session("Mode") = "0" 'value 0 indicates that the popup is being opened in "new" mode and value 1 means"modify" mode

        Dim reportid As Integer

        If drpTemplate.SelectedValue = "Add New Template" Then
            reportid = 0
            txtTemplate.Text = ""
            lblMsg.Text = " "
            lblMsg.Visible = False
            lblHeader.Text = "Add New Template"
            Session("Mode") = "0"
        Else
            ' Reaching here means a saved template is chosen. "Select" is ruled out because
            ' drpTemplate_SelectedIndexChanged disables this link for it, so the value is a
            ' numeric Report_id.
            reportid = drpTemplate.SelectedValue
            Dim templatename As String = drpTemplate.SelectedItem.Text.Trim()
            txtTemplate.Text = templatename
            lblHeader.Text = "Modify Template"
            Session("Mode") = "1"
            lblMsg.Text = " "
            lblMsg.Visible = False
        End If

        LoadTemplatePopUpData(reportid)
        mdlTemplates.Show()
    End Sub

    ''' <summary>
    ''' Session("Mode") picks the path. "0" creates a template and its field list, then switches to
    ''' "1". "1" saves the checked fields against an existing report number.
    ''' </summary>
    Protected Sub lnkSaveTemplate_Click(sender As Object, e As EventArgs) Handles lnkSaveTemplate.Click
        Dim objProjectBL As New ProjectBL
        Dim reportid, Reportno As Integer
        Dim ListofFieldnames As String

        If Session("Mode") = "0" Then
            If txtTemplate.Text.Trim() = "" Then
                lblMsg.Visible = True
                lblMsg.Text = "Please enter Template Name"
            Else
                ' Creates the report with ReportType.BudgetByVersion and returns its id. That id
                ' is used as the report number for the field insert.
                reportid = objProjectBL.WBSReport_InsertMultiple(txtTemplate.Text.Trim(), "", 0, ReportType.BudgetByVersion, SessionManager.GUID, "")
                Reportno = reportid
                Dim TotalCount As Integer = dlTemplates.Items.Count
                Dim chkall As CheckBox
                Dim lblitem As Label

                For i As Integer = 0 To TotalCount - 1
                    chkall = TryCast(dlTemplates.Items(i).FindControl("chkSelected"), CheckBox)
                    If chkall.Checked Then
                        lblitem = TryCast(dlTemplates.Items(i).FindControl("lblitem"), Label)
                        ' Builds a quoted, comma-separated list with a trailing comma. Example:
                        ' checked items A and B give "'A','B',". ListofFieldnames starts as
                        ' Nothing, which VB string concatenation treats as empty.
                        ListofFieldnames = ListofFieldnames + "'" + lblitem.Text + "'" + ","
                    End If
                Next

                objProjectBL.WBSReportField_InsertMultiple(ListofFieldnames, Reportno)
                lblMsg.Visible = True
                lblMsg.Text = "Report Template '" + txtTemplate.Text.Trim() + "' saved successfully, Please select report columns."
                ' Keeps the new id so the following modify-mode save can reselect it after
                ' LoadTemplates rebinds the dropdown.
                Session("Template") = reportid
                Session("Mode") = "1"
                LoadTemplates()
                drpTemplate.SelectedValue = Reportno
            End If
        Else
            ' Report number 0 is used when no template is chosen.
            If drpTemplate.SelectedValue = "Select" Then
                Reportno = 0
            Else
                ' Right after a template is created, its id is taken from Session("Template") and
                ' then cleared. The dropdown is reloaded and set to that id so the new template
                ' shows as selected.
                If Session("Template") IsNot Nothing Then
                    Reportno = CInt(Session("Template"))
                    Session("Template") = Nothing
                    LoadTemplates()
                    drpTemplate.SelectedValue = Reportno
                Else
                    Reportno = CInt(drpTemplate.SelectedValue)
                End If


            End If

            Dim TotalCount As Integer = dlTemplates.Items.Count
            Dim chkall As CheckBox
            Dim lblitem As Label

            For i As Integer = 0 To TotalCount - 1
                chkall = TryCast(dlTemplates.Items(i).FindControl("chkSelected"), CheckBox)
                If chkall.Checked Then
                    lblitem = TryCast(dlTemplates.Items(i).FindControl("lblitem"), Label)
                    ListofFieldnames = ListofFieldnames + "'" + lblitem.Text + "'" + ","
                End If
            Next

            objProjectBL.WBSReportField_InsertMultiple(ListofFieldnames, Reportno)

            lblMsg.Text = "Report template saved successfully"
            lblMsg.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Resets the popup to new-template mode with an empty name, a hidden message and every field
    ''' checkbox cleared.
    ''' </summary>
    Protected Sub lnkNewTemplate_Click(sender As Object, e As EventArgs) Handles lnkNewTemplate.Click

        txtTemplate.Text = ""
        lblMsg.Text = " "
        lblMsg.Visible = False
        Session("Mode") = "0"
        Dim TotalCount As Integer = dlTemplates.Items.Count
        Dim chkall As CheckBox

        For i As Integer = 0 To TotalCount - 1
            chkall = TryCast(dlTemplates.Items(i).FindControl("chkSelected"), CheckBox)
            If chkall.Checked Then
                chkall.Checked = False
            End If
        Next


    End Sub

    ''' <summary>
    ''' Page method called from client script. It returns budget rows as a JSON array of
    ''' string-to-string objects, one per row, with only the first 20 columns of each row included.
    ''' ParentId and LevelId are added to each object.
    ''' </summary>
    <System.Web.Script.Services.ScriptMethod(ResponseFormat:=System.Web.Script.Services.ResponseFormat.Json)>
    <System.Web.Services.WebMethod> _
    Public Shared Function GetAllData(ProjNo As Integer, Parent As Integer, Type As Integer, Level As Integer, FromDate As String, ToDate As String, UserNm As String,
                                       HostNm As String, SelectType As Integer, Report_id As Integer) As String

        Dim objProjBL As New ProjectBL
        Dim dtGetBudget As New DataTable
        Dim fromdt, todt As Date
        Dim i As Integer = 0
        Dim indexval As Integer = 0
        Dim countIndex As Integer = 0
        Dim columnCount As Integer = 0
        Dim GetListAllGwList As List(Of Dictionary(Of String, String))
        Dim GetRowGwList As Dictionary(Of String, String)
        Dim strTreeId As String
        Dim index As Integer

        Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer()
        GetListAllGwList = New List(Of Dictionary(Of String, String))

        ' The date strings are converted implicitly using the server's current culture. A string
        ' that does not parse raises an exception from this method.
        fromdt = FromDate
        todt = ToDate

        ' For the top level (Parent 0), the first array element is a header object mapping each
        ' included column name to itself, followed by the rows in source order.
        If Parent = 0 Then
            dtGetBudget = objProjBL.GetBudgetProcessDetails(ProjNo, Parent, Type, Level, fromdt, todt, UserNm, HostNm, SelectType, Report_id)

            Dim GetRowGwsingleKey As Dictionary(Of String, String)
            GetRowGwsingleKey = New Dictionary(Of String, String)
            For Each column As DataColumn In dtGetBudget.Columns
                If indexval < 20 Then
                    GetRowGwsingleKey.Add(column.ColumnName, column.ColumnName)
                    indexval = indexval + 1
                Else
                    Exit For
                End If
            Next
            ' If either of these names is already among the first 20 columns, Dictionary.Add
            ' throws on the duplicate key.
            GetRowGwsingleKey.Add("ParentId", "ParentId")
            GetRowGwsingleKey.Add("LevelId", "LevelId")

            GetListAllGwList.Add(GetRowGwsingleKey)

            For Each row As DataRow In dtGetBudget.Rows
                indexval = 0
                GetRowGwList = New Dictionary(Of String, String)
                For Each column As DataColumn In dtGetBudget.Columns
                    If indexval < 20 Then
                        ' DBNull becomes "", so every value in the JSON is a string.
                        If IsDBNull(row(column)) Then
                            GetRowGwList.Add(column.ColumnName, "")
                        Else
                            GetRowGwList.Add(column.ColumnName, row(column).ToString)
                        End If

                        indexval = indexval + 1
                    Else
                        Exit For
                    End If
                Next
                GetRowGwList.Add("ParentId", Parent.ToString)
                strTreeId = row("Tree_id").ToString()
                ' LevelId = segment count − 2, the same depth rule GetChildRows uses. Example:
                ' Tree_id "1.2.3" has 3 segments, so LevelId "1".
                index = strTreeId.Split(".").Length - 1
                GetRowGwList.Add("LevelId", (index - 1).ToString)
                GetListAllGwList.Add(GetRowGwList)
            Next
        Else

            ' Below the top level, the level sent to the data call is forced to 1, so only the
            ' parent's direct rows come back. No header object is added.
            If Parent <> 0 Then
                Level = 1
                dtGetBudget = objProjBL.GetBudgetProcessDetails(ProjNo, Parent, Type, Level, fromdt, todt, UserNm, HostNm, SelectType, Report_id)
            End If
            ' Rows are emitted from last to first.
            For i = dtGetBudget.Rows.Count - 1 To 0 Step -1
                indexval = 0
                GetRowGwList = New Dictionary(Of String, String)
                For Each column As DataColumn In dtGetBudget.Columns
                    If indexval < 20 Then
                        If IsDBNull(dtGetBudget.Rows(i)(column)) Then
                            GetRowGwList.Add(column.ColumnName, "")
                        Else

                            GetRowGwList.Add(column.ColumnName, dtGetBudget.Rows(i)(column).ToString)


                        End If
                        indexval = indexval + 1
                    Else
                        Exit For
                    End If
                Next
                GetRowGwList.Add("ParentId", Parent.ToString)
                strTreeId = dtGetBudget.Rows(i)("Tree_id").ToString()
                index = strTreeId.Split(".").Length - 1
                GetRowGwList.Add("LevelId", (index - 1).ToString)
                GetListAllGwList.Add(GetRowGwList)
            Next
        End If
        Dim output As String
        output = jss.Serialize(GetListAllGwList)
        Return jss.Serialize(GetListAllGwList)

    End Function

End Class
