using System;

using System.Xml.Serialization;



using Pelvera.SharePoint.Remoting.RequestManagement;



namespace Pelvera.SPListX.Exporting.Model

{

    /// <summary>

    /// Site URL acccess options details

    /// </summary>

    [XmlTypeAttribute("SiteDetails", Namespace = "http://schemas.pelvera.com/SPListX/sitedetails/")]

    public partial class SiteDetails

    {

        /// <summary>
        /// Only the flag is stored; Password and EncryptionKey are XmlIgnore and never written to
        /// the file.
        /// </summary>
        [XmlAttributeAttribute]

        public bool SaveCredentials = false;

        [XmlAttributeAttribute]

        public StsProvider Provider;

        /// <summary>
        /// RequiresLogin is runtime state and is not saved, so it is false again after loading.
        /// </summary>
        [XmlIgnore]

        public bool RequiresLogin = false;

        [XmlAttributeAttribute]

        public SPAuthenticationMode AuthenticationMode;



        /// <summary>
        /// Read-only and XmlIgnore, built from the saved fields each time it is read.
        /// </summary>
        [XmlIgnore]

        public string LoginName

        {

            get

            {

                // With UseCurrentlyLoggedOnUser set, the fixed string is returned and
                // DomainUserName is not consulted.
                if (this.UseCurrentlyLoggedOnUser)

                {

                    return ListExport.StringTable.ReadStringAt41332Len56();

                }

                string domainUserName = this.DomainUserName;

                // An empty DomainUserName returns an empty string; a null one fails this test and
                // goes on to the formatting call.
                if (domainUserName != "")

                {

                    return ListExport.StringTable.ReadStringAt39892Len8() + CryptoHelper.FilterFormatter.Quotes(domainUserName) + ListExport.StringTable.ReadStringAt4558Len22();

                }

                return "";

            }

        }



        /// <summary>

        /// Site URL

        /// </summary>

        [XmlAttributeAttribute]

        public String URL = "";

        /// <summary>

        /// Use currentlly logged on user while connecting to site using URL

        /// </summary>

        [XmlAttributeAttribute]

        public bool UseCurrentlyLoggedOnUser = true;

        [XmlAttributeAttribute]

        public string DomainUserNameToPerformTrialSearch = "";

        /// <summary>

        /// Site URL access user name

        /// </summary>

        [XmlAttributeAttribute]

        public String DomainUserName = "";



        [XmlIgnore]

        public String Password = "";



        [XmlIgnore]

        public string EncryptionKey = "";

    }

}
