using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Xml.Serialization;
using Pelvera.Common.Settings;
using Pelvera.Common.PicklistBuilder;
using Pelvera.SharePoint.DMS.Filtration;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Data;
using Pelvera.Windows.TaskManager;
using Pelvera.DocKIT.AllList;
using Pelvera.DocKIT.AllList.Updating.Model;

namespace Pelvera.Dockit.AllList.Updating.Model
{
    /// <summary>
    /// A class meant for storing the current settings of the loaded Update task.
    /// </summary>
    [Serializable]
    [XmlType("TaskSettings", Namespace = "http://schemas.pelvera.com/Dockit2010/tasksettings/")]
    public class OldTaskSettings : TaskBase
    {
        /// <summary>
        /// Specifies whether paging of batch file should be used.
        /// </summary>
        private bool _paginate;

        /// <summary>
        /// The update items.
        /// </summary>
        [XmlIgnore]
        private UpdateItemsDataFile _updateItems;

        /// <summary>
        /// Initializes a new instance of the OldTaskSettings class.
        /// </summary>
        public OldTaskSettings()
            : base("", "")
        {
            // The data file is built lazily by UpdateItems, so it starts out null.
            _updateItems = null;
        }

        /// <summary>
        ///Initializes a new instance of the OldTaskSettings class.
        /// </summary>
        /// <param name="taskName">Name of the task.</param>
        /// <param name="taskType">Type of the task.</param>
        internal OldTaskSettings(string taskName, string taskType)
            : base(taskName, taskType)
        {
            _updateItems = null;
            // The constructors of new tasks add the codes -700, -702, -703 and -704. The
            // parameterless one, which XmlSerializer uses, adds none and relies on the saved
            // ErrorNumbers list.
            ErrorNumbers.Add(-700);
            ErrorNumbers.Add(-702);
            ErrorNumbers.Add(-703);
            ErrorNumbers.Add(-704);
        }

        /// <summary>
        /// Initializes a new instance of the OldTaskSettings class.
        /// </summary>
        /// <param name="taskName">Name of the task.</param>
        /// <param name="taskType">Type of the task.</param>
        /// <param name="taskSettingsPath">Path of the task settings.</param>
        internal OldTaskSettings(string taskName, string taskType, string taskSettingsPath)
            : base(taskName, taskType)
        {
            _updateItems = null;
            ErrorNumbers.Add(-700);
            ErrorNumbers.Add(-702);
            ErrorNumbers.Add(-703);
            ErrorNumbers.Add(-704);
            TaskSettingsPath = taskSettingsPath;
        }

        /// <summary>
        /// Creates an instance of the OldTaskSettings class.
        /// </summary>
        /// <param name="taskName">Name of the task.</param>
        /// <param name="taskType">Type of the task.</param>
        /// <returns>The OldTaskSettings instance.</returns>
        public static OldTaskSettings CreateInstance(string taskName, string taskType)
        {
            // A non-empty name means a saved task, so it is deserialized from its settings file
            // and Read is called on it. An empty name gives fresh settings without touching disk.
            if (taskName != "")
            {
                OldTaskSettings objTemp = XmlSerializationManager<OldTaskSettings>.Deserialize(GetTaskSettingsFile(taskName));
                objTemp.Read();
                return objTemp;
            }
            return new OldTaskSettings(taskName, taskType);
        }

        /// <summary>
        /// Creates an instance of the OldTaskSettings class.
        /// </summary>
        /// <param name="taskName">Name of the task.</param>
        /// <param name="taskType">Type of the task.</param>
        /// <param name="taskSettingsPath">Path of the task settings.</param>
        /// <returns>The OldTaskSettings instance.</returns>
        public static OldTaskSettings CreateInstance(string taskName, string taskType, string taskSettingsPath)
        {
            if (taskName != "")
            {
                OldTaskSettings objTemp = XmlSerializationManager<OldTaskSettings>.Deserialize(GetTaskSettingsFile(taskName, taskSettingsPath));
                // The path is set before Read so that Read runs against the given location.
                objTemp.TaskSettingsPath = taskSettingsPath;
                objTemp.Read();
                return objTemp;
            }
            return new OldTaskSettings(taskName, taskType, taskSettingsPath);
        }

        /// <summary>
        /// Saves the current settings.
        /// </summary>
        /// <param name="isIncludeSchedule">A value indicating whether the schedule should be saved.</param>
        /// <returns>true on saving the current settings successfully; otherwise, false.</returns>
        public override bool Save(bool isIncludeSchedule)
        {
            // Nothing is written if the base save fails.
            if (!base.Save(isIncludeSchedule))
            {
                return false;
            }

            // The XML is written first. For the two task types below, the update items are then
            // saved to TaskSettingsCSVFile, which also repoints the data file at that path.
            XmlSerializationManager<OldTaskSettings>.Serialize(this, TaskSettingsFile);

            if (TaskType == ListManagement.i.к() || TaskType == ListManagement.i.л())
            {
                // Getting UpdateItems here may first build the data file and read it.
                UpdateItems.FileName = TaskSettingsCSVFile;
                UpdateItems.SaveUpdateItems();
            }
            return true;
        }

        /// <summary>
        /// Prepares the update items data file.
        /// </summary>
        private void PrepareUpdateItems()
        {
            string taskType = TaskType;
            if (taskType == ListManagement.i.к() || taskType == ListManagement.i.л())
            {
                // For these types the items are kept beside the task settings. With no task name
                // there is no file yet, so it returns before any read.
                _updateItems = new UpdateItemsDataFile(TaskType);
                if (TaskName == "")
                    return;
                _updateItems.FileName = TaskSettingsCSVFile;
            }
            else if (taskType == ListManagement.i.қ())
            {
                // For this type the items come from the batch file and sheet. With no batch file
                // set it returns early, leaving the data file unread.
                _updateItems = new UpdateItemsDataFile(TaskType);
                if (BatchOptions.BatchFileName == "")
                    return;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.з(),
                                           ListManagement.i.Ҝ(), BatchOptions.BatchFileName);
                _updateItems.FileName = BatchOptions.BatchFileName;
                _updateItems.SheetName = BatchOptions.BatchSheetName;
            }

            // With paging on, the rows are not read here.
            if (!Paginate && _updateItems != null)
            {
                _updateItems.Read();
            }
        }

        /// <summary>
        /// A value indicating whether paging is used.
        /// </summary>
        [XmlIgnore]
        public bool Paginate
        {
            get
            {
                return _paginate;
            }
            set
            {
                _paginate = value;
            }
        }

        /// <summary>
        /// Gets the update items from the CSV file.
        /// </summary>
        [XmlIgnore]
        public UpdateItemsDataFile UpdateItems
        {
            get
            {
                // Once PrepareUpdateItems has assigned a data file, later gets return that same
                // instance without reading again.
                if (_updateItems == null)
                {
                    PrepareUpdateItems();
                }

                return _updateItems;
            }
        }

        /// <summary>
        /// Public fields are saved as XML elements. Members marked XmlIgnore, such as Paginate and
        /// UpdateItems, are not saved.
        /// </summary>
        [XmlElement]
        public Pelvera.DocKIT.AllList.Updating.Model.FileOptions FileOptions = new Pelvera.DocKIT.AllList.Updating.Model.FileOptions();

        [XmlElement]
        public OldLookupDataFile Lookup = new OldLookupDataFile();

        [XmlElement]
        public OldMetadataSettings Metadata = new OldMetadataSettings();

        [XmlElement]
        public BatchFileOptions BatchOptions = new BatchFileOptions();

        [XmlElement]
        public SiteDetails DestinationSite = new SiteDetails();

        [XmlElement]
        public FolderOptions FolderOptions = new FolderOptions();

        [XmlElement]
        public MetadataRuleSettings UpdateRuleSettings = new MetadataRuleSettings();

        [XmlElement]
        public DeleteRuleSettings DeleteRuleSettings = new DeleteRuleSettings();

        [XmlArray("MetadataRules")]
        [XmlArrayItem("MetadataRule")]
        public List<UpdateRules> metadataRules = new List<UpdateRules>();

        [XmlArray("DeleteRules")]
        [XmlArrayItem("DeleteRule")]
        public List<DeleteRules> deleteRules = new List<DeleteRules>();

        [XmlArray("FileMetadataColumns")]
        [XmlArrayItem("FileMetadata")]
        public List<FileMetadata> FileMetadataColumns = new List<FileMetadata>();

        [XmlArray("FolderMetadataColumns")]
        [XmlArrayItem("FolderMetadata")]
        public List<FolderMetadata> FolderMetadataColumns = new List<FolderMetadata>();

        [XmlArray("FieldNameCollection")]
        [XmlArrayItem("FieldName")]
        public List<FieldNameCollection> FieldNameCollection = new List<FieldNameCollection>();

        [XmlArray("ErrorNumbers")]
        [XmlArrayItem("ErrorCode")]
        public List<int> ErrorNumbers = new List<int>();

        /// <summary>
        /// Checks whether batch file is used as lookup file.
        /// </summary>
        [XmlIgnore]
        public bool IsBatchFileUsedAsLookupFile
        {
            get
            {
                bool isUsed = false;
                try
                {
                    // Both the file name and the sheet must match. The == comparison is ordinal
                    // and case-sensitive, so paths that differ only in case count as different.
                    isUsed = BatchOptions.BatchFileName == Lookup.MetadataFile &&
                            BatchOptions.BatchSheetName == Lookup.MetadataSheet;
                }
                catch (Exception oExp)
                {
                    // A failure, for example a null BatchOptions or Lookup, is logged and reported
                    // as not used.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.з(),
                        ListManagement.i.Қ(), oExp.Message);
                }
                return isUsed;
            }
        }
    }
}
