// The metadata file writer base MetadataFileWriters.ExportSession (missing from the first commit), written from its callers in
// 014. The CSV, XML and spreadsheet writers each override the create, append, header and close steps under the
// names of their own version (CreateFile/BeginDocument/BeginWorkbook, ...); the callers call the steps under the
// names of theirs (Create/CreateDocument, OpenForAppend/__nd565..., Initialize/__n3490..., WriteColumnHeaders/__n90dd...,
// CloseWriter/__n2372...). Each step here runs every writer-side name, of which a writer overrides one.
// ItemExporter6 calls the same class FileMetadataWriter (its workbook MetadataStream = SpreadsheetWriter2).
using System.Collections.Generic;
using System.Threading.Tasks;
using ExcelExport;
using Pelvera.SPListX.Exporting.Model;

namespace MetadataFileWriters
{
    internal abstract class ExportSession
    {
        /// <summary>The list's name: the XML root element.</summary>
        internal readonly string RootName;

        /// <summary>The file being written.</summary>
        internal readonly string OutputPath;

        /// <summary>The file extension of this format.</summary>
        internal readonly string FileExtension;

        protected readonly ExportApi.ExportOptions List;

        protected ExportSession(string name, string path, string extension, ExportApi.ExportOptions list)
        {
            RootName = name;
            OutputPath = path;
            FileExtension = extension;
            List = list;
        }

        internal string WriterPath => OutputPath;

        internal string FilePath => OutputPath;

        internal string Extension => FileExtension;

        /// <summary>The list's columns, for the writers that type their cells.</summary>
        protected IList<ExportApi.ExportContext2> ColumnTypes => List?.GetFields();

        /// <summary>The writer for the metadata format: CSV, XML, else a spreadsheet in the given workbook.</summary>
        internal static ExportSession Open(string path, MetadataOptions.MetadataFileType format, SpreadsheetWriter2 workbook, string name, ExportApi.ExportOptions list)
        {
            switch (format)
            {
                case MetadataOptions.MetadataFileType.CSV:
                    return new CsvFileExportWriter(name, path, list);
                case MetadataOptions.MetadataFileType.XML:
                    return new XmlExportWriter(name, path, list);
                default:
                    return new SpreadsheetWriter(name, path, workbook, list);
            }
        }

        internal static ExportSession OpenWriter(string path, MetadataOptions.MetadataFileType format, SpreadsheetWriter2 workbook, string name, ExportApi.ExportOptions list) => Open(path, format, workbook, name, list);

        internal void Create()
        {
            CreateFile();
            BeginDocument();
            BeginWorkbook();
        }

        internal void CreateDocument() => Create();

        /// <summary>Reopens the copied file to add rows; the spreadsheet writer does it in EndWorkbook.</summary>
        internal virtual void OpenForAppend() => EndWorkbook();

        internal void ReopenForAppend() => OpenForAppend();

        internal void Initialize() => BeginSheet();

        internal void StartSheet() => Initialize();

        internal void WriteColumnHeaders(List<string> columns)
        {
            WriteHeader(columns);
            SetColumnNames(columns);
        }

        internal void WriteHeaderRow(List<string> columns) => WriteColumnHeaders(columns);

        internal abstract void WriteRows(Dictionary<string, Dictionary<string, string>> rows, List<string> columns);

        /// <summary>The rows, as the list exporter's metadata stage writes them.</summary>
        internal Task WriteRowsAsync(Dictionary<string, Dictionary<string, string>> rows, List<string> columns)
        {
            WriteRows(rows, columns);
            return Task.CompletedTask;
        }

        internal virtual void CloseWriter()
        {
            CloseFile();
            EndDocument();
        }

        internal void FinishWriting() => CloseWriter();

        /// <summary>The writers write through at once; nothing is held back.</summary>
        internal Task FlushAsync() => Task.CompletedTask;

        internal virtual void CreateFile() { }
        internal virtual void BeginDocument() { }
        internal virtual void BeginWorkbook() { }
        internal virtual void EndWorkbook() { }
        internal virtual void BeginSheet() { }
        internal virtual void WriteHeader(List<string> columns) { }
        internal virtual void SetColumnNames(List<string> columns) { }
        internal virtual void CloseFile() { }
        internal virtual void EndDocument() { }
    }
}
