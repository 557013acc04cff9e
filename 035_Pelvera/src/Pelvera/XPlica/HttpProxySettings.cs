using System;
using System.Xml;
using System.Xml.Serialization;
using System.Net;
using Pelvera.Windows.Application.Logging;
using System.Collections.Generic;

namespace Pelvera.XPlica
{
    #region Connection-related classes

    /// <summary>
    /// Saved as XML type PortSettings; also carries agent server names and ports besides the proxy
    /// options.
    /// </summary>
    [Serializable]
    [XmlType("PortSettings", Namespace = @"http://schemas.pelvera.com/xplica2010/portsettings/")]
    public class HttpProxySettings
    {
        #region Variable declaration
        [XmlAttribute("ProxyKind")]
        public ProxyKind Kind = ProxyKind.UseBrowserSettings;
        [XmlAttribute("Address")]
        public string Address;
        [XmlAttribute("Port")]
        public string Port;
        [XmlAttribute("SourceServerName")]
        public string SourceServerName;
        [XmlAttribute("SourceAgentPort")]
        public string SourceAgentPort;
        [XmlAttribute("TargetServerName")]
        public string TargetServerName;
        [XmlAttribute("TargetAgentPort")]
        public string TargetAgentPort;
        [XmlArray("BypassList")]
        [XmlArrayItem("Address")]
        public List<string> BypassAddresses;
        [XmlAttribute("BypassOnLocal")]
        public bool BypassOnLocal;
        [XmlAttribute("ProxyCredentialKind")]
        public ProxyCredentialKind CredentialKind;
        [XmlAttribute("ProfileName")]
        public string ProfileName;
        #endregion

        #region Public Methods
  
        /// <summary>
        /// Never returns null: any failure while building falls back to the system default proxy
        /// and is logged.
        /// </summary>
        public WebProxy GetWebProxy()
        {
            WebProxy webProxy = new WebProxy();

            try
            {
                if (Kind != ProxyKind.NoProxy && Kind != ProxyKind.NotUsed && Kind != ProxyKind.DoNotUseProxy)
                {
                    if (Kind == ProxyKind.UseBrowserSettings || Kind == ProxyKind.IE)
                    {
                        // GetDefaultProxy is obsolete but still returns the settings configured
                        // for Internet Explorer.
                        webProxy = WebProxy.GetDefaultProxy();
                    }
                    else
                    {
                        // Address and Port are not checked first; a bad value throws a
                        // UriFormatException and triggers the fallback.
                        webProxy.Address = new Uri(string.Format(@"http://{0}:{1}", Address, Port));
                        if (BypassAddresses != null)
                        {
                            foreach (string bypassAddress in BypassAddresses)
                            {
                                try
                                {
                                    // Each bypass entry is added alone so one failing entry is
                                    // logged without dropping the rest.
                                    webProxy.BypassArrayList.Add(bypassAddress);
                                }
                                catch (Exception exception)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpProxySettings", "GetWebProxy", "Bypass entries add", bypassAddress, exception.Message);
                                }
                            }
                        }
                        else
                        {
                            // With no bypass list a null entry is added, which the proxy may
                            // reject once the list is used.
                            webProxy.BypassArrayList.Add(null);
                        }
                        webProxy.BypassProxyOnLocal = BypassOnLocal;
                    }

                    // Credentials apply to the browser-settings proxy too; any other credential
                    // kind leaves the proxy's default credentials.
                    if (CredentialKind == ProxyCredentialKind.UseDefaultCredential || CredentialKind == ProxyCredentialKind.UseDefaultCredentials)
                    {
                        webProxy.UseDefaultCredentials = true;
                        webProxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                        
                    }
                    else if (CredentialKind == ProxyCredentialKind.UseProfile || CredentialKind == ProxyCredentialKind.UseSpecificCredentials)
                    {
                        webProxy.UseDefaultCredentials = false;
                        webProxy.Credentials = ProfileManagerBase.GetNetworkCredential(ProfileName);
                    }
                }
            }
            catch (Exception exception)
            {
                webProxy = WebProxy.GetDefaultProxy();
                ErrorLog.ActiveErrorLogWriter.WriteToLog("HttpProxySettings", "GetWebProxy", exception.Message, "Hence, reset to IE defaults");
            }
            return webProxy;
        }
        #endregion
    }

    #endregion
}
