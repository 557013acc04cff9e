/*
 * Resolves term names to terms of one taxonomy term set, and creates new terms in it. Lookups
 * first search an XML copy of the whole term set, taken from the context's shared cache or fetched
 * through GetTermSets on taxonomyclientservice.asmx. They then fall back to a GetTermsByLabel
 * call, and for enterprise keyword fields to a CSOM query of the keywords term set. Term creation
 * and opening a set for creation use CSOM client contexts. Adding terms drops the cached XML so
 * the next lookup fetches it again.
 */
using System;
using System.Diagnostics.Tracing;
using System.Linq;
using System.Xml;
using System.Xml.Serialization;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.SharePoint.Core.Extensions;
using System.Xml.XPath;
using Pelvera.SharePoint.Core.Utilities;
using System.Threading;
using Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Core
{
  	/// <summary>
    /// Represents the specified term associated with the taxonomy field.
    /// </summary>
    public sealed class Term
    {
        /// <summary>
        /// Gets the actual label of the term.
        /// </summary>
        public string TermLabel { get; private set; }

        /// <summary>
        /// Gets the term id.
        /// </summary>
        public string TermGuid { get; private set; }

        /// <summary>
        /// Gets the term path.
        /// </summary>
        public string TermPath { get; private set; }

        /// <summary>
        /// Initializes an instance of the Term class.
        /// </summary>
        /// <param name="label">Term Label</param>
        /// <param name="id">Term Guid</param>
        /// <param name="path">Term path</param>
        public Term(string label, string id, string path)
        {
            // Stores the three strings unchanged, with no validation; the id is kept as text
            // whether it came from an XML attribute or from a CSOM Guid.
            TermLabel = label;
            TermGuid = id;
            TermPath = path;
        }
    }

    /// <summary>
    /// XmlType names the serialized element TaxonomyDetails, and each XmlAttribute makes
    /// XmlSerializer write that property as an attribute of it rather than as a child element.
    /// </summary>
    [Serializable]
    [XmlType("TaxonomyDetails")]
    public class TaxonomyDetails
    {
        [XmlAttribute]
        public Guid TermStoreId { get; set; }

        [XmlAttribute]
        public string TermStoreName { get; set; }

        [XmlAttribute]
        public Guid TermSetId { get; set; }

        [XmlAttribute]
        public string TermSetName { get; set; }

        [XmlAttribute]
        public string TaxonomyGroupId { get; set; }

        [XmlAttribute]
        public string TaxonomyGroupName { get; set; }

        [XmlAttribute]
        public bool IsOpenForCreation { get; set; }
    }

    /// <summary>
    /// Works on one term store id and one term set id, both kept as strings and parsed with new
    /// Guid wherever a Guid is needed. An id that is not a GUID therefore surfaces as a
    /// FormatException inside whichever try block is running, and is logged there.
    /// </summary>
    internal class TaxonomyService
    {
        private readonly string termStoreId;
        private readonly string termSetId;
        private readonly bool? isEnterpriseKeyword;
        private readonly SPClaimsContext context;
        private readonly SPWebCache web;

        /// <summary>
        /// Fresh for each instance and passed to every diagnostic entry this class writes, so the
        /// entries of one instance can be told apart.
        /// </summary>
        private readonly Guid sessionGuid;

        // We fetch termset and cached them.
        private bool refreshTaxonomyCache = true;
        /// <summary>
        /// Holds the XML of the whole term set; an empty string means not loaded, and ResetTermSet
        /// clears it. The flag above is set true at the start of each ReadTermFromTermSetByPath,
        /// and false once LoadTermSetCache fetches from the service or the label query is used. The
        /// public GetTerm retries a miss after a reset only while the flag is true.
        /// </summary>
        private string termSetCache = string.Empty;

        /// <summary>
        /// Takes the store id, set id and enterprise keyword flag from the field schema, and the
        /// web from the field's parent list, so keyword fields can use the CSOM fallback.
        /// </summary>
        public TaxonomyService(SPClaimsContext context, SPFieldCache fieldSchema)
        {
            this.context = context;
            this.web = fieldSchema.ParentList.ParentWeb;

            this.termStoreId = fieldSchema.TermStoreId;
            this.termSetId = fieldSchema.TermSetId;
            this.isEnterpriseKeyword = fieldSchema.IsEnterpriseKeyword;
            this.sessionGuid = Guid.NewGuid();
        }

        /// <summary>
        /// Leaves isEnterpriseKeyword null, so lookups made through this instance never reach the
        /// keywords term set query.
        /// </summary>
        public TaxonomyService(SPClaimsContext context, SPWebCache web, string termStoreId, string termSetId)
        {
            this.context = context;
            this.web = web;

            this.termStoreId = termStoreId;
            this.termSetId = termSetId;
            this.sessionGuid = Guid.NewGuid();
        }

        /// <summary>
        /// Entry point for lookups: returns the matching Term, or null when nothing matches or an
        /// error occurred.
        /// </summary>
        internal Term GetTerm(String termName)
        {
            try
            {
                // replace ampersand and quote with their full-width forms.
                var ampersand = Convert.ToChar(38);
                // The replacement runs before the empty check, so a null name throws here, is
                // logged by the catch and yields null; the check below then only screens out an
                // empty string. Swapping the quote keeps the name from closing the double-quoted
                // string literals of the XPath queries built later.
                var ampersandToken = Convert.ToChar(65286);

                var quote = Convert.ToChar(34);
                var quoteToken = Convert.ToChar(65282);

                termName = termName.Replace(ampersand, ampersandToken);
                termName = termName.Replace(quote, quoteToken);

                if (!String.IsNullOrEmpty(termName))
                {
                    Term result = null;

                    // A '|' anywhere in the name means a path such as "Fruit|Apple"; otherwise the
                    // name is searched as a single label.
                    TaxonomySearchType termSearchType =
                        termName.IndexOf("|") >= 0 ? TaxonomySearchType.SearchByAbsoluteTermPath : TaxonomySearchType.SearchByLabel;

                    result = GetTerm(termName, termSearchType);

                    // A miss while the flag shows the XML was not freshly fetched means the copy
                    // may be stale. The reset drops it locally and in the shared cache, and the
                    // second lookup loads it anew. When the data was just fetched, no second try
                    // is made.
                    if (result == null && refreshTaxonomyCache)
                    {
                        ResetTermSet();
                        result = GetTerm(termName, termSearchType);
                    }

                    return result;
                }
            }
            catch (Exception ex)
            {
                Diagnostics.Diagnostics.Current.WriteError(sessionGuid, "TaxonomyService", "GetTerm", new string[] { termName, termSetId, termStoreId, ex.Message });
            }

            return null;
        }

        /// <summary>
        /// Tries progressively shorter forms of the name against the term set XML, then the keyword
        /// query; returns null on a miss or an error.
        /// </summary>
        private Term GetTerm(String termName, TaxonomySearchType termSearchType)
        {
            Term result = null;

            try
            {
                if (ReadTermFromTermSetByPath(termName, termSearchType, out result))
                {
                    return result;
                }
                if (termSearchType == TaxonomySearchType.SearchByAbsoluteTermPath)
                {
                    // There are instances where even the local Absolute term search fails
                    // there are also cases where the client expects us to just search by label (despite having absolute term path).
                    // so we do here.

                    var absoluteTermPatLeaf = termName.Trim();

                    // For "Food|Fruit|Apple" this tries "Fruit|Apple" here and "Apple" next. A
                    // part with no '|' gives IndexOf -1, so Substring(0) returns it unchanged and
                    // the same text is tried again.
                    absoluteTermPatLeaf = absoluteTermPatLeaf.Substring(absoluteTermPatLeaf.IndexOf("|") + 1);

                    if (ReadTermFromTermSetByPath(absoluteTermPatLeaf, termSearchType, out result))
                    {
                        return result;
                    }

                    ///In some cases, we need to try coming at it with the substring after the second separator for the term name.
                    absoluteTermPatLeaf = absoluteTermPatLeaf.Substring(absoluteTermPatLeaf.IndexOf("|") + 1);

                    // Still searched as an absolute path, so ReadTermFromTermSetByPath splits it
                    // at its last '|' and matches the remaining prefix against the path attribute.
                    if (ReadTermFromTermSetByPath(absoluteTermPatLeaf, termSearchType, out result))
                    {
                        return result;
                    }

                }

                // Last resort, only effective for enterprise keyword fields; the full name is
                // passed, and the keyword query keeps just the part after the last '|'.
                if (result == null && ReadTermFromTermSetByService(termName, out result))
                {
                    return result;
                }
            }
            catch (Exception ex)
            {
                Diagnostics.Diagnostics.Current.WriteError(sessionGuid, "TaxonomyService", "GetTerm", new string[] { termName, termSearchType.ToString(), termSetId, termStoreId, ex.Message });
            }
            return null;
        }
        /// <summary>
        /// Loads the term set's IsOpenForTermCreation in one round trip. When the caller asks for
        /// creation and the set is closed, it opens the set and commits the change in a second
        /// round trip. Failures, including ids that are not GUIDs, are only logged. The method
        /// returns true on every path, and a false argument merely skips the change.
        /// </summary>
        internal bool IsTermStoreOpenForCreation(bool openForCreation)
        {
            ///We need to write in a new term, so we will have to check to make sure the term set is open for editing

            using (var clientContext = context.CreateClientContext())
            {
                try
                {
                    // These calls only queue requests on the client context; nothing reaches the
                    // server until ExecuteQueryWithIncrementalRetry runs.
                    var ts = TaxonomySession.GetTaxonomySession(clientContext);
                    var termStore = ts.TermStores.GetById(new Guid(termStoreId));
                    var termSet = termStore.GetTermSet(new Guid(termSetId));
                    clientContext.Load(ts);
                    clientContext.Load(termStore);
                    clientContext.Load(termSet, t => t.IsOpenForTermCreation);
                    clientContext.ExecuteQueryWithIncrementalRetry(4, 80);
                    if (openForCreation && !termSet.IsOpenForTermCreation)
                    {
                        // Just Set flag and fire. Let CSOM handle the sync operations.
                        // No need to check if the fields flagged with Allow Fill In is in the View Form.
                        // Even though the field is not in Form CSOM works.
                        // Fiddler shows two webservice calls when editing form -> GetTaxonomySessionGuids (3) and TermStore.CommitAll (9)


                        termSet.IsOpenForTermCreation = true;
                        // The property change and CommitAll are queued together and sent by the
                        // following execute; term store changes are only stored once committed.
                        termStore.CommitAll();
                        clientContext.ExecuteQueryWithIncrementalRetry(4, 80);
                    }
                }
                catch (Exception ex)
                {
                    Diagnostics.Diagnostics.Current.WriteError(sessionGuid, "TaxonomyService", "TermSetOpen", new string[] { ex.Message });
                }

            }
            return true;
        }

        /// <summary>
        /// Creates the '|'-separated levels of termName as a chain of new terms under the term
        /// whose id is termToAdd. If that term does not exist, the chain starts at the root of the
        /// term set. The deepest new term is returned through spTerm. Nothing is created when the
        /// set is closed for creation, and the result is true only when spTerm was built.
        /// </summary>
        internal bool AddTerm(Guid termToAdd, String termName, out Term spTerm)
        {
            spTerm = null;

            try
            {
                using (var clientContext = context.CreateClientContext())
                {
                    var ts = TaxonomySession.GetTaxonomySession(clientContext);
                    var termStore = ts.TermStores.GetById(new Guid(termStoreId));
                    var termSet = termStore.GetTermSet(new Guid(termSetId));
                    // The parent is loaded with everything else. If termToAdd names no term,
                    // ServerObjectIsNull is true after the execute, and IsTermValid steers
                    // creation to the term set root.
                    var term = termSet.GetTerm(termToAdd);
                    clientContext.Load(ts);
                    clientContext.Load(termStore);
                    clientContext.Load(termSet, t => t.IsOpenForTermCreation);
                    clientContext.Load(term);
                    clientContext.ExecuteQueryWithIncrementalRetry(4, 80);
                    if (termSet.IsOpenForTermCreation)
                    {
                        try
                        {
                            string termlabel = null;
                            Microsoft.SharePoint.Client.Taxonomy.Term termTwo = null;
                            var flagOne = true;
                            // Empty segments are dropped, so "Fruit||Apple|" gives Fruit and
                            // Apple. Each new term gets a fresh Guid and the store's default
                            // language, and each is created under the previous one: with parent P,
                            // "Fruit|Apple" yields Fruit under P and Apple under Fruit.
                            var newTermName = termName.Split(new string[] { "|" }, StringSplitOptions.RemoveEmptyEntries);
                            int lcid = termStore.DefaultLanguage;

                            foreach (var localTerm in newTermName)
                            {
                                if (flagOne)
                                {
                                    flagOne = false;
                                    if (IsTermValid(term))
                                        termTwo = term.CreateTerm(localTerm, lcid, Guid.NewGuid());
                                    else
                                        termTwo = termSet.CreateTerm(localTerm, lcid, Guid.NewGuid());
                                }
                                else
                                    termTwo = termTwo.CreateTerm(localTerm, lcid, Guid.NewGuid());
                                clientContext.Load(termTwo);
                                termlabel = localTerm;
                            }

                            // Sends all queued creations and loads in one execute, after which
                            // termTwo's Id and PathOfTerm can be read.
                            termStore.CommitAll();
                            clientContext.ExecuteQueryWithIncrementalRetry(4, 80);

                            // When termName holds only separators the loop never runs and
                            // termlabel stays null, so no Term is returned, although the commit
                            // above still ran.
                            if (!String.IsNullOrWhiteSpace(termlabel))
                                spTerm = new Term(termlabel, termTwo.Id.ToString(), termTwo.PathOfTerm);
                        }
                        catch (Exception ex)
                        {
                            // Includes the parent's path in the log only when the parent was found
                            // on the server.
                            if (term.ServerObjectIsNull.HasValue && !term.ServerObjectIsNull.Value)
                                Diagnostics.Diagnostics.Current.WriteError(sessionGuid, "TaxonomyService", "AddTerm", new string[] { "Upon adding new terms", term.PathOfTerm, termName, ex.Message });
                            else
                                Diagnostics.Diagnostics.Current.WriteError(sessionGuid, "TaxonomyService", "AddTerm", new string[] { "Upon adding new terms", termName, ex.Message });
                        }
                        finally
                        {
                            // Runs whether or not creation succeeded, so the next lookup reloads
                            // the term set XML, which can then include the new terms.
                            ResetTermSet();
                        }
                    }

                }
            }
            catch (Exception ex)
            {
                // Catches failures in client context setup, the first execute and id parsing;
                // spTerm stays null and false is returned.
                Diagnostics.Diagnostics.Current.WriteError(sessionGuid, "TaxonomyService", "AddTerm", new string[] { ex.Message });
            }
            return (spTerm != null);
        }


        /// <summary>
        /// True only when the term was loaded and the server reported it present; a term never
        /// loaded, whose ServerObjectIsNull has no value, counts as invalid.
        /// </summary>
        private bool IsTermValid(Microsoft.SharePoint.Client.Taxonomy.Term term)
        {
            if (term == null) return false;
            if (term.ServerObjectIsNull.HasValue && !term.ServerObjectIsNull.Value)
                return true;
            return false;
        }

        /// <summary>
        /// Loads the XML on first read. It can still return an empty string when the load fails,
        /// and each read of an empty value tries the load again.
        /// </summary>
        internal string EntireTermSetCache
        {
            get
            {
                if (String.IsNullOrEmpty(termSetCache)) LoadTermSetCache();
                return termSetCache;
            }
        }
        private void LoadTermSetCache()
        {
            try
            {
                // The context's shared cache, keyed by the term set Guid, is tried first; only a
                // miss or a blank entry triggers a service call.
                if (!context.TryGetTermSetCache(new Guid(termSetId), out termSetCache) || String.IsNullOrWhiteSpace(termSetCache))
                {
                    // The request parts are XML fragments passed as strings: the store and set ids
                    // wrapped in their elements, a fixed time stamp, version 0 and lcid 0.
                    var timeStamp = "<timeStamp>633992461437070000</timeStamp>";
                    var version = "<version>0</version>";
                    var currentTermStoreId = string.Format("<termStoreId>{0}</termStoreId>", termStoreId);
                    var currentTermSetId = string.Format("<termSetId>{0}</termSetId>", termSetId);
                    var serviceUrl = web.Url.TrimEnd('/');
                    int lcid = 0;
                    string newCacheKey = null;

                    using (var proxy = new Pelvera.SharePoint.Core.TaxonomyManagement.Taxonomywebservice(this.context))
                    {
                        proxy.Url = string.Format("{0}/_vti_bin/taxonomyclientservice.asmx", serviceUrl);
                        termSetCache = proxy.GetTermSets(currentTermStoreId, currentTermSetId, lcid, timeStamp, version, out newCacheKey);
                        // The fetched XML goes back into the shared cache, and the flag is cleared
                        // so a miss against this fresh copy is not retried after a reset.
                        context.UpdateTermSetCache(new Guid(termSetId), termSetCache);
                        refreshTaxonomyCache = false;

                    }



                }
            }
            catch (Exception ex)
            {
                // An error leaves termSetCache as it was, possibly empty, in which case
                // ReadTermFromTermSetByPath falls back to the label query.
                Diagnostics.Diagnostics.Current.WriteError(sessionGuid, "TaxonomyService", "Load", new string[] { web.Url, ex.Message });
            }
        }


        private enum TaxonomySearchType
        {
            SearchByLabel,
            SearchByAbsoluteTermPath
        }
        /// <summary>
        /// Drops the term set XML from this instance and from the context's shared cache, so the
        /// next load fetches it from the service. The log entry is queued to the thread pool and
        /// written only when the shared entry existed.
        /// </summary>
        private void ResetTermSet()
        {
            termSetCache = string.Empty;

            if (context.TryRemoveTermSetCache(new Guid(termSetId)))
            {
                System.Threading.ThreadPool.QueueUserWorkItem((o) =>
                {
                    Diagnostics.Diagnostics.Current.WriteLine(sessionGuid, "TaxonomyService", "ResetTermSet", termSetId);
                });
            }
        }

        /// <summary>
        /// Searches the term set XML for a term whose label equals the last part of terms and, when
        /// a path is given, whose stored path equals the part before it. It loads the XML when
        /// absent, and falls back to the label web service when no XML can be had.
        /// </summary>
        private bool ReadTermFromTermSetByPath(string terms, TaxonomySearchType searchType, out Term result)
        {
            var termName = terms.Trim();
            var path = string.Empty;
            var pathTerm = string.Empty;
            result = null;

            ///When the search type is looking for absolute path, we will never find it locally, but we will check the table regardless.
            refreshTaxonomyCache = true;
            if (terms.IndexOf("|") >= 0 || searchType == TaxonomySearchType.SearchByAbsoluteTermPath)
            {
                // For "Food|Fruit|Apple", termName becomes "Apple", path "Food|Fruit" and pathTerm
                // "Food;Fruit", the ';'-separated form matched against a40. A leading '|' is
                // stripped first, so "|Fruit|Apple" yields pathTerm "Fruit".
                var lastIndex = terms.LastIndexOf("|");
                if (lastIndex > -1)
                {
                    termName = terms.Substring(lastIndex + 1);
                    path = terms.Substring(0, lastIndex).Trim();

                    if (path.StartsWith("|")) path = path.Substring(1);
                    pathTerm = path.Replace("|", ";");
                }
            }

            // Loads the XML only when this instance holds none; an instance already holding XML
            // keeps using it until ResetTermSet clears it.
            if (string.IsNullOrEmpty(termSetCache)) LoadTermSetCache();

            if (!string.IsNullOrEmpty(termSetCache))
            {

                using (var stringReader = new System.IO.StringReader(termSetCache))
                {
                    var doc = new XPathDocument(stringReader);
                    var nav = doc.CreateNavigator();
                    // Selects every TL label element whose a32 attribute matches termName through
                    // the custom function registered on the XPathXsltContext under the fennodex
                    // prefix.
                    var myPath = string.Format("/Container/TermStore/T/LS/TL[fennodex:string-equals-invariant-ignorecase(@a32,\"{0}\")]", termName);

                    var nsMgr = new XPathXsltContext();
                    nsMgr.AddNamespace("fennodex", "urn:schemas-pelvera-com:xslt");
                    var expression = nav.Compile(myPath);
                    expression.SetContext(nsMgr);

                    var nodes = nav.Select(expression);
                    if (nodes.Count > 0)
                    {

                        while (nodes.MoveNext())
                        {
                            var nav2 = nodes.Current;
                            if (nav2 != null)
                            {
                                // Two steps up from a TL reach its T element (TL, LS, T), whose
                                // outer XML is then searched for a TM entry of this term set with
                                // the matching path.
                                if (nav2.MoveToParent())
                                {
                                    if (nav2.MoveToParent())
                                    {
                                        var term = nav2.OuterXml;
                                        result = GetTerm(term, @"//T/TMS/TM", termName, pathTerm, searchType, termSetId);
                                    }
                                }
                            }

                            // Several terms can share a label; the first candidate that passes the
                            // term set and path check wins.
                            if (result != null) break;
                        }
                    }
                    else
                        result = null;
                }
            }
            else
            {
                // No XML could be loaded, so the label query is used instead, and the flag is
                // cleared so the public GetTerm does not reset and retry.
                result = ReadWithTermSetByPath(termName, pathTerm, searchType, termSetId);
                refreshTaxonomyCache = false;
            }
            return (result != null);

        }


        /// <summary>
        /// Asks GetTermsByLabel on taxonomyclientservice.asmx for exact label matches, then filters
        /// the returned XML with the same term set and path check as the cached search, starting at
        /// /TermStore/T/TMS/TM.
        /// </summary>
        private Term ReadWithTermSetByPath(string termName, string termPath, TaxonomySearchType searchType, string termSetId)
        {
            using (var proxy = new Pelvera.SharePoint.Core.TaxonomyManagement.Taxonomywebservice(this.context))
            {
                var serviceUrl = web.Url.TrimEnd('/');
                proxy.Url = string.Format("{0}/_vti_bin/taxonomyclientservice.asmx", serviceUrl);
                var outerXml = proxy.GetTermsByLabel(termName, 0, Pelvera.SharePoint.Core.TaxonomyManagement.StringMatchOption.ExactMatch, 100, "", false);
                return GetTerm(outerXml, @"/TermStore/T/TMS/TM", termName, termPath, searchType, termSetId);
            }
        }

        /// <summary>
        /// Finds in outerXml the first TM element under selector that belongs to termSetId, and
        /// also has path termPath when a path search applies, then builds a Term from its T
        /// element. Returns null for empty XML or no match.
        /// </summary>
        private Term GetTerm(string outerXml, string selector, string termName, string termPath, TaxonomySearchType searchType,
            string termSetId)
        {
            Term result = null;

            if (!string.IsNullOrEmpty(outerXml))
            {
                ///When search by absolute path is requested or a term path was actually passed in,
                ///we can assume to search by absoute path.
                bool searchByXmlTermPath = !String.IsNullOrEmpty(termPath) || (searchType == TaxonomySearchType.SearchByAbsoluteTermPath);

                using (var stringReader = new System.IO.StringReader(outerXml))
                {
                    /// We need to find the term that belongs to the term set also.
                    /// XPath: TM a24 = TermSetId (AND TM a40 = term path)

                    var doc = new XPathDocument(stringReader);
                    var nav = doc.CreateNavigator();

                    // Without a path only the term set id is compared; with one, both must match.
                    string myPath = string.Format("{0}[fennodex:string-equals-invariant-ignorecase(@a24,\"{1}\")]", selector, termSetId);

                    if (searchByXmlTermPath)
                        myPath = string.Format("{0}[fennodex:string-equals-invariant-ignorecase(@a40,\"{1}\") and fennodex:string-equals-invariant-ignorecase(@a24,\"{2}\")]", selector, termPath, termSetId);

                    var nsMgr = new XPathXsltContext();
                    nsMgr.AddNamespace("fennodex", "urn:schemas-pelvera-com:xslt");
                    var expression = nav.Compile(myPath);
                    expression.SetContext(nsMgr);

                    // SelectSingleNode returns the first match in document order.
                    var node = nav.SelectSingleNode(expression);
                    if (node != null)
                    {
                        ///Cache Term Path from termsetcache.
                        var fullPathTermSet = node.GetAttribute("a40", "");
                        if (node != null)
                        {
                            // TM sits in TMS inside T, so two steps up reach the term's T element.
                            if (node.MoveToParent())
                            {
                                if (node.MoveToParent())
                                {
                                    ///This is the termid.
                                    var id = node.GetAttribute("a9", "");
                                    var termPathLabel = string.Empty;

                                    ///Compare the value of a32 from the TL node below the TM, to obtain the exact string apart from the termName, which may be transformed.
                                    var tlNode = GetTermPathTermLabel(node.OuterXml, "/T/LS/TL");
                                    // The label comes from the first TL under T, not from
                                    // termName. With a40 "Food;Fruit" and label "Apple" the path
                                    // becomes "Food|Fruit|Apple"; without a40 it is just "Apple".
                                    if (String.IsNullOrEmpty(fullPathTermSet))
                                    {
                                        termPathLabel = tlNode;
                                    }
                                    else
                                        termPathLabel = string.Format("{0}|{1}", fullPathTermSet.Replace(";", "|"), tlNode);

                                    result = new Term(tlNode, id, termPathLabel);

                                }
                            }
                        }
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Returns the a32 attribute of the first node matching selector in the given XML, or an
        /// empty string when no node matches.
        /// </summary>
        private string GetTermPathTermLabel(string term, string selector)
        {
            string result = string.Empty;
            using (var stringReader = new System.IO.StringReader(term))
            {

                var doc = new XPathDocument(stringReader);

                var nav = doc.CreateNavigator();
                var node = nav.SelectSingleNode(selector);
                if (node != null)
                {
                    result = node.GetAttribute("a32", "");
                }
            }
            return result;
        }

        /// <summary>
        /// Used only for enterprise keyword fields, and only when the keywords term set of the
        /// default keyword store is the configured term set. It queries that set through CSOM and
        /// returns the first term whose label matches the last part of termName. Errors are logged
        /// and give false.
        /// </summary>
        private bool ReadTermFromTermSetByService(string termName, out Term result)
        {
            result = null;

            if (isEnterpriseKeyword.HasValue && isEnterpriseKeyword.Value)
            {
                try
                {
                    using (var clientContext = context.CreateClientContext())
                    {
                        //1st, we try to get the term from the keywordstoreterm.
                        var ts = TaxonomySession.GetTaxonomySession(clientContext);
                        var keywordsTermSet = ts.GetDefaultKeywordsTermStore().KeywordsTermSet;

                        clientContext.Load(keywordsTermSet);
                        clientContext.ExecuteQueryWithIncrementalRetry(4, 80);

                        if (keywordsTermSet.Id.Equals(new Guid(termSetId)))
                        {
                            //Split out any paths to get the term only.
                            var terms = termName.Trim();
                            var lastIndex = terms.LastIndexOf("|");

                            // For "Fruit|Apple" the label searched is "Apple"; a name without '|'
                            // is used whole after trimming.
                            var termLabel = lastIndex > -1 ? terms.Substring(lastIndex + 1) : terms;

                            // TrimUnavailable asks the server to leave out terms marked
                            // unavailable.
                            TermCollection col = keywordsTermSet.GetTerms(new LabelMatchInformation(clientContext)
                            {
                                TermLabel = termLabel,
                                TrimUnavailable = true
                            });

                            clientContext.Load(col);
                            clientContext.ExecuteQueryWithIncrementalRetry(4, 80);

                            // The collection and its first term are both checked as present on the
                            // server before a Term is built from the term's name, id and
                            // PathOfTerm.
                            if (col.ServerObjectIsNull.HasValue && !col.ServerObjectIsNull.Value)
                            {
                                var ret = col.FirstOrDefault();

                                if (ret != null)
                                {
                                    if (ret.ServerObjectIsNull.HasValue && !ret.ServerObjectIsNull.Value)
                                    {
                                        result = new Term(ret.Name, ret.Id.ToString(), ret.PathOfTerm);
                                        return true;
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    Diagnostics.Diagnostics.Current.WriteError(sessionGuid, "TaxonomyService", "TryGetKeywordTerm", new string[] { ex.Message });
                }
            }
            return false;


        }

        /// <summary>
        /// Writes the same trace entry as ResetTermSet, synchronously and without clearing
        /// anything.
        /// </summary>
        private void DebugPrint()
        {
            Diagnostics.Diagnostics.Current.WriteLine(sessionGuid, "TaxonomyService", "ResetTermSet", termSetId);
        }
    }
}
