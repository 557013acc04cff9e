using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.Model
{
    [XmlType("AttachmentSettings", Namespace = "http://schemas.pelvera.com/xplica2010/attachmentsettings/")]
    public partial class AttachmentSettings
    {

        /// <summary>
        /// Attachments are taken from SharePoint by default; AttachmentColumn starts empty.
        /// </summary>
        [XmlAttribute]
        public MigrateAttachmentOptions AttachmentOption = MigrateAttachmentOptions.MigrateFromSharePoint;
        [XmlAttribute]
        public string AttachmentColumn = "";

        /// <summary>
        /// This enum is not used by any field in this class.
        /// </summary>
        public enum AttachmentsMigrationOrder
        {
            SharePoint,
            MetadataFile,
            // The orders that 039's migration item page (App\Export\Ui\MigrationItemPage) offers for the attachments
            // a metadata file links: values of their own that no setting of this engine reads.
            OldestFile,
            LatestFile
        }
    }

}
