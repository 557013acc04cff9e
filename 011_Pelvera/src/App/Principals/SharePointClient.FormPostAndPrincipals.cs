/*
 * Sends form-encoded RPC posts to a SharePoint site, reads principals, and collects taxonomy term
 * set details. GetWebUrlAsync builds a request from the page path and passes it to PostFormAsync.
 * PostFormAsync streams the body, HTML-decodes the reply and returns it as an RpcResult;
 * GetWebUrlAsync then reads one value from that result to build a URL. UrlHelpers supplies the
 * path escaping and reply decoding both methods use. The remaining nested classes each hold a few
 * fields captured by one method, so that work such as logging a term store, reading field schema
 * or walking the term store tree can run with its inputs held together.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web;
using System.Security;
using System.Security.Cryptography.X509Certificates;
using System.Net;
using System.Net.Http;
using System.IO;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Threading.Tasks;
using Microsoft.SharePoint.Client;
using Newtonsoft.Json;
using Microsoft.IdentityModel;
using System.Net.Http.Headers;
using System.Security.Cryptography;
using Microsoft.SharePoint.Client.Taxonomy;
using System.Security.Claims;
using App.Helpers;
using Diagnostics2;
using Pelvera.SharePoint.Core;

namespace App.Principals
{
    public partial class SharePointClient : ConnectorBase, IDisposable
    {
        private sealed partial class FormPostClient
        {
            public async Task<string> GetWebUrlAsync(string SiteUrl, string PageUrl)
            {
                string htmlText = string.Empty;
                Uri pageUri = null;
                System.Text.StringBuilder requestBuilder = null;
                try
                {
                    pageUri = new Uri(PageUrl);
                    requestBuilder = new System.Text.StringBuilder();
                    // Only the absolute path of the page goes into the request, escaped by
                    // EncodeUrlPath, so query strings and fragments of PageUrl are dropped.
                    requestBuilder.AppendFormat(ResourceStrings.exf(), UrlHelpers.EncodeUrlPath(pageUri.AbsolutePath));
                    var fetchedResponse = await this.PostFormAsync
                   (SiteUrl, ResourceStrings.exg(), requestBuilder.ToString());
                    var rpcResult = fetchedResponse;
                    // PostFormAsync does not throw on failure; it returns empty metadata and puts
                    // the error text in RpcMessage. That empty metadata is the failure signal
                    // checked here.
                    if (string.IsNullOrWhiteSpace(rpcResult.RpcMetadata))
                    {
                        LogHost.GetLogger().WriteError
                        (Guid.Empty, ResourceStrings.exd(), ResourceStrings.exh(), new string[] { PageUrl, rpcResult.RpcMessage ?? ResourceStrings.exi() });
                    }
                    else
                    {
                        var metadataValue = this.ExtractValue(rpcResult.RpcMetadata, ResourceStrings.exj());
                        // When the read value matches this resource string, no path is appended
                        // and the caller gets the bare authority.
                        if (metadataValue != ResourceStrings.eav())
                        {
                            htmlText = pageUri.GetLeftPart(UriPartial.Authority) + metadataValue;
                        }
                        else
                        {
                            htmlText = pageUri.GetLeftPart(UriPartial.Authority) ?? "";
                        }
                    }
                }
                catch (Exception caughtException)
                {
                    htmlText = string.Empty;
                    LogHost.GetLogger().WriteError
                    (Guid.Empty, ResourceStrings.exd(), ResourceStrings.exh(), new string[] { SiteUrl, caughtException.Message });
                    LogHost.GetLogger().WriteError
                    (Guid.Empty, ResourceStrings.exd(), ResourceStrings.exh(), new string[] { PageUrl, caughtException.Message });
                }
                return htmlText;
            }

            /// <summary>
            /// Builds a body from a header line (escaped path and version), a fixed second part and
            /// the payload plus a newline. It posts that body and returns the decoded reply
            /// together with a message value read from it. Every exception inside is logged rather
            /// than rethrown. After an outer failure both fields are empty; after a request failure
            /// RpcMessage holds the exception message.
            /// </summary>
            public async Task<RpcResult> PostFormAsync(string RequestUrl, string RelativePath, string Payload)
            {
                string rpcMessage = string.Empty;
                string rpcMetadata = string.Empty;
                try
                {
                    int offset = 0;
                    int remaining = 0;
                    HttpWebRequest request = null;
                    System.Text.StringBuilder requestBody = new StringBuilder();
                    requestBody.AppendFormat(ResourceStrings.ewy(), UrlHelpers.EncodeUrlPath(RelativePath), 
                        string.IsNullOrEmpty(this.owner.version) ? ResourceStrings.ewz() : this.owner.version);
                    requestBody.Append(ResourceStrings.exa());
                    requestBody.Append(Payload + '\n');
                    var bodyBytes = System.Text.Encoding.UTF8.GetBytes(requestBody.ToString());
                    remaining = bodyBytes.Length;
                    request = this.CreateGetRequest(RequestUrl);
                    request.Headers.Add(ResourceStrings.exb(), ResourceStrings.edh());
                    request.Method = ResourceStrings.edg();
                    request.ServicePoint.Expect100Continue = true;
                    // The timeout is in milliseconds: 1,800,000 ms is 30 minutes, which allows
                    // long server-side operations.
                    request.Timeout = 1800000;
                    try
                    {
                        using (System.IO.Stream requestStream = await request.GetRequestStreamAsync())
                        {
                            offset = 0;
                            // Writes in 4096-byte chunks. A 10,000-byte body goes out as 4096,
                            // 4096 and then the last 1808 bytes, after which the loop breaks.
                            while (remaining > 0)
                            {
                                if (remaining > 4096)
                                {
                                    requestStream.Write(bodyBytes, offset, 4096);
                                    remaining -= 4096;
                                    offset += 4096;
                                }
                                else
                                {
                                    requestStream.Write(bodyBytes, offset, remaining);
                                    break;
                                }
                            }
                            requestStream.Close();
                        }
                        // Dropping the reference lets the body buffer be collected while the
                        // response is awaited.
                        bodyBytes = null;
                        using (HttpWebResponse httpResponse = (HttpWebResponse)await request.GetResponseAsync())
                        {
                            using (System.IO.Stream responseStream = httpResponse.GetResponseStream())
                            using (System.IO.StreamReader reader = new StreamReader(responseStream))
                            {
                                string responseText = await reader.ReadToEndAsync();
                                // Carriage returns become newlines, so "\r\n" turns into "\n\n".
                                // Line-based reads in ExtractValue then see a single line-break
                                // character.
                                responseText = responseText.Replace('\r', '\n');
                                // IsConfigIncomplete decides whether the decoded text also gets
                                // the byte-level re-decoding in DecodeHtmlText.
                                rpcMetadata = UrlHelpers.DecodeHtmlText(responseText, this.IsConfigIncomplete);
                                rpcMessage = this.ExtractValue(rpcMetadata, ResourceStrings.exc());
                            }
                        }
                    }
                    catch (Exception requestError)
                    {
                        LogHost.GetLogger().WriteError
                        (Guid.Empty, ResourceStrings.exd(), ResourceStrings.exe(), new string[] { requestBody.ToString() });
                        LogHost.GetLogger().WriteError
                        (Guid.Empty, ResourceStrings.exd(), ResourceStrings.exe(), new string[] { rpcMessage, requestError.Message });
                        // The exception message replaces any message read earlier, so the caller
                        // sees why the request failed.
                        rpcMessage = requestError.Message;
                    }
                }
                catch (Exception outerError)
                {
                    LogHost.GetLogger().WriteError
                    (Guid.Empty, ResourceStrings.exd(), ResourceStrings.exe(), new string[] { outerError.Message });
                }
                return new RpcResult()
                {
                    RpcMessage = rpcMessage,
                    RpcMetadata = rpcMetadata
                };
            }
        }
        internal sealed class UrlHelpers
        {
            /// <summary>
            /// Always HTML-decodes the text. When fixEncoding is set, it also treats each character
            /// as one byte and decodes those bytes as UTF-8. This turns UTF-8 that was read as
            /// single-byte characters back into text; for example "Ã©" (U+00C3, U+00A9) becomes
            /// bytes C3 A9, which decode to "é". The parameter defaults to false when omitted.
            /// </summary>
            internal static string DecodeHtmlText(string text, [Optional] bool fixEncoding)
            {
                string decoded = HttpUtility.HtmlDecode(text);
                if (fixEncoding)
                {
                    try
                    {
                        var bytes = Encoding.UTF8.GetBytes(decoded);
                        // Encoding to UTF-8 and straight back yields the same characters as the
                        // decoded string; the byte reinterpretation happens in the loop below.
                        var chars = Encoding.UTF8.GetChars(bytes);
                        bytes = new byte[chars.Length];
                        for (int index = 0; index < chars.Length; index++)
                        {
                            // Convert.ToByte throws OverflowException for any character above
                            // U+00FF. The handler below then leaves the plain HTML-decoded string
                            // as the result.
                            bytes[index] = Convert.ToByte(chars[index]);
                        }
                        decoded = Encoding.UTF8.GetString(bytes);
                    }
                    catch (OverflowException overflowError)
                    {
                        LogHost.GetLogger().WriteError
                        (Guid.Empty, ResourceStrings.foo(), ResourceStrings.foq(), new string[] { ResourceStrings.fos(), ResourceStrings.fot(), overflowError.Message, text, overflowError.StackTrace });
                    }
                    catch (Exception error)
                    {
                        LogHost.GetLogger().WriteError
                        (Guid.Empty, ResourceStrings.foo(), ResourceStrings.foq(), new string[] { error.Message, text, error.StackTrace });
                    }
                }
                return decoded;
            }
            /// <summary>
            /// Puts a resource-defined prefix in front of every occurrence of each character in a
            /// resource list. It then URL-encodes the result and applies two further replacements
            /// to the encoded text. It returns an empty string on any exception, such as a null
            /// path.
            /// </summary>
            internal static string EncodeUrlPath(string path)
            {
                try
                {
                    var index = 1;
                    var specialChars = ResourceStrings.ebe();
                    do
                    {
                        // The index is 1-based and the do-while runs at least once. Each pass
                        // handles one character of the list, and the inserted prefix is
                        // URL-encoded together with the rest of the path in the next step.
                        path = path.Replace(specialChars.Substring(index - 1, 1), ResourceStrings.ebf() + specialChars.Substring(index - 1, 1));
                        index++;
                    } while (index <= specialChars.Length);
                    var encoded = HttpUtility.UrlEncode(path);
                    // These replacements run on the already encoded text, so they match encoded
                    // sequences and not raw characters.
                    encoded = encoded.Replace(ResourceStrings.ebg(), ResourceStrings.ebh());
                    encoded = encoded.Replace(ResourceStrings.ebi(), ResourceStrings.ebj());
                    var result = encoded;
                    return result;
                }
                catch (Exception error)
                {
                    LogHost.GetLogger().WriteError
                    (Guid.Empty, ResourceStrings.foo(), ResourceStrings.fop(), new string[] { error.Message });
                }
                return string.Empty;
            }
        }
        /// <summary>
        /// Holds the term store whose name is logged. Store must be set before LogStoreName is
        /// called.
        /// </summary>
        private sealed class StoreLogContext
        {
            public TermStore Store;
            internal void LogStoreName()
            {
                LogHost.GetLogger().WriteLine
                (Guid.Empty, ResourceStrings.ћ(), ResourceStrings.ecb(), new string[] { ResourceStrings.fon(), Store.Name });
            }
        }
        /// <summary>
        /// Logs a group together with its store name. It relies on StoreContext and its Store being
        /// set by the caller.
        /// </summary>
        private sealed class GroupLogContext
        {
            public TermGroup Group;
            public SharePointClient.StoreLogContext StoreContext;
            internal void LogGroupName()
            {
                LogHost.GetLogger().WriteLine
                (Guid.Empty, ResourceStrings.ћ(), ResourceStrings.ecb(), new string[] { ResourceStrings.fom(), String.Format(ResourceStrings.fxe(), StoreContext.Store.Name, Group.Name) });
            }
        }
        /// <summary>
        /// Logs a term set with its store and group names. It walks GroupContext and then
        /// StoreContext, so the whole chain must be filled in.
        /// </summary>
        private sealed class TermSetLogContext
        {
            public TermSet TermSet;
            public SharePointClient.GroupLogContext GroupContext;
            internal void LogTermSetName()
            {
                LogHost.GetLogger().WriteLine
                (Guid.Empty, ResourceStrings.ћ(), ResourceStrings.ecb(), new string[] { ResourceStrings.fok(), String.Format(ResourceStrings.fol(), GroupContext.StoreContext.Store.Name, GroupContext.Group.Name, TermSet.Name) });
            }
        }
        /// <summary>
        /// Looks up the user only when the search status is Found. Any other status returns the
        /// default PrincipalInfo without waiting for the pending context.
        /// </summary>
        public async Task<PrincipalInfo> GetPrincipalAsync(SearchPrincipal QueryResult)
        {
            if (QueryResult.Status == SPUserQueryResultStatus.Found)
            {
                var service = await this.PendingContext;
                return service.GetUser(QueryResult.UserId);
            }
            var principal = default(PrincipalInfo);
            return principal;
        }
        /// <summary>
        /// Waits for the shared pending context and then passes the query and the explicit query
        /// type to its user search.
        /// </summary>
        public async Task<SearchPrincipal> GetUserAsync(string Query, SPUserQueryType QueryType)
        {
            var directory = await this.PendingContext;
            return await directory.FindUserAsync(Query, QueryType);
        }
        /// <summary>
        /// Same as the overload above, with the query type fixed to Auto.
        /// </summary>
        public async Task<SearchPrincipal> GetUserAsync(string Query)
        {
            var directory = await this.PendingContext;
            return await directory.FindUserAsync(Query, SPUserQueryType.Auto);
        }
        private sealed class CacheValueState
        {
            public string Value;
            /// <summary>
            /// Both arguments are ignored. It always returns the stored Value, which fits a
            /// callback whose signature expects an id and a key.
            /// </summary>
            internal string GetValue2(Guid id, string key) => Value;
        }
        private sealed class DownloadFileState
        {
            public SharePointClient Owner;
            public SharePointWeb Context;
            public string PrimaryValue;
            public string SecondaryValue;
            /// <summary>
            /// Builds a FieldSchemaReader from the four captured values and returns its fwl member.
            /// A failure while building it is logged and gives an empty string.
            /// </summary>
            internal string BuildResult()
            {
                try
                {
                    FieldSchemaReader reader = new FieldSchemaReader(this.Owner, this.Context, this.PrimaryValue, this.SecondaryValue);
                    return reader.fwl;
                }
                catch (Exception error)
                {
                    LogHost.GetLogger().WriteError
                    (Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fao(), new string[] { error.Message });
                }
                return string.Empty;
            }
        }
        private sealed class TaxonomyState
        {
            public SharePointClient Owner;
            public List<string> existingIds;
            /// <summary>
            /// Walks every term store, then its groups, then their term sets. It keeps only term
            /// sets whose id is listed in existingIds. When the owner's version family is below 3
            /// it returns an empty list with no server calls.
            /// </summary>
            internal List<TaxonomyDetails> CollectTaxonomyDetails()
            {
                var details = new List<TaxonomyDetails>();
                if ((int)Owner.versionFamily >= 3)
                {
                    try
                    {
                        // The client context is disposed when the walk ends, including when it
                        // ends early through an exception.
                        using (var context = this.Owner.CreateClientContext())
                        {
                            var session = TaxonomySession.GetTaxonomySession(context);
                            try
                            {
                                context.Load(session.TermStores);
                                // Each level of the tree needs its own load and executed query,
                                // because child collections are only filled after the parent's
                                // query has run.
                                ClientContextExtensions.ExecuteQueryWithRetry(context, 4, 80);
                                foreach (var store in session.TermStores)
                                {
                                    try
                                    {
                                        var storeName = store.Name;
                                        var storeId = store.Id;
                                        context.Load(store.Groups);
                                        ClientContextExtensions.ExecuteQueryWithRetry(context, 4, 80);
                                        foreach (var group in store.Groups)
                                        {
                                            try
                                            {
                                                var groupName = group.Name;
                                                var groupId = group.Id.ToString();
                                                context.Load(group.TermSets);
                                                ClientContextExtensions.ExecuteQueryWithRetry(context, 4, 80);
                                                foreach (var termSet in group.TermSets)
                                                {
                                                    // Compares the term set id as a string, ignoring
                                                    // case, so an uppercase GUID in existingIds still
                                                    // matches the lowercase form from Guid.ToString. A
                                                    // null existingIds throws here; that error is caught
                                                    // per group and logged.
                                                    if (existingIds.Contains(termSet.Id.ToString(), System.StringComparer.InvariantCultureIgnoreCase))
                                                    {
                                                        details.Add(new TaxonomyDetails()
                                                        {
                                                            TermSetName = termSet.Name,
                                                            TermSetId = termSet.Id,
                                                            TaxonomyGroupName = groupName,
                                                            TaxonomyGroupId = groupId,
                                                            TermStoreName = storeName,
                                                            TermStoreId = storeId,
                                                            IsOpenForCreation = termSet.IsOpenForTermCreation
                                                        });
                                                    }
                                                }
                                            }
                                            catch (Exception groupError)
                                            {
                                                LogHost.GetLogger().WriteError
                                                (Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fof(), new string[] { ResourceStrings.fog(), groupError.Message });
                                            }
                                        }
                                    }
                                    catch (Exception storeError)
                                    {
                                        LogHost.GetLogger().WriteError
                                        (Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fof(), new string[] { ResourceStrings.foh(), storeError.Message });
                                    }
                                }
                            }
                            catch (Exception sessionError) { LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fof(), new string[] { ResourceStrings.foi(), sessionError.Message }); }
                        }
                    }
                    catch (Exception contextError) { LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fof(), new string[] { ResourceStrings.foj(), contextError.Message }); }
                }
                return details;
            }
        }
    }
}
