/*
 * Opens a SOAP metadata service session for one site and uses it to look up terms. The constructor
 * encrypts three parity values, stores the site URL and credentials, then calls Verify. Verify
 * builds the service proxy, sends the encrypted service parity in a header, records whether
 * verification succeeded and keeps the ticket the service returns. GetTermsByLabel and
 * GetWssIdOfTerm send that ticket and the fetch parity in a fetcher header on each call. Dispose
 * releases the proxy, after which both lookups return their empty results.
 */
using System;
using System.Net;

using XPlicaListManagement14 = Pelvera.XPlica.Exporting.XPlicaListManagement14;
using Pelvera.Dockit.AllList.Updating.SOM;
using Pelvera.Dockit.Management.Updating;
using Pelvera.Dockit.AllList.Updating;
using Pelvera.Windows.Application.Logging;


namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TermSetEnumerator
    {
        /// <summary>
        /// Proxy created in Verify and set to null by Dispose; the lookups skip the service call
        /// while it is null.
        /// </summary>
        XPlicaListManagement14.SPMetadataUpdaterService _x64updater14;
        /// <summary>
        /// Taken from the result of the Verify call and forced to false when Verify throws.
        /// </summary>
        bool _canUpdateSystemMetadata;

        string _siteUrl = string.Empty;
        string _serviceTicket = string.Empty;

        /// <summary>
        /// The parameterless constructor keeps these initial values unencrypted and never calls
        /// Verify, so it has no proxy.
        /// </summary>
        private string _serviceParity = ListManagement.i.acq();
        private string _requestParity = ListManagement.i.acr();
        private string _fetchRequestParity = ListManagement.i.acs();

        System.Net.ICredentials _credentials;

        public TermSetEnumerator() { }
        public TermSetEnumerator(string siteUrl, RequestManager requestManager)
        {
            _siteUrl = string.Empty;
            _serviceTicket = string.Empty;

            _serviceParity = ListManagement.i.acq();
            _requestParity = ListManagement.i.acr();
            _fetchRequestParity = ListManagement.i.acs();

            _siteUrl = siteUrl;

            _requestManager = requestManager;
            _credentials = requestManager.GetCredentials();

            _canUpdateSystemMetadata = false;

            // Encryption has to happen before Verify, which sends _serviceParity as it stands; the
            // fetch parity is used later by the lookups.
            _serviceParity = AesEncryptor.Encrypt(_serviceParity);
            _requestParity = AesEncryptor.Encrypt(_requestParity);
            _fetchRequestParity = AesEncryptor.Encrypt(_fetchRequestParity);

            // A SoapHeaderException from Verify reaches the caller as an ApplicationException,
            // while other failures are only logged.
            Verify();
        }

        internal void Verify()
        {
            try
            {
                _x64updater14 = new XPlicaListManagement14.SPMetadataUpdaterService();
                // The endpoint address is the site URL with a fixed suffix appended, so siteUrl
                // must not already contain that suffix.
                _x64updater14.Url = _siteUrl + ListManagement.i.acm();
                _x64updater14.Credentials = _credentials;

                if (_requestManager != null)
                {
                    // Proxy settings come from the request manager only when one was given.
                    _requestManager.ConfigureRequest(_x64updater14, _siteUrl);
                }

                XPlicaListManagement14.SPServiceHeader mdate = new XPlicaListManagement14.SPServiceHeader();
                mdate.ServiceParity = _serviceParity;
                mdate.ServiceVersion = ListManagement.i.acn();
                _x64updater14.SPServiceHeaderValue = mdate;


                // The service sets the ticket in the header during Verify, so it is read back only
                // after the call.
                _canUpdateSystemMetadata = _x64updater14.Verify();
                _serviceTicket = _x64updater14.SPServiceHeaderValue.ServiceTicket;

            }
            catch (System.Web.Services.Protocols.SoapHeaderException souEx)
            {
                _canUpdateSystemMetadata = false;
                throw new System.ApplicationException(souEx.Message);
            }
            catch (System.Exception ex)
            {
                // The proxy stays assigned after this failure, so the later lookups still try the
                // service and log their own errors.
                _canUpdateSystemMetadata = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.aco(), ListManagement.i.acp(), new object[] { ex.Message });
            }
        }

        public XPlicaListManagement14.TermDetails[] GetTermsByLabel(Guid listGuid, string fieldName, string termLabel, int resultCollectionSize)
        {
            string xmlOutput = string.Empty;
            XPlicaListManagement14.TermDetails[] terms = null;

            if (_x64updater14 != null)
            {
                try
                {
                    // A new header is built for every call, carrying the ticket captured by the
                    // last Verify.
                    XPlicaListManagement14.SPMetadataFetcherHeader mdFetcher = new XPlicaListManagement14.SPMetadataFetcherHeader();
                    mdFetcher.ServiceTicket = _serviceTicket;
                    mdFetcher.FetchRequestParity = _fetchRequestParity;

                    _x64updater14.SPMetadataFetcherHeaderValue = mdFetcher;

                    terms = _x64updater14.GetTermsByLabel(listGuid, fieldName, termLabel, false, resultCollectionSize);
                }
                catch (System.Exception ex)
                {
                    string message = ex.Message;

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.acj(), ListManagement.i.acl(), fieldName, termLabel, ex.Message);
                }
            }

            // Null when there is no proxy or when the call threw.
            return terms;
        }

        public Int32 GetWssIdOfTerm(Guid sspID, Guid termSetId, Guid termId)
        {
            string xmlOutput = string.Empty;
            // Returned unchanged when there is no proxy or the call fails, so callers treat -1 as
            // not found.
            Int32 wssId = -1;

            if (_x64updater14 != null)
            {
                try
                {
                    XPlicaListManagement14.SPMetadataFetcherHeader mdFetcher = new XPlicaListManagement14.SPMetadataFetcherHeader();
                    mdFetcher.ServiceTicket = _serviceTicket;
                    mdFetcher.FetchRequestParity = _fetchRequestParity;

                    _x64updater14.SPMetadataFetcherHeaderValue = mdFetcher;

                    wssId = _x64updater14.GetWssIdOfTerm(sspID, termSetId, termId);
                }
                catch (System.Exception ex)
                {
                    string message = ex.Message;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.acj(), ListManagement.i.ack(), new object[] { ex.Message });
                }
            }

            return wssId;
        }

        public bool HasDockitWebService
        {
            // Reports the outcome of the most recent Verify, false after any exception in it.
            get { return _canUpdateSystemMetadata; }
        }

        #region IDisposable Members
        /// <summary>
        /// Safe to call repeatedly, because the proxy is disposed only while non-null and then
        /// cleared.
        /// </summary>
        public void Dispose()
        {
            if (_x64updater14 != null)
            {
                _x64updater14.Dispose();
                _x64updater14 = null;
            }

            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
