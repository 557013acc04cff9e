/*
 * Exports rows to an XML file, either starting a new document or extending an existing one.
 * BeginDocument writes the declaration and opens the root element, while OpenForAppend places a
 * writer just before the file's closing root tag instead. SetColumnNames supplies headers, and
 * WriteRows emits one element per row with one child per field. EndDocument writes back the saved
 * closing tag in append mode and closes the file. One of the two opening calls must come first.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Collections.Generic;
using Pelvera.SPListX.Exporting.Model;
using App.Resources;
using Diagnostics2;

namespace ExcelExport
{
    /// <summary>
    /// Writes rows as XML elements under a root element named from RootName. A later run can reopen the
    /// file and add rows in front of the root's closing tag.
    /// </summary>
    internal class XmlExportWriter : MetadataFileWriters.ExportSession
    {
        /// <summary>
        /// UTF-8 bytes of the root's closing tag, set only by OpenForAppend. EndDocument writes
        /// them back after the appended rows.
        /// </summary>
        byte[] closingTag;
        XmlTextWriter writer;

        List<string> columnNames;

        public XmlExportWriter(string name, string path, ExportApi.ExportOptions options) : base(name, path, StringTable.κ(), options) { }

        internal override void BeginDocument()
        {
            try
            {
                writer = new XmlTextWriter(OpenWriter(false));
                writer.Formatting = Formatting.Indented;
                writer.WriteStartDocument();
                // EncodeName keeps RootName valid as an element name; for example, "My List"
                // becomes "My_x0020_List".
                writer.WriteStartElement(XmlConvert.EncodeName(RootName));
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(System.Guid.Empty, StringTable.DecodeAt9290Len26(), StringTable.DecodeAt4228Len28(), new string[] { ex.Message }); }
        }

        StreamWriter OpenWriter(bool append)
        {
            StreamWriter streamWriter = null;
            try
            {
                streamWriter = FileSystem.LongPathFile.OpenStreamWriter(OutputPath, append, System.Text.Encoding.UTF8);
            }
            catch (Exception ex) { streamWriter = null; DiagnosticLogger.GetActiveLogWriter().WriteError(System.Guid.Empty, StringTable.DecodeAt9290Len26(), StringTable.DecodeAt8798Len36(), new string[] { ex.Message }); }
            return (streamWriter);
        }

        internal override void OpenForAppend()
        {
            try
            {
                closingTag = System.Text.Encoding.UTF8.GetBytes(string.Format(StringTable.DecodeAt13790Len12(), XmlConvert.EncodeName(RootName)));
                var stream = System.IO.File.OpenWrite(OutputPath);
                // File.OpenWrite starts at the beginning of the existing file, so the stream is
                // moved back by the tag's length and new rows overwrite the closing tag. This
                // requires the file to end exactly with those bytes.
                stream.Seek(-closingTag.Length, SeekOrigin.End);
                writer = new XmlTextWriter(stream, System.Text.Encoding.UTF8);
                writer.Formatting = Formatting.Indented;
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(System.Guid.Empty, StringTable.DecodeAt22734Len64(), StringTable.DecodeAt30602Len36(), new string[] { ex.Message }); }
        }

        internal override void SetColumnNames(List<string> names)
        {
            // Names are read by index in step with fieldKeys, so this must be set before WriteRows
            // and hold an entry for each field key.
            columnNames = names;
        }

        internal override void WriteRows(Dictionary<string, Dictionary<string, string>> rows, List<string> fieldKeys)
        {
            try
            {
                var fieldCount = fieldKeys.Count;
                foreach (var row in rows)
                {
                    // The row element is ended below even when writing its fields fails, which
                    // keeps the XML balanced. The row's dictionary key is not written.
                    writer.WriteStartElement(StringTable.м());
                    try
                    {
                        if (row.Value != null)
                        {
                            var values = row.Value;

                            for (int index = 0; index <= fieldCount - 1; index++)
                            {
                                try
                                {
                                    var fieldKey = fieldKeys[index];
                                    var columnName = columnNames[index];

                                    string value = "";
                                    // A missing field leaves value null, and WriteElementString
                                    // then writes an empty element. DecodeName turns _xHHHH_
                                    // escapes back into characters.
                                    values.TryGetValue(fieldKey, out value);

                                    value = XmlConvert.DecodeName(value);
                                    var header = columnName;

                                    if (ExportTasks.SharePointListExporter.TaskSettings.AlternateHeaders.Count > 0)
                                    {
                                        foreach (AlternateHeader alternate in ExportTasks.SharePointListExporter.TaskSettings.AlternateHeaders)
                                        {
                                            // An alternate name replaces the header when its
                                            // trimmed ColumnName matches the header
                                            // case-insensitively; the trim is written back onto
                                            // the shared settings. The first test renames one
                                            // fixed header without ending the loop, so a later
                                            // exact match can rename it again.
                                            alternate.ColumnName = alternate.ColumnName.Trim();
                                            if (string.Equals(alternate.ColumnName, StringTable.ReadText217(), System.StringComparison.InvariantCultureIgnoreCase) && string.Equals(header, StringTable.DecodeAt1790Len34(), System.StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                header = alternate.AlternateName;
                                            }
                                            if (header.Equals(alternate.ColumnName, System.StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                header = alternate.AlternateName;
                                                break;
                                            }
                                        }
                                    }
                                    writer.WriteElementString(XmlConvert.EncodeLocalName(header), value);
                                }
                                catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteLine(System.Guid.NewGuid(), StringTable.DecodeAt22734Len64(), StringTable.DecodeAt34748Len46(), new string[] { StringTable.DecodeAt30262Len34(), RootName, ex.Message }); }
                            }
                        }
                    }

                    catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteLine(System.Guid.NewGuid(), StringTable.DecodeAt22734Len64(), StringTable.DecodeAt34748Len46(), new string[] { StringTable.DecodeAt3860Len32(), RootName, ex.Message, ex.StackTrace }); }
                    writer.WriteEndElement();
                }
            }
            catch (Exception ex) { DiagnosticLogger.GetActiveLogWriter().WriteError(System.Guid.Empty, StringTable.DecodeAt22734Len64(), StringTable.DecodeAt34748Len46(), new string[] { ex.Message }); }
        }

        internal override void EndDocument()
        {
            // A writer that never opened is null and one already closed is skipped, so this call
            // is harmless after a failure.
            if (writer != null && writer.WriteState != WriteState.Closed)
            {
                // Flushing first pushes buffered rows to the stream, so the restored tag lands
                // after them. For a new document closingTag is null, and Close completes the root
                // element left open by BeginDocument.
                writer.Flush();

                if (closingTag != null)
                {
                    writer.BaseStream.Write(closingTag, 0, closingTag.Length);
                }
                writer.Flush();
                writer.Close();
            }
        }
    }
}
