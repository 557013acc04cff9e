/*
 * Writes exported list rows to a CSV file through a FileStream and StreamWriter pair kept in
 * fields. CreateFile starts a fresh file, and OpenForAppend reopens it for appending. WriteHeader
 * and WriteRows reopen with FileMode.Open when a handle is missing, so the file must already
 * exist. Header names are renamed from the alternate-header settings and XML-decoded, and cells
 * are written in header order so each column lines up with its heading. CloseFile releases and
 * nulls both handles. Every file error is logged, not thrown.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Xml;
using Converters;
using Diagnostics2;
using App.Resources;
using ExportApi;
using MetadataFileWriters;
using ExportTasks;
using Pelvera.SPListX.Exporting.Model;

namespace ExcelExport
{
    internal class CsvFileExportWriter : ExportSession
    {
        // Fields
        internal FileStream fileStream;
        internal StreamWriter writer;

        // Methods
        public CsvFileExportWriter(string name, string path, ExportOptions options)
            : base(name, path, StringTable.DecodeAt5674Len8(), options)
        {
        }

        internal override void CreateFile()
        {
            try
            {
                // The old file is deleted first. Otherwise OpenOrCreate would keep the bytes of a
                // longer earlier file past the new end.
                if (File.Exists(OutputPath))
                {
                    File.Delete(OutputPath);
                }
                // FileShare.Read lets other readers open the file while it is being written.
                this.fileStream = new FileStream(OutputPath, FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read);
                this.writer = new StreamWriter(this.fileStream);
            }
            catch (Exception exception)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.DecodeAt5452Len64(), StringTable.DecodeAt4228Len28(), new string[] { exception.Message.ToString() });
            }
        }

        internal override void OpenForAppend()
        {
            try
            {
                // Existing handles are reused, so a second call does not open the same file twice.
                if ((this.writer == null) || (this.fileStream == null))
                {
                    this.fileStream = new FileStream(OutputPath, FileMode.Append, FileAccess.Write);
                    this.writer = new StreamWriter(this.fileStream);
                }
            }
            catch (Exception exception)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.DecodeAt5452Len64(), StringTable.DecodeAt30602Len36(), new string[] { exception.Message.ToString() });
            }
        }

        internal override void WriteHeader(List<string> headers)
        {
            try
            {
                if ((this.writer == null) || (this.fileStream == null))
                {
                    // FileMode.Open starts at position 0, so the header is written at the start of
                    // the file. A missing file throws and is only logged.
                    this.fileStream = new FileStream(OutputPath, FileMode.Open);
                    this.writer = new StreamWriter(this.fileStream);
                }
                int num = headers.Count;
                for (int i = 0; i <= (num - 1); i++)
                {
                    string text = string.Empty;
                    string text2 = headers[i];
                    text = text2;
                    // Both text2 and text take the suffix, so the alternate-header matching below
                    // compares against the suffixed name.
                    if (text2.Equals(StringTable.ReadText217(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        text2 = text2 + StringTable.DecodeAt1808Len16();
                        text = text2;
                    }
                    string str2 = string.Empty;
                    if (SharePointListExporter.TaskSettings.AlternateHeaders.Count > 0)
                    {
                        foreach (AlternateHeader header in SharePointListExporter.TaskSettings.AlternateHeaders)
                        {
                            // The trim changes the shared settings object in place, so later
                            // headers and calls see the trimmed name.
                            header.ColumnName = header.ColumnName.Trim();
                            // This special case does not break out of the loop, so a later exact
                            // match on text2 can still replace the name it sets.
                            if (string.Equals(header.ColumnName, StringTable.ReadText217(), StringComparison.InvariantCultureIgnoreCase)
                                && string.Equals(text2, StringTable.DecodeAt1790Len34(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                text = header.AlternateName;
                            }
                            // The first exact match in list order wins and ends the search.
                            if (text2.Equals(header.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                text = header.AlternateName;
                                break;
                            }
                        }
                    }
                    // DecodeName turns _xHHHH_ escapes back into characters. For example,
                    // Due_x0020_Date becomes Due Date.
                    str2 = XmlConvert.DecodeName(text);
                    // A header that decodes to an empty string writes no cell at all.
                    if (str2 != "")
                    {
                        // The separator follows every cell, including the last, so each line ends
                        // with a separator before the line break.
                        this.writer.Write(TextConverter.EscapeCsvCell(str2.Trim()) + StringTable.Θ());
                    }
                }
                writer.WriteLine();
                writer.Flush();
            }
            catch (Exception exception)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.DecodeAt5452Len64(), StringTable.DecodeAt1164Len52(), new string[] { exception.Message.ToString() });
            }
        }

        internal override void WriteRows(Dictionary<string, Dictionary<string, string>> items, List<string> headers)
        {
            try
            {
                if ((this.fileStream == null) || (this.writer == null))
                {
                    this.fileStream = new FileStream(OutputPath, FileMode.Open);
                    this.writer = new StreamWriter(this.fileStream);
                }
                int count = headers.Count;
                foreach (KeyValuePair<string, Dictionary<string, string>> pair in items)
                {
                    try
                    {
                        // An entry with a null value writes no line and is not counted.
                        if (pair.Value != null)
                        {
                            Dictionary<string, string> dictionary = pair.Value;
                            for (int j = 0; j <= (count - 1); j++)
                            {
                                // A cell that throws is logged and skipped, and the rest of the
                                // row is still written.
                                try
                                {
                                    string key = headers[j];
                                    string value = "";
                                    dictionary.TryGetValue(key, out value);
                                    value = XmlConvert.DecodeName(value);
                                    // A missing key leaves value null. Turning null into an empty
                                    // cell keeps one cell per header.
                                    if (value == null)
                                    {
                                        value = "";
                                    }
                                    this.writer.Write(TextConverter.EscapeCsvCell(value.Trim()) + StringTable.Θ());
                                }
                                catch (Exception exception)
                                {
                                    DiagnosticLogger.GetActiveLogWriter()
                                        .WriteError(Guid.NewGuid(), StringTable.DecodeAt208Len64(), StringTable.DecodeAt34748Len46(), new string[] { exception.Message.ToString() });
                                }
                            }
                            // Counts rows written across every WriteRows call on this instance.
                            this.rowCount++;
                            this.writer.WriteLine();
                            // Flushing after each row keeps the finished rows on disk if a later
                            // row fails.
                            this.writer.Flush();
                        }
                    }
                    catch (Exception exception2)
                    {
                        // A failure at row level is logged under a new GUID, and the loop moves on
                        // to the next item.
                        DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.NewGuid(), StringTable.DecodeAt208Len64(), StringTable.DecodeAt34748Len46(), new string[] { StringTable.DecodeAt3860Len32(), exception2.Message.ToString() });
                    }
                }
                this.writer.Flush();
            }
            catch (Exception exception3)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.DecodeAt208Len64(), StringTable.DecodeAt34748Len46(), new string[] { exception3.Message.ToString() });
            }
        }

        internal override void CloseFile()
        {
            // Both the writer and the stream are disposed. The fields are reset to null, so a
            // later write reopens the file.
            if ((this.writer != null))
            {
                this.writer.Close();
                this.writer.Dispose();
                this.writer = null;
            }
            if ((this.fileStream != null))
            {
                this.fileStream.Close();
                this.fileStream.Dispose();
                this.fileStream = null;
            }
        }

        /// <summary>
        /// Incremented only in WriteRows, once per written row.
        /// </summary>
        private uint rowCount;
    }
}
