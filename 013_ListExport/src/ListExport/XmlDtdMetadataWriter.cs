/*
 * Exports list rows as indented XML split across numbered data files, tied together by a master
 * XML file whose DOCTYPE points at an external DTD file. The DTD declares every element and one
 * entity per data file. Open derives all paths through FileService and opens the current data
 * file. WriteRows then fixes the encoded column names and writes the DTD, an XSD built from the
 * DataTable, and a separate XML listing of field and data file names. Each row is begun by
 * WriteFooter, filled by WriteText in column order and ended by Flush, which re-measures the file;
 * past 100 MB the next WriteFooter moves to a new numbered data file and registers it.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using RemoteSiteModel;
using CryptoHelper;
using Diagnostics;
using FileSystemHelpers;
using Pelvera.SPListX.Exporting.Model;

namespace ListExport
{
    internal class XmlDtdMetadataWriter : ExportWriterBase
    {
        /// <summary>
        /// Path of the master XML document, also returned by FileName; stays null until Open runs
        /// FileService.
        /// </summary>
        private string masterFileName;
        private List<AlternateHeader> alternateHeaders;
        protected int columnIndex;
        private string fName;
        private string sheetName;
        private string dataFileDirectory;
        /// <summary>
        /// Writer for the DTD file at masterDataFileName, opened only while a method writes it;
        /// WriteXmlFileSchema, WriteMergedXmlFileSchema and ChangeMasterFile close and null it when
        /// done, and WriteElementDeclaration writes only while it is set.
        /// </summary>
        private StreamWriter errorWriter;
        /// <summary>
        /// Writes the master XML file with its DOCTYPE, not the DTD itself; CreateMasterXMLFile
        /// closes it but leaves the field set, so Close closes it again.
        /// </summary>
        private XmlTextWriter dtdWriter;
        /// <summary>
        /// Writer for the current numbered data file; WriteFooter replaces it on every rollover.
        /// </summary>
        private XmlTextWriter dataWriter;
        private string currentDataFileName;
        /// <summary>
        /// Directory that holds the numbered data files, created on demand by
        /// GetAlternateXMLFileName; it is empty when creation failed, and data file names are then
        /// formatted against an empty directory.
        /// </summary>
        private string alternateXMLFileName;
        /// <summary>
        /// DTD file path; the master DOCTYPE names it by file name only, so the DTD has to sit in
        /// the same folder as the master file.
        /// </summary>
        private string masterDataFileName;
        private FileMode fileMode;
        /// <summary>
        /// Size in megabytes of the current data file, set by Open in append mode and after every
        /// Flush; WriteFooter compares it with 100 to decide on rollover.
        /// </summary>
        private double length;
        protected DataSet schemaDataSet = new DataSet();
        /// <summary>
        /// The same string also names each row element in WriteFooter, so the table described in
        /// the XSD and the rows in the data files share one name.
        /// </summary>
        protected DataTable dataTable = new DataTable(StringTable.ReadStringAt676Len8());
        /// <summary>
        /// Element and entity names gathered without duplicates; they feed the DTD and the listing
        /// file written by WriteMasterFile.
        /// </summary>
        protected List<string> elementNames = new List<string>();
        protected List<string> entityNames = new List<string>();
        /// <summary>
        /// Encoded element names in write order; WriteText looks up columnNames[columnIndex], so
        /// this order has to match the order in which cell values arrive.
        /// </summary>
        public List<string> columnNames = new List<string>();

        internal XmlDtdMetadataWriter()
            : base()
        {
            masterFileName = null;
        }

        internal XmlDtdMetadataWriter(IMetadataTracker mfi)
            : base(mfi)
        {
            masterFileName = null;
        }

        //Destructor
        ~XmlDtdMetadataWriter()
        {
            masterFileName = null;
        }

        public override Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType FileType
        {
            get { return Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XMLDTD; }
        }

        public override string FileName
        {
            get { return masterFileName; }
        }

        /// <summary>
        /// Gets or Sets Alternate Headers
        /// </summary>
        public override List<AlternateHeader> AlternateHeaders
        {
            get { return alternateHeaders; }
            set { alternateHeaders = value; }
        }

        /// <summary>
        /// To Open XMl File
        /// </summary>
        public override void Open(string filePath, string fileName,
            string listName, FileMode fileMode, bool overwriteExisting, string taskType)
        {
            // The sanitized name is the base for every derived file name, and the list name is
            // encoded so that it is a legal XML name for the DOCTYPE and root element.
            fName = ExportWriterBase.SanitizeFileName(fileName);
            sheetName = XmlConvert.EncodeName(listName);

            this.dataFileDirectory = filePath;
            this.fileMode = fileMode;
            
            // Must run before the branches below, which read masterFileName and
            // currentDataFileName computed here; ItemCounter supplies the data file number.
            FileService(this.dataFileDirectory, fName, ItemCounter);

            // Attaches the table so WriteXmlSchema can later emit the columns that CreateFields
            // adds in WriteXmlFileSchema.
            schemaDataSet.Tables.Add(dataTable);

            try
            {
                if (fileMode == FileMode.CreateNew)
                {
                    if (!FileHelper.FileExists(this.masterFileName))
                    {
                        // Writes the master file while ItemCounter still holds its incoming value,
                        // so its single entity reference carries that number.
                        CreateMasterXMLFile(this.masterFileName);

                        ItemCounter = 1;
                        // A fresh export starts the size count at zero, so the first rollover
                        // waits for 100 MB of new rows.
                        length = 0;
                        
                        dataWriter = new XmlTextWriter(OpenAStreamWriter(this.currentDataFileName, false));
                        dataWriter.Formatting = Formatting.Indented;

                        Parent.MetadataRemarks = StringTable.StatusOk();
                    }
                    else if (overwriteExisting)
                    {
                        CreateMasterXMLFile(this.masterFileName);

                        ItemCounter = 1;
                        length = 0;

                        dataWriter = new XmlTextWriter(OpenAStreamWriter(this.currentDataFileName, false));
                        dataWriter.Formatting = Formatting.Indented;
                        Parent.MetadataRemarks = StringTable.StatusOverwritten();
                    }
                    else
                    {
                        // Leaves dataWriter unset and turns off the header row; only the status
                        // remark records that the file already exists.
                        IncludeHeaderRow = false;
                        Parent.MetadataRemarks = StringTable.StatusAlreadyExists();
                    }
                }
                else
                {
                    length = 0;

                    // Append and Open modes recompute the data directory and pick the data file
                    // numbered by the current ItemCounter.
                    alternateXMLFileName = GetAlternateXMLFileName(string.Format(
                        StringTable.ReadStringAt486Len14(), this.dataFileDirectory, fName));

                    currentDataFileName = string.Format(StringTable.ReadStringAt3824Len30(), 
                        alternateXMLFileName, fName, ItemCounter);

                    if (FileHelper.FileExists(currentDataFileName))
                    {
                        // Resumes the size count from the existing file so that the 100 MB limit
                        // includes earlier rows; for example 52,428,800 bytes gives 52,428,800 /
                        // 1,048,576 = 50.0.
                        length = FileHelper.GetFileSize(currentDataFileName) / 
                            (1024.0 * 1024.0);
                    }

                    // Opened with append true so that new rows follow the rows already in the
                    // file.
                    dataWriter = new XmlTextWriter(OpenAStreamWriter(currentDataFileName, true));
                    dataWriter.Formatting = Formatting.Indented;
                }
            }
            catch (Exception ex)
            {
                // Failures are only logged, so Open returns normally with whatever writers were
                // set before the exception.
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt3378Len26(),
                    StringTable.OpenMethodName(), ex.Message);
            }
        }

        /// <summary>
        /// Writes the master document: an XML declaration, a DOCTYPE that names the root after the
        /// list and points at the DTD by file name, and a root element holding one entity reference
        /// suffixed with ItemCounter. AppendEntityRef later adds one more reference for each
        /// rolled-over data file.
        /// </summary>
        private void CreateMasterXMLFile(string masterFileName)
        {
            try
            {
                dtdWriter = new XmlTextWriter(OpenAStreamWriter(masterFileName, false));
                dtdWriter.Formatting = Formatting.Indented;

                //write the master file
                dtdWriter.WriteStartDocument();
                dtdWriter.WriteDocType(sheetName, null, Path.GetFileName(masterDataFileName), null);
                dtdWriter.WriteStartElement(sheetName);
                dtdWriter.WriteEntityRef(StringTable.ReadStringAt2410Len12() + ItemCounter);
                dtdWriter.WriteEndElement();
                dtdWriter.WriteEndDocument();
                dtdWriter.Flush();
                dtdWriter.Close();
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt3378Len26(),
                    StringTable.ReadStringAt1854Len30(), ex.Message);
            }
        }

        /// <summary>
        /// Returns null instead of throwing when the file cannot be opened, and logs the message,
        /// the path and the append flag; callers that write the DTD test for null before writing.
        /// </summary>
        private StreamWriter OpenAStreamWriter(string filePath, bool blAppend)
        {
            StreamWriter rtnStreamWriter = null;
            try
            {
                rtnStreamWriter = FileHelper.OpenAsStreamWriter(filePath, blAppend, Encoding.UTF8);
            }
            catch (Exception ex)
            {
                rtnStreamWriter = null;
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt3378Len26(),
                    StringTable.ReadStringAt16232Len36(),
                    new object[] { ex.Message, filePath, blAppend });
            }
            return rtnStreamWriter;
        }

        /// <summary>
        /// Creates the directory if it is missing and returns its path; any failure is logged and
        /// an empty string is returned.
        /// </summary>
        private string GetAlternateXMLFileName(string backupXMLFileName)
        {
            string alternateXMLFileName = string.Empty;
            try
            {
                if (!DirectoryHelper.DirectoryExists(backupXMLFileName))
                {
                    DirectoryHelper.CreateDirectory(backupXMLFileName);
                }
                alternateXMLFileName = backupXMLFileName;
                    
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt3378Len26(),
                    StringTable.ReadStringAt16232Len36(), ex.Message);
            }
            return alternateXMLFileName;
        }

        /// <summary>
        /// Derives four paths from the output folder and the sanitized base name: the master XML,
        /// the DTD, the data directory (created here) and the current data file numbered by fCount.
        /// An exception is only logged, and the fields assigned before it stay set.
        /// </summary>
        private void FileService(string filePath, string fileNamewithoutext, int fCount)
        {

            try
            {

                masterFileName = string.Format(StringTable.ReadStringAt24530Len22(),
                    filePath, fileNamewithoutext);

                masterDataFileName = string.Format(StringTable.ReadStringAt928Len22(),
                    filePath, fileNamewithoutext);

                alternateXMLFileName = GetAlternateXMLFileName(string.Format(
                    StringTable.ReadStringAt486Len14(), filePath, fileNamewithoutext));

                currentDataFileName = string.Format(StringTable.ReadStringAt486Len22(), alternateXMLFileName,
                    string.Concat(fileNamewithoutext, StringTable.ReadStringAt220Len2(), fCount));

            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt3378Len26(),
                    StringTable.ReadStringAt11058Len34(), ex.Message);
            }
        }

        /// <summary>
        /// Closes the master, data and DTD writers and nulls each one, so a repeated Close skips
        /// them. dataWriter is closed without writing an end element, so the last row has to be
        /// ended by Flush beforehand.
        /// </summary>
        public override void Close()
        {
            try
            {
                if (dtdWriter != null)
                {
                    dtdWriter.Close();
                    dtdWriter = null;
                }

                if (dataWriter != null)
                {
                    dataWriter.Close();
                    dataWriter = null;
                }

                if (errorWriter != null)
                {
                    errorWriter.Close();
                    errorWriter = null;
                }

                // The stream is a static member of FileHelper, so this closes it for every user of
                // FileHelper, not just this writer.
                if (FileHelper.CloseIndividualDataFileStream != null)
                {
                    FileHelper.CloseIndividualDataFileStream.Close();
                    FileHelper.CloseIndividualDataFileStream.Dispose();
                    FileHelper.CloseIndividualDataFileStream = null;
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt9988Len26(),
                    StringTable.CloseMethodName(), ex.Message);
            }
        }

        /// <summary>
        /// Builds columnNames in the order values will be written: first the UsedHeaders keys, then
        /// one entry per ColumnDefinition, named by its alternate header or by a default when none
        /// resolves. It then writes the DTD, the XSD and the listing file, and clears the DataSet.
        /// </summary>
        internal override void WriteRows(IEnumerator iEnum)
        {
            FieldSpec altHeaderObj = null;
            string columnName = null;
            ColumnDefinition mdfi = null;

            try
            {
                if (iEnum != null)
                {
                    // These headers go first because WriteFooter writes their values starting at
                    // columnIndex 0.
                    if (UsedHeaders != null && UsedHeaders.Count > 0)
                    {
                        for (int iCount = 0; iCount < UsedHeaders.Count; iCount++)
                        {
                            columnName = UsedHeaders[iCount].Key;
                            // EncodeLocalName escapes characters that are not allowed in element
                            // names; for example "My Col" becomes "My_x0020_Col".
                            columnNames.Add(XmlConvert.EncodeLocalName(columnName));

                            IncludedColumnNames.Add(columnName);
                            if (!ExtraHeaderNames.Contains(columnName))
                            {
                                ExtraHeaderNames.Add(columnName);
                            }
                        }
                    }

                    while (iEnum.MoveNext())
                    {
                        mdfi = (ColumnDefinition)iEnum.Current;
                        if (mdfi != null)
                        {
                            string headerValue = ResolveAlternateName(alternateHeaders, mdfi.GetColumnName());

                            if (string.IsNullOrEmpty(headerValue))
                                headerValue = StringTable.DefaultAlternateHeader();

                            try
                            {
                                // The key returned by RegisterHeader, not headerValue itself,
                                // becomes the element name and the included column name.
                                altHeaderObj = RegisterHeader(new FieldSpec(headerValue, mdfi.GetFieldName()));

                                columnNames.Add(XmlConvert.EncodeLocalName(altHeaderObj.Key));

                                IncludedColumnNames.Add(altHeaderObj.Key);
                            }
                            catch (Exception tmpEx)
                            {
                                // A failure drops only this column from columnNames, so every
                                // later column's ordinal moves down by one.
                                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt3378Len26(),
                                StringTable.ReadStringAt6830Len52(), tmpEx.Message);
                            }
                        }
                    }
                }

                // Both modes behave the same way: with no enumerator the names come from
                // IncludedColumnNames as they stand, and then the schema is written. Other
                // FileMode values write no schema at all.
                if (fileMode == FileMode.CreateNew)
                {
                    if (iEnum == null)
                    {
                        foreach (string col in IncludedColumnNames)
                        {
                            columnNames.Add(XmlConvert.EncodeLocalName(col));
                        }
                    }
                    WriteXmlFileSchema(columnNames);
                }
                else if (fileMode == FileMode.Append || fileMode == FileMode.Open)
                {
                    if (iEnum == null)
                    {
                        foreach (string col in IncludedColumnNames)
                        {
                            columnNames.Add(XmlConvert.EncodeLocalName(col));
                        }
                    }
                    WriteXmlFileSchema(columnNames);
                }

                // Runs only after the schema has been written, so the XSD already holds the
                // columns before the table and DataSet are cleared.
                dataTable.Clear();
                dataTable.Dispose();
                schemaDataSet.Clear();
                schemaDataSet.Dispose();
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt9988Len26(),
                    StringTable.WriteRowsMethodName(), ex.Message);
            }
        }

        /// <summary>
        /// Does nothing when there are no columns. Otherwise it adds each column to the DataTable,
        /// merges the names into elementNames and rewrites the DTD: a root declaration listing the
        /// columns as its content, one element declaration per column and an entity for the current
        /// data file. It then writes the XSD and the listing file.
        /// </summary>
        private void WriteXmlFileSchema(List<string> columns)
        {
            StringBuilder strBuilderDoc;
            string schemaFileName;

            if (columns.Count > 0)
            {
                columns.ForEach(CreateFields);
                foreach (string temp in columns)
                {
                    if (!elementNames.Contains(temp))
                    {
                        elementNames.Add(temp);
                    }
                }

                strBuilderDoc = new StringBuilder(StringTable.ReadStringAt45746Len32());
                // Opened with append false, so the DTD holds only this call's columns and the
                // current data file's entity.
                errorWriter = OpenAStreamWriter(masterDataFileName, false);
                if (errorWriter != null)
                {
                    errorWriter.WriteLine(StringTable.ReadStringAt8374Len20() + sheetName + StringTable.ReadStringAt44146Len20());
                    errorWriter.WriteLine(CreateCollectionDoc(strBuilderDoc, columns));
                    columns.ForEach(WriteElementDeclaration);

                    // The recorded entity value joins the base name with the data file's own file
                    // name; the same value goes into entityNames for the listing file.
                    string casessensitiveDataFileName = string.Format(StringTable.ReadStringAt486Len14(),
                            fName, Path.GetFileName(currentDataFileName));

                    if (!entityNames.Contains(casessensitiveDataFileName))
                    {
                        entityNames.Add(casessensitiveDataFileName);
                    }

                    errorWriter.WriteLine(StringTable.ReadStringAt7392Len30()
                        + ItemCounter
                        + StringTable.ReadStringAt42876Len16()
                        + FilterFormatter.Decode(casessensitiveDataFileName)
                        + StringTable.ReadStringAt32Len2());

                    errorWriter.Flush();
                    errorWriter.Close();
                    errorWriter = null;
                }

                schemaFileName = string.Format(StringTable.ReadStringAt6288Len22(),
                    dataFileDirectory, fName);
                // The DirectoryExists test on the schema path decides whether WriteXmlSchema gets
                // the path or a stream opened with FileMode.Create; in both cases the XSD contents
                // are replaced.
                if (!FileHelper.DirectoryExists(schemaFileName))
                {
                    schemaDataSet.WriteXmlSchema(schemaFileName);
                }
                else
                {
                    schemaDataSet.WriteXmlSchema(FileHelper.OpenAsFileStream(schemaFileName, FileMode.Create));
                }

                // Parallel.Invoke returns only after its single action finishes, so the listing
                // file is complete before this method returns.
                Parallel.Invoke(() => WriteMasterFile(elementNames, entityNames));
            }
        }

        /// <summary>
        /// Reloads the field and data file names from the existing listing file through
        /// GetFileHeader, so the DTD declares the union of old and new elements and one entity line
        /// for each recorded data file. The content model and the element declarations use
        /// elementNames rather than columns. The listing file is written before the XSD, and when
        /// the existing-path branch is taken the XSD goes to a stream opened in append mode.
        /// </summary>
        private void WriteMergedXmlFileSchema(List<string> columns)
        {
            if (columns.Count > 0)
            {
                GetFileHeader();
                columns.ForEach(CreateFields);
                foreach (string temp in columns)
                {
                    if (!elementNames.Contains(temp))
                    {
                        elementNames.Add(temp);
                    }
                }

                StringBuilder strBuilderDoc = new StringBuilder(StringTable.ReadStringAt45746Len32());
                errorWriter = OpenAStreamWriter(masterDataFileName, false);
                if (errorWriter != null)
                {
                    errorWriter.WriteLine(StringTable.ReadStringAt8374Len20() + sheetName + StringTable.ReadStringAt44146Len20());
                    errorWriter.WriteLine(CreateCollectionDoc(strBuilderDoc, elementNames));
                    elementNames.ForEach(WriteElementDeclaration);

                    string casessensitiveDataFileName = string.Format(StringTable.ReadStringAt486Len14(),
                            fName, Path.GetFileName(currentDataFileName));

                    if (!entityNames.Contains(casessensitiveDataFileName))
                    {
                        entityNames.Add(casessensitiveDataFileName);
                    }

                    foreach (string entityName in entityNames)
                    {
                        errorWriter.WriteLine(StringTable.ReadStringAt7392Len30()
                            + ItemCounter
                            + StringTable.ReadStringAt42876Len16()
                            + FilterFormatter.Decode(entityName)
                            + StringTable.ReadStringAt32Len2());
                    }

                    errorWriter.Flush();
                    errorWriter.Close();
                    errorWriter = null;
                }

                WriteMasterFile(elementNames, entityNames);

                string schemaFileName = string.Format(StringTable.ReadStringAt6288Len22(),
                    dataFileDirectory, fName);
                if (!FileHelper.DirectoryExists(schemaFileName))
                {
                    schemaDataSet.WriteXmlSchema(schemaFileName);
                }
                else
                {
                    schemaDataSet.WriteXmlSchema(FileHelper.OpenAsFileStream(schemaFileName, FileMode.Append));
                }
            }
        }

        /// <summary>
        /// Appends each name followed by one separator, and the last name followed by a closing
        /// suffix; for example [A, B, C] appends A+separator, B+separator and C+suffix to the
        /// prefix already in the builder.
        /// </summary>
        private StringBuilder CreateCollectionDoc(StringBuilder strBuilderCol, List<string> list)
        {
            try
            {
                for (int x = 0; x < list.Count; x++)
                {
                    if (x != list.Count - 1)
                    {
                        strBuilderCol.Append(list[x] + StringTable.ReadStringAt2160Len2());
                    }
                    else
                    {
                        strBuilderCol.Append(list[x] + StringTable.ReadStringAt40180Len4());
                    }
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt9988Len26(),
                    StringTable.ReadStringAt41452Len44(), ex.Message);
            }
            return strBuilderCol;
        }

        /// <summary>
        /// Used as a ForEach callback; it writes nothing when the DTD writer is not open.
        /// </summary>
        private void WriteElementDeclaration(string elementName)
        {
            if (errorWriter != null)
            {
                errorWriter.WriteLine(StringTable.ReadStringAt8374Len20() + elementName + StringTable.ReadStringAt40162Len22());
            }
        }

        /// <summary>
        /// To Create Xml Header
        /// </summary>
        private void CreateFields(string columnName)
        {
            try
            {
                if (dataTable != null)
                {
                    dataTable.Columns.Add(columnName);
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt9988Len26(),
                    StringTable.ReadStringAt39712Len40(), ex.Message);
            }
        }

        /// <summary>
        /// Starts one row element and writes the UsedHeaders values from ValueOverrides as its
        /// first cells; Flush ends the row. Before that it rolls over to a new numbered data file
        /// when the current one is larger than 100 MB.
        /// </summary>
        internal override void WriteFooter()
        {
            object colVal = null;
            Parent.MetadataRemarks = "";
            columnIndex = 0;
            try
            {
                // Strictly greater: 100.5 MB triggers a rollover, while exactly 100.0 MB keeps
                // writing to the same file.
                if (length > 100.0)
                {
                    length = 0;
                    ItemCounter++;
                    HasHeaders = true;
                    if (dataWriter != null)
                    {
                        dataWriter.Flush();
                        dataWriter.Close();
                        dataWriter = null;
                    }
                    currentDataFileName = string.Format(StringTable.ReadStringAt3824Len30(),
                        alternateXMLFileName, fName, ItemCounter);

                    // Skips numbers whose files already exist; for example moving from 1 to 2 when
                    // files 2 and 3 exist ends at 4.
                    while (FileHelper.FileExists(currentDataFileName))
                    {
                        ItemCounter++;
                        currentDataFileName = string.Format(StringTable.ReadStringAt3824Len30(),
                        alternateXMLFileName, fName, ItemCounter);
                    }

                    // Creates or truncates the new file and closes it at once, so it exists empty
                    // before its entity is registered and before it is reopened in append mode.
                    dataWriter = new XmlTextWriter(OpenAStreamWriter(currentDataFileName, false));
                    dataWriter.Formatting = Formatting.Indented;
                    if (dataWriter != null)
                    {
                        dataWriter.Flush();
                        dataWriter.Close();
                        dataWriter = null;
                    }

                    ChangeMasterFile();

                    dataWriter = new XmlTextWriter(OpenAStreamWriter(currentDataFileName, true));
                    dataWriter.Formatting = Formatting.Indented;

                    dataWriter.WriteStartElement(StringTable.ReadStringAt676Len8());
                }
                else
                {
                    dataWriter.WriteStartElement(StringTable.ReadStringAt676Len8());
                }
                // Values are looked up by header key and written in UsedHeaders order, the same
                // order WriteRows put at the front of columnNames; a null value becomes an empty
                // element.
                if (UsedHeaders != null && UsedHeaders.Count > 0 && ValueOverrides != null)
                {
                    for (int iEntLoop = 0; iEntLoop < UsedHeaders.Count; iEntLoop++)
                    {
                        colVal = ValueOverrides[UsedHeaders[iEntLoop].Key];
                        WriteText(colVal != null ? colVal.ToString() : "");
                    }
                }
            }
            catch (NullReferenceException nEx)
            {
                // The failure is stored on Parent as a result code and remark and is not rethrown.
                Parent.ActionResult = -551;
                Parent.MetadataRemarks = nEx.Message;
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt3378Len26(), StringTable.WriteFooterMethodName(), nEx.Message);
            }
            catch (Exception ex)
            {
                Parent.ActionResult = -551;
                Parent.MetadataRemarks = ex.Message;
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt3378Len26(), StringTable.WriteFooterMethodName(), ex.Message);
            }
        }

        /// <summary>
        /// Exceptions from the writer are logged here and not rethrown, so WriteText counts such a
        /// cell as written.
        /// </summary>
        private void GenerateXMLDataColumn(string ReportColumnName, string ColumnValue)
        {
            try
            {
                // Write to file.
                dataWriter.WriteElementString(ReportColumnName, ColumnValue);
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt3378Len26(),
                    StringTable.ReadStringAt38662Len44(), ex.Message);
            }
        }

        /// <summary>
        /// Registers a rolled-over data file: appends its entity declaration, numbered by
        /// ItemCounter, to the DTD and then adds the matching entity reference to the master XML.
        /// The reference is added only when the DTD file could be opened.
        /// </summary>
        private void ChangeMasterFile()
        {
            try
            {
                // Write to file.
                errorWriter = OpenAStreamWriter(masterDataFileName, true);
                if (errorWriter != null)
                {
                    errorWriter.WriteLine(StringTable.ReadStringAt7392Len30()
                    + ItemCounter
                    + StringTable.ReadStringAt42876Len16()
                    + FilterFormatter.Decode(string.Format(StringTable.ReadStringAt486Len14(), fName,
                    Path.GetFileName(currentDataFileName)))
                    + StringTable.ReadStringAt32Len2());

                    errorWriter.Flush();
                    errorWriter.Close();
                    errorWriter = null;
                    AppendEntityRef();
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt9988Len26(),
                    StringTable.ReadStringAt37540Len38(), ex.Message);
            }
        }

        /// <summary>
        /// Loads the master XML, moves the navigator to the document's first child node, appends an
        /// entity reference suffixed with ItemCounter and saves over the same file; it does nothing
        /// when the master file is missing.
        /// </summary>
        private void AppendEntityRef()
        {
            try
            {
                XmlDocument xmlDoc = new XmlDocument();
                if (FileHelper.FileExists(masterFileName))
                {
                    xmlDoc.Load(masterFileName);
                    XPathNavigator nav = xmlDoc.CreateNavigator();
                    nav.MoveToFirstChild();
                    using (XmlWriter writer = nav.AppendChild())
                    {
                        writer.WriteEntityRef(StringTable.ReadStringAt2410Len12() + ItemCounter);
                    }

                    xmlDoc.Save(masterFileName);
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt9988Len26(),
                    StringTable.ReadStringAt36550Len40(), ex.Message);
            }
        }

        /// <summary>
        /// Writes one cell as an element named by the next entry in columnNames. columnIndex
        /// advances even when the write fails, so later cells keep their positions. An ordinal past
        /// the end of columnNames throws inside this try, which records a mismatch remark and calls
        /// Parent.TrackMetadata.
        /// </summary>
        internal override void WriteText(string cellValue)
        {
            bool success = false;
            int ordinal = columnIndex++;
            string error = string.Empty;

            // The remark is cleared for every cell, so it only ever holds the latest failure.
            Parent.MetadataRemarks = "";

            try
            {
                try
                {
                    GenerateXMLDataColumn(columnNames[ordinal], cellValue);
                    success = true;
                }
                catch (Exception ex)
                {
                    error = string.Format(StringTable.ValueMismatchFormat(),
                        FilterFormatter.Unescape(cellValue), ex.Message);

                    Parent.MetadataRemarks = error;
                    LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt3378Len26(),
                        StringTable.WriteTextMethodName(), error);
                }
            }
            finally
            {
                if (!success)
                    Parent.TrackMetadata();
            }
        }

        /// <summary>
        /// Ends the row element opened by WriteFooter, pushes it to disk and re-reads the file size
        /// for the next rollover check; for example 104,857,601 bytes gives just over 100.0 MB, so
        /// the next WriteFooter rolls over.
        /// </summary>
        internal override void Flush()
        {
            bool success = false;

            try
            {
                dataWriter.WriteEndElement();
                dataWriter.Flush();
                double actualByteSize = FileHelper.GetFileSize(currentDataFileName);
                length = actualByteSize / (1024.0 * 1024.0);
                success = true;
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt9988Len26(),
                    StringTable.FlushMethodName(), ex.Message);
            }
            finally
            {
                if (!success)
                    Parent.TrackMetadata();
            }
        }

        /// <summary>
        /// Builds the listing document from a template string, with one child per field name under
        /// a fields element and one child per data file name under a data files element, and writes
        /// it over the listing file. GetFileHeader reads these same tag names back.
        /// </summary>
        private void WriteMasterFile(List<string> fieldNames, List<string> dataFileNames)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(StringTable.ReadStringAt35566Len82());

            try
            {
                XmlElement fieldsElement = xmlDoc.CreateElement(StringTable.ReadStringAt2380Len14());
                XmlElement datafileElement = xmlDoc.CreateElement(StringTable.ReadStringAt33452Len28());

                foreach (string field in fieldNames)
                {
                    XmlElement child = xmlDoc.CreateElement(StringTable.ReadStringAt1392Len12());
                    child.InnerText = field;

                    fieldsElement.AppendChild(child);
                }
                xmlDoc.DocumentElement.AppendChild(fieldsElement);

                foreach (string datafiles in dataFileNames)
                {
                    XmlElement child = xmlDoc.CreateElement(StringTable.ReadStringAt43156Len28());
                    child.InnerText = datafiles;
                    datafileElement.AppendChild(child);
                }
                xmlDoc.DocumentElement.AppendChild(datafileElement);
                using (StreamWriter masterErrorWriter =
                    OpenAStreamWriter(string.Format(StringTable.ReadStringAt31632Len44(),
                    dataFileDirectory, fName), false))
                {
                    xmlDoc.Save(masterErrorWriter);
                    masterErrorWriter.Flush();
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt9988Len26(),
                    StringTable.ReadStringAt30588Len32(), ex.Message);
            }
        }

        /// <summary>
        /// Reads the listing file when it exists and merges its field and data file names into
        /// elementNames and entityNames without duplicates. XmlResolver is null, so no external
        /// resources are fetched while the file is parsed.
        /// </summary>
        private void GetFileHeader()
        {
            try
            {
                string masterErrorWriter = string.Format(StringTable.ReadStringAt31632Len44(),
                    dataFileDirectory, fName);

                if (FileHelper.FileExists(masterErrorWriter))
                {
                    using (XmlTextReader textReader = new XmlTextReader(masterErrorWriter))
                    {
                        textReader.XmlResolver = null;
                        XmlDocument xmdoc = new XmlDocument();
                        xmdoc.Load(textReader);
                        XmlNodeList xmnodelist_col =
                            xmdoc.GetElementsByTagName(StringTable.ReadStringAt1392Len12());
                        if (xmnodelist_col != null)
                        {
                            foreach (XmlElement node in xmnodelist_col)
                            {
                                if (!elementNames.Contains(node.InnerText))
                                {
                                    elementNames.Add(node.InnerText);
                                }
                            }

                        }
                        XmlNodeList xmnodelist_row =
                            xmdoc.GetElementsByTagName(StringTable.ReadStringAt43156Len28());
                        if (xmnodelist_row != null)
                        {
                            foreach (XmlElement node in xmnodelist_row)
                            {
                                if (!entityNames.Contains(node.InnerText))
                                {
                                    entityNames.Add(node.InnerText);
                                }
                            }

                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt9988Len26(),
                    StringTable.ReadStringAt40134Len28(), ex.Message);
            }
        }
    }
}
