/*
 * Talks to a remote document service over HTTP. Each command becomes an ASCII, URL-encoded
 * parameter line, written to the request stream with an optional file stream. The decoded reply
 * lands in FormsTicket, which parsers and thrown exception messages then read. Authenticate must
 * run first: it asks an authentication service for the mode, probes the server for its challenge
 * scheme, and sets the mode, scheme, PreAuthenticate flag and Forms cookie that every request
 * builder reads. ParseServerInfo sets the version mode each command carries and decides whether
 * replies get their encoding repaired. ResolveServiceUrl may move the base URL for all later
 * requests.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Text;
using System.Web.Services.Protocols;
using DocumentImport;
using Evaluation;
using Hosting;
using Logging;
using MetadataImport;
using Pelvera.Dockit.Importing.Remoting;

namespace BdcFields
{
    /// <summary>
    /// Holds the connection state for one URL and credential set, with no locking. Every command
    /// overwrites FormsTicket and callers read it straight afterwards, so calls on one instance
    /// need to run one at a time.
    /// </summary>
    internal class RemoteAuthenticator
    {
        #region Private Fields

        /// <summary>
        /// Chunk size for writing the parameter bytes and for copying the file stream. For example,
        /// a 10,000-byte parameter block goes out as 4,096, 4,096 and 1,808 bytes.
        /// </summary>
        private const int StreamingBufferSizeInBytes = 4096;
        /// <summary>
        /// Used for both Timeout and ReadWriteTimeout: 1,800,000 ms divided by 60,000 is 30
        /// minutes.
        /// </summary>
        private const int RequestTimeoutInMilliSeconds = 1800000;

        private string fUrl;
        /// <summary>
        /// Base address for every request; the controller paths are appended to it.
        /// ResolveServiceUrl may replace it after construction.
        /// </summary>
        private string fRequestUrl;
        /// <summary>
        /// Shared reply buffer. A successful request stores its decoded body here; a failed one
        /// stores the server's error text or the exception message. Callers read it right after the
        /// request, either to parse fields or as the message of the Exception they throw, so the
        /// next request overwrites it.
        /// </summary>
        private string FormsTicket;
        /// <summary>
        /// Empty until ParseServerInfo succeeds; while empty, every command line carries
        /// DefaultClientVersion instead.
        /// </summary>
        private string ApplicationClientVersionMode;
        private ICredentials m_Credentials;
        /// <summary>
        /// Null until ParseServerInfo runs; NeedFix reads it to decide whether replies get their
        /// encoding repaired.
        /// </summary>
        private SourceDefinition WebServiceVersion;

        private AuthenticationMode m_AuthenticationMode;
        private WindowsAuthenticationType m_WindowsAuthenticationType;
        /// <summary>
        /// Set by Authenticate: false in plain Windows mode, true in Forms mode and after the
        /// Windows fallback. ApplyAuthToRequest uses it to decide which header to add.
        /// </summary>
        private bool PreAuthenticate = false;
        /// <summary>
        /// Current Forms cookie. GetWindowsAuthTokenHeaderFromServer clears it, and
        /// ApplyAuthToRequest renews it when it is null, expired or stale.
        /// </summary>
        private System.Net.Cookie m_rtFaFormsCookie;
        /// <summary>
        /// Default-constructed, so Scheme starts as null rather than empty; every reader tests it
        /// with string.IsNullOrEmpty.
        /// </summary>
        private AuthChallenge m_webLoginStatus = new AuthChallenge();
        /// <summary>
        /// Starts at construction time and moves forward only on a successful Forms login;
        /// IsCookieStale measures from it.
        /// </summary>
        private DateTime m_CookieValidatedOn = System.DateTime.Now;

        #endregion

        #region Public Constructor

        /// <summary>
        /// Both URL fields start as the given address. Nothing is sent, and the mode stays at its
        /// default until Authenticate runs.
        /// </summary>
        internal RemoteAuthenticator(string Url,
            ICredentials _ICredential)
        {
            fRequestUrl = Url;
            fUrl = Url;
            m_Credentials = _ICredential;
        }

        #endregion

        #region Internal Methods

        /// <summary>
        /// Asks the server for its version and builds SourceDefinition from four tags in the reply.
        /// A tag missing from the reply comes back from GetTagValue as an empty string, which
        /// int.Parse rejects with a FormatException. A failed request throws with the text left in
        /// FormsTicket.
        /// </summary>
        internal void ParseServerInfo(out SourceDefinition _WebServiceVersion)
        {
            if (NonAuthDoGET(ResourceStrings.VersionCommand(), "", null))
            {
                _WebServiceVersion = new SourceDefinition(int.Parse(GetTagValue(FormsTicket, ResourceStrings.VersionMajorTag())), int.Parse(GetTagValue(FormsTicket, ResourceStrings.VersionMinorTag())),
                    int.Parse(GetTagValue(FormsTicket, ResourceStrings.BuildMajorTag())), int.Parse(GetTagValue(FormsTicket, ResourceStrings.BuildMinorTag())));

                // Storing the version changes NeedFix, so replies read from now on are decoded
                // according to the reported major version.
                WebServiceVersion = _WebServiceVersion;

                // From here on every command line carries this mode instead of
                // DefaultClientVersion.
                ApplicationClientVersionMode = WebServiceVersion.WebServiceClientSupportLevel();

                // Logging Version Information
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.GeneralLogCategory(), ResourceStrings.ClientVersionModeMessage(), ApplicationClientVersionMode.ToString());
            }
            else
                throw new Exception(FormsTicket);
        }

        internal string ResolveServiceUrl(string Url)
        {
            System.Text.StringBuilder params_string = new System.Text.StringBuilder();

            System.Uri uNew;
            string sServicePath;
            // Fallback result: the current base address, returned unchanged if reading the reply
            // throws.
            string sServiceUrl = fRequestUrl;

            uNew = new Uri(Url, true);
            // Only the absolute path is sent; the scheme and authority for the result are taken
            // from Url itself.
            params_string.AppendFormat(ResourceStrings.ServiceUrlParam(), URLEncode(uNew.AbsolutePath));

            if (NonAuthDoGET(ResourceStrings.ResolveUrlCommand(), params_string.ToString(), null))
            {
                try
                {
                    sServiceUrl = uNew.GetLeftPart(UriPartial.Authority);
                    sServicePath = GetTagValue(FormsTicket, ResourceStrings.ServicePathTag());

                    if (sServicePath != ResourceStrings.PathSeparator())
                    {
                        sServiceUrl += sServicePath;
                    }

                    fRequestUrl = sServiceUrl;
                    fUrl = sServiceUrl;
                }
                catch (Exception ex)
                {
                    // fRequestUrl is assigned only after the tag has been read, so here it still
                    // holds the old base, and that is what is returned.
                    sServiceUrl = fRequestUrl;

                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.ResolveUrlErrorFormat(),
                        ResourceStrings.ResolveUrlErrorTag(), ex.Message);
                }
            }
            else
                throw new Exception(FormsTicket);

            return sServiceUrl;
        }

        /// <summary>
        /// Posts Url under the encoded-request command. The method either throws with the server's
        /// message or returns true.
        /// </summary>
        internal bool SendEncodedRequest(string Url)
        {
            System.Text.StringBuilder params_string = new System.Text.StringBuilder();
            params_string.AppendFormat(ResourceStrings.EncodedRequestParam(), URLEncode(Url));

            if (!NonAuthDoPOST(ResourceStrings.EncodedRequestCommand(), params_string.ToString(), null))
                throw new Exception(FormsTicket);

            return true;
        }

        /// <summary>
        /// Lists the child folders of Item by walking the text from GetChildListing. Each pass
        /// searches for FolderItemTag from offset 2, skipping the tag the string currently starts
        /// with, and cuts the string at the tag found. The loop leaves only through the break when
        /// no further tag exists; the result is true whenever no exception is thrown.
        /// </summary>
        internal bool ParseChildItems(SharePointItem Item, out List<SharePointItem> Folders)
        {
            Folders = new List<SharePointItem>();
            string sListing = GetChildListing(Item);

            while (sListing != "")
            {
                string sItemUrl;
                int iIndex = sListing.IndexOf(ResourceStrings.FolderItemTag(), 2);

                if (-1 == iIndex)
                    break;

                sListing = sListing.Substring(iIndex);
                // The URL starts one character past the first TagValueSeparator, which treats the
                // separator as a single character.
                sItemUrl = sListing.Substring(sListing.IndexOf(ResourceStrings.TagValueSeparator()) + 1);
                // Each cut drops its end marker and the one character just before it. A missing
                // marker makes IndexOf return -1, giving a negative length that throws out of this
                // method.
                sItemUrl = sItemUrl.Substring(0, sItemUrl.IndexOf(ResourceStrings.FolderItemEnd()) - 1);
                sItemUrl = sItemUrl.Substring(0, sItemUrl.IndexOf(ResourceStrings.ItemUrlEnd()) - 1);

                Folders.Add(new SharePointItem(Item.Context, sItemUrl));
            }

            return true;
        }

        /// <summary>
        /// Collects documents first, then folders, from one listing string. The second loop starts
        /// where the first stopped, at the last document entry, so folder entries are taken only
        /// from the text after it. With no document entries, the first loop breaks at once and the
        /// whole listing is searched for folders.
        /// </summary>
        internal bool ParseChildItemsWithRefs(SharePointItem Item, out List<SharePointItem> Folders, out List<RemoteDocument> Files)
        {
            Folders = new List<SharePointItem>();
            Files = new List<RemoteDocument>();

            string sListing = GetChildListing(Item);
            string sItemUrl;
            int iIndex;

            while (sListing != "")
            {
                iIndex = sListing.IndexOf(ResourceStrings.DocumentItemTag(), 2);

                if (-1 == iIndex)
                    break;

                sListing = sListing.Substring(iIndex);
                sItemUrl = sListing.Substring(sListing.IndexOf(ResourceStrings.TagValueSeparator()) + 1);
                // Document URLs are cut only at ItemUrlEnd, without the FolderItemEnd step used
                // for folders.
                sItemUrl = sItemUrl.Substring(0, sItemUrl.IndexOf(ResourceStrings.ItemUrlEnd()) - 1);

                Files.Add(new RemoteDocument(Item.Context, sItemUrl));
            }

            while (sListing != "")
            {
                iIndex = sListing.IndexOf(ResourceStrings.FolderItemTag(), 2);

                if (-1 == iIndex)
                    break;

                sListing = sListing.Substring(iIndex);
                sItemUrl = sListing.Substring(sListing.IndexOf(ResourceStrings.TagValueSeparator()) + 1);
                sItemUrl = sItemUrl.Substring(0, sItemUrl.IndexOf(ResourceStrings.FolderItemEnd()) - 1);
                sItemUrl = sItemUrl.Substring(0, sItemUrl.IndexOf(ResourceStrings.ItemUrlEnd()) - 1);

                Folders.Add(new SharePointItem(Item.Context, sItemUrl));
            }

            return true;
        }

        /// <summary>
        /// Posts the delete command for the encoded DocUrl; returns true or throws with the
        /// server's message.
        /// </summary>
        internal bool SendDeleteRequest(string DocUrl)
        {
            System.Text.StringBuilder params_string = new System.Text.StringBuilder();
            params_string.AppendFormat(ResourceStrings.DeleteParam(), URLEncode(DocUrl));

            if (!NonAuthDoPOST(ResourceStrings.DeleteCommand(), params_string.ToString(), null))
                throw new Exception(FormsTicket);

            return true;
        }

        /// <summary>
        /// Sends two URL-encoded values in the order TwoParamFormat places them; returns true or
        /// throws with the server's message.
        /// </summary>
        internal bool SendTwoParamRequest(string FirstValue, string SecondValue)
        {
            System.Text.StringBuilder params_string = new System.Text.StringBuilder();
            params_string.AppendFormat(ResourceStrings.TwoParamFormat(), URLEncode(FirstValue), URLEncode(SecondValue));

            if (!NonAuthDoPOST(ResourceStrings.TwoParamCommand(), params_string.ToString(), null))
                throw new Exception(FormsTicket);

            return true;
        }

        /// <summary>
        /// Sends one URL-encoded value; returns true or throws with the server's message.
        /// </summary>
        internal bool SendOneParamRequest(string Value)
        {
            System.Text.StringBuilder params_string = new System.Text.StringBuilder();
            params_string.AppendFormat(ResourceStrings.OneParamFormat(), URLEncode(Value));

            if (!NonAuthDoPOST(ResourceStrings.OneParamCommand(), params_string.ToString(), null))
                throw new Exception(FormsTicket);

            return true;
        }

        /// <summary>
        /// Posts Url with metadata in the pair encoding of GetPairParamsFromCollection, then reads
        /// two named values from the reply's return-value section. A key missing from the reply
        /// yields EmptyResultValue rather than null, so both outputs are set whenever no exception
        /// is thrown.
        /// </summary>
        internal bool SendAndReadPair(string Url, NameValueCollection metadata, out string sFirstValue, out string sSecondValue)
        {
            System.Text.StringBuilder params_string = new System.Text.StringBuilder();
            params_string.AppendFormat(ResourceStrings.PairRequestFormat(), URLEncode(Url), GetPairParamsFromCollection(metadata));

            if (!NonAuthDoPOST(ResourceStrings.PairRequestCommand(), params_string.ToString(), null))
                throw new Exception(FormsTicket);

            NameValueCollection vReturnValue = new NameValueCollection();
            // Parses FormsTicket, which at this point still holds the reply to the request just
            // made.
            ParsingReturnValues(FormsTicket, out vReturnValue);

            if (Array.IndexOf(vReturnValue.AllKeys, ResourceStrings.ResultValueKey()) != -1)
                sFirstValue = vReturnValue[ResourceStrings.ResultValueKey()];
            else
                sFirstValue = ResourceStrings.EmptyResultValue();

            if (Array.IndexOf(vReturnValue.AllKeys, ResourceStrings.SecondValueKey()) != -1)
                sSecondValue = vReturnValue[ResourceStrings.SecondValueKey()];
            else
                sSecondValue = ResourceStrings.EmptyResultValue();

            vReturnValue.Clear();
            vReturnValue = null;

            return true;
        }

        /// <summary>
        /// Encodes user name and password with HttpUtility.UrlEncode only, without the extra
        /// escaping URLEncode adds. The joined string is used as a format with no arguments.
        /// UrlEncode percent-encodes braces, so no braces from the two values reach the format
        /// parser.
        /// </summary>
        internal bool SendCredentialsRequest(string UserName, string Password)
        {
            System.Text.StringBuilder params_string = new System.Text.StringBuilder();

            params_string.AppendFormat(ResourceStrings.CredentialsUserPrefix() + System.Web.HttpUtility.UrlEncode(UserName)
                + ResourceStrings.CredentialsPasswordPrefix() + System.Web.HttpUtility.UrlEncode(Password)
                + ResourceStrings.CredentialsSuffix(), new object[0]);

            if (!NonAuthDoPOST(ResourceStrings.CredentialsCommand(), params_string.ToString(), null))
                throw new Exception(FormsTicket);

            return true;
        }

        /// <summary>
        /// Uploads a file stream with its metadata and returns the unique name the server assigned.
        /// The parameters are the provider and session values, the target folder and the file name,
        /// then, when metadata produced text, a ParamSeparator and that text, then
        /// ParamsTerminator. The reply's metadata section is parsed into a fresh collection. If the
        /// result key is missing, the name is EmptyResultValue and the method returns false; a
        /// failed request throws.
        /// </summary>
        internal bool PostFormWithResult(
            string strFileName,
            NameValueCollection metadata,
            System.IO.Stream fileContentsAsBase64,
            bool AllowExistingFileOverwrite,
            out string sUniqueFileName,
            string RelativeDocLocation,
            bool _IsGetRequest)
        {
            bool bSuccess = true;

            System.Text.StringBuilder params_string = new System.Text.StringBuilder();
            String metadata_string;

            params_string.AppendFormat(ResourceStrings.PostFormatParams(), ResourceStrings.PostProviderValue(), ResourceStrings.PostSessionValue(), URLEncode(RelativeDocLocation));
            params_string.AppendFormat(ResourceStrings.FileNameParam(), URLEncode(strFileName));

            metadata_string = GetMetadataParamsFromCollection(metadata);

            if (metadata_string != "")
                metadata_string = ResourceStrings.ParamSeparator() + metadata_string;

            params_string.Append(metadata_string + ResourceStrings.ParamsTerminator());

            // _IsGetRequest chooses the request shape. With false, AppDoPOST first fetches a
            // scheme label, sets ContentLength from the file stream and writes the body
            // unbuffered. With true, it sends with the plain credentials.
            if (!NonAuthDoPOST(ResourceStrings.PostFormCommand(), params_string.ToString(), fileContentsAsBase64, _IsGetRequest))
                throw new Exception(FormsTicket);

            NameValueCollection vReturnValue = new NameValueCollection();
            ParsingMetadata(FormsTicket, out vReturnValue);

            if (Array.IndexOf(vReturnValue.AllKeys, ResourceStrings.ResultValueKey()) != -1)
            {
                sUniqueFileName = vReturnValue[ResourceStrings.ResultValueKey()];
            }
            else
            {
                sUniqueFileName = ResourceStrings.EmptyResultValue();
                bSuccess = false;
            }

            vReturnValue.Clear();
            vReturnValue = null;

            return bSuccess;
        }

        /// <summary>
        /// Same upload as PostFormWithResult, but the reply's metadata is merged into the caller's
        /// collection: keys the server returned are overwritten and the rest are kept. The unique
        /// name is read from the merged collection, so a result key the caller already supplied
        /// counts as found even when the reply lacks it.
        /// </summary>
        internal bool PostFormWithRefParams(
            string strFileName,
            ref NameValueCollection metadata,
            System.IO.Stream fileContentsAsBase64,
            bool AllowExistingFileOverwrite,
            out string sUniqueFileName,
            string RelativeDocLocation,
            bool _IsGetRequest)
        {
            bool bSuccess = true;

            System.Text.StringBuilder params_string = new System.Text.StringBuilder();
            String metadata_string;

            params_string.AppendFormat(ResourceStrings.PostFormatParams(), ResourceStrings.PostProviderValue(), ResourceStrings.PostSessionValue(), URLEncode(RelativeDocLocation));
            params_string.AppendFormat(ResourceStrings.FileNameParam(), URLEncode(strFileName));

            metadata_string = GetMetadataParamsFromCollection(metadata);

            if (metadata_string != "")
                metadata_string = ResourceStrings.ParamSeparator() + metadata_string;

            params_string.Append(metadata_string + ResourceStrings.ParamsTerminator());

            if (!NonAuthDoPOST(ResourceStrings.PostFormCommand(), params_string.ToString(), fileContentsAsBase64, _IsGetRequest))
                throw new Exception(FormsTicket);

            MergeMetadata(FormsTicket, ref metadata);

            if (Array.IndexOf(metadata.AllKeys, ResourceStrings.ResultValueKey()) != -1)
            {
                sUniqueFileName = metadata[ResourceStrings.ResultValueKey()];

                // MergeMetadata keeps the three-character type header on values, so it is stripped
                // here. For example, a 12-character value whose third character is '|' becomes its
                // last 9 characters.
                if (sUniqueFileName.Length > 2 && sUniqueFileName[2] == '|')
                    sUniqueFileName = sUniqueFileName.Substring(3);
            }
            else
            {
                sUniqueFileName = ResourceStrings.EmptyResultValue();
                bSuccess = false;
            }

            return bSuccess;
        }

        /// <summary>
        /// Posts Url under the URL command; returns true or throws with the server's message.
        /// </summary>
        internal bool SendUrlCommand(string Url)
        {
            System.Text.StringBuilder params_string = new System.Text.StringBuilder();
            params_string.AppendFormat(ResourceStrings.UrlParam(), URLEncode(Url));

            if (!NonAuthDoPOST(ResourceStrings.UrlCommand(), params_string.ToString(), null))
                throw new Exception(FormsTicket);

            return true;
        }

        /// <summary>
        /// Posts Url and parses the reply's metadata section into meta. Returns true only when more
        /// than one field came back, so a reply with a single field counts as no parameters.
        /// </summary>
        internal bool RequestParameters(string Url, out NameValueCollection meta)
        {
            System.Text.StringBuilder params_string = new System.Text.StringBuilder();
            params_string.AppendFormat(ResourceStrings.UrlParam(), URLEncode(Url));

            if (!NonAuthDoPOST(ResourceStrings.RequestParametersCommand(), params_string.ToString(), null))
                throw new Exception(FormsTicket);

            ParsingMetadata(FormsTicket, out meta);

            return meta.Count > 1;
        }

        /// <summary>
        /// Reads fields from the last reply in FormsTicket, preferring the return-value section and
        /// falling back to the metadata section. With neither section, or no field marker after it,
        /// the collection is empty. The field walk matches ParsingMetadata, but stores with Set, so
        /// a repeated key keeps its last value, and it unescapes line breaks in text values instead
        /// of trimming dates.
        /// </summary>
        internal NameValueCollection ParseResponseFields()
        {
            NameValueCollection vFields = new NameValueCollection();
            string sMetadataSection = ResourceStrings.MetadataSection();
            string sReturnValueSection = ResourceStrings.ReturnValueSection();
            string sTypeCode = string.Empty;
            string sKey = string.Empty;
            string sValue = string.Empty;
            string sResponse = FormsTicket;
            int iIndex = -1;
            int iSectionLength = 0;

            iIndex = sResponse.IndexOf(sReturnValueSection);

            if (iIndex == -1)
            {
                iIndex = sResponse.IndexOf(sMetadataSection);

                if (iIndex == -1)
                    return vFields;

                iSectionLength = sMetadataSection.Length;
            }
            else
            {
                iSectionLength = sReturnValueSection.Length;
            }

            sResponse = sResponse.Substring(iIndex + iSectionLength);

            if (sResponse.IndexOf(ResourceStrings.FieldMarker()) == -1)
                return vFields;

            // Starting one character before the marker and then taking from index 1 leaves text
            // that begins at the marker and stops just before SectionEnd.
            sResponse = sResponse.Substring(sResponse.IndexOf(ResourceStrings.FieldMarker()) - 1);
            sResponse = sResponse.Substring(1, sResponse.IndexOf(ResourceStrings.SectionEnd()) - 1);

            while (sResponse != "")
            {
                try
                {
                    // Searching from offset 2 skips the marker the text starts with and finds the
                    // next one. The key runs from offset 5 up to that marker. A marker that is not
                    // found gives a negative length, which throws into the catch below.
                    iIndex = sResponse.IndexOf(ResourceStrings.FieldMarker(), 2);
                    sKey = sResponse.Substring(5, iIndex - 5);
                    sKey = System.Web.HttpUtility.HtmlDecode(sKey);
                    // The text now starts just past the key's closing marker, where the value part
                    // begins.
                    sResponse = sResponse.Substring(iIndex + 1);
                    iIndex = sResponse.IndexOf(ResourceStrings.FieldMarker());

                    // Last field: the value ends at SectionEnd, or runs to the end of the text
                    // when SectionEnd is missing, in which case a leading ValuePrefix of four
                    // characters is removed.
                    if (-1 == iIndex)
                    {
                        iIndex = sResponse.IndexOf(ResourceStrings.SectionEnd());

                        if (-1 == iIndex)
                        {
                            if (sResponse.StartsWith(ResourceStrings.ValuePrefix()))
                                sValue = sResponse.Substring(4);
                            else
                                sValue = sResponse;
                        }
                        else
                        {
                            sValue = sResponse.Substring(4, iIndex - 4);
                        }

                        sResponse = "";
                    }
                    else
                    {
                        // Values start at offset 4. The rest of the text is kept from the next
                        // marker, so the next pass finds it at position 0.
                        sValue = sResponse.Substring(4, iIndex - 4);
                        sResponse = sResponse.Substring(iIndex);
                    }

                    if (!string.IsNullOrEmpty(sValue))
                    {
                        // The first character is the type code. When the third character is '|',
                        // the three-character header is dropped before HTML-decoding; a
                        // 10-character value then keeps 7. An empty value reuses the previous
                        // field's type code, because sTypeCode is declared outside the loop.
                        sTypeCode = sValue.Substring(0, 1);

                        if (sValue.Length > 2 && sValue[2] == '|')
                            sValue = System.Web.HttpUtility.HtmlDecode(sValue.Substring(3));
                    }

                    // Text-typed values get both line escapes turned into LineTerminator.
                    if (sTypeCode == ResourceStrings.TextTypeCode())
                    {
                        sValue = sValue.Replace(ResourceStrings.FirstLineEscape(), ResourceStrings.LineTerminator());
                        sValue = sValue.Replace(ResourceStrings.SecondLineEscape(), ResourceStrings.LineTerminator());
                    }

                    vFields.Set(sKey, sValue);
                }
                catch (Exception ex)
                {
                    // A malformed field ends the walk; fields read before it stay in the result.
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.GeneralLogCategory(), ResourceStrings.MergeParseErrorFormat(), ex.Message);
                    sResponse = "";
                }
            }

            return vFields;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Maps the challenge scheme from the last probe to one scheme name by case-insensitive
        /// substring search. The checks run Negotiate, NTLM, Basic, Digest, so a challenge naming
        /// several schemes maps to the first in that order. An empty or unmatched challenge gives
        /// an empty string.
        /// </summary>
        private string GetWindowsAuthType()
        {
            string sAuthScheme = m_webLoginStatus.Scheme;
            string sWindowsAuthType = string.Empty;

            try
            {
                if (string.IsNullOrEmpty(sAuthScheme))
                {
                    sWindowsAuthType = string.Empty;
                }
                else if (sAuthScheme.IndexOf(ResourceStrings.NegotiateScheme(), System.StringComparison.InvariantCultureIgnoreCase) >= 0)
                {
                    sWindowsAuthType = ResourceStrings.NegotiateScheme();
                }
                else if (sAuthScheme.IndexOf(ResourceStrings.NtlmScheme(), System.StringComparison.InvariantCultureIgnoreCase) >= 0)
                {
                    sWindowsAuthType = ResourceStrings.NtlmScheme();
                }
                else if (sAuthScheme.IndexOf(ResourceStrings.BasicScheme(), System.StringComparison.InvariantCultureIgnoreCase) >= 0)
                {
                    sWindowsAuthType = ResourceStrings.BasicScheme();
                }
                else if (sAuthScheme.IndexOf(ResourceStrings.DigestScheme(), System.StringComparison.InvariantCultureIgnoreCase) >= 0)
                {
                    sWindowsAuthType = ResourceStrings.DigestScheme();
                }
                else
                {
                    sWindowsAuthType = string.Empty;
                }
            }
            catch (Exception ex)
            {
                sWindowsAuthType = string.Empty;

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.AuthTypeErrorFormat(),
                    sAuthScheme, ex.Message);
            }

            return sWindowsAuthType;
        }

        /// <summary>
        /// Turns the name from GetWindowsAuthType into the WindowsAuthenticationType value that the
        /// request builders switch on. Anything unmatched, and any exception, becomes Unknown.
        /// </summary>
        private void FixWindowsAuthType()
        {
            string vWindowsAuthenticationType = string.Empty;

            try
            {
                vWindowsAuthenticationType = GetWindowsAuthType();

                if (string.IsNullOrEmpty(vWindowsAuthenticationType))
                {
                    m_WindowsAuthenticationType = WindowsAuthenticationType.Unknown;
                }
                else
                {
                    if (vWindowsAuthenticationType.Equals(ResourceStrings.NtlmScheme(), System.StringComparison.InvariantCultureIgnoreCase))
                    {
                        m_WindowsAuthenticationType = WindowsAuthenticationType.Ntlm;
                    }
                    else if (vWindowsAuthenticationType.Equals(ResourceStrings.NegotiateScheme(), System.StringComparison.InvariantCultureIgnoreCase))
                    {
                        m_WindowsAuthenticationType = WindowsAuthenticationType.Negotiate;
                    }
                    else if (vWindowsAuthenticationType.Equals(ResourceStrings.BasicScheme(), System.StringComparison.InvariantCultureIgnoreCase))
                    {
                        m_WindowsAuthenticationType = WindowsAuthenticationType.Basic;
                    }
                    else if (vWindowsAuthenticationType.Equals(ResourceStrings.DigestScheme(), System.StringComparison.InvariantCultureIgnoreCase))
                    {
                        m_WindowsAuthenticationType = WindowsAuthenticationType.Digest;
                    }
                    else
                    {
                        m_WindowsAuthenticationType = WindowsAuthenticationType.Unknown;
                    }
                }
            }
            catch (Exception ex)
            {
                m_WindowsAuthenticationType = WindowsAuthenticationType.Unknown;

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.FixAuthTypeErrorFormat(),
                    vWindowsAuthenticationType, ex.Message);
            }
        }

        /// <summary>
        /// Sends a command to GetControllerPath with the plain credentials, building the request
        /// itself rather than through MakeAppHttpWebRequest. The body is the ASCII command line
        /// (command name, client version mode, separator, parameters), then the optional file
        /// stream. True means a reply arrived without an error tag; the decoded reply or the error
        /// text is left in FormsTicket.
        /// </summary>
        private bool NonAuthDoGET(string CommandName, string Params, System.IO.Stream fileContents)
        {
            bool bStatus = false;
            StringBuilder params_string = new StringBuilder();
            Byte[] ByteData;
            int iBytesRead;
            int iPostDataByteCount;
            string sErrorMessage;
            HttpWebRequest vRequest = null;
            HttpWebResponse vResponse = null;
            System.IO.Stream postRequestStream = null;
            System.IO.Stream RStream = null;
            System.IO.StreamReader SReader = null;

            // The body is encoded as ASCII, so parameters must already be URL-encoded;
            // Encoding.ASCII writes any other character as a question mark.
            params_string.AppendFormat(ResourceStrings.CommandFormat(), System.Web.HttpUtility.UrlEncode(CommandName),
                (string.IsNullOrEmpty(ApplicationClientVersionMode)) ? ResourceStrings.DefaultClientVersion() : ApplicationClientVersionMode);
            params_string.Append(ResourceStrings.CommandParamsSeparator());
            params_string.Append(Params + ResourceStrings.LineTerminator());

            ByteData = System.Text.Encoding.ASCII.GetBytes(params_string.ToString());
            iPostDataByteCount = ByteData.Length;

            vRequest = (HttpWebRequest)WebRequest.Create(fRequestUrl + ResourceStrings.GetControllerPath());
            vRequest.ContentType = ResourceStrings.PostContentType();
            vRequest.Credentials = m_Credentials;
            vRequest.Headers.Add(ResourceStrings.ContentTypeHeader(), ResourceStrings.PostContentType());
            vRequest.Method = ResourceStrings.HttpMethodPost();
            vRequest.ServicePoint.Expect100Continue = true;
            vRequest.Timeout = RequestTimeoutInMilliSeconds;

            try
            {
                // Called inside the try, so a Forms-mode failure to get a cookie, which throws, is
                // logged and becomes a false result with its message in FormsTicket.
                ApplyAuthToRequest(vRequest);

                postRequestStream = vRequest.GetRequestStream();
                iBytesRead = 0;

                // iBytesRead serves as the write offset here: 10,000 bytes go out as 4,096 at
                // offset 0, 4,096 at 4,096, then 1,808 at 8,192.
                while (iPostDataByteCount > 0)
                {
                    if (iPostDataByteCount > StreamingBufferSizeInBytes)
                    {
                        postRequestStream.Write(ByteData, iBytesRead, StreamingBufferSizeInBytes);

                        iPostDataByteCount = iPostDataByteCount - StreamingBufferSizeInBytes;
                        iBytesRead = iBytesRead + StreamingBufferSizeInBytes;
                    }
                    else
                    {
                        postRequestStream.Write(ByteData, iBytesRead, iPostDataByteCount);

                        break;
                    }
                }

                ByteData = null;

                if (fileContents != null)
                {
                    // The file is copied in 4,096-byte reads until Read returns 0. The buffer is
                    // cleared between reads, but only the bytes actually read are written.
                    byte[] DataByte = new byte[StreamingBufferSizeInBytes];
                    iBytesRead = fileContents.Read(DataByte, 0, DataByte.Length);

                    while (iBytesRead > 0)
                    {
                        postRequestStream.Write(DataByte, 0, iBytesRead);

                        Array.Clear(DataByte, 0, DataByte.Length);
                        iBytesRead = fileContents.Read(DataByte, 0, DataByte.Length);
                    }
                }

                // Closing the request stream finishes the body, which must happen before
                // GetResponse.
                postRequestStream.Close();

                vResponse = (HttpWebResponse)vRequest.GetResponse();

                RStream = vResponse.GetResponseStream();

                SReader = new System.IO.StreamReader(RStream);

                FormsTicket = SReader.ReadToEnd();

                // The reply is HTML-decoded and, while NeedFix holds, byte-repaired before any tag
                // is read.
                FormsTicket = DecodeResponse(FormsTicket, NeedFix);

                // An error tag turns a received reply into a failure, and its text replaces the
                // body so callers throw with it.
                sErrorMessage = GetTagValue(FormsTicket, ResourceStrings.ErrorMessageToken());

                if (sErrorMessage != "")
                {
                    FormsTicket = sErrorMessage;
                    bStatus = false;
                }
                else
                {
                    bStatus = true;
                }
            }
            catch (System.Exception ex)
            {
                FormsTicket = ex.Message;

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.GeneralLogCategory(), ResourceStrings.SendErrorFormat(), FormsTicket);

                bStatus = false;
            }
            finally
            {
                if (SReader != null)
                {
                    SReader.Close();
                    SReader.Dispose();
                    SReader = null;
                }

                if (RStream != null)
                {
                    RStream.Close();
                    RStream.Dispose();
                    RStream = null;
                }

                if (vResponse != null)
                {
                    vResponse.Close();
                    ((IDisposable)vResponse).Dispose();
                    vResponse = null;
                }

                if (postRequestStream != null)
                {
                    postRequestStream.Dispose();
                    postRequestStream = null;
                }

                vRequest = null;
            }

            return bStatus;
        }

        /// <summary>
        /// Sends a GET to the base URL with the credentials registered under the detected scheme,
        /// ahead of a streamed upload. Returns a non-empty label when a scheme is known or the mode
        /// is Forms. The label is built before the request, so it comes back even when the request
        /// fails; in this class it is only tested for emptiness in MakeAppHttpWebRequest. A 401 or
        /// 403 reply only has its headers logged.
        /// </summary>
        private string GetWindowsAuthTokenHeaderFromServer()
        {
            string sWindowsAuthToken = string.Empty;

            System.Net.HttpWebRequest request = null;
            System.Net.HttpWebResponse webResponse = null;
            System.Net.CredentialCache vCacheCredentials = null;

            try
            {
                vCacheCredentials = new CredentialCache();
                request = (HttpWebRequest)WebRequest.Create(fRequestUrl);

                // Clearing the cookie makes ApplyAuthToRequest, both below and in
                // MakeAppHttpWebRequest, log in again for a new cookie in Forms mode.
                m_rtFaFormsCookie = null;

                switch (m_WindowsAuthenticationType)
                {
                    case WindowsAuthenticationType.Basic:

                        sWindowsAuthToken = AuthConstants.HeaderLabel + ResourceStrings.PathSeparator() + AuthConstants.HeaderRealm;

                        // The cast needs m_Credentials to be a NetworkCredential. Any other
                        // ICredentials throws InvalidCastException, which the general catch logs,
                        // and the label set just above is still returned.
                        vCacheCredentials.Add(new Uri(fRequestUrl), ResourceStrings.BasicScheme(), (NetworkCredential)m_Credentials);
                        request.Credentials = vCacheCredentials;
                        request.PreAuthenticate = true;

                        break;

                    case WindowsAuthenticationType.Digest:

                        sWindowsAuthToken = AuthConstants.HeaderLabel + ResourceStrings.PathSeparator() + AuthConstants.HeaderRealm;

                        vCacheCredentials.Add(new Uri(fRequestUrl), ResourceStrings.DigestScheme(), (NetworkCredential)m_Credentials);
                        request.Credentials = vCacheCredentials;
                        request.PreAuthenticate = true;

                        break;

                    case WindowsAuthenticationType.Ntlm:

                        sWindowsAuthToken = AuthConstants.HeaderLabel + ResourceStrings.PathSeparator() + AuthConstants.HeaderRealm;

                        vCacheCredentials.Add(new Uri(fRequestUrl), ResourceStrings.NtlmScheme(), (NetworkCredential)m_Credentials);
                        request.Credentials = vCacheCredentials;
                        request.PreAuthenticate = false;
                        // NTLM authenticates a connection rather than a request, so it is not
                        // pre-authenticated, and connection sharing lets the request reuse the
                        // authenticated connection.
                        request.UnsafeAuthenticatedConnectionSharing = true;

                        break;

                    case WindowsAuthenticationType.Negotiate:

                        sWindowsAuthToken = AuthConstants.HeaderLabel + ResourceStrings.PathSeparator() + AuthConstants.HeaderRealm;

                        vCacheCredentials.Add(new Uri(fRequestUrl), ResourceStrings.NegotiateScheme(), (NetworkCredential)m_Credentials);
                        request.Credentials = vCacheCredentials;
                        request.PreAuthenticate = true;

                        break;

                    default:

                        // Forms mode with no Windows scheme still gets a label, so the upload
                        // request is built and authentication rests on the Forms cookie.
                        if (m_AuthenticationMode == AuthenticationMode.Forms)
                        {
                            sWindowsAuthToken = AuthConstants.HeaderLabel + ResourceStrings.PathSeparator() + AuthConstants.HeaderRealm;

                            request.PreAuthenticate = true;
                            request.UseDefaultCredentials = false;
                        }
                        else
                        {
                            sWindowsAuthToken = string.Empty;

                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.AuthHeaderLogFormat(),
                                ResourceStrings.AuthModeDetectionTag(), m_WindowsAuthenticationType.ToString());
                        }

                        break;
                }

                if (!string.IsNullOrEmpty(sWindowsAuthToken))
                {
                    ApplyAuthToRequest(request);

                    request.Method = ResourceStrings.HttpMethodGet();
                    request.Timeout = RequestTimeoutInMilliSeconds;

                    webResponse = (HttpWebResponse)request.GetResponse();
                }
            }
            catch (WebException ex)
            {
                if (ex.Response != null)
                {
                    try
                    {
                        webResponse = (HttpWebResponse)ex.Response;

                        if (webResponse != null)
                        {
                            if (webResponse.StatusCode == System.Net.HttpStatusCode.Unauthorized || webResponse.StatusCode == System.Net.HttpStatusCode.Forbidden)
                            {
                                foreach (string sKey in webResponse.Headers.Keys)
                                {
                                    string sHeaderValue = webResponse.Headers.Get(sKey);

                                    if (!string.IsNullOrEmpty(sHeaderValue))
                                    {
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.AuthHeaderLogFormat(),
                                            ResourceStrings.HeaderLogFormat(), sKey, sHeaderValue);
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex1)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.AuthHeaderLogFormat(),
                            ResourceStrings.ResponseErrorTag(), ex1.Message);
                    }
                }
                else
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.AuthHeaderLogFormat(),
                        ResourceStrings.NullResponseMessage());
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.AuthHeaderLogFormat(),
                    ex.Message);
            }
            finally
            {
                if (webResponse != null)
                {
                    webResponse.Close();
                    webResponse = null;
                }
            }

            return sWindowsAuthToken;
        }

        /// <summary>
        /// Builds the request for AppDoPOST against PostControllerPath. For a streamed upload
        /// (IsGetRequest false), write buffering is off, so ContentLength must be set before
        /// writing. Credentials are added per scheme only when AuthHeader is non-empty; otherwise
        /// none are set. For IsGetRequest true, the plain credentials are used. Whenever a request
        /// was created, the finally block applies Forms auth, Expect100Continue and the timeout. In
        /// Forms mode with no obtainable cookie, ApplyAuthToRequest throws and the exception leaves
        /// this method.
        /// </summary>
        private HttpWebRequest MakeAppHttpWebRequest(string AuthHeader, bool IsGetRequest)
        {
            HttpWebRequest request = null;
            CredentialCache credentialCache = null;

            try
            {
                request = (HttpWebRequest)WebRequest.Create(fRequestUrl + ResourceStrings.PostControllerPath());
                request.ContentType = ResourceStrings.PostContentType();
                request.Headers.Add(ResourceStrings.ContentTypeHeader(), ResourceStrings.PostContentType());
                request.Method = ResourceStrings.HttpMethodPost();

                if (!IsGetRequest)
                {
                    request.AllowWriteStreamBuffering = false;
                    request.ReadWriteTimeout = RequestTimeoutInMilliSeconds;

                    if (!string.IsNullOrEmpty(AuthHeader))
                    {
                        try
                        {
                            credentialCache = new CredentialCache();

                            switch (m_WindowsAuthenticationType)
                            {
                                case WindowsAuthenticationType.Basic:

                                    credentialCache.Add(new Uri(fRequestUrl), ResourceStrings.BasicScheme(), (NetworkCredential)m_Credentials);
                                    request.Credentials = credentialCache;
                                    request.PreAuthenticate = true;

                                    break;

                                case WindowsAuthenticationType.Digest:

                                    credentialCache = new CredentialCache();
                                    credentialCache.Add(new Uri(fRequestUrl), ResourceStrings.DigestScheme(), (NetworkCredential)m_Credentials);
                                    request.Credentials = credentialCache;
                                    request.PreAuthenticate = true;

                                    break;

                                case WindowsAuthenticationType.Ntlm:

                                    credentialCache.Add(new Uri(fRequestUrl), ResourceStrings.NtlmScheme(), (NetworkCredential)m_Credentials);
                                    request.Credentials = credentialCache;
                                    request.PreAuthenticate = false;
                                    request.UnsafeAuthenticatedConnectionSharing = true;

                                    break;

                                case WindowsAuthenticationType.Negotiate:

                                    credentialCache.Add(new Uri(fRequestUrl), ResourceStrings.NegotiateScheme(), (NetworkCredential)m_Credentials);
                                    request.Credentials = credentialCache;
                                    request.PreAuthenticate = true;

                                    break;

                                default:

                                    // With no known scheme, Forms mode sends no Windows
                                    // credentials and relies on the cookie. Other modes log the
                                    // gap and fall back to the plain credentials.
                                    if (m_AuthenticationMode == AuthenticationMode.Forms)
                                    {
                                        request.UseDefaultCredentials = false;
                                    }
                                    else
                                    {
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(),
                                            ResourceStrings.RequestBuildErrorFormat(),
                                            ResourceStrings.UnknownAuthTypeTag(), m_WindowsAuthenticationType.ToString());

                                        request.Credentials = m_Credentials;
                                    }

                                    break;
                            }
                        }
                        catch (Exception ex)
                        {
                            // A failed NetworkCredential cast lands here; the request is still
                            // returned, without credentials.
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.RequestBuildErrorFormat(),
                                ResourceStrings.CredentialCacheTag(), ex.Message);
                        }
                    }
                }
                else
                {
                    request.Credentials = m_Credentials;
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.RequestBuildErrorFormat(),
                    ex.Message);
            }
            finally
            {
                if (request != null)
                {
                    // Adding Forms Cookie
                    ApplyAuthToRequest(request);

                    request.ServicePoint.Expect100Continue = true;
                    request.Timeout = RequestTimeoutInMilliSeconds;
                }
            }

            return request;
        }

        /// <summary>
        /// The three-argument form passes true, so its requests are never treated as streamed
        /// uploads even with a file stream: no label fetch, no ContentLength, buffered writing and
        /// plain credentials.
        /// </summary>
        private bool NonAuthDoPOST(string CommandName, string Params, System.IO.Stream fileContents)
        {
            return AppDoPOST(CommandName, Params, fileContents, true);
        }

        private bool NonAuthDoPOST(string CommandName, string Params, System.IO.Stream fileContents, bool _IsGetRequest)
        {
            return AppDoPOST(CommandName, Params, fileContents, _IsGetRequest);
        }

        /// <summary>
        /// Sends one command through a request from MakeAppHttpWebRequest and leaves the decoded
        /// reply, error text or exception message in FormsTicket. A streamed upload (file stream
        /// given and _IsGetRequest false) first runs the scheme GET, then declares ContentLength
        /// from the stream's Length. The stream must therefore support Length and sit at its start.
        /// Network and server errors return false instead of throwing.
        /// </summary>
        private bool AppDoPOST(string CommandName, string Params,
            System.IO.Stream fileContents, bool _IsGetRequest)
        {
            bool bStatus = false;
            string vWindowsAuthTokenHeader = string.Empty;
            HttpWebRequest vRequest = null;
            HttpWebResponse vResponse = null;
            System.IO.Stream postRequestStream = null;
            System.IO.Stream RStream = null;
            System.IO.StreamReader SReader = null;

            if (fileContents != null && !_IsGetRequest)
            {
                vWindowsAuthTokenHeader = GetWindowsAuthTokenHeaderFromServer();
            }

            vRequest = MakeAppHttpWebRequest(vWindowsAuthTokenHeader, _IsGetRequest);

            if (vRequest == null)
            {
                // request can be null only when WebRequest.Create threw inside
                // MakeAppHttpWebRequest, whose log holds the cause.
                FormsTicket = ResourceStrings.NoWebResponseMessage();

                return false;
            }

            StringBuilder params_string = new StringBuilder();

            params_string.AppendFormat(ResourceStrings.CommandFormat(), System.Web.HttpUtility.UrlEncode(CommandName),
                (string.IsNullOrEmpty(ApplicationClientVersionMode)) ? ResourceStrings.DefaultClientVersion() : ApplicationClientVersionMode);
            params_string.Append(ResourceStrings.CommandParamsSeparator());
            params_string.Append(Params + ResourceStrings.LineTerminator());

            Byte[] ByteData = System.Text.Encoding.ASCII.GetBytes(params_string.ToString());

            int iBytesRead;
            int iPostDataByteCount = ByteData.Length;

            try
            {
                if (fileContents != null && !_IsGetRequest)
                {
                    // For 300 parameter bytes and a 1,000,000-byte file, ContentLength is
                    // 1,000,300. Writing more or fewer bytes than declared makes the request fail.
                    vRequest.ContentLength = iPostDataByteCount + fileContents.Length;
                }

                postRequestStream = vRequest.GetRequestStream();
                iBytesRead = 0;

                // Same chunked write as in NonAuthDoGET, with iBytesRead used as the offset into
                // ByteData.
                while (iPostDataByteCount > 0)
                {
                    if (iPostDataByteCount > StreamingBufferSizeInBytes)
                    {
                        postRequestStream.Write(ByteData, iBytesRead, StreamingBufferSizeInBytes);

                        iPostDataByteCount = iPostDataByteCount - StreamingBufferSizeInBytes;
                        iBytesRead = iBytesRead + StreamingBufferSizeInBytes;
                    }
                    else
                    {
                        postRequestStream.Write(ByteData, iBytesRead, iPostDataByteCount);

                        break;
                    }
                }

                ByteData = null;

                if (fileContents != null)
                {
                    byte[] DataByte = new byte[StreamingBufferSizeInBytes];
                    iBytesRead = fileContents.Read(DataByte, 0, DataByte.Length);

                    while (iBytesRead > 0)
                    {
                        postRequestStream.Write(DataByte, 0, iBytesRead);

                        Array.Clear(DataByte, 0, DataByte.Length);
                        iBytesRead = fileContents.Read(DataByte, 0, DataByte.Length);
                    }
                }

                postRequestStream.Close();

                vResponse = (HttpWebResponse)vRequest.GetResponse();

                RStream = vResponse.GetResponseStream();

                SReader = new System.IO.StreamReader(RStream);

                FormsTicket = SReader.ReadToEnd();

                // Decoded exactly as in NonAuthDoGET, so NeedFix governs both paths alike.
                FormsTicket = DecodeResponse(FormsTicket, NeedFix);

                string sErrorMessage = GetTagValue(FormsTicket, ResourceStrings.ErrorMessageToken());

                if (sErrorMessage != "")
                {
                    FormsTicket = sErrorMessage;
                    bStatus = false;
                }
                else
                {
                    bStatus = true;
                }
            }
            catch (System.Net.WebException ex)
            {
                bStatus = false;
                FormsTicket = ex.Message;

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.PostErrorFormat(),
                    ResourceStrings.PostErrorTag(), ex.Message);

                // For HTTP error replies the status and headers are logged, while FormsTicket
                // keeps the exception message rather than the reply body.
                if (ex.Response != null)
                {
                    vResponse = (HttpWebResponse)ex.Response;

                    try
                    {
                        if (vResponse != null)
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.PostErrorFormat(),
                                ResourceStrings.HeaderLogFormat(), ResourceStrings.StatusCodeLabel(),
                                vResponse.StatusCode.ToString());

                            if (vResponse.Headers != null)
                            {
                                foreach (string sKey in vResponse.Headers.Keys)
                                {
                                    string sHeaderValue = vResponse.Headers.Get(sKey);

                                    if (!string.IsNullOrEmpty(sHeaderValue))
                                    {
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.PostErrorFormat(),
                                            ResourceStrings.HeaderLogFormat(), sKey, sHeaderValue);
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex1)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.PostErrorFormat(),
                            ResourceStrings.HeaderLogFormat(), ResourceStrings.ResponseErrorTag(), ex1.Message);
                    }
                }
            }
            catch (System.Exception ex)
            {
                bStatus = false;
                FormsTicket = ex.Message;

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.PostErrorFormat(),
                    ex.Message);
            }
            finally
            {
                if (SReader != null)
                {
                    SReader.Close();
                    SReader.Dispose();
                    SReader = null;
                }

                if (RStream != null)
                {
                    RStream.Close();
                    RStream.Dispose();
                    RStream = null;
                }

                if (vResponse != null)
                {
                    vResponse.Close();
                    ((IDisposable)vResponse).Dispose();
                    vResponse = null;
                }

                if (postRequestStream != null)
                {
                    postRequestStream.Dispose();
                    postRequestStream = null;
                }

                vRequest = null;
            }

            return bStatus;
        }

        /// <summary>
        /// Finds TagName followed by TagValueSeparator and returns the trimmed text up to the next
        /// TagValueEnd; a missing tag gives an empty string. The start skips TagName.Length plus
        /// one, so the separator counts as one character. For example, a 5-character tag at index
        /// 10 starts the value at 16, and an end marker at 20 yields characters 16 to 19. A missing
        /// end marker gives a negative length, which throws ArgumentOutOfRangeException.
        /// </summary>
        private string GetTagValue(string Source, string TagName)
        {
            int iTagIndex, iValueStart, iValueEnd;
            string sTag = TagName + ResourceStrings.TagValueSeparator();

            iTagIndex = Source.IndexOf(sTag);

            if (-1 == iTagIndex)
                return "";

            iValueStart = iTagIndex + TagName.Length + 1;
            iValueEnd = Source.IndexOf(ResourceStrings.TagValueEnd(), iTagIndex);

            return Source.Substring(iValueStart, iValueEnd - iValueStart).Trim();
        }

        /// <summary>
        /// Puts EscapePrefix before every occurrence of each character in EscapedCharacters, one
        /// character at a time in string order, then percent-encodes with HttpUtility.UrlEncode.
        /// The loop counts from 1 and reads index i - 1. Replacements apply in sequence, so the
        /// order of EscapedCharacters matters if it contains a character of the prefix.
        /// </summary>
        private string URLEncode(string Value)
        {
            int i;
            string sEscapedCharacters = ResourceStrings.EscapedCharacters();

            for (i = 1; i <= sEscapedCharacters.Length; i++)
            {
                Value = Value.Replace(sEscapedCharacters.Substring(i - 1, 1), ResourceStrings.EscapePrefix() + sEscapedCharacters.Substring(i - 1, 1));
            }

            return System.Web.HttpUtility.UrlEncode(Value);
        }

        /// <summary>
        /// Parses the metadata section of Response into a new collection, using the same field walk
        /// as ParseResponseFields. Keys are trimmed before HTML-decoding. Add is used, so a key
        /// seen twice keeps both values, which the NameValueCollection indexer returns
        /// comma-joined. A missing section or first field marker returns an empty collection.
        /// </summary>
        private void ParsingMetadata(string Response, out NameValueCollection metadata)
        {
            string sSection = ResourceStrings.MetadataSection();
            string sKey, sValue;
            int iIndex;
            string sTypeCode = string.Empty;

            metadata = new NameValueCollection();

            iIndex = Response.IndexOf(sSection);

            if (-1 == iIndex)
                return;

            Response = Response.Substring(iIndex + sSection.Length);

            if (Response.IndexOf(ResourceStrings.FieldMarker()) == -1)
                return;

            Response = Response.Substring(Response.IndexOf(ResourceStrings.FieldMarker()) - 1);
            Response = Response.Substring(1, Response.IndexOf(ResourceStrings.SectionEnd()) - 1);

            while (Response != "")
            {
                try
                {
                    iIndex = Response.IndexOf(ResourceStrings.FieldMarker(), 2);
                    sKey = Response.Substring(5, iIndex - 5);
                    sKey = System.Web.HttpUtility.HtmlDecode(sKey.Trim());
                    Response = Response.Substring(iIndex + 1);
                    iIndex = Response.IndexOf(ResourceStrings.FieldMarker());

                    if (-1 == iIndex)
                    {
                        iIndex = Response.IndexOf(ResourceStrings.SectionEnd());

                        if (-1 == iIndex)
                        {
                            if (Response.StartsWith(ResourceStrings.ValuePrefix()))
                                sValue = Response.Substring(4);
                            else
                                sValue = Response;
                        }
                        else
                        {
                            sValue = Response.Substring(4, iIndex - 4);
                        }

                        Response = "";
                    }
                    else
                    {
                        sValue = Response.Substring(4, iIndex - 4);
                        Response = Response.Substring(iIndex);
                    }

                    if (!string.IsNullOrEmpty(sValue))
                    {
                        sTypeCode = sValue.Substring(0, 1);

                        if (sValue.Length > 2 && sValue[2] == '|')
                            sValue = System.Web.HttpUtility.HtmlDecode(sValue.Substring(3));
                    }

                    // Date-typed values lose their last six characters, clamped at zero: a
                    // 25-character value keeps 19, and a 4-character one becomes empty.
                    if (sTypeCode == ResourceStrings.DateTypeCode())
                    {
                        int iLength = sValue.Length - 6;

                        if (iLength < 0)
                            iLength = 0;

                        sValue = sValue.Substring(0, iLength);
                    }

                    metadata.Add(sKey, sValue);
                }
                catch (Exception ex)
                {
                    // A malformed field ends the walk; fields added before it stay in the
                    // collection.
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.GeneralLogCategory(), ResourceStrings.MetadataParseErrorFormat(), ex.Message);
                    Response = "";
                }
            }
        }

        /// <summary>
        /// Same walk as ParsingMetadata, but reads ReturnValueSection; SendAndReadPair uses it for
        /// the pair reply.
        /// </summary>
        private void ParsingReturnValues(string Response, out NameValueCollection ReturnValue)
        {
            string sSection = ResourceStrings.ReturnValueSection();
            string sKey, sValue;
            int iIndex;
            string sTypeCode = string.Empty;

            ReturnValue = new NameValueCollection();

            iIndex = Response.IndexOf(sSection);

            if (-1 == iIndex)
                return;

            Response = Response.Substring(iIndex + sSection.Length);

            if (Response.IndexOf(ResourceStrings.FieldMarker()) == -1)
                return;

            Response = Response.Substring(Response.IndexOf(ResourceStrings.FieldMarker()) - 1);
            Response = Response.Substring(1, Response.IndexOf(ResourceStrings.SectionEnd()) - 1);

            while (Response != "")
            {
                try
                {
                    iIndex = Response.IndexOf(ResourceStrings.FieldMarker(), 2);
                    sKey = Response.Substring(5, iIndex - 5);
                    sKey = System.Web.HttpUtility.HtmlDecode(sKey.Trim());
                    Response = Response.Substring(iIndex + 1);
                    iIndex = Response.IndexOf(ResourceStrings.FieldMarker());

                    if (-1 == iIndex)
                    {
                        iIndex = Response.IndexOf(ResourceStrings.SectionEnd());

                        if (-1 == iIndex)
                        {
                            if (Response.StartsWith(ResourceStrings.ValuePrefix()))
                                sValue = Response.Substring(4);
                            else
                                sValue = Response;
                        }
                        else
                        {
                            sValue = Response.Substring(4, iIndex - 4);
                        }

                        Response = "";
                    }
                    else
                    {
                        sValue = Response.Substring(4, iIndex - 4);
                        Response = Response.Substring(iIndex);
                    }

                    if (!string.IsNullOrEmpty(sValue))
                    {
                        sTypeCode = sValue.Substring(0, 1);

                        if (sValue.Length > 2 && sValue[2] == '|')
                            sValue = System.Web.HttpUtility.HtmlDecode(sValue.Substring(3));
                    }

                    if (sTypeCode == ResourceStrings.DateTypeCode())
                    {
                        int iLength = sValue.Length - 6;

                        if (iLength < 0)
                            iLength = 0;

                        sValue = sValue.Substring(0, iLength);
                    }

                    ReturnValue.Add(sKey, sValue);
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.GeneralLogCategory(), ResourceStrings.ReturnValueParseErrorFormat(), ex.Message);
                    Response = "";
                }
            }
        }

        /// <summary>
        /// Merges the metadata section of Response into the caller's collection with Set, so
        /// returned keys replace existing values and other keys stay. Unlike the other walks, keys
        /// are not trimmed, and a value whose third character is '|' is HTML-decoded whole, keeping
        /// its header. Text-typed values get their line escapes turned into LineTerminator. A
        /// missing section leaves the collection unchanged.
        /// </summary>
        private void MergeMetadata(string Response, ref NameValueCollection metadata)
        {
            string sSection = ResourceStrings.MetadataSection();
            string sKey, sValue;
            int iIndex;
            string sTypeCode = string.Empty;

            iIndex = Response.IndexOf(sSection);

            if (-1 == iIndex)
                return;

            Response = Response.Substring(iIndex + sSection.Length);

            if (Response.IndexOf(ResourceStrings.FieldMarker()) == -1)
                return;

            Response = Response.Substring(Response.IndexOf(ResourceStrings.FieldMarker()) - 1);
            Response = Response.Substring(1, Response.IndexOf(ResourceStrings.SectionEnd()) - 1);

            while (Response != "")
            {
                try
                {
                    iIndex = Response.IndexOf(ResourceStrings.FieldMarker(), 2);
                    sKey = Response.Substring(5, iIndex - 5);
                    sKey = System.Web.HttpUtility.HtmlDecode(sKey);
                    Response = Response.Substring(iIndex + 1);
                    iIndex = Response.IndexOf(ResourceStrings.FieldMarker());

                    if (-1 == iIndex)
                    {
                        iIndex = Response.IndexOf(ResourceStrings.SectionEnd());

                        if (-1 == iIndex)
                        {
                            if (Response.StartsWith(ResourceStrings.ValuePrefix()))
                                sValue = Response.Substring(4);
                            else
                                sValue = Response;
                        }
                        else
                        {
                            sValue = Response.Substring(4, iIndex - 4);
                        }

                        Response = "";
                    }
                    else
                    {
                        sValue = Response.Substring(4, iIndex - 4);
                        Response = Response.Substring(iIndex);
                    }

                    if (!string.IsNullOrEmpty(sValue))
                    {
                        sTypeCode = sValue.Substring(0, 1);

                        if (sValue.Length > 2 && sValue[2] == '|')
                            sValue = System.Web.HttpUtility.HtmlDecode(sValue);
                    }

                    if (sTypeCode == ResourceStrings.TextTypeCode())
                    {
                        sValue = sValue.Replace(ResourceStrings.FirstLineEscape(), ResourceStrings.LineTerminator());
                        sValue = sValue.Replace(ResourceStrings.SecondLineEscape(), ResourceStrings.LineTerminator());
                    }

                    metadata.Set(sKey, sValue);
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.GeneralLogCategory(), ResourceStrings.MergeParseErrorFormat(), ex.Message);
                    Response = "";
                }
            }
        }

        /// <summary>
        /// Encodes metadata for upload: MetadataParamName and MetadataPrefix, then entries joined
        /// by ParamSeparator. Each entry is the encoded key, ParamSeparator, the value's first
        /// three characters unencoded, and the rest URL-encoded. The two reserved keys are skipped,
        /// compared without case. Every other value must be at least three characters long, or
        /// Substring throws. Two identity parameters and ParamsTerminator end the string in every
        /// case.
        /// </summary>
        private string GetMetadataParamsFromCollection(NameValueCollection metadata)
        {
            bool IsFirst = true;
            StringBuilder sbParams = new StringBuilder();

            sbParams.Append(ResourceStrings.MetadataPrefix());

            foreach (string sKey in metadata.Keys)
            {
                if (!string.Equals(sKey, ResourceStrings.ReservedKey1(), StringComparison.InvariantCultureIgnoreCase)
                    && !string.Equals(sKey, ResourceStrings.ReservedKey2(), StringComparison.InvariantCultureIgnoreCase))
                {
                    if (IsFirst)
                        IsFirst = false;
                    else
                        sbParams.Append(ResourceStrings.ParamSeparator());

                    sbParams.Append(URLEncode(sKey) + ResourceStrings.ParamSeparator() + metadata[sKey].Substring(0, 3) + URLEncode(metadata[sKey].Substring(3)));
                }
            }

            // A separator goes before the identity parameters only when at least one entry was
            // written.
            if (!IsFirst)
                sbParams.Append(ResourceStrings.ParamSeparator());

            // SessionIdentity has each EscapePrefix replaced before URLEncode adds its own
            // escapes.
            sbParams.Append(ResourceStrings.IdentityParam1() + URLEncode(ExportTaskBase.SessionIdentity.Replace(ResourceStrings.EscapePrefix(), ResourceStrings.EscapeReplacement())));
            sbParams.Append(ResourceStrings.IdentityParam2() + URLEncode(ExportTaskBase.SessionIdentity.Replace(ResourceStrings.EscapePrefix(), ResourceStrings.EscapeReplacement())));
            sbParams.Append(ResourceStrings.ParamsTerminator());

            return ResourceStrings.MetadataParamName() + sbParams.ToString();
        }

        /// <summary>
        /// Differs from GetMetadataParamsFromCollection only in each value. A date-typed value of
        /// exactly three characters is sent as there, with an empty rest. Every other value sends
        /// its first character, PairTypeSeparator, then the URL-encoded text from index 3, so
        /// characters 1 and 2 are not sent. Values must be at least three characters long.
        /// </summary>
        private string GetPairParamsFromCollection(NameValueCollection metadata)
        {
            bool IsFirst = true;
            StringBuilder sbParams = new StringBuilder();

            sbParams.Append(ResourceStrings.MetadataPrefix());

            foreach (string sKey in metadata.Keys)
            {
                if (!string.Equals(sKey, ResourceStrings.ReservedKey1(), StringComparison.InvariantCultureIgnoreCase)
                    && !string.Equals(sKey, ResourceStrings.ReservedKey2(), StringComparison.InvariantCultureIgnoreCase))
                {
                    if (IsFirst)
                        IsFirst = false;
                    else
                        sbParams.Append(ResourceStrings.ParamSeparator());

                    if (metadata[sKey].StartsWith(ResourceStrings.DateTypeCode()) && metadata[sKey].Length == 3)
                    {
                        sbParams.Append(URLEncode(sKey) + ResourceStrings.ParamSeparator() + metadata[sKey].Substring(0, 3) + URLEncode(metadata[sKey].Substring(3)));
                    }
                    else
                    {
                        sbParams.Append(URLEncode(sKey) + ResourceStrings.ParamSeparator() + metadata[sKey].Substring(0, 1)
                            + ResourceStrings.PairTypeSeparator() + URLEncode(metadata[sKey].Substring(3)));
                    }
                }
            }

            if (!IsFirst)
                sbParams.Append(ResourceStrings.ParamSeparator());

            sbParams.Append(ResourceStrings.IdentityParam1() + URLEncode(ExportTaskBase.SessionIdentity.Replace(ResourceStrings.EscapePrefix(), ResourceStrings.EscapeReplacement())));
            sbParams.Append(ResourceStrings.IdentityParam2() + URLEncode(ExportTaskBase.SessionIdentity.Replace(ResourceStrings.EscapePrefix(), ResourceStrings.EscapeReplacement())));
            sbParams.Append(ResourceStrings.ParamsTerminator());

            return ResourceStrings.MetadataParamName() + sbParams.ToString();
        }

        /// <summary>
        /// Builds the listing query from fixed parts plus the encoded server URL of Item, posts it,
        /// and returns the reply from the first ListingRootTag after ListingStartMarker. The reply
        /// is HTML-decoded again here, on top of DecodeResponse. A missing start marker gives
        /// IndexOf -1, and -1 + 1 is 0, so the whole reply is searched. A missing root tag makes
        /// Substring(-1) throw.
        /// </summary>
        private string GetChildListing(SharePointItem Item)
        {
            StringBuilder params_string = new StringBuilder();

            params_string.Append(ResourceStrings.ListingQueryPart1());
            params_string.Append(ResourceStrings.ListingQueryPart2());
            params_string.Append(ResourceStrings.ListingQueryPart3());
            params_string.Append(ResourceStrings.ListingQueryPart4());
            params_string.Append(ResourceStrings.ListingQueryPart5());
            params_string.Append(ResourceStrings.ListingQueryPart6());
            params_string.Append(ResourceStrings.ListingQueryPart7());
            params_string.Append(ResourceStrings.ListingQueryPart8());
            params_string.Append(ResourceStrings.ListingQueryPart9());
            params_string.AppendFormat(ResourceStrings.ListingUrlFormat(), URLEncode(Item.ServerUrl));
            params_string.AppendFormat(ResourceStrings.ListingSuffix(), new object[0]);

            if (!NonAuthDoPOST(ResourceStrings.ListingCommand(), params_string.ToString(), null))
                throw new Exception(FormsTicket);

            FormsTicket = System.Web.HttpUtility.HtmlDecode(FormsTicket);

            string sListing = FormsTicket.Substring(FormsTicket.IndexOf(ResourceStrings.ListingStartMarker()) + 1);
            sListing = sListing.Substring(sListing.IndexOf(ResourceStrings.ListingRootTag()));

            return sListing;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// HTML-decodes the reply. When bFixEncoding is set, each character is cut to its low byte
        /// and the bytes are decoded as UTF-8. This repairs text whose UTF-8 bytes were read one
        /// byte per character: the characters U+00C3 U+00A9 become bytes C3 A9, then 'é'.
        /// </summary>
        public string DecodeResponse(string Response, bool bFixEncoding)
        {
            string sDecoded = System.Web.HttpUtility.HtmlDecode(Response);

            if (bFixEncoding)
            {
                try
                {
                    // The UTF-8 round trip returns the same characters, so arChars matches
                    // sDecoded one for one.
                    byte[] arBytes = Encoding.UTF8.GetBytes(sDecoded);
                    char[] arChars = Encoding.UTF8.GetChars(arBytes);

                    arBytes = new byte[arChars.Length];

                    for (int i = 0; i < arChars.Length; i++)
                    {
                        // In an unchecked context the cast keeps the low 8 bits. In a checked one,
                        // a character above U+00FF throws OverflowException, which is logged and
                        // leaves the HTML-decoded text as the result.
                        arBytes[i] = (byte)arChars[i];
                    }

                    sDecoded = Encoding.UTF8.GetString(arBytes);
                }
                catch (OverflowException ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.DecodeErrorFormat(),
                        ResourceStrings.DecodeErrorTag(), ResourceStrings.OverflowTag(), ex.Message);
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.DecodeErrorFormat(), ex.Message);
                }
            }

            return sDecoded;
        }

        /// <summary>
        /// Asks the authentication service which mode it uses and casts the answer to
        /// AuthenticationMode. The service address is the URL with one trailing PathSeparator
        /// removed, plus AuthServicePath. Any failure, including an unreachable service, yields
        /// Windows.
        /// </summary>
        public AuthenticationMode GetAuthMode(string _WebServiceUrl)
        {
            AuthenticationMode vAuthenticationMode = AuthenticationMode.Windows;

            Pelvera.Dockit.Importing.AuthenticationManagement.Authentication vAuthWeb = null;

            string vWebServiceUrl = String.Empty;

            try
            {
                vWebServiceUrl = _WebServiceUrl;

                if (vWebServiceUrl.EndsWith(ResourceStrings.PathSeparator()))
                {
                    // Only one trailing separator is removed; a URL ending in two keeps one.
                    vWebServiceUrl = vWebServiceUrl.Substring(0, vWebServiceUrl.LastIndexOf(ResourceStrings.PathSeparator()));
                }

                vAuthWeb = new Pelvera.Dockit.Importing.AuthenticationManagement.Authentication();
                vAuthWeb.Url = vWebServiceUrl + ResourceStrings.AuthServicePath();
                vAuthWeb.Credentials = m_Credentials;

                vAuthenticationMode = (AuthenticationMode)vAuthWeb.Mode();
            }
            catch (System.Exception ex)
            {
                vAuthenticationMode = AuthenticationMode.Windows;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.AuthModeErrorFormat(), ex.Message);
            }
            finally
            {
                if (vAuthWeb != null)
                {
                    vAuthWeb.Dispose();
                    vAuthWeb = null;
                }
            }

            return vAuthenticationMode;
        }

        /// <summary>
        /// Logs in to the authentication service with the user name and password from m_Credentials
        /// and returns the first cookie it set. Returns null when Mode is not Forms, when the login
        /// reports an error code, or when the call throws. A successful login restarts the stale
        /// clock. The NetworkCredential cast sits outside the try, so other credential types throw
        /// out of this method.
        /// </summary>
        public System.Net.Cookie LoginForFormsCookie(string _WebServiceUrl)
        {
            if (Mode == AuthenticationMode.Forms)
            {
                System.Net.Cookie vCookie = null;
                Pelvera.Dockit.Importing.AuthenticationManagement.Authentication vAuthWeb = null;
                System.Net.NetworkCredential vUPC = (System.Net.NetworkCredential)m_Credentials;

                string vWebServiceUrl = String.Empty;

                try
                {
                    vWebServiceUrl = _WebServiceUrl;

                    if (vWebServiceUrl.EndsWith(ResourceStrings.PathSeparator()))
                    {
                        vWebServiceUrl = vWebServiceUrl.Substring(0, vWebServiceUrl.LastIndexOf(ResourceStrings.PathSeparator()));
                    }

                    vAuthWeb = new Pelvera.Dockit.Importing.AuthenticationManagement.Authentication();
                    vAuthWeb.Url = vWebServiceUrl + ResourceStrings.AuthServicePath();
                    vAuthWeb.Credentials = m_Credentials;
                    vAuthWeb.CookieContainer = new System.Net.CookieContainer();

                    Pelvera.Dockit.Importing.AuthenticationManagement.LoginResult vLoginResult = vAuthWeb.Login(vUPC.UserName, vUPC.Password);

                    if (vLoginResult.ErrorCode == Pelvera.Dockit.Importing.AuthenticationManagement.LoginErrorCode.NoError)
                    {
                        System.Net.CookieContainer oCC = vAuthWeb.CookieContainer;
                        // Cookies are looked up for the URL as passed, not the trimmed one. With
                        // no cookies, colCookies[0] throws and the catch leaves the result null.
                        System.Net.CookieCollection colCookies = oCC.GetCookies(new Uri(_WebServiceUrl));

                        vCookie = colCookies[0];
                        m_CookieValidatedOn = System.DateTime.Now;
                    }
                    else
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.FormsCookieErrorFormat(),
                            ResourceStrings.FormsCookieErrorTag(), vLoginResult.ErrorCode.ToString());
                }
                catch (System.Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.FormsCookieErrorFormat(), ex.Message);
                }
                finally
                {
                    if (vAuthWeb != null)
                    {
                        vAuthWeb.Dispose();
                        vAuthWeb = null;
                    }
                }

                return vCookie;
            }
            else
                return null;
        }

        /// <summary>
        /// Adds authentication to a request just before sending. In Forms mode: a new cookie
        /// container, the accepted header when PreAuthenticate is set, and the Forms cookie,
        /// renewed first when missing, expired or older than eleven minutes. If no cookie can be
        /// obtained, it throws. Other modes only add the probe header when PreAuthenticate is set,
        /// which Authenticate does after its Windows fallback.
        /// </summary>
        public void ApplyAuthToRequest(System.Net.HttpWebRequest _HttpWebRequest)
        {
            if (Mode == AuthenticationMode.Forms)
            {
                // A fresh container replaces any cookies set on this request earlier.
                _HttpWebRequest.CookieContainer = new System.Net.CookieContainer();

                if (PreAuthenticate)
                {
                    _HttpWebRequest.Headers.Add(ResourceStrings.FormsAuthHeader(), ResourceStrings.FormsAuthAcceptedValue());
                }

                // Refreshing Forms Cookie context
                if (FormsCookie == null || FormsCookie.Expired || IsCookieStale)
                {
                    m_rtFaFormsCookie = LoginForFormsCookie(fRequestUrl);
                }

                if (FormsCookie != null)
                {
                    _HttpWebRequest.CookieContainer.Add(FormsCookie);
                }
                else
                {
                    throw new Exception(ResourceStrings.NullFormsCookieMessage());
                }
            }
            else
            {
                if (PreAuthenticate)
                {
                    _HttpWebRequest.Headers.Add(ResourceStrings.FormsAuthHeader(), ResourceStrings.FormsAuthProbeValue());
                }
            }
        }

        /// <summary>
        /// Same cookie handling as ApplyAuthToRequest for a SOAP proxy, except that a missing
        /// cookie or any failure is logged instead of thrown, leaving the proxy without the cookie.
        /// A FormsAuthSoapClient also gets its header flags set, with FormsAuthAccepted true only
        /// in Forms mode.
        /// </summary>
        public void ApplyAuthToSoapClient(System.Web.Services.Protocols.SoapHttpClientProtocol _HttpWebRequest)
        {
            FormsAuthSoapClient vHttpWebRequest = null;

            if (_HttpWebRequest is FormsAuthSoapClient)
            {
                vHttpWebRequest = (FormsAuthSoapClient)_HttpWebRequest;
            }

            if (Mode == AuthenticationMode.Forms)
            {
                try
                {
                    _HttpWebRequest.CookieContainer = new System.Net.CookieContainer();

                    if (vHttpWebRequest != null)
                    {
                        vHttpWebRequest.IncludeFormsAuthAcceptedHeader = PreAuthenticate;
                        vHttpWebRequest.FormsAuthAccepted = true;
                    }

                    // Refreshing Forms Cookie context
                    if (FormsCookie == null || FormsCookie.Expired || IsCookieStale)
                    {
                        m_rtFaFormsCookie = LoginForFormsCookie(fRequestUrl);
                    }

                    if (FormsCookie != null)
                    {
                        _HttpWebRequest.CookieContainer.Add(FormsCookie);
                    }
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.SoapLogCategory(), ResourceStrings.SoapErrorFormat(),
                        ResourceStrings.SoapErrorTag(), ResourceStrings.SoapClientTypeName(), ex.Message);
                }
            }
            else
            {
                if (vHttpWebRequest != null)
                {
                    vHttpWebRequest.IncludeFormsAuthAcceptedHeader = PreAuthenticate;
                    vHttpWebRequest.FormsAuthAccepted = false;
                }
            }
        }

        #endregion

        #region Login Helpers

        /// <summary>
        /// Sends an OPTIONS request without credentials so the server answers with its challenge;
        /// outside Windows mode the probe header is added. A 401 or 403 surfaces as a WebException
        /// whose Response is parsed. A successful reply is parsed too and yields a challenge with
        /// no scheme. Exceptions other than WebException propagate to the caller.
        /// </summary>
        private AuthChallenge GetBasicLoginStatus()
        {
            HttpWebRequest vRequest = null;
            HttpWebResponse vResponse = null;
            AuthChallenge vLoginStatus = new AuthChallenge();

            try
            {
                vRequest = (HttpWebRequest)WebRequest.Create(fRequestUrl);
                vRequest.UseDefaultCredentials = false;
                vRequest.Method = ResourceStrings.HttpMethodOptions();

                if (m_AuthenticationMode != AuthenticationMode.Windows)
                {
                    vRequest.Headers.Add(ResourceStrings.FormsAuthHeader(), ResourceStrings.FormsAuthProbeValue());
                }

                vResponse = (HttpWebResponse)vRequest.GetResponse();
                vLoginStatus = ParseLoginHeader(vResponse);
            }
            catch (WebException ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.LoginErrorFormat(),
                    ex.Message);

                if (ex.Response != null)
                {
                    vResponse = (HttpWebResponse)ex.Response;
                    vLoginStatus = ParseLoginHeader(vResponse);
                }
                else
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.LoginErrorFormat(),
                        ResourceStrings.NullResponseMessage());
                }
            }
            finally
            {
                if (vResponse != null)
                {
                    vResponse.Close();
                    ((IDisposable)vResponse).Dispose();
                    vResponse = null;
                }

                vRequest = null;
            }

            return vLoginStatus;
        }

        /// <summary>
        /// Logs the status and every non-empty header, then builds a challenge only for 401 or 403.
        /// IsFormsAuth is true when FormsAuthModeHeader is present, and Scheme is
        /// AuthSchemeHeader's value, or empty. Other statuses return the default AuthChallenge,
        /// whose Scheme is null.
        /// </summary>
        private AuthChallenge ParseLoginHeader(HttpWebResponse webResponse)
        {
            AuthChallenge vLoginStatus = new AuthChallenge();

            try
            {
                if (webResponse != null)
                {
                    try
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.HeaderLogFormat(),
                            ResourceStrings.StatusCodeLabel(), webResponse.StatusCode.ToString());

                        if (webResponse.Headers != null)
                        {
                            foreach (string sKey in webResponse.Headers.Keys)
                            {
                                string sHeaderValue = webResponse.Headers.Get(sKey);

                                if (!string.IsNullOrEmpty(sHeaderValue))
                                {
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.HeaderLogFormat(), sKey, sHeaderValue);
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.HeaderLogFormat(),
                            ResourceStrings.ResponseErrorTag(), ex.Message);
                    }

                    if (webResponse.StatusCode == System.Net.HttpStatusCode.Unauthorized || webResponse.StatusCode == System.Net.HttpStatusCode.Forbidden)
                    {
                        string sAuthScheme = webResponse.Headers.Get(ResourceStrings.AuthSchemeHeader());
                        string sFormsAuthMode = webResponse.Headers.Get(ResourceStrings.FormsAuthModeHeader());

                        if (!string.IsNullOrEmpty(sAuthScheme))
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.HeaderLogFormat(),
                                ResourceStrings.AuthSchemeHeader(), sAuthScheme);
                        }

                        if (!string.IsNullOrEmpty(sFormsAuthMode))
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.HeaderLogFormat(),
                                ResourceStrings.FormsAuthModeHeader(), sFormsAuthMode);
                        }

                        vLoginStatus = new AuthChallenge(!string.IsNullOrEmpty(sFormsAuthMode), sAuthScheme);

                        string sHandlerDiagnosticInfo = webResponse.Headers.Get(ResourceStrings.TraceHeader());

                        if (!string.IsNullOrEmpty(sHandlerDiagnosticInfo))
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.HeaderLogFormat(), sHandlerDiagnosticInfo);
                        }
                    }
                }
            }
            catch (Exception deeper)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.HeaderLogFormat(), deeper.Message);
            }

            return vLoginStatus;
        }

        /// <summary>
        /// Checks that the detected scheme and credentials are accepted. It sends an OPTIONS
        /// request with the probe header, the current Forms cookie if any, and the credentials
        /// under the scheme from GetWindowsAuthType. Any reply without a WebException counts as
        /// success; a WebException returns false with its message. Other exceptions, such as a
        /// failed NetworkCredential cast, propagate.
        /// </summary>
        private bool HttpRequestToWindowsAuthServerValidation(out string sErrorMessage)
        {
            bool bDone = false;
            HttpWebRequest vRequest = null;
            HttpWebResponse vResponse = null;
            sErrorMessage = string.Empty;

            try
            {
                vRequest = (HttpWebRequest)WebRequest.Create(fRequestUrl);

                vRequest.Method = ResourceStrings.HttpMethodOptions();

                vRequest.Headers.Add(ResourceStrings.FormsAuthHeader(), ResourceStrings.FormsAuthProbeValue());

                vRequest.CookieContainer = new System.Net.CookieContainer();
                vRequest.UseDefaultCredentials = false;

                if (m_rtFaFormsCookie != null)
                {
                    vRequest.CookieContainer.Add(m_rtFaFormsCookie);
                }

                string sWindowsAuthType = GetWindowsAuthType();

                if (!string.IsNullOrEmpty(sWindowsAuthType))
                {
                    System.Net.CredentialCache cCache = new System.Net.CredentialCache();
                    cCache.Add(new System.Uri(fRequestUrl), sWindowsAuthType, (System.Net.NetworkCredential)m_Credentials);
                    vRequest.Credentials = cCache;
                }

                vResponse = (HttpWebResponse)vRequest.GetResponse();
                bDone = true;
            }
            catch (System.Net.WebException ex)
            {
                bDone = false;
                sErrorMessage = ex.Message;

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.ValidationErrorFormat(),
                    ex.Message);
            }
            finally
            {
                if (vResponse != null)
                {
                    vResponse.Close();
                    ((IDisposable)vResponse).Dispose();
                    vResponse = null;
                }

                vRequest = null;
            }

            return bDone;
        }

        #endregion

        #region Login APIs

        /// <summary>
        /// Attempts to check the connection to the web service 
        /// </summary>
        /// <param name="_Url">Selected web service url</param>
        /// <param name="_ErrorMessage">Exception message.</param>
        /// <returns>Returns true if able to login; otherwise, false.</returns>
        public bool Authenticate(string _Url, out string _ErrorMessage)
        {
            // Steps run in order: ask for the mode, probe for a challenge, then act on it. Windows
            // mode maps the challenge to a scheme without validating. Other modes fetch a Forms
            // cookie. With no scheme in the challenge they keep the mode and set the scheme to
            // Unknown, returning true even without a cookie. With a scheme, validation must pass.
            // Then a missing cookie switches to Windows with that scheme, and a present cookie
            // sets Forms with scheme Unknown.
            bool AttemptForLogin = true;
            _ErrorMessage = string.Empty;

            try
            {
                m_AuthenticationMode = GetAuthMode(_Url);
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(),
                    ResourceStrings.AuthenticateLogFormat(), _Url, m_AuthenticationMode.ToString());

                if (m_AuthenticationMode == AuthenticationMode.Windows)
                {
                    // Plain Windows mode adds no probe header to later requests.
                    PreAuthenticate = false;

                    m_webLoginStatus = GetBasicLoginStatus();

                    FixWindowsAuthType();
                }
                else
                {
                    PreAuthenticate = true;

                    m_webLoginStatus = GetBasicLoginStatus();

                    // LoginForFormsCookie returns null unless Mode is Forms, so any other
                    // non-Windows mode value leaves the cookie null here.
                    m_rtFaFormsCookie = LoginForFormsCookie(_Url);

                    if (string.IsNullOrEmpty(m_webLoginStatus.Scheme))
                    {
                        m_WindowsAuthenticationType = WindowsAuthenticationType.Unknown;
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.AuthenticateLogFormat(),
                            ResourceStrings.NoChallengeMessage(), m_AuthenticationMode.ToString());
                    }
                    else
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.AuthenticateLogFormat(),
                            ResourceStrings.ChallengeMessage(), m_AuthenticationMode.ToString(), m_webLoginStatus.Scheme);

                        // On failure _ErrorMessage holds the WebException message and the result
                        // is false, with mode and scheme left as they were.
                        if (HttpRequestToWindowsAuthServerValidation(out _ErrorMessage))
                        {
                            AttemptForLogin = true;

                            if (m_rtFaFormsCookie == null)
                            {
                                m_AuthenticationMode = AuthenticationMode.Windows;
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.AuthenticateLogFormat(),
                                    ResourceStrings.WindowsFallbackMessage());
                                // PreAuthenticate stays true after the fallback, so Windows-mode
                                // requests carry the probe header from then on.
                                PreAuthenticate = true;
                                FixWindowsAuthType();
                            }
                            else
                            {
                                m_AuthenticationMode = AuthenticationMode.Forms;
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.AuthenticateLogFormat(),
                                    ResourceStrings.FormsModeMessage());
                                PreAuthenticate = true;
                                m_WindowsAuthenticationType = WindowsAuthenticationType.Unknown;
                            }
                        }
                        else
                        {
                            AttemptForLogin = false;
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                AttemptForLogin = false;
                _ErrorMessage = ex.Message;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.AuthLogCategory(), ResourceStrings.AuthenticateLogFormat(),
                    ex.Message);
            }

            return AttemptForLogin;
        }

        /// <summary>
        /// The session receives this instance and so shares the mode, scheme and cookie that
        /// Authenticate set.
        /// </summary>
        public AuthSession CreateSession(string _Url)
        {
            return new AuthSession(_Url, this);
        }

        #endregion

        #region Properties

        /// <summary>
        /// True until ParseServerInfo has run, and afterwards for a reported major version below
        /// 14; DecodeResponse repairs the encoding only while it is true.
        /// </summary>
        private bool NeedFix
        {
            get
            {
                return WebServiceVersion == null || WebServiceVersion.VersionMajor < 14;
            }
        }

        /// <summary>
        /// Setting Mode changes what ApplyAuthToRequest and LoginForFormsCookie do without
        /// rerunning the probes in Authenticate.
        /// </summary>
        public AuthenticationMode Mode
        {
            get { return m_AuthenticationMode; }
            set { m_AuthenticationMode = value; }
        }

        public bool IsFormsAuthAvailable
        {
            get { return m_webLoginStatus.IsFormsAuth; }
        }

        /// <summary>
        /// Reports PreAuthenticate, which is also true after the Windows fallback, not only in
        /// Forms mode.
        /// </summary>
        public bool UsesFormsAuth
        {
            get { return PreAuthenticate; }
        }

        public System.Net.Cookie FormsCookie
        {
            get { return m_rtFaFormsCookie; }
            set { m_rtFaFormsCookie = value; }
        }

        /// <summary>
        /// True when more than 11 minutes have passed since the last successful login, or since
        /// construction if there was none. A login 12 minutes ago is stale; one 10 minutes ago is
        /// not.
        /// </summary>
        public bool IsCookieStale
        {
            get
            {
                bool bExtired = false;
                try
                {
                    TimeSpan vDiff = System.DateTime.Now.Subtract(m_CookieValidatedOn);
                    bExtired = vDiff.TotalMinutes > 11;
                }
                catch
                {
                    return false;
                }

                return bExtired;
            }
        }

        /// <summary>
        /// Null when the credentials are not a NetworkCredential.
        /// </summary>
        public NetworkCredential AsNetworkCredential
        {
            get
            {
                return (m_Credentials as NetworkCredential);
            }
        }

        #endregion

        /// <summary>
        /// Result of parsing a 401 or 403 challenge. The constructor turns a null or empty scheme
        /// into an empty string. default(AuthChallenge) and new AuthChallenge() leave Scheme null,
        /// so readers test it with string.IsNullOrEmpty.
        /// </summary>
        private struct AuthChallenge
        {
            internal bool IsFormsAuth;
            internal string Scheme;

            public AuthChallenge(bool _IsFormsAuth, string _Scheme)
            {
                IsFormsAuth = _IsFormsAuth;

                if (string.IsNullOrEmpty(_Scheme))
                {
                    Scheme = string.Empty;
                    return;
                }

                Scheme = _Scheme;
            }
        }
    }
}
