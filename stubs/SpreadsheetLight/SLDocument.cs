// Stand-in for SpreadsheetLight's SLDocument (SpreadsheetLight), which no registry serves. It holds only
// the members FarmNet's clsCollectExcelFilesManager calls. The workbook is kept in memory as ordered
// sheets of typed cells; opening a file reads its cell values, and SaveAs writes a real .xlsx, both
// through DocumentFormat.OpenXml. Strings go to the shared string table, numbers and booleans as such,
// dates as OLE Automation numbers with a date format (a column's style, where one is set).

using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;

namespace SpreadsheetLight
{
    public class SLDocument
    {
        private const string DefaultDateFormat = "yyyy-mm-dd hh:mm:ss";

        private class SLCell
        {
            public object Value;      // string, double, bool or DateTime
            public string FormatCode; // number format; null for the general format
        }

        private class SLSheet
        {
            public string Name;
            public readonly SortedDictionary<int, SortedDictionary<int, SLCell>> Rows = new SortedDictionary<int, SortedDictionary<int, SLCell>>();
            public readonly SortedDictionary<int, string> ColumnFormats = new SortedDictionary<int, string>();
        }

        private readonly List<SLSheet> m_sheets = new List<SLSheet>();
        private SLSheet m_selected;

        /// <summary>A new workbook with one empty sheet, Sheet1, selected.</summary>
        public SLDocument()
        {
            m_selected = new SLSheet { Name = "Sheet1" };
            m_sheets.Add(m_selected);
        }

        /// <summary>Opens a workbook with its first sheet selected.</summary>
        public SLDocument(string fileName) : this(fileName, null)
        {
        }

        /// <summary>Opens a workbook with the named sheet selected (the first one when there is no such sheet).</summary>
        public SLDocument(string fileName, string sheetName)
        {
            // Only cell values are read: a formula keeps just its cached result, and styles,
            // number formats, merged cells and every other part of the package are dropped.
            // SpreadsheetLight loads the whole package and keeps all of these for a later save.
            using (var doc = SpreadsheetDocument.Open(fileName, false))
            {
                var wbPart = doc.WorkbookPart;
                var shared = wbPart.SharedStringTablePart?.SharedStringTable.Elements<SharedStringItem>().Select(s => s.InnerText).ToList() ?? new List<string>();
                foreach (var sheet in wbPart.Workbook.Sheets.Elements<Sheet>())
                {
                    var slSheet = new SLSheet { Name = sheet.Name };
                    var wsPart = (WorksheetPart)wbPart.GetPartById(sheet.Id);
                    foreach (var row in wsPart.Worksheet.Descendants<Row>())
                    {
                        int col = 0;
                        foreach (var cell in row.Elements<Cell>())
                        {
                            int rowIndex = (int)(row.RowIndex?.Value ?? 0);
                            if (cell.CellReference != null)
                                ParseReference(cell.CellReference.Value, out rowIndex, out col);
                            else
                                col++;
                            object value = ReadCellValue(cell, shared);
                            if (value != null) Put(slSheet, rowIndex, col, new SLCell { Value = value });
                        }
                    }
                    m_sheets.Add(slSheet);
                }
            }
            m_selected = m_sheets.FirstOrDefault(s => s.Name == sheetName) ?? m_sheets.FirstOrDefault();
        }

        public List<string> GetSheetNames()
        {
            return m_sheets.Select(s => s.Name).ToList();
        }

        /// <summary>Adds a sheet at the end and selects it; false when the name is taken.</summary>
        public bool AddWorksheet(string worksheetName)
        {
            if (FindSheet(worksheetName) != null) return false;
            m_selected = new SLSheet { Name = worksheetName };
            m_sheets.Add(m_selected);
            return true;
        }

        /// <summary>Deletes a sheet; false when there is no such sheet or it is the only one.</summary>
        public bool DeleteWorksheet(string worksheetName)
        {
            var sheet = FindSheet(worksheetName);
            if (sheet == null || m_sheets.Count == 1) return false;
            m_sheets.Remove(sheet);
            if (m_selected == sheet) m_selected = m_sheets[0];
            return true;
        }

        /// <summary>The used range of the selected sheet: from the first to the last row and column that hold a cell.</summary>
        public SLWorksheetStatistics GetWorksheetStatistics()
        {
            var stats = new SLWorksheetStatistics();
            var rows = m_selected.Rows.Where(r => r.Value.Count > 0).ToList();
            if (rows.Count > 0)
            {
                stats.NumberOfRows = rows.Last().Key - rows.First().Key + 1;
                var cols = rows.SelectMany(r => r.Value.Keys).ToList();
                stats.NumberOfColumns = cols.Max() - cols.Min() + 1;
            }
            return stats;
        }

        /// <summary>The value of a cell of the selected sheet as text; an empty string for an empty cell.</summary>
        public string GetCellValueAsString(int rowIndex, int columnIndex)
        {
            SortedDictionary<int, SLCell> row;
            SLCell cell;
            if (!m_selected.Rows.TryGetValue(rowIndex, out row) || !row.TryGetValue(columnIndex, out cell)) return "";
            return ValueText(cell.Value);
        }

        public SLStyle CreateStyle()
        {
            return new SLStyle();
        }

        /// <summary>Sets the style of a column (1-based) of the selected sheet; cells written there later take it.</summary>
        public bool SetColumnStyle(int columnIndex, SLStyle style)
        {
            if (columnIndex < 1) return false;
            // Only the style's number format code is stored, and it goes only to cells written
            // into this column after the call. SpreadsheetLight applies the whole style, with its
            // font, fill, border and alignment settings.
            m_selected.ColumnFormats[columnIndex] = style.FormatCode;
            return true;
        }

        /// <summary>Writes a table to the selected sheet from (startRowIndex, startColumnIndex), with its column names above the rows when asked.</summary>
        public bool ImportDataTable(int startRowIndex, int startColumnIndex, DataTable data, bool includeHeader)
        {
            int rowIndex = startRowIndex;
            if (includeHeader)
            {
                for (int c = 0; c < data.Columns.Count; c++)
                    SetCell(rowIndex, startColumnIndex + c, data.Columns[c].ColumnName);
                rowIndex++;
            }
            foreach (DataRow dataRow in data.Rows)
            {
                for (int c = 0; c < data.Columns.Count; c++)
                {
                    object item = dataRow[c];
                    if (item == null || item == DBNull.Value) continue;
                    object value;
                    if (item is string || item is bool || item is DateTime) value = item;
                    else if (item is IConvertible && !(item is char)) value = Convert.ToDouble(item, CultureInfo.InvariantCulture);
                    else value = item.ToString();
                    SetCell(rowIndex, startColumnIndex + c, value);
                }
                rowIndex++;
            }
            return true;
        }

        /// <summary>Writes the workbook to a new .xlsx file, replacing any file of that name. The workbook is made
        /// in memory and written whole; a file another handle holds is refused as it is (Mono's FileMode.Create
        /// empties the file before its sharing check, which Windows does not).</summary>
        public void SaveAs(string fileName)
        {
            // The file is built from the in-memory cells alone, so a workbook opened from a file
            // loses everything its constructor did not read. The stylesheet holds one font, the
            // two required fills, one border and the collected number formats. SpreadsheetLight
            // instead writes back the package it loaded, with its own styles intact.
            var stream = new MemoryStream();
            using (var doc = SpreadsheetDocument.Create(stream, SpreadsheetDocumentType.Workbook))
            {
                var wbPart = doc.AddWorkbookPart();
                wbPart.Workbook = new Workbook();
                var sheets = wbPart.Workbook.AppendChild(new Sheets());

                var strings = new List<string>();
                var stringIndex = new Dictionary<string, int>();
                var formats = new List<string>();

                uint sheetId = 1;
                foreach (var slSheet in m_sheets)
                {
                    var wsPart = wbPart.AddNewPart<WorksheetPart>();
                    var worksheet = new Worksheet();
                    if (slSheet.ColumnFormats.Count > 0)
                    {
                        var columns = new Columns();
                        foreach (var cf in slSheet.ColumnFormats)
                            columns.Append(new Column { Min = (uint)cf.Key, Max = (uint)cf.Key, Width = 10, Style = StyleIndex(formats, cf.Value) });
                        worksheet.Append(columns);
                    }
                    var sheetData = new SheetData();
                    foreach (var slRow in slSheet.Rows)
                    {
                        var row = new Row { RowIndex = (uint)slRow.Key };
                        foreach (var slCell in slRow.Value)
                        {
                            var cell = new Cell { CellReference = ColumnName(slCell.Key) + slRow.Key };
                            object value = slCell.Value.Value;
                            if (value is string)
                            {
                                int index;
                                if (!stringIndex.TryGetValue((string)value, out index))
                                {
                                    index = strings.Count;
                                    strings.Add((string)value);
                                    stringIndex.Add((string)value, index);
                                }
                                cell.DataType = CellValues.SharedString;
                                cell.CellValue = new CellValue(index.ToString(CultureInfo.InvariantCulture));
                            }
                            else if (value is bool)
                            {
                                cell.DataType = CellValues.Boolean;
                                cell.CellValue = new CellValue((bool)value ? "1" : "0");
                            }
                            else
                            {
                                cell.CellValue = new CellValue(ValueText(value));
                            }
                            uint style = StyleIndex(formats, slCell.Value.FormatCode);
                            if (style != 0) cell.StyleIndex = style;
                            row.Append(cell);
                        }
                        sheetData.Append(row);
                    }
                    worksheet.Append(sheetData);
                    wsPart.Worksheet = worksheet;
                    sheets.Append(new Sheet { Id = wbPart.GetIdOfPart(wsPart), SheetId = sheetId++, Name = slSheet.Name });
                }

                var sstPart = wbPart.AddNewPart<SharedStringTablePart>();
                sstPart.SharedStringTable = new SharedStringTable(strings.Select(s => new SharedStringItem(new Text(s) { Space = SpaceProcessingModeValues.Preserve })));

                var stylesPart = wbPart.AddNewPart<WorkbookStylesPart>();
                stylesPart.Stylesheet = BuildStylesheet(formats);
                wbPart.Workbook.Save();
            }
            using (var file = new FileStream(fileName, FileMode.OpenOrCreate, FileAccess.Write, FileShare.None))
            {
                stream.WriteTo(file);
                file.SetLength(stream.Length);
            }
        }

        private SLSheet FindSheet(string name)
        {
            return m_sheets.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        private void SetCell(int rowIndex, int columnIndex, object value)
        {
            string format;
            if (!m_selected.ColumnFormats.TryGetValue(columnIndex, out format) && value is DateTime) format = DefaultDateFormat;
            Put(m_selected, rowIndex, columnIndex, new SLCell { Value = value, FormatCode = format });
        }

        private static void Put(SLSheet sheet, int rowIndex, int columnIndex, SLCell cell)
        {
            SortedDictionary<int, SLCell> row;
            if (!sheet.Rows.TryGetValue(rowIndex, out row))
            {
                row = new SortedDictionary<int, SLCell>();
                sheet.Rows.Add(rowIndex, row);
            }
            row[columnIndex] = cell;
        }

        private static string ValueText(object value)
        {
            if (value is DateTime) return ((DateTime)value).ToOADate().ToString("R", CultureInfo.InvariantCulture);
            if (value is double) return ((double)value).ToString("R", CultureInfo.InvariantCulture);
            if (value is bool) return (bool)value ? "TRUE" : "FALSE";
            return (string)value;
        }

        private static object ReadCellValue(Cell cell, List<string> shared)
        {
            if (cell.DataType != null && cell.DataType.Value == CellValues.InlineString)
                return cell.InlineString?.InnerText ?? "";
            if (cell.CellValue == null) return null;
            string text = cell.CellValue.Text;
            if (cell.DataType == null || cell.DataType.Value == CellValues.Number)
            {
                double number;
                if (double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out number)) return number;
                return text;
            }
            if (cell.DataType.Value == CellValues.SharedString) return shared[int.Parse(text, CultureInfo.InvariantCulture)];
            if (cell.DataType.Value == CellValues.Boolean) return text == "1";
            return text;
        }

        // "B12" gives row 12, column 2.
        private static void ParseReference(string reference, out int rowIndex, out int columnIndex)
        {
            columnIndex = 0;
            int i = 0;
            for (; i < reference.Length && char.IsLetter(reference[i]); i++)
                columnIndex = columnIndex * 26 + (char.ToUpperInvariant(reference[i]) - 'A' + 1);
            rowIndex = int.Parse(reference.Substring(i), CultureInfo.InvariantCulture);
        }

        // Column 1 is "A", 27 is "AA".
        private static string ColumnName(int columnIndex)
        {
            string name = "";
            for (; columnIndex > 0; columnIndex = (columnIndex - 1) / 26)
                name = (char)('A' + (columnIndex - 1) % 26) + name;
            return name;
        }

        // Cell format 0 is the general format; each number format code gets the next cell format.
        private static uint StyleIndex(List<string> formats, string formatCode)
        {
            if (string.IsNullOrEmpty(formatCode)) return 0;
            int index = formats.IndexOf(formatCode);
            if (index < 0)
            {
                formats.Add(formatCode);
                index = formats.Count - 1;
            }
            return (uint)(index + 1);
        }

        private static Stylesheet BuildStylesheet(List<string> formats)
        {
            var numberingFormats = new NumberingFormats();
            var cellFormats = new CellFormats(new CellFormat { NumberFormatId = 0, FontId = 0, FillId = 0, BorderId = 0, FormatId = 0 });
            for (int i = 0; i < formats.Count; i++)
            {
                uint id = (uint)(164 + i);
                numberingFormats.Append(new NumberingFormat { NumberFormatId = id, FormatCode = formats[i] });
                cellFormats.Append(new CellFormat { NumberFormatId = id, FontId = 0, FillId = 0, BorderId = 0, FormatId = 0, ApplyNumberFormat = true });
            }
            numberingFormats.Count = (uint)formats.Count;
            cellFormats.Count = (uint)cellFormats.ChildElements.Count;

            var stylesheet = new Stylesheet();
            if (formats.Count > 0) stylesheet.Append(numberingFormats);
            stylesheet.Append(
                new Fonts(new Font(new FontSize { Val = 11 }, new FontName { Val = "Calibri" })) { Count = 1 },
                new Fills(new Fill(new PatternFill { PatternType = PatternValues.None }), new Fill(new PatternFill { PatternType = PatternValues.Gray125 })) { Count = 2 },
                new Borders(new Border(new LeftBorder(), new RightBorder(), new TopBorder(), new BottomBorder(), new DiagonalBorder())) { Count = 1 },
                new CellStyleFormats(new CellFormat { NumberFormatId = 0, FontId = 0, FillId = 0, BorderId = 0 }) { Count = 1 },
                cellFormats,
                new CellStyles(new CellStyle { Name = "Normal", FormatId = 0, BuiltinId = 0 }) { Count = 1 });
            return stylesheet;
        }
    }
}
