' Stands in for the interop Range, Font, Borders and Border: a block of cells of one sheet, handed
' to the EPPlus cells, font, borders and column widths of that block.
Imports OfficeOpenXml
Imports OfficeOpenXml.Style

Public Class Range

    Friend ReadOnly Sheet As Worksheet
    Friend ReadOnly Row1, Col1, Row2, Col2 As Integer

    Friend Sub New(ByVal owner As Worksheet, ByVal fromRow As Integer, ByVal fromCol As Integer, ByVal toRow As Integer, ByVal toCol As Integer)
        Sheet = owner
        Row1 = fromRow
        Col1 = fromCol
        Row2 = toRow
        Col2 = toCol
    End Sub

    Friend ReadOnly Property Cells() As ExcelRange
        Get
            Return Sheet.Sheet.Cells(Row1, Col1, Row2, Col2)
        End Get
    End Property

    ' Row and column count from 1 within this range; a row index alone picks that whole row of it.
    Default Public ReadOnly Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Range
        Get
            Dim row As Integer = Row1 + CInt(RowIndex) - 1
            ' Excel's Range.Item with one index instead counts single cells across then down, so
            ' Cells(2) there is B1 rather than row 2.
            If ColumnIndex Is Nothing Then Return New Range(Sheet, row, Col1, row, Col2)
            Dim col As Integer = Col1 + CInt(ColumnIndex) - 1
            Return New Range(Sheet, row, col, row, col)
        End Get
    End Property

    Public Property Value() As Object
        Get
            Return Cells.Value
        End Get
        Set(ByVal value As Object)
            Cells.Value = value
        End Set
    End Property

    Public ReadOnly Property Font() As Font
        Get
            Return New Font(Me)
        End Get
    End Property

    Public ReadOnly Property Borders() As Borders
        Get
            Return New Borders(Me)
        End Get
    End Property

    Public WriteOnly Property ColumnWidth() As Object
        Set(ByVal value As Object)
            For col As Integer = Col1 To Col2
                Sheet.Sheet.Column(col).Width = CDbl(value)
            Next
        End Set
    End Property

    Public Function [Select]() As Object
        Sheet.Book.Application.Selection = Me
        Return True
    End Function

    ' Inserts as many rows as this range has above its first row; the rows below move down.
    Public Function Insert(Optional ByVal Shift As Object = Nothing, Optional ByVal CopyOrigin As Object = Nothing) As Object
        ' Shift and CopyOrigin are ignored and whole sheet rows are inserted, whereas Excel's
        ' Range.Insert shifts only the range's own cells unless the range spans entire rows.
        Sheet.Sheet.InsertRow(Row1, Row2 - Row1 + 1)
        Return True
    End Function

End Class

Public Class Font

    Private ReadOnly mobjRange As Range

    Friend Sub New(ByVal owner As Range)
        mobjRange = owner
    End Sub

    Public WriteOnly Property Bold() As Object
        Set(ByVal value As Object)
            mobjRange.Cells.Style.Font.Bold = CBool(value)
        End Set
    End Property

    ' A style name such as "Bold", "Italic" or "Bold Italic".
    Public WriteOnly Property FontStyle() As Object
        Set(ByVal value As Object)
            Dim style As String = CStr(value).ToLowerInvariant()
            mobjRange.Cells.Style.Font.Bold = style.Contains("bold")
            mobjRange.Cells.Style.Font.Italic = style.Contains("italic")
        End Set
    End Property

End Class

Public Class Borders

    Private ReadOnly mobjRange As Range

    Friend Sub New(ByVal owner As Range)
        mobjRange = owner
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As XlBordersIndex) As Border
        Get
            Return New Border(mobjRange, Index)
        End Get
    End Property

End Class

Public Class Border

    Private ReadOnly mobjRange As Range
    Private ReadOnly mintIndex As XlBordersIndex

    Friend Sub New(ByVal owner As Range, ByVal index As XlBordersIndex)
        mobjRange = owner
        mintIndex = index
    End Sub

    ' The cells along this edge and their border item on that side.
    Private Function EdgeItem() As ExcelBorderItem
        Dim objRange As Range = mobjRange
        Select Case mintIndex
            Case XlBordersIndex.xlEdgeTop
                Return objRange.Sheet.Sheet.Cells(objRange.Row1, objRange.Col1, objRange.Row1, objRange.Col2).Style.Border.Top
            Case XlBordersIndex.xlEdgeLeft
                Return objRange.Sheet.Sheet.Cells(objRange.Row1, objRange.Col1, objRange.Row2, objRange.Col1).Style.Border.Left
            Case XlBordersIndex.xlEdgeRight
                Return objRange.Sheet.Sheet.Cells(objRange.Row1, objRange.Col2, objRange.Row2, objRange.Col2).Style.Border.Right
            Case Else
                ' Any other index, such as Excel's inside or diagonal borders, styles the bottom
                ' edge here instead.
                Return objRange.Sheet.Sheet.Cells(objRange.Row2, objRange.Col1, objRange.Row2, objRange.Col2).Style.Border.Bottom
        End Select
    End Function

    ' xlLineStyleNone (-4142) removes the line; any other style draws one, thin unless Weight says otherwise.
    Public WriteOnly Property LineStyle() As Object
        Set(ByVal value As Object)
            Dim edge As ExcelBorderItem = EdgeItem()
            If CInt(value) = -4142 Then
                edge.Style = ExcelBorderStyle.None
            ElseIf edge.Style = ExcelBorderStyle.None Then
                ' Dashed, dotted and double line styles all become a solid thin line here, unlike
                ' in Excel.
                edge.Style = ExcelBorderStyle.Thin
            End If
        End Set
    End Property

    Public WriteOnly Property Weight() As Object
        Set(ByVal value As Object)
            Select Case CType(CInt(value), XlBorderWeight)
                Case XlBorderWeight.xlHairline
                    EdgeItem().Style = ExcelBorderStyle.Hair
                Case XlBorderWeight.xlMedium
                    EdgeItem().Style = ExcelBorderStyle.Medium
                Case XlBorderWeight.xlThick
                    EdgeItem().Style = ExcelBorderStyle.Thick
                Case Else
                    EdgeItem().Style = ExcelBorderStyle.Thin
            End Select
        End Set
    End Property

End Class
