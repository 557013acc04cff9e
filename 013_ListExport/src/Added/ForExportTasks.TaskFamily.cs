// A setting that 014's file tasks (ItemExporter3, ExportWorker, AttachmentDownloader) read on the saved task (missing
// from the first commit): download files through the web's own address instead of the item's stream.
using System.Xml.Serialization;

namespace Pelvera.SPListX.Exporting.Model
{
    public partial class TaskSettings
    {
        [XmlElement()]
        public bool PreferRpcLegacyCallback;
    }
}
