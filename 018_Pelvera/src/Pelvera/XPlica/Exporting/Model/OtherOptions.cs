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
            LastMajorMinorVersion = LastMajorAndMinor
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
            ImportAllExceptWssOnly = WssOnly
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
            Skip = Ignore
        }
    }
}
