using System.Collections.Generic;
using System.Data;
using System.Linq;
using DocumentTools;
using Pelvera.Windows.Application.Data;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// The task as the page reader of its text sources (IReadPage, which nothing implemented): the item list reads its
    /// batch or item file through it (ItemsToImport.Read), and the wizard's preview and the activity viewer hand the
    /// task on as their PagewiseReader to page through the content or metadata file (ReadAsPage, then ContentTable).
    /// Lines, counts and values come from the shared readers of delimited files (DocumentTools.MetadataFileHelper,
    /// TextReader of 017) with the product's text delimiter. A page read through IReadPage is its ContentTable; the
    /// task's own ContentTable stays its item list (TaskSettings.Mapping).
    /// </summary>
    public partial class TaskSettings : IReadPage
    {
        private DataTable _contentPage;
        private DataTable _metadataTable;

        /// <summary>The metadata file of the task's mapping (Metadata.MetadataFile).</summary>
        public string MetadataFileName
        {
            get { return Metadata.MetadataFile; }
            set { Metadata.MetadataFile = value; }
        }

        public string MetadataSheetName
        {
            get { return Metadata.MetadataSheet; }
            set { Metadata.MetadataSheet = value; }
        }

        /// <summary>The rows of the metadata file, as IsValidMetadataTable counted them.</summary>
        public long TotalMeatadataCount { get; private set; }

        /// <summary>
        /// Checks the metadata file of the task's mapping and counts its rows (TotalMeatadataCount). A text file (.csv,
        /// .txt) is checked and counted by the program's own reader of delimited files, as the run reads it
        /// (ReadMetadataFile); a workbook goes through the OLE DB check.
        /// </summary>
        public bool IsValidMetadataTable()
        {
            long recordCount;
            string extension = System.IO.Path.GetExtension(MetadataFileName ?? string.Empty).ToLowerInvariant();
            if (extension == ".csv" || extension == ".txt")
            {
                // Throws with the reader's message when the file is missing or has no header.
                MetadataFileHelper.LoadMetadataTable(MetadataFileName, MetadataSheetName, true);
                TotalMeatadataCount = GetFileLinesCount(MetadataFileName);
                return true;
            }
            bool isValid = IsValidMetadataTable(MetadataFileName, MetadataSheetName, out recordCount);
            TotalMeatadataCount = recordCount;
            return isValid;
        }

        string IReadPage.ReimportItemsFileName
        {
            get { return ReimportItemsFileName; }
            set { ReimportItemsFileName = value; }
        }

        string IReadPage.ReimportActivityFileName
        {
            get { return ReimportActivityFileName; }
            set { ReimportActivityFileName = value; }
        }

        string IReadPage.ReimportErrorActivityFileName
        {
            get { return ReimportErrorActivityFileName; }
            set { ReimportErrorActivityFileName = value; }
        }

        public bool isBatchFileUsedAsMetadataFile { get; set; }

        /// <summary>The page of the content file that ReadAsPage read last.</summary>
        DataTable IReadPage.ContentTable
        {
            get { return _contentPage; }
        }

        /// <summary>The rows of the metadata file that ReadMetadataFile or ReadMetadataFileAsPage read last.</summary>
        public DataTable MetadataTable
        {
            get { return _metadataTable; }
        }

        /// <summary>The number of rows (lines after the header) of the content file.</summary>
        public long TotalSourceCount
        {
            get { return GetFileLinesCount(ContentFileName); }
        }

        /// <summary>Reads count rows of the content file from the row startIndex (1 is the first after the header).</summary>
        public void ReadAsPage(int startIndex, int count)
        {
            _contentPage = ReadPage(ContentFileName, startIndex, count);
        }

        public void ReadMetadataFileAsPage(int startIndex, int count)
        {
            _metadataTable = ReadPage(MetadataFileName, startIndex, count);
        }

        /// <summary>Reads the first count rows of the metadata file.</summary>
        public void ReadMetadataFile(int count)
        {
            _metadataTable = ReadPage(MetadataFileName, 1, count);
        }

        private static DataTable ReadPage(string path, int startIndex, int count)
        {
            string errorMessage = string.Empty;
            // The shared reader stops a page of more than one row at the rows it counted last: count this file first.
            if (count > 1)
                TextReader.GetFileLinesCount(path, ref errorMessage);
            return TextReader.GetCSVMetadataTable(path, new ProductSettings().JetTextDelimiter, startIndex, count, ref errorMessage);
        }

        public int GetFileLinesCount(string path)
        {
            return MetadataFileHelper.CountDataRows(path);
        }

        /// <summary>The lines at the given numbers (1 is the first line after the header).</summary>
        public IEnumerable<string> GetFileLines(string fileName, IEnumerable<int> lineIndices)
        {
            return MetadataFileHelper.ReadRowsByNumber(fileName, lineIndices);
        }

        /// <summary>All the lines of the file after the header.</summary>
        public IEnumerable<string> GetFileLines(string fileName)
        {
            return GetFileLines(fileName, Enumerable.Range(1, GetFileLinesCount(fileName)));
        }

        /// <summary>The values of one line, split at the product's text delimiter outside quotes.</summary>
        public string[] GetEntityValues(string line)
        {
            return MetadataFileHelper.ParseDelimitedLine(line);
        }
    }
}
