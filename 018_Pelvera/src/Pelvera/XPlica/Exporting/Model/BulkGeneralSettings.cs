namespace Pelvera.XPlica.Exporting.Model
{
    using System.Xml.Serialization;
    using System.Windows.Forms;
    using Pelvera.XPlica.Exporting.XPlicaListManagement15;

    [System.Xml.Serialization.XmlType("BulkGeneralSettings", Namespace = "http://schemas.pelvera.com/xplica2010/BulkGeneralSettings/")]
    public class BulkGeneralSettings
    {

        [System.Xml.Serialization.XmlAttribute]
        public IncludeDescendants option;

        [System.Xml.Serialization.XmlAttribute]
        public Dependencies DependentOption = Dependencies.Include;

        [System.Xml.Serialization.XmlAttribute]
        public string ParentNode = br.sr();
        public enum Dependencies
        {
            Exclude = 0,
            Include = 1,
        }
        /// <summary>
        /// Members are written to XML by name, so renaming one breaks reading saved settings.
        /// </summary>
        public enum IncludeDescendants
        {
            All = 0,
            Content = 1,
            None = 2,
            // The names that 039's task wizard pages use.
            Specify = None,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            RetainRootAndAllDescendants = All,
            RetainRootOnly = None,
            SetupIncludeDecendants = Specify,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            IncludeDescendents = All,
            Contents_Only = Content,
            MigrateTopFolderOnly = None
        }
    }
}
