using System.Xml.Serialization;

// The reference and attachment options that 039's migration item page (App\Export\Ui\MigrationItemPage) and its
// reference dialogs (ReferenceSelection) edit, which this version's model lacks: the common reference column, the
// level of a specific reference and its site, and the order of linked attachments. Saved with the task.
namespace Pelvera.XPlica.Exporting.Model
{
    public partial class ItemOptions
    {
        [XmlAttribute]
        public string ReferenceColumn = "";
        [XmlAttribute]
        public SpecificReferenceOptionLevel SpecificReferenceOption = SpecificReferenceOptionLevel.Site;
        [XmlAttribute]
        public string siteUrl = "";
    }

    public partial class AttachmentSettings
    {
        [XmlAttribute]
        public AttachmentsMigrationOrder MigrationOrder = AttachmentsMigrationOrder.SharePoint;
    }
}
