''' <summary>
''' An editable grid of a DataTable: every column holding only Y/N gets a drop-down per row,
''' filled by the host (SetDropDownListDataSource); SaveGridControl writes the choices back and
''' leaves the table in Application("passingdt").
''' </summary>
Public Class GridviewUsercontrol
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Rebuilt in code on every request: one header row, then one row per DataTable row.
    ''' </summary>
    Protected WithEvents tblGrid As Global.System.Web.UI.WebControls.Table

    ''' <summary>
    ''' Raised only on the first load. Its handler is expected to call CreateGridViewDataSource.
    ''' </summary>
    Public Event SetGridViewDataSource()
    ''' <summary>
    ''' dIndex receives the row index and cnt the column index of the drop-down being filled.
    ''' </summary>
    Public Event SetDropDownListDataSource(ByVal ddl As DropDownList, ByVal dIndex As Integer, ByVal cnt As Integer, ByVal dt As DataTable)

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then RaiseEvent SetGridViewDataSource()
    End Sub

    ''' <summary>
    ''' Keeping the table in ViewState lets LoadViewState rebuild the grid on postbacks. Only this
    ''' first build asks the host for drop-down items.
    ''' </summary>
    Public Sub CreateGridViewDataSource(ByVal dt As DataTable)
        ViewState("GridData") = dt
        BuildGrid(dt, True)
    End Sub

    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        MyBase.LoadViewState(savedState)
        ' The rebuild happens here, before posted values are applied, so the drop-downs exist with
        ' their old IDs and keep their items and selections. Passing False stops the host from
        ' being asked again.
        If ViewState("GridData") IsNot Nothing Then BuildGrid(CType(ViewState("GridData"), DataTable), False)
    End Sub

    Public Sub SaveGridControl()
        Dim dt As DataTable = CType(ViewState("GridData"), DataTable)
        ' Walks the same row and column indexes as BuildGrid, so each ID matches. Cells without a
        ' drop-down find nothing and keep their value.
        For intRow As Integer = 0 To dt.Rows.Count - 1
            For intColumn As Integer = 0 To dt.Columns.Count - 1
                Dim ddl As DropDownList = TryCast(tblGrid.FindControl("ddl_" & intRow & "_" & intColumn), DropDownList)
                ' Writes back the selected text, not its value.
                If ddl IsNot Nothing AndAlso ddl.SelectedItem IsNot Nothing Then dt.Rows(intRow)(intColumn) = ddl.SelectedItem.Text
            Next
        Next
        ViewState("GridData") = dt
        ' Application state is shared by every session, so readers of passingdt see the table from
        ' the most recent save.
        Application("passingdt") = dt
    End Sub

    Private Sub BuildGrid(ByVal dt As DataTable, ByVal blnBind As Boolean)
        ' Clearing first keeps a second build in one request from duplicating rows.
        tblGrid.Rows.Clear()
        Dim objHeader As New TableHeaderRow()
        For Each objColumn As DataColumn In dt.Columns
            objHeader.Cells.Add(New TableHeaderCell() With {.Text = HttpUtility.HtmlEncode(objColumn.ColumnName)})
        Next
        tblGrid.Rows.Add(objHeader)
        For intRow As Integer = 0 To dt.Rows.Count - 1
            Dim objRow As New TableRow()
            tblGrid.Rows.Add(objRow)
            For intColumn As Integer = 0 To dt.Columns.Count - 1
                Dim objCell As New TableCell()
                objRow.Cells.Add(objCell)
                If IsYesNoColumn(dt, intColumn) Then
                    ' IDs follow row then column, e.g. row 2, column 3 gives ddl_2_3, the name
                    ' SaveGridControl looks up.
                    Dim ddl As New DropDownList() With {.ID = "ddl_" & intRow & "_" & intColumn}
                    objCell.Controls.Add(ddl)
                    If blnBind Then
                        RaiseEvent SetDropDownListDataSource(ddl, intRow, intColumn, dt)
                        ddl.DataBind()
                    End If
                Else
                    ' DBNull becomes empty through Convert.ToString, and the text is HTML-encoded
                    ' before display.
                    objCell.Text = HttpUtility.HtmlEncode(Convert.ToString(dt.Rows(intRow)(intColumn)))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns True for a string column whose every non-null value is exactly Y or N. A column of
    ''' Y, N and nulls qualifies, as does one with no rows, while a lowercase y fails.
    ''' </summary>
    Private Function IsYesNoColumn(ByVal dt As DataTable, ByVal intColumn As Integer) As Boolean
        If dt.Columns(intColumn).DataType IsNot GetType(String) Then Return False
        For Each objRow As DataRow In dt.Rows
            If Not IsDBNull(objRow(intColumn)) AndAlso objRow(intColumn).ToString() <> "Y" AndAlso objRow(intColumn).ToString() <> "N" Then Return False
        Next
        Return True
    End Function
End Class
