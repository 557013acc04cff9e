// The site settings' flags under the names that 039's export wizard pages of other versions set them by. UsesSharedCredentials and
// StoredFlag are set where the built batch view (TaskSettingsBatchView) sets HasSharedCredentials, for the same
// account choice, so they are that flag; the others name settings of their own, kept with the task.
using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.Model
{
    public partial class SiteDetails
    {
        /// <summary>HasSharedCredentials (ExportWizard CredentialsPage, SiteCredentialsPage, ExportTemplateWizard DestinationSitePage).</summary>
        [XmlIgnore]
        public bool UsesSharedCredentials { get { return HasSharedCredentials; } set { HasSharedCredentials = value; } }

        /// <summary>HasSharedCredentials (ExportTemplateWizard CredentialManagerStepV2).</summary>
        [XmlIgnore]
        public bool StoredFlag { get { return HasSharedCredentials; } set { HasSharedCredentials = value; } }

        /// <summary>Whether the source site was signed in through claims (ExportTemplateWizard SourceSitePage).</summary>
        [XmlAttribute]
        public bool IsClaimsAuthenticated;

        /// <summary>Whether the source site signs in with modern authentication (ExportWizard SourceSitePage).</summary>
        [XmlAttribute]
        public bool UseModernAuthentication;

        /// <summary>Whether the destination site is a device-enabled site (ExportWizard DestinationSitePage).</summary>
        [XmlAttribute]
        public bool IsDeviceEnabledSite;
    }
}
