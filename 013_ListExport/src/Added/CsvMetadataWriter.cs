// The list exporter's CSV metadata writer (ListExport.CsvMetadataWriter, called by the engine ListExporter and
// declared nowhere): one header line of the file's columns, then one line per row, values separated by the
// culture's list separator and quoted where they hold a separator, quote or line break. Written after the XML writer
// beside it, on the same ExportWriterBase steps.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Pelvera.SPListX.Exporting.Model;

namespace ListExport
{
    internal class CsvMetadataWriter : ExportWriterBase
    {
        private List<AlternateHeader> alternateHeaders;
        private string fileName;
        private StreamWriter writer;
        private readonly string separator = new ExportHostModel.ExportClient().GetListSeparator();
        private readonly List<string> line = new List<string>();

        internal CsvMetadataWriter(IMetadataTracker tracker)
            : base(tracker)
        {
        }

        public override string FileName
        {
            get { return fileName; }
        }

        public override List<AlternateHeader> AlternateHeaders
        {
            get { return alternateHeaders; }
            set { alternateHeaders = value; }
        }

        public override MetadataOptions.MetadataFileType FileType
        {
            get { return MetadataOptions.MetadataFileType.CSV; }
        }

        /// <summary>Creates the file (or appends to it: no header line then); an existing file is kept unless overwritten.</summary>
        public override void Open(string filePath, string fileName, string listName, FileMode fileMode, bool overwriteExisting, string insertQuery)
        {
            this.fileName = Path.Combine(filePath, SanitizeFileName(fileName) + ".csv");
            bool exists = File.Exists(this.fileName);
            if (fileMode == FileMode.CreateNew && exists && !overwriteExisting)
            {
                IncludeHeaderRow = false;
                _isSuccess = false;
                return;
            }
            bool append = fileMode != FileMode.CreateNew && exists;
            IncludeHeaderRow = !append;
            writer = new StreamWriter(this.fileName, append, Encoding.UTF8);
        }

        public override void Close()
        {
            if (writer != null)
            {
                writer.Flush();
                writer.Close();
                writer = null;
            }
        }

        /// <summary>The header line: the headers added so far, then the list's columns under their alternate names.</summary>
        internal override void WriteRows(IEnumerator columns)
        {
            if (columns != null)
            {
                while (columns.MoveNext())
                {
                    ColumnDefinition column = columns.Current as ColumnDefinition;
                    if (column == null) continue;
                    string header = ResolveAlternateName(alternateHeaders, column.GetColumnName());
                    FieldSpec spec = RegisterHeader(new FieldSpec(header, column.GetFieldName()));
                    IncludedColumnNames.Add(spec.Key);
                }
            }
            if (writer != null && IncludeHeaderRow)
            {
                List<string> names = new List<string>();
                foreach (FieldSpec header in UsedHeaders) names.Add(Quote(header.Key));
                writer.WriteLine(string.Join(separator, names.ToArray()));
            }
        }

        /// <summary>
        /// Starts a line with the values of the exporter's own headers; the list's columns follow, one WriteText
        /// each, as the exporter's item rows write them.
        /// </summary>
        internal override void WriteFooter()
        {
            line.Clear();
            foreach (FieldSpec header in UsedHeaders)
            {
                if (IncludedColumnNames.Contains(header.Key)) continue;
                object value = ValueOverrides[header.Key];
                WriteText(value != null ? value.ToString() : string.Empty);
            }
        }

        internal override void WriteText(string value)
        {
            line.Add(Quote(value));
        }

        /// <summary>Ends the line.</summary>
        internal override void Flush()
        {
            if (writer != null)
            {
                writer.WriteLine(string.Join(separator, line.ToArray()));
            }
            line.Clear();
        }

        private string Quote(string value)
        {
            value = value ?? string.Empty;
            if (value.IndexOf(separator, StringComparison.Ordinal) >= 0 || value.IndexOfAny(new[] { '"', '\r', '\n' }) >= 0)
                return "\"" + value.Replace("\"", "\"\"") + "\"";
            return value;
        }
    }
}
