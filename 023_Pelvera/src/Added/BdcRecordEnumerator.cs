// The business data (BDC) record lookup that 022's BdcRecordsViewerDialog opens, missing from the first commit:
// written from that dialog, beside its taxonomy sibling TermSetEnumerator, and asking the program's server service
// (the 2007 edition's proxy, as 018's TaskRunnerCore does for business data). The service serves an entity's finder
// filters (GetBdcFilters) and a record by its identifier (GetLobRecordByID); it has no filtered search, so a record is
// found by the identifier typed for any filter.
using System;
using System.Collections.Generic;
using Pelvera.Dockit.AllList.Updating.SOM;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public class BdcRecordEnumerator : IDisposable
    {
        private XPlicaListManagement12.SPMetadataUpdaterService _service;
        private readonly string _webUrl;
        private string _serviceTicket = string.Empty;
        private readonly string _fetchRequestParity;

        public BdcRecordEnumerator(string webUrl, HttpRequestManager requestManager)
        {
            _webUrl = webUrl;
            _fetchRequestParity = AesEncryptor.Encrypt(ListManagement.i.acs());
            try
            {
                _service = new XPlicaListManagement12.SPMetadataUpdaterService();
                _service.Url = webUrl + ListManagement.i.acm();
                _service.Credentials = requestManager.GetCredentials();
                requestManager.ConfigureRequest(_service, webUrl);

                XPlicaListManagement12.SPServiceHeader header = new XPlicaListManagement12.SPServiceHeader();
                header.ServiceParity = AesEncryptor.Encrypt(ListManagement.i.acq());
                header.ServiceVersion = ListManagement.i.acn();
                _service.SPServiceHeaderValue = header;
                _service.Verify();
                _serviceTicket = _service.SPServiceHeaderValue.ServiceTicket;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(BdcRecordEnumerator), nameof(BdcRecordEnumerator), webUrl, ex.Message);
            }
        }

        private void PrepareFetch()
        {
            XPlicaListManagement12.SPMetadataFetcherHeader fetcher = new XPlicaListManagement12.SPMetadataFetcherHeader();
            fetcher.ServiceTicket = _serviceTicket;
            fetcher.FetchRequestParity = _fetchRequestParity;
            _service.SPMetadataFetcherHeaderValue = fetcher;
        }

        /// <summary>The finder filters of the column's entity; none when the service can't be asked (errorMessage says why).</summary>
        public string[] GetBdcFilters(SPField field, ref string errorMessage)
        {
            try
            {
                PrepareFetch();
                return _service.GetBdcFilters(_webUrl, field.ParentList.ID, field.InternalName) ?? new string[0];
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                return new string[0];
            }
        }

        /// <summary>The records of the column's entity whose identifier is filterValue (see the note above).</summary>
        public XPlicaListManagement12.LobSystemDetails[] GetBdcSecondaryFields(SPField field, string filterKey, string filterValue, ref string errorMessage)
        {
            List<XPlicaListManagement12.LobSystemDetails> records = new List<XPlicaListManagement12.LobSystemDetails>();
            try
            {
                PrepareFetch();
                XPlicaListManagement12.LobSystemDetails record = _service.GetLobRecordByID(_webUrl, field.ParentList.ID, field.InternalName, filterValue);
                if (record != null)
                {
                    records.Add(record);
                }
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
            }
            return records.ToArray();
        }

        public void Dispose()
        {
            if (_service != null)
            {
                _service.Dispose();
                _service = null;
            }
        }
    }
}
