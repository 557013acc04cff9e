// The names of the task's re-import files and folders that 039's re-import filter appends to the task's folders. The
// staging area is the task folder's Reimport folder, where TaskBase.TaskSettingsReimportCSVFile lies; the other names
// are string-table texts (placeholders: their own names), each starting with a separator as the filter appends them.
namespace Pelvera.XPlica.Exporting.Model
{
    public partial class TaskSettings
    {
        [System.Xml.Serialization.XmlIgnore]
        public string ReImportStagingAreaFolderName => "\\Reimport";

        [System.Xml.Serialization.XmlIgnore]
        public string HistoryFolderName => "\\" + nameof(HistoryFolderName);

        [System.Xml.Serialization.XmlIgnore]
        public string ReimportCsvFileName => "\\" + nameof(ReimportCsvFileName);

        [System.Xml.Serialization.XmlIgnore]
        public string ReimportActivityErrorsFileName => "\\" + nameof(ReimportActivityErrorsFileName);

        [System.Xml.Serialization.XmlIgnore]
        public string ReimportActivityErrorsFolderName => ReImportStagingAreaFolderName + "\\" + nameof(ReimportActivityErrorsFolderName);
    }
}
