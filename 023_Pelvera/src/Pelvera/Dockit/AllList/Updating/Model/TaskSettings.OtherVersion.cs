using System;
using System.IO;
using System.Xml.Serialization;
using Pelvera.Common.SystemHelper;
using Pelvera.DocKIT.AllList.Updating.Common;
using System.Collections.Generic;
using Pelvera.DocKIT.AllList.Updating.Common.Excel;
using Pelvera.Windows.CheckSum;
using Pelvera.DocKIT.AllList.Updating.Common.CSV;
using Pelvera.Windows.Application.Logging.ErrorLog;
using System.Data;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    /// <summary>
    /// Represents the Update Settings Mapping.
    /// </summary>
    [Serializable]
    [XmlType("TaskSettings", Namespace = "http://schemas.pelvera.com/DocKIT2010/tasksettings/")]
    public class TaskSettings : TaskBase
    {
        #region MEMBERS

        /// <summary>
        /// Represents the file options.
        /// </summary>
        [XmlElement]
        public FileOptions FileOptions = new FileOptions();

        /// <summary>
        /// Represents the look up data file.
        /// </summary>
        [XmlElement]
        public LookupDataFile Lookup = new LookupDataFile();

        /// <summary>
        /// Represents the metadata.
        /// </summary>
        [XmlElement]
        public MetadataSettings Metadata = new MetadataSettings();

        /// <summary>
        /// Represents the batch options.
        /// </summary>
        [XmlElement]
        public BatchFileOptions BatchOptions = new BatchFileOptions();

        /// <summary>
        /// Represents the destination site details.
        /// </summary>
        [XmlElement]
        public SiteDetails DestinationSite = new SiteDetails();

        /// <summary>
        /// Represents the folder options.
        /// </summary>
        [XmlElement]
        public FolderOptions FolderOptions = new FolderOptions();

        /// <summary>
        /// Represents the Metadata Rule Settings.
        /// </summary>
        [XmlElement]
        public MetadataRuleSettings UpdateRuleSettings = new MetadataRuleSettings();

        /// <summary>
        /// Represents the Delete Rule Settings.
        /// </summary>
        [XmlElement]
        public DeleteRuleSettings DeleteRuleSettings = new DeleteRuleSettings();

        /// <summary>
        /// Represents the collection of metadata rules.
        /// </summary>
        [XmlArray("MetadataRules")]
        [XmlArrayItem("MetadataRule")]
        public List<UpdateRules> metadataRules = new List<UpdateRules>();

        /// <summary>
        /// Represents the collection of delete rules.
        /// </summary>
        [XmlArrayItem("DeleteRule")]
        [XmlArray("DeleteRules")]
        public List<DeleteRules> deleteRules = new List<DeleteRules>();

        /// <summary>
        /// Represents the collection of file metadata columns.
        /// </summary>
        [XmlArray("FileMetadataColumns")]
        [XmlArrayItem("FileMetadata")]
        public List<FileMetadata> FileMetadataColumns = new List<FileMetadata>();

        /// <summary>
        /// Represents the collection of folder metadata columns.
        /// </summary>
        [XmlArray("FolderMetadataColumns")]
        [XmlArrayItem("FolderMetadata")]
        public List<FolderMetadata> FolderMetadataColumns = new List<FolderMetadata>();

        /// <summary>
        /// Represents the collection of field names.
        /// </summary>
        [XmlArray("FieldNameCollection")]
        [XmlArrayItem("FieldName")]
        public List<FieldNameCollection> FieldNameCollection = new List<FieldNameCollection>();

        /// <summary>
        /// Represents the collection of Error Numbers.
        /// </summary>
        [XmlArray("ErrorNumbers")]
        [XmlArrayItem("ErrorCode")]
        public List<int> ErrorNumbers = new List<int>();

        #endregion

        /// <summary>
        /// Initializes a new instance of the <see cref="TaskSettings"/> class.
        /// </summary>
        public TaskSettings()
            : base(String.Empty, String.Empty)
        {
            // XmlSerializer uses this constructor. No default ErrorNumbers are added here because
            // the serializer appends list items from the file to the existing list, and defaults
            // would end up duplicated.
            _updateItems = null;
        }
        /// <summary>
        /// Initializes a new instance of the <see cref="TaskSettings"/> class.
        /// </summary>
        /// <param name="login">The login account.</param>
        /// <param name="userID">The user's ID.</param>
        internal TaskSettings(String login, String userID)
            : base(login, userID)
        {
            // Update items start unset and are built lazily by the UpdateItems getter.
            _updateItems = null;

            // Only settings created from scratch get these default error codes.
            ErrorNumbers.Add(-700);
            ErrorNumbers.Add(-702);
            ErrorNumbers.Add(-703);
            ErrorNumbers.Add(-704);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TaskSettings"/> class.
        /// </summary>
        /// <param name="login">The login account.</param>
        /// <param name="userID">The user's ID.</param>
        /// <param name="settingsFile">The settings file.</param>
        internal TaskSettings(String login, String userID, String settingsFile)
            : base(login, userID)
        {
            _updateItems = null;
            ErrorNumbers.Add(-700);
            ErrorNumbers.Add(-702);
            ErrorNumbers.Add(-703);
            ErrorNumbers.Add(-704);

            SetFilePath(settingsFile);
        }

        /// <summary>
        /// Loads the settings for the specified login.
        /// </summary>
        /// <param name="login">The login account.</param>
        /// <param name="userID">The user's ID.</param>
        /// <returns>The task settings instance.</returns>
        public static TaskSettings Load(String login, String userID)
        {
            // With an empty login, no file is read. A fresh settings object with defaults is
            // returned instead.
            if (login != "")
            {
                TaskSettings taskSettings = XmlHelper<TaskSettings>.Deserializes(GetFullFilePath(login));

                // The file is deserialized first, and Read then runs on the loaded settings.
                taskSettings.Read();

                return taskSettings;
            }
            else
            {
                return new TaskSettings(login, userID);
            }
        }

        /// <summary>
        /// Loads the settings for the specified login from given file path.
        /// </summary>
        /// <param name="login">The login account.</param>
        /// <param name="userID">The user's ID.</param>
        /// <param name="settingsFile">The settings file.</param>
        /// <returns>The task settings instance.</returns>
        public static TaskSettings Load(String login, String userID, String settingsFile)
        {
            if (login != "")
            {
                TaskSettings taskSettings = XmlHelper<TaskSettings>.Deserializes(GetFullFilePath(login, settingsFile));
                // The file path is set before Read so that Read uses the given settings file.
                taskSettings.SetFilePath(settingsFile);
                taskSettings.Read();

                return taskSettings;
            }
            else
            {
                return new TaskSettings(login, userID, settingsFile);
            }
        }

        /// <summary>
        /// Saves the settings to file.
        /// </summary>
        /// <returns>True if saved otherwise false.</returns>
        public override bool Save()
        {
            // If the base save fails, the XML file is not written.
            if (!base.Save())
            {
                return false;
            }

            // The XML file is written before the update items are refreshed, so it does not depend
            // on the batch reload succeeding.
            XmlHelper<TaskSettings>.Serializes(this, GetCurrentFullFilePath());

            // Only the batch options reload items after saving. Reading UpdateItems here may build
            // and read them for the first time.
            if (OptionValue == Consts.BATCH_FILE_CURRENT_ROW_ONLY || OptionValue == Consts.BATCH_FILE_ALL_ROWS)
            {
                UpdateItems.batchFilePath = GetBatchFilePath();
                UpdateItems.InitializeValues();
            }

            return true;
        }

        private void PopulateItems()
        {
            switch (OptionValue)
            {
                case Consts.BATCH_FILE_CURRENT_ROW_ONLY:
                case Consts.BATCH_FILE_ALL_ROWS:
                    _updateItems = new UpdateItems(OptionValue);

                    // Without a default file path, the items are left unread and no batch path is
                    // assigned.
                    if (GetDefaultFilePath() == "")
                    {
                        return;
                    }
                    else
                    {
                        _updateItems.batchFilePath = GetBatchFilePath();
                    }
                    break;
                // In single-destination mode, the batch file and sheet come from BatchOptions
                // instead of the default path.
                case Consts.UPDATE_ONE_DESTINATION_ONLY:
                    _updateItems = new UpdateItems(OptionValue);

                    if (this.BatchOptions.BatchFileName == "")
                    {
                        return;
                    }
                    else
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("UpdateTask", "BatchFileName", this.BatchOptions.BatchFileName);
                        this._updateItems.batchFilePath = this.BatchOptions.BatchFileName;
                        this._updateItems.batchFileSheetname = this.BatchOptions.BatchSheetName;
                    }
                    break;
            }

            // When paginating, the full read is skipped so that rows can be loaded a page at a
            // time elsewhere. For an option value not handled above, _updateItems is still null at
            // this point.
            if (!this.Paginate && this._updateItems != null) this._updateItems.Read();

        }

        private bool _paginate;
        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="TaskSettings"/> is paginate.
        /// </summary>
        /// <value><c>true</c> if paginate; otherwise, <c>false</c>.</value>
        [XmlIgnore]
        public bool Paginate
        {
            get
            {
                return this._paginate;
            }
            set
            {
                this._paginate = value;
            }
        }

        [XmlIgnore]
        private UpdateItems _updateItems = null;
        /// <summary>
        /// Updates the Items.
        /// </summary>
        [XmlIgnore]
        public UpdateItems UpdateItems
        {
            get
            {
                // A null _updateItems triggers population on every read, so a return without items
                // causes another attempt the next time the property is read.
                if (this._updateItems == null)
                {
                    PopulateItems();
                }

                return this._updateItems;
            }
        }

        /// <summary>
        /// Returns whether the batch file is used as lookup file.
        /// </summary>
        [XmlIgnore]
        public bool IsBatchFileUsedAsLookupFile
        {
            get
            {
                bool isBatchFileIsLookupFile = false;

                try
                {
                    // Both the file and the sheet name must match exactly. The comparison is
                    // case-sensitive and ordinal.
                    isBatchFileIsLookupFile = this.BatchOptions.BatchFileName == this.Lookup.MetadataFile
                                                && this.BatchOptions.BatchSheetName == this.Lookup.MetadataSheet;

                }
                catch (Exception e)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Consts.STR_UPDATING_TASK, Consts.STR_ISBATCHFILEUSEDASLOOKUP, e.Message);
                }
                return isBatchFileIsLookupFile;
            }
        }
    }
}
