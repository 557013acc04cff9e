using System;
using System.Collections;
using System.Collections.Generic;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Web.Services.Protocols;
using System.Xml;

using App.Migration;
using AuthModels;
using Logging;
using RemoteSiteModel;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

using XPlicaListManagement14 = Pelvera.XPlica.Exporting.XPlicaListManagement14;
using XPlicaListManagement15 = Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Encryption
{
	public partial class SharePointListClient : IDisposable
	{
		#region Variables
		private XPlicaListManagement15.SPMetadataUpdaterService metaUpdaterService15;

		private bool isConnect;
		private bool isVersionChecked;
		private bool successfulWebServiceCall;

		private bool webService12Grant;
		private bool webService14Grant;
		private bool webService15Grant;

		private System.Net.ICredentials exporterCredentials;

		private string siteURL = string.Empty;
		private string webServiceURL = string.Empty;
		private string ticket = string.Empty;

		private string spParity = Strings.ªв();
		private string spRequestParity = Strings.ªг();
		private string spFetchRequestParity = Strings.ªд();
		#endregion Variables

		#region Constructor
		/// <summary>
		/// Leaves atr and every proxy null, so the version-dispatching calls below fail or do
		/// nothing until they are set.
		/// </summary>
		public SharePointListClient()
		{
		}

		/// <summary>
		/// Initializes a new instance of the class.
		/// </summary>
		/// <param name="siteUrl">Url of the site.</param>
		/// <param name="webServiceUrl">Url of the web service.</param>
		/// <param name="globalDetails">Provides the credentials to be used for accessing the service.</param>
		public SharePointListClient(string siteUrl, string webServiceUrl, ContextProvider globalDetails)
		{
			// Resets the fields that the field initializers already set, then overwrites them from
			// the arguments below.
			siteURL = string.Empty;
			webServiceURL = string.Empty;
			ticket = string.Empty;

			spParity = Strings.ªв();
			spRequestParity = Strings.ªг();
			spFetchRequestParity = Strings.ªд();

			siteURL = siteUrl;
			webServiceURL = webServiceUrl;

			ats = globalDetails;
			exporterCredentials = globalDetails.GetCredentials();

			isConnect = false;
			successfulWebServiceCall = false;

			// The service and request parity values are sent encrypted. The fetch parity is sent
			// as it stands.
			spParity = PasswordEncryption.Encrypt(spParity);
			spRequestParity = PasswordEncryption.Encrypt(spRequestParity);

			// Connects immediately, so constructing a client makes network calls and can throw
			// ApplicationException on a SOAP header fault.
			VerifyByVersion();
		}

		/// <summary>
		/// Initializes a new instance of the class.
		/// </summary>
		/// <param name="siteUrl">Url of the site.</param>
		/// <param name="webServiceUrl">Url of the web service.</param>
		/// <param name="globalDetails">Provides the credentials to be used for accessing the service.</param>
		/// <param name="sharePointVersion">Version of the SharePoint server.</param>
		public SharePointListClient(string siteUrl, string webServiceUrl, ContextProvider globalDetails, SharePointVersion sharePointVersion)
		{
			// Same setup as the constructor above, except that the server version is also stored,
			// which lets VerifyByVersion actually connect.
			siteURL = string.Empty;
			webServiceURL = string.Empty;
			ticket = string.Empty;

			spParity = Strings.ªв();
			spRequestParity = Strings.ªг();
			spFetchRequestParity = Strings.ªд();

			siteURL = siteUrl;
			webServiceURL = webServiceUrl;

			ats = globalDetails;
			exporterCredentials = globalDetails.GetCredentials();
			atr = sharePointVersion;

			isConnect = false;
			successfulWebServiceCall = false;

			spParity = PasswordEncryption.Encrypt(spParity);
			spRequestParity = PasswordEncryption.Encrypt(spRequestParity);

			VerifyByVersion();
		}
		#endregion Constructor

		#region Methods
		/// <summary>
		/// Connects to every service level up to and including the server version, and does nothing
		/// when atr is null, leaving IsConnected false. The ticket field is overwritten by each
		/// connect in turn, so the ticket kept is the one from the highest version service.
		/// </summary>
		internal void VerifyByVersion()
		{
			if (atr != null)
			{
				if (atr.RxXYXZ() == 12)
				{
					// Only the 2007-level service is used here, and IsVerified stays false on this
					// path.
					ConnectSharePoint2007();

					isConnect = webService12Grant;
					return;
				}

				if (atr.RxXYXZ() == 14)
				{
					ConnectSharePoint2007();
					ConnectSharePoint2010();

					// Both service levels must grant access; if either one failed, the client
					// reports it is not connected.
					isConnect = webService12Grant && webService14Grant;

					isVersionChecked = true;

					return;
				}

				if (atr.RxXYXZ() == 15)
				{
					ConnectSharePoint2007();
					ConnectSharePoint2010();
					ConnectSharePoint2013();

					// When the context reports the default platform type, the endpoint is also
					// pinged. The ping result goes only to LastCallSucceeded and does not affect
					// isConnect.
					if (ats.__n6da22fd2cb386e0adfba0668() == default(Pelvera.SharePoint.Remoting.SharePointType))
					{
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ώ(), Strings.ªб());
						PingEndpoint();
					}

					// All three service levels must grant access for a version-15 server to count
					// as connected.
					isConnect = webService12Grant && webService14Grant && webService15Grant;

					isVersionChecked = true;

					return;
				}

				// Version 15 has already returned above, so this branch runs only for versions
				// above 15. For those, only the ping is done and no service proxy is created, so
				// isConnect stays false.
				if (atr.RxXYXZ() >= 15)
				{
					PingEndpoint();
				}
			}
		}

		/// <summary>
		/// Sends a single request to the web service URL and records whether a response came back.
		/// Failures are logged and never thrown.
		/// </summary>
		internal void PingEndpoint()
		{
			HttpWebRequest request = null;
			HttpWebResponse response = null;
			try
			{
				request = (HttpWebRequest)WebRequest.Create(string.Concat(webServiceURL, Strings.csw()));
				request.ContentType = Strings.csx();
				request.Headers.Add(Strings.csy(), Strings.csx());
				request.Method = Strings.ªЯ();
				request.Credentials = exporterCredentials;

				ats.AssociateCredentialConfiguration(request);

				// GetResponse throws for error status codes, so the flag is set only when the
				// server returns a success response.
				response = (HttpWebResponse)request.GetResponse();
				successfulWebServiceCall = true;
			}
			catch (Exception ex)
			{
				successfulWebServiceCall = false;
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªа(), ex.Message);
			}
			finally
			{
				// The response is closed in finally so the connection goes back to the pool even
				// if a later step throws.
				if (response != null)
				{
					response.Close();
					response = null;
				}

				request = null;
			}
		}

		/// <summary>
		/// Creates the 2007-level proxy and exchanges the encrypted parity for a service ticket. A
		/// SOAP header fault is rethrown as ApplicationException, so it escapes the constructor.
		/// Any other error is logged and only clears the grant.
		/// </summary>
		internal void ConnectSharePoint2007()
		{
			try
			{
				atl = new SPMetadataUpdaterService();
				atl.Url = string.Concat(siteURL, Strings.ªЬ());
				atl.Credentials = exporterCredentials;

				ats.AssociateCredentialConfiguration(atl, siteURL);

				SPServiceHeader spServiceHeader = new SPServiceHeader();
				spServiceHeader.ServiceParity = spParity;
				spServiceHeader.ServiceVersion = Strings.ªЭ();

				atl.SPServiceHeaderValue = spServiceHeader;

				// Verify must run before the ticket is read, because the ticket comes back in the
				// header that Verify fills in.
				webService12Grant = atl.Verify();
				ticket = atl.SPServiceHeaderValue.ServiceTicket;
			}
			catch (SoapHeaderException soapHeaderException)
			{
				webService12Grant = false;
				throw new ApplicationException(soapHeaderException.Message);
			}
			catch (Exception ex)
			{
				webService12Grant = false;
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЮ(), ex.Message);
			}
		}

		/// <summary>
		/// Same handshake as the 2007 level, against the 2010-level endpoint with its own header
		/// type and version string. On success it replaces the ticket.
		/// </summary>
		internal void ConnectSharePoint2010()
		{
			try
			{
				atm = new XPlicaListManagement14.SPMetadataUpdaterService();
				atm.Url = string.Concat(siteURL, Strings.ªЩ());
				atm.Credentials = exporterCredentials;

				ats.AssociateCredentialConfiguration(atm, siteURL);

				XPlicaListManagement14.SPServiceHeader spServiceHeader = new XPlicaListManagement14.SPServiceHeader();
				spServiceHeader.ServiceParity = spParity;
				spServiceHeader.ServiceVersion = Strings.ªЪ();

				atm.SPServiceHeaderValue = spServiceHeader;

				webService14Grant = atm.Verify();
				ticket = atm.SPServiceHeaderValue.ServiceTicket;
			}
			catch (SoapHeaderException soapHeaderException)
			{
				webService14Grant = false;
				throw new ApplicationException(soapHeaderException.Message);
			}
			catch (Exception ex)
			{
				webService14Grant = false;
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЫ(), ex.Message);
			}
		}

		/// <summary>
		/// Same handshake against the 2013-level endpoint. When it succeeds, its ticket replaces
		/// any ticket obtained by the lower levels.
		/// </summary>
		internal void ConnectSharePoint2013()
		{
			try
			{
				metaUpdaterService15 = new XPlicaListManagement15.SPMetadataUpdaterService();
				metaUpdaterService15.Url = string.Concat(siteURL, Strings.ªЦ());
				metaUpdaterService15.Credentials = exporterCredentials;

				ats.AssociateCredentialConfiguration(metaUpdaterService15, siteURL);

				XPlicaListManagement15.SPServiceHeader spServiceHeader = new XPlicaListManagement15.SPServiceHeader();
				spServiceHeader.ServiceParity = spParity;
				spServiceHeader.ServiceVersion = Strings.dzu();

				metaUpdaterService15.SPServiceHeaderValue = spServiceHeader;

				webService15Grant = metaUpdaterService15.Verify();
				ticket = metaUpdaterService15.SPServiceHeaderValue.ServiceTicket;
			}
			catch (SoapHeaderException soapHeaderException)
			{
				webService15Grant = false;
				throw new ApplicationException(soapHeaderException.Message);
			}
			catch (Exception ex)
			{
				webService15Grant = false;
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªШ(), ex.Message);
			}
		}

		/// <summary>
		/// Builds a 10-byte token that carries the update type at a random position. Byte 2 records
		/// that position and is always in 3..9, so the marker can never overwrite itself or bytes 0
		/// and 1. All other bytes are random.
		/// </summary>
		private string GenerateRequestToken(int updateType)
		{
			byte[] tokenBytes = new byte[10];
			int markerIndex = 2;
			int valueIndex;

			Array.Clear(tokenBytes, 0, 10);

			using (RandomNumberGenerator random = new RNGCryptoServiceProvider())
			{
				random.GetBytes(tokenBytes);

				byte[] position = new byte[1];
				random.GetBytes(position);
				// The random byte is reduced modulo 7 and shifted by 3, so the result is in 3..9.
				// For example, a random byte of 200 gives 200 % 7 = 4, so valueIndex is 7.
				valueIndex = 3 + position[0] % 7;
			}

			tokenBytes[markerIndex] = (byte)valueIndex;
			// The update type is truncated to one byte. Encoding.ASCII turns every byte above 127
			// into '?', so an update type or random byte outside 0..127 does not reach the string
			// unchanged. In the example above, byte 2 holds 7 and byte 7 holds the update type.
			tokenBytes[valueIndex] = (byte)updateType;

			// The raw bytes can include control and other characters that are not valid in XML
			// names. EncodeName escapes each of these as _xHHHH_, so the token can travel in a
			// SOAP header.
			string token = XmlConvert.EncodeName(Encoding.ASCII.GetString(tokenBytes));
			return token;
		}

		/// <summary>
		/// Capture the document set version by creating a new version of it
		/// </summary>
		/// <param name="docSetGuid">Guid of the document set itself</param>
		/// <param name="relativeUrl">Relative url of the document set</param>
		/// <param name="majorVersion">Indicates whether the new version will be created as major or minor</param>
		/// <param name="comment">Comment of the new version</param>
		/// <param name="resultStatus">Empty when success, Exception Message when failed</param>
		public void CaptureVersion(DocumentSetRef documentSet, Guid docSetGuid, string relativeUrl, bool majorVersion, string comment, ref string resultStatus)
		{
			// Empty means either success or that no call was made. For version 12, or when the
			// matching proxy is null, nothing is sent and the status stays empty.
			resultStatus = string.Empty;
			if (atr.RxXYXZ() == 15 && metaUpdaterService15 != null)
			{
				try
				{
					metaUpdaterService15.CaptureDocumentSetVersion(docSetGuid, relativeUrl, majorVersion, comment);
					string comments = (majorVersion ? Strings.ªФ() : Strings.ªУ());
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЧ(), new object[] { relativeUrl, comments });
				}
				catch (Exception ex)
				{
					resultStatus = ex.Message;
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЧ(), ex.Message);
				}
			}
			else if (atr.RxXYXZ() == 14 && atm != null)
			{
				try
				{
					atm.CaptureDocumentSetVersion(docSetGuid, relativeUrl, majorVersion, comment);
					string comments = (majorVersion ? Strings.ªФ() : Strings.ªУ());
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЧ(), new object[] { relativeUrl, comments });
				}
				catch (Exception ex)
				{
					resultStatus = ex.Message;
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЧ(), ex.Message);
				}
			}
		}

		/// <summary>
		/// Activates the configured features on the SiteCollection
		/// </summary>
		/// <param name="featureGuidsWithDelimiter">Specifies the SiteCollection's feature guids which are to be activated separated by ';'</param>
		/// <returns>True when success, false when failed</returns>
		public bool ActivateSiteCollectionFeature(string featureGuidsWithDelimiter)
		{
			string ex = string.Empty;
			bool success = false;

			try
			{
				// Dispatches to the proxy that matches the server version. If no branch matches,
				// nothing is called, the message stays empty, and the method reports success.
				if (atr.RxXYXZ() == 15 && metaUpdaterService15 != null)
					ex = metaUpdaterService15.ActivateSiteCollectionFeature(featureGuidsWithDelimiter);
				else if (atr.RxXYXZ() == 14 && atm != null)
					ex = atm.ActivateSiteCollectionFeature(featureGuidsWithDelimiter);
				else if (atr.RxXYXZ() == 12 && atl != null)
					ex = atl.ActivateSiteCollectionFeature(featureGuidsWithDelimiter);
			}
			catch (Exception exception)
			{
				// A thrown exception is logged and its message kept, so the result below is
				// false.
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ί(), exception.Message);
				ex = exception.Message;
			}

			// The service reports failure by returning a non-empty message instead of throwing.
			if (ex != null && ex != string.Empty)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªТ(), ex);
			}
			else
				success = true;

			return success;
		}

		/// <summary>
		/// Activates the configured features on the Site
		/// </summary>
		/// <param name="featureGuidsWithDelimiter">Specifies the Site's feature guids which are to be activated separated by ';'</param>
		/// <returns>True when success, false when failed</returns>
		public bool ActivateSiteFeature(string featureGuidsWithDelimiter, ref string status)
		{
			status = string.Empty;
			bool result = false;
			try
			{
				if (atr.RxXYXZ() == 15 && metaUpdaterService15 != null)
					status = metaUpdaterService15.ActivateSiteFeature(featureGuidsWithDelimiter);
				else if (atr.RxXYXZ() == 14 && atm != null)
					status = atm.ActivateSiteFeature(featureGuidsWithDelimiter);
				else if (atr.RxXYXZ() == 12 && atl != null)
					status = atl.ActivateSiteFeature(featureGuidsWithDelimiter);
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªР(), ex.Message);
				// The exception text is copied into status, so a thrown error also makes the
				// method return false.
				status = ex.Message;
			}

			if (status != null && status != string.Empty)
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªС(), status);
			else
				result = true;
			return result;
		}

		/// <summary>
		/// Requests for the SiteCollection's Features
		/// </summary>
		public string[] GetSiteFeatureIds(string[] guids)
		{
			// The out parameter carries the server-side error text. It is logged, and not
			// returned.
			string resultSet = string.Empty;
			string[] result = null;
			try
			{
				if (atr.RxXYXZ() == 15 && metaUpdaterService15 != null)
					result = metaUpdaterService15.GetSiteFeatureIds(guids, out resultSet);
				else if (atr.RxXYXZ() == 14 && atm != null)
					result = atm.GetSiteFeatureIds(guids, out resultSet);
				else if (atr.RxXYXZ() == 12 && atl != null)
					result = atl.GetSiteFeatureIds(guids, out resultSet);
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªО(), ex.Message);
			}

			if (resultSet != null && resultSet != string.Empty)
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªП(), resultSet);

			return result;
		}

		/// <summary>
		/// Requests for the SiteCollection's Features. 
		/// This will returns the SiteCollection Features without any prior knowledge.
		/// </summary>
		public string[] GetSiteFeatures(ref string resultSet)
		{
			// resultSet returns the server-side error text to the caller as well as writing it to
			// the log.
			resultSet = string.Empty;
			string[] result = null;
			try
			{
				if (atr.RxXYXZ() == 15 && metaUpdaterService15 != null)
					result = metaUpdaterService15.GetSiteFeatures(out resultSet);
				else if (atr.RxXYXZ() == 14 && atm != null)
					result = atm.GetSiteFeatures(out resultSet);
				else if (atr.RxXYXZ() == 12 && atl != null)
					result = atl.GetSiteFeatures(out resultSet);
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ά(), ex.Message);
			}

			if (resultSet != null && resultSet != string.Empty)
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªН(), resultSet);

			return result;
		}

		/// <summary>
		/// Adds a new view to a SharePoint list
		/// </summary>
		/// <param name="listGuidOrName">GUID or the Name of the list in SharePoint</param>
		/// <param name="viewDetail">Specifies the detail of the view that need to be added</param>
		/// <param name="viewResult">Exception Message when failed</param>
		/// <returns>Guid of the added view</returns>
		public string AddView(string listGuidOrName, ListViewInfo viewDetail, ref string viewResult)
		{
			List<string> fieldsList = null;
			string guidView = string.Empty;
			// When atl is null, no request is sent and an empty GUID string is returned with
			// viewResult left untouched.
			if (atl != null)
			{
				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					// View and list-item updates send a fixed request token. Only the
					// system-metadata updates generate a token that carries the update type.
					spHeader.RequestToken = Strings.ªЉ();
					spHeader.RequestParity = spRequestParity;
					atl.SPMetadataUpdaterHeaderValue = spHeader;
					try
					{
						// With a null viewDetail, fieldsList stays null and the next statements
						// throw. That throw lands in the inner catch and is reported through
						// viewResult.
						if (viewDetail != null)
						{
							fieldsList = new List<string>();

							foreach (ColumnDefinition cd in viewDetail.GetViewFields())
							{
								fieldsList.Add(cd.GetInternalName());
							}
						}

						ViewDetails tempDetail = new ViewDetails();

						tempDetail.Title = viewDetail.BYp5WZ();
						tempDetail.ViewFields = fieldsList.ToArray();

						string temp = viewDetail.GetCamlQuery().GetCamlQuery();

						try
						{
							// Strips the pattern from the query before sending it. If the pattern
							// itself fails, the query is sent unchanged rather than aborting the
							// whole view.
							tempDetail.ViewQuery = Regex.Replace(temp, Strings.ªЛ(), "");
						}
						catch (Exception queryException)
						{
							ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªЎ(), Strings.ªМ(), queryException.Message);
							tempDetail.ViewQuery = temp;
						}

						tempDetail.ViewData = viewDetail.__n761527143db9ab933ea7622c();
						tempDetail.Scope = viewDetail.GetViewFieldsXml();
						tempDetail.PersonalView = viewDetail.oEJqi();
						tempDetail.MobileDefaultView = viewDetail.elNZW();
						tempDetail.DefaultView = viewDetail.nEBhLZ();
						tempDetail.MobileView = viewDetail.__n16d00c5ae40080cdd8159aa2();
						tempDetail.ViewType = viewDetail.GetFieldTypeName();
						tempDetail.Paged = viewDetail.__ncabe920fe0be094f0b27a684();
						tempDetail.ContentTypeID = viewDetail.rqRAP();
						// The row limit is cast without a check, so a negative limit wraps around.
						// For example, -1 becomes 4294967295.
						tempDetail.RowLimit = (uint)viewDetail.UKZ5Z();

						guidView = atl.AddView(listGuidOrName, tempDetail);
					}
					catch (Exception ex)
					{
						viewResult = ex.Message;
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.λ(), new object[] { Strings.ªВ(), ex.Message });
					}
					finally
					{
						// Cleared in finally so that every exit path drops the list.
						fieldsList = null;
					}
				}
				catch (Exception ex)
				{
					viewResult = ex.Message;
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.λ(), ex.Message);
				}
			}
			return guidView;
		}

		/// <summary>
		/// Updates an existing view
		/// </summary>
		/// <param name="listGuidOrName">GUID or the Name of the list where the view detail will be updated</param>
		/// <param name="viewDetail">Specifies the detail of the view that need to be updated</param>
		/// <param name="viewResult">Exception Message when failed</param>
		public void UpdateView(string listGuidOrName, ListViewInfo viewDetail, ref string viewResult)
		{
			List<string> fieldsList = null;
			if (atl != null)
			{
				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = Strings.ªЉ();
					spHeader.RequestParity = spRequestParity;
					atl.SPMetadataUpdaterHeaderValue = spHeader;
					try
					{
						if (viewDetail != null)
						{
							fieldsList = new List<string>();

							foreach (ColumnDefinition cd in viewDetail.GetViewFields())
							{
								fieldsList.Add(cd.GetInternalName());
							}
						}

						ViewDetails tempDetail = new ViewDetails();

						// The title is taken from a different member here than in AddView.
						tempDetail.Title = viewDetail.GetObjectId().ToString();
						tempDetail.ViewFields = fieldsList.ToArray();
						tempDetail.ViewQuery = viewDetail.GetCamlQuery().GetCamlQuery();
						tempDetail.ViewData = viewDetail.__n761527143db9ab933ea7622c();
						tempDetail.Scope = viewDetail.GetViewFieldsXml();
						tempDetail.PersonalView = viewDetail.oEJqi();
						tempDetail.MobileDefaultView = viewDetail.elNZW();
						tempDetail.DefaultView = viewDetail.nEBhLZ();
						tempDetail.MobileView = viewDetail.__n16d00c5ae40080cdd8159aa2();
						tempDetail.ViewType = viewDetail.GetFieldTypeName();
						tempDetail.Paged = viewDetail.__ncabe920fe0be094f0b27a684();
						tempDetail.ContentTypeID = viewDetail.rqRAP();
						tempDetail.RowLimit = (uint)viewDetail.UKZ5Z();

						atl.UpdateView(listGuidOrName, tempDetail);
					}
					catch (Exception ex)
					{
						viewResult = ex.Message;
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.κ(), new object[] { Strings.ªВ(), ex.Message });
					}
					finally
					{
						fieldsList = null;
					}
				}
				catch (Exception ex)
				{
					viewResult = ex.Message;
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.κ(), ex.Message);
				}
			}
		}

		/// <summary>
		/// Updates the system metadata of the SharePoint file with the specified field name with some value
		/// </summary>
		/// <param name="listGuidOrName">GUID or the Name of the list</param>
		/// <param name="systemMetadataUpdateDetails">Specifies the information of the update that need to be done in the SharePoint list</param>
		public void UpdateFileMetadata(string listGuidOrName, SPMetadataUpdateDetails systemMetadataUpdateDetails)
		{
			// A null details object makes the call a no-op. This method sets IsFolder on the
			// caller's object, so the caller sees the change after the call.
			if (atl != null && systemMetadataUpdateDetails != null)
			{
				systemMetadataUpdateDetails.IsFolder = false;

				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					// The token carries the update type, which is encoded by GenerateRequestToken,
					// so the type must be in 0..127 to survive the ASCII conversion.
					spHeader.RequestToken = GenerateRequestToken((int)systemMetadataUpdateDetails.UpdateType);
					spHeader.RequestParity = spRequestParity;

					atl.SPMetadataUpdaterHeaderValue = spHeader;

					atl.UpdateSystemMetadata(listGuidOrName, systemMetadataUpdateDetails);
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªК(), ex.Message);
				}
			}
		}

		/// <summary>
		/// Updates the system metadata of the SharePoint Folder with the specified field name with some value
		/// </summary>
		/// <param name="listGuidOrName">GUID or the Name of the list or library</param>
		/// <param name="systemMetadataUpdateDetails">Specifies the information of the update that need to be done in the SharePoint list</param>
		public void UpdateFolderMetadata(string listGuidOrName, SPMetadataUpdateDetails systemMetadataUpdateDetails)
		{
			if (atl != null && systemMetadataUpdateDetails != null)
			{
				// Marks the same details object as a folder update. This value also stays on the
				// caller's object.
				systemMetadataUpdateDetails.IsFolder = true;

				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = GenerateRequestToken((int)systemMetadataUpdateDetails.UpdateType);
					spHeader.RequestParity = spRequestParity;

					atl.SPMetadataUpdaterHeaderValue = spHeader;

					atl.UpdateSystemMetadata(listGuidOrName, systemMetadataUpdateDetails);
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЙ(), ex.Message);
				}
			}
		}

		/// <summary>
		/// Updates the system metadata of the SharePoint list item with the specified field name with some value
		/// </summary>
		/// <param name="item">The item whose information need to be updated</param>
		/// <param name="systemMetadataUpdateDetails">Specifies the information of the update that need to be done in the SharePoint list</param>
		public void UpdateListItemMetadata(FileItem item, SPMetadataUpdateDetails systemMetadataUpdateDetails)
		{
			if (atl != null && systemMetadataUpdateDetails != null)
			{
				// List-item updates are sent as non-folder updates, and the item's own reference
				// replaces the list name.
				systemMetadataUpdateDetails.IsFolder = false;

				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = GenerateRequestToken((int)systemMetadataUpdateDetails.UpdateType);
					spHeader.RequestParity = spRequestParity;

					atl.SPMetadataUpdaterHeaderValue = spHeader;

					atl.UpdateListItemSystemMetadata(item.GetFullUrl(), systemMetadataUpdateDetails);
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªИ(), ex.Message);
				}
			}
		}

		/// <summary>
		/// Updates the content approval status of the SharePoint folder with the specified approval type.
		/// </summary>
		/// <param name="folderRelativePath">Specifies the relative path of the folder relative to the library</param>
		/// <param name="approvalStatusType">Specifies the approval status that need to be set for the folder</param>
		/// <param name="comment">Specifies the information that need to be added as comment during approval</param>
		public void SetApprovalStatus(string folderRelativePath, SPContentApprovalStatusType approvalStatusType, string comment)
		{
			if (atl != null)
			{
				try
				{
					// Builds an approval-status update for a folder from scratch, so none of the
					// caller's metadata is sent along with it.
					SPMetadataUpdateDetails spMetadataUpdateDetails = new SPMetadataUpdateDetails();
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();

					spMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.UpdateApprovalStatus;
					spMetadataUpdateDetails.ApprovalStatusType = approvalStatusType;
					spMetadataUpdateDetails.Comment = comment;
					spMetadataUpdateDetails.IsFolder = true;

					spHeader.ServiceTicket = ticket;
					// The token must be generated after UpdateType is set, because it encodes that
					// value.
					spHeader.RequestToken = GenerateRequestToken((int)spMetadataUpdateDetails.UpdateType);
					spHeader.RequestParity = spRequestParity;

					atl.SPMetadataUpdaterHeaderValue = spHeader;

					atl.UpdateSystemMetadata(folderRelativePath, spMetadataUpdateDetails);
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЗ(), ex.Message);
				}
			}
		}

		/// <summary>
		/// Adds an empty item to a SharePoint List
		/// </summary>
		/// <param name="listGuidOrName">GUID or the Name of the list or library into which the item should be added.</param>
		/// <param name="contentTypeGuid">GUID of the ContentType whose item should be added.</param>
		/// <param name="docType">Document type of the item.</param>
		/// <param name="fileName">Only for adding a new document to a library, specify the file name here</param>
		public bool AddItem(string listGuidOrName, string contentTypeGuid, int docType, string fileName)
		{
			string webServiceExceptionMessage = string.Empty;
			bool result = false;
			try
			{
				// Exceptions are logged and their message is checked below.
				if (atr.RxXYXZ() == 15 && metaUpdaterService15 != null)
					metaUpdaterService15.AddItem(listGuidOrName, contentTypeGuid, docType, fileName);
				else if (atr.RxXYXZ() == 14 && atm != null)
					atm.AddItem(listGuidOrName, contentTypeGuid, docType, fileName);
				else if (atr.RxXYXZ() == 12 && atl != null)
					atl.AddItem(listGuidOrName, contentTypeGuid, docType, fileName);
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ω(), ex.Message);
				webServiceExceptionMessage = ex.Message;
			}

			if (webServiceExceptionMessage != null && webServiceExceptionMessage != string.Empty)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЖ(), webServiceExceptionMessage);
			}
			else
				result = true;
			return result;
		}

		/// <summary>
		/// Adds or updates the SharePoint item with the contents provided in the item and stores the returned id in the item.
		/// </summary>
		public void AddOrUpdateListItem(FileItem item, bool updateVersion, SPMetadataUpdateDetails updateDetails)
		{
			if (atl != null)
			{
				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = Strings.ªЉ();
					spHeader.RequestParity = spRequestParity;
					atl.SPMetadataUpdaterHeaderValue = spHeader;
					try
					{
						// An empty string is passed here where TryAddOrUpdateListItem passes the
						// item's own reference.
						string result = atl.AddOrUpdateListItem(item.GetList().GetFullUrl(), item.__nd8854e557838932bfe799d76().GetFullUrl(), string.Empty, updateVersion, item.Lysq0Z(string.Empty), updateDetails);

						// A non-empty result is the server's id. It is stored on the item with a
						// prefix, and an empty result is only logged.
						if (!string.IsNullOrEmpty(result))
						{
							item.b6ACg(string.Concat(Strings.bme(), result));
						}
						else
						{
							ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªД(), Strings.ªЕ());
						}
					}
					catch (Exception ex)
					{
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªД(), new object[] { Strings.ªВ(), ex.Message });
					}
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªД(), ex.Message);
				}
			}
		}

		/// <summary>
		/// Updates the SharePoint item with the contents provided in the item.
		/// </summary>
		/// <param name="item">The item containing the content to be updated</param>
		/// <param name="updateVersion">Specifies whether the item should be updated as a major version</param>
		public void UpdateListItem(FileItem item, bool updateVersion)
		{
			if (atl != null)
			{
				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = Strings.ªЉ();
					spHeader.RequestParity = spRequestParity;
					atl.SPMetadataUpdaterHeaderValue = spHeader;
					try
					{
						atl.UpdateListItem(item.GetFullUrl(), updateVersion, item.q132Z(string.Empty));
					}
					catch (Exception ex)
					{
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªГ(), new object[] { Strings.ªВ(), ex.Message });
					}
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªГ(), ex.Message);
				}
			}
		}

		/// <summary>
		/// Adds or updates the SharePoint item with the contents provided in the item.
		/// </summary>
		/// <param name="item">The item containing the content to be updated</param>
		/// <param name="updateVersion">Specifies whether the item should be updated as a major version</param>
		/// <returns>True when success, false when failed</returns>
		public bool TryAddOrUpdateListItem(FileItem item, bool updateVersion, SPMetadataUpdateDetails updateDetails)
		{
			bool result = false;
			if (atl != null)
			{
				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = Strings.ªЉ();
					spHeader.RequestParity = spRequestParity;
					atl.SPMetadataUpdaterHeaderValue = spHeader;
					try
					{
						// The returned id is discarded, and only the absence of an exception
						// counts as success.
						atl.AddOrUpdateListItem(item.GetList().GetFullUrl(), item.__nd8854e557838932bfe799d76().GetFullUrl(), item.GetFullUrl(), updateVersion, item.q132Z(string.Empty), updateDetails);
						result = true;
					}
					catch (Exception ex)
					{
						result = false;
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ό(), new object[] { Strings.ªВ(), ex.Message });
					}
				}
				catch (Exception ex)
				{
					result = false;
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ό(), ex.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Updates the SharePoint item identified by its id with the contents provided in the item.
		/// </summary>
		/// <param name="item">The item containing the content to be updated</param>
		/// <param name="updateVersion">Specifies whether the item to be updated should be in major version</param>
		public void UpdateListItemById(FileItem item, bool updateVersion)
		{
			if (atl != null)
			{
				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = Strings.ªЉ();
					spHeader.RequestParity = spRequestParity;
					atl.SPMetadataUpdaterHeaderValue = spHeader;
					try
					{
						// Targets the item by its id instead of by its reference.
						atl.UpdateListItemByID(item.GetList().GetFullUrl(), item.GetObjectId(), updateVersion, item.q132Z(string.Empty));
					}
					catch (Exception ex)
					{
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªГ(), new object[] { Strings.ªВ(), ex.Message });
					}
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªГ(), ex.Message);
				}
			}
		}

		/// <summary>
		/// Adds an attachment to the item in a SharePoint List.
		/// </summary>
		/// <param name="item">The item to which the attachment is added</param>
		/// <param name="attachmentFileName">Specifies name of the attachment file that need to be added</param>
		/// <param name="attachmentContent">The binary content of the attachment file to be added</param>
		/// <returns>Empty string when success, else Exception Message</returns>
		public string AddAttachment(FileItem item, string attachmentFileName, byte[] attachmentContent)
		{
			// Empty means success, or that atl is null and nothing was sent. An error in the
			// header setup is logged but still returns empty.
			string result = string.Empty;

			if (atl != null)
			{
				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = Strings.ªЉ();
					spHeader.RequestParity = spRequestParity;
					atl.SPMetadataUpdaterHeaderValue = spHeader;
					try
					{
						atl.AddAttachment(item.GetFullUrl(), attachmentFileName, attachmentContent);
					}
					catch (Exception ex)
					{
						result = ex.Message;
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ψ(), new object[] { Strings.ªВ(), ex.Message });
					}
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ψ(), ex.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Removes an attachment from an item in a SharePoint List.
		/// </summary>
		/// <param name="item">The item from which the attachment is removed</param>
		/// <param name="attachmentFileName">Specifies the name of the attachment file that need to be removed</param>
		/// <returns>Empty string when success, else Exception Message</returns>
		public string RemoveAttachment(FileItem item, string attachmentFileName)
		{
			string result = string.Empty;
			if (atl != null)
			{
				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = Strings.ªЉ();
					spHeader.RequestParity = spRequestParity;
					atl.SPMetadataUpdaterHeaderValue = spHeader;
					try
					{
						atl.RemoveAttachment(item.GetFullUrl(), attachmentFileName);
					}
					catch (Exception ex)
					{
						result = ex.Message;
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.χ(), new object[] { Strings.ªВ(), ex.Message });
					}
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.χ(), ex.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Gets the global audiences in a sharepoint portal
		/// </summary>
		/// <returns>Array of global audiences</returns>
		public SPGlobalAudience[] GetGlobalAudiences()
		{
			SPGlobalAudience[] tempGlobalAudiences = null;

			if (atl != null)
			{
				try
				{
					// Read calls use the fetcher header with the fetch parity. Calls that change
					// data use the updater header with the request parity.
					SPMetadataFetcherHeader spHeader = new SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atl.SPMetadataFetcherHeaderValue = spHeader;

					tempGlobalAudiences = atl.GetGlobalAudiences();
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.cft(), ex.Message);
				}
			}
			return tempGlobalAudiences;
		}

		/// <summary>
		/// Gets the adsPath connected with the specified name
		/// </summary>
		/// <returns>ADsPath on success but empty otherwise</returns>
		public string GetAdsPath(string globalSharedLibraryName)
		{
			string result = string.Empty;
			if (atl != null)
			{
				try
				{
					SPMetadataFetcherHeader spHeader = new SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atl.SPMetadataFetcherHeaderValue = spHeader;

					result = atl.GetADsPath(globalSharedLibraryName);
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.υ(), ex.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Gets the alerts of SharePoint portal
		/// </summary>
		/// <returns>AlertDetail array on success and null otherwise</returns>
		public AlertDetail[] GetAlerts()
		{
			// There is no null check on atl, and no header is set. A missing proxy shows up as a
			// logged exception and a null result.
			string resultSet = string.Empty;
			AlertDetail[] result = null;
			try
			{
				result = atl.GetAlerts(out resultSet);

				if (!string.IsNullOrEmpty(resultSet))
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªБ(), resultSet);
				}
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.γ(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Creates the alerts in SharePoint portal
		/// </summary>
		/// <param name="alertDetail">AlertDetail array</param>
		/// <returns>String array of created ids</returns>
		public string[] CreateAlerts(AlertDetail[] alertDetail, out string resultSet, out string[] failedIds)
		{
			string[] result = null;
			resultSet = string.Empty;
			failedIds = null;
			try
			{
				// The out values keep whatever the proxy set before it threw. They are preset so
				// they are defined if the call fails.
				result = atl.CreateAlerts(alertDetail, out resultSet, out failedIds);
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.β(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Gets the content type Workflows in a portal
		/// </summary>
		/// <returns>One or more array of WorkflowDetails</returns>
		public WorkflowDetails[] GetContentTypeWorkflows(out string resultSet)
		{
			resultSet = string.Empty;
			WorkflowDetails[] result = null;
			try
			{
				result = atl.GetContentTypeWorkflows(out resultSet);
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ν(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Gets the Workflows of the given lists
		/// </summary>
		/// <returns>One or more array of WorkflowDetails</returns>
		public WorkflowDetails[] GetListWorkflows(string[] listNames, out string resultSet)
		{
			resultSet = string.Empty;
			WorkflowDetails[] result = null;
			try
			{
				result = atl.GetListWorkflows(listNames, out resultSet);
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.μ(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Gets the web template in a portal
		/// </summary>
		/// <returns>the web template in a string</returns>
		public string GetWebTemplate(out string resultSet)
		{
			string result = string.Empty;
			// Stays null when atl is null. When the call throws, the exception text is returned
			// here instead.
			resultSet = null;
			if (atl != null)
			{
				try
				{
					SPMetadataFetcherHeader spHeader = new SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atl.SPMetadataFetcherHeaderValue = spHeader;
					try
					{
						result = atl.GetWebTemplate(out resultSet);
					}
					catch (Exception e)
					{
						resultSet = e.Message;
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªЎ(), Strings.Σ(), e.Message);
					}
				}
				catch (Exception e)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªЎ(), Strings.Σ(), e.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Creates the specified columns in the List
		/// </summary>
		/// <param name="columnDetailsArr">Array of ColumnDetails</param>
		/// <param name="listGUIDOrName">GUID or the Name of the list in SharePoint</param>
		public string[] CreateListColumns(ColumnDetails[] columnDetailsArr, string listGUIDOrName)
		{
			string[] result = null;
			if (atl != null)
			{
				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = Strings.ªЉ();
					spHeader.RequestParity = spRequestParity;
					atl.SPMetadataUpdaterHeaderValue = spHeader;
					try
					{
						result = atl.CreateListColumn(columnDetailsArr, listGUIDOrName);
					}
					catch (Exception ex)
					{
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªА(), ex.Message);
					}
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªА(), ex.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Creates the specified SiteColumns in the SharePoint Portal
		/// </summary>
		/// <param name="columnDetailsArr">Array of ColumnDetails</param>
		public string[] CreateSiteColumns(ColumnDetails[] columnDetailsArr)
		{
			string[] result = null;
			if (atl != null)
			{
				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = Strings.ªЉ();
					spHeader.RequestParity = spRequestParity;
					atl.SPMetadataUpdaterHeaderValue = spHeader;
					try
					{
						result = atl.CreateSiteColumn(columnDetailsArr);
					}
					catch (Exception ex)
					{
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Ψ(), ex.Message);
					}
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Ψ(), ex.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Gets the hostname of the server
		/// </summary>
		/// <returns>Hostname of the server</returns>
		public string GetHostName()
		{
			string result = string.Empty;
			string temp = string.Empty;
			try
			{
				// When the call throws, temp is logged next to the exception message.
				result = atl.GetHostName(out temp);
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Ρ(), result);
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Ρ(), new object[] { ex.Message, temp });
			}
			return result;
		}

		/// <summary>
		/// Gets the content types on the server
		/// </summary>
		/// <returns>Array of ContentTypeDetails instances</returns>
		public ContentTypeDetails[] GetContentTypes(out string[] resultSet)
		{
			resultSet = null;
			ContentTypeDetails[] result = null;
			if (atl != null)
			{
				try
				{
					SPMetadataFetcherHeader spHeader = new SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atl.SPMetadataFetcherHeaderValue = spHeader;
					try
					{
						result = atl.GetContentTypes(out resultSet);
					}
					catch (Exception ex)
					{
						// A client-side exception is wrapped as a one-element result array, so
						// callers read both kinds of failure the same way.
						resultSet = new string[] { ex.Message };
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Φ(), ex.Message);
					}
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Φ(), ex.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Creates the content types on the server
		/// </summary>
		public string[] CreateContentTypes(ContentTypeDetails[] contentTypeDetailsArr)
		{
			string[] result = null;
			if (atl != null)
			{
				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = Strings.ªЉ();
					spHeader.RequestParity = spRequestParity;
					atl.SPMetadataUpdaterHeaderValue = spHeader;
					try
					{
						result = atl.CreateContentTypes(contentTypeDetailsArr);
					}
					catch (Exception ex)
					{
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЏ(), ex.Message);
					}
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЏ(), ex.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Associates the given content types to the list or web
		/// </summary>
		public string[] AssociateContentTypes(string[] contentTypeNames, string listsOrWebPath)
		{
			string[] result = null;
			if (atl != null)
			{
				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = Strings.ªЉ();
					spHeader.RequestParity = spRequestParity;
					atl.SPMetadataUpdaterHeaderValue = spHeader;
					try
					{
						result = atl.AssociateContentTypes(contentTypeNames, listsOrWebPath);
					}
					catch (Exception ex)
					{
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Χ(), ex.Message);
					}
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Χ(), ex.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Associates site columns to the content type
		/// </summary>
		public string[] AssociateSiteColumns(List<string> columnDetailsArr, string contentTypeName, string listsOrWebPath)
		{
			string[] result = null;
			try
			{
				// A null column list throws inside the try block, so it is logged and null is
				// returned.
				result = atl.AssociateSiteColumns(columnDetailsArr.ToArray(), contentTypeName, listsOrWebPath);
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Ω(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Associates zero or more workflows to the SharePoint Portal
		/// </summary>
		public string[] AssociateWorkflows(List<WorkflowDetails> workflowDetails, out string resultSet)
		{
			string[] result = null;
			resultSet = string.Empty;
			try
			{
				result = atl.AssociateWorkflows(workflowDetails.ToArray(), out resultSet);
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.α(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Checkes whether the given workflow can be added
		/// </summary>
		/// <param name="builtInWorkflowId">An Id of the workflow</param>
		/// <param name="resultSet">The result returned from the SharePoint Server</param>
		/// <param name="workflowType">Workflow type</param>
		/// <returns>True or False</returns>
		public bool CanAssociateWorkflow(Guid builtInWorkflowId, out string resultSet, out string workflowType)
		{
			bool result = false;
			resultSet = string.Empty;
			workflowType = string.Empty;
			try
			{
				result = atl.CanAssociateWorkflow(builtInWorkflowId, out resultSet, out workflowType);
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.bos(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Pauses the workflows with the given name
		/// </summary>
		public string[] PauseWorkflows(string workflowName, out string resultSet)
		{
			string[] result = null;
			resultSet = string.Empty;
			try
			{
				result = atl.PauseWorkflows(workflowName, out resultSet);
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Ϋ(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Resumes the given workflows
		/// </summary>
		public string ResumeWorkflows(List<string> targetWorkflowsNamesArr, string additionalCommand)
		{
			string result = string.Empty;
			try
			{
				// A null or empty list skips the call and returns an empty string.
				if (targetWorkflowsNamesArr != null && targetWorkflowsNamesArr.Count > 0)
					result = atl.ResumeWorkflows(targetWorkflowsNamesArr.ToArray(), additionalCommand);
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Ϊ(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Create a sharepoint list
		/// </summary>
		/// <param name="listDisplayName">Name of the list</param>
		/// <param name="listParameters">Details of the list to create</param>
		/// <param name="resultSet">Exception Message when failed</param>
		public string CreateList(string listDisplayName, ListCreationDetails listParameters, out string resultSet)
		{
			string result = string.Empty;
			resultSet = string.Empty;
			if (atl != null)
			{
				try
				{
					SPMetadataUpdaterHeader spHeader = new SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = Strings.ªЉ();
					spHeader.RequestParity = spRequestParity;
					atl.SPMetadataUpdaterHeaderValue = spHeader;
					try
					{
						result = atl.CreateList(listDisplayName, listParameters, out resultSet);
					}
					catch (Exception ex)
					{
						resultSet = ex.Message;
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Π(), ex.Message);
					}
				}
				catch (Exception ex)
				{
					resultSet = ex.Message;
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Π(), ex.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Create a site
		/// </summary>
		/// <param name="webUrl">Url of the site</param>
		/// <param name="siteParameters">Details of the site to create</param>
		/// <param name="resultSet">Exception Message when failed</param>
		public string CreateWeb(string webUrl, SiteCreationDetails siteParameters, out string resultSet)
		{
			resultSet = string.Empty;
			string result = string.Empty;
			try
			{
				result = atl.CreateWeb(webUrl, siteParameters, out resultSet);
			}
			catch (Exception ex)
			{
				resultSet = ex.Message;
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªЎ(), Strings.Τ(), ex.Message);
			}
			return result;
		}

		public string LinkWithMeeting(string meetingId, string workspaceSiteUrl, int actionType, out string resultSet)
		{
			resultSet = string.Empty;
			string result = string.Empty;

			try
			{
				// Uses the 2010-level proxy with no null check. When that proxy was never created,
				// the call fails, is logged, and returns empty.
				result = atm.LinkWithMeeting(meetingId, workspaceSiteUrl, actionType, out resultSet);
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Ғ(), ex.Message);
			}

			return result;
		}

		/// <summary>
		/// Replaces all the web page links
		/// </summary>
		public void ReplaceWebPageLinks(string oldLink, string newLink)
		{
			string resultSet = string.Empty;
			try
			{
				resultSet = atm.ReplaceWebPageLinks(oldLink, newLink);

				if (!string.IsNullOrEmpty(resultSet))
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЋ(), resultSet);
				}
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЌ(), ex.Message);
			}
		}

		/// <summary>
		/// Gets the versions of a list item
		/// </summary>
		public Dictionary<string, Hashtable> GetVersions(string listName)
		{
			// Always returns a table and never null. When a step fails, the table holds the
			// versions added so far.
			Dictionary<string, Hashtable> versionsTable = new Dictionary<string, Hashtable>();

			string resultSet = string.Empty;
			try
			{
				if (atm != null)
				{
					XPlicaListManagement14.SPMetadataUpdaterHeader spHeader = new XPlicaListManagement14.SPMetadataUpdaterHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.RequestToken = Strings.ªЉ();
					spHeader.RequestParity = spRequestParity;
					atm.SPMetadataUpdaterHeaderValue = spHeader;

					XPlicaListManagement14.VersionStack[] mvArr = atm.GetVersions(listName, out resultSet);
					try
					{
						if (mvArr != null)
						{
							foreach (XPlicaListManagement14.VersionStack version in mvArr)
							{
								Hashtable metaValue = new Hashtable();
								foreach (XPlicaListManagement14.StackDictionary infoDictionary in version.metadataTable)
								{
									// Hashtable.Add throws on a repeated field name, and
									// Dictionary.Add below throws on a repeated version id. Either
									// one stops the loop, and the error is logged by the inner
									// catch.
									metaValue.Add(infoDictionary.fieldName, infoDictionary.value);
								}
								versionsTable.Add(version.versionID, metaValue);
							}
						}
					}
					catch (Exception ex)
					{
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЊ(), ex.Message);
					}
				}
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Қ(), ex.Message);
			}
			return versionsTable;
		}

		/// <summary>
		/// Gets the business data external content types in SharePoint Portal
		/// </summary>
		/// <returns>A array of ExternalContentTypeDetails instances</returns>
		public XPlicaListManagement14.ExternalContentTypeDetails[] GetExternalContentTypes()
		{
			XPlicaListManagement14.ExternalContentTypeDetails[] result = null;

			if (atm != null)
			{
				try
				{
					XPlicaListManagement14.SPMetadataFetcherHeader spHeader = new XPlicaListManagement14.SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atm.SPMetadataFetcherHeaderValue = spHeader;
					try
					{
						result = atm.GetExternalContentTypeInformation();
					}
					catch (Exception ex)
					{
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЈ(), ex.Message);
					}
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЈ(), ex.Message);
				}
			}

			return result;
		}

		/// <summary>
		/// Gets the final routing destination folder url
		/// </summary>
		public string GetFinalRoutingDestinationFolderUrl(string webUrl, string routingParameter)
		{
			string result = string.Empty;

			if (atm != null)
			{
				try
				{
					XPlicaListManagement14.SPMetadataFetcherHeader spHeader = new XPlicaListManagement14.SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atm.SPMetadataFetcherHeaderValue = spHeader;

					result = atm.GetFinalRoutingDestinationFolderUrl(webUrl, routingParameter);
				}
				catch (Exception ex)
				{
					result = string.Empty;
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.њ(), ex.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Gets the TermSets
		/// </summary>
		/// <returns>A array of TermSetDetails instances</returns>
		public XPlicaListManagement14.TermSetDetails[] GetTermSets()
		{
			XPlicaListManagement14.TermSetDetails[] result = null;

			if (atm != null)
			{
				try
				{
					XPlicaListManagement14.SPMetadataFetcherHeader spHeader = new XPlicaListManagement14.SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atm.SPMetadataFetcherHeaderValue = spHeader;
					try
					{
						result = atm.GetTermSetInformation();
					}
					catch (Exception ex)
					{
						ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЇ(), ex.Message);
					}
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЇ(), ex.Message);
				}
			}

			return result;
		}

		/// <summary>
		/// Gets the Terms from the taxonomy server by label
		/// </summary>
		public XPlicaListManagement14.TermDetails[] GetTermsByLabel(Guid termStoreId, string termSetName, string label, int termsCount)
		{
			XPlicaListManagement14.TermDetails[] result = null;

			if (atm != null)
			{
				try
				{
					XPlicaListManagement14.SPMetadataFetcherHeader spHeader = new XPlicaListManagement14.SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atm.SPMetadataFetcherHeaderValue = spHeader;
					// The fourth argument is always true here and cannot be changed by callers.
					result = atm.GetTermsByLabel(termStoreId, termSetName, label, true, termsCount);
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªІ(), new object[] { termSetName, label, ex.Message });
				}
			}
			return result;
		}

		/// <summary>
		/// Gets the ID of the Term in the site
		/// </summary>
		/// <returns>term ID, -1 when failed</returns>
		public int GetWssIdOfTerm(Guid termStoreGuid, Guid termSetGuid, Guid termGuid)
		{
			// -1 means that either the 2010-level proxy is missing or the call failed.
			int result = -1;

			if (atm != null)
			{
				try
				{
					XPlicaListManagement14.SPMetadataFetcherHeader spHeader = new XPlicaListManagement14.SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atm.SPMetadataFetcherHeaderValue = spHeader;
					result = atm.GetWssIdOfTerm(termStoreGuid, termSetGuid, termGuid);
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Ґ(), ex.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Adds a term in taxonomy server
		/// </summary>
		public XPlicaListManagement14.TermDetails AddTerms(Guid termStoreGuid, string termName, Guid termSetGuid, string termSetName)
		{
			// Starts as an empty instance, so a failure returns an empty object instead of null.
			XPlicaListManagement14.TermDetails result = new XPlicaListManagement14.TermDetails();

			if (atm != null)
			{
				try
				{
					XPlicaListManagement14.SPMetadataFetcherHeader spHeader = new XPlicaListManagement14.SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atm.SPMetadataFetcherHeaderValue = spHeader;
					result = atm.AddTerms(termStoreGuid, termName, termSetGuid, termSetName);
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.џ(), new object[] { termName, termSetName, ex.Message });
				}
			}
			return result;
		}

		/// <summary>
		/// Create Document Set on SharePoint Server 2010
		/// </summary>
		/// <param name="listRelativeUrl">Relative URL of the list in which the Document Set should be created</param>
		/// <param name="documentSetName">Name of the document set</param>
		/// <param name="cTypeId">Content Type ID with which the Document Set should be created</param>
		/// <param name="addToAllDocumentSetAndContentTypes">Specifies whether the Document Set should be added to all Document Sets and all content types group or not</param>
		/// <param name="resultStatus">Result of the Document Set creation is returned as exception in string format</param>
		/// <returns>Boolean value specifies whether the Document Set creation is success or not</returns>
		public bool CreateDocumentSet(string listRelativeUrl, string documentSetName, string cTypeId, bool addToAllDocumentSetAndContentTypes, ref string resultStatus)
		{
			bool result = false;

			if (atm != null)
			{
				try
				{
					// Document set creation sends the fetcher header, not the updater header.
					XPlicaListManagement14.SPMetadataFetcherHeader spHeader = new XPlicaListManagement14.SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atm.SPMetadataFetcherHeaderValue = spHeader;

					result = atm.CreateDocumentSet(listRelativeUrl, documentSetName, cTypeId, addToAllDocumentSetAndContentTypes);
				}
				catch (Exception ex)
				{
					result = false;
					// resultStatus is written only on failure and keeps its incoming value on
					// success.
					resultStatus = ex.Message;
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ў(), ex.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Get the Drop off library url configured to hold all the routed content from the Information Routing site 
		/// </summary>
		/// <param name="webUrl">Url of the web</param>
		/// <returns>Drop off library configured for the site collection</returns>
		public string GetDropOffLibraryUrl(string webUrl)
		{
			string result = string.Empty;

			if (atm != null)
			{
				try
				{
					XPlicaListManagement14.SPMetadataFetcherHeader spHeader = new XPlicaListManagement14.SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atm.SPMetadataFetcherHeaderValue = spHeader;

					result = atm.GetDropOffLibraryUrl(webUrl);
				}
				catch (Exception ex)
				{
					result = string.Empty;
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.њ(), ex.Message);
				}
			}
			return result;
		}

		/// <param name="targetLobSystemName">Name of the LOB system instance in the target environment with which the entities are to be mapped to.</param>
		/// <param name="sourcePropertyDescriptorId">Id of the property descriptor in the source environment which contains the source reference value and whose mapping need to found.</param>
		/// <param name="targetLobEntityNamespace">Namespace of the LOB Entity in the target environment with which the entities are to be mapped to.</param>
		/// <param name="targetLobEntityInstanceName">Name of the LOB Entity in the target environment with which the entities are to be mapped to.</param>
		/// <param name="targetLobEntityPropertyName">Name of the LOB Entity property in the target environment with which the entities are to be mapped to.</param>
		/// <returns>The LOB mapping details</returns>
		public LobSystemDetails GetPropertyId(string targetLobSystemName, string sourcePropertyDescriptorId, string targetLobEntityNamespace, string targetLobEntityInstanceName, string targetLobEntityPropertyName, out string resultSet)
		{
			LobSystemDetails result = null;
			resultSet = string.Empty;

			if (atl != null)
			{
				try
				{
					SPMetadataFetcherHeader spHeader = new SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atl.SPMetadataFetcherHeaderValue = spHeader;

					// A malformed descriptor id makes the Guid constructor throw FormatException,
					// which ends in the catch and sets resultSet.
					result = atl.GetPropertyID(targetLobSystemName, new Guid(sourcePropertyDescriptorId), targetLobEntityNamespace, targetLobEntityInstanceName, targetLobEntityPropertyName);
				}
				catch (Exception ex)
				{
					resultSet = ex.Message;
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ς(), ex.Message);
				}
			}

			return result;
		}

		/// <returns>The LOB record details</returns>
		public LobSystemDetails GetLobRecordById(string targetLobSystemName, string sourcePropertyDescriptorId, string targetLobEntityNamespace, string targetLobEntityInstanceName, out string resultSet)
		{
			LobSystemDetails result = null;
			resultSet = string.Empty;

			if (atl != null)
			{
				try
				{
					SPMetadataFetcherHeader spHeader = new SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atl.SPMetadataFetcherHeaderValue = spHeader;

					result = atl.GetLobRecordByID(targetLobSystemName, new Guid(sourcePropertyDescriptorId), targetLobEntityNamespace, targetLobEntityInstanceName);
				}
				catch (Exception ex)
				{
					resultSet = ex.Message;
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ς(), ex.Message);
				}
			}

			return result;
		}

		/// <param name="targetLobSystemName">Name of the LOB system instance in the target environment with which the entities are to be mapped to.</param>
		/// <param name="sourcePropertyDescriptorId">Id of the property descriptor in the source environment which contains the source reference value and whose mapping need to found.</param>
		/// <param name="targetLobEntityNamespace">Namespace of the LOB Entity in the target environment with which the entities are to be mapped to.</param>
		/// <param name="targetLobEntityInstanceName">Name of the LOB Entity in the target environment with which the entities are to be mapped to.</param>
		/// <param name="targetLobEntityPropertyName">Name of the LOB Entity property in the target environment with which the entities are to be mapped to.</param>
		/// <param name="resultSet">Exception Message when failed.</param>
		/// <returns>The LOB mapping details</returns>
		public XPlicaListManagement14.LobSystemDetails GetPropertyIdV14(string targetLobSystemName, string sourcePropertyDescriptorId, string targetLobEntityNamespace, string targetLobEntityInstanceName, string targetLobEntityPropertyName, out string resultSet)
		{
			XPlicaListManagement14.LobSystemDetails result = null;
			resultSet = string.Empty;

			if (atm != null)
			{
				try
				{
					XPlicaListManagement14.SPMetadataFetcherHeader spHeader = new XPlicaListManagement14.SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atm.SPMetadataFetcherHeaderValue = spHeader;

					result = atm.GetPropertyID(targetLobSystemName, new Guid(sourcePropertyDescriptorId), targetLobEntityNamespace, targetLobEntityInstanceName, targetLobEntityPropertyName);
				}
				catch (Exception ex)
				{
					resultSet = ex.Message;
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЅ(), new object[] { targetLobEntityNamespace, targetLobEntityInstanceName, targetLobEntityPropertyName, ex.Message });
				}
			}

			return result;
		}

		/// <param name="resultSet">Exception Message when failed.</param>
		/// <returns>Always null; only the fetch header is set</returns>
		public XPlicaListManagement14.LobSystemDetails GetLobSystemDetails(string targetLobSystemName, string sourcePropertyDescriptorId, string targetLobEntityNamespace, string targetLobEntityInstanceName, out string resultSet)
		{
			XPlicaListManagement14.LobSystemDetails result = null;
			resultSet = string.Empty;

			if (atm != null)
			{
				try
				{
					XPlicaListManagement14.SPMetadataFetcherHeader spHeader = new XPlicaListManagement14.SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					// Only the header is set here. No service call follows, so the result is
					// always null.
					atm.SPMetadataFetcherHeaderValue = spHeader;
				}
				catch (Exception ex)
				{
					resultSet = ex.Message;
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ς(), ex.Message);
				}
			}

			return result;
		}

		/// <summary>
		/// Gets the encoded property id through the service matching the server version
		/// </summary>
		public string GetEncodedPropertyIdForVersion(string propertyId)
		{
			string result = string.Empty;
			try
			{
				// Only versions 12 and 14 are handled. Any other version, or a null atr, returns
				// an empty string.
				if (atr != null)
				{
					if (atr.RxXYXZ() == 12)
					{
						result = GetEncodedPropertyId12(propertyId);
					}
					else if (atr.RxXYXZ() == 14)
					{
						result = GetEncodedPropertyId14(propertyId);
					}
				}
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ρ(), ex.Message);
			}
			return result;
		}

		public string GetEncodedPropertyId12(string propertyId)
		{
			string result = string.Empty;
			if (atl != null)
			{
				try
				{
					SPMetadataFetcherHeader spHeader = new SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atl.SPMetadataFetcherHeaderValue = spHeader;
					result = atl.GetEncodedPropertyID(propertyId);
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ρ(), ex.Message);
				}
			}
			return result;
		}

		public string GetEncodedPropertyId14(string propertyId)
		{
			string result = string.Empty;
			if (atm != null)
			{
				try
				{
					XPlicaListManagement14.SPMetadataFetcherHeader spHeader = new XPlicaListManagement14.SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atm.SPMetadataFetcherHeaderValue = spHeader;
					result = atm.GetEncodedPropertyID(propertyId);
				}
				catch (Exception ex)
				{
					ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ρ(), ex.Message);
				}
			}
			return result;
		}

		/// <summary>
		/// Gets the role assignments at item level in the SharePoint site
		/// </summary>
		/// <param name="itemUrl">Url of the item</param>
		/// <returns>Array of RoleAssignment</returns>
		public RoleAssignment[] GetItemPermissions(string itemUrl, ref bool tryGetSpRoleAssignments, ref int inheritedPermissionItems, ref bool stopFurtherRoleAssignment)
		{
			// This 100-slot array of nulls is returned unchanged when atl is null or the call
			// throws. Callers therefore get a non-null array even on failure.
			RoleAssignment[] result = new RoleAssignment[100];
			try
			{
				if (atl != null)
				{
					SPMetadataFetcherHeader spHeader = new SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atl.SPMetadataFetcherHeaderValue = spHeader;

					result = atl.GetAssociatedPermissionForItem(itemUrl, ref tryGetSpRoleAssignments, ref inheritedPermissionItems, ref stopFurtherRoleAssignment);
				}
			}
			catch (Exception ex)
			{
				// A failure here tells the caller to stop asking for further role assignments.
				stopFurtherRoleAssignment = true;
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЄ(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Gets the role assignments at list level in the SharePoint site
		/// </summary>
		/// <param name="listUrl">Url of the list</param>
		/// <returns>Array of RoleAssignment</returns>
		public RoleAssignment[] GetListPermissions(string listUrl, ref int inheritedPermissionItems, ref bool stopFurtherRoleAssignment)
		{
			RoleAssignment[] result = new RoleAssignment[100];
			try
			{
				if (atl != null)
				{
					SPMetadataFetcherHeader spHeader = new SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atl.SPMetadataFetcherHeaderValue = spHeader;
					result = atl.GetAssociatedPermissionForList(listUrl, ref inheritedPermissionItems, ref stopFurtherRoleAssignment);
				}
			}
			catch (Exception ex)
			{
				stopFurtherRoleAssignment = true;
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЃ(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Checks whether the item has unique role assignments
		/// </summary>
		/// <param name="itemUrl">Url of the item</param>
		/// <returns>true if it has unique role assignments, false otherwise</returns>
		public bool HasUniqueRoleAssignments(string itemUrl)
		{
			bool result = false;
			try
			{
				if (atl != null)
				{
					SPMetadataFetcherHeader spHeader = new SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atl.SPMetadataFetcherHeaderValue = spHeader;

					result = atl.HasUniqueRoleAssignments(itemUrl);
				}
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.Ё(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Breaks the role inheritance at list level in the SharePoint site
		/// </summary>
		/// <param name="listUrl">Url of the List</param>
		/// <returns>true or false</returns>
		public bool BreakListRoleInheritance(string listUrl, int copyRole, string folderRelativePath, string[] itemIds)
		{
			bool result = false;
			try
			{
				if (atl != null)
				{
					SPMetadataFetcherHeader spHeader = new SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atl.SPMetadataFetcherHeaderValue = spHeader;
					// Success means only that no exception was thrown. The service call returns
					// nothing to check.
					atl.BreakRoleInheritanceOfList(listUrl, copyRole, folderRelativePath, itemIds);
					result = true;
				}
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЂ(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Breaks the role inheritance of list items in the SharePoint site
		/// </summary>
		/// <param name="listUrl">Url of the List</param>
		/// <returns>true or false</returns>
		public bool BreakListItemRoleInheritance(string listUrl, int copyRole, string folderRelativePath, string[] itemIds)
		{
			bool result = false;
			try
			{
				if (atl != null)
				{
					SPMetadataFetcherHeader spHeader = new SPMetadataFetcherHeader();
					spHeader.ServiceTicket = ticket;
					spHeader.FetchRequestParity = spFetchRequestParity;
					atl.SPMetadataFetcherHeaderValue = spHeader;

					atl.BreakRoleInheritanceOfListItem(listUrl, copyRole, folderRelativePath, itemIds);
					result = true;
				}
			}
			catch (Exception ex)
			{
				ExportLogger.GetErrorLogWriter().WriteToLog(Strings.ªώ(), Strings.ªЁ(), ex.Message);
			}
			return result;
		}

		#endregion Methods

		#region Properties

		/// <summary>
		/// Checks whether the user can make a connection with webservice.
		/// </summary>
		public bool IsConnected
		{
			// True only when every service level up to the server version returned a grant.
			get
			{
				return isConnect;
			}
		}

		/// <summary>
		/// Checks whether the last endpoint call succeeded.
		/// </summary>
		public bool LastCallSucceeded
		{
			// Set only by PingEndpoint, so it says nothing about the other calls.
			get
			{
				return successfulWebServiceCall;
			}
		}

		/// <summary>
		/// True after a version 14 or 15 connect attempt, even if that attempt failed. It is never
		/// set for version 12.
		/// </summary>
		public bool IsVerified
		{
			get
			{
				return isVersionChecked;
			}
		}

		/// <summary>
		/// The ticket from the last successful Verify, or empty if none succeeded.
		/// </summary>
		public string ServiceTicket
		{
			get
			{
				return ticket;
			}
		}

		#endregion Properties

		#region IDisposable Members

		/// <summary>
		/// Only the 2007-level proxy is disposed here. The 2010- and 2013-level proxies are left to
		/// the garbage collector.
		/// </summary>
		public void Dispose()
		{
			if (atl != null)
			{
				atl.Dispose();
				atl = null;
			}

			GC.SuppressFinalize(this);
		}

		#endregion

		/// <summary>
		/// A named group of name/value pairs with a title and a path. The pair list starts empty,
		/// never null.
		/// </summary>
		public class ItemGroup
		{
			public string Name = string.Empty;
			public string Title = string.Empty;
			public string Path = string.Empty;
			public List<SharePointListClient.NameValuePair> Pairs = new List<SharePointListClient.NameValuePair>();

			public ItemGroup()
			{
			}
		}

		/// <summary>
		/// A plain name/value holder. The two-argument constructor can be called only from within
		/// this assembly.
		/// </summary>
		public class NameValuePair
		{
			public string Name;
			public string Value;

			public NameValuePair()
			{
			}

			internal NameValuePair(string name, string value)
			{
				Name = name;
				Value = value;
			}
		}
	}
}
