using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.Model
{
    [XmlType("WebPageOptions", Namespace = "http://schemas.pelvera.com/xplica2010/WebPageOptions/")]
    public class WebPageOptions
    {
        /// <summary>
        /// These three fields have no initialiser and default to their zero members: Migrate,
        /// AssignFromSource and Migrate.
        /// </summary>
        [XmlAttribute]
        public MasterPageOptions MasterPageOption;
        [XmlAttribute]
        public HomePageOptions HomePageOption;
        [XmlAttribute]
        public ThemeOptions ThemeOption;
        /// <summary>
        /// MigrateRootDocuments defaults to false, while the retain and content type flags below
        /// start true.
        /// </summary>
        [XmlAttribute]
        public bool MigrateRootDocuments;
        [XmlAttribute]
        public bool RetainQuickLaunch = true;
        [XmlAttribute]
        public bool RetainTopLinks = true;
        [XmlAttribute]
        public bool MigrateContentTypes = true;

        public enum MasterPageOptions
        {
            Migrate = 0,
            DoNotMigrate = 1,
            // The names that 039's task wizard pages use.
            DoesMigrateMasterPages = Migrate,
            DontMigrateMasterPages = DoNotMigrate,
            // The name that 039's item selection dialog (SelectItemsDialog) uses.
            Export = Migrate,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            None = 2,
            // The names that 039's publish wizard SharePoint options page uses (conflict choices matched by its radios Keep,
            // Replace and Skip; a name with no meaning here is a value of its own).
            Add = Migrate,
            DoNothing = DoNotMigrate,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            Overwrite = Migrate
        }

        public enum HomePageOptions
        {
            AssignFromSource = 0,
            DestinationDefault = 1,
            // The names that 039's task wizard pages use.
            DoesMigrateHomePages = AssignFromSource,
            DontMigrateHomePages = DestinationDefault,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            None = 2,
            // The names that 039's publish wizard SharePoint options page uses (conflict choices matched by its radios Keep,
            // Replace and Skip; a name with no meaning here is a value of its own).
            Add = AssignFromSource,
            DoNothing = DestinationDefault,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            Overwrite = AssignFromSource
        }

        public enum ThemeOptions
        {
            Migrate = 0,
            DoNotMigrate = 1,
            // The names that 039's task wizard pages use.
            DoesMigrateThemes = Migrate,
            DontMigrateThemes = DoNotMigrate,
            // The name that 039's item selection dialog (SelectItemsDialog) uses.
            Export = Migrate,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            None = 2,
            // The names that 039's publish wizard SharePoint options page uses (conflict choices matched by its radios Keep,
            // Replace and Skip; a name with no meaning here is a value of its own).
            Add = Migrate,
            DoNothing = DoNotMigrate,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            Overwrite = Migrate
        }
    }
        /// <summary>
        /// This type shares the WebPageOptions XML namespace but is a separate top-level class, not
        /// nested in WebPageOptions.
        /// </summary>
        [XmlType("ListOptions", Namespace = "http://schemas.pelvera.com/xplica2010/WebPageOptions/")]

        public class ListOptions
        {
            [XmlAttribute]
            public bool MigrateRootDocuments;
            [XmlAttribute]
            public bool RetainQuickLaunch = true;
            /// <summary>
            /// Document IDs and list item IDs are retained by default.
            /// </summary>
            [XmlAttribute]
            public bool RetainDocumentId = true;
            [XmlAttribute]
            public bool RetainListItemID = true;
            [XmlAttribute]
            public bool MigrateContentTypes = true;
        }
}
