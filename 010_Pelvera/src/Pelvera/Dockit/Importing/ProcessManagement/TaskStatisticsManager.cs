// The run's statistics (missing from the first commit), written from TaskRunner's calls (TaskRunner.ConstructorsAndPhases creates, fills
// and saves it as TaskStatus.xml in the run's folder; TaskRunner.TargetConnectAndMigration adds each target library's source totals; the
// runner's Increment* counters add what each file and folder came to), in the XElement style of TaskLibrariesManager
// and TaskEntriesManager beside it. RunTask (TaskRunner.RunAndCancelTask) adds the run's result when it knows it.
using System;
using System.Linq;
using System.Xml.Linq;
using static Pelvera.Windows.Application.Logging.ErrorLog;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>What the sources of one destination hold (files, folders, bytes).</summary>
    public class SourceStatisticsDetails
    {
        public string DestinationURL { get; set; } = string.Empty;
        public double TotalFile { get; set; }
        public double TotalFolder { get; set; }
        public double TotalSize { get; set; }
    }

    /// <summary>The statistics of a run: per target library the source totals and the results, and the run's summary.</summary>
    class TaskStatisticsManager
    {
        private string _taskStatisticsPath = string.Empty;
        private XElement _statistics;

        /// <summary>Must be called before the libraries are added.</summary>
        internal void Create()
        {
            _statistics = new XElement("TaskStatistics");
        }

        /// <summary>The library element of the URL (case ignored), added at its first use.</summary>
        private XElement Library(string libraryUrl)
        {
            XElement library = _statistics.Elements("Library").FirstOrDefault(item =>
                string.Equals((string)item.Attribute("Url"), libraryUrl, StringComparison.InvariantCultureIgnoreCase));
            if (library == null)
            {
                library = new XElement("Library", new XAttribute("Url", libraryUrl ?? string.Empty),
                    new XAttribute("TotalFile", 0), new XAttribute("TotalFolder", 0), new XAttribute("TotalSize", 0));
                _statistics.Add(library);
            }
            return library;
        }

        /// <summary>Adds the source totals of a destination to its library's totals.</summary>
        internal void AddSourceDetails(string libraryUrl, SourceStatisticsDetails details)
        {
            try
            {
                XElement library = Library(libraryUrl);
                Add(library, "TotalFile", details.TotalFile);
                Add(library, "TotalFolder", details.TotalFolder);
                Add(library, "TotalSize", details.TotalSize);
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog("TaskStatisticsManager", "AddSourceDetails", ex.Message);
            }
        }

        /// <summary>Counts one result (FilesImported, FileErrors, FoldersIgnored …) of the library, with its size.</summary>
        internal void AddResult(string libraryUrl, string counter, double size)
        {
            try
            {
                XElement library = Library(libraryUrl);
                Add(library, counter, 1);
                Add(library, counter + "Size", size);
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog("TaskStatisticsManager", "AddResult", ex.Message);
            }
        }

        private static void Add(XElement element, string attribute, double amount)
        {
            XAttribute value = element.Attribute(attribute);
            element.SetAttributeValue(attribute, (value == null ? 0 : double.Parse(value.Value)) + amount);
        }

        /// <summary>Records the summary of the run.</summary>
        internal void CreateTaskProcess(bool doesContainMetadataExtractionError, int importErrors, string doesBatchFileExists,
            string doesMetadataFileExists, bool isNamingRuleDeleted, string fileNamingRuleDetails, string folderNamingRuleDetails,
            string moveProcessResult)
        {
            _statistics.Element("TaskProcess")?.Remove();
            _statistics.AddFirst(new XElement("TaskProcess",
                new XAttribute("MetadataExtractionError", doesContainMetadataExtractionError),
                new XAttribute("ImportErrors", importErrors),
                new XAttribute("BatchFileExists", doesBatchFileExists ?? string.Empty),
                new XAttribute("MetadataFileExists", doesMetadataFileExists ?? string.Empty),
                new XAttribute("NamingRuleDeleted", isNamingRuleDeleted),
                new XAttribute("FileNamingRule", fileNamingRuleDetails ?? string.Empty),
                new XAttribute("FolderNamingRule", folderNamingRuleDetails ?? string.Empty),
                new XAttribute("MoveProcessResult", moveProcessResult ?? string.Empty)));
        }

        /// <summary>
        /// Records the run's own result (RunTask's, after the statistics were first saved) in the saved statistics,
        /// where the task manager (006) reads it back; nothing when this run saved no statistics.
        /// </summary>
        internal void SaveResult(Pelvera.DocKIT.RunTaskResult result)
        {
            if (_statistics == null || string.IsNullOrEmpty(TaskStatisticsPath)) return;
            _statistics.SetAttributeValue("Result", result);
            Save();
        }

        /// <summary>Writes the statistics to TaskStatisticsPath; a failure is logged with the XML, not thrown.</summary>
        internal void Save()
        {
            try
            {
                _statistics.Save(TaskStatisticsPath);
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog("TaskStatisticsManager", "Save", ex.Message);
                if (_statistics != null)
                    ActiveErrorLogWriter.WriteToLog("TaskStatisticsManager", "Save", _statistics.ToString());
            }
        }

        public string TaskStatisticsPath
        {
            get { return _taskStatisticsPath; }
            set { _taskStatisticsPath = value; }
        }
    }
}
