/*
 * Exports list rows into a single indented XML file whose root element is named after the encoded
 * list name, with one row element per item and one child element per column. A new file gets its
 * XML declaration and root at Open and its end tags at Close. In Append or Open mode, Open seeks
 * back over the file's closing root text so that new rows overwrite it, and Close writes those
 * same bytes back. WriteRows fixes the column names, WriteFooter opens each row and writes its
 * UsedHeaders values, WriteText adds cells in order and Flush ends the row.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;
using RemoteSiteModel;
using CryptoHelper;
using Diagnostics;
using FileSystemHelpers;
using Pelvera.SPListX.Exporting.Model;

namespace ListExport
{
    internal class XmlMetadataWriter : ExportWriterBase
    {
        private List<AlternateHeader> alternateHeaders;
        protected int columnIndex;
        private string fName;
        private string sheetName;
        /// <summary>
        /// Full path of the output file: the output folder joined with the sanitized name and a
        /// fixed extension; FileName returns it.
        /// </summary>
        private string fileName;
        private FileMode fileMode;
        private XmlTextWriter xmlTxtWriter;
        private FileStream documentStrm;
        /// <summary>
        /// UTF-8 bytes of the closing root text; set only in Append or Open mode, and written back
        /// by Close.
        /// </summary>
        private byte[] appendString;
        /// <summary>
        /// Encoded element names in write order; WriteText looks up columnNames[columnIndex], so
        /// this order has to match the order in which cells arrive.
        /// </summary>
        public List<string> columnNames = new List<string>();

        internal XmlMetadataWriter()
            : base()
        {
            fileName = null;
        }

        internal XmlMetadataWriter(IMetadataTracker mfi)
            : base(mfi)
        {
            fileName = null;
        }

        //Destructor
        ~XmlMetadataWriter()
        {
            fileName = null;
        }

        public override string FileName
        {
            get { return fileName; }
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
            string listName, FileMode fileMode, bool overwriteExisting, string insertQuery)
        {
            fName = ExportWriterBase.SanitizeFileName(fileName);
            sheetName = XmlConvert.EncodeName(listName);

            // The file name is sanitized and the list name encoded so that both are valid as a
            // path and as an XML root element name.
            this.fileName = Path.Combine(filePath, string.Concat(fName, StringTable.ReadStringAt8238Len8()));

            this.fileMode = fileMode;

            try
            {
                if (fileMode == FileMode.CreateNew)
                {
                    if (!FileHelper.FileExists(this.fileName))
                    {
                        xmlTxtWriter = new XmlTextWriter(OpenAStreamWriter(this.fileName, false));
                        xmlTxtWriter.Formatting = Formatting.Indented;
                        xmlTxtWriter.WriteStartDocument();
                        xmlTxtWriter.WriteStartElement(sheetName);
                        Parent.MetadataRemarks = StringTable.StatusOk();
                    }
                    else if (overwriteExisting)
                    {
                        xmlTxtWriter = new XmlTextWriter(OpenAStreamWriter(this.fileName, false));
                        xmlTxtWriter.Formatting = Formatting.Indented;
                        xmlTxtWriter.WriteStartDocument();
                        xmlTxtWriter.WriteStartElement(sheetName);
                        Parent.MetadataRemarks = StringTable.StatusOverwritten();
                    }
                    else
                    {
                        // No writer is created here, so this run has no open file and only the
                        // status remark reports that it exists.
                        IncludeHeaderRow = false;
                        Parent.MetadataRemarks = StringTable.StatusAlreadyExists();
                    }
                }
                else
                {
                    // The text is encoded in UTF-8 so that its byte length matches what sits at
                    // the end of the file; this requires the file to end with exactly these bytes.
                    appendString = Encoding.UTF8.GetBytes(string.Format(
                        StringTable.ReadStringAt8044Len12(), sheetName));
                    // OpenWrite does not truncate, so writing from the seek point onward
                    // overwrites the old closing text and then extends the file.
                    documentStrm = File.OpenWrite(this.fileName);
                    // For example, with a 12-byte closing text in a 500-byte file, writing starts
                    // at offset 488.
                    documentStrm.Seek(-appendString.Length, SeekOrigin.End);
                    xmlTxtWriter = new XmlTextWriter(documentStrm, Encoding.UTF8);
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt7764Len34(),
                    StringTable.OpenMethodName(), ex.Message);
            }
        }

        /// <summary>
        /// To Close XML File
        /// </summary>
        public override void Close()
        {
            try
            {
                // The XML writer is flushed before raw bytes go to its base stream, so the
                // buffered rows land ahead of the restored closing text.
                if (fileMode == FileMode.Append || fileMode == FileMode.Open)
                {
                    xmlTxtWriter.Flush();
                    xmlTxtWriter.BaseStream.Write(appendString, 0, appendString.Length);
                    xmlTxtWriter.Flush();
                    xmlTxtWriter.Close();
                }
                else
                {
                    // New files close the root element and the document through the writer itself.
                    xmlTxtWriter.WriteEndElement();
                    xmlTxtWriter.WriteEndDocument();
                    xmlTxtWriter.Flush();
                    xmlTxtWriter.Close();
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt7764Len34(),
                    StringTable.CloseMethodName(), ex.Message);
            }
        }

        /// <summary>
        /// Writes Xml headers
        /// </summary>
        /// <param name="iEnum"></param>
        internal override void WriteRows(IEnumerator iEnum)
        {
            FieldSpec altHeaderObj = null;
            string columnName = null;
            ColumnDefinition mdfi = null;

            try
            {
                if (iEnum != null)
                {
                    if (UsedHeaders != null && UsedHeaders.Count > 0)
                    {
                        for (int iEntLoop = 0; iEntLoop < UsedHeaders.Count; iEntLoop++)
                        {
                            columnName = UsedHeaders[iEntLoop].Key;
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
                                altHeaderObj = RegisterHeader(new FieldSpec(headerValue, mdfi.GetFieldName()));

                                columnNames.Add(XmlConvert.EncodeLocalName(altHeaderObj.Key));

                                IncludedColumnNames.Add(altHeaderObj.Key);
                            }
                            catch (Exception tmpEx)
                            {
                                // A failure drops only this column, so every later column's
                                // ordinal moves down by one.
                                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt7764Len34(),
                                StringTable.ReadStringAt6830Len52(), tmpEx.Message);
                            }
                        }
                    }
                }

                if (fileMode == FileMode.CreateNew)
                {
                    // With no enumerator, the names come from IncludedColumnNames as they stand;
                    // other FileMode values add nothing.
                    if (iEnum == null)
                    {
                        foreach (string col in IncludedColumnNames)
                        {
                            columnNames.Add(XmlConvert.EncodeLocalName(col));
                        }
                    }
                }
                else if (fileMode == FileMode.Open || fileMode == FileMode.Append)
                {
                    if (iEnum == null)
                    {
                        foreach (string col in IncludedColumnNames)
                        {
                            columnNames.Add(XmlConvert.EncodeLocalName(col));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt7764Len34(),
                    StringTable.WriteRowsMethodName(), ex.Message);
            }
        }

        /// <summary>
        /// The row element is started outside the try, so a failure there reaches the caller
        /// instead of the log. UsedHeaders values are written first, in header order, and a null
        /// value becomes an empty element.
        /// </summary>
        internal override void WriteFooter()
        {
            xmlTxtWriter.WriteStartElement(StringTable.ReadStringAt676Len8());

            object colVal = null;
            columnIndex = 0;

            try
            {
                if (UsedHeaders != null && UsedHeaders.Count > 0 && ValueOverrides != null)
                {
                    for (int iEntLoop = 0; iEntLoop < UsedHeaders.Count; iEntLoop++)
                        {
                            colVal = ValueOverrides[UsedHeaders[iEntLoop].Key];
                            WriteText(colVal != null ? colVal.ToString() : "");
                        }
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt7764Len34(),
                    StringTable.WriteFooterMethodName(), ex.Message);
            }
        }

        /// <summary>
        /// Writes one cell as an element named by the next entry in columnNames; columnIndex
        /// advances even on failure. Any exception, including an ordinal past the end of the list,
        /// sets a mismatch remark and calls Parent.TrackMetadata.
        /// </summary>
        internal override void WriteText(string cellValue)
        {
            bool flush = false;
            int ordinal = columnIndex++;
            string error = string.Empty;

            Parent.MetadataRemarks = "";

            try
            {
                try
                {
                    xmlTxtWriter.WriteElementString(columnNames[ordinal], cellValue);
                    flush = true;
                }
                catch (Exception ex)
                {
                    error = string.Format(StringTable.ValueMismatchFormat(),
                    FilterFormatter.Unescape(cellValue), ex.Message);

                    Parent.MetadataRemarks = error;
                    LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt7764Len34(),
                        StringTable.WriteTextMethodName(), error);
                }
            }
            finally
            {
                if (!flush)
                    Parent.TrackMetadata();
            }
        }

        /// <summary>
        /// Only ends the row element; the text reaches disk when the writer's buffer fills or at
        /// Close.
        /// </summary>
        internal override void Flush()
        {
            xmlTxtWriter.WriteEndElement();
        }

        public override Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType FileType
        {
            get { return Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XML; }
        }

        /// <summary>
        /// Returns null instead of throwing when the file cannot be opened, and logs the message,
        /// the path and the append flag.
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
                LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt7764Len34(),
                    StringTable.ReadStringAt16232Len36(), 
                    new object[] { ex.Message, filePath, blAppend });
            }
            return rtnStreamWriter;
        }
    }
}
