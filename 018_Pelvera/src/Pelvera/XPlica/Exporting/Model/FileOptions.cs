using System.Xml.Serialization;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Pelvera.XPlica.Exporting.Model
{
    /// <summary>
    /// Contains File Options to be used in Exporting 
    /// </summary>

    [XmlTypeAttribute(Namespace = "http://schemas.vendor.example/xplica2010/fileoptions/", TypeName = "FileOptions")]
    public class FileOptions
    {
        /// <summary>
        /// XmlSerializer needs a public parameterless constructor.
        /// </summary>
        public FileOptions()
        {
        }

       
        /// <summary>
        /// Enum members are stored by name. Reordering them is harmless, but renaming breaks saved
        /// profiles. Fields without an initializer take the first member: Option is DontOverwrite,
        /// UserCheckedOutAction is LeaveAsIs, and DocumentVersioning is LeaveAsIs.
        /// </summary>
        public enum CheckedOutUserOptions
        {
            LeaveAsIs,
            Overwrite,
            CheckIn,
            // The names that 039's task wizard pages use.
            OverWriteVerision = Overwrite,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            Skiptheitem = LeaveAsIs,
            Continueandpostafte = 3,
            Stopthejob = 4,
            // The names that 039's check-in options page (App/Export/Ui) uses, by its radios' texts: leave it out,
            // check it back in, discard the previous version (overwrite it).
            Leave = LeaveAsIs,
            Remove = CheckIn,
            Discard = Overwrite,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            SkipCheckedOutFiles = LeaveAsIs,
            ForceCheckOutAndUpdateFiles = Overwrite,
            ExportFilesAsNewVersions = 5
        }

        public enum DocumentStatusOptions
        {
            CheckOut,
            CheckIn,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            AddAlwaysNotSame = 2,
            AddAlwaysSameLib = 3,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            Approved = 4,
            MajorVersion = CheckIn
        }

        public enum DocumentVersioningOptions
        {
            LeaveAsIs,
            KeepSourceVersioningSystem,
            MajorCheckIn,
            MinorCheckIn,
            // The name that 039's document versioning page uses.
            UseSourceVersioning = KeepSourceVersioningSystem,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            MajorVersionOnly = MajorCheckIn,
            MajorandMinorVersion = MinorCheckIn,
            LatestVersionOnly = 4,
            DonotExportVersion = 5,
            // The names that the export wizard's versioning page uses: each document versioned (major check-in), versioned
            // with check-in/out (minor check-in), no versioning (left as is), and its own value for modifying the existing version.
            KeepVersion = MajorCheckIn,
            MinorMajorVersion = MinorCheckIn,
            NoVersion = LeaveAsIs,
            ModifyExistingVersion = 6,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            ReplaceAllVersions = 7,
            DoNotOverwriteVersions = LeaveAsIs,
            ExportAsMajorVersion = MajorCheckIn,
            ExportAsMinorVersion = MinorCheckIn
        }

        public enum ExistingFileSettingsOptions
        {
            DontOverwrite,
            Overwrite,
            CreateNewVersion,
            NewVersions,
            PrependOrAppend,
            // The names that 039's task wizard pages use.
            DonotOverWrite = DontOverwrite,
            Skip = DontOverwrite,
            CreateNewVersionNewFile = NewVersions,
            CreateWithNewFileName = PrependOrAppend,
            Begin = PrependOrAppend,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            CopybeforeName = PrependOrAppend,
            AddAlways = 5,
            AddOnlyIfNoneExists = 6,
            CheckoutForUpdate = 7,
            ReplaceAllFilesOnlyIfSourceNewerandSameType = 8,
            // The names that 039's item selection page (ItemsExportView) uses.
            CreateVersion = CreateNewVersion,
            Replace = Overwrite,
            Ignore = DontOverwrite,
            // The names that 039's check-in options page (App/Export/Ui) uses.
            Append = PrependOrAppend,
            SkipFile = DontOverwrite,
            CreateNewVersions = CreateNewVersion,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            ReplaceAllFileVersions = Overwrite,
            SkipIfExists = DontOverwrite,
            MergeVersions = NewVersions,
            RenameWithPrependAppendText = PrependOrAppend,
            UpdateAsNewVersion = CreateNewVersion
        }       

        public enum ExportVersionType
        {
            AllVersions,
            NewVersions,
            SpecificVersions,
            LastNVersions,
            LastNDaysVersions,
            LatestVersion,
            // The names that 039's version settings page uses (upper case; its summary page writes All).
            ALL = AllVersions,
            NEW = NewVersions,
            RANGE = SpecificVersions,
            NRANGE = LastNVersions,
            NDAYRANGE = LastNDaysVersions,
            LATEST = LatestVersion,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            FirstNversions = 6,
            None = 7,
            // The names that the export wizard's version page uses for its current and latest version choices.
            LastVersion = LatestVersion,
            FirstVersion = LatestVersion,
            NVersion = LastNVersions,
            NDaysOld = LastNDaysVersions,
            // The name that 039's check-in options page (App/Export/Ui) uses.
            AllVersionsAsSingleUnit = AllVersions,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            ExportAllAvailableVersion = AllVersions,
            VersionRange = SpecificVersions,
            ExportNVersions = LastNVersions,
            ExportLastNMajorVersions = 8,
            CurrentVersion = LatestVersion
        }


        public enum TaskBufferingOptions
        {
            /// <summary>
            /// XmlEnum stores these as "notconfigured", "false" and "true".
            /// AllowWriteStreamBuffering defaults to NotConfigured.
            /// </summary>
            [XmlEnum(Name = "notconfigured")]
            NotConfigured,
            [XmlEnum(Name = "false")]
            False,
            [XmlEnum(Name = "true")]
            True
        }


        /// <summary>
        /// Existing File Settings Options
        /// </summary>
        [XmlAttribute]
        public ExistingFileSettingsOptions Option;

        [XmlAttribute]
        public CheckedOutUserOptions UserCheckedOutAction;

        [XmlAttribute]
        public DocumentStatusOptions DocumentStatus = DocumentStatusOptions.CheckIn;

        [XmlAttribute]
        public DocumentVersioningOptions DocumentVersioning;

        [XmlAttribute]
        public ExportVersionType VersionType = ExportVersionType.LatestVersion;

        /// <summary>
        /// This is a string despite the constant's name. The start and end range share the same
        /// default.
        /// </summary>
        [XmlAttribute]
        public string VersionStartRange = CommonStrings.m_iBatchDescriptorDefaultInteger;

        [XmlAttribute]
        public string VersionEndRange = CommonStrings.m_iBatchDescriptorDefaultInteger;

        /// <summary>
        /// The default is 0.
        /// </summary>
        [XmlAttribute]
        public int VersionNRange;

        [XmlAttribute]
        public string PrependText = "";

        [XmlAttribute]
        public string AppendText = "";

        [XmlAttribute]
        public bool RetainCreatedDate;

        [XmlAttribute]
        public bool RetainModifiedDate;

        [XmlAttribute]
        public string CheckInComments = "";

        [XmlAttribute]
        public TaskBufferingOptions AllowWriteStreamBuffering;

        /// <summary>
        /// 51200 KB is 50 MB (51200 / 1024 = 50).
        /// </summary>
        [XmlAttribute]
        public long BufferingMaxSizeKB=51200;

        [XmlAttribute]
        public CheckInCommentOptions CheckInCommentOption = CheckInCommentOptions.CheckInCommentsForNewVersions;

    }
}
