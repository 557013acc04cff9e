/*
 * Resolves a search-result URL to a remote site, list, folder, item or page, and starts the export
 * for it through the owning ListExporter. It also builds archive part names from a token template
 * and supplies an item handler and a folder handler that build query text and export each returned
 * result. SearchResultExporter keeps no state of its own: it writes the owner's shared fields
 * (currentList, currentWeb, ObjectUrl, lastListUrl, the status and result fields), and the owner's
 * later export calls read them. Each handler's Prepare must run before its GetQueryString or
 * Export, because Prepare sets the web, list, view and filter text those methods read.
 * FileNameResolver fills the template and then adds a counter, so the name does not match a part
 * already in the package.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Diagnostics;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace ListExport
{
    public partial class ListExporter : ExportJobBase, IMetadataTracker, ExportHostModel.IExportCallbacks
    {
        internal partial class SearchResultExporter : ISearchResultExporter
        {
            /// <summary>
            /// Keeps only a reference to the owning exporter. Every value ExportSearchResult reads
            /// or changes is a field of that object.
            /// </summary>
            internal SearchResultExporter(ListExporter exporter)
            {
                this.ownerExporter = exporter;
            }
            /// <summary>
            /// Does nothing for a null or empty url. Exceptions thrown inside are logged and not
            /// rethrown, so the caller always sees a normal return. The owner's hh is put back to
            /// its value on entry in every case.
            /// </summary>
            public void ExportSearchResult(string url)
            {
                // nodeUrl and nodeName are passed by ref to ExportFolderNode or ExportListNode
                // further down.
                string nodeUrl = string.Empty;
                string nodeName = string.Empty;
                bool suppressError = false;
                string fileName = string.Empty;
                string savedDestination = string.Empty;
                if (!string.IsNullOrEmpty(url))
                {
                    // When the marker text occurs in the url, everything from its last occurrence
                    // to the end is cut off. Only the part before the marker is kept. With two
                    // occurrences, the text between them stays.
                    if (url.Contains(StringTable.ReadText025()))
                        url = url.Substring(0, url.LastIndexOf(StringTable.ReadText025()));

                    // The unescaped URL goes into three owner fields. searchResultUrl keeps the
                    // input for this call. The branches below replace ObjectUrl with the full URL
                    // of the resolved object.
                    this.ownerExporter.searchResultUrl = this.ownerExporter.UnescapeValue(url);
                    this.ownerExporter.QHQfc = this.ownerExporter.searchResultUrl;
                    this.ownerExporter.ObjectUrl = this.ownerExporter.searchResultUrl;
                    // Reset on every call, so it is true afterwards only if the lookup in this
                    // call fails.
                    this.ownerExporter.failureRecorded = false;
                    try
                    {
                        // objectType starts at the default enum value and is only set by
                        // FetchRemoteObject. When the lookup block is skipped, it stays at that
                        // default.
                        RemoteObjectType objectType = new RemoteObjectType();
                        object remoteListObject = null;
                        // Captures the current destination before any export step runs. The
                        // finally block writes it back, even after an exception.
                        savedDestination = this.ownerExporter.hh;
                        // Computed once, before any lookup, and passed to whichever node export
                        // runs below.
                        fileName = this.ownerExporter.FormatFileName(null);
                        // A new connection and lookup happen only when no target is remembered
                        // yet, or the new target differs from it (case-insensitive, invariant
                        // culture) and the helper check on the lower-cased values fails. Otherwise
                        // the currentList and currentWeb left by the previous call are reused as they are.
                        if (this.ownerExporter.lastListUrl == string.Empty || (string.Compare(this.ownerExporter.lastListUrl, this.ownerExporter.ObjectUrl, true, System.Globalization.CultureInfo.InvariantCulture) != 0 && !CryptoHelper.FilterFormatter.StartsWithOrdinal(this.ownerExporter.ObjectUrl.ToLower(), this.ownerExporter.lastListUrl.ToLower() + StringTable.ReadText026())))
                        {

                            // Runs before any of the owner's status fields are reset or a
                            // connection is made for the new target.
                            this.ownerExporter.TaskRunnerEventSource.ShowServerBusy(true);

                            // Resets the owner's log and status fields for the new target.
                            // LoggedObjectPath and dq still get the unescaped input URL here,
                            // because the branches below have not yet replaced ObjectUrl. dr takes
                            // the current destination. OOkLy is set to 1 and is set back to 0 only
                            // if the lookup fails.
                            this.ownerExporter.dn = StringTable.ReadText027();
                            this.ownerExporter.dp = StringTable.ReadText028();
                            this.ownerExporter.LoggedObjectPath = this.ownerExporter.ObjectUrl;
                            this.ownerExporter.dq = this.ownerExporter.ObjectUrl;
                            this.ownerExporter.ec = "";
                            this.ownerExporter.OOkLy = 1;
                            this.ownerExporter.dr = this.ownerExporter.hh;
                            this.ownerExporter.dz = StringTable.ң();
                            this.ownerExporter.ea = StringTable.ң();

                            this.ownerExporter.Lrplb();

                            // A new factory replaces any earlier one in hd. It is built from the
                            // owner's connection values and the source site's provider. The ADO
                            // connection type is set before FetchRemoteObject uses it.
                            this.ownerExporter.hd = new ExportModel.RemoteClientFactory(this.ownerExporter.ck, this.ownerExporter.cn(), this.ownerExporter.cm, this.ownerExporter.taskSettings.SourceSite.Provider, this.ownerExporter.OVau3Z);
                            this.ownerExporter.hd.SetConnectionType(ConnectionType.ADO);

                            // Returns the remote object and, through the ref argument, its kind.
                            // The branches below cast the object according to that kind.
                            remoteListObject = this.ownerExporter.FetchRemoteObject(this.ownerExporter.searchResultUrl, this.ownerExporter.hd, ref objectType);

                            // Lookup failure: records status -700, writes the item row, the
                            // summary row and the data set file, and then logs the object type and
                            // the target. Nothing is exported afterwards.
                            if (remoteListObject == null || objectType == RemoteObjectType.None)
                            {
                                // Clearing both references makes the export block at the end skip
                                // both of its branches, so nothing from an earlier target is
                                // exported.
                                this.ownerExporter.currentList = null;
                                this.ownerExporter.currentWeb = null;
                                this.ownerExporter.ResultNumber = -700;
                                this.ownerExporter.du = StringTable.ReadText029();
                                this.ownerExporter.ResultRemarks = StringTable.ReadText030();
                                this.ownerExporter.OOkLy = 0;
                                this.ownerExporter.jt();
                                // The item row is written with all four numeric values at zero.
                                this.ownerExporter.AddOrUpdateItemRow(this.ownerExporter.LoggedObjectPath, this.ownerExporter.dr, 0.0, 0.0, 0.0, 0.0);
                                this.ownerExporter.SaveSummaryRow();
                                // Set only after the item row and the summary row have been
                                // written.
                                this.ownerExporter.failureRecorded = true;
                                this.ownerExporter.du = StringTable.ReadText031();
                                this.ownerExporter.SaveDataSetFile();
                                LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText032(), new object[] { objectType.ToString(), this.ownerExporter.ObjectUrl });
                            }
                            else
                            {
                                // For a site, any earlier currentWeb is disposed first, so only one
                                // instance is held at a time.
                                if (objectType == RemoteObjectType.Site)
                                {
                                    if (this.ownerExporter.currentWeb != null)
                                    {
                                        this.ownerExporter.currentWeb.Dispose();
                                        this.ownerExporter.currentWeb = null;
                                    }

                                    // A site is held only as a web. With currentList null, the
                                    // block below takes its else branch for a site as well, before
                                    // the web is exported at the end.
                                    this.ownerExporter.currentWeb = (RemoteSiteModel.ListNode)remoteListObject;
                                    this.ownerExporter.currentList = null;
                                }
                                else
                                {
                                    // Cleared for every non-site object before the type-specific
                                    // branch runs.
                                    this.ownerExporter.itemCamlFilter = "";
                                    this.ownerExporter.eh = StringTable.ReadText017();

                                    // Each branch below sets currentList, currentWeb and ObjectUrl from the
                                    // fetched object or from the list that owns it.
                                    if (objectType == RemoteObjectType.List)
                                    {
                                        this.ownerExporter.currentList = null;
                                        // The list itself is the target, so the web and the URL
                                        // come from it.
                                        this.ownerExporter.currentList = (RemoteSiteModel.ExportContext)remoteListObject;
                                        this.ownerExporter.currentWeb = this.ownerExporter.currentList.GetWeb();
                                        this.ownerExporter.ObjectUrl = this.ownerExporter.currentList.GetFullUrl();
                                    }
                                    else if (objectType == RemoteObjectType.Folder)
                                    {

                                        RemoteSiteModel.DocumentRecord folderRecord = (RemoteSiteModel.DocumentRecord)remoteListObject;
                                        // A folder is exported through the list that contains it.
                                        this.ownerExporter.currentList = folderRecord.GetList();
                                        this.ownerExporter.currentWeb = this.ownerExporter.currentList.GetWeb();
                                        this.ownerExporter.ObjectUrl = this.ownerExporter.currentList.GetFullUrl();
                                        // This overwrites the value set just above, so ObjectUrl ends
                                        // up as the folder's own value.
                                        this.ownerExporter.ObjectUrl = folderRecord.GetFullUrl();
                                    }
                                    else if (objectType == RemoteObjectType.Item)
                                    {
                                        RemoteSiteModel.ExportItemInfo itemInfo = (RemoteSiteModel.ExportItemInfo)remoteListObject;
                                        // Unlike the other branches, the web is taken from the
                                        // item itself, not from its list.
                                        this.ownerExporter.currentList = itemInfo.GetList();
                                        this.ownerExporter.currentWeb = itemInfo.GetWeb();
                                        this.ownerExporter.ObjectUrl = itemInfo.GetFullUrl();
                                    }
                                    else if (objectType == RemoteObjectType.Page)
                                    {
                                        RemoteSiteModel.ExportItem page = (RemoteSiteModel.ExportItem)remoteListObject;
                                        // The list and web come from the page's list, but
                                        // ObjectUrl is the page's own full URL.
                                        this.ownerExporter.currentList = page.GetList();
                                        this.ownerExporter.currentWeb = this.ownerExporter.currentList.GetWeb();
                                        this.ownerExporter.ObjectUrl = page.GetFullUrl();
                                    }
                                }

                                if (this.ownerExporter.currentList != null)
                                {
                                    // Runs before the filters are built. ColumnSet is passed by
                                    // ref, so the call can replace the owner's column set.
                                    this.ownerExporter.InitializeExport(this.ownerExporter.currentList, ref this.ownerExporter.ColumnSet, true);

                                    // Stores the list's full URL, not the search URL. A later call
                                    // whose target equals it, ignoring case, or passes the helper
                                    // check in the condition above reuses this list without
                                    // reconnecting.
                                    this.ownerExporter.lastListUrl = this.ownerExporter.currentList.GetFullUrl();

                                    // The filter is rebuilt only when at least one of the list,
                                    // folder or item rules applies a condition. ruleErrorMessage is cleared
                                    // first so no text from an earlier job carries over.
                                    if (this.ownerExporter.taskSettings.ListRuleSettings.ApplyExportCondition || this.ownerExporter.taskSettings.FolderRuleSettings.ApplyExportCondition || this.ownerExporter.taskSettings.ItemRuleSettings.ApplyExportCondition)
                                    {
                                        this.ownerExporter.ruleErrorMessage = "";
                                        // The folder filter is built before the item filter. Both
                                        // are built whenever any of the three rule sets applies a
                                        // condition.
                                        this.ownerExporter.BuildCamlFilter(this.ownerExporter.taskSettings.FolderMetadataRules);
                                        this.ownerExporter.BuildItemCamlFilter(this.ownerExporter.taskSettings.ItemMetadataRules);
                                    }

                                    // Metadata is exported here only when late metadata file
                                    // creation is turned on. It is passed the list and an empty
                                    // string.
                                    if (this.ownerExporter.taskSettings.Metadata.LateMetadateFileCreation)
                                        this.ownerExporter.ExportMetadata(this.ownerExporter.currentList, "");
                                }
                                else
                                {
                                    // suppressError is not changed anywhere in this method, so it
                                    // is still false here and this branch runs.
                                    if (suppressError == false)
                                    {
                                        // Clearing the remembered URL forces the next call to
                                        // reconnect and fetch again.
                                        this.ownerExporter.lastListUrl = string.Empty;
                                        this.ownerExporter.ResultNumber = -700;
                                        this.ownerExporter.du = StringTable.ReadText033();
                                        this.ownerExporter.jt();
                                        // Same row writing as in the lookup-failure branch: four
                                        // zero values, then the summary row. du is then changed
                                        // before the data set file is saved.
                                        this.ownerExporter.AddOrUpdateItemRow(this.ownerExporter.LoggedObjectPath, this.ownerExporter.dr, 0.0, 0.0, 0.0, 0.0);
                                        this.ownerExporter.SaveSummaryRow();
                                        this.ownerExporter.du = StringTable.ReadText034();
                                        this.ownerExporter.eg = StringTable.ReadText035();

                                        this.ownerExporter.SaveDataSetFile();
                                    }
                                    else
                                        this.ownerExporter.lastListUrl = string.Empty;
                                }
                            }
                        }

                        // Runs whether or not the lookup block ran. When it was skipped, the list
                        // or web left by the previous call is exported. In that case objectType is
                        // the default value and remoteListObject is null.
                        if (this.ownerExporter.currentList != null)
                        {
                            // Export columns are added before the search results are exported from
                            // the list.
                            this.ownerExporter.AddExportColumns();
                            this.ownerExporter.ExportSearchResults("", objectType, remoteListObject);
                        }
                        else if (this.ownerExporter.currentWeb != null)
                        {
                            // When the returned node is null or its id is Guid.Empty, the web is
                            // exported as a list node. Otherwise it is exported as a folder node.
                            // Both calls use the current destination and the file name computed
                            // earlier.
                            RemoteSiteModel.FolderNode folderNode = this.ownerExporter.currentWeb.B6Xkh();

                            if (folderNode != null && folderNode.gXBce() != Guid.Empty)
                            {
                                this.ownerExporter.ExportFolderNode(folderNode, this.ownerExporter.hh, ref nodeName, ref nodeUrl, fileName);
                            }
                            else
                            {
                                this.ownerExporter.ExportListNode(this.ownerExporter.currentWeb, this.ownerExporter.hh, ref nodeName, ref nodeUrl, fileName);
                            }

                        }
                    }
                    catch (Exception ex)
                    {
                        // Only the exception message is logged. The finally block still restores
                        // hh.
                        LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText036(), ex.Message);
                    }
                    finally
                    {
                        // Undoes any change the export calls made to hh, so the next call starts
                        // from the same destination.
                        this.ownerExporter.hh = savedDestination;
                    }
                }
            }
        }

        internal partial class ExportStateTracker : ISearchResultExporter
        {

            /// <summary>
            /// lastSearchResultUrl starts as an empty string, not null, and the owning exporter is
            /// stored for later use.
            /// </summary>
            internal ExportStateTracker(ListExporter exporter)
            {
                this.lastSearchResultUrl = string.Empty;
                this.trackerExporter = exporter;
            }
        }

        internal partial class FileNameResolver : IArchiveWriter
        {

            /// <summary>
            /// Returns an empty string unless an alternate file name template is set. Tokens are
            /// replaced one after another, so if a step throws, the value built up to that step is
            /// returned, after the exception is logged. Any token missing from the template is left
            /// untouched, because Replace then changes nothing.
            /// </summary>
            public string GetTagName(RemoteSiteModel.DocumentRecord sourceFileInstance, RemoteSiteModel.ExportFileVersion fileVersion, string fileName, string versionFolderName)
            {
                string tagName = string.Empty;

                try
                {
                    if (!string.IsNullOrEmpty(owner.taskSettings.FileOptions.AlternateFileName))
                    {
                        tagName = owner.taskSettings.FileOptions.AlternateFileName;
                        tagName = tagName.Replace(StringTable.ReadText063(), sourceFileInstance.GetList().BYp5WZ());
                        // The current time is read on each call, so two calls can yield different
                        // names. It uses the same format string as the created and modified times
                        // below.
                        tagName = tagName.Replace(StringTable.ReadStringAt2212Len22(), System.DateTime.Now.ToString(StringTable.ReadStringAt14974Len30()));
                        tagName = tagName.Replace(StringTable.ReadStringAt1098Len20(), owner.taskSettings.GetTaskName());
                        tagName = tagName.Replace(StringTable.ReadStringAt11708Len26(), sourceFileInstance.GetTimeCreated().ToString(StringTable.ReadStringAt14974Len30()));
                        tagName = tagName.Replace(StringTable.ReadStringAt6Len28(), sourceFileInstance.GetTimeModified().ToString(StringTable.ReadStringAt14974Len30()));
                        // A fresh GUID is generated on every call, so this token never repeats
                        // between calls.
                        tagName = tagName.Replace(StringTable.ReadStringAt6276Len12(), Guid.NewGuid().ToString(StringTable.қ()));

                        // Both the author value and the last-modified-by value go through
                        // FormatOwnerName before insertion.
                        tagName = tagName.Replace(StringTable.ReadText064(), owner.FormatOwnerName(sourceFileInstance.nQbPw()));
                        tagName = tagName.Replace(StringTable.ReadText065(), owner.FormatOwnerName(sourceFileInstance.GetLastModifiedBy()));

                        tagName = tagName.Replace(StringTable.ReadText066(), sourceFileInstance.GetObjectId().ToString());
                        tagName = tagName.Replace(StringTable.ReadText067(), sourceFileInstance.__n4c7869d08b6753c8fb8f4e0c().ToString());
                        // Only the file name without its extension is inserted. The extension is
                        // added later, and only for the counter case.
                        tagName = tagName.Replace(StringTable.ReadStringAt10778Len20(), System.IO.Path.GetFileNameWithoutExtension(fileName));

                        // Without a file version, the source object's version is used. With one,
                        // the version's own object id is used.
                        if (fileVersion == null)
                            tagName = tagName.Replace(StringTable.ReadStringAt2238Len30(), sourceFileInstance.GetObjectVersion().ToString());
                        else
                            tagName = tagName.Replace(StringTable.ReadStringAt2238Len30(), fileVersion.GetObjectId().ToString());

                        string folderPath;
                        // The directory part of the full URL is taken, and only the text after its
                        // last separator is inserted. For a directory ending in segments p then q,
                        // the token becomes q.
                        if (tagName.Contains(StringTable.ReadText068()))
                        {
                            folderPath = System.IO.Path.GetDirectoryName(sourceFileInstance.GetFullUrl());
                            tagName = tagName.Replace(StringTable.ReadText068(), folderPath.Substring(folderPath.LastIndexOf(StringTable.π()) + 1));
                        }


                        string partName = string.Empty;
                        Uri candidateUri;

                        // The extension comes from the version's list item properties when a
                        // version is given and the property is present. Otherwise it comes from
                        // the source file's properties. When the property equals the compared
                        // value, the extension is read from the other named property. Otherwise it
                        // is read from the RpBinZ value.
                        if (tagName.Contains(StringTable.ReadStringAt44562Len14()))
                        {
                            string extension = "";

                            if (fileVersion != null && fileVersion.zer9I().GetListItemProperties()[StringTable.ReadStringAt5800Len22()] != null)
                            {
                                if (fileVersion.zer9I().GetListItemProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                                    extension = System.IO.Path.GetExtension(fileVersion.zer9I().GetListItemProperties()[StringTable.ReadText070()].ToString());
                                else
                                    extension = System.IO.Path.GetExtension(fileVersion.zer9I().RpBinZ());
                            }

                            else if (sourceFileInstance.GetListItemProperties()[StringTable.ReadStringAt5800Len22()] != null && sourceFileInstance.GetListItemProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                                extension = System.IO.Path.GetExtension(sourceFileInstance.GetListItemProperties()[StringTable.ReadText070()].ToString());
                            else
                                extension = System.IO.Path.GetExtension(sourceFileInstance.RpBinZ());

                            // Numbering starts at 1 and grows by 1 for each name already taken.
                            int counter = 1;


                            // The counter token is swapped for a single placeholder, so each
                            // candidate only has to replace that one string.
                            tagName = tagName.Replace(StringTable.ReadStringAt44562Len14(), StringTable.ReadText001());
                            string candidateName = tagName.Replace(StringTable.ReadText001(), counter.ToString());

                            // With a version folder, the candidate is placed inside it. Otherwise
                            // it sits at the package root.
                            if (string.IsNullOrEmpty(versionFolderName))
                                partName = candidateName + extension;
                            else
                                partName = System.IO.Path.Combine(versionFolderName, candidateName + extension);

                            // A part URI is built from the separator plus the relative part name.
                            // Candidates are tried until the package has no part with that URI. If
                            // parts for 1 and 2 already exist, the loop stops at 3.
                            candidateUri = System.IO.Packaging.PackUriHelper.CreatePartUri(new Uri(StringTable.π() + partName, UriKind.Relative));
                            while (package.PartExists(candidateUri))
                            {
                                counter++;

                                candidateName = tagName.Replace(StringTable.ReadText001(), counter.ToString());
                                if (string.IsNullOrEmpty(versionFolderName))
                                    partName = candidateName + extension;
                                else
                                    partName = System.IO.Path.Combine(versionFolderName, candidateName + extension);
                                candidateUri = System.IO.Packaging.PackUriHelper.CreatePartUri(new Uri(StringTable.π() + partName, UriKind.Relative));
                            }

                            // Only the numbered name is returned. The extension and the version
                            // folder are used just for the existence check.
                            tagName = candidateName;
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    // Errors are logged and not thrown. The caller receives tagName as it stood
                    // when the error happened.
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText071(), StringTable.ReadText072(), ex.Message);
                }
                return tagName;
            }

            /// <summary>
            /// Ignores its fileName argument and always returns the same text from the string
            /// table.
            /// </summary>
            private string ResolveDefaultName(string fileName)
            {
                string defaultName = StringTable.ReadText062();
                return defaultName;
            }
        }

        private partial class FolderRequestPayload : IListItemExportHandler
        {
            /// <summary>
            /// The filter starts empty and the result count at zero. Export uses the zero count to
            /// detect the first result.
            /// </summary>
            public FolderRequestPayload()
            {
                this.filterText = string.Empty;
                this.requestResultCount = 0;
            }

            /// <summary>
            /// Wraps the input between two fixed strings so it parses as one document. It finds the
            /// first child of the root whose name matches case-insensitively and returns that
            /// element's first child. It returns null for empty input, for no match, or after a
            /// parse error, which is logged with the input.
            /// </summary>
            private System.Xml.XmlNode ExtractTransformBody(string inVar)
            {
                System.Xml.XmlNode node = null;

                try
                {
                    if (!string.IsNullOrEmpty(inVar))
                    {
                        System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                        doc.LoadXml(StringTable.ReadText051() + inVar + StringTable.ReadText052());

                        IEnumerable<System.Xml.XmlNode> nodes = doc.FirstChild.ChildNodes.Cast<System.Xml.XmlNode>().Where(element => element.Name.Equals(StringTable.ReadText037(), System.StringComparison.InvariantCultureIgnoreCase));
                        if (nodes.Count() > 0)
                        {
                            System.Xml.XmlNode sem = nodes.FirstOrDefault();
                            if (sem != null)
                                node = sem.FirstChild;
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText053(), StringTable.ReadText054(), new object[] { inVar, ex.Message });
                }
                return node;
            }

            /// <summary>
            /// The second fragment is parsed only if the first yields a body. When both do, a new
            /// wrapper holds a body element with the first fragment's content followed by the
            /// second's, and its XML text is returned. In every other case, including errors, the
            /// second argument is returned unchanged. Callers pass the view query first and the
            /// filter second, so a failed merge falls back to the filter alone.
            /// </summary>
            private string MergeXmlFragments(string afterReplaceRulesString, string beforeReplaceRulesString)
            {
                System.Xml.XmlNode sourceTransformationBodyNode = null;
                System.Xml.XmlNode destinationTransformationBodyNode = null;

                try
                {
                    sourceTransformationBodyNode = ExtractTransformBody(afterReplaceRulesString);
                    if (sourceTransformationBodyNode != null)
                        destinationTransformationBodyNode = ExtractTransformBody(beforeReplaceRulesString);

                    if (destinationTransformationBodyNode != null)
                    {
                        System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                        System.Xml.XmlElement transformNode = doc.CreateElement(StringTable.ReadText037());
                        System.Xml.XmlElement transformationBodyNode = doc.CreateElement(StringTable.ReadText049());

                        // The nodes belong to other documents, so they are deep-copied into this
                        // document before they can be appended.
                        System.Xml.XmlNode sourceTransformationBodyNodeTemp = doc.ImportNode(sourceTransformationBodyNode, true);
                        System.Xml.XmlNode destinationTransformationBodyNodeTemp = doc.ImportNode(destinationTransformationBodyNode, true);

                        doc.AppendChild(transformNode);
                        transformNode.AppendChild(transformationBodyNode);
                        transformationBodyNode.AppendChild(sourceTransformationBodyNodeTemp);
                        transformationBodyNode.AppendChild(destinationTransformationBodyNodeTemp);

                        // The wrapper is the document root, so its outer XML is the whole merged
                        // result.
                        return transformNode.OuterXml;
                    }
                    else
                        return beforeReplaceRulesString;
                }
                catch (System.Exception ex)
                {
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText050(), ex.Message);
                }

                return beforeReplaceRulesString;
            }

            public Pelvera.SPListX.Exporting.ProcessManagement.ListItemExportHandlerType HandlerType
            {
                // Marks this handler as the one for non-folder items. Export returns at once for
                // folder results.
                get { return Pelvera.SPListX.Exporting.ProcessManagement.ListItemExportHandlerType.Item; }
            }
            /// <summary>
            /// type:Item
            /// </summary>
            public void Prepare(ListExporter runnerCore, RemoteSiteModel.ExportContext sourceList, RemoteSiteModel.ListViewInfo view, string destinationUrl, string parentENodePath)
            {
                // The web is taken from the given list. The view fields are set only when a view
                // is given; otherwise viewGuid keeps its value, and GetQueryString treats
                // Guid.Empty as no view. The filter text is copied once here, so later changes on
                // the exporter are not seen.
                this.requestExporter = runnerCore;
                this.currentList = sourceList;
                this.currentWeb = this.currentList.GetWeb();
                this.requestDestination = destinationUrl;
                this._listGuid = sourceList.GetObjectId();

                if (view != null)
                {
                    this.listView = view;
                    this.viewGuid = view.GetObjectId();
                }

                this.filterText = this.requestExporter.clImz;
            }

            public RemoteSiteModel.ItemRequestQuery GetQueryString(ref RemoteSiteModel.ItemRequestQuery query)
            {
                // Fills the query in place and also returns it. Server family 2 or higher gets the
                // prefix text, alone or followed by the filter or the merged view query. Lower
                // families use the filter alone, the merged view query without the prefix, or a
                // default chosen by which of two fields the list has.
                if (this.currentWeb.GetObjectVersion().GetServerFamily() >=2)
                {
                    if (this.viewGuid.Equals(Guid.Empty))
                    {
                        if (string.IsNullOrEmpty(this.filterText))
                            query.SetQueryText(StringTable.ReadText045());
                        else
                            query.SetQueryText(StringTable.ReadText045() + this.filterText);
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(this.filterText))
                        {
                            // With a view and no filter, the view's own query and view fields are
                            // used as they are.
                            query.SetQueryText(this.listView.GetCamlQuery().GetCamlQuery());
                            query.SetViewFieldsXml(this.listView.GetViewFieldsXml());
                        }
                        else
                        {
                            query.SetQueryText(StringTable.ReadText045() + this.MergeXmlFragments(this.listView.GetCamlQuery().GetCamlQuery(), this.filterText));
                            query.SetViewFieldsXml(this.listView.GetViewFieldsXml());
                        }
                    }
                }
                else
                {
                    if (this.viewGuid.Equals(Guid.Empty))
                    {
                        if (string.IsNullOrEmpty(this.filterText))
                        {
                            // Without a view or filter, the first field checked decides the query
                            // text. If it is absent, the second is checked. If neither exists, the
                            // query text is empty.
                            if (this.currentList.GetListFields().GetByInternalNameOrTitle(StringTable.ReadStringAt16732Len18()) != null)
                                query.SetQueryText(StringTable.ReadText061());
                            else if (this.currentList.GetListFields().GetByInternalNameOrTitle(StringTable.ReadStringAt2556Len14()) != null)
                                query.SetQueryText(StringTable.ReadText048());
                            else
                                query.SetQueryText(string.Empty);
                        }
                        else
                            query.SetQueryText(this.filterText);
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(this.filterText))
                        {
                            query.SetQueryText(this.listView.GetCamlQuery().GetCamlQuery());
                            query.SetViewFieldsXml(this.listView.GetViewFieldsXml());
                        }
                        else
                        {
                            query.SetQueryText(this.MergeXmlFragments(this.listView.GetCamlQuery().GetCamlQuery(), this.filterText));
                            query.SetViewFieldsXml(this.listView.GetViewFieldsXml());
                        }
                    }
                }
                return query;

            }

            /// <summary>
            /// Skips folder results at once. Export is halted through the web's request manager
            /// when the exporter reports that it cannot export. One failed item is logged and
            /// recorded without stopping later items.
            /// </summary>
            public void Export(ExportModel.ExportItemResult itemResult)
            {
                if (itemResult.IsFolderResult())
                    return;
                bool succeeded = true;
                try
                {
                    succeeded = true;

                    // Runs only for the first item this instance handles, because requestResultCount is
                    // incremented here. boo is given the value of requestResultCount before the increment, which
                    // is 0.
                    if (this.requestResultCount == 0)
                    {
                        this.requestExporter.boo = 0;
                        this.requestExporter.bon = ((ExportModel.__nac89c6f4c3baaaebcfa10cd7)(itemResult)).__nf39aa3e85a3b7f8f08a00fcd();
                        this.requestExporter.boo = this.requestResultCount++;
                    }

                    // When export is no longer allowed, a stop request is sent to the exporter's
                    // current web, and this result is not exported.
                    if (!this.requestExporter.CanExport)
                    {
                        this.requestExporter.currentWeb.RequestManager.ZYKeJ(RequestType.StopProcess);
                        return;
                    }

                    if (itemResult.IsFolderResult())
                        return;

                    System.IO.Path.Combine(this.requestDestination, itemResult.GetResultPath());

                    RemoteSiteModel.ExportItem csomItem = null;
                    try
                    {
                        // Below server family 2, the item is looked up by the result's yOvfbZ
                        // value. Otherwise it is built from the result's path, ids, field values
                        // and level. A field-value object of another type fails the cast, and a
                        // non-numeric level fails the invariant parse. Both are caught below as
                        // item failures.
                        if (this.currentList.GetWeb().GetObjectVersion().GetServerFamily() < 2)
                        {
                            csomItem = this.currentList.GetItemByUrl(itemResult.yOvfbZ());
                        }
                        else
                        {
                            csomItem = this.requestExporter.currentList.GetResultItem(itemResult.GetResultPath(), itemResult.GetResultListId(), itemResult.GetResultItemId(), (Dictionary<string, object>)itemResult.GetResultFieldValues(), Int32.Parse(itemResult.GetResultLevel(), System.Globalization.CultureInfo.InvariantCulture));
                        }

                        if (csomItem != null)
                        {
                            // The item is exported at depth 1 under the destination, with the view
                            // id from Prepare.
                            this.requestExporter.ExportItemToFolder(this.requestDestination, itemResult.GetResultPath(), 1, csomItem, false, this.viewGuid);
                        }
                        else
                            LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText055(), StringTable.ReadText056(), StringTable.ReadText057());
                    }
                    catch (Exception ex)
                    {
                        // Records status -11 with the exception message as remarks. jt runs in the
                        // finally block, after the item is disposed.
                        succeeded = false;
                        this.requestExporter.ResultNumber = -11;
                        this.requestExporter.du = StringTable.ReadText058();
                        this.requestExporter.ResultRemarks = ex.Message;
                        LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText056(), ex.Message);
                    }
                    finally
                    {
                        // The item is disposed on both the success path and the failure path.
                        if (csomItem != null)
                        {
                            csomItem.Dispose();
                            csomItem = null;
                        }

                        if (!succeeded)
                            this.requestExporter.jt();
                    }

                    // Logs progress whenever the exporter's count is a multiple of 100, zero
                    // included. For example, 200 logs and 201 does not. This method reads the
                    // count but does not change it.
                    if (this.requestExporter.handledItemCount % 100 == 0)
                        LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText056(), StringTable.ReadText059() + this.requestExporter.handledItemCount);

                }
                catch (Exception ex)
                {
                    // Catches anything outside the item lookup, for example from the first-result
                    // step, and logs it without rethrowing.
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText060(), ex.Message);
                }
                
            }

            /// <summary>
            /// Performs the same name test as the lambda in ExtractTransformBody.
            /// </summary>
            private static bool MatchesElementName(System.Xml.XmlNode element)
            {
                return element.Name.Equals(StringTable.ReadText037(), System.StringComparison.InvariantCultureIgnoreCase);
            }

        }

        private partial class FolderExportHandler : IListItemExportHandler
        {
            /// <summary>
            /// The filter starts empty and the result count at zero. Export uses the zero count to
            /// detect the first result.
            /// </summary>
            public FolderExportHandler()
            {
                this.filterText = string.Empty;
                this.handlerResultCount = 0;
            }
            /// <summary>
            /// Parses the same way as the item handler's ExtractTransformBody. It returns the first
            /// child of the matching element, or null on empty input, no match or a logged parse
            /// error.
            /// </summary>
            private System.Xml.XmlNode ExtractTransformBody(string inVar)
            {
                System.Xml.XmlNode node = null;

                try
                {
                    if (!string.IsNullOrEmpty(inVar))
                    {
                        System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                        doc.LoadXml(StringTable.ReadText051() + inVar + StringTable.ReadText052());

                        IEnumerable<System.Xml.XmlNode> nodes = doc.FirstChild.ChildNodes.Cast<System.Xml.XmlNode>().Where(element => element.Name.Equals(StringTable.ReadText037(), System.StringComparison.InvariantCultureIgnoreCase));
                        if (nodes.Count() > 0)
                        {
                            System.Xml.XmlNode sem = nodes.FirstOrDefault();
                            if (sem != null)
                                node = sem.FirstChild;
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText053(), StringTable.ReadText054(), new object[] { inVar, ex.Message });
                }

                return node;
            }

            /// <summary>
            /// Merges the same way as the item handler. When either body is missing, or on error,
            /// the second argument (the filter) is returned unchanged.
            /// </summary>
            private string MergeXmlFragments(string afterReplaceRulesString, string beforeReplaceRulesString)
            {
                System.Xml.XmlNode sourceTransformationBodyNode = null;
                System.Xml.XmlNode destinationTransformationBodyNode = null;
                try
                {
                    sourceTransformationBodyNode = ExtractTransformBody(afterReplaceRulesString);
                    if (sourceTransformationBodyNode != null)
                        destinationTransformationBodyNode = ExtractTransformBody(beforeReplaceRulesString);

                    if (destinationTransformationBodyNode != null)
                    {
                        System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                        System.Xml.XmlElement transformNode = doc.CreateElement(StringTable.ReadText037());
                        System.Xml.XmlElement transformationBodyNode = doc.CreateElement(StringTable.ReadText049());

                        System.Xml.XmlNode sourceTransformationBodyNodeTemp = doc.ImportNode(sourceTransformationBodyNode, true);
                        System.Xml.XmlNode destinationTransformationBodyNodeTemp = doc.ImportNode(destinationTransformationBodyNode, true);

                        doc.AppendChild(transformNode);
                        transformNode.AppendChild(transformationBodyNode);
                        transformationBodyNode.AppendChild(sourceTransformationBodyNodeTemp);
                        transformationBodyNode.AppendChild(destinationTransformationBodyNodeTemp);

                        return transformNode.OuterXml;
                    }
                    else
                        return beforeReplaceRulesString;
                }
                catch (System.Exception ex)
                {
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText050(), ex.Message);
                }

                return beforeReplaceRulesString;
            }

            public Pelvera.SPListX.Exporting.ProcessManagement.ListItemExportHandlerType HandlerType
            {
                // Marks this handler as the one for folders. Export ignores non-folder results.
                get { return Pelvera.SPListX.Exporting.ProcessManagement.ListItemExportHandlerType.Folder; }
            }

            /// <summary>
            /// type:Folder
            /// </summary>
            public void Prepare(ListExporter runnerCore, RemoteSiteModel.ExportContext sourceList, RemoteSiteModel.ListViewInfo view, string destinationUrl, string parentENodePath)
            {
                // Unlike the item handler, the web and list are taken from the exporter's current
                // fields, not from the given list. po holds the given list's full URL, and
                // parentEntryPath is kept to build batch names in Export.
                this.handlerExporter = runnerCore;
                this.po = sourceList.GetFullUrl();
                this.handlerDestination = destinationUrl;
                this._listGuid = sourceList.GetObjectId();
                this.parentEntryPath = parentENodePath;

                this.currentWeb = this.handlerExporter.currentWeb;
                this.currentList = this.handlerExporter.currentList;

                if (view != null)
                {
                    this.viewGuid = view.GetObjectId();
                    this.listView = view;
                }
                this.filterText = this.handlerExporter.clImz;
            }

            public RemoteSiteModel.ItemRequestQuery GetQueryString(ref RemoteSiteModel.ItemRequestQuery query)
            {
                // Has the same structure as the item handler. With a filter at server family 2 or
                // higher, it prefixes a different table text, and with no view and no filter on
                // lower families it uses a different default for the first field.
                if (this.currentWeb.GetObjectVersion().GetServerFamily() >= 2)
                {
                    if (this.viewGuid.Equals(Guid.Empty))
                    {
                        if (string.IsNullOrEmpty(this.filterText))
                            query.SetQueryText(StringTable.ReadText045());
                        else
                            query.SetQueryText(StringTable.ReadText046() + this.filterText);
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(this.filterText))
                        {
                            query.SetQueryText(this.listView.GetCamlQuery().GetCamlQuery());
                            query.SetViewFieldsXml(this.listView.GetViewFieldsXml());
                        }
                        else
                        {
                            query.SetQueryText(StringTable.ReadText046() + this.MergeXmlFragments(this.listView.GetCamlQuery().GetCamlQuery(), this.filterText));
                            query.SetViewFieldsXml(this.listView.GetViewFieldsXml());
                        }
                    }
                }
                else
                {
                    if (this.viewGuid.Equals(Guid.Empty))
                    {
                        if (string.IsNullOrEmpty(this.filterText))
                        {
                            if (this.currentList.GetListFields().GetByInternalNameOrTitle(StringTable.ReadStringAt16732Len18()) != null)
                                query.SetQueryText(StringTable.ReadText047());
                            else if (this.currentList.GetListFields().GetByInternalNameOrTitle(StringTable.ReadStringAt2556Len14()) != null)
                                query.SetQueryText(StringTable.ReadText048());
                            else
                                query.SetQueryText(string.Empty);
                        }
                        else
                            query.SetQueryText(this.filterText);
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(this.filterText))
                        {
                            query.SetQueryText(this.listView.GetCamlQuery().GetCamlQuery());
                            query.SetViewFieldsXml(this.listView.GetViewFieldsXml());
                        }
                        else
                        {
                            query.SetQueryText(this.MergeXmlFragments(this.listView.GetCamlQuery().GetCamlQuery(), this.filterText));
                            query.SetViewFieldsXml(this.listView.GetViewFieldsXml());
                        }
                    }
                }
                return query;

            }

            /// <summary>
            /// Counts and checks cancellation before looking at the result type, then returns for
            /// any non-folder result. A failed folder is recorded and logged, and later results
            /// still run.
            /// </summary>
            public void Export(ExportModel.ExportItemResult itemResult)
            {
                bool succeeded = true;
                RemoteSiteModel.ExportItemInfo csomItem = null;
                try
                {
                    succeeded = true;

                    if (this.handlerResultCount == 0)
                    {
                        this.handlerExporter.boo = 0;
                        this.handlerExporter.bon = ((ExportModel.__nac89c6f4c3baaaebcfa10cd7)(itemResult)).__nf39aa3e85a3b7f8f08a00fcd();
                        this.handlerExporter.boo = this.handlerResultCount++;
                    }

                    // When export is no longer allowed, a cancel request is sent, not the stop
                    // request the item handler sends.
                    if (!this.handlerExporter.CanExport)
                    {
                        this.handlerExporter.currentWeb.RequestManager.ZYKeJ(RequestType.CancelProcess);
                        return;
                    }


                    if (!itemResult.IsFolderResult())
                        return;

                    System.IO.Path.Combine(this.handlerDestination, itemResult.GetResultPath());

                    csomItem = null;

                    try
                    {
                        // Below server family 2, the folder is looked up by the result's yOvfbZ
                        // value. Otherwise it is looked up by path, ids and field values, and the
                        // cast of the field values can fail into the catch below.
                        if (this.currentList.GetWeb().GetObjectVersion().GetServerFamily() < 2)
                        {
                            csomItem = this.currentList.Ifpm9(itemResult.yOvfbZ());
                        }
                        else
                        {
                            csomItem = this.currentList.GetItemAtUrl(itemResult.GetResultPath(), itemResult.GetResultListId(), itemResult.GetResultItemId(), (Dictionary<string, object>)itemResult.GetResultFieldValues());
                        }

                        // Only a folder that exists is counted and exported. A null or missing
                        // folder is just logged.
                        if (csomItem != null && csomItem.ObjectExists())
                        {
                            this.handlerExporter.GfrrfZ++;

                            // The three progress calls run in order, and the folder count is
                            // persisted before this folder is exported.
                            ExportSettingsModel.ProgressTracker.__n7c6805c69d6f2747d1d935f8();
                            ExportSettingsModel.ProgressTracker.UpdateFolderProcessed(this.handlerExporter.cg, this.handlerExporter.taskMode, this.handlerExporter.taskSettings.__n48427b9fcbd9ec5c6fe2d22f());
                            ExportSettingsModel.ProgressTracker.Persist();

                            // The batch number is incremented before use, so each exported folder
                            // gets the next number. Starting from 0, the first folder gets 1.
                            string folderExportBatch = string.Format(StringTable.ReadText038(), this.parentEntryPath, ++this.folderBatchNumber);

                            // When the folder export returns false, boo is raised by one and Lrplb
                            // is called.
                            if (!this.handlerExporter.ExportListItem(itemResult.GetResultListId(), this.handlerDestination, this.handlerExporter.taskSettings.FolderOptions.ImportWithFolderStructure, 1, csomItem, listView, new ListExporter.ExportItemInfo(folderExportBatch)))
                            {
                                this.handlerExporter.boo += 1;
                                this.handlerExporter.Lrplb();
                            }
                        }
                        else
                            LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText040(), StringTable.ReadText041());
                    }
                    catch (Exception ex)
                    {
                        // Records status -11 with the exception message as remarks. jt runs in the
                        // finally block after disposal.
                        succeeded = false;
                        this.handlerExporter.ResultNumber = -11;
                        this.handlerExporter.du = StringTable.ReadText042();
                        this.handlerExporter.ResultRemarks = ex.Message;
                        LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText039(), StringTable.ReadText040(), ex.Message);
                    }
                    finally
                    {
                        // The folder item is disposed whether the export succeeded or failed.
                        if (csomItem != null)
                        {
                            csomItem.Dispose();
                            csomItem = null;
                        }

                        if (!succeeded)
                            this.handlerExporter.jt();
                    }
                }
                catch (Exception ex)
                {
                    // Errors outside the folder lookup are logged and not rethrown.
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadText043(), StringTable.ReadText044(), ex.Message);
                }
                
            }

            /// <summary>
            /// Performs the same name test as the lambda in ExtractTransformBody.
            /// </summary>
            private static bool MatchesElementName(System.Xml.XmlNode element)
            {
                return element.Name.Equals(StringTable.ReadText037(), System.StringComparison.InvariantCultureIgnoreCase);
            }

        }
    }
}
