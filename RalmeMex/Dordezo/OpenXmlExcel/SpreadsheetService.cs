using System;
using System.Collections.Generic;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using System.IO;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Drawing.Spreadsheet;
using D = DocumentFormat.OpenXml.Drawing;
using DDS = DocumentFormat.OpenXml.Drawing.Spreadsheet;

namespace Dordezo.OpenXmlExcel
{
    /// <summary>
    /// Spreadsheet helper class which helps to create open xml spreadsheet and 
    /// work with it.This class could be use individually
    /// </summary>
    public class SpreadsheetService
    {
        #region variable declarations
        private SpreadsheetDocument spreadSheet;
        /// <summary>
        /// Columns holds column width of spreadsheet
        /// </summary>
        private Columns _cols;

        /// <summary>
        /// Kind of data written to a cell
        /// </summary>
        private enum CellType
        {
            STRING = 0,
            INSTANCE = 1,
            DATETIME = 2
        }
        #endregion

        #region variable Accessors
        /// <summary>
        /// Stream that holds the current spreadsheet stream
        /// </summary>
        public MemoryStream SpreadsheetStream { get; set; }
        /// <summary>
        /// Return the current worksheet of the spreadsh
        /// </summary>
        private Worksheet currentWorkSheet
        {
            // Always the first worksheet part, whichever sheet was added last. It throws when
            // there are no sheets.
            get { return (from sheet in spreadSheet.WorkbookPart.WorksheetParts select sheet).First().Worksheet; }
        }
        #endregion

        #region public methods
        /// <summary>
        /// This function creates the spreadsheet you use the memory stream property "SpreadsheetStream"
        /// after this function to get the create spreadsheet
        /// <example> <code>spreadsheetHelper.CreateSpreadsheet()
        ///          string sheetId = spreadsheetHelper.AddSheet("newSheet")
        ///          spreadsheetHelper.AddHeader(sheetId, new List&lt; object &gt;()
        ///                                          {
        ///                                              "September",
        ///                                               20000.10,
        ///                                               DateTime.Now
        ///                                           });
        ///          spreadsheetHelper.AddRow(sheetId, new List&lt; object &gt;()
        ///                                  {
        ///                                      "September",
        ///                                       20000.10,
        ///                                       1500.12,
        ///                                       DateTime.Now
        ///                                  });
        ///          spreadsheetHelper.CloseSpreadsheet();</code></example>
        /// </summary>
        /// <returns>reurns True if file created sucessfull,if not False</returns>
        public bool CreateSpreadsheet()
        {
            #region create and setup spreadsheet
            try
            {
                // The document is written into this stream. Its contents are only complete after
                // CloseSpreadsheet has flushed the package.
                SpreadsheetStream = new MemoryStream();

                // Create a spreadsheet document by supplying the stream.
                spreadSheet = SpreadsheetDocument.Create(SpreadsheetStream, SpreadsheetDocumentType.Workbook);
                spreadSheet.AddWorkbookPart();
                Workbook workBook = new Workbook();

                //get style
                Worksheet worksheet = new Worksheet();
                SheetData sheetData = new SheetData();

                // The styles part is added before any cells, so the StyleIndex values refer to the
                // CellFormats created in GenerateStyleSheet.
                var part = spreadSheet.WorkbookPart.AddNewPart<WorkbookStylesPart>();
                part.Stylesheet = GenerateStyleSheet();
                part.Stylesheet.Save();

                worksheet.Append(sheetData);

                spreadSheet.WorkbookPart.Workbook = workBook;
                spreadSheet.WorkbookPart.Workbook.Save();
            }
            #endregion

            #region catch
            catch
            {
                return false;
            }
            #endregion
            return true;
        }


        /// <summary>
        /// This function creates the spreadsheet with provide Directory path
        /// </summary>
        /// <param name="execelFilePath"></param>
        /// <returns></returns>
        public bool CreateSpreadsheetWIthPath(String execelFilePath)
        {
            #region create and setup spreadsheet
            try
            {
                // When a path is given, the document is written to that file. The stream created
                // here stays empty.
                SpreadsheetStream = new MemoryStream();

                // Create a spreadsheet document by supplying the filepath.
                spreadSheet = SpreadsheetDocument.Create(execelFilePath, SpreadsheetDocumentType.Workbook);
                spreadSheet.AddWorkbookPart();
                Workbook workBook = new Workbook();

                //get style
                Worksheet worksheet = new Worksheet();
                SheetData sheetData = new SheetData();

                var part = spreadSheet.WorkbookPart.AddNewPart<WorkbookStylesPart>();
                part.Stylesheet = GenerateStyleSheet();
                part.Stylesheet.Save();

                worksheet.Append(sheetData);

                spreadSheet.WorkbookPart.Workbook = workBook;
                spreadSheet.WorkbookPart.Workbook.Save();
            }
            #endregion

            #region catch
            catch
            {
                return false;
            }
            #endregion
            return true;
        }


        /// <summary>
        /// This function adds empty sheet to the created spreadsheet.call this function
        /// after "CreateSpreadsheet' function
        /// </summary>
        /// <param name="Name"></param>
        public string AddSheet(String Name)
        {
            #region Create new worksheet

            var newWorksheetPart = spreadSheet.WorkbookPart.AddNewPart<WorksheetPart>();
            newWorksheetPart.Worksheet = new Worksheet();
            newWorksheetPart.Worksheet.AppendChild(new SheetData());
            newWorksheetPart.Worksheet.Save();

            uint sheetId;
            // The Sheets element is created lazily on the first AddSheet, because
            // CreateSpreadsheet writes an empty Workbook.
            if (spreadSheet.WorkbookPart.Workbook.Sheets == null)
            {
                spreadSheet.WorkbookPart.Workbook.AppendChild(new Sheets());
                sheetId = 1;
            }
            else
            {
                // The new SheetId is the count of sheets plus one. Sheets are only ever added
                // here, never removed, so the ids stay unique as 1, 2, 3 and so on.
                sheetId = (Convert.ToUInt32(spreadSheet.WorkbookPart.Workbook.Sheets.Count() + 1));

            }

            spreadSheet.WorkbookPart.Workbook.GetFirstChild<Sheets>().
                                        AppendChild(new Sheet()
                                        {
                                            Id = spreadSheet.WorkbookPart.GetIdOfPart(newWorksheetPart),
                                            SheetId = sheetId,
                                            Name = Name
                                        });
            // The column widths collection is replaced for each new sheet, so CreateColumnWidth
            // should be called for a sheet before the next AddSheet.
            _cols = new Columns();
            spreadSheet.WorkbookPart.Workbook.Save();
            #endregion
            // The return value is the relationship id of the worksheet part, not SheetId. Every
            // other public method expects this id as sheetId.
            return spreadSheet.WorkbookPart.GetIdOfPart(newWorksheetPart);
        }

        /// <summary>
        /// Resolves the relationship id returned by AddSheet. An unknown id makes GetPartById
        /// throw.
        /// </summary>
        private Worksheet _getWorkSheet(string sheetId)
        {
            var wsPart = (WorksheetPart)spreadSheet.WorkbookPart.GetPartById(sheetId);

            return wsPart.Worksheet;
        }

        /// <summary>
        /// Create Column
        /// </summary>
        public void CreateColumnWidth(String sheetId, UInt32 startIndex, UInt32 endIndex, double width)
        {
            // If a cols element already exists it is taken out and re-inserted with the added
            // column. The element being removed is the shared _cols instance.
            if ((from x in _getWorkSheet(sheetId) where x.LocalName == "cols" select x).Count() > 0)
                _getWorkSheet(sheetId).RemoveChild<Columns>(_cols);

            Column column = new Column();
            column.Min = startIndex;
            column.Max = endIndex;
            column.Width = width;
            column.CustomWidth = true;
            _cols.Append(column);
            // The schema requires cols to come before sheetData, so a plain Append would produce
            // an invalid worksheet.
            _getWorkSheet(sheetId).InsertBefore(_cols,
                                    (from x in _getWorkSheet(sheetId) where x.LocalName == "sheetData" select x).First());

            _getWorkSheet(sheetId).Save();
            spreadSheet.WorkbookPart.Workbook.Save();
        }

        /// <summary>
        /// This function closes the created spreadsheet
        /// </summary>
        public void CloseSpreadsheet()
        {
            // Closing saves and flushes the package. Once closed, the document cannot take further
            // changes.
            spreadSheet.Close();
        }

        /// <summary>
        /// This function adds headers to the given sheet and the headers style customization.Style customization
        /// param is set to zero by default which result no style customization
        /// </summary>
        public void AddHeader(string sheetId, List<object> headers, uint styleIndex = 0)
        {
            SheetData sheetData = (SheetData)(_getWorkSheet(sheetId).Where(x => x.LocalName == "sheetData")).First();

            var row = new Row();
            // The new row index is the number of existing rows plus one. This assumes rows are
            // numbered 1..n with no gaps. After AddRowToCellSpecific creates row 10 in an empty
            // sheet, the next AddRow gets index 2, not 11.
            row.RowIndex = Convert.ToUInt32((sheetData.ChildElements.Count()) + 1);
            sheetData.Append(row);

            foreach (object items in headers)
            {
                // GetType is called on each item, so a null item throws NullReferenceException.
                // Any type other than string or DateTime is written as a number using its ToString
                // text.
                Type type = items.GetType();
                if (type.Equals(typeof(String)))
                {
                    // In a header, empty strings get no cell. Because each cell takes the column
                    // after the previous one, the later headers shift one column left.
                    // AddHeaderWithBlank keeps these blanks in place.
                    if (!string.IsNullOrEmpty(items.ToString()))
                    {
                        AppendCell(row, (uint)row.RowIndex, items.ToString(), styleIndex, (int)CellType.STRING);
                    }
                }
                else if (type.Equals(typeof(DateTime)))
                    AppendCell(row, (uint)row.RowIndex, items.ToString(), styleIndex, (int)CellType.DATETIME);
                else
                    AppendCell(row, (uint)row.RowIndex, items.ToString(), styleIndex, (int)CellType.INSTANCE);
            }

            _getWorkSheet(sheetId).Save();
        }

        public void AddHeaderWithBlank(string sheetId, List<object> headers, uint styleIndex = 0)
        {
            SheetData sheetData = (SheetData)(_getWorkSheet(sheetId).Where(x => x.LocalName == "sheetData")).First();

            var row = new Row();
            row.RowIndex = Convert.ToUInt32((sheetData.ChildElements.Count()) + 1);
            sheetData.Append(row);

            foreach (object items in headers)
            {
                Type type = items.GetType();
                if (type.Equals(typeof(String)))
                {
                    // Unlike AddHeader, an empty string still produces a cell, so column positions
                    // stay aligned with the list.
                    AppendCell(row, (uint)row.RowIndex, items.ToString(), styleIndex, (int)CellType.STRING);
                }
                else if (type.Equals(typeof(DateTime)))
                    AppendCell(row, (uint)row.RowIndex, items.ToString(), styleIndex, (int)CellType.DATETIME);
                else
                    AppendCell(row, (uint)row.RowIndex, items.ToString(), styleIndex, (int)CellType.INSTANCE);
            }
            _getWorkSheet(sheetId).Save();
        } 

        /// <summary>
        /// this function add a row to the given sheet and 
        /// you can change the style of the row by passing the styleindex
        /// <example>SpreadSheet.AddRow(sheetId, new List&lt; object &gt;(){},1)</example>
        /// </summary>
        /// <param name="dataItems">Items in the row</param>
        /// <param name="styleIndex">index of the style  default:0</param>
        public void AddRow(string sheetId, List<object> dataItems, uint styleIndex = 0)
        {
            
            SheetData sheetData = (SheetData)(_getWorkSheet(sheetId).Where(x => x.LocalName == "sheetData")).First();

            var row = new Row();
            row.RowIndex = Convert.ToUInt32((sheetData.ChildElements.Count()) + 1);
            sheetData.Append(row);

            foreach (object items in dataItems)
            {
                Type type = items.GetType();
                if (type.Equals(typeof(String)))
                    AppendCell(row, (uint)row.RowIndex, items.ToString(), styleIndex, (int)CellType.STRING);
                else if (type.Equals(typeof(DateTime)))
                    AppendCell(row, (uint)row.RowIndex, items.ToString(), styleIndex, (int)CellType.DATETIME);
                else
                    AppendCell(row, (uint)row.RowIndex, items.ToString(), styleIndex, (int)CellType.INSTANCE);
            }

            _getWorkSheet(sheetId).Save();
        }


        /// <summary>
        /// Adds a value to the given row of the sheet, starting at the given column
        /// </summary>
        /// <param name="sheetId">it is id of sheet which return after calling AddSheet</param>
        /// <param name="nextCol">column ref e.g. "A" </param>
        /// <param name="rowIndex">row ref</param>
        /// <param name="dataItems">cell value</param>
        /// <param name="styleIndex">style index</param>
        public void AddRowToCellSpecific(string sheetId, string nextCol, uint rowIndex, Object dataItems, uint styleIndex = 0)
        {
            SheetData sheetData = (SheetData)(_getWorkSheet(sheetId).Where(x => x.LocalName == "sheetData")).First();
            Row row;

            // Reuses an existing row with the same index so that two rows never share one
            // RowIndex. A missing row is appended at the end, so asking for an index lower than an
            // existing row puts rows out of order in sheetData.
            if (sheetData.Elements<Row>().Where(r => (UInt32)r.RowIndex == rowIndex).Count() != 0)
            {
                row = sheetData.Elements<Row>().Where(r => (UInt32)r.RowIndex == rowIndex).First();
            }
            else
            {
                row = new Row() { RowIndex = rowIndex };
                sheetData.Append(row);
            }

            Type type = dataItems.GetType();
            if (type.Equals(typeof(String)))
                AppendCellSpecific(row,nextCol,rowIndex, dataItems.ToString(), styleIndex, (int)CellType.STRING);
            else if (type.Equals(typeof(DateTime)))
                AppendCellSpecific(row,nextCol, rowIndex, dataItems.ToString(), styleIndex, (int)CellType.DATETIME);
            else
                AppendCellSpecific(row, nextCol, rowIndex, dataItems.ToString(), styleIndex, (int)CellType.INSTANCE);

            _getWorkSheet(sheetId).Save();
        }

        #endregion

        #region private classes
        /// <summary>
        /// private function to append cells to the created sheet by checking
        /// the type of the data and the style index
        /// </summary>
        /// <param name="row"></param>
        /// <param name="value"></param>
        /// <param name="styleIndex"></param>
        /// <returns></returns>
        private void AppendCell(Row row, UInt32 rowIndex, String value, UInt32 styleIndex, int DataType)
        {
            Cell cell = new Cell();

            // Inline strings are stored in the cell itself, so no shared string table part is
            // needed. For numbers and dates the type is replaced below.
            cell.DataType = CellValues.InlineString;
            cell.StyleIndex = styleIndex;

            if (DataType == (int)CellType.STRING)
            {
                Text t = new Text() { Text = value, Space = SpaceProcessingModeValues.Preserve };
                InlineString inlineString = new InlineString();
                inlineString.AppendChild(t);
                cell.AppendChild(inlineString);
            }
            else if (DataType == (int)CellType.INSTANCE)
            {
                // Numeric cells are written as value.ToString() using the current culture. Under a
                // culture with a decimal comma, 20000.10 becomes "20000,1", which is not valid as
                // an OOXML number.
                cell.DataType = new EnumValue<CellValues>(CellValues.Number);
                        cell.CellValue = new CellValue(value.ToString());

                    cell.StyleIndex = styleIndex;
            }
            else if (DataType == (int)CellType.DATETIME)
            {
                // The value is the DateTime ToString text under the current culture, stored in a
                // cell of Date type, not as a serial number.
                cell.DataType = new EnumValue<CellValues>(CellValues.Date);
                        cell.CellValue = new CellValue(value.ToString());
                    cell.StyleIndex = styleIndex;
            }


           
            // The first cell in a row is always column A. Each later cell takes the column after
            // the last cell's column, so the cells of a row are written left to right with no
            // gaps.
            String columnReference = "A";
            Cell lastCell = (Cell)row.LastChild;
            if (lastCell != null)
            {
                // Retrieve the index of the last cell as the current index of row
                int charIndex = lastCell.CellReference.ToString().IndexOfAny(new char[] { '1', '2', '3', '4', '5', '6', '7', '8', '9' });

                // Retrieve the cell reference from the last cell of current index
                string previousCellReference = lastCell.CellReference.ToString().Substring(0, charIndex);

                // Set the new column cell reference as the next column index
                columnReference = IncrementColRef(previousCellReference);
            }

            // Set the reference of the column to the new created cell
            cell.CellReference = columnReference + rowIndex;

            // Append created cell to the current row
            row.AppendChild(cell);
        }


        /// <summary>
        /// this function appends the cell with a row that has been appended to the worksheet.
        /// this function gives you the option to customize the column at you will
        /// </summary>
        /// <param name="row">destination row to add cell</param>
        /// <param name="nextCol">column ref e.g "A"</param>
        /// <param name="rowIndex">row ref e.g "1"</param>
        /// <param name="value">cell value</param>
        /// <param name="styleIndex">style index</param>
        private void AppendCellSpecific(Row row,String nextCol,UInt32 rowIndex,String value, UInt32 styleIndex, int DataType)
        {
            Cell cell = new Cell();

            cell.DataType = CellValues.InlineString;
            cell.StyleIndex = styleIndex;

            if (DataType == (int)CellType.STRING)
            {
                Text t = new Text() { Text = value, Space = SpaceProcessingModeValues.Preserve };
                InlineString inlineString = new InlineString();
                inlineString.AppendChild(t);
                cell.AppendChild(inlineString);
            }
            else if (DataType == (int)CellType.INSTANCE)
            {
                cell.DataType = new EnumValue<CellValues>(CellValues.Number);

                cell.CellValue = new CellValue(value.ToString());

                cell.StyleIndex = styleIndex;

            }
            else if (DataType == (int)CellType.DATETIME)
            {
                cell.DataType = new EnumValue<CellValues>(CellValues.Date);
                cell.CellValue = new CellValue(value.ToString());
                cell.StyleIndex = styleIndex;
            }

            // If the row already has cells, the caller's nextCol is overwritten with the column
            // after the last existing cell. The requested column only takes effect for the first
            // cell written to a row.
            Cell lastCell = (Cell)row.LastChild;
            if (lastCell != null)
            {
                // Retrieve the index of the last cell as the current index of row
                int charIndex = lastCell.CellReference.ToString().IndexOfAny(new char[] { '1', '2', '3', '4', '5', '6', '7', '8', '9' });

                // Retrieve the cell reference from the last cell of current index
                string previousCellReference = lastCell.CellReference.ToString().Substring(0, charIndex);

                // Set the new column cell reference as the next column index
                nextCol = IncrementColRef(previousCellReference);
            }

            // Set the reference of the column to the new created cell
            cell.CellReference = nextCol + rowIndex;

            // Append created cell to the current row
            row.AppendChild(cell);
        }

        /// <summary>
        /// this function increments the letter given to the end of the alphabet
        /// <example>e.gf A &gt; B,AA &gt; AB,AZ &gt; BA</example>
        /// </summary>
        /// <param name="lastRef">last reference</param>
        /// <returns></returns>
        private String IncrementColRef(String lastRef)
        {
            // Turns a column reference into the next one by treating the letters as a bijective
            // base-26 number. Input is uppercased first, so "az" is handled like "AZ". Example:
            // "AZ" gives 1*26 + 26 = 52, plus one is 53, which is written back as "BA".
            char[] nextRef = lastRef.ToUpperInvariant().ToCharArray();
            int index = 0;
            for (int i = 0; i < nextRef.Length; i++)
            {
                index *= 26;
                index += nextRef[i] - 'A' + 1;
            }
            index++;
            // An empty input leaves index at 0, which then becomes 1, so the result is "A".
            string text = string.Empty;
            while (index > 0)
            {
                // Subtracting one before the modulo maps the range 1..26 onto 'A'..'Z', since
                // there is no zero digit. Example: 53 gives (52 % 26) = 0, so 'A', then (53 - 0) /
                // 26 = 2, which gives 'B', so the result is "BA".
                int num = (index - 1) % 26;
                text = Convert.ToChar(num + 65).ToString() + text;
                index = (index - num) / 26;
            }
            return text;
        }


        /// <summary>
        /// private function use to generate style sheets
        /// </summary>
        /// <returns></returns>

        private Stylesheet GenerateStyleSheet()
        {
            // 164 is the first id available for custom number formats. This stylesheet defines no
            // NumberingFormats entry, so the data-with-border format refers to id 168 without a
            // definition.
            const uint OoxmlStylesBase = 164;

            // The order of the entries matters because StyleIndex and the FontId, FillId and
            // BorderId values are positions in these lists. Style indices are 0 default, 1 bold, 2
            // italic, 3 bold italic, and 4 to 7 are the bordered variants. Any other index points
            // past CellFormats.
            return new Stylesheet(
                    new Fonts(
                        new Font(
                          new FontSize { Val = 11 },
                          new DocumentFormat.OpenXml.Spreadsheet.Color { Rgb = "000000" },
                          new FontName { Val = "Times New Roman" }),

                        new Font(
                          new Bold(),
                          new FontSize { Val = 11 },
                          new DocumentFormat.OpenXml.Spreadsheet.Color { Rgb = "000000" },
                          new FontName { Val = "Times New Roman" }),

                        new Font(
                          new Italic(),
                          new FontSize { Val = 11 },
                          new DocumentFormat.OpenXml.Spreadsheet.Color { Rgb = "000000" },
                          new FontName { Val = "Times New Roman" }),

                        new Font(
                          new Bold(),
                          new Italic(),
                          new FontSize { Val = 11 },
                          new DocumentFormat.OpenXml.Spreadsheet.Color { Rgb = "000000" },
                          new FontName { Val = "Times New Roman" })
                    ),
                    new Fills(
                        new Fill(
                            new PatternFill { PatternType = PatternValues.None }),
                        new Fill(
                            new PatternFill { PatternType = PatternValues.Gray125 }),
                        new Fill(
                            new PatternFill(
                                new ForegroundColor() { Rgb = new HexBinaryValue() { Value = "FFFFFF00" } })
                                { PatternType = PatternValues.Solid })
                    ),
                    new Borders(
                       new Border(
                            new LeftBorder(),
                            new RightBorder(),
                            new TopBorder(),
                            new BottomBorder(),
                            new DiagonalBorder()),
                       new Border(
                            new LeftBorder(
                                new DocumentFormat.OpenXml.Spreadsheet.Color() { Auto = true }
                             )
                            { Style = BorderStyleValues.Thin },
                            new RightBorder(
                                new DocumentFormat.OpenXml.Spreadsheet.Color() { Auto = true }
                             )
                            { Style = BorderStyleValues.Thin },
                            new TopBorder(
                                new DocumentFormat.OpenXml.Spreadsheet.Color() { Auto = true }
                            )
                            { Style = BorderStyleValues.Thin },
                            new BottomBorder(
                                new DocumentFormat.OpenXml.Spreadsheet.Color() { Auto = true }
                             )
                            { Style = BorderStyleValues.Thin },
                            new DiagonalBorder())
                    ),
                    new CellFormats(
                        new CellFormat { FontId = 0, FillId = 0, BorderId = 0 }, // default
                        new CellFormat { FontId = 1, FillId = 0, BorderId = 0 }, // bold
                        new CellFormat { FontId = 2, FillId = 0, BorderId = 0 }, // italic
                        new CellFormat { FontId = 3, FillId = 0, BorderId = 0 }, // Bold+italic

                        new CellFormat // data format with border
                        {
                            FontId = 0,
                            FillId = 0,
                            BorderId = 1,
                            ApplyBorder = true,
                            NumberFormatId = OoxmlStylesBase + 4,
                            ApplyNumberFormat = true
                        },
                        new CellFormat // Output// with border
                        {
                            FontId = 1,
                            FillId = 0,
                            BorderId = 1,
                            ApplyBorder = true
                        },
                        new CellFormat // Inputs with border
                        {
                            FontId = 2,
                            FillId = 0,
                            BorderId = 1,
                            ApplyBorder = true
                        },
                        new CellFormat // Label/Title with border
                        {
                            FontId = 3,
                            FillId = 0,
                            BorderId = 1,
                            ApplyBorder = true
                        }
                    )
                ); // return
        }


        /// <summary>
        /// Using the WorkbookPart object, find the sheet with the specified relationship ID,
        /// and return a WorksheetPart object for the specified sheet. 
        /// </summary>
        /// <param name="sheetId">the relationship ID of desired sheet</param>
        /// <returns></returns>
        private WorksheetPart _getWorksheetPart(string sheetId)
        {
            WorksheetPart wsPart = (WorksheetPart)spreadSheet.WorkbookPart.GetPartById(sheetId);

            return wsPart;
        }

        #endregion

        /// <summary>
        /// A function which add the image to the worksheet as a drawing shape.
        /// It fills the image up to the rectangular region specified
        /// </summary>
        /// <param name="sheetId">sheetid which hold the image</param>
        /// <param name="ImageFile">Full path to the image file</param>
        /// <param name="startRowIndex">Start row for the region where image will be embedded</param>
        /// <param name="startColumnIndex">Start column for the region where image will be embedded</param>
        /// <param name="endRowIndex">End row for the region where image will be embedded</param>
        /// <param name="endColumnIndex">End column for the region where image will be embedded</param>
        public void AddImage(string sheetId, string ImageFile, int startRowIndex, int startColumnIndex, 
                                                    int endRowIndex, int endColumnIndex)
        {
            try
            {
                WorksheetPart worksheetPart = _getWorksheetPart(sheetId);
                // The image file is opened only while it is copied into the image part. A missing
                // file throws, and the exception reaches the caller.
                using (FileStream imageStream = new FileStream(ImageFile, FileMode.Open))
                {
                    InsertImage(worksheetPart, startRowIndex, startColumnIndex, endRowIndex, endColumnIndex, imageStream);
                }
                // The worksheet is saved so the new drawing reference is written to the part.
                _getWorkSheet(sheetId).Save();
                spreadSheet.WorkbookPart.Workbook.Save();
            }
            catch(Exception)
            {
                throw;
            }
        }


        /// <summary>
        /// Method to check the current worksheet for existing Legacy Drawings(which is xml tag used by Excel to render shapes),
        /// if none exists create one for the current worksheet and adds it to the worksheet. It also creates a new drawing shape and embed the image to it
        /// </summary>
        /// <param name="sheet1">Worksheet object which defines the current worksheet in the workbook</param>
        /// <param name="startRowIndex">Start row for the region where image will be embedded</param>
        /// <param name="startColumnIndex">Start column for the region where image will be embedded</param>
        /// <param name="endRowIndex">End row for the region where image will be embedded</param>
        /// <param name="endColumnIndex">End column for the region where image will be embedded</param>
        /// <param name="imageStream">Image to to inserted</param>
        private static void InsertImage(WorksheetPart sheet1, int startRowIndex,
                                        int startColumnIndex, int endRowIndex, int endColumnIndex, Stream imageStream)
        {
            //Create Drawings relationship id for drawings part(Drawings.xml)
            int nextRelationShipId = GetNextRelationShipID(sheet1);

            //Embed drawing to worksheet(Drawings.xml and it relationship to worksheet)
            //create a legacy drawing relationship with next relationship id
            DocumentFormat.OpenXml.Spreadsheet.Drawing drawing =
                                new DocumentFormat.OpenXml.Spreadsheet.Drawing() { Id = "rId" + nextRelationShipId.ToString() };
            
            // The new drawing reference is placed at the position of an existing legacy drawing,
            // and otherwise at the end of the worksheet.
            if (sheet1.VmlDrawingParts == null)
                sheet1.Worksheet.Append(drawing);
            else
            {
                int idx = GetIndexofLegacyDrawing(sheet1);
                if (idx != -1) // LegacyDrawing Exists
                    sheet1.Worksheet.InsertAt(drawing, idx);
                else
                    sheet1.Worksheet.Append(drawing);
            }

            //Create Drawing part and it drawing reletionship(draw.xml and
            //its reference to drawing on the worksheet)
            DrawingsPart drawingPart1 = sheet1.AddNewPart<DrawingsPart>("rId" + nextRelationShipId.ToString());


            //Open XML DrawingsPart object
            GenerateDrawingsPart1Content(drawingPart1, startRowIndex, startColumnIndex, endRowIndex, endColumnIndex);


            //Create Image reference and add it to drawingspart(Drawings.xml and it relatioship
            //to imagepart(Image.jpg))
            ImagePart imagePart1 = drawingPart1.AddNewPart<ImagePart>("image/jpeg", "rId1");

            imagePart1.FeedData(imageStream);
        }

        private static int GetIndexofLegacyDrawing(WorksheetPart sheet1)
        {
            for (int i = 0; i < sheet1.Worksheet.ChildElements.Count; i++)
            {
                OpenXmlElement tempOpenXmlElement = sheet1.Worksheet.ChildElements[i];
                if (tempOpenXmlElement is LegacyDrawing)
                    return i;
            }

            return -1;
        }

        /// <summary>
        /// Function which finds the worksheet part whose uri ends with the given sheet name
        /// </summary>
        /// <param name="workbookpart">Workbook part holding the worksheets</param>
        /// <param name="sheetName">name of the sheet part file without extension</param>
        /// <returns>the matching worksheet part, or null if none</returns>
        private static WorksheetPart GetSheetByName(WorkbookPart workbookpart, string sheetName)
        {
            foreach (WorksheetPart worksheetPart in workbookpart.WorksheetParts)
            {
                string uri = worksheetPart.Uri.ToString();

                if (uri.EndsWith(sheetName + ".xml"))
                    return worksheetPart;
            }
            return null;
        }

        /// <summary>
        /// Function to generate Drawing reference id for the new drawing instance
        /// which will be created for the shape
        /// </summary>
        /// <param name="sheet1">Worksheet object which defines the current worksheet in the workbook</param>
        /// <returns></returns>
        private static int GetNextRelationShipID(WorksheetPart sheet1)
        {
            int nextRelationShipId = 0;
            List<int> usedIndexes = new List<int>();

            foreach (var container in sheet1.Parts)
            {
                // Every relationship id is assumed to have the form "rIdN". Any other id makes
                // int.Parse throw.
                usedIndexes.Add(int.Parse(container.RelationshipId.Replace("rId", string.Empty)));
            }

            // One more than the highest id in use, so ids already in use are never repeated. For
            // example, rId1 and rId3 give rId4.
            if (usedIndexes.Count > 0)
                nextRelationShipId = usedIndexes.Max() + 1;
            else
                nextRelationShipId = 1;

            return nextRelationShipId;
        }

        /// <summary>
        /// Function which creates the Drawings.xml.
        /// This is were the drawing actually happens creating anchors for rectagural region to embed the image 
        /// and more
        /// </summary>
        /// <param name="drawingsPart1">Open XML DrawingsPart object</param>
        /// <param name="startRowIndex">Start row for the region where image will be embedded</param>
        /// <param name="startColumnIndex">Start column for the region where image will be embedded</param>
        /// <param name="endRowIndex">End row for the region where image will be embedded</param>
        /// <param name="endColumnIndex">End column for the region where image will be embedded</param>
        private static void GenerateDrawingsPart1Content(DrawingsPart drawingsPart1,  int startRowIndex,
                                                        int startColumnIndex, int endRowIndex, int endColumnIndex)
        {
            WorksheetDrawing worksheetDrawing1 = new WorksheetDrawing();

            worksheetDrawing1.AddNamespaceDeclaration("xdr", "http://schemas.openxmlformats.org/drawingml/2006/spreadsheetDrawing");
            worksheetDrawing1.AddNamespaceDeclaration("a", "http://schemas.openxmlformats.org/drawingml/2006/main");

            // With OneCell, the picture moves with its starting cell but is not resized when cells
            // change size.
            TwoCellAnchor twoCellAnchor1 = new TwoCellAnchor() { EditAs = DDS.EditAsValues.OneCell };

            DDS.FromMarker fromMarker1 = new DDS.FromMarker();
            ColumnId columnId1 = new ColumnId();
            columnId1.Text = startColumnIndex.ToString();
            ColumnOffset columnOffset1 = new ColumnOffset();
            // Offsets are in EMU, with 914400 per inch. The from-marker starts 38100 EMU, about
            // 0.04 inch, into the start column.
            columnOffset1.Text = "38100";
            RowId rowId1 = new RowId();
            rowId1.Text = startRowIndex.ToString();
            RowOffset rowOffset1 = new RowOffset();
            rowOffset1.Text = "0";

            fromMarker1.Append(columnId1);
            fromMarker1.Append(columnOffset1);
            fromMarker1.Append(rowId1);
            fromMarker1.Append(rowOffset1);

            DDS.ToMarker toMarker1 = new DDS.ToMarker();
            ColumnId columnId2 = new ColumnId();
            columnId2.Text = endColumnIndex.ToString();
            ColumnOffset columnOffset2 = new ColumnOffset();
            columnOffset2.Text = "542925";
            RowId rowId2 = new RowId();
            rowId2.Text = endRowIndex.ToString();
            RowOffset rowOffset2 = new RowOffset();
            rowOffset2.Text = "161925";

            toMarker1.Append(columnId2);
            toMarker1.Append(columnOffset2);
            toMarker1.Append(rowId2);
            toMarker1.Append(rowOffset2);

            DDS.Picture picture1 = new DDS.Picture();

            NonVisualPictureProperties nonVisualPictureProperties1 = new NonVisualPictureProperties();
            NonVisualDrawingProperties nonVisualDrawingProperties1 = new NonVisualDrawingProperties() { Id = (UInt32Value)2U, Name = "Picture 1" };

            NonVisualPictureDrawingProperties nonVisualPictureDrawingProperties1 = new NonVisualPictureDrawingProperties();
            D.PictureLocks pictureLocks1 = new D.PictureLocks() { NoChangeAspect = true };

            nonVisualPictureDrawingProperties1.Append(pictureLocks1);

            nonVisualPictureProperties1.Append(nonVisualDrawingProperties1);
            nonVisualPictureProperties1.Append(nonVisualPictureDrawingProperties1);

            BlipFill blipFill1 = new BlipFill();

            D.Blip blip1 = new D.Blip() { Embed = "rId1", CompressionState = D.BlipCompressionValues.Print };
            blip1.AddNamespaceDeclaration("r", "http://schemas.openxmlformats.org/officeDocument/2006/relationships");


            D.BlipExtensionList blipExtensionList1 = new D.BlipExtensionList();


            D.BlipExtension blipExtension1 = new D.BlipExtension() { Uri = "{28A0092B-C50C-407E-A947-70E740481C1C}" };

            DocumentFormat.OpenXml.Office2010.Drawing.UseLocalDpi useLocalDpi1 = new DocumentFormat.OpenXml.Office2010.Drawing.UseLocalDpi() { Val = false };
            useLocalDpi1.AddNamespaceDeclaration("a14", "http://schemas.microsoft.com/office/drawing/2010/main");

            blipExtension1.Append(useLocalDpi1);

            blipExtensionList1.Append(blipExtension1);

            blip1.Append(blipExtensionList1);

            D.Stretch stretch1 = new D.Stretch();
            D.FillRectangle fillRectangle1 = new D.FillRectangle();

            stretch1.Append(fillRectangle1);

            blipFill1.Append(blip1);
            blipFill1.Append(stretch1);

            ShapeProperties shapeProperties1 = new ShapeProperties();

            D.Transform2D transform2D1 = new D.Transform2D();
            D.Offset offset1 = new D.Offset() { X = 1257300L, Y = 762000L };
            // These fixed extents are not worked out from the anchor. With a two-cell anchor, the
            // from and to markers decide where the picture is placed.
            D.Extents extents1 = new D.Extents() { Cx = 2943225L, Cy = 2257425L };

            transform2D1.Append(offset1);
            transform2D1.Append(extents1);
            D.PresetGeometry presetGeometry1 = new D.PresetGeometry() { Preset = D.ShapeTypeValues.Rectangle };
            D.AdjustValueList adjustValueList1 = new D.AdjustValueList();

            presetGeometry1.Append(adjustValueList1);

            shapeProperties1.Append(transform2D1);
            shapeProperties1.Append(presetGeometry1);

            picture1.Append(nonVisualPictureProperties1);
            picture1.Append(blipFill1);
            picture1.Append(shapeProperties1);
            ClientData clientData1 = new ClientData();

            twoCellAnchor1.Append(fromMarker1);
            twoCellAnchor1.Append(toMarker1);
            twoCellAnchor1.Append(picture1);
            twoCellAnchor1.Append(clientData1);

            worksheetDrawing1.Append(twoCellAnchor1);

            drawingsPart1.WorksheetDrawing = worksheetDrawing1;
        }


        private void addImageContent(string sheetId, string sImagePath)
        {
            try
            {
                WorksheetPart wsPart = _getWorksheetPart(sheetId);
                //Add new drawing part
                DrawingsPart dp = wsPart.AddNewPart<DrawingsPart>();
                ImagePart imgp = dp.AddImagePart(ImagePartType.Png, wsPart.GetIdOfPart(dp));
                using (FileStream fs = new FileStream(sImagePath, FileMode.Open))
                {
                    imgp.FeedData(fs);
                }
                DDS.NonVisualDrawingProperties nvdp = new DDS.NonVisualDrawingProperties();
                nvdp.Id = 1025;
                nvdp.Name = "Picture 1";
                nvdp.Description = "companylogo";
                D.PictureLocks picturelocks = new D.PictureLocks();
                picturelocks.NoChangeAspect = true;
                picturelocks.NoChangeArrowheads = true;
                DDS.NonVisualPictureDrawingProperties nvpdp = new DDS.NonVisualPictureDrawingProperties();
                nvpdp.PictureLocks = picturelocks;
                DDS.NonVisualPictureProperties nvpp = new DDS.NonVisualPictureProperties();
                nvpp.NonVisualDrawingProperties = nvdp;
                nvpp.NonVisualPictureDrawingProperties = nvpdp;
                D.Stretch stretch = new D.Stretch();
                stretch.FillRectangle = new D.FillRectangle();
                DDS.BlipFill blipFill = new DDS.BlipFill();
                D.Blip blip = new D.Blip();
                blip.Embed = dp.GetIdOfPart(imgp);
                blip.CompressionState = D.BlipCompressionValues.Print;
                blipFill.Blip = blip;
                blipFill.SourceRectangle = new D.SourceRectangle();
                blipFill.Append(stretch);
                D.Transform2D t2d = new D.Transform2D();
                D.Offset offset = new D.Offset();
                offset.X = 0;
                offset.Y = 0;
                t2d.Offset = offset;
                System.Drawing.Bitmap bm = new System.Drawing.Bitmap(sImagePath);
                D.Extents extents = new D.Extents();
                // Converts pixels to EMU using the image's DPI. For example, a 96-DPI image is
                // 914400 / 96 = 9525 EMU per pixel, so 200 px gives 1905000. The cast truncates
                // the per-pixel factor before the multiplication.
                extents.Cx = (long)bm.Width * (long)((float)914400 / bm.HorizontalResolution);
                extents.Cy = (long)bm.Height * (long)((float)914400 / bm.VerticalResolution);
                bm.Dispose();
                t2d.Extents = extents;
                DDS.ShapeProperties sp = new DDS.ShapeProperties();
                sp.BlackWhiteMode = D.BlackWhiteModeValues.Auto;
                sp.Transform2D = t2d;
                D.PresetGeometry prstGeom = new D.PresetGeometry();
                prstGeom.Preset = D.ShapeTypeValues.Rectangle;
                prstGeom.AdjustValueList = new D.AdjustValueList();
                sp.Append(prstGeom);
                sp.Append(new D.NoFill());
                DDS.Picture picture = new DDS.Picture();
                picture.NonVisualPictureProperties = nvpp;
                picture.BlipFill = blipFill;
                picture.ShapeProperties = sp;
                DDS.Position pos = new DDS.Position();
                pos.X = 0;
                pos.Y = 0;
                DDS.Extent ext = new Extent();
                ext.Cx = extents.Cx;
                ext.Cy = extents.Cy;
                DDS.AbsoluteAnchor anchor = new DDS.AbsoluteAnchor();
                anchor.Position = pos;
                anchor.Extent = ext;
                anchor.Append(picture);
                anchor.Append(new DDS.ClientData());
                DDS.WorksheetDrawing wsDr = new DDS.WorksheetDrawing();
                wsDr.Append(anchor);
                Drawing drawing = new Drawing();
                drawing.Id = dp.GetIdOfPart(imgp);
                wsDr.Save(dp);
                SheetData sheetData = (SheetData)(_getWorkSheet(sheetId).Where(x => x.LocalName == "sheetData")).First();
                Worksheet worksheet = _getWorkSheet(sheetId);
                worksheet.Append(drawing);
                wsPart.Worksheet.Save();
                
            }
            catch (Exception) { }
        }
    }
}
