/*
 * Holds a batch file name and a batch sheet name, both saved as XML attributes and both empty
 * until set.
 */
using System.Xml.Serialization;
using Pelvera.Windows.Application.Text;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [XmlType(TypeName = "BatchFileOptions",
         Namespace = "http://schemas.docs.example/DocKIT2010/batchfile/")]
    public class BatchFileOptions
    {
        [XmlAttribute]
        public string BatchFileName = "";

        [XmlAttribute]
        public string BatchSheetName = "";
    }
}
