using CallbackContracts;
using RemoteSiteModel;
using System.Net;
using Pelvera.Windows.Application.Text;
namespace App.Importing
{
    /// <summary>
    /// Base for remote requests; the constructor stores address, credentials and timeout, then
    /// calls Initialize, so derived overrides run before their own constructors finish.
    /// </summary>
    public abstract class EncryptedRequestBase
    {
        private const int passWrdIntv = 367;
        private const int keySize = 256;
        protected string Address;
        protected string Method;
        protected string Header;
        protected string Path;
        protected ICredentials Credentials;
        protected int Timeout;
        internal abstract void Initialize();
        internal abstract bool IsReady();
        internal abstract bool IsComplete();
        internal abstract void ApplyFlag(bool name);
        internal abstract void Execute();
        internal EncryptedRequestBase(string gSite, string gAuth, string site, int port, ICredentials sc)
        {
            Address = gSite;
            Method = gAuth;
            Path = site;
            Credentials = sc;
            // The site is also kept in a static field, so LastPath reflects whichever instance was
            // built most recently across all instances.
            _sitename = site;
            Timeout = port;
            Initialize();
        }
        internal static string LastPath
        {
            get
            {
                return _sitename;
            }
        }
        protected string EncryptPayload()
        {
            // Passes the iteration count and key size constants along with configured values;
            // changing either constant changes the ciphertext produced.
            return Cryptographer.AesEncrypt
                    (global::Export.Data.ImportMessages.cot(), global::Export.Data.ImportMessages.cou(), global::Export.Data.ImportMessages.cov(), passWrdIntv, global::Export.Data.ImportMessages.cow(), keySize);
        }
        private static string _sitename = string.Empty;
    }
}
