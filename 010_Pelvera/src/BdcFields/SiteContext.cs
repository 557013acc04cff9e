/*
 * Wraps one remote site reached through SOAP web service proxies and gives typed access to its
 * sub-sites, lists, columns, users, groups, audiences and file check-in and check-out. A context
 * built from a url authenticates through a new RemoteAuthenticator, reads server info into a
 * SourceDefinition, resolves the service url and calls OpenSession. A context built from an
 * XmlElement, as LoadSubWebs does for child sites, reuses its parent's credentials, definition and
 * authenticator and makes no remote call. Sub-sites and lists are fetched on first read and cached
 * until ReleaseCollections or Dispose. User and group lookups search DataTables that LoadUsers and
 * LoadGroups must fill first, and ResolveAudiences chains ResolveGroup, the dictionary from
 * LoadAudiences and columnMapper lookups.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Net;
using System.Web;
using System.Web.Services.Protocols;
using System.Xml;
using d;
using ListValueSplitter;
using Logging;
using MetadataImport;

namespace BdcFields
{
    public partial class SiteContext : IDisposable
    {
        /// <summary>
        /// credentials and webUrl are reused by every proxy this class builds, each url being
        /// webUrl plus a service suffix. metaInfo feeds GetAttributeValue, so it must be set before
        /// Title, Description, Language or Location are read; Connect sets it, while Initialize
        /// alone leaves it null.
        /// </summary>
        private ICredentials credentials; private SourceDefinition sourceDefinition; private string webUrl; private XmlElement metaInfo;

        /// <summary>
        /// A null cache means not yet fetched; the SubWebs and Lists getters fill them on first
        /// read, and ReleaseCollections or Dispose clears them so the next read fetches again.
        /// </summary>
        private List<SiteContext> subWebs; private List<LibraryInfo> lists;

        /// <summary>
        /// Shared by reference with every child context made in LoadSubWebs, and applied to every
        /// proxy through ApplyAuthToSoapClient.
        /// </summary>
        private RemoteAuthenticator authenticator = null;

        /// <summary>
        /// Initialize clears it and only the License setter assigns it here; LoadAudiences and the
        /// remote pass of ResolveAudiences run only when it is non-null and its dbn flag is true.
        /// </summary>
        private ColumnMapper columnMapper = null;

        /// <summary>
        /// Created through OpenSession, either at the end of Initialize or lazily by the Settings
        /// getter when still null.
        /// </summary>
        private AuthSession authSession = null;

        /// <summary>
        /// Created empty by InitUserTable and InitGroupTable with an int id as column 0, which the
        /// resolve methods read as rows[0][0]; LoadUsers and LoadGroups fill the rows.
        /// </summary>
        private DataTable userTable; private DataTable groupTable;

        /// <summary>
        /// Keyed by the lower-cased invariant audience name so lookups in ResolveAudiences ignore
        /// case; stays null until LoadAudiences runs with a qualifying columnMapper.
        /// </summary>
        private Dictionary<string, Pelvera.Dockit.Importing.DocKITListManagement12.SPGlobalAudience> audiences;

        /// <summary>
        /// hasLicense changes only in CheckLicense. preferRawNames starts true, so the audience
        /// pass in ResolveAudiences keeps the service id unless a caller sets it false.
        /// </summary>
        private bool hasLicense = false; private bool preferRawNames = true;

        /// <summary>
        /// Delegates to Initialize so that re-pointing an existing instance at a new url takes
        /// exactly the same path as construction.
        /// </summary>
        internal SiteContext(string url, ICredentials credentials)
            : base()
        {
            Initialize(url, credentials);
        }

        internal void Initialize(string url, ICredentials credentials)
        {
            // Delete web collection under this web site if previously fetched
            subWebs = null;

            // Delete list collection under this web site if previously fetched
            lists = null;

            // Release site settings object if previously fetched
            sourceDefinition = null;

            // Release metainfo reference
            metaInfo = null;

            // Cleared so a mapper set through License for an earlier url is not reused after
            // re-initialization.
            columnMapper = null;

            // Create a temporary Uri object for processing the input url
            System.Uri uri = null;

            // A url that cannot be parsed as an absolute Uri is used unchanged as the authority;
            // the exception is logged and not rethrown, so initialization continues.
            try
            {
                // Try to resolve url
                uri = new System.Uri(url);

                // Try to resolve host name
                webUrl = uri.GetLeftPart(UriPartial.Authority);
            }
            catch (Exception ex) // Failed to resolve 
            {
                // Host name not resolved
                webUrl = url;

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bmw(), ResourceStrings.с(), ex.Message);
            }

            // Initiate the web service proxy object
            authenticator = new RemoteAuthenticator(webUrl, credentials);

            // Retain Credentials value specified in the constructor
            this.credentials = credentials;

            // Contain error message while processing web service request
            string error = string.Empty;

            // A failed authentication is logged only when it returns error text, and it never
            // stops initialization; ParseServerInfo and ResolveServiceUrl run either way.
            if ((!authenticator.Authenticate(webUrl, out error)) && (!string.IsNullOrEmpty(error)))
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bmw(), ResourceStrings.ard(), error);
            }
            // Fills sourceDefinition through the out parameter; child contexts from LoadSubWebs
            // share this same instance.
            authenticator.ParseServerInfo(out sourceDefinition);

            // Assign the resolved web url
            webUrl = authenticator.ResolveServiceUrl(url);

            // Initialize users table
            InitUserTable();

            // Initialize groups table
            InitGroupTable();

            // Only contexts built from a url call OpenSession() here. Contexts built from an XmlElement
            // call it on the first read of Settings.
            OpenSession();
        }

        /// <summary>
        /// Builds a child context with no remote call and no OpenSession, so authSession stays null
        /// until Settings is read, and columnMapper stays null until License is set. webUrl comes
        /// from an attribute of the element, read after metaInfo is assigned because
        /// GetAttributeValue depends on it.
        /// </summary>
        internal SiteContext(XmlElement element, ICredentials credentials, SourceDefinition definition, RemoteAuthenticator authenticator)
        {
            // Delete web collection under this web if previously fetched
            subWebs = null;

            // Delete list collection under this web if previously fetched
            lists = null;

            // Retain site metadata
            metaInfo = element;

            // Assign web url from the site metadata
            webUrl = GetAttributeValue(ResourceStrings.ara());

            // Retain Credentials value
            this.credentials = credentials;

            // Retain SiteSettings instance
            sourceDefinition = definition;

            // Retain web service proxy instance
            this.authenticator = authenticator;

            // Initialize users table
            InitUserTable();

            // Initialize groups table
            InitGroupTable();
        }

        /// <summary>
        /// SiteUrl and BaseUrl both return webUrl, which after Initialize is the value from
        /// ResolveServiceUrl and in a child context is the element's url attribute.
        /// </summary>
        public string SiteUrl
        {
            get { return webUrl; }
        }

        public string BaseUrl
        {
            get { return this.webUrl; }
        }

        /// <summary>
        /// LoadSubWebs assigns an empty list before its remote call and rethrows on failure, so
        /// after one failed read later reads return that empty list without retrying until
        /// ReleaseCollections or Dispose.
        /// </summary>
        public ReadOnlyCollection<SiteContext> SubWebs
        {
            get
            {
                // Fetch from web service when it is not initialized
                if (subWebs == null)
                {
                    LoadSubWebs();
                }

                // The wrapper views the cached list itself; ReleaseCollections and Dispose call
                // Clear before dropping it, so wrappers handed out earlier become empty.
                return subWebs.AsReadOnly();
            }
        }

        /// <summary>
        /// LoadLists logs failures instead of throwing, so a failed fetch caches an empty or
        /// partial list, and it stays cached until ReleaseCollections or Dispose.
        /// </summary>
        public ReadOnlyCollection<LibraryInfo> Lists
        {
            get
            {
                // Fetch from web service when it is not initialized
                if (lists == null)
                {
                    LoadLists();
                }

                return lists.AsReadOnly();
            }
        }

        /// <summary>
        /// Returns null after Dispose.
        /// </summary>
        public SourceDefinition SiteInfo
        {
            get { return sourceDefinition; }
        }

        /// <summary>
        /// Defaults to true. Read only by ResolveAudiences, and only when VersionMajor equals 14.
        /// </summary>
        public bool PreferRawNames
        {
            get { return preferRawNames; }
            set { preferRawNames = value; }
        }

        /// <summary>
        /// These four read attributes of metaInfo and return an empty string, never null, when the
        /// attribute is absent.
        /// </summary>
        public string Title
        {
            get { return GetAttributeValue(ResourceStrings.asf()); }
        }

        public string Description
        {
            get { return GetAttributeValue(ResourceStrings.ash()); }
        }

        public string Language
        {
            get { return GetAttributeValue(ResourceStrings.bmv()); }
        }

        public string Location
        {
            get { return GetAttributeValue(ResourceStrings.bmu()); }
        }

        /// <summary>
        /// Credentials and ClientCredentials both return the credentials given at construction.
        /// </summary>
        public ICredentials Credentials
        {
            get { return credentials; }
        }

        internal ICredentials ClientCredentials
        {
            get { return credentials; }
        }

        internal RemoteAuthenticator Context
        {
            get { return authenticator; }
        }

        /// <summary>
        /// Opens the session on the first read when it is still null, which is how contexts from
        /// the XmlElement constructor get one.
        /// </summary>
        internal AuthSession Settings
        {
            get
            {
                if (authSession == null)
                    OpenSession();

                return authSession;
            }
        }

        /// <summary>
        /// Setting a mapper here is what enables LoadAudiences and the remote pass of
        /// ResolveAudiences.
        /// </summary>
        internal ColumnMapper License
        {
            get { return columnMapper; }
            set { columnMapper = value; }
        }

        /// <summary>
        /// Builds and authenticates a context, then fetches this site's own metadata through a
        /// separate Webs proxy so that Title and the other attribute properties can be read. A SOAP
        /// fault is logged and rethrown as an ApplicationException carrying only the fault detail
        /// text; any other exception propagates unchanged, and the partly built context is dropped.
        /// </summary>
        public static SiteContext Connect(string url, ICredentials credentials)
        {
            SiteContext site = null;

            // Initialize webs management
            Pelvera.Dockit.Importing.WebManagement.Webs webs = null;

            try
            {
                // Initialize Web instance
                site = new SiteContext(HttpUtility.UrlDecode(url), credentials);

                // Initialize the web reference
                webs = new Pelvera.Dockit.Importing.WebManagement.Webs();

                // Assign absolute url
                webs.Url = string.Concat(site.webUrl, ResourceStrings.bmi());

                // Assign windows credentials for SharePoint site authentication
                webs.Credentials = credentials;

                // Applied after Url and Credentials are set, the same order every proxy setup in
                // this class uses.
                site.Context.ApplyAuthToSoapClient(webs);

                // Refresh the site metadata
                site.metaInfo = (XmlElement)webs.GetWeb(ResourceStrings.bej());
            }
            catch (SoapException ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bmt(), ex.Detail.InnerText, ex.StackTrace);

                // The original stack trace is kept only in the log entry above.
                throw new ApplicationException(ex.Detail.InnerText);
            }
            catch (Exception)
            {
                // Bare throw keeps the original stack trace.
                throw;
            }
            finally
            {
                // Runs on success and failure, so the proxy is disposed whether or not Connect
                // returns a site.
                if (webs != null)
                {
                    webs.Dispose();
                }

                webs = null;
            }

            return site;
        }

        /// <summary>
        /// Requires metaInfo to be non-null; a missing attribute yields "" so callers need no null
        /// check.
        /// </summary>
        private string GetAttributeValue(string name)
        {
            if (!metaInfo.HasAttribute(name))
            {
                return "";
            }

            return metaInfo.Attributes[name].Value;
        }

        /// <summary>
        /// Each child element becomes a SiteContext sharing this context's credentials, definition
        /// and authenticator. A child whose construction fails is logged and skipped so the rest
        /// are still added; a failure of the service call itself is logged and rethrown.
        /// </summary>
        private void LoadSubWebs()
        {
            // Contain web collection under this web site
            XmlElement collection = null;

            // Initialize webs management
            Pelvera.Dockit.Importing.WebManagement.Webs webs = null;

            try
            {
                // Initialize web collection under this web site
                subWebs = new List<SiteContext>();

                // Initialize the web reference
                webs = new Pelvera.Dockit.Importing.WebManagement.Webs();

                // Assign absolute url
                webs.Url = string.Concat(webUrl, ResourceStrings.bmi());

                // Assign windows credentials for SharePoint site authentication
                webs.Credentials = credentials;

                // The shared authenticator is applied to each new proxy before its call.
                authenticator.ApplyAuthToSoapClient(webs);

                // Pull collection of webs under the current web
                collection = (XmlElement)webs.GetWebCollection();

                foreach (XmlElement item in collection)
                {
                    try
                    {
                        // Add SharePoint web information
                        subWebs.Add(new SiteContext(item, credentials, sourceDefinition, authenticator));
                    }
                    catch (Exception ex)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bmr(), ResourceStrings.bms(), ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                // Rethrown after logging, unlike LoadLists, which swallows failures.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bmr(), ex.Message);

                throw;
            }
            finally
            {
                if (webs != null)
                {
                    webs.Dispose();
                    webs = null;
                }

                collection = null;
            }
        }

        /// <summary>
        /// Each list element's name attribute is handed to a LibraryInfo tied to this context.
        /// There is no per-item guard here, so an exception from one LibraryInfo constructor ends
        /// the loop; it is logged, not thrown, and the lists added so far stay cached.
        /// </summary>
        private void LoadLists()
        {
            // Contain list collection under this web site
            XmlElement collection = null;

            // Initialize list management
            Pelvera.Dockit.Importing.ListManagement.Lists listService = null;

            try
            {
                // Initialize list collection under this web site
                lists = new List<LibraryInfo>();

                // Initialize the web reference
                listService = new Pelvera.Dockit.Importing.ListManagement.Lists();

                // Assign absolute url
                listService.Url = string.Concat(webUrl, ResourceStrings.arm());

                // Assign windows credentials for SharePoint site authentication
                listService.Credentials = credentials;

                authenticator.ApplyAuthToSoapClient(listService);

                // Pull collection of lists under the current web
                collection = (XmlElement)listService.GetListCollection();

                foreach (XmlElement item in collection)
                {
                    // Add SharePoint list information
                    lists.Add(new LibraryInfo(this, item.GetAttribute(ResourceStrings.avu())));
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bmq(), ex.Message);
            }
            finally
            {
                if (listService != null)
                {
                    listService.Dispose();
                    listService = null;
                }

                collection = null;
            }
        }

        /// <summary>
        /// OpenList and OpenFolder only construct wrappers tied to this context; no lookup or
        /// remote call happens here.
        /// </summary>
        public SharePointItem OpenList(string url)
        {
            return new SharePointItem(this, url);
        }

        public RemoteDocument OpenFolder(string url)
        {
            return new RemoteDocument(this, url);
        }

        /// <summary>
        /// Returns null when nothing matches, when Lists came back empty, or when url is null.
        /// Libraries whose RootFolder is null are logged and skipped. Reading Lists fetches them on
        /// first use.
        /// </summary>
        public LibraryInfo FindList(string url)
        {
            // Reading Lists may trigger LoadLists on first use.
            ReadOnlyCollection<LibraryInfo> libraries = Lists;

            try
            {
                foreach (LibraryInfo library in libraries)
                {
                    try
                    {
                        // Compare the provided url with the actual list url
                        if (library.RootFolder != null)
                        {
                            // Matches when url equals the root folder's DisplayUrl ignoring case,
                            // or begins with DisplayUrl followed by the Ρ() separator, compared
                            // ignoring case under the current culture because the culture argument
                            // is null. Requiring the separator stops a url that merely shares
                            // leading text with a library's url from matching it; the first
                            // matching library in Lists order wins.
                            if ((string.Compare(url, library.RootFolder.DisplayUrl, true) == 0) || (url.StartsWith(string.Concat(library.RootFolder.DisplayUrl, ResourceStrings.Ρ()), true, null)))
                            {
                                return library;
                            }
                        }
                        else
                        {
                            // A library without a root folder cannot be compared, so it is logged
                            // and the loop moves on.
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bfz(), ResourceStrings.bmn());
                        }
                    }
                    catch (Exception ex)
                    {
                        // An exception from one library, including the NullReferenceException a
                        // null url raises in StartsWith, is logged and the search continues.
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bmo(), ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bmp(), url, ex.Message);
            }

            return null;
        }

        /// <summary>
        /// Returns one entry for each of the thirteen required column names. Remote columns are
        /// matched to required names ignoring case under the invariant culture and stored under the
        /// remote spelling with the remote type; any required name then absent as an exact key gets
        /// its default type. Per-element failures are logged and skipped; a failure of the call
        /// itself is logged and rethrown, so no partial dictionary is returned.
        /// </summary>
        public Dictionary<string, string> GetColumns()
        {
            // Contain column names and their types
            Dictionary<string, string> columns = new Dictionary<string, string>();

            // Disposed in this function on exit
            Pelvera.Dockit.Importing.WebManagement.Webs webs = null;

            // Contain the column metadata
            XmlElement columnsElement = null;

            string columnName = "";
            string columnType = "";

            // requiredColumns and defaultTypes are parallel arrays of thirteen entries:
            // defaultTypes[i] is the fallback type for requiredColumns[i], so adding, removing or
            // reordering one array requires the same change in the other.
            string[] requiredColumns = { ResourceStrings.asf(), ResourceStrings.bdz(), ResourceStrings.bef(), ResourceStrings.beg(), ResourceStrings.aux(), ResourceStrings.beh(), ResourceStrings.bed(), ResourceStrings.bee(), ResourceStrings.bdu(), ResourceStrings.bdv(), ResourceStrings.bdw(), ResourceStrings.bdx(), ResourceStrings.bdy() };
            string[] defaultTypes = { ResourceStrings.asf(), ResourceStrings.bdz(), ResourceStrings.bea(), ResourceStrings.beb(), ResourceStrings.aux(), ResourceStrings.bec(), ResourceStrings.bed(), ResourceStrings.bee(), ResourceStrings.bme(), ResourceStrings.bmf(), ResourceStrings.bmg(), ResourceStrings.bmh(), ResourceStrings.aqk() };

            int index = 0;

            try
            {
                webs = new Pelvera.Dockit.Importing.WebManagement.Webs();

                // Assign absolute url
                webs.Url = string.Concat(webUrl, ResourceStrings.bmi());

                // Assign windows credentials for SharePoint site authentication
                webs.Credentials = credentials;

                authenticator.ApplyAuthToSoapClient(webs);

                // Pull collection of field metadata, under the current web
                columnsElement = (XmlElement)webs.GetColumns();

                // Each element gives a name attribute, the same avu() attribute LoadLists reads,
                // and a type attribute, bmj().
                foreach (XmlElement item in columnsElement)
                {
                    columnName = "";
                    columnType = "";

                    try
                    {
                        // Fetch field name
                        columnName = item.GetAttribute(ResourceStrings.avu());

                        // Fetch field type
                        columnType = item.GetAttribute(ResourceStrings.bmj());

                        // ContainsKey keeps a second remote column with an already stored name
                        // from making Add throw.
                        foreach (string required in requiredColumns)
                        {
                            // Contain only the required fields
                            if ((string.Compare(columnName, required, true, System.Globalization.CultureInfo.InvariantCulture) == 0) && (!columns.ContainsKey(columnName)))
                            {
                                columns.Add(columnName, columnType);

                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bmk(), ResourceStrings.bml(), columnName, columnType);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // A malformed element is logged and skipped; the remaining columns are
                        // still read.
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bmk(), ResourceStrings.bmm(), ex.Message);
                    }
                }

                // Provide default types for the missing fields
                for (index = 0; index < requiredColumns.Length; index++)
                {
                    if (!columns.ContainsKey(requiredColumns[index]))
                    {
                        columns.Add(requiredColumns[index], defaultTypes[index]);

                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bmk(), ResourceStrings.dgc(), requiredColumns[index], defaultTypes[index]);
                    }
                }
            }
            catch (Exception ex)
            {
                // Only a failure outside the per-element guard reaches here, and it is rethrown
                // after logging.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bmk(), ex.Message);

                // Throw the same exception caught
                throw;
            }
            finally
            {
                // Release Webs instance
                if (webs != null)
                {
                    webs.Dispose();
                    webs = null;
                }

                requiredColumns = null;
                defaultTypes = null;

                columnsElement = null;
            }

            return columns;
        }

        /// <summary>
        /// Creates the table only if it does not exist, so calling again keeps its rows. Columns
        /// are an int id, three strings and a bool, and LoadUsers adds values in this same order.
        /// </summary>
        private void InitUserTable()
        {
            try
            {
                if (userTable == null)
                {
                    userTable = new DataTable();
                    userTable.Columns.Add(new DataColumn(ResourceStrings.ђ(), typeof(int)));
                    userTable.Columns.Add(new DataColumn(ResourceStrings.avu(), typeof(string)));
                    userTable.Columns.Add(new DataColumn(ResourceStrings.blv(), typeof(string)));
                    userTable.Columns.Add(new DataColumn(ResourceStrings.blw(), typeof(string)));
                    userTable.Columns.Add(new DataColumn(ResourceStrings.bmc(), typeof(bool)));
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bmd(), ex.Message);
            }
        }

        /// <summary>
        /// Two columns: int id and name, filled by LoadGroups in that order.
        /// </summary>
        private void InitGroupTable()
        {
            try
            {
                if (groupTable == null)
                {
                    groupTable = new DataTable();
                    groupTable.Columns.Add(new DataColumn(ResourceStrings.ђ(), typeof(int)));
                    groupTable.Columns.Add(new DataColumn(ResourceStrings.avu(), typeof(string)));
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bmb(), ex.Message);
            }
        }

        /// <summary>
        /// Clears the rows before fetching, so the table reflects only the latest fetch, and a
        /// fetch that fails after the clear leaves it empty. Nothing happens when userTable is
        /// null. Errors are logged, not thrown, so callers get no signal except an empty table.
        /// </summary>
        public void LoadUsers()
        {
            // Disposed in this function on exit
            Pelvera.Dockit.Importing.UserGroupManagement.UserGroup userGroup = null;
            XmlNode response = null;

            // Contain the users element
            XmlElement usersElement = null;

            // Contain error message while processing web service request
            string error = string.Empty;

            try
            {
                // userTable is null only if InitUserTable failed.
                if (userTable != null)
                {
                    // Cleared first so a repeated call does not duplicate rows.
                    userTable.Rows.Clear();

                    userGroup = new Pelvera.Dockit.Importing.UserGroupManagement.UserGroup();

                    // Assign absolute url
                    userGroup.Url = string.Concat(SiteUrl, ResourceStrings.ё());

                    // Assign windows credentials for SharePoint site authentication
                    userGroup.Credentials = ClientCredentials;

                    // The shared authenticator is applied through Context, which returns the same
                    // object.
                    Context.ApplyAuthToSoapClient(userGroup);

                    // Pull the collection of users under the current site
                    response = userGroup.GetUserCollectionFromSite();

                    if ((response != null) && (response.HasChildNodes))
                    {
                        // The XmlNode indexer returns the first child element with this name, or
                        // null, which the next check handles.
                        usersElement = response[ResourceStrings.blu()];

                        if (usersElement != null)
                        {
                            foreach (XmlNode item in usersElement)
                            {
                                try
                                {
                                    // Attribute strings are converted to the column types as the
                                    // row is added, the fifth value coming from the blx()
                                    // attribute into the bool column. A missing attribute or an
                                    // unconvertible value throws, and only that row is logged and
                                    // skipped.
                                    userTable.Rows.Add(item.Attributes[ResourceStrings.ђ()].Value, item.Attributes[ResourceStrings.avu()].Value, item.Attributes[ResourceStrings.blv()].Value, item.Attributes[ResourceStrings.blw()].Value, item.Attributes[ResourceStrings.blx()].Value);
                                }
                                catch (Exception ex)
                                {
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.bly(), ex.Message);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the message is logged; the exception is not rethrown.
                error = string.Concat(ResourceStrings.blz(), SiteUrl, ResourceStrings.ς());

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.bly(), error, ex.Message);
            }
            finally
            {
                // Release user management instance
                if (userGroup != null)
                {
                    userGroup.Dispose();
                    userGroup = null;
                }
            }
        }

        /// <summary>
        /// Mirrors LoadUsers for groups: clears the rows, fetches, and adds id and name for each
        /// child of the blq() element, logging and skipping bad rows and logging an overall failure
        /// without throwing.
        /// </summary>
        public void LoadGroups()
        {
            // Disposed in this function on exit
            Pelvera.Dockit.Importing.UserGroupManagement.UserGroup userGroup = null;
            XmlNode response = null;

            // Contain the groups element
            XmlElement groupsElement = null;

            // Contain error message while processing web service request
            string error = string.Empty;

            try
            {
                if (groupTable != null)
                {
                    // Cleared first so a repeated call does not duplicate rows.
                    groupTable.Rows.Clear();

                    userGroup = new Pelvera.Dockit.Importing.UserGroupManagement.UserGroup();

                    // Assign absolute url
                    userGroup.Url = string.Concat(SiteUrl, ResourceStrings.ё());

                    // Assign windows credentials for SharePoint site authentication
                    userGroup.Credentials = ClientCredentials;

                    Context.ApplyAuthToSoapClient(userGroup);

                    // Pull the collection of groups under the current site
                    response = userGroup.GetGroupCollectionFromSite();

                    if ((response != null) && (response.HasChildNodes))
                    {
                        groupsElement = response[ResourceStrings.blq()];

                        if (groupsElement != null)
                        {
                            foreach (XmlNode item in groupsElement)
                            {
                                try
                                {
                                    // The id string is converted to the int column as the row is
                                    // added; a bad value or missing attribute skips only that row.
                                    groupTable.Rows.Add(item.Attributes[ResourceStrings.ђ()].Value, item.Attributes[ResourceStrings.avu()].Value);
                                }
                                catch (Exception ex)
                                {
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.bls(), ex.Message);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                error = string.Concat(ResourceStrings.blt(), SiteUrl, ResourceStrings.ς());

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.bls(), error, ex.Message);
            }
            finally
            {
                // Release user management instance
                if (userGroup != null)
                {
                    userGroup.Dispose();
                    userGroup = null;
                }
            }
        }

        /// <summary>
        /// Returns an error message, empty when one user is found, and sets userId to that row's id
        /// or to Щ(). Needs LoadUsers first, or every name falls through to the people service. An
        /// empty or null name returns blp() without any lookup.
        /// </summary>
        public string ResolveUser(string name, out string userId)
        {
            // Contain error message while resolving the user
            string error = string.Empty;
            // Contain the collection of matching user information
            DataRow[] rows = null;

            userId = ResourceStrings.Щ();

            // Report an error when the user name is empty
            if (!string.IsNullOrEmpty(name))
            {
                try
                {
                    // Search in the metadata gathered
                    rows = userTable.Select(string.Concat(ResourceStrings.blf(), CsvFormatter.Quotes(string.Concat(ResourceStrings.blg(), ListValueSplitter.SqlText.EscapeWildcardUnquoted(name))), ResourceStrings.blh(), CsvFormatter.Quotes(name), ResourceStrings.bli(), CsvFormatter.Quotes(name)));

                    if (rows != null)
                    {
                        // If resolved, then fetch the ID (primary key)
                        if (rows.Length == 1)
                        {
                            userId = rows[0][0].ToString();
                        }
                        else
                        {
                            // Otherwise single filters are tried in turn, login-style first and
                            // then blj(), blk() and blc(), each only when the previous one found
                            // no rows. Example: the login-style filter returns two rows, so the
                            // cascade stops there, userId becomes bll(), and the finally block
                            // turns that into Щ() with the ambiguity message.
                            rows = null;

                            // Search by login name
                            rows = this.userTable.Select(string.Concat(ResourceStrings.blf(), CsvFormatter.Quotes(string.Concat(ResourceStrings.blg(), ListValueSplitter.SqlText.EscapeWildcardUnquoted(name)))));

                            if ((rows != null) && (rows.Length <= 0))
                            {
                                rows = null;

                                rows = this.userTable.Select(string.Concat(ResourceStrings.blj(), CsvFormatter.Quotes(name)));

                                if ((rows != null) && (rows.Length <= 0))
                                {
                                    rows = null;

                                    rows = this.userTable.Select(string.Concat(ResourceStrings.blk(), CsvFormatter.Quotes(name)));

                                    if ((rows != null) && (rows.Length <= 0))
                                    {
                                        rows = null;

                                        rows = this.userTable.Select(string.Concat(ResourceStrings.blc(), CsvFormatter.Quotes(name)));
                                    }
                                }
                            }

                            if (rows != null)
                            {
                                // If resolved within current site, then fetch the ID (primary key)
                                if (rows.Length == 1)
                                {
                                    userId = rows[0][0].ToString();
                                }
                                else if (rows.Length > 1)
                                {
                                    // bll() marks more than one match, which also keeps the people
                                    // service from being called below.
                                    userId = ResourceStrings.bll();
                                }
                            }
                        }
                    }

                    // Resolve through the people service
                    if (userId == ResourceStrings.Щ())
                    {
                        // Reached only when the local table produced no match at all; the people
                        // service result replaces userId and is checked in the finally block like
                        // a local result.
                        userId = ResolveUserId(name);
                    }
                }
                catch (Exception ex)
                {
                    // Prepare error report
                    error = string.Concat(ResourceStrings.blm(), name, ResourceStrings.ς());

                    // A failed Select or service call is logged; the finally block still builds
                    // the not-found message when userId stays Щ().
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bln(), error, ex.Message);
                }
                finally
                {
                    // User information not resolved
                    if (userId == ResourceStrings.Щ())
                    {
                        error = string.Concat(ResourceStrings.blm(), name, ResourceStrings.ς());
                    }

                    // More than one user matched
                    else if (userId == ResourceStrings.bll())
                    {
                        // Ambiguity is reported as an error and the id is reset, so callers never
                        // receive the marker.
                        userId = ResourceStrings.Щ();

                        error = string.Concat(ResourceStrings.blo(), name, ResourceStrings.atn());
                    }

                    rows = null;
                }
            }
            else
            {
                error = ResourceStrings.blp();
            }

            return error;
        }

        /// <summary>
        /// Returns an error message, empty when found, and takes the id of the first row the filter
        /// matches, with no ambiguity check, unlike ResolveUser. Needs LoadGroups first, otherwise
        /// every name is reported not found. Exceptions are logged and also end in the not-found
        /// message.
        /// </summary>
        public string ResolveGroup(string name, out string groupId)
        {
            // Contain error message while resolving the group
            string error = string.Empty;
            // Contain the collection of matching group information
            DataRow[] rows = null;

            groupId = ResourceStrings.Щ();

            try
            {
                // Search in the groups gathered
                rows = this.groupTable.Select(string.Concat(ResourceStrings.blc(), CsvFormatter.Quotes(name)));

                if ((rows != null) && (rows.Length > 0))
                {
                    // Fetch the ID (primary key)
                    groupId = rows[0][0].ToString();
                }
            }
            catch (Exception ex)
            {
                // Prepare error report
                error = string.Concat(ResourceStrings.bld(), name, ResourceStrings.ς());

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.ble(), error, ex.Message);
            }
            finally
            {
                if (groupId == ResourceStrings.Щ())
                {
                    error = string.Concat(ResourceStrings.bld(), name, ResourceStrings.ς());
                }

                rows = null;
            }

            return error;
        }

        /// <summary>
        /// Null until LoadAudiences has run with a qualifying mapper.
        /// </summary>
        public Dictionary<string, Pelvera.Dockit.Importing.DocKITListManagement12.SPGlobalAudience> Audiences
        {
            get { return audiences; }
        }

        /// <summary>
        /// Replaces the dictionary on each qualifying call. Two audience names equal after
        /// ToLowerInvariant make Add throw; the exception is logged and the dictionary keeps only
        /// the entries added before it.
        /// </summary>
        internal void LoadAudiences()
        {
            if ((columnMapper != null) && (columnMapper.dbn == true))
            {
                audiences = new Dictionary<string, Pelvera.Dockit.Importing.DocKITListManagement12.SPGlobalAudience>();

                // Contain error message while loading the audiences
                string error;

                try
                {
                    foreach (Pelvera.Dockit.Importing.DocKITListManagement12.SPGlobalAudience item in columnMapper.LoadGlobalAudience())
                    {
                        audiences.Add(item.AudienceName.ToLowerInvariant(), item);
                    }
                }
                catch (Exception ex)
                {
                    error = string.Concat(ResourceStrings.blb(), SiteUrl, ResourceStrings.ς());

                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bgn(), error, ex.Message);
                }
            }
        }

        /// <summary>
        /// Splits audienceNames into candidates and resolves them in three passes: SharePoint
        /// groups, then global audiences, then remote users and groups through columnMapper. Each
        /// pass walks an array copy because resolved candidates are removed from the list.
        /// resolvedAudiences becomes audienceIds + bkz() + remoteIds + bkz() + groupIds, always
        /// with both separators; the return value is the still-unresolved names joined with bla().
        /// </summary>
        internal string ResolveAudiences(string audienceNames, out string resolvedAudiences)
        {
            // Contain the combined resolved audiences
            string result = string.Empty;

            // Contain SharePoint groups
            string groupIds = string.Empty;

            // Contain users and groups resolved by the remote service
            string remoteIds = string.Empty;

            // Contain global audiences
            string audienceIds = string.Empty;

            // Candidate audiences and the audiences that cannot be resolved
            List<string> candidates = new List<string>(); List<string> unresolved = new List<string>();

            try
            {
                // Text that starts and ends with the arw() marker is decoded by
                // FieldNameEncoder.disuv; anything else is split on ';'. A null audienceNames
                // throws here and is logged, leaving no candidates, so the result is just the two
                // separators and the return value is empty.
                if (audienceNames.StartsWith(ResourceStrings.arw()) && (audienceNames.EndsWith(ResourceStrings.arw())))
                {
                    candidates.AddRange(FieldNameEncoder.disuv(audienceNames));
                }
                else
                {
                    candidates.AddRange(audienceNames.Split(';'));
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bks(), ResourceStrings.bkt(), ex.Message);
            }

            // Contain candidate audiences before cleanup
            string[] snapshot = null;

            // Resolve SharePoint groups first
            try
            {
                snapshot = candidates.ToArray();

                foreach (string candidate in snapshot)
                {
                    string groupId = ResourceStrings.Щ();

                    // Blank candidates are skipped in every pass and never reported as unresolved.
                    if (candidate.Trim() != string.Empty)
                    {
                        this.ResolveGroup(candidate.Trim(), out groupId);

                        if (groupId != ResourceStrings.Щ())
                        {
                            candidates.Remove(candidate);

                            // The group pass stores the trimmed name, not the id, and appends
                            // ayv() after each entry: groups "A" and "B" give "A" + ayv() + "B" +
                            // ayv().
                            groupIds = string.Concat(groupIds, candidate.Trim(), ResourceStrings.ayv());
                        }
                        else
                        {
                            // Unresolved entries keep the original untrimmed text, which the later
                            // passes compare against.
                            unresolved.Add(candidate);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bks(), ResourceStrings.bku(), ex.Message);
            }
            finally
            {
                snapshot = null;
            }

            // Resolve global audiences
            try
            {
                // This pass is skipped entirely while audiences is null, so its candidates stay in
                // unresolved from the group pass.
                if (this.audiences != null)
                {
                    snapshot = candidates.ToArray();

                    foreach (string candidate in snapshot)
                    {
                        string audienceId = ResourceStrings.Щ();

                        if (candidate.Trim() != string.Empty)
                        {
                            // Lower-cased and trimmed to match how LoadAudiences builds the keys.
                            string key = candidate.ToLowerInvariant().Trim();

                            if (this.audiences.ContainsKey(key))
                            {
                                audienceId = audiences[key].AudienceID;
                            }

                            if (audienceId != ResourceStrings.Щ())
                            {
                                if (unresolved.Contains(candidate))
                                {
                                    unresolved.Remove(candidate);
                                }

                                candidates.Remove(candidate);

                                if (string.IsNullOrEmpty(audienceIds))
                                {
                                    audienceIds = audienceId.Trim();
                                }
                                else
                                {
                                    // Audience ids are joined with ayv() only between entries,
                                    // unlike the trailing separator in the group pass.
                                    audienceIds = string.Concat(audienceIds, ResourceStrings.ayv(), audienceId.Trim());
                                }
                            }
                            else if (!unresolved.Contains(candidate))
                            {
                                unresolved.Add(candidate);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bks(), ResourceStrings.bkv(), ex.Message);
            }
            finally
            {
                snapshot = null;
            }

            try
            {
                // Resolve remaining users and groups at last
                if ((this.columnMapper != null) && (this.columnMapper.dbn == true))
                {
                    // Runs only with a mapper whose dbn flag is true; otherwise remaining
                    // candidates stay in unresolved.
                    snapshot = candidates.ToArray();

                    foreach (string candidate in snapshot)
                    {
                        string remoteId = ResourceStrings.Щ();

                        if (candidate.Trim() != string.Empty)
                        {
                            // A null or empty result from GetADsPath leaves the candidate
                            // unresolved.
                            remoteId = columnMapper.GetADsPath(candidate.Trim());

                            if (!string.IsNullOrEmpty(remoteId))
                            {
                                // Remove the prefix
                                if (remoteId.StartsWith(ResourceStrings.bkw(), System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // Once the bkw() prefix is found, ignoring case, the first
                                    // seven characters are removed.
                                    remoteId = remoteId.Substring(7);
                                }

                                try
                                {
                                    // When VersionMajor equals 14 and raw names are not preferred, the
                                    // candidate's own trimmed text is stored instead of the id the
                                    // service returned. If sourceDefinition is null, as after
                                    // Dispose, the exception is logged below and the service id is
                                    // kept.
                                    if (sourceDefinition.VersionMajor == 14)
                                    {
                                        // Keep the name as given when raw names are not preferred
                                        if (!this.preferRawNames)
                                        {
                                            remoteId = candidate.Trim();
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bks(), ResourceStrings.bkx(), ex.Message);
                                }

                                if (unresolved.Contains(candidate))
                                {
                                    unresolved.Remove(candidate);
                                }

                                candidates.Remove(candidate);

                                if (string.IsNullOrEmpty(remoteIds))
                                {
                                    remoteIds = remoteId.Trim();
                                }
                                else
                                {
                                    // Remote ids are joined with ϋ(), a different separator from
                                    // the one used for audience ids.
                                    remoteIds = string.Concat(remoteIds, ResourceStrings.ϋ(), remoteId.Trim());
                                }
                            }
                            else if (!unresolved.Contains(candidate))
                            {
                                unresolved.Add(candidate);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bks(), ResourceStrings.bky(), ex.Message);
            }
            finally
            {
                snapshot = null;
            }

            // Return value
            result = string.Empty;

            // Global audiences
            if (!string.IsNullOrEmpty(audienceIds))
            {
                result += audienceIds;
            }

            // Added even when a section is empty, so callers can split the result into exactly
            // three sections.
            result += ResourceStrings.bkz();

            // Users and groups resolved by the remote service
            if (!string.IsNullOrEmpty(remoteIds))
            {
                result += remoteIds;
            }

            result += ResourceStrings.bkz();

            // SharePoint groups
            if (!string.IsNullOrEmpty(groupIds))
            {
                result += groupIds;
            }

            resolvedAudiences = result;

            return string.Join(ResourceStrings.bla(), unresolved.ToArray());
        }

        /// <summary>
        /// Checks out the file at webUrl + Ρ() + fileUrl, so fileUrl is relative to this site.
        /// Returns true on success; there is no catch, so any failure propagates as an exception
        /// and false is never returned.
        /// </summary>
        internal bool CheckOut(string fileUrl)
        {
            // Disposed in this function on exit
            Pelvera.Dockit.Importing.ListManagement.Lists listService = null;

            try
            {
                listService = new Pelvera.Dockit.Importing.ListManagement.Lists();

                // Assign absolute url
                listService.Url = string.Concat(webUrl, ResourceStrings.ғ());

                // Assign windows credentials for SharePoint site authentication
                listService.Credentials = credentials;

                authenticator.ApplyAuthToSoapClient(listService);

                // Perform checkout
                listService.CheckOutFile(string.Concat(webUrl, ResourceStrings.Ρ(), fileUrl), ResourceStrings.bkr(), "");

                // Release document library management
                listService.Dispose();
                // Nulling after the explicit Dispose makes the finally block skip a second
                // Dispose; the finally still disposes when the call throws.
                listService = null;

                return true;
            }
            finally
            {
                if (listService != null)
                    listService.Dispose();

                listService = null;
            }
        }

        /// <summary>
        /// Same pattern as CheckOut: returns true or propagates the exception, with the file url
        /// built as webUrl + Ρ() + fileUrl.
        /// </summary>
        internal bool UndoCheckOut(string fileUrl)
        {
            // Disposed in this function on exit
            Pelvera.Dockit.Importing.ListManagement.Lists listService = null;

            try
            {
                listService = new Pelvera.Dockit.Importing.ListManagement.Lists();

                // Assign absolute url
                listService.Url = string.Concat(webUrl, ResourceStrings.ғ());

                // Assign windows credentials for SharePoint site authentication
                listService.Credentials = credentials;

                authenticator.ApplyAuthToSoapClient(listService);

                // Undo the checkout
                listService.UndoCheckOut(string.Concat(webUrl, ResourceStrings.Ρ(), fileUrl));

                // Release document library management
                listService.Dispose();
                listService = null;

                return true;
            }
            finally
            {
                if (listService != null)
                    listService.Dispose();

                listService = null;
            }
        }

        /// <summary>
        /// Same pattern as CheckOut; checkInType is cast to its integer value and formatted into
        /// the bkq() format string, so an enum member of value 1 fills the placeholder with "1".
        /// </summary>
        internal bool CheckIn(string fileUrl, string comment, Pelvera.Dockit.Importing.Remoting.CheckInType checkInType)
        {
            // Disposed in this function on exit
            Pelvera.Dockit.Importing.ListManagement.Lists listService = null;

            try
            {
                listService = new Pelvera.Dockit.Importing.ListManagement.Lists();

                // Assign absolute url
                listService.Url = string.Concat(webUrl, ResourceStrings.ғ());

                // Assign windows credentials for SharePoint site authentication
                listService.Credentials = credentials;

                authenticator.ApplyAuthToSoapClient(listService);

                // Perform check in
                listService.CheckInFile(string.Concat(webUrl, ResourceStrings.Ρ(), fileUrl), comment, string.Format(ResourceStrings.bkq(), (int)checkInType));

                // Release document library management
                listService.Dispose();
                listService = null;

                return true;
            }
            finally
            {
                if (listService != null)
                    listService.Dispose();

                listService = null;
            }
        }

        /// <summary>
        /// Asks the people service to resolve the name as any principal type and returns the id as
        /// a string: the single resolved UserInfoID, "-1" when nothing resolved or the call failed,
        /// and "-2" when the result is ambiguous.
        /// </summary>
        internal string ResolveUserId(string name)
        {
            // Disposed in this function on exit
            Pelvera.Dockit.Importing.PeopleManagement.People people = null;

            // User identifier
            int userId = -1;

            try
            {
                // Initialize and configure web service instance
                people = new Pelvera.Dockit.Importing.PeopleManagement.People();

                // Assign absolute url
                people.Url = string.Concat(webUrl, ResourceStrings.bkm());

                // Assign windows credentials for SharePoint site authentication
                people.Credentials = credentials;

                authenticator.ApplyAuthToSoapClient(people);

                Pelvera.Dockit.Importing.PeopleManagement.PrincipalInfo[] principals = people.ResolvePrincipals(new string[] { name }, Pelvera.Dockit.Importing.PeopleManagement.SPPrincipalType.All, true);

                if (principals != null)
                {
                    foreach (Pelvera.Dockit.Importing.PeopleManagement.PrincipalInfo item in principals)
                    {
                        if (item.IsResolved)
                        {
                            // The first resolved principal sets the id; a second one makes the
                            // result ambiguous and stops the loop.
                            if (userId == -1)
                            {
                                userId = item.UserInfoID;
                            }
                            else
                            {
                                userId = -2;

                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bkn(), ResourceStrings.bko());

                                break;
                            }
                        }
                        else if (item.MoreMatches != null)
                        {
                            // An unresolved principal with more than one alternative match marks
                            // ambiguity without stopping, while one with a single alternative
                            // leaves the id unchanged.
                            if (item.MoreMatches.LongLength > 1)
                            {
                                userId = -2;

                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bkn(), ResourceStrings.bkp());
                            }
                        }
                    }
                }

                principals = null;
            }
            catch (SoapException ex)
            {
                // Failed to resolve the user
                userId = -1;

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bkn(), ex.Detail.InnerText);
            }
            catch (Exception ex)
            {
                // Failed to resolve the user
                userId = -1;

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bkn(), ex.Message);
            }
            finally
            {
                // Release people management instance
                if (people != null)
                {
                    people.Dispose();
                    people = null;
                }
            }

            // A numeric id or a marker, as a string, which ResolveUser uses in place of its own.
            return userId.ToString();
        }

        /// <summary>
        /// False until CheckLicense succeeds.
        /// </summary>
        public bool HasLicense
        {
            get { return hasLicense; }
        }

        /// <summary>
        /// Builds a temporary ColumnMapper for SiteUrl and sets hasLicense to its dbn or dbo flag.
        /// The mapper is disposed afterwards and not stored, so License is unchanged. An
        /// ApplicationException clears the flag and is rethrown; any other exception clears it and
        /// is only logged.
        /// </summary>
        public void CheckLicense()
        {
            // Disposed in this function on exit
            ColumnMapper mapper = null;

            try
            {
                mapper = new ColumnMapper(SiteUrl, ClientCredentials);

                hasLicense = mapper.dbn || mapper.dbo;

                // Log the status information
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bcp(), SiteUrl, string.Concat(ResourceStrings.bcq(), hasLicense));
            }
            catch (ApplicationException ex)
            {
                hasLicense = false;

                throw ex;
            }
            catch (Exception ex)
            {
                hasLicense = false;

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.bcp(), ex.Message);
            }
            finally
            {
                // Release resources
                if (mapper != null)
                {
                    mapper.Dispose();
                    mapper = null;
                }
            }
        }

        /// <summary>
        /// Drops the cached collections, metaInfo and sourceDefinition only; child contexts, the
        /// authenticator, the tables and the session are left as they are. Afterwards the attribute
        /// properties throw because metaInfo is null, SiteInfo returns null, and SubWebs and Lists
        /// fetch again on the next read.
        /// </summary>
        public void Dispose()
        {
            if (subWebs != null)
            {
                // Clear runs before the reference is dropped, so read-only wrappers returned
                // earlier also become empty.
                subWebs.Clear();
                subWebs.TrimExcess();
                subWebs = null;
            }

            if (lists != null)
            {
                lists.Clear();
                lists.TrimExcess();
                lists = null;
            }

            metaInfo = null;

            sourceDefinition = null;
        }

        /// <summary>
        /// Does what Dispose does to the collections but keeps metaInfo and sourceDefinition, so
        /// the context stays usable and the next SubWebs or Lists read fetches again. Exceptions
        /// are logged, not thrown.
        /// </summary>
        public void ReleaseCollections()
        {
            try
            {
                // Release memory
                if (subWebs != null)
                {
                    subWebs.Clear();
                    subWebs.TrimExcess();
                    subWebs = null;
                }
                if (lists != null)
                {
                    lists.Clear();
                    lists.TrimExcess();
                    lists = null;
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bkl(), ResourceStrings.щ(), ex.Message);
            }
        }
    }
}
