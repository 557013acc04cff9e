/*
 * Writes list metadata into an .xlsx workbook by streaming XML through an OpenXmlWriter instead of
 * building the sheet in memory. Open either creates a new workbook with one worksheet or adds a
 * fresh worksheet to an existing file, then starts the Worksheet and SheetData elements on the
 * writer. WriteRows builds the header list and writes it as row 1. Each data row is started and
 * filled by WriteFooter and ended by Flush, which advances NextRowIndex from 2. When the row
 * number passes the sheet limit, StartNewSheet saves the file, adds another worksheet, repeats the
 * headers and carries on, and Close ends the open elements and saves the package.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Data;
using System.Linq;
using System.Xml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using DocumentFormat.OpenXml;
using Pelvera.SPListX.Exporting.Model;
using System.Xml.Linq;

namespace ListExport
{
    /// <summary>
    /// The writer, the open document and the next row number are shared by all methods, so calls
    /// must run in order: Open, then WriteRows, then WriteFooter and Flush once per data row, then
    /// Close.
    /// </summary>
    internal class XlsxMetadataWriter : ExportWriterBase
    {
        protected DocumentFormat.OpenXml.Spreadsheet.Row CurrentRow;
        private List<AlternateHeader> _alternateHeaders;
        protected System.IO.FileMode OpenMode;
        protected DocumentFormat.OpenXml.Packaging.SpreadsheetDocument Document;
        protected DocumentFormat.OpenXml.Packaging.WorkbookPart Workbook;
        protected int ColumnIndex;
        /// <summary>
        /// Data rows start at 2 because row 1 holds the headers; WriteFooter uses this as the row
        /// index and Flush advances it.
        /// </summary>
        protected int NextRowIndex = 2;
        private String _fullFileName = string.Empty;
        protected DocumentFormat.OpenXml.Spreadsheet.SheetData SheetContent = new DocumentFormat.OpenXml.Spreadsheet.SheetData();
        /// <summary>
        /// Forward-only writer for the current worksheet part; while it is null, every writing
        /// method does nothing.
        /// </summary>
        protected DocumentFormat.OpenXml.OpenXmlWriter Writer;
        internal XlsxMetadataWriter(IMetadataTracker tracker)
            : base(tracker)
        {
            // This overrides the empty-string initializer, so FileName returns null until Open
            // runs.
            _fullFileName = null;
        }
        ~XlsxMetadataWriter()
        {
            _fullFileName = null;
        }
        #region File
        public override MetadataOptions.MetadataFileType FileType
        {
            get
            {
                return MetadataOptions.MetadataFileType.XLSX;
            }
        }
        public override string FileName
        {
            get { return _fullFileName; }
        }
        public override void Open(String filePath, String fileName, String listName, System.IO.FileMode fileMode, bool overwriteExisting, string insertQuery)
        {
            try
            {
                // The full path is set first because AddWorksheet reads this field to open the
                // file.
                _fullFileName = System.String.Format(StringTable.ReadStringAt12996Len24(), filePath, fileName);
                OpenMode = fileMode;
                String newSheetId = string.Empty;
                // Append and Open keep the existing file and only add a worksheet; every other
                // mode builds a new workbook with one sheet.
                if (fileMode == System.IO.FileMode.Append
                    || fileMode == System.IO.FileMode.Open)
                {
                    newSheetId = AddWorksheet();
                }
                else
                {
                    // The new package is built and then disposed, which saves it, so it can be
                    // reopened below exactly like an existing file.
                    using (SpreadsheetDocument newDocument = SpreadsheetDocument.Create(_fullFileName, SpreadsheetDocumentType.Workbook))
                    {
                        WorkbookPart workbookPart1 = newDocument.AddWorkbookPart();
                        workbookPart1.Workbook = new Workbook();

                        CoreFilePropertiesPart corePropertiesPart = newDocument.AddCoreFilePropertiesPart();
                        // Core properties are written as raw XML from a table string straight into
                        // the part's stream.
                        using (XmlTextWriter propertiesWriter = new XmlTextWriter(corePropertiesPart.GetStream(FileMode.Create), Encoding.UTF8))
                        {
                            propertiesWriter.WriteRaw(StringTable.ReadStringAt31908Len324());
                            propertiesWriter.Flush();
                        }

                        WorksheetPart newWorksheetPart = workbookPart1.AddNewPart<WorksheetPart>();
                        newWorksheetPart.Worksheet = new Worksheet(new SheetData());
                        Sheets sheets = newDocument.WorkbookPart.Workbook.AppendChild(new Sheets());
                        // The single sheet gets SheetId 1 and points to the worksheet part by its
                        // relationship id.
                        Sheet sheet = new Sheet()
                        {
                            Name = DateTime.Now.ToString(StringTable.ReadStringAt23324Len38()),
                            SheetId = 1,
                            Id = newDocument.WorkbookPart.GetIdOfPart(newWorksheetPart)
                        };
                        sheets.Append(sheet);
                        // The same relationship id is kept so that the reopened document can find
                        // this part again with GetPartById.
                        newSheetId = newDocument.WorkbookPart.GetIdOfPart(newWorksheetPart);
                        newWorksheetPart.Worksheet.Save();
                        workbookPart1.Workbook.Save();
                    }
                }

                // Reopened for editing; this handle stays open until Close or StartNewSheet closes
                // it.
                Document = SpreadsheetDocument.Open(_fullFileName, true);
                Workbook = Document.WorkbookPart;
                Document.PackageProperties.Title = listName;

                WorksheetPart worksheetPart = (WorksheetPart)Document.WorkbookPart.GetPartById(newSheetId);

                // Worksheet and SheetData are left open so that rows can be streamed inside them;
                // Close ends both.
                Writer = OpenXmlWriter.Create(worksheetPart);
                Writer.WriteStartElement(new Worksheet());
                Writer.WriteStartElement(new SheetData());
            }
            catch (Exception ex)
            {
                // A failed open marks the export as unsuccessful and passes the message to the
                // tracker; if Writer was never created, later calls do nothing.
                _isSuccess = false;
                _tracker.MetadataRemarks = ex.Message;
                Diagnostics.LogProvider.GetManager().WriteToLog(StringTable.ReadStringAt22148Len28(), StringTable.OpenErrorText(), ex.Message);
            }
        }
        #endregion

        #region ExportWriterBase
        /// <summary>
        /// Only the header row is written here; data rows arrive through WriteFooter and Flush.
        /// </summary>
        internal override void WriteRows(IEnumerator columns)
        {
            UpdateHeaders(columns);
        }

        internal override void WriteFooter()
        {
            Object fieldValue = null;
            try
            {
                if (Writer != null)
                {
                    // 1048576 is the last row an Excel sheet can hold. Once that row has been
                    // used, this row goes to a fresh worksheet, where the headers take row 1 and
                    // this row becomes row 2.
                    if (NextRowIndex > 1048576)
                    {
                        StartNewSheet();
                    }
                    CurrentRow = new DocumentFormat.OpenXml.Spreadsheet.Row();
                    CurrentRow.RowIndex = (uint)NextRowIndex;
                    // The row's start tag is written now and closed later by Flush, so each call
                    // here must be followed by exactly one Flush.
                    Writer.WriteStartElement(CurrentRow);
                    for (int i = 0; i < _formattedColumns.Count; i++)
                    {
                        FieldSpec column = _formattedColumns[i];
                        // Each value is looked up in the current data row by column key; a null
                        // value becomes empty cell text.
                        fieldValue = _tableDataRow[column.Key];
                        string strValue = fieldValue != null ? fieldValue.ToString() : "";
                        // The column position is passed so that WriteCell can treat the first
                        // column differently.
                        WriteCell(column, strValue, i);
                    }

                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetManager().WriteToLog(StringTable.ReadStringAt21622Len28(), StringTable.WriteDataRowErrorText(), ex.Message);
            }
        }
        /// <summary>
        /// Adds cell entry to row
        /// </summary>
        private void WriteCell(FieldSpec column, string strValue, int currentColumnIndex)
        {
            try
            {
                if (Writer != null)
                {
                    // Every cell carries the plain text as a string value; flagged columns also
                    // get a formula, and this value stays as the cell's stored result.
                    Cell cell = new Cell()
                    {
                        CellValue = new CellValue(strValue),
                        DataType = new EnumValue<CellValues>(CellValues.String)
                    };
                    // Only IsFlag columns get a formula. Both formula paths cut the text into
                    // pieces of at most 255 characters, the limit for a text constant in an Excel
                    // formula.
                    if (column.IsFlag)
                    {
                        var hyperLinkText = CryptoHelper.FilterFormatter.Escape(strValue);
                        if (currentColumnIndex == 0 && IsList)
                        {
                            // The link is the text up to and including the last separator; if
                            // there is no separator, LastIndexOf returns -1 and the link is empty.
                            string linkUrl = strValue.Substring(0, strValue.LastIndexOf(StringTable.ReadStringAt784Len2()) + 1);
                            if (strValue.Length <= 255)
                            {
                                // A short value needs a single format call with the escaped link
                                // and the escaped text.
                                cell.CellFormula = new CellFormula(string.Format(StringTable.ReadStringAt20074Len36(), CryptoHelper.FilterFormatter.Escape(linkUrl), hyperLinkText));
                            }
                            else
                            {
                                // Worked case for a 600-character value: strLength steps through
                                // 255, 510 and 765, giving pieces 0–254, 255–509 and 510–599,
                                // where the last piece takes the remainder.
                                int strLength = 255;
                                string strtextValue1 = CryptoHelper.FilterFormatter.Escape(strValue.Substring(0, 255));
                                string strtextLink1 = string.Empty;
                                if (linkUrl.Length > 255)
                                {
                                    strtextLink1 = linkUrl.Substring(0, 255);
                                }
                                else
                                {
                                    strtextLink1 = linkUrl;
                                }
                                // The first piece is built with one format string; each later
                                // piece appends the output of a second format string.
                                string strformula = string.Format(StringTable.ReadStringAt20074Len36(), CryptoHelper.FilterFormatter.Escape(strtextLink1), strtextValue1);
                                while (strLength < strValue.Length)
                                {
                                    strLength = strLength + 255;
                                    if (strLength <= strValue.Length)
                                    {
                                        strtextValue1 = CryptoHelper.FilterFormatter.Escape(strValue.Substring(strLength - 255, 255));
                                    }
                                    else
                                    {
                                        strtextValue1 = CryptoHelper.FilterFormatter.Escape(strValue.Substring(strLength - 255));
                                    }
                                    // The link is cut at the same offsets as the text, and once
                                    // the text runs past the link's end the link piece is empty;
                                    // for a 300-character link the pieces are 255 characters, then
                                    // 45, then empty.
                                    if (strLength <= linkUrl.Length)
                                    {
                                        strtextLink1 = linkUrl.Substring(strLength - 255, 255);
                                    }

                                    else if (linkUrl.Length > (strLength - 255))
                                    {
                                        strtextLink1 = linkUrl.Substring((strLength - 255));
                                    }
                                    else
                                    {
                                        strtextLink1 = "";
                                    }
                                    strformula = strformula + string.Format(StringTable.ReadStringAt20072Len38(), CryptoHelper.FilterFormatter.Escape(strtextLink1), strtextValue1);
                                }
                                cell.CellFormula = new CellFormula(strformula);
                            }
                        }
                        else
                        {
                            // With no link prefix, the same escaped text fills both slots of the
                            // format string.
                            if (strValue.Length <= 255)
                            {
                                cell.CellFormula = new CellFormula(string.Format(StringTable.ReadStringAt20074Len36(), hyperLinkText, hyperLinkText));
                            }
                            else
                            {
                                int strLength = 255;
                                string strtextValue1 = CryptoHelper.FilterFormatter.Escape(strValue.Substring(0, 255));
                                string strformula = string.Format(StringTable.ReadStringAt20074Len36(), strtextValue1, strtextValue1);
                                while (strLength < strValue.Length)
                                {
                                    strLength = strLength + 255;
                                    if (strLength <= strValue.Length)
                                    {
                                        strtextValue1 = CryptoHelper.FilterFormatter.Escape(strValue.Substring(strLength - 255, 255));
                                    }
                                    else
                                    {
                                        strtextValue1 = CryptoHelper.FilterFormatter.Escape(strValue.Substring(strLength - 255));
                                    }


                                    strformula = strformula + string.Format(StringTable.ReadStringAt20072Len38(), strtextValue1, strtextValue1);
                                }
                                cell.CellFormula = new CellFormula(strformula);
                            }
                        }
                    }
                    // The cell goes into the row element that WriteFooter left open.
                    Writer.WriteElement(cell);
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetManager().WriteToLog(StringTable.ReadStringAt21622Len28(), StringTable.ReadStringAt18606Len56(), ex.Message);
            }
        }
        /// <summary>
        /// Writes one string cell into whatever element is currently open; it neither starts nor
        /// ends a row.
        /// </summary>
        internal override void WriteText(string headerText)
        {
            try
            {
                if (Writer != null)
                {
                    try
                    {
                        // Characters that XML cannot carry are dropped so the cell can be
                        // serialized; a null text throws here and is replaced by an empty string.
                        headerText = new string((from ch in headerText
                                                 where System.Xml.XmlConvert.IsXmlChar(ch)
                                                 select ch).ToArray());
                    }
                    catch (Exception ex)
                    {
                        headerText = string.Empty;
                        Diagnostics.LogProvider.GetManager().WriteToLog(StringTable.ReadStringAt21622Len28(), StringTable.ReadStringAt41836Len52(), ex.Message);
                    }
                    Cell cell = new Cell()
                    {
                        CellValue = new CellValue(headerText),
                        DataType = new EnumValue<CellValues>(CellValues.String)
                    };
                    Writer.WriteElement(cell);
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetManager().WriteToLog(StringTable.ReadStringAt21622Len28(), StringTable.WriteTextCellErrorText(), ex.Message);
            }
        }
        #endregion

        #region Rows
        internal override void Flush()
        {
            try
            {
                if (Writer != null)
                {
                    // This closes the row element opened in WriteFooter. Rows must be ended one
                    // by one and in order, because the writer streams the elements forward only.
                    Writer.WriteEndElement();
                    // Advancing here pairs with the RowIndex set in WriteFooter, so the next row
                    // gets the following number.
                    NextRowIndex++;
                    ColumnIndex = 0;
                }
            }
            catch (Exception ex)
            {
                // If ending the row fails, the message reaches the tracker and NextRowIndex is not
                // advanced.
                _tracker.MetadataRemarks = ex.Message;
                Diagnostics.LogProvider.GetManager().WriteToLog(StringTable.ReadStringAt21622Len28(), StringTable.EndRowErrorText(), ex.Message);
            }
        }
        #endregion

        #region Sheets
        /// <summary>
        /// UpdateHeaders passes this list to GetHeaderAlternate for each column definition.
        /// </summary>
        public override List<AlternateHeader> AlternateHeaders
        {
            get { return _alternateHeaders; }
            set { _alternateHeaders = value; }
        }
        public override void Close()
        {
            try
            {
                if (Writer != null)
                {
                    // These end SheetData and then Worksheet, so the last data row must already
                    // have been ended by Flush; Document.Close then saves the package.
                    Writer.WriteEndElement();
                    Writer.WriteEndElement();
                    Writer.Close();
                    Document.Close();
                }
            }
            catch (Exception ex)
            {
                _tracker.MetadataRemarks = ex.Message;
                Diagnostics.LogProvider.GetManager().WriteToLog(StringTable.ReadStringAt21622Len28(), StringTable.CloseErrorText(), ex.Message);
            }
        }
        /// <summary>
        /// Collects header keys into _listOfHeader without duplicates: formatted column keys come
        /// first, then one key per column definition from the enumerator. The list is written as
        /// row 1 even when there are no formatted columns.
        /// </summary>
        private void UpdateHeaders(IEnumerator headerArray)
        {
            try
            {
                FieldSpec columnItem = null;
                ColumnDefinition columnDefinition = null;
                if (_formattedColumns != null && _formattedColumns.Count > 0)
                {
                    foreach (FieldSpec column in _formattedColumns)
                    {
                        if (!_listOfHeader.Contains(column.Key))
                        {
                            _listOfHeader.Add(column.Key);
                        }
                        if (!_columnKeys.Contains(column.Key))
                        {
                            _columnKeys.Add(column.Key);
                        }
                    }
                    if (headerArray != null)
                    {
                        while (headerArray.MoveNext())
                        {
                            columnDefinition = (ColumnDefinition)headerArray.Current;
                            string headerAlternate = GetHeaderAlternate(_alternateHeaders, columnDefinition.GetColumnName());
                            // A column with no alternate name falls back to the default header
                            // text before its field is resolved.
                            if (string.IsNullOrEmpty(headerAlternate))
                            {
                                headerAlternate = StringTable.DefaultHeaderText();
                            }
                            // The resolved field's key is added only if it is new, so a definition
                            // that matches a formatted column adds nothing.
                            columnItem = GetOriginalField(new FieldSpec(headerAlternate, columnDefinition.GetFieldName()));

                            if (!_listOfHeader.Contains(columnItem.Key))
                            {
                                _listOfHeader.Add(columnItem.Key);
                            }


                        }
                    }
                }
                WriteHeaders(_listOfHeader);
            }
            catch (Exception ex)
            {
                _tracker.MetadataRemarks = ex.Message;
                Diagnostics.LogProvider.GetManager().WriteToLog(StringTable.ReadStringAt21622Len28(), StringTable.ReadStringAt16524Len36(), ex.Message);
            }
        }


        /// <summary>
        /// Always writes at RowIndex 1 and closes its own row, so it must run right after SheetData
        /// starts and before any data row.
        /// </summary>
        private void WriteHeaders(List<String> headerArray)
        {
            try
            {

                if (Writer != null)
                {

                    CurrentRow = new DocumentFormat.OpenXml.Spreadsheet.Row();
                    CurrentRow.RowIndex = 1;
                    Writer.WriteStartElement(CurrentRow);
                    foreach (String header in headerArray)
                    {
                        Cell cell = new Cell()
                        {
                            CellValue = new CellValue(header),
                            DataType = new EnumValue<CellValues>(CellValues.String)
                        };
                        Writer.WriteElement(cell);
                    }
                    Writer.WriteEndElement();
                }
            }
            catch (Exception ex)
            {
                _tracker.MetadataRemarks = ex.Message;
                Diagnostics.LogProvider.GetManager().WriteToLog(StringTable.ReadStringAt21622Len28(), StringTable.ReadStringAt15608Len30(), ex.Message);
            }
        }


        /// <summary>
        /// Opens the file on its own handle, so Document must be closed while this runs. It returns
        /// the relationship id of the new worksheet part, or an empty string if a step fails.
        /// </summary>
        private string AddWorksheet()
        {
            String _sheetId = string.Empty;
            try
            {
                using (SpreadsheetDocument _openSpreadSheet = SpreadsheetDocument.Open(_fullFileName, true))
                {
                    WorksheetPart newWorksheetPart = _openSpreadSheet.WorkbookPart.AddNewPart<WorksheetPart>();
                    newWorksheetPart.Worksheet = new Worksheet(new SheetData());
                    newWorksheetPart.Worksheet.Save();
                    Sheets _sheetObjects = _openSpreadSheet.WorkbookPart.Workbook.GetFirstChild<Sheets>();
                    _sheetId = _openSpreadSheet.WorkbookPart.GetIdOfPart(newWorksheetPart);
                    // Sheet ids must be unique within a workbook, so the new id is the highest
                    // existing one plus one; existing ids 1 and 3 give 4, and an empty list gives
                    // 1.
                    uint sheetNumber = 1;
                    if (_sheetObjects.Elements<Sheet>().Count() > 0)
                    {
                        sheetNumber = _sheetObjects.Elements<Sheet>().Select(s => s.SheetId.Value).Max() + 1;
                    }
                    // The sheet is named after the current time, formatted by a table string.
                    Sheet sheet = new Sheet()
                    {
                        Name = DateTime.Now.ToString(StringTable.ReadStringAt23324Len38()),
                        SheetId = sheetNumber,
                        Id = _sheetId
                    };
                    _sheetObjects.Append(sheet);
                    _openSpreadSheet.WorkbookPart.Workbook.Save();
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetManager().WriteToLog(StringTable.ReadStringAt21622Len28(), StringTable.ReadStringAt14680Len26(), ex.Message);
            }
            return _sheetId;
        }

        /// <summary>
        /// The current sheet is ended and the file saved before AddWorksheet reopens it. The writer
        /// is then rebuilt on the new part, and the stored header list is repeated so that each
        /// sheet starts with its headers.
        /// </summary>
        private void StartNewSheet()
        {

            try
            {
                if (Writer != null)
                {
                    Writer.WriteEndElement();
                    Writer.WriteEndElement();
                    Writer.Close();
                    Document.Close();
                }
                String newSheetId = AddWorksheet();
                Document = SpreadsheetDocument.Open(_fullFileName, true);
                Workbook = Document.WorkbookPart;
                WorksheetPart worksheetPart = (WorksheetPart)Document.WorkbookPart.GetPartById(newSheetId);

                Writer = OpenXmlWriter.Create(worksheetPart);
                Writer.WriteStartElement(new Worksheet());
                Writer.WriteStartElement(new SheetData());

                WriteHeaders(_listOfHeader);
                // Reset so that the row WriteFooter is about to start lands directly below the
                // headers.
                NextRowIndex = 2;
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetManager().WriteToLog(StringTable.ReadStringAt21622Len28(), StringTable.ReadStringAt14156Len30(), ex.Message);
            }

        }

        /// <summary>
        /// Cell formats refer to fonts, fills and borders by position. Format 1 uses the bold
        /// 12-point font, format 2 the italic font with built-in number format 49 (text), format 5
        /// the solid fill, format 6 centred alignment and format 7 the thin border. Fills 0 and 1
        /// are the none and gray125 pair that the format reserves.
        /// </summary>
        private Stylesheet CreateStylesheet()
        {
            return new Stylesheet(new OpenXmlElement[] { new Fonts(new OpenXmlElement[] { new DocumentFormat.OpenXml.Spreadsheet.Font(new OpenXmlElement[] { new FontSize { Val = 11 }, new Color { Rgb = new HexBinaryValue { Value = StringTable.ReadStringAt13570Len12() } }, new FontName { Val = StringTable.ReadStringAt12982Len14() } }), new DocumentFormat.OpenXml.Spreadsheet.Font(new OpenXmlElement[] { new Bold(), new FontSize { Val = 12 }, new Color { Rgb = new HexBinaryValue { Value = StringTable.ReadStringAt13570Len12() } }, new FontName { Val = StringTable.ReadStringAt12982Len14() } }), new DocumentFormat.OpenXml.Spreadsheet.Font(new OpenXmlElement[] { new Italic(), new FontSize { Val = 11 }, new Color { Rgb = new HexBinaryValue { Value = StringTable.ReadStringAt13570Len12() } }, new FontName { Val = StringTable.ReadStringAt12982Len14() } }), new DocumentFormat.OpenXml.Spreadsheet.Font(new OpenXmlElement[] { new DocumentFormat.OpenXml.Spreadsheet.FontSize { Val = 11 }, new Color { Rgb = new HexBinaryValue { Value = StringTable.ReadStringAt13570Len12() } }, new DocumentFormat.OpenXml.Spreadsheet.FontName { Val = StringTable.ReadStringAt12982Len14() } }), new DocumentFormat.OpenXml.Spreadsheet.Font(new OpenXmlElement[] { new DocumentFormat.OpenXml.Spreadsheet.Italic(), new DocumentFormat.OpenXml.Spreadsheet.Underline(), new DocumentFormat.OpenXml.Spreadsheet.Strike() }), new DocumentFormat.OpenXml.Spreadsheet.FontSize { Val = 11 }, new DocumentFormat.OpenXml.Spreadsheet.FontName { Val = StringTable.ReadStringAt12982Len14() }, new DocumentFormat.OpenXml.Spreadsheet.Color { Rgb = new HexBinaryValue { Value = StringTable.ReadStringAt13570Len12() } } }), new DocumentFormat.OpenXml.Spreadsheet.Fills(new OpenXmlElement[] { new DocumentFormat.OpenXml.Spreadsheet.Fill(new OpenXmlElement[] { new PatternFill { PatternType = DocumentFormat.OpenXml.Spreadsheet.PatternValues.None } }), new DocumentFormat.OpenXml.Spreadsheet.Fill(new OpenXmlElement[] { new PatternFill { PatternType = DocumentFormat.OpenXml.Spreadsheet.PatternValues.Gray125 } }), new DocumentFormat.OpenXml.Spreadsheet.Fill(new OpenXmlElement[] { new PatternFill(new OpenXmlElement[] { new ForegroundColor { Rgb = new HexBinaryValue { Value = StringTable.ReadStringAt12588Len16() } } }) { PatternType = DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid } }) }), new DocumentFormat.OpenXml.Spreadsheet.Borders(new OpenXmlElement[] { new DocumentFormat.OpenXml.Spreadsheet.Border(new OpenXmlElement[] { new LeftBorder(), new RightBorder(), new TopBorder(), new BottomBorder(), new DiagonalBorder() }), new DocumentFormat.OpenXml.Spreadsheet.Border(new OpenXmlElement[] { new LeftBorder(new OpenXmlElement[] { new Color { Auto = true } }) { Style = DocumentFormat.OpenXml.Spreadsheet.BorderStyleValues.Thin }, new RightBorder(new OpenXmlElement[] { new DocumentFormat.OpenXml.Spreadsheet.Color { Auto = true } }) { Style = DocumentFormat.OpenXml.Spreadsheet.BorderStyleValues.Thin }, new TopBorder(new OpenXmlElement[] { new DocumentFormat.OpenXml.Spreadsheet.Color { Auto = true } }) { Style = DocumentFormat.OpenXml.Spreadsheet.BorderStyleValues.Thin }, new BottomBorder(new OpenXmlElement[] { new DocumentFormat.OpenXml.Spreadsheet.Color { Auto = true } }) { Style = DocumentFormat.OpenXml.Spreadsheet.BorderStyleValues.Thin }, new DiagonalBorder() }) }), new DocumentFormat.OpenXml.Spreadsheet.CellFormats(new OpenXmlElement[] { new CellFormat { FontId = 0, FillId = 0, BorderId = 0 }, new CellFormat { FontId = 1, FillId = 0, BorderId = 0, ApplyFont = true }, new CellFormat { FontId = 2, FillId = 0, BorderId = 0, ApplyFont = true, NumberFormatId = 49, ApplyNumberFormat = true }, new CellFormat { FontId = 3, FillId = 0, BorderId = 0, ApplyFont = true }, new CellFormat { FontId = 4, FillId = 0, BorderId = 0, ApplyFont = true }, new CellFormat { FontId = 0, FillId = 2, BorderId = 0, ApplyFill = true }, new CellFormat(new OpenXmlElement[] { new Alignment { Horizontal = HorizontalAlignmentValues.Center, Vertical = VerticalAlignmentValues.Center } }) { FontId = 0, FillId = 0, BorderId = 0, ApplyAlignment = true }, new CellFormat { FontId = 0, FillId = 0, BorderId = 1, ApplyBorder = true } }) });
        }
        #endregion
    }
}
