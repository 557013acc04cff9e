// Missing base of the list exporter's metadata file writers (ListExport.ExportWriterBase): the column headers of
// the file, the values of the row being written and the exporter that tracks each metadata entry. The writers
// (XmlMetadataWriter, XlsxMetadataWriter, XmlDtdMetadataWriter, AccessExporter, SpreadsheetExporter) read the same
// state under different names; each name here is the one a writer uses. Their four row steps, which each writer named
// its own way, carry the XML writer's names (the other writers' overrides were renamed to them). The exporter fills
// the headers, sets a row's values and writes the row.
global using ColumnDefinition = RemoteSiteModel.ColumnDefinition;
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using Pelvera.SPListX.Exporting.Model;

namespace ListExport
{
    internal abstract class ExportWriterBase
    {
        private readonly List<FieldSpec> headers = new List<FieldSpec>();
        private readonly List<FieldSpec> columnFields = new List<FieldSpec>();
        private readonly Hashtable rowValues = new Hashtable();
        private readonly List<string> headerNames = new List<string>();
        private readonly List<string> columnKeys = new List<string>();

        internal ExportWriterBase()
        {
        }

        internal ExportWriterBase(IMetadataTracker tracker)
        {
            Parent = tracker;
        }

        public abstract MetadataOptions.MetadataFileType FileType { get; }
        public abstract string FileName { get; }
        public abstract List<AlternateHeader> AlternateHeaders { get; set; }
        public abstract void Open(string filePath, string fileName, string listName, FileMode fileMode, bool overwriteExisting, string insertQuery);
        public abstract void Close();

        /// <summary>Writes the header of the file from the list's columns (after the headers added one by one).</summary>
        internal abstract void WriteRows(IEnumerator columns);
        /// <summary>Starts a row and writes the row's values, one per header.</summary>
        internal abstract void WriteFooter();
        /// <summary>Writes one value into the current row.</summary>
        internal abstract void WriteText(string value);
        /// <summary>Ends the current row.</summary>
        internal abstract void Flush();

        /// <summary>The exporter that records each metadata entry's outcome.</summary>
        internal IMetadataTracker Parent { get; private set; }
        internal IMetadataTracker _tracker { get { return Parent; } }
        internal IMetadataTracker TrackingInfo { get { return Parent; } }
        internal IMetadataTracker qi { get { return Parent; } }

        /// <summary>The headers of the file, in their order.</summary>
        internal List<FieldSpec> UsedHeaders { get { return headers; } }
        internal List<FieldSpec> _formattedColumns { get { return headers; } }
        internal List<FieldSpec> HeaderFields { get { return headers; } }
        internal List<FieldSpec> qg { get { return headers; } }

        /// <summary>The headers as registered for the current table or sheet, in order (rebuilt for a new one).</summary>
        internal List<FieldSpec> ColumnFields { get { return columnFields; } }
        internal List<FieldSpec> qh { get { return columnFields; } }

        /// <summary>The values of the row being written, by header.</summary>
        internal Hashtable ValueOverrides { get { return rowValues; } }
        internal Hashtable _tableDataRow { get { return rowValues; } }
        internal Hashtable headersTL { get { return rowValues; } }
        internal Hashtable CurrentRowValues { get { return rowValues; } }

        /// <summary>Each header name once.</summary>
        internal List<string> ExtraHeaderNames { get { return headerNames; } }
        internal List<string> _listOfHeader { get { return headerNames; } }

        /// <summary>The names of the columns taken into the file.</summary>
        internal List<string> IncludedColumnNames { get { return columnKeys; } }
        internal List<string> _columnKeys { get { return columnKeys; } }

        /// <summary>False where the file already existed and is kept: no header row is written.</summary>
        internal bool IncludeHeaderRow = true;
        internal bool HasHeaders;
        /// <summary>False once the file could not be opened.</summary>
        internal bool _isSuccess = true;
        /// <summary>True when a list (not a library) is exported: the first column links to the item.</summary>
        internal bool IsList;
        /// <summary>The number of the row (or data file) being written.</summary>
        internal int ItemCounter = 1;

        public bool IsReady { get { return _isSuccess; } }

        internal bool OperationResult
        {
            get { return _isSuccess; }
            set { _isSuccess = value; }
        }

        internal bool IsSuccessful
        {
            get { return _isSuccess; }
            set { _isSuccess = value; }
        }

        public int RowNumber
        {
            get { return ItemCounter; }
            set { ItemCounter = value; }
        }

        /// <summary>
        /// Adds a header (a header of the same name is kept once) and registers it as the next column of the
        /// current table.
        /// </summary>
        internal FieldSpec RegisterHeader(FieldSpec header)
        {
            FieldSpec registered = null;
            foreach (FieldSpec existing in headers)
            {
                if (string.Equals(existing.Key, header.Key, StringComparison.OrdinalIgnoreCase))
                {
                    registered = existing;
                    break;
                }
            }
            if (registered == null)
            {
                headers.Add(header);
                registered = header;
            }
            columnFields.Add(registered);
            return registered;
        }

        internal FieldSpec qw(FieldSpec header)
        {
            return RegisterHeader(header);
        }

        internal FieldSpec GetOriginalField(FieldSpec header)
        {
            return RegisterHeader(header);
        }

        /// <summary>Adds a header of the exporter's own (path, dates, status, …) before the list's columns.</summary>
        public FieldSpec AddHeader(string name, string typeName, bool isLink)
        {
            return RegisterHeader(new FieldSpec(name, typeName, isLink));
        }

        /// <summary>The list's columns as the file's header.</summary>
        public void AddColumnHeaders(IEnumerator columns)
        {
            WriteRows(columns);
        }

        /// <summary>The header a column is written under: its alternate name where the task gives one.</summary>
        internal static string ResolveAlternateName(List<AlternateHeader> alternateHeaders, string columnName)
        {
            if (alternateHeaders != null)
            {
                foreach (AlternateHeader header in alternateHeaders)
                {
                    if (header != null && string.Equals(header.ColumnName, columnName, StringComparison.OrdinalIgnoreCase)
                        && !string.IsNullOrEmpty(header.AlternateName))
                        return header.AlternateName;
                }
            }
            return columnName;
        }

        internal static string FindAlternateHeader(List<AlternateHeader> alternateHeaders, string columnName)
        {
            return ResolveAlternateName(alternateHeaders, columnName);
        }

        internal string GetAlternateColumnName(List<AlternateHeader> alternateHeaders, string columnName)
        {
            return ResolveAlternateName(alternateHeaders, columnName);
        }

        internal static string GetHeaderAlternate(List<AlternateHeader> alternateHeaders, string columnName)
        {
            return ResolveAlternateName(alternateHeaders, columnName);
        }

        /// <summary>Sets a value of the row being written.</summary>
        public void SetValue(string header, object value)
        {
            rowValues[header] = value;
        }

        public void SetValue(FieldSpec header, object value)
        {
            rowValues[header.Key] = value;
        }

        /// <summary>Writes the row of the values set, then starts an empty one.</summary>
        public void WriteRow()
        {
            WriteFooter();
            Flush();
            rowValues.Clear();
        }

        // The same row writing under the names the engine ListExporter calls it by.
        public void WriteCell(FieldSpec header, object value)
        {
            SetValue(header, value);
        }

        public void WriteDataRow()
        {
            WriteRow();
        }

        public void WriteValue(string value)
        {
            WriteText(value);
        }

        public void WriteCell(string value)
        {
            WriteText(value);
        }

        public void EndRow()
        {
            WriteRow();
        }

        /// <summary>The number of sub-site levels the exporter's path column leaves out.</summary>
        internal int SubSiteOffset;

        // The row steps under the names the engine's item rows call them by (its xmlHelper): a field of the
        // exporter's own, the row's start with those fields, one value per column, the row's end.
        public void AddField(string header, object value)
        {
            // A field whose header the task left out of the file (null) has no column to go in.
            if (header != null) SetValue(header, value);
        }

        /// <summary>True while the file takes rows (it was opened).</summary>
        internal bool UpdateOnly
        {
            get { return _isSuccess; }
        }

        internal void UpdateStartTag()
        {
            WriteFooter();
        }

        internal void CloseXMLTag()
        {
            Flush();
            rowValues.Clear();
            ItemCounter++;
            HasPendingRowCount = true;
        }

        /// <summary>True when rows were written since the exporter last took the count.</summary>
        internal bool HasPendingRowCount;

        internal int RowCount
        {
            get { return ItemCounter - 1; }
        }

        internal List<string> ColumnList
        {
            get { return columnKeys; }
        }

        /// <summary>Columns the exporter leaves out of the rows.</summary>
        internal readonly List<string> ExcludedColumns = new List<string>();

        /// <summary>The folder path with its trailing separator.</summary>
        internal static string AddSlashtoPath(string path)
        {
            if (string.IsNullOrEmpty(path)) return path;
            return path.EndsWith("\\", StringComparison.Ordinal) || path.EndsWith("/", StringComparison.Ordinal) ? path : path + "\\";
        }

        internal static string lpbwK(string fileName)
        {
            return SanitizeFileName(fileName);
        }

        internal static string GetValidFileName(string fileName)
        {
            return SanitizeFileName(fileName);
        }

        /// <summary>A file name without the characters a file name cannot hold.</summary>
        internal static string SanitizeFileName(string fileName)
        {
            if (fileName == null) return string.Empty;
            foreach (char c in Path.GetInvalidFileNameChars())
                fileName = fileName.Replace(c, '_');
            return fileName;
        }
    }
}
