using System.Net;
using System.Web.Services.Protocols;

using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Client;

namespace DocKIT.AllList.Updating.Remoting
    {
    /// <summary>
    /// Provides proxy class to invoke DocKIT SPOBjectModel remoting service.
    /// This class is the base class for RemotingClient and this class is
    /// used for creating remoting service instance.
    /// This class provides common methods used in invoking the remoting service. 
    /// </summary>
    public abstract class RemotingClientBase
        {
        #region constants

        private const string RemotingServiceIdentity = "cn=Remoting,cn=ObjectModel,ou=ROM," +
            "O=Northwind Labs,rt=RPC,rt=SOAP,rp=ManageRequest";

        // Mnemonic used as the AES salt value.
        private const string SaltValue = "<SALT_PLACEHOLDER>";

        private const string PassPhrase = "<PASSPHRASE_PLACEHOLDER>";

        /// <summary>
        /// Number of iterations used to derive the HMAC-SHA1 key
        /// </summary>
        private const int PasswordIterations = 367;

        /// <summary>
        /// Initial vector for AES cipher instance
        /// </summary>
        private const string InitVector = "<INIT_VECTOR_PLACEHOLDER>";

        // Minimum supported key word length in bits
        private const int KeySize = 256;

        #endregion

        #region class variables

        /// <summary>
        /// Specifies the Web application URL
        /// </summary>
        protected string webApplicationUrl;

        /// <summary>
        /// Specifies the SharePoint site URL
        /// </summary>
        protected string siteUrl;

        /// <summary>
        /// Specifies the user's authetication token
        /// </summary>
        protected string authenticationToken;

        /// <summary>
        /// Specifies the host name of the SharePoint site
        /// </summary>
        protected string hostName;

        /// <summary>
        /// Used to specifies the credentials of the application pool identity
        /// to prompt for client credentials in Basic / Forms authentication.
        /// </summary>
        protected ICredentials appPoolCredentials;

        /// <summary>
        /// Used to specifies the credentials of the site collection administrator
        /// </summary>
        protected ICredentials adminCredentials;

        /// <summary>
        /// Specifies the authentication mode of the SharePoint site
        /// </summary>
        protected SPAuthenticationMode authenticationMode = SPAuthenticationMode.Default;

        #endregion

        #region constructor

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="webApplication">SharePoint Web application URL</param>
        /// <param name="siteCollection">SharePoint site URL</param>
        /// <param name="credentials">SharePoint site collection administrator credentials</param>
        /// <param name="authenticationMode">Authentication mode of the site</param>
        internal RemotingClientBase(string webApplication, string siteCollection,
            ICredentials credentials,
            SPAuthenticationMode authenticationMode)
            {
            webApplicationUrl = webApplication;
            siteUrl = siteCollection;
            appPoolCredentials = credentials;
            adminCredentials = credentials;
            this.authenticationMode = authenticationMode;

            PropagateDomain();
            }

        #endregion

        #region protected methods

        /// <summary>
        /// Encrypts the username and password using AES encryption
        /// </summary>
        /// <returns>Encrypted string</returns>
        protected string EncryptCredentials()
            {
            return Cryptographer.AesEncrypt(CustomClientVariables.GetCredentialText(), CustomClientVariables.GetPassPhrase(), CustomClientVariables.GetSaltValue(), PasswordIterations,
                CustomClientVariables.GetInitVector(), KeySize);
            }

        #endregion

        #region common abstract methods

        internal abstract void PropagateDomain();

        // Invokes the ChangeSPUserName method of the remoting service
        internal abstract bool ChangeSPUserName();

        // Invokes the ChangeSPGroupName method of the remoting service
        internal abstract bool ChangeSPGroupName();

        // Invokes the RemoveOrphanedSPUsers method of the remoting service
        internal abstract void RemoveOrphanedSPUsers();

        // Invokes the ChangeUserInformationListItemLogonName method of the remoting service
        internal abstract void ChangeUserInformationListItemLogonName();
        #endregion
        }
    }
