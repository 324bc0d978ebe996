' Builds an Excel workbook with EPPlus from a DataSet and saves it as an .xlsx file under the
' application's Temp folder. CreateExcelDocument drives the process: it places a logo, writes
' header lines from table 1, loads the columns of table 2 listed in table 3 at row 8, and then
' formats each column according to its table 3 row. The other Shared methods are styling helpers
' that take the worksheet and either column/row numbers or an A1-style range. They turn numbers
' into letters with ExcelColumnFromNumber, and they read font, border and number-format choices as
' integers matching the enums. The class holds no state, so the helpers can be called in any
' order, but a later call on the same range overwrites an earlier style.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports OfficeOpenXml
Imports OfficeOpenXml.Style
Imports OfficeOpenXml.Drawing
Imports System.IO
Imports System.Data
Imports System.Drawing
Imports System.Web.Hosting
Imports System.Data.DataView

Public Class CustomSpreadsheetService
    ''' <summary>
    ''' Holds a success flag, a message for the client and a file name.
    ''' </summary>
    Private Class CustpmExportExcelResponse
        Public Property IsSuccess As Boolean
        Public Property ClientMessage As String
        Public Property FileNmae As String
    End Class
    Enum CellColIndex
        A = 1
        B = 2
        C = 2
        D = 4
        E = 5
        F = 6
        G = 7
        H = 8
        I = 9
        J = 10
        K = 11
        L = 12
        M = 13
        N = 14
        O = 15
        P = 16
        Q = 17
        R = 18
        S = 19
        T = 20
        U = 21
        V = 22
        W = 23
        X = 24
        Y = 25
        Z = 26
    End Enum
    ''' <summary>
    ''' The style helpers only recognise the value 1 here; any other border style value leaves the
    ''' borders unchanged.
    ''' </summary>
    Enum BorderStyleIndex
        ThinBorderStyle = 1
    End Enum
    ''' <summary>
    ''' Each value is the number-format id that ApplyDataCellFormat maps to the format code in the
    ''' trailing comment, for example 7 becomes "#,##0.00".
    ''' </summary>
    Enum NumberFormatIndex
        IntegerNumberFormat = 1 '0
        IntegerwithoutdisplayingthenumberFormat = 2 '#
        Decimalplace1Format = 3 '0.0
        Decimalplace2Format = 4 '0.00
        Decimalplace3Format = 5 '0.000
        Decimalplace4Format = 6 '0.0000
        Decimalplace2withseparatorFormat = 7 '#,##0.00
        Decimalplace3withseparatorFormat = 8 '#,##0.000
        Decimalplace9withseparatorFormat = 9 '#,##0.0000
        percentageFormat = 10 '0%
    End Enum
    ''' <summary>
    ''' The helpers set exactly one font attribute for values 1 to 4, set both bold and italic for
    ''' 5, and ignore any other value.
    ''' </summary>
    Enum FontWeightIndex
        BoldFontWeight = 1
        ItalicFontWeight = 2
        StrikeFontWeight = 3
        UnderLineFontWeight = 4
        BoldewithItalicFontWeight = 5
    End Enum
#Region "Apply HeaderText Cell"
    ''' <summary>
    ''' Writes one string into a range given by 1-based start and end column and row numbers, then
    ''' applies the optional font, weight, border, fill, column width and row height settings. When
    ''' IsMerge is true, the final step merges the range and centres it on both axes, overriding any
    ''' alignment set before it. For example, columns 2 to 4 on row 1 give the range "B1:D1".
    ''' </summary>
    Public Shared Sub ApplyHeaderTextCell(ByRef worksheet As ExcelWorksheet, _CellValue As String, _StartColIndex As Integer, _StartRowIndex As Integer, _EndColIndex As Integer, _EndRowIndex As Integer, Optional IsMerge As Boolean = True, Optional HorizontalAlignment As ExcelHorizontalAlignment = ExcelHorizontalAlignment.General, Optional VerticalAlignment As ExcelVerticalAlignment = ExcelVerticalAlignment.Center, Optional ApplyFont As Boolean = False, Optional _FontSize As Single = 10, Optional ApplyFontColor As Boolean = False, Optional _FontColor As String = "Black", Optional ApplyFontWeight As Boolean = False, Optional _FontWeight As Integer = 0, Optional _FontName As String = "Times New Roman", Optional ApplyBorder As Boolean = False, Optional _BorderStyle As Integer = 0, Optional ApplyFill As Boolean = False, Optional _PatternFill As String = "white", Optional ApplyColumnWidth As Boolean = False, Optional _ColumnNumber As Integer = 1, Optional _ColumnWidth As Double = 20, Optional ApplyAutoFit As Boolean = False, Optional _MinimumSize As Double = 0, Optional _MaximumSize As Double = 0, Optional ApplyRowHeight As Boolean = False, Optional _RowIndex As Integer = 0, Optional _RowHeight As Double = 10)
        Dim ExcelColRange As String = CustomSpreadsheetService.ExcelColumnFromNumber(_StartColIndex)
        Dim ExcelColRange2 As String = CustomSpreadsheetService.ExcelColumnFromNumber(_EndColIndex)
        Dim ExcelCellRange As String = ExcelColRange & _StartRowIndex & ":" & ExcelColRange2 & _EndRowIndex
        ' The value is assigned to the whole range before merging, so after the merge the top-left
        ' cell shows it.
        worksheet.Cells(ExcelCellRange).Value = _CellValue
        ' The font colour is applied only inside this block, so a colour passed without ApplyFont
        ' has no effect.
        If ApplyFont Then
            worksheet.Cells(ExcelCellRange).Style.Font.Size = _FontSize
            worksheet.Cells(ExcelCellRange).Style.Font.Color.SetColor(Color.FromName(_FontColor))
            If _FontName <> "" Then worksheet.Cells(ExcelCellRange).Style.Font.Name = _FontName
        End If
        If ApplyFontWeight Then
            If _FontWeight = FontWeightIndex.BoldFontWeight Then
                worksheet.Cells(ExcelCellRange).Style.Font.Bold = True
            ElseIf _FontWeight = FontWeightIndex.ItalicFontWeight Then
                worksheet.Cells(ExcelCellRange).Style.Font.Italic = True
            ElseIf _FontWeight = FontWeightIndex.StrikeFontWeight Then
                worksheet.Cells(ExcelCellRange).Style.Font.Strike = True
            ElseIf _FontWeight = FontWeightIndex.UnderLineFontWeight Then
                worksheet.Cells(ExcelCellRange).Style.Font.UnderLine = True
            ElseIf _FontWeight = FontWeightIndex.BoldewithItalicFontWeight Then
                worksheet.Cells(ExcelCellRange).Style.Font.Bold = True
                worksheet.Cells(ExcelCellRange).Style.Font.Italic = True
            End If
        End If
        If ApplyBorder Then
            If _BorderStyle = BorderStyleIndex.ThinBorderStyle Then
                worksheet.Cells(ExcelCellRange).Style.Border.Bottom.Style = ExcelBorderStyle.Thin
                worksheet.Cells(ExcelCellRange).Style.Border.Top.Style = ExcelBorderStyle.Thin
                worksheet.Cells(ExcelCellRange).Style.Border.Left.Style = ExcelBorderStyle.Thin
                worksheet.Cells(ExcelCellRange).Style.Border.Right.Style = ExcelBorderStyle.Thin
            End If
        End If
        If ApplyFill Then
            worksheet.Cells(ExcelCellRange).Style.Fill.BackgroundColor.SetColor(Color.FromName(_PatternFill))
        End If
        ' Column width and row height use their own index arguments, not the range, so they can
        ' target a column or row outside the written cells.
        If ApplyColumnWidth Then
            worksheet.Column(_ColumnNumber).Width = _ColumnWidth
        End If
        If ApplyRowHeight Then
            worksheet.Row(_RowIndex).Height = _RowHeight
        End If
        ' Merging comes last so the centring is the alignment left on the range.
        If IsMerge Then
            worksheet.Cells(ExcelCellRange).Merge = True
            worksheet.Cells(ExcelCellRange).Style.HorizontalAlignment = ExcelHorizontalAlignment.Center
            worksheet.Cells(ExcelCellRange).Style.VerticalAlignment = ExcelVerticalAlignment.Center
        End If

    End Sub
#End Region
#Region "Add Image"
    ''' <summary>
    ''' Loads an image file and adds it to the sheet as a picture. The picture is anchored by
    ''' zero-based row and column, then positioned and sized in pixels, and finally scaled to
    ''' _PixelPercent of the image's own size. Image.FromFile throws if the path cannot be read as
    ''' an image, and that exception reaches the caller.
    ''' </summary>
    Public Shared Sub AddImage(ByRef worksheet As ExcelWorksheet, ImageFile As String, _rowIndex As Integer, _colIndex As Integer, _PixelTop As Integer, _PixelLeft As Integer, _PixelHeight As Integer, _PixelWidth As Integer, _PixelPercent As Integer)
        Dim imgFile As String = ImageFile
        Dim img As Image = Image.FromFile(imgFile)
        ' Every call uses the same drawing name, "logo".
        Dim picture As OfficeOpenXml.Drawing.ExcelPicture = worksheet.Drawings.AddPicture("logo", img)
        picture.SetPosition(_rowIndex, 0, _colIndex, 0)
        picture.SetPosition(_PixelTop, _PixelLeft)
        picture.SetSize(_PixelHeight, _PixelWidth)
        picture.SetSize(_PixelPercent)
        ' Leaves the sheet unprotected and disallows selecting locked cells.
        worksheet.Protection.IsProtected = False
        worksheet.Protection.AllowSelectLockedCells = False

    End Sub
#End Region
#Region "Apply Row Text Cell"
    ''' <summary>
    ''' Writes one DataRow field into a range and chooses its value type, format and alignment from
    ''' the DataTable column's .NET type. Integer, Decimal, Double and Single columns are stored as
    ''' a Double with the number format _NumberFormatId, which defaults to "0.00", and are
    ''' right-aligned. DateTime columns are stored as a date with _DateFormatCode. Every other type
    ''' stays as written and is left-aligned. The font, border, fill, width, height and merge
    ''' options then follow as in ApplyHeaderTextCell.
    ''' </summary>
    Public Shared Sub ApplyRowTextCell(ByRef worksheet As ExcelWorksheet, ByRef _DataRow As DataRow, ColName As String, _StartColIndex As Integer, _StartRowIndex As Integer, _EndColIndex As Integer, _EndRowIndex As Integer, Optional IsMerge As Boolean = True, Optional _ColumnNumber As Integer = 1, Optional HorizontalAlignment As ExcelHorizontalAlignment = ExcelHorizontalAlignment.General, Optional VerticalAlignment As ExcelVerticalAlignment = ExcelVerticalAlignment.Center, Optional ApplyFont As Boolean = False, Optional _FontSize As Single = 10, Optional ApplyFontColor As Boolean = False, Optional _FontColor As String = "Black", Optional ApplyFontWeight As Boolean = False, Optional _FontWeight As Integer = 0, Optional _FontName As String = "Times New Roman", Optional ApplyBorder As Boolean = False, Optional _BorderStyle As Integer = 0, Optional ApplyFill As Boolean = False, Optional _PatternFill As String = "white", Optional ApplyColumnWidth As Boolean = False, Optional _ColumnWidth As Double = 20, Optional ApplyAutoFit As Boolean = False, Optional _MinimumSize As Double = 0, Optional _MaximumSize As Double = 0, Optional ApplyRowHeight As Boolean = False, Optional _RowIndex As Integer = 0, Optional _RowHeight As Double = 10, Optional _NumberFormatId As Integer = NumberFormatIndex.Decimalplace2Format, Optional _DateFormatCode As String = "dd/MM/yyyy")
        Dim ExcelColRange As String = CustomSpreadsheetService.ExcelColumnFromNumber(_StartColIndex)
        Dim ExcelColRange2 As String = CustomSpreadsheetService.ExcelColumnFromNumber(_EndColIndex)
        Dim ExcelCellRange As String = ExcelColRange & _StartRowIndex & ":" & ExcelColRange2 & _EndRowIndex
        Dim CellValue As String
        Dim Number As Double = 0.0
        Dim dtmCellDate As DateTime
        ' The raw field value is written first, so it stays in the cell when the typed parse below
        ' fails.
        worksheet.Cells(ExcelCellRange).Value = _DataRow.Item(ColName)
        CellValue = _DataRow.Item(ColName).ToString()
        ' The type check uses FullName, so "System.Int" matches Int16, Int32 and Int64.
        If _DataRow.Table.Columns(ColName).DataType.FullName.StartsWith("System.Int") = True Or _DataRow.Table.Columns(ColName).DataType.FullName = "System.Decimal" Or _DataRow.Table.Columns(ColName).DataType.FullName = "System.Double" Or _DataRow.Table.Columns(ColName).DataType.FullName = "System.Single" Then
            ' A null field turns into an empty string through ToString, which fails TryParse. The
            ' raw value then stays with no number format, but the cell is still right-aligned.
            If Double.TryParse(CellValue, Number) Then
                worksheet.Cells(ExcelCellRange).Value = Number
                Call ApplyDataCellFormat(worksheet, ExcelCellRange, False, "", True, _NumberFormatId)
            End If
            worksheet.Cells(ExcelCellRange).Style.HorizontalAlignment = ExcelHorizontalAlignment.Right
        ElseIf _DataRow.Table.Columns(ColName).DataType.FullName = "System.DateTime" Then
            If DateTime.TryParse(CellValue, dtmCellDate) Then
                worksheet.Cells(ExcelCellRange).Value = dtmCellDate
                Call ApplyDataCellFormat(worksheet, ExcelCellRange, True, _DateFormatCode)
                worksheet.Cells(ExcelCellRange).Style.HorizontalAlignment = ExcelHorizontalAlignment.Right
            End If
        Else
            worksheet.Cells(ExcelCellRange).Style.HorizontalAlignment = ExcelHorizontalAlignment.Left
        End If

        If ApplyFont Then
            worksheet.Cells(ExcelCellRange).Style.Font.Size = _FontSize
            worksheet.Cells(ExcelCellRange).Style.Font.Color.SetColor(Color.FromName(_FontColor))
            If _FontName <> "" Then worksheet.Cells(ExcelCellRange).Style.Font.Name = _FontName
        End If
        If ApplyFontWeight Then
            If _FontWeight = FontWeightIndex.BoldFontWeight Then
                worksheet.Cells(ExcelCellRange).Style.Font.Bold = True
            ElseIf _FontWeight = FontWeightIndex.ItalicFontWeight Then
                worksheet.Cells(ExcelCellRange).Style.Font.Italic = True
            ElseIf _FontWeight = FontWeightIndex.StrikeFontWeight Then
                worksheet.Cells(ExcelCellRange).Style.Font.Strike = True
            ElseIf _FontWeight = FontWeightIndex.UnderLineFontWeight Then
                worksheet.Cells(ExcelCellRange).Style.Font.UnderLine = True
            ElseIf _FontWeight = FontWeightIndex.BoldewithItalicFontWeight Then
                worksheet.Cells(ExcelCellRange).Style.Font.Bold = True
                worksheet.Cells(ExcelCellRange).Style.Font.Italic = True
            End If
        End If
        If ApplyBorder Then
            If _BorderStyle = BorderStyleIndex.ThinBorderStyle Then
                worksheet.Cells(ExcelCellRange).Style.Border.Bottom.Style = ExcelBorderStyle.Thin
                worksheet.Cells(ExcelCellRange).Style.Border.Top.Style = ExcelBorderStyle.Thin
                worksheet.Cells(ExcelCellRange).Style.Border.Left.Style = ExcelBorderStyle.Thin
                worksheet.Cells(ExcelCellRange).Style.Border.Right.Style = ExcelBorderStyle.Thin
            End If
        End If
        If ApplyFill Then
            worksheet.Cells(ExcelCellRange).Style.Fill.BackgroundColor.SetColor(Color.FromName(_PatternFill))
        End If
        If ApplyColumnWidth Then
            worksheet.Column(_ColumnNumber).Width = _ColumnWidth
        End If
        ' The height is set on the first row of the range, _StartRowIndex, not on _RowIndex.
        If ApplyRowHeight Then
            worksheet.Row(_StartRowIndex).Height = _RowHeight
        End If
        ' The merge is on by default, so unless the caller passes False, the type-based alignment
        ' above is replaced by centring.
        If IsMerge Then
            worksheet.Cells(ExcelCellRange).Merge = True
            worksheet.Cells(ExcelCellRange).Style.HorizontalAlignment = ExcelHorizontalAlignment.Center
            worksheet.Cells(ExcelCellRange).Style.VerticalAlignment = ExcelVerticalAlignment.Center
        End If
    End Sub
#End Region
#Region "Excel Column From Number"
    ''' <summary>
    ''' Converts a 1-based column number to its Excel letters by repeatedly taking the base-26
    ''' digit, where 1 to 26 map to A to Z. For example, 28 gives (27 Mod 26) = 1, which is "B", and
    ''' leaves (28 - 2) / 26 = 1, which gives "A", so the result is "AB". For 26, the first digit is
    ''' 25, which is "Z", and what remains is 0, so the result is "Z". Zero or a negative number
    ''' returns an empty string.
    ''' </summary>
    Public Shared Function ExcelColumnFromNumber(ByVal column As Integer) As String
        Dim columnString As String = ""
        ' Decimal keeps the division by 26 exact, and subtracting the digit first makes it divide
        ' evenly.
        Dim columnNumber As Decimal = column
        While columnNumber > 0
            Dim currentLetterNumber As Decimal = (columnNumber - 1) Mod 26
            Dim currentLetter As Char = ChrW(currentLetterNumber + 65)
            columnString = currentLetter & columnString
            columnNumber = (columnNumber - (currentLetterNumber + 1)) / 26
        End While
        Return columnString
    End Function
#End Region
#Region "Apply Data Cell Format"
    ''' <summary>
    ''' Sets the number format of a range. A date format takes precedence over a number format, and
    ''' a number format takes precedence over a text format. When several flags are true, only the
    ''' first one that applies is used.
    ''' </summary>
    Public Shared Sub ApplyDataCellFormat(ByVal worksheet As ExcelWorksheet, ByVal ExcelRang As String, Optional ApplyDateFormat As Boolean = False, Optional _DateFormatCode As String = "dd/MMM/yyyy", Optional ApplyNumberFormat As Boolean = False, Optional _NumberFormatId As Integer = 0, Optional ApplyTextFormat As Boolean = False, Optional _TextFormatId As Integer = 0)
        If ApplyDateFormat Then
            worksheet.Cells(ExcelRang).Style.Numberformat.Format = _DateFormatCode
        ElseIf ApplyNumberFormat Then
            ' Ids 1 to 10 correspond to NumberFormatIndex, and any other id leaves the existing
            ' format unchanged.
            If _NumberFormatId = 1 Then
                worksheet.Cells(ExcelRang).Style.Numberformat.Format = "0"
            ElseIf _NumberFormatId = 2 Then
                worksheet.Cells(ExcelRang).Style.Numberformat.Format = "#"
            ElseIf _NumberFormatId = 3 Then
                worksheet.Cells(ExcelRang).Style.Numberformat.Format = "0.0"
            ElseIf _NumberFormatId = 4 Then
                worksheet.Cells(ExcelRang).Style.Numberformat.Format = "0.00"
            ElseIf _NumberFormatId = 5 Then
                worksheet.Cells(ExcelRang).Style.Numberformat.Format = "0.000"
            ElseIf _NumberFormatId = 6 Then
                worksheet.Cells(ExcelRang).Style.Numberformat.Format = "0.0000"
            ElseIf _NumberFormatId = 7 Then
                worksheet.Cells(ExcelRang).Style.Numberformat.Format = "#,##0.00"
            ElseIf _NumberFormatId = 8 Then
                worksheet.Cells(ExcelRang).Style.Numberformat.Format = "#,##0.000"
            ElseIf _NumberFormatId = 9 Then
                worksheet.Cells(ExcelRang).Style.Numberformat.Format = "#,##0.0000"
            ElseIf _NumberFormatId = 10 Then
                worksheet.Cells(ExcelRang).Style.Numberformat.Format = "0%"
            End If
        ElseIf ApplyTextFormat Then
            ' Text format id 1 sets "@", which makes Excel treat the cells as text, and other ids
            ' do nothing.
            If _TextFormatId = 1 Then
                worksheet.Cells(ExcelRang).Style.Numberformat.Format = "@"
            End If
        End If
    End Sub
#End Region
#Region "Apply Style SheetFontS"
    ''' <summary>
    ''' Applies font size, colour and name when ApplyFont is true, then the font weight mapping used
    ''' by the other helpers, to an A1-style range.
    ''' </summary>
    Public Shared Sub ApplyStyleSheetFontS(ByVal worksheet As ExcelWorksheet, ByVal ExcelRang As String, Optional ApplyFont As Boolean = False, Optional _FontSize As Integer = 10, Optional ApplyFontColor As Boolean = False, Optional _FontColor As String = "Black", Optional ApplyFontWeight As Boolean = False, Optional _FontWeight As Integer = 0, Optional _FontName As String = "Times New Roman")
        If ApplyFont Then
            worksheet.Cells(ExcelRang).Style.Font.Size = _FontSize
            worksheet.Cells(ExcelRang).Style.Font.Color.SetColor(Color.FromName(_FontColor))
            If _FontName <> "" Then worksheet.Cells(ExcelRang).Style.Font.Name = _FontName
        End If
        If ApplyFontWeight Then
            If _FontWeight = FontWeightIndex.BoldFontWeight Then
                worksheet.Cells(ExcelRang).Style.Font.Bold = True
            ElseIf _FontWeight = FontWeightIndex.ItalicFontWeight Then
                worksheet.Cells(ExcelRang).Style.Font.Italic = True
            ElseIf _FontWeight = FontWeightIndex.StrikeFontWeight Then
                worksheet.Cells(ExcelRang).Style.Font.Strike = True
            ElseIf _FontWeight = FontWeightIndex.UnderLineFontWeight Then
                worksheet.Cells(ExcelRang).Style.Font.UnderLine = True
            ElseIf _FontWeight = FontWeightIndex.BoldewithItalicFontWeight Then
                worksheet.Cells(ExcelRang).Style.Font.Bold = True
                worksheet.Cells(ExcelRang).Style.Font.Italic = True
            End If
        End If
    End Sub
#End Region
#Region "Apply Style Sheet Border"
    ''' <summary>
    ''' Applies borders, fill, wrap text and column auto-fit to a range, and column width and row
    ''' height by their own index arguments. The alignment and auto-fit size limit arguments are
    ''' accepted, but this method does not apply them.
    ''' </summary>
    Public Shared Sub ApplyStyleSheetBorder(ByVal worksheet As ExcelWorksheet, ByVal ExcelRang As String, Optional ApplyBorder As Boolean = False, Optional _BorderStyle As Integer = 0, Optional ApplyFill As Boolean = False, Optional _PatternFill As String = "white", Optional ApplyColumnWidth As Boolean = False, Optional _ColumnIndex As Integer = 0, Optional _ColumnWidth As Integer = 10, Optional ApplyWrapText As Boolean = False, Optional HorizontalAlignment As ExcelHorizontalAlignment = ExcelHorizontalAlignment.General, Optional VerticalAlignment As ExcelVerticalAlignment = ExcelVerticalAlignment.Center, Optional ApplyAutoFit As Boolean = False, Optional _MinimumSize As Double = 0, Optional _MaximumSize As Double = 0, Optional ApplyRowHeight As Boolean = False, Optional _RowIndex As Integer = 0, Optional _RowHeight As Integer = 10)
        If ApplyBorder Then
            If _BorderStyle = BorderStyleIndex.ThinBorderStyle Then
                worksheet.Cells(ExcelRang).Style.Border.Bottom.Style = ExcelBorderStyle.Thin
                worksheet.Cells(ExcelRang).Style.Border.Top.Style = ExcelBorderStyle.Thin
                worksheet.Cells(ExcelRang).Style.Border.Left.Style = ExcelBorderStyle.Thin
                worksheet.Cells(ExcelRang).Style.Border.Right.Style = ExcelBorderStyle.Thin
            End If
        End If
        If ApplyFill Then
            worksheet.Cells(ExcelRang).Style.Fill.BackgroundColor.SetColor(Color.FromName(_PatternFill))
        End If
        ' Column width and row height use _ColumnIndex and _RowIndex, not the range address, and
        ' _ColumnIndex must be a valid 1-based column when ApplyColumnWidth is true.
        If ApplyColumnWidth Then
            worksheet.Column(_ColumnIndex).Width = _ColumnWidth
        End If
        If ApplyRowHeight Then
            worksheet.Row(_RowIndex).Height = _RowHeight
        End If
        If ApplyWrapText Then
            worksheet.Cells(ExcelRang).Style.WrapText = True
        End If
        ' AutoFitColumns sizes the columns of this range by the content present at the time of the
        ' call.
        If ApplyAutoFit Then
            worksheet.Cells(ExcelRang).AutoFitColumns()
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Exports a DataSet to a timestamped .xlsx file in the Temp folder and returns the result as
    ''' an ArrayList. Table 1 supplies the header lines, table 2 the data rows, and table 3 one row
    ''' per output column with Column_Name, SeqNo, Datatype, Colwidth and DataFormat. On success the
    ''' list is {True, file name}. Any exception gives {False, "", message}. If the save completes
    ''' but the file is not found, the list is empty.
    ''' </summary>
    Public Shared Function CreateExcelDocument(ds As DataSet, FileName As String, ImageFile As String) As ArrayList
        Dim ArrStr As New ArrayList
        Dim ExcelFileName, ExcelDataRangeCollection As String
        Dim DataTable As DataTable
        Try
            FileName = FileName & DateTime.Now.Ticks.ToString & ".xlsx"
            ExcelFileName = HostingEnvironment.ApplicationPhysicalPath & "Temp\" & FileName

            Dim fileGridInfo As New FileInfo(ExcelFileName)
            Dim pck As New ExcelPackage(fileGridInfo)
            ' The worksheet is named after the generated file name.
            Dim worksheet = pck.Workbook.Worksheets.Add(FileName)
            ' When no image path is given or the file does not exist, the default image under
            ' Images is used instead.
            If ImageFile = "" Then
                ImageFile = HostingEnvironment.ApplicationPhysicalPath & "Images/GetImageHandler.png"
            Else
                If File.Exists(ImageFile) = False Then
                    ImageFile = HostingEnvironment.ApplicationPhysicalPath & "Images/GetImageHandler.png"
                End If
            End If
            ' The image is anchored at zero-based row 5, column 0, and scaled to 100 percent of
            ' its own size.
            Call AddImage(worksheet, ImageFile, 5, 0, 0, 0, 0, 0, 100)
            ' Each row of table 1 becomes one header line on sheet row KeyIndex + 1. The line is
            ' merged from column B to the column count given by table 3. The range depends only on
            ' the row, so each column of that row is written into the same merged range in turn.
            For KeyIndex = 0 To ds.Tables(1).Rows.Count - 1
                For IKeyIndex = 0 To ds.Tables(1).Columns.Count - 1
                    Call ApplyHeaderTextCell(worksheet, ds.Tables(1).Rows(KeyIndex).ItemArray(IKeyIndex).ToString, 2, KeyIndex + 1, ds.Tables(3).Rows.Count, KeyIndex + 1, True, ExcelHorizontalAlignment.Center, ExcelVerticalAlignment.Center, True, 9.5, False, "", True, FontWeightIndex.BoldFontWeight)
                Next
            Next
            ' Collects the data column names in table 3 row order, and this order fixes the column
            ' order of the sheet.
            Dim DataSheet(ds.Tables(3).Rows.Count - 1) As String
            For Ikey = 0 To ds.Tables(3).Rows.Count - 1
                DataSheet(Ikey) = ds.Tables(3).Rows(Ikey).Item("Column_Name").ToString
            Next
            ' Projects table 2 down to the listed columns. A name that is not in table 2 throws,
            ' and the Catch block reports it.
            DataTable = New DataView(ds.Tables(2)).ToTable(False, DataSheet)
            ' The sheet holds only the image and header text at this point, so this fit is based
            ' on them. The data columns are sized later in the per-column loop.
            worksheet.Cells.AutoFitColumns()
            ' Row 8 holds the column captions, and data starts on row 9.
            Dim IntCaptionRow = 8
            ' Passing True writes the DataTable column names as the caption row.
            worksheet.Cells("A" & IntCaptionRow).LoadFromDataTable(DataTable, True)
            ' The caption range runs from A to the letter of the last metadata column, for example
            ' "A8:E8" for five columns.
            ExcelDataRangeCollection = "A" & IntCaptionRow & ":" & CustomSpreadsheetService.ExcelColumnFromNumber(ds.Tables(3).Rows.Count) & IntCaptionRow
            Call ApplyStyleSheetBorder(worksheet, ExcelDataRangeCollection, True, BorderStyleIndex.ThinBorderStyle, False, "", False, 0, 0, False, ExcelHorizontalAlignment.Left, ExcelVerticalAlignment.Center, False, 0, 0, False, , 10)
            Call ApplyStyleSheetFontS(worksheet, ExcelDataRangeCollection, False, 0, False, "", True, FontWeightIndex.BoldFontWeight)
            ' Formats each output column from its table 3 row. The column letter comes from SeqNo,
            ' while the width index is the loop position plus 1, so SeqNo must match the column's
            ' position for both to refer to the same column.
            For KeyIndex = 0 To ds.Tables(3).Rows.Count - 1
                Dim ExcelColRange As String = CustomSpreadsheetService.ExcelColumnFromNumber(Val(ds.Tables(3).Rows(KeyIndex).Item("SeqNo")))
                ' The data range covers only the data rows and the control range also includes the
                ' caption row. With 5 data rows in column A, they are "A9:A13" and "A8:A13".
                Dim ExcelDataRang As String = ExcelColRange & IntCaptionRow + 1 & ":" & ExcelColRange & ds.Tables(2).Rows.Count + IntCaptionRow
                Dim ExcelControlRang As String = ExcelColRange & IntCaptionRow & ":" & ExcelColRange & ds.Tables(2).Rows.Count + IntCaptionRow
                ' Datatype values other than the four listed get no border or format beyond the
                ' caption styling.
                Select Case ds.Tables(3).Rows(KeyIndex).Item("Datatype").ToString
                    Case "Text"
                        ' Val gives 0 for an empty or non-numeric Colwidth. In that case the
                        ' column is auto-fitted. Otherwise the given width is set and the text
                        ' wraps.
                        If Val(ds.Tables(3).Rows(KeyIndex).Item("Colwidth")) = 0 Then
                            Call ApplyStyleSheetBorder(worksheet, ExcelControlRang, True, BorderStyleIndex.ThinBorderStyle, False, "", False, KeyIndex + 1, Val(ds.Tables(3).Rows(KeyIndex).Item("Colwidth")), False, ExcelHorizontalAlignment.Left, ExcelVerticalAlignment.Top, True, 0, 0, , , 10)
                        Else
                            Call ApplyStyleSheetBorder(worksheet, ExcelControlRang, True, BorderStyleIndex.ThinBorderStyle, False, "", True, KeyIndex + 1, Val(ds.Tables(3).Rows(KeyIndex).Item("Colwidth")), True, ExcelHorizontalAlignment.Left, ExcelVerticalAlignment.Top, False, 0, 0, , , 10)
                        End If
                    ' DataFormat is used directly as the Excel date format code, and the column is
                    ' auto-fitted.
                    Case "DateTime"
                        Call ApplyDataCellFormat(worksheet, ExcelDataRang, True, ds.Tables(3).Rows(KeyIndex).Item("DataFormat"))
                        Call ApplyStyleSheetBorder(worksheet, ExcelControlRang, True, BorderStyleIndex.ThinBorderStyle, False, "", False, KeyIndex + 1, Val(ds.Tables(3).Rows(KeyIndex).Item("Colwidth")), , ExcelHorizontalAlignment.Left, ExcelVerticalAlignment.Top, True, 0, 0, , , 10)
                    ' Only the four listed DataFormat strings map to a number format. Any other
                    ' string leaves the money cells unformatted, though they still get borders and
                    ' auto-fit.
                    Case "Money"
                        Select Case ds.Tables(3).Rows(KeyIndex).Item("DataFormat").ToString
                            Case "0.0"
                                Call ApplyDataCellFormat(worksheet, ExcelDataRang, False, ds.Tables(3).Rows(KeyIndex).Item("DataFormat"), True, NumberFormatIndex.Decimalplace1Format)
                            Case "0.00"
                                Call ApplyDataCellFormat(worksheet, ExcelDataRang, False, ds.Tables(3).Rows(KeyIndex).Item("DataFormat"), True, NumberFormatIndex.Decimalplace2Format)
                            Case "0.000"
                                Call ApplyDataCellFormat(worksheet, ExcelDataRang, False, ds.Tables(3).Rows(KeyIndex).Item("DataFormat"), True, NumberFormatIndex.Decimalplace3Format)
                            Case "0.0000"
                                Call ApplyDataCellFormat(worksheet, ExcelDataRang, False, ds.Tables(3).Rows(KeyIndex).Item("DataFormat"), True, NumberFormatIndex.Decimalplace4Format)
                        End Select
                        Call ApplyStyleSheetBorder(worksheet, ExcelControlRang, True, BorderStyleIndex.ThinBorderStyle, False, "", False, KeyIndex + 1, Val(ds.Tables(3).Rows(KeyIndex).Item("Colwidth")), , ExcelHorizontalAlignment.Right, ExcelVerticalAlignment.Top, True, 0, 0, , , 10)
                    ' Integer columns get borders and auto-fit only, with no number format.
                    Case "Integer"
                        Call ApplyStyleSheetBorder(worksheet, ExcelControlRang, True, BorderStyleIndex.ThinBorderStyle, False, "", False, KeyIndex + 1, Val(ds.Tables(3).Rows(KeyIndex).Item("Colwidth")), , ExcelHorizontalAlignment.Right, ExcelVerticalAlignment.Top, True, 0, 0, , , 10)
                End Select
            Next
            ' Save writes the package to the FileInfo path given when the package was created.
            pck.Save()
            ' The True result and the file name are added only if the saved file can be seen on
            ' disk.
            If File.Exists(ExcelFileName) Then
                ArrStr.Add(True)
                ArrStr.Add(FileName)
            End If
        Catch ex As Exception
            ' The error list always has three items, while the success list has two.
            ArrStr.Add(False)
            ArrStr.Add("")
            ArrStr.Add(ex.Message)
        End Try
        Return ArrStr
    End Function

End Class
