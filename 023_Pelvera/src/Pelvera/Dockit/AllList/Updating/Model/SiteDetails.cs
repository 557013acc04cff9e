/*
 * Connection details for a site: its URL, credential type, user and domain names, destination and
 * library URLs, provider, authentication mode and a CSOM flag. All of them are saved as XML
 * attributes except the computed HKZDF property.
 */
using System.Xml.Serialization;
using Pelvera.Windows.Application.Text;
using Pelvera.DocKIT.Controls;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [XmlType(TypeName = "SiteDetails",
         Namespace = "http://schemas.docs.example/DocKIT2010/sitedetails/")]
    public class SiteDetails
    {
        [XmlAttribute]
        public string URL = "";

        [XmlAttribute]
        public SiteCredentialType UserContextType;

        [XmlAttribute]
        public string UserContextName = "";

        [XmlAttribute]
        public string DomainName = "";

        [XmlAttribute]
        public bool SaveCredential;

        [XmlAttribute]
        public string DestinationUrl = "";

        [XmlAttribute]
        public string TargetLibraryUrl = "";

        /// <summary>
        /// XmlIgnore keeps HKZDF out of the saved XML; it is rebuilt from UserContextType and
        /// UserContextName on every read.
        /// </summary>
        [XmlIgnore]
        public string HKZDF
        {
            get
            {
                if (UserContextType == SiteCredentialType.LoggedinUser)
                    return "/*[CURRENT]*/";
                string msg = UserContextName;
                if (msg != "")
                {
                    return "/*[CUSTOM]*/usr=" + StringFormat.Quotes(msg) + "/*[CUSTOM]*/";
                }
                return "";
            }
        }

        [XmlAttribute]
        public StsProvider Provider;

        [XmlAttribute]
        public SPAuthenticationMode Authentication;

        /// <summary>
        /// UseCsomApi is the only field in this class that defaults to true.
        /// </summary>
        [XmlAttribute]
        public bool UseCsomApi = true;
    }
}
