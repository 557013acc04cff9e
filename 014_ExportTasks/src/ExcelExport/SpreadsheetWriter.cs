/*
 * Streams exported list data into an Excel workbook using the Open XML SDK, with one forward-only
 * OpenXmlWriter per worksheet. BeginSheet adds a worksheet, writes the single-entry column
 * settings, opens the SheetData element and, the first time, attaches the stylesheet built by
 * BuildStylesheet. WriteHeader and WriteRows then append rows at currentRowIndex, which rises by
 * one per written row. When that index passes the per-sheet limit, StartNewSheet closes the
 * current writer, opens a continuation sheet, repeats the stored header at row 3 and continues.
 * The shared Session object supplies the WorkbookPart and the running sheet id, and CloseWriter
 * releases the writer.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Pelvera.SPListX.Exporting.Model;
using Diagnostics2;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using DocumentFormat.OpenXml;
using App.Resources;
using ExportTasks;

namespace ExcelExport
{
    /// <summary>
    /// Writes export data to an Excel workbook
    /// </summary>
    internal class SpreadsheetWriter : MetadataFileWriters.ExportSession
    {
        #region variable declaration
        /// <summary>
        /// Workbook wrapper shared with the export: it supplies WorkbookPart, the NextSheetId
        /// counter that BeginSheet and StartNewSheet advance, and the Create and Open calls used by
        /// BeginWorkbook and EndWorkbook.
        /// </summary>
        internal readonly SpreadsheetWriter2 Session;
        /// <summary>
        /// One-based index of the next row to write on the current sheet. BeginSheet sets it to 1,
        /// StartNewSheet sets it to 3, and WriteHeader and WriteRows add one after each row they
        /// close.
        /// </summary>
        private uint currentRowIndex;
        /// <summary>
        /// Counts the continuation sheets opened by StartNewSheet; the new value is appended to
        /// each continuation sheet's name so those sheets get different names.
        /// </summary>
        private uint sheetSequence;
        /// <summary>
        /// Set to 3 when StartNewSheet opens a continuation sheet, the row where that sheet's
        /// repeated header is written.
        /// </summary>
        internal uint DataStartRow;
        /// <summary>
        /// Writer for the worksheet part currently being filled. BeginSheet and StartNewSheet
        /// replace it, and WriteHeader, WriteRows and the cell helpers all write through it, so
        /// those calls fail until a sheet has been begun.
        /// </summary>
        private OpenXmlWriter sheetWriter;
        /// <summary>
        /// Name of the header fill colour, matched in BuildStylesheet against a fixed list of
        /// names; null selects the default colour. It must be set before the stylesheet is built,
        /// because BuildStylesheet reads it only once.
        /// </summary>
        private string headerFillColorName;
        /// <summary>
        /// Same as headerFillColorName, but for fill 3, which the accent cell formats use.
        /// </summary>
        private string accentFillColorName;
        /// <summary>
        /// 1048576 is Excel's row limit per worksheet. Row indexes up to this value are written on
        /// the current sheet, and index 1048577 triggers a continuation sheet.
        /// </summary>
        private const long MaxRowsPerSheet = 1048576L;
        /// <summary>
        /// Column list from the last WriteHeader call, kept so StartNewSheet can write the same
        /// header again on each continuation sheet.
        /// </summary>
        private List<string> headerColumns;
        #endregion

        #region Constructor
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="parFileName"></param>
        /// <param name="parFilePath"></param>
        public SpreadsheetWriter(string parFileName, string parFilePath, SpreadsheetWriter2 spreadSheetWorkBook, ExportApi.ExportOptions parSpListXExportingTask)
            : base(parFileName, parFilePath, StringTable.DecodeAt5916Len10(), parSpListXExportingTask)
        {
            // The file name, path, a string-table value and the options are handled by the base
            // class; only the workbook wrapper is stored here.
            Session = spreadSheetWorkBook;
        }
        #endregion

        #region Internal Methods
        /// <summary>
        /// Creates the workbook
        /// </summary>
        internal override void BeginWorkbook()
        {
            // Only delegates to the session. BeginSheet does nothing while Session.WorkbookPart is
            // null, so whatever this call prepares has to be in place before a sheet is begun.
            Session.Create();
        }

        /// <summary>
        /// Delegates to Session.Open once the export is done. Any sheet writer should already be
        /// released by CloseWriter, because the writer holds the worksheet part.
        /// </summary>
        internal override void EndWorkbook()
        {
            Session.Open();
        }


        /// <summary>
        /// Writes one header row at currentRowIndex, one cell per column that ends up with a
        /// non-empty title, all with cell format 1 (bold font 1, fill 2, border 1). The column list
        /// is stored first so continuation sheets can repeat it. Any exception is logged and
        /// swallowed, so callers never see a header failure.
        /// </summary>
        internal override void WriteHeader(List<string> columns)
        {
            try
            {
                this.headerColumns = columns;
                // Column letters are worked out up front because cell references are built from
                // letter plus row number.
                int columnCount = columns.Count();
                string[] columnNames = new string[columnCount];
                for (int i = 0; i < columnCount; i++)
                {
                    columnNames[i] = ColumnName(i);
                }

                // RowIndex is taken from currentRowIndex. The row element stays open until every
                // cell in it has been written.
                sheetWriter.WriteStartElement(new Row() { RowIndex = currentRowIndex });
                for (int j = 0; j <= columnCount - 1; j++)
                {
                    // val holds the text that will be shown. It starts as the internal column name
                    // and may be replaced by a configured alternate header.
                    string val = string.Empty; string _jcol = columns[j];

                    val = _jcol;
                    // For this one column name (compared ignoring case), a fixed suffix is
                    // appended. Both the displayed text and the name used for alternate-header
                    // matching below include it.
                    if(_jcol.Equals(StringTable.ReadText217(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        _jcol = _jcol + StringTable.DecodeAt1808Len16();
                        val = _jcol;
                    }
                    string _colTitle = string.Empty;
                    // Alternate headers come from the global task settings and apply to every
                    // header row written, including the repeats on continuation sheets.
                    if (SharePointListExporter.TaskSettings.AlternateHeaders.Count > 0)
                    {
                        foreach (AlternateHeader anHeader in SharePointListExporter.TaskSettings.AlternateHeaders)
                        {
                            // The trim is written back into the shared settings objects, so a
                            // stray space in a configured column name still matches, and later
                            // readers see the trimmed name too.
                            anHeader.ColumnName = anHeader.ColumnName.Trim();
                            // An alternate header configured for ReadText217 also applies when the
                            // current column is DecodeAt1790Len34. This case does not break, so a
                            // later entry that matches the column exactly can still replace val.
                            if (String.Equals(anHeader.ColumnName, StringTable.ReadText217(), StringComparison.InvariantCultureIgnoreCase)
                                && String.Equals(_jcol, StringTable.DecodeAt1790Len34(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                val = anHeader.AlternateName;
                            }
                            // An exact match, ignoring case, against the possibly suffixed column
                            // name wins and ends the search, so when a column appears twice in the
                            // settings the first match is used.
                            if (_jcol.Equals(anHeader.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                val = anHeader.AlternateName;
                                break;
                            }
                        }
                    }

                    // XmlConvert.DecodeName turns XML-escaped sequences back into characters. For
                    // example, "Due_x0020_Date" becomes "Due Date", which matters because list
                    // column names often arrive in this escaped form.
                    _colTitle = System.Xml.XmlConvert.DecodeName(val);
                    // An empty title gives no cell at all, so that position in the header row is
                    // left blank rather than holding an empty string.
                    if (_colTitle != "")
                    {
                        // The cell reference is the column letter plus the current row. For
                        // example, column 0 on row 1 gives "A1", and on a continuation sheet,
                        // where the header is at row 3, it gives "A3". Style 1 is the header cell
                        // format.
                        WriteStringCell(string.Concat(columnNames[j], currentRowIndex.ToString()), _colTitle, sheetWriter, 1);
                    }
                }

                // Closes the row element. Only after this does the index move on, so the next row
                // gets a fresh number.
                sheetWriter.WriteEndElement();
                currentRowIndex++;
            }
            catch (Exception ex)
            {
                // The empty Guid and the fixed message strings identify this method in the log,
                // and only the exception message is recorded.
                DiagnosticLogger.Instance().WriteError(Guid.Empty, StringTable.DecodeAt33188Len66(), StringTable.DecodeAt1164Len52(), ex.Message);
            }
        }

        /// <summary>
        /// Appends one sheet row for each entry in rows whose value is not null, in the
        /// dictionary's enumeration order. The outer key is not used, and each inner dictionary
        /// maps column names to cell text. Every value in columns becomes a cell, written as a link
        /// formula, a numeric cell or a string cell. Failures are caught at three levels (cell,
        /// row, batch), so one bad value costs only that cell, and the rest of the row is still
        /// written.
        /// </summary>
        internal override void WriteRows(Dictionary<string, Dictionary<string, string>> rows, List<string> columns)
        {


            try
            {
                // Checked before the batch and again before each row, so no row is written past
                // the sheet row limit.
                if (currentRowIndex > MaxRowsPerSheet)
                {
                    // StartNewSheet checks the limit again itself, so this call changes nothing
                    // while the index is within range.
                    StartNewSheet();
                }

                // Letters are derived once per batch and reused by every row, since column
                // positions are the same for all rows.
                int _colCount = columns.Count();
                string[] _colName = new string[_colCount];
                for (int j = 0; j < _colCount; j++)
                {
                    _colName[j] = ColumnName(j);
                }
                foreach (KeyValuePair<string, Dictionary<string, string>> _item in rows)
                {
                    try
                    {
                        // A null row is skipped without using a row number, so the sheet has no
                        // gap for it.
                        if (_item.Value != null)
                        {
                            // Called for every row. It returns at once unless currentRowIndex has
                            // passed the limit. For example, after row 1048576 is written the
                            // index is 1048577, so the next row starts a continuation sheet and is
                            // written at row 4, below the repeated header at row 3.
                            StartNewSheet();
                            sheetWriter.WriteStartElement(new Row() { RowIndex = currentRowIndex });
                            Dictionary<string, string> _item1 = _item.Value;
                            // Cells follow the order of columns, not the order of keys in the row
                            // dictionary, so every row lines up with the header.
                            for (int j = 0; j <= _colCount - 1; j++)
                            {
                                try
                                {
                                    string _jcol = columns[j];
                                    string val = "";
                                    // A missing key makes TryGetValue set val to null, and the
                                    // null check below turns that into an empty cell.
                                    _item1.TryGetValue(_jcol, out val);
                                    // The same XML unescaping as the header, so "_x0020_"
                                    // sequences in the data become spaces. A null value stays null
                                    // here.
                                    val = System.Xml.XmlConvert.DecodeName(val);
                                    if (val == null)
                                    {
                                        val = string.Empty;
                                    }

                                    // Three fixed column names are written as link formulas.
                                    // Everything else goes through the type check below.
                                    if (_jcol == StringTable.FirstLinkColumn() || _jcol == StringTable.SecondLinkColumn() || _jcol == StringTable.ReadText358())
                                    {
                                        // The encoded value is used both as the cell's stored
                                        // value and to fill both placeholders of the formula
                                        // format string. For that reason the raw value is never
                                        // written directly for these columns.
                                        string _linkvalue = Converters.LinkEncoder.Encode(val);
                                        // Style 0 is the default cell format (font 0, fill 0,
                                        // border 0). The CellReference follows the same
                                        // letter-plus-row pattern as the other cells.
                                        Cell linkCell = new Cell() { CellValue = new CellValue(_linkvalue), CellReference = string.Concat(_colName[j], currentRowIndex.ToString()), DataType = CellValues.String, StyleIndex = 0U };
                                        linkCell.CellFormula = new CellFormula(string.Format(StringTable.DecodeAt30884Len36(), _linkvalue, _linkvalue));
                                        WriteCellElement(linkCell);
                                    }
                                    else
                                    {
                                        // ColumnTypes maps the column to a type description. If no
                                        // entry is found, ?. gives null, which matches neither
                                        // type name, and the value is written as text.
                                        string _colDataType = ColumnTypes.Find(_jcol)?.GetTypeName();
                                        if (_colDataType == StringTable.ReadText419() || _colDataType == StringTable.ReadText420())
                                        {
                                            // For the two type names matched above, the text is
                                            // written unchanged as a numeric cell with style 0. No
                                            // parsing or conversion happens on the way.
                                            WriteDateCell(string.Concat(_colName[j], currentRowIndex.ToString()), val, sheetWriter, 0);
                                        }
                                        else
                                        {
                                            WriteStringCell(string.Concat(_colName[j], currentRowIndex.ToString()), val, sheetWriter, 0);
                                        }


                                    }


                                }
                                catch (Exception ex)
                                {
                                    // A failure in one cell is logged with a new Guid and the loop
                                    // moves on to the next column, so that cell is missing from
                                    // the row while the others are still written.
                                    DiagnosticLogger.Instance().WriteError(Guid.NewGuid(), StringTable.DecodeAt33188Len66(), StringTable.DecodeAt34748Len46(), StringTable.DecodeAt30262Len34(), ex.Message);
                                }

                            }
                            // The index is raised before the row is closed. This order is
                            // harmless, because the row number was already written into the start
                            // element.
                            currentRowIndex++;
                            sheetWriter.WriteEndElement();
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failure outside the cell loop is logged with its stack trace, and the
                        // loop goes on with the next row entry.
                        DiagnosticLogger.Instance().WriteError(Guid.NewGuid(), StringTable.DecodeAt33188Len66(), StringTable.DecodeAt34748Len46(), StringTable.DecodeAt3860Len32(), ex.Message, ex.StackTrace);
                    }
                }

            }
            catch (Exception ex)
            {
                // Catches anything raised before or between rows, such as a failed column lookup,
                // and logs it with the empty Guid.
                DiagnosticLogger.Instance().WriteError(Guid.Empty, StringTable.DecodeAt33188Len66(), StringTable.DecodeAt34748Len46(), ex.Message);
            }
        }

        /// <summary>
        /// Writes a ready-built cell through the current sheet writer. A write error is logged and
        /// not rethrown, so WriteRows continues with the next column.
        /// </summary>
        private void WriteCellElement(Cell cell)
        {
            try
            {
                sheetWriter.WriteElement(cell);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.Instance().WriteError(Guid.NewGuid(), StringTable.DecodeAt29526Len28(), StringTable.DecodeAt12740Len38(), ex.Message);
            }
        }

        /// <summary>
        /// To create a new sheet 
        /// </summary>
        public void StartNewSheet()
        {
            // When the current index has passed the per-sheet limit, finishes the current sheet
            // and opens a continuation sheet with the same column settings and the same header. In
            // every other case it does nothing. The whole body is guarded, so a failure while
            // switching sheets is only logged.
            try
            {
                if (currentRowIndex > MaxRowsPerSheet)
                {
                    // Raised first so the new sheet's name suffix starts at 1 for the first
                    // continuation sheet.
                    sheetSequence++;
                    // Ends the open SheetData element before the writer is closed. After Close the
                    // old worksheet part gets no more data.
                    sheetWriter.WriteEndElement();
                    sheetWriter.Close();
                    // Sheet ids must not repeat within a workbook, so the shared counter is
                    // advanced before it is used for the new sheet.
                    Session.NextSheetId++;
                    WorksheetPart newWorksheetPart = Session.WorkbookPart.AddNewPart<WorksheetPart>();
                    Sheets _sheets = Session.WorkbookPart.Workbook.GetFirstChild<Sheets>();
                    // The Id is the relationship id of the new part, which links the sheet entry
                    // to its content. The name is the formatted current time followed by the
                    // sequence number, for example suffix 2 on the second continuation sheet, so
                    // continuation sheets made within the same formatted time still get different
                    // names.
                    Sheet newSheetData = new Sheet() { Id = Session.WorkbookPart.GetIdOfPart(newWorksheetPart), SheetId = (UInt32Value)Session.NextSheetId, Name = DateTime.Now.ToString(StringTable.DecodeAt28198Len38()) + sheetSequence };
                    _sheets.Append(newSheetData);
                    // A new writer is needed because each OpenXmlWriter is bound to one part. From
                    // here on, all writes go to the new sheet.
                    sheetWriter = DocumentFormat.OpenXml.OpenXmlWriter.Create(newWorksheetPart);
                    sheetWriter.WriteStartElement(new Worksheet());
                    // These four attributes match the ones BeginSheet writes, so a continuation
                    // sheet gets the same column settings as the first sheet.
                    sheetWriter.WriteStartElement(new Columns());

                    List<OpenXmlAttribute> columnAttributes = new List<OpenXmlAttribute>();
                    columnAttributes.Add(new OpenXmlAttribute(StringTable.DecodeAt6740Len6(), null, StringTable.ColumnBoundary()));
                    columnAttributes.Add(new OpenXmlAttribute(StringTable.DecodeAt19242Len6(), null, StringTable.DecodeAt3570Len2()));
                    columnAttributes.Add(new OpenXmlAttribute(StringTable.DecodeAt27302Len10(), null, StringTable.DecodeAt10464Len4()));
                    columnAttributes.Add(new OpenXmlAttribute(StringTable.DecodeAt10422Len14(), null, StringTable.ColumnBoundary()));

                    // The Column start and end calls write one empty column element carrying the
                    // attributes. The following end call closes Columns, so the SheetData element
                    // comes after it, as the worksheet schema requires.
                    sheetWriter.WriteStartElement(new Column(), columnAttributes);
                    sheetWriter.WriteEndElement();
                    sheetWriter.WriteEndElement();
                    sheetWriter.WriteStartElement(new SheetData());
                    // Rows 1 and 2 of a continuation sheet are left empty. WriteHeader writes the
                    // header at row 3 and moves the index to 4, where data resumes.
                    currentRowIndex = 3;
                    DataStartRow = currentRowIndex;
                    // Uses the column list saved by the first WriteHeader call. The repeated
                    // header therefore also gets the alternate names and the header style.
                    WriteHeader(this.headerColumns);
                }

            }
            catch (Exception ex)
            {
                DiagnosticLogger.Instance().WriteError(Guid.Empty, StringTable.DecodeAt33188Len66(), StringTable.DecodeAt18524Len42(), ex.Message);
            }
        }

        /// <summary>
        /// Method to convert a column number into the equivalent alphabet column header
        /// </summary>
        /// <param name="colNumber"></param>
        /// <returns></returns>
        internal string ColumnName(int colNumber)
        {
            // Stays empty if the body throws, so on failure the caller gets an empty string rather
            // than an exception.
            string _colValue = "";
            try
            {
                // Columns are numbered from zero, so 0 gives 'A' (character 65) and 25 gives 'Z'.
                if (colNumber < 26)
                {
                    return ((char)(65 + colNumber)).ToString();
                }
                // For 26 and up, the first character comes from the quotient and the second from
                // the remainder. For example, 27 gives 65 + 1 - 1 = 'A' and 65 + 1 = 'B', and 701
                // gives 'Z' and 'Z'. The two characters are then placed into the format string.
                char postValue = (char)(65 + colNumber / 26 - 1);
                char preValue = (char)(65 + colNumber % 26);
                _colValue = String.Format(StringTable.DecodeAt9218Len12(), postValue, preValue);
                return _colValue;
            }
            catch (Exception ex)
            {
                DiagnosticLogger.Instance().WriteError(Guid.NewGuid(), StringTable.DecodeAt33188Len66(), StringTable.DecodeAt538Len36(), ex.Message);
            }
            return _colValue;
        }

        /// <summary>
        /// To create new worksheet
        /// </summary>
        internal override void BeginSheet()
        {
            try
            {
                // Without a WorkbookPart nothing is created, sheetWriter keeps its previous value,
                // and no error is reported.
                if (Session.WorkbookPart != null)
                {
                    WorksheetPart newWorksheetPart = Session.WorkbookPart.AddNewPart<WorksheetPart>();
                    DocumentFormat.OpenXml.Spreadsheet.Sheets _sheets = null;
                    // When the workbook already has a sheet list, the next sheet id is based on
                    // the number of existing sheets. When it does not, an empty list is appended
                    // and the counter is left as it was.
                    if (Session.WorkbookPart.Workbook.Sheets != null)
                    {
                        _sheets = Session.WorkbookPart.Workbook.GetFirstChild<DocumentFormat.OpenXml.Spreadsheet.Sheets>();
                        if (_sheets != null)
                        {
                            // The count plus one, then raised once more below. For example, two
                            // existing sheets give 3 and then 4.
                            Session.NextSheetId = (uint)_sheets.Count() + 1;
                        }
                        Session.NextSheetId++;
                    }
                    else
                    {
                        // AppendChild returns the list it added, so _sheets is never null when the
                        // new sheet entry is appended below.
                        _sheets = Session.WorkbookPart.Workbook.AppendChild(new Sheets());
                    }
                    // Rows start at 1 on a new sheet, whether or not the sheet list existed.
                    currentRowIndex = 1;


                    // The stylesheet is attached only if the workbook has none yet, so every sheet
                    // in the workbook shares one set of cell formats. That is why the fill colour
                    // names must be set before the first sheet.
                    if (Session.WorkbookPart.WorkbookStylesPart == null || Session.WorkbookPart.WorkbookStylesPart.Stylesheet == null)
                    {
                        var tableStyles = Session.WorkbookPart.AddNewPart<WorkbookStylesPart>();
                        // Generate content of table styles part.
                        tableStyles.Stylesheet = BuildStylesheet();

                        // Save table styles part.
                        tableStyles.Stylesheet.Save();
                    }
                    // The first sheet's name is the formatted current time with no sequence
                    // suffix. Continuation sheets add the sequence number to the same pattern.
                    Sheet newSheetData = new Sheet() { Id = Session.WorkbookPart.GetIdOfPart(newWorksheetPart), SheetId = (UInt32Value)Session.NextSheetId, Name = DateTime.Now.ToString(StringTable.DecodeAt28198Len38()) };
                    _sheets.Append(newSheetData);
                    // From here on, WriteHeader and WriteRows write into this part. The Worksheet
                    // and SheetData elements stay open until the writer is closed.
                    sheetWriter = DocumentFormat.OpenXml.OpenXmlWriter.Create(newWorksheetPart);
                    sheetWriter.WriteStartElement(new Worksheet());
                    sheetWriter.WriteStartElement(new Columns());

                    // The first and fourth attributes take the same ColumnBoundary value.
                    // StartNewSheet builds an identical list, so changes here should be made there
                    // as well.
                    List<OpenXmlAttribute> columnAttributes = new List<OpenXmlAttribute>();
                    columnAttributes.Add(new OpenXmlAttribute(StringTable.DecodeAt6740Len6(), null, StringTable.ColumnBoundary()));
                    columnAttributes.Add(new OpenXmlAttribute(StringTable.DecodeAt19242Len6(), null, StringTable.DecodeAt3570Len2()));
                    columnAttributes.Add(new OpenXmlAttribute(StringTable.DecodeAt27302Len10(), null, StringTable.DecodeAt10464Len4()));
                    columnAttributes.Add(new OpenXmlAttribute(StringTable.DecodeAt10422Len14(), null, StringTable.ColumnBoundary()));

                    sheetWriter.WriteStartElement(new Column(), columnAttributes);
                    sheetWriter.WriteEndElement();
                    sheetWriter.WriteEndElement();
                    // SheetData is left open, so header and data rows can be streamed into it one
                    // element at a time.
                    sheetWriter.WriteStartElement(new SheetData());
                }

            }
            catch (Exception ex)
            {
                DiagnosticLogger.Instance().WriteError(Guid.Empty, StringTable.DecodeAt33188Len66(), StringTable.DecodeAt24734Len58(), ex.Message);
            }
        }

        /// <summary>
        /// To close the sheet writer after writing data into excel
        /// </summary>
        internal override void CloseWriter()
        {
            // A no-op when no sheet was ever begun. It only closes and disposes the writer, and
            // does not end any elements still open.
            if (sheetWriter != null)
            {
                sheetWriter.Close();
                sheetWriter.Dispose();
            }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Writes one string-typed cell with the text stored directly in CellValue, not in a shared
        /// string table. The style index selects an entry in the cellXfs list built by
        /// BuildStylesheet: WriteHeader passes 1 and WriteRows passes 0. A failure is logged
        /// together with the text that failed.
        /// </summary>
        private void WriteStringCell(string cellReference, string cellText, OpenXmlWriter cellWriter, int _style)
        {
            try
            {
                OpenXmlWriter _writer = cellWriter;
                Cell cell = new Cell() { CellValue = new CellValue(cellText), CellReference = cellReference, DataType = CellValues.String, StyleIndex = (uint)_style };
                _writer.WriteElement(cell);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.Instance().WriteError(Guid.NewGuid(), StringTable.DecodeAt29526Len28(), StringTable.DecodeAt15864Len28(), cellText, ex.Message);
            }
        }

        /// <summary>
        /// Marks the cell as a number and stores the text as given. The cell therefore holds
        /// whatever numeric text it receives, and style 0 applies no number format.
        /// </summary>
        private void WriteDateCell(string cellReference, string cellText, OpenXmlWriter cellWriter, int _style)
        {
            try
            {
                OpenXmlWriter _writer = cellWriter;
                Cell cell = new Cell() { CellValue = new CellValue(cellText), CellReference = cellReference, DataType = CellValues.Number, StyleIndex = (uint)_style };
                _writer.WriteElement(cell);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.Instance().WriteError(Guid.NewGuid(), StringTable.DecodeAt29526Len28(), StringTable.DecodeAt22620Len34(), ex.Message);
            }
        }

        /// <summary>
        /// Builds the workbook stylesheet with fonts, fills, borders and cell formats
        /// </summary>
        /// <returns></returns>
        internal Stylesheet BuildStylesheet()
        {

            // Builds the whole styles part in memory. Every CellFormat refers to fonts, fills and
            // borders by their position in their lists, so the order of the Append calls below
            // defines the ids, and changing that order changes how every styled cell looks.
            Stylesheet stylesheet1 = new Stylesheet() { MCAttributes = new MarkupCompatibilityAttributes() { Ignorable = StringTable.DecodeAt6404Len10() } };
            stylesheet1.AddNamespaceDeclaration(StringTable.DecodeAt21734Len4(), StringTable.DecodeAt21412Len118());
            // The prefix declared here must match the Ignorable value set above.
            // Markup-compatibility processing needs the ignorable prefix to be declared on the
            // element.
            stylesheet1.AddNamespaceDeclaration(StringTable.DecodeAt6404Len10(), StringTable.DecodeAt11744Len118());

            // Font 0 is the workbook default: 11 point, theme colour 1, minor font scheme. The
            // named fonts below become ids 1 to 8, in the order they are appended.
            Fonts fonts1 = new Fonts() { Count = (UInt32Value)1U, KnownFonts = true };


            DocumentFormat.OpenXml.Spreadsheet.Font font1 = new DocumentFormat.OpenXml.Spreadsheet.Font();
            FontSize fontSize1 = new FontSize() { Val = 11D };
            Color color1 = new Color() { Theme = (UInt32Value)1U };
            FontName fontName1 = new FontName() { Val = StringTable.DecodeAt17986Len14() };
            FontFamilyNumbering fontFamilyNumbering1 = new FontFamilyNumbering() { Val = 2 };
            FontScheme fontScheme1 = new FontScheme() { Val = FontSchemeValues.Minor };

            // Font id 1, a bold theme-coloured font. Cell format 1, the header style, uses it.
            var boldFontHeader = new Font(new OpenXmlElement[]
            {
        new Bold(),
        new DocumentFormat.OpenXml.Spreadsheet.Color() { Theme = 1U},
        new FontName() { Val = StringTable.DecodeAt17986Len14()},
        new FontFamilyNumbering(){Val=2 }
     });

            // Font id 2, bold and underlined with a fixed RGB colour. Cell formats 3, 7 and 12 use
            // it.
            var boldFontColored = new Font(new OpenXmlElement[]
            {
        new Bold(),
        new Underline(),
        new DocumentFormat.OpenXml.Spreadsheet.Color() { Rgb = StringTable.DecodeAt17730Len12()},
        new FontName() { Val = StringTable.DecodeAt17986Len14()},
        new FontFamilyNumbering(){Val=2 }

     });

            var boldFontAccent = new Font(new OpenXmlElement[]
            {
        new Bold(),
        new DocumentFormat.OpenXml.Spreadsheet.Color() { Rgb = StringTable.DecodeAt17576Len16()},
        new FontName() { Val = StringTable.DecodeAt17986Len14()},
        new FontFamilyNumbering(){Val=2 }

     });

            // Font id 4, bold at 16 point. Font id 5, the 20 point font below, is appended but no
            // cell format here refers to it.
            var titleFont = new Font(new OpenXmlElement[]
{
        new Bold(),
        new FontName() { Val =  StringTable.DecodeAt17986Len14()},
        new FontFamilyNumbering(){Val=2 },
        new FontSize{Val=16D }

     });

            var largeFont = new Font(new OpenXmlElement[]
            {
        new FontName() { Val =  StringTable.DecodeAt17986Len14()},
        new FontFamilyNumbering(){Val=2 },
        new FontSize{Val=20D }

     });

            var mediumFont = new Font(new OpenXmlElement[]
{
        new FontName() { Val =  StringTable.DecodeAt17986Len14()},
        new FontFamilyNumbering(){Val=2 },
        new FontSize{Val=15D }

     });

            // Font ids 7 and 8 are bold with fixed RGB colours, used by cell formats 9 and 13
            // respectively.
            var boldFontHighlight = new Font(new OpenXmlElement[]
             {
                 new Bold(),
                 new DocumentFormat.OpenXml.Spreadsheet.Color() { Rgb = StringTable.DecodeAt17180Len12()},
                 new FontName() { Val = StringTable.DecodeAt17986Len14()},
                 new FontFamilyNumbering(){Val=2 }

              });

            var boldFontLight = new Font(new OpenXmlElement[]
             {
                 new Bold(),
                 new DocumentFormat.OpenXml.Spreadsheet.Color() { Rgb = StringTable.DecodeAt16828Len12()},
                 new FontName() { Val = StringTable.DecodeAt17986Len14()},
                 new FontFamilyNumbering(){Val=2 }

              });


            font1.Append(fontSize1);
            font1.Append(color1);
            font1.Append(fontName1);
            font1.Append(fontFamilyNumbering1);
            font1.Append(fontScheme1);

            // The append order fixes the ids: 0 default, 1 header, 2 coloured underline, 3 accent,
            // 4 title, 5 large, 6 medium, 7 highlight, 8 light.
            fonts1.Append(font1);
            fonts1.Append(boldFontHeader);
            fonts1.Append(boldFontColored);
            fonts1.Append(boldFontAccent);
            fonts1.Append(titleFont);
            fonts1.Append(largeFont);
            fonts1.Append(mediumFont);
            fonts1.Append(boldFontHighlight);
            fonts1.Append(boldFontLight);

            Fills fills6 = new Fills() { Count = (UInt32Value)5U };

            // Fills 0 (none) and 1 (gray125) come first, because Excel expects the first two fills
            // to be these reserved patterns. The custom fills therefore start at id 2.
            Fill fill0 = new Fill();
            PatternFill pattern0 = new PatternFill() { PatternType = PatternValues.None };
            fill0.Append(pattern0);

            Fill fill1 = new Fill();
            PatternFill pattern1 = new PatternFill() { PatternType = PatternValues.Gray125 };
            fill1.Append(pattern1);

            //Applying fill color to header
            Fill fill2 = new Fill();
            // Fill id 2 is the solid header fill used by cell format 1. Its colour depends on
            // headerFillColorName.
            PatternFill pattern2 = new PatternFill() { PatternType = PatternValues.Solid };
            ForegroundColor headerForeground = new ForegroundColor();
            // A null name gives the default RGB value, and a name that matches none of the entries
            // gives a different fallback colour. Each match is an exact, case-sensitive string
            // comparison.
            if (headerFillColorName == null)
            {
                headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt26792Len16() };
            }
            else
            {
                if (headerFillColorName == StringTable.DecodeAt16710Len20())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt16470Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt16196Len8())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt7320Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt15686Len18())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt15288Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt14982Len16())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt14442Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt32140Len10())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt31808Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt13312Len24())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt12842Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt12488Len28())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt20644Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt2938Len20())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt11096Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt10752Len14())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt10490Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt10310Len22())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt18886Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt9356Len16())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt9084Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt8834Len24())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt8522Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt8240Len10())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt34732Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt7664Len40())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt33452Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt6820Len22())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt6464Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt32210Len10())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt5900Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt5536Len18())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt30950Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt30638Len10())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt4564Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt30092Len18())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt3794Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt3184Len18())
                {
                    // In this entry the name string and the colour string come from the same table
                    // entry, unlike the other branches.
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt3184Len18() };
                }
                else if (headerFillColorName == StringTable.DecodeAt1376Len16())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt2308Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt2000Len20())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt27950Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt1376Len26())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt702Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt470Len18())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt116Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt36094Len18())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt16812Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt34862Len18())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt24882Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt24506Len12())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt24260Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt33468Len22())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt14956Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt32608Len16())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt13834Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt31846Len10())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt31664Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt14318Len8())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt30934Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt20926Len18())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt30296Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt20350Len12())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt29604Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt10766Len20())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt28880Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt26904Len18())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt28182Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt18774Len20())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt27562Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt18056Len20())
                {
                    // This name maps to the same RGB value that a null name produces.
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt26792Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt26286Len18())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt5756Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt16300Len14())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt7226Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt16290Len24())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt24560Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt24276Len28())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt23356Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt14312Len14())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt22654Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt13586Len18())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt13160Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt21400Len12())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt21244Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt20952Len20())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt18660Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt20386Len28())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt17714Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt19576Len6())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt19790Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt19564Len18())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt17576Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt19198Len12())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt36010Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt18738Len22())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt18358Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt3194Len8())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt8224Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt17592Len18())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt7590Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt7336Len26())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt16524Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt16266Len10())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt15986Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt7352Len10())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt15500Len16() };
                }
                else if (headerFillColorName == StringTable.DecodeAt15134Len10())
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt5116Len16() };
                }
                else
                {
                    headerForeground = new ForegroundColor { Rgb = StringTable.DecodeAt4790Len16() };
                }


            }


            // Background colour index 64 is the system foreground colour. For a solid fill only
            // the foreground colour is shown.
            BackgroundColor backgroundColor1 = new BackgroundColor() { Indexed = (UInt32Value)64U };

            pattern2.Append(headerForeground);
            pattern2.Append(backgroundColor1);
            fill2.Append(pattern2);

            Fill fill3 = new Fill();
            PatternFill pattern3 = new PatternFill() { PatternType = PatternValues.Solid };
            // Fill id 3 uses the same name-to-colour list as the header fill, driven by
            // accentFillColorName. A colour added to one list has to be added to the other to
            // behave the same way.
            ForegroundColor accentForeground = new ForegroundColor();
            if (accentFillColorName == null)
            {
                accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt26792Len16() };
            }
            else
            {
                if (accentFillColorName == StringTable.DecodeAt16710Len20())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt16470Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt16196Len8())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt7320Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt15686Len18())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt15288Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt14982Len16())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt14442Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt32140Len10())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt31808Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt13312Len24())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt12842Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt12488Len28())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt20644Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt2938Len20())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt11096Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt10752Len14())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt10490Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt10310Len22())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt18886Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt9356Len16())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt9084Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt8834Len24())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt8522Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt8240Len10())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt34732Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt7664Len40())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt33452Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt6820Len22())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt6464Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt32210Len10())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt5900Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt5536Len18())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt30950Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt30638Len10())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt4564Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt30092Len18())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt3794Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt3184Len18())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt3184Len18() };
                }
                else if (accentFillColorName == StringTable.DecodeAt1376Len16())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt2308Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt2000Len20())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt27950Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt1376Len26())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt702Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt470Len18())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt116Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt36094Len18())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt16812Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt34862Len18())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt24882Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt24506Len12())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt24260Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt33468Len22())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt14956Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt32608Len16())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt13834Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt31846Len10())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt31664Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt14318Len8())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt30934Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt20926Len18())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt30296Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt20350Len12())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt29604Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt10766Len20())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt28880Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt26904Len18())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt28182Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt18774Len20())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt27562Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt18056Len20())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt26792Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt26286Len18())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt5756Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt16300Len14())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt7226Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt16290Len24())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt24560Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt24276Len28())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt23356Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt14312Len14())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt22654Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt13586Len18())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt13160Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt21400Len12())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt21244Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt20952Len20())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt18660Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt20386Len28())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt17714Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt19576Len6())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt19790Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt19564Len18())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt17576Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt19198Len12())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt36010Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt18738Len22())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt18358Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt3194Len8())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt8224Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt17592Len18())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt7590Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt7336Len26())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt16524Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt16266Len10())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt15986Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt7352Len10())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt15500Len16() };
                }
                else if (accentFillColorName == StringTable.DecodeAt15134Len10())
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt5116Len16() };
                }
                else
                {
                    accentForeground = new ForegroundColor { Rgb = StringTable.DecodeAt4790Len16() };
                }


            }

            // Unlike the header fill, the background here is an explicit RGB value, and the same
            // value is one of the foreground choices in the list above.
            BackgroundColor accentBackground = new BackgroundColor() { Rgb = StringTable.DecodeAt36010Len16() };

            pattern3.Append(accentForeground);
            pattern3.Append(accentBackground);
            fill3.Append(pattern3);

            //applying fill to each column
            Fill fill4 = new Fill();
            PatternFill pattern4 = new PatternFill() { PatternType = PatternValues.Solid };
            // Fill id 4 is a solid fill with a fixed colour, and no cell format built here refers
            // to it.
            ForegroundColor columnForeground = new ForegroundColor { Rgb = StringTable.DecodeAt13604Len16() };
            BackgroundColor columnBackground = new BackgroundColor() { Indexed = (UInt32Value)64U };

            pattern4.Append(columnForeground);
            pattern4.Append(columnBackground);
            fill4.Append(pattern4);

            //adding fills
            fills6.Append(fill0);
            // The append order gives the ids: 0 none, 1 gray125, 2 header, 3 accent, 4 column.
            fills6.Append(fill1);
            fills6.Append(fill2);
            fills6.Append(fill3);
            fills6.Append(fill4);

            Borders borders1 = new Borders() { Count = (UInt32Value)1U };

            // Border id 1, thin on all four sides, used by the header format. Border 0, appended
            // first, is also thin on four sides and adds an empty diagonal.
            Border allSidesBorder = new Border(new OpenXmlElement[]
            {
        new LeftBorder{ Style =BorderStyleValues.Thin},
        new RightBorder{Style=BorderStyleValues.Thin},
        new TopBorder{Style=BorderStyleValues.Thin},
        new BottomBorder{Style=BorderStyleValues.Thin}
            });

            Border border1 = new Border();
            LeftBorder leftBorder1 = new LeftBorder() { Style = BorderStyleValues.Thin };
            RightBorder rightBorder1 = new RightBorder() { Style = BorderStyleValues.Thin };
            TopBorder topBorder1 = new TopBorder() { Style = BorderStyleValues.Thin };
            BottomBorder bottomBorder1 = new BottomBorder() { Style = BorderStyleValues.Thin };
            DiagonalBorder diagonalBorder1 = new DiagonalBorder();

            // Border id 2 is a thick left and thin right border, and id 4 adds a thin bottom to
            // it. Ids 3 and 5 are thin right, and thin right plus bottom.
            var leftRightBorder = new Border(new OpenXmlElement[]
            {
        new LeftBorder{Style=BorderStyleValues.Thick},
        new RightBorder{Style=BorderStyleValues.Thin},
            });

            var rightBorder = new Border(new OpenXmlElement[]
            {
        new RightBorder{Style=BorderStyleValues.Thin}
            });

            var leftRightBottomBorder = new Border(new OpenXmlElement[]
            {
        new LeftBorder{Style=BorderStyleValues.Thick},
        new RightBorder{Style=BorderStyleValues.Thin},
        new BottomBorder{Style=BorderStyleValues.Thin}
            });

            var rightBottomBorder = new Border(new OpenXmlElement[]
            {
        new RightBorder{Style=BorderStyleValues.Thin},
        new BottomBorder{Style=BorderStyleValues.Thin}
            });

            border1.Append(leftBorder1);
            border1.Append(rightBorder1);
            border1.Append(topBorder1);
            border1.Append(bottomBorder1);
            border1.Append(diagonalBorder1);

            // The append order gives the ids: 0 and 1 thin all round, 2 thick left, 3 thin right,
            // 4 thick left with bottom, 5 right and bottom.
            borders1.Append(border1);
            borders1.Append(allSidesBorder);
            borders1.Append(leftRightBorder);
            borders1.Append(rightBorder);
            borders1.Append(leftRightBottomBorder);
            borders1.Append(rightBottomBorder);

            // One base cell style format. Every CellFormat below inherits from it through FormatId
            // 0.
            CellStyleFormats cellStyleFormats1 = new CellStyleFormats() { Count = (UInt32Value)1U };
            CellFormat cellFormat1 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)0U, FillId = (UInt32Value)0U, BorderId = (UInt32Value)0U };
            cellStyleFormats1.Append(cellFormat1);

            CellFormats cellFormats1 = new CellFormats() { Count = (UInt32Value)4U };
            // Cell format 0, the style the data cells use. It points at border 0, the thin
            // four-sided border, with the default font and no fill.
            CellFormat cellFormat2 = new CellFormat() { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)0U, FillId = (UInt32Value)0U, BorderId = (UInt32Value)0U, FormatId = (UInt32Value)0U };

            // Cell format 1, the style WriteHeader passes. It combines bold font 1, the header
            // fill 2 and the thin border 1, with ApplyFill and ApplyBorder set.
            CellFormat headerCellFormat = new CellFormat()
            { NumberFormatId = (UInt32Value)0U, FontId = (UInt32Value)1U, FillId = (UInt32Value)2U, BorderId = (UInt32Value)1U,
                FormatId = (UInt32Value)0U,
                ApplyFill = true, ApplyBorder = true };

            CellFormat accentFillFormat = new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FontId = (UInt32Value)0U,
                FillId = (UInt32Value)3U,
                BorderId = (UInt32Value)0U,
                FormatId = (UInt32Value)0U,
                ApplyFill = true
            };

            // Several formats here set ApplyFill without a FillId, so those cells use the default
            // fill 0.
            CellFormat accentFontFormat = new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FontId = (UInt32Value)2U,
                BorderId = (UInt32Value)0U,
                FormatId = (UInt32Value)0U,
                ApplyFill = true
            };

            CellFormat font3Format = new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FontId = (UInt32Value)3U,
                BorderId = (UInt32Value)0U,
                FormatId = (UInt32Value)0U,
                ApplyFill = true
            };

            CellFormat font4Format = new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FontId = (UInt32Value)4U,
                BorderId = (UInt32Value)0U,
                FormatId = (UInt32Value)0U,
                ApplyFill = true
            };

            CellFormat font6Format = new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FontId = (UInt32Value)6U,
                BorderId = (UInt32Value)0U,
                FormatId = (UInt32Value)0U,
                ApplyFill = true
            };

            CellFormat accentFontBorderFormat = new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FontId = (UInt32Value)2U,
                BorderId = (UInt32Value)5U,
                FormatId = (UInt32Value)0U,
                ApplyFill = true
            };

            CellFormat accentFillBorderFormat = new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FontId = (UInt32Value)0U,
                FillId = (UInt32Value)3U,
                BorderId = (UInt32Value)2U,
                FormatId = (UInt32Value)0U,
                ApplyFill = true
            };

            CellFormat font7Format = new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FontId = (UInt32Value)7U,
                FillId = (UInt32Value)0U,
                BorderId = (UInt32Value)0U,
                FormatId = (UInt32Value)0U,
                ApplyFill = true
            };

            CellFormat rightBottomBorderFormat = new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FontId = (UInt32Value)0U,
                BorderId = (UInt32Value)5U,
                FormatId = (UInt32Value)0U,
                ApplyFill = true
            };

            CellFormat accentFillBottomBorderFormat = new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FontId = (UInt32Value)0U,
                FillId = (UInt32Value)3U,
                BorderId = (UInt32Value)4U,
                FormatId = (UInt32Value)0U,
                ApplyFill = true
            };

            CellFormat cellFormat3 = new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FontId = (UInt32Value)2U,
                FillId = (UInt32Value)0U,
                BorderId = (UInt32Value)3U,
                FormatId = (UInt32Value)0U,
                ApplyFill = true
            };

            CellFormat font8Format = new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FontId = (UInt32Value)8U,
                FillId = (UInt32Value)0U,
                BorderId = (UInt32Value)0U,
                FormatId = (UInt32Value)0U,
                ApplyFont = true
            };

            // The append order gives the ids that cells pass as StyleIndex: 0 default, 1 header, 2
            // accent fill, 3 coloured font, 4 font 3, 5 font 4, 6 font 6, 7 coloured font with
            // border 5, 8 accent fill with border 2, 9 font 7, 10 border 5, 11 accent fill with
            // border 4, 12 coloured font with border 3, 13 font 8.
            cellFormats1.Append(cellFormat2);
            cellFormats1.Append(headerCellFormat);
            cellFormats1.Append(accentFillFormat);
            cellFormats1.Append(accentFontFormat);
            cellFormats1.Append(font3Format);
            cellFormats1.Append(font4Format);
            cellFormats1.Append(font6Format);
            cellFormats1.Append(accentFontBorderFormat);
            cellFormats1.Append(accentFillBorderFormat);
            cellFormats1.Append(font7Format);
            cellFormats1.Append(rightBottomBorderFormat);
            cellFormats1.Append(accentFillBottomBorderFormat);
            cellFormats1.Append(cellFormat3);
            cellFormats1.Append(font8Format);


            CellStyles cellStyles1 = new CellStyles() { Count = (UInt32Value)1U };
            // The single named cell style is tied to base format 0 as built-in style 0, the
            // standard normal style.
            CellStyle cellStyle1 = new CellStyle() { Name = StringTable.DecodeAt13254Len12(), FormatId = (UInt32Value)0U, BuiltinId = (UInt32Value)0U };
            cellStyles1.Append(cellStyle1);
            DifferentialFormats differentialFormats1 = new DifferentialFormats() { Count = (UInt32Value)0U };
            // No table styles are defined, and the default table and pivot style names come from
            // the string table.
            TableStyles tableStyles1 = new TableStyles() { Count = (UInt32Value)0U, DefaultTableStyle = StringTable.DecodeAt12928Len34(), DefaultPivotStyle = StringTable.DecodeAt12252Len34() };
            StylesheetExtensionList stylesheetExtensionList1 = new StylesheetExtensionList();
            StylesheetExtension stylesheetExtension1 = new StylesheetExtension() { Uri = StringTable.DecodeAt11668Len76() };

            stylesheetExtensionList1.Append(stylesheetExtension1);
            // The children are appended in the order the SpreadsheetML schema requires: fonts,
            // fills, borders, cellStyleXfs, cellXfs, cellStyles, dxfs, tableStyles, extLst.
            // Reordering them produces a styles part that Excel may reject.
            stylesheet1.Append(fonts1);
            stylesheet1.Append(fills6);
            stylesheet1.Append(borders1);
            stylesheet1.Append(cellStyleFormats1);
            stylesheet1.Append(cellFormats1);
            stylesheet1.Append(cellStyles1);
            stylesheet1.Append(differentialFormats1);
            stylesheet1.Append(tableStyles1);
            stylesheet1.Append(stylesheetExtensionList1);
            return stylesheet1;
        }
        #endregion

    }
}
