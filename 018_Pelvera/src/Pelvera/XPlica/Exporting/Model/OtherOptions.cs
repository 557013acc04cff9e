using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.Model
{    
    [XmlType("BulkExportVersionOption", Namespace = "http://schemas.pelvera.com/xplica2010/BulkExportVersion/")]
    public class BulkExportVersionOption
    {
        /// <summary>
        /// With no initialiser this defaults to All, so every version is exported.
        /// </summary>
        [XmlAttribute]
        public BulkExportVersion option;

        public enum BulkExportVersion
        {
            All = 0,
            CurrentVersion = 1,
            LastMajor = 2,
            LastMajorAndMinor = 3,
            // The names that the bulk export version page uses.
            AllVersion = All,
            LastMajorVersion = LastMajor,
            LastMajorMinorVersion = LastMajorAndMinor,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            ExportAll = All,
            ExportLatest = CurrentVersion,
            ExportMajor = LastMajor,
            ExportNone = 4,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            export_last_nMajor_versions = LastMajor,
            export_nversions = LastMajorAndMinor,
            export_all_available_versions = All,
            current_version = CurrentVersion
        }
    }
    
    [XmlType("BulkExportSecurityOption", Namespace = "http://schemas.pelvera.com/xplica2010/BulkExportSecurity/")]
    public class BulkExportSecurityOption
    {
        /// <summary>
        /// No security is exported by default; note that None is 1 here, not the zero member.
        /// </summary>
        [XmlAttribute]
        public BulkSecurity option = BulkExportSecurityOption.BulkSecurity.None;

        public enum BulkSecurity
        {
            All = 0,
            None = 1,
            WssOnly = 2,
            // The names that the bulk security page uses.
            ImportAll = All,
            ImportAllExceptWssOnly = WssOnly,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            RetainSource = All,
            OverrideSourceonly = 3,
            OverrideSourcebydestination = 4,
            // The names that the export wizard's bulk security page uses: security included (All) or not (None), and
            // included with the additional entries its hidden box asks for (a value of its own).
            Include = All,
            Exclude = None,
            IncludeAdditional = 5,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            UseUniquePermissionSettings = All,
            UseParentsFolderSecurity = None,
            UseParentsItemSecurity = 6
        }
    }

    [XmlType("BulkImportOverwrite", Namespace = "http://schemas.pelvera.com/xplica2010/BulkImportOverwrite/")]
    public class BulkImportOverwrite
    {       
        /// <summary>
        /// On import, existing content is overwritten by default.
        /// </summary>
        [XmlAttribute]
        public BulkImportVersion option = BulkImportOverwrite.BulkImportVersion.Overwrite;

        public enum BulkImportVersion
        {
            Append = 0,
            Ignore = 1,
            Overwrite = 2,
            // The names that the bulk overwrite page uses.
            AppendVersion = Append,
            IgnoreVersion = Ignore,
            OverWriteVersion = Overwrite,
            // The name that the export wizard's bulk import page uses.
            Skip = Ignore,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            SourceToDestination = Append,
            Major = 3,
            Minor = 4,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            DoNotOverwriteVersion = Ignore,
            MergeVersion = Append
        }
    }
}
