/*
 * Builds list queries for file and folder exports, exports folder items, and writes exported files
 * either as plain files or into a zip package. Both item handlers follow one pattern: Prepare must
 * run first to store the owning exporter, source list, its context, an optional view and a filter
 * string taken from the exporter's ListUrl. GetQueryString then fills a caller-supplied query
 * object, choosing a fixed query, the view's own query, or the view's query merged with the
 * filter, according to server version and whether a view was given. FolderExportHandler.Export
 * takes each traversed result, updates the exporter's progress and status fields, loads the item
 * and passes it to ListExporter.ExportItem. FileExportWriter works out target paths (version
 * folders, version file names, masked names from GetTagName) and saves content under overwrite
 * rules, while ZipExportWriter opens an archive in update mode and on Dispose closes it and can
 * restore its timestamps.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Xml;
using a;
using ExportContracts;
using ExportRequests;
using Logging;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SPListX.Exporting.ProcessManagement;
using RemoteSiteModel;
using __na4e095aa78f13ad9dfa25156;

namespace ListExport
{
    public partial class ListExporter : ExporterBase, IExportTask, IExportContext
    {
        private partial class FileItemExportHandler : ItemHandlerBase
        {
            /// <summary>
            /// Method to Get Full Query String
            /// </summary>
            /// <param name="query"></param>
            /// <returns></returns>
            public IQueryString GetQueryString(ref IQueryString query)
            {
                // A server version value of 2 or higher takes the first branch, which prefixes
                // filters with a fixed string; lower values take the legacy branch, which probes
                // the list's fields when there is neither view nor filter.
                if ((int)sourceContext.GetVersion().GetServerVersion() >= 2)
                {
                    // viewId is assigned only in Prepare and only when a view is passed, so
                    // Guid.Empty here means no view was set and sourceView must not be read.
                    if (viewId.Equals(System.Guid.Empty))
                    {
                        // The fixed query is set first and only replaced when a filter exists, so
                        // an empty or null qString leaves the plain fixed query in place.
                        query.SetQuery(ExportStrings.Δ());
                        if (!string.IsNullOrEmpty(qString))
                        {
                            // The filter string is appended directly after the same fixed prefix,
                            // with no parsing or merging.
                            query.SetQuery(ExportStrings.Δ() + qString);
                        }
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(qString))
                        {
                            // With a view but no filter, the view's query XML and its field set
                            // are used unchanged.
                            query.SetQuery(sourceView.GetViewQuery().GetQueryXml());
                            query.SetViewFields(sourceView.GetViewFields());
                        }
                        else
                        {
                            // The view query and filter are combined through MergeXmlNodes and the
                            // result goes after the same fixed prefix used in the no-view case;
                            // view fields are still taken from the view.
                            query.SetQuery(ExportStrings.Δ() + MergeXmlNodes(sourceView.GetViewQuery().GetQueryXml(), qString));
                            query.SetViewFields(sourceView.GetViewFields());
                        }
                    }
                }
                else
                {
                    if (viewId.Equals(System.Guid.Empty))
                    {
                        if (string.IsNullOrEmpty(qString))
                        {
                            // Legacy case with no view and no filter: the query is picked by which
                            // of two fields the list has, and the first field found wins even if
                            // both exist.
                            if (slSP2010.GetFields().Find(ExportStrings.Ε()) != null)
                            {
                                query.SetQuery(ExportStrings.Ζ());
                            }
                            else if (slSP2010.GetFields().Find(ExportStrings.Η()) != null)
                            {
                                query.SetQuery(ExportStrings.Θ());
                            }
                            else
                            {
                                // When neither field exists the query is set to an empty string,
                                // not left at whatever the query object held before.
                                query.SetQuery(string.Empty);
                            }
                        }
                        else
                        {
                            // Legacy servers take the filter as it stands, without the fixed
                            // prefix used by the newer branch.
                            query.SetQuery(qString);
                        }
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(qString))
                        {
                            query.SetQuery(sourceView.GetViewQuery().GetQueryXml());
                            query.SetViewFields(sourceView.GetViewFields());
                        }
                        else
                        {
                            // The legacy merge is passed on with no prefix, unlike the
                            // newer-server branch.
                            query.SetQuery(MergeXmlNodes(sourceView.GetViewQuery().GetQueryXml(), qString));
                            query.SetViewFields(sourceView.GetViewFields());
                        }
                    }
                }
                // The same object passed by ref is returned, so callers can use either the
                // argument or the return value.
                return query;
            }

            /// <summary>
            /// Method to prepare the query using runnercore
            /// </summary>
            /// <param name="runnerCore"></param>
            /// <param name="sourceList"></param>
            /// <param name="view"></param>
            /// <param name="destinationUrl"></param>
            /// <param name="parentENodePath"></param>
            public void Prepare(ListExporter runnerCore, DocumentEntry sourceList, ClientView view, string destinationUrl, string parentENodePath)
            {
                // Must run before GetQueryString, which reads the runner, slSP2010, sourceContext,
                // viewId, sourceView and qString set here.
                runner = runnerCore;
                slSP2010 = sourceList;
                // The context is taken from the list, so the server version checked later is the
                // one the list belongs to.
                sourceContext = slSP2010.GetContext();
                destinationExportPath = destinationUrl;
                nodePath = parentENodePath;
                // A null view leaves viewId and sourceView untouched, which steers GetQueryString
                // into its no-view branches.
                if (view != null)
                {
                    sourceView = view;
                    viewId = view.GetId();
                }
                // The filter is the exporter's ListUrl; a null or empty value makes GetQueryString
                // skip every merge.
                qString = runner.ListUrl;
            }
        }

        /// <summary>
        /// Folder specific Class Provider for query traversers
        /// </summary>
        private partial class FolderExportHandler : ItemHandlerBase
        {
            /// <summary>
            /// Starts with an empty filter and folderItem at zero, so the first non-skipped Export
            /// call resets and sets the progress totals.
            /// </summary>
            public FolderExportHandler()
            {
                qString = "";
                folderItem = 0;
            }

            /// <summary>
            /// Method to Get Empty Query Node
            /// </summary>
            /// <param name="input"></param>
            /// <returns></returns>
            private XmlNode GetQueryNode(string input)
            {
                // Returns null for empty input, when no child matches the searched name, or when
                // loading the XML fails.
                XmlNode emptyQueryNode = null;
                try
                {
                    if (!string.IsNullOrEmpty(input))
                    {
                        XmlDocument qDoc = new XmlDocument();
                        // The input is loaded wrapped between two fixed strings, and the children
                        // of the resulting first node are then searched by name.
                        qDoc.LoadXml(ExportStrings.Λ() + input + ExportStrings.Μ());
                        IEnumerable<XmlNode> QueryNodes = qDoc.FirstChild.ChildNodes.Cast<XmlNode>().Where(n => n.Name == ExportStrings.Ν());
                        // Count() forces the whole filtered sequence; FirstOrDefault then
                        // re-enumerates it to take the first match.
                        if (QueryNodes.Count() > 0)
                        {
                            XmlNode firstQueryNode = QueryNodes.FirstOrDefault();
                            if (firstQueryNode != null)
                            {
                                // The result is the first child of the first matching element, not
                                // the element itself; a matching element with no children yields
                                // null.
                                emptyQueryNode = firstQueryNode.FirstChild;
                            }
                        }

                    }
                }
                catch (Exception _ex)
                {
                    // Parse errors are logged together with the input and swallowed, so the caller
                    // only sees null.
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.Ξ(), ExportStrings.Ο(), input, _ex.Message);
                }
                return emptyQueryNode;
            }

            /// <summary>
            /// Method to Create Query
            /// </summary>
            /// <param name="leftQ"></param>
            /// <param name="rightQ"></param>
            /// <returns></returns>
            private string MergeXmlFragments(string leftQ, string rightQ)
            {
                // The left part is parsed first and the right part only if the left succeeded, so
                // a bad left part also leaves newQueryNode2 null.
                XmlNode newQueryNode = null;
                XmlNode newQueryNode2 = null;
                try
                {
                    newQueryNode = GetQueryNode(leftQ);
                    if (newQueryNode != null)
                    {
                        newQueryNode2 = GetQueryNode(rightQ);
                    }
                    // If either part failed to parse, the unmerged right-hand string, the filter,
                    // is returned and the view's query is dropped.
                    if (newQueryNode2 != null)
                    {
                        // A new document gets two nested fixed elements; both nodes are
                        // deep-imported into the inner one, left first, because
                        // XmlNode.AppendChild throws for nodes owned by a different XmlDocument.
                        XmlDocument creqdoc = new XmlDocument();
                        XmlElement ele1 = creqdoc.CreateElement(ExportStrings.abk());
                        XmlElement ele2 = creqdoc.CreateElement(ExportStrings.Ι());
                        XmlNode inode1 = creqdoc.ImportNode(newQueryNode, true);
                        XmlNode inode2 = creqdoc.ImportNode(newQueryNode2, true);
                        creqdoc.AppendChild(ele1);
                        ele1.AppendChild(ele2);
                        ele2.AppendChild(inode1);
                        ele2.AppendChild(inode2);
                        // Only the outer element's XML is returned, and it contains both imported
                        // nodes in order.
                        return ele1.OuterXml;
                    }
                    return rightQ;
                }
                catch (Exception ex) { ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.Κ(), ex.Message); }
                // Any exception is logged and the filter string is returned, the same outcome as a
                // failed parse.
                return rightQ;
            }

            /// <summary>
            /// Identifies this handler as the folder kind.
            /// </summary>
            public ListItemExportHandlerType HandlerType => ListItemExportHandlerType.Folder;

            /// <summary>
            /// Method to Prepare the Query using RunnerCore
            /// </summary>
            /// <param name="runnerCore"></param>
            /// <param name="sourceList"></param>
            /// <param name="view"></param>
            /// <param name="destinationUrl"></param>
            /// <param name="parentENodePath"></param>
            public void Prepare(ListExporter runnerCore, DocumentEntry sourceList, ClientView view, string destinationUrl, string parentENodePath)
            {
                // Unlike the file handler, this also stores listUrl, sourceId and
                // destinationFolder; Export passes destinationFolder to ExportItem as the target.
                runner = runnerCore;
                listUrl = sourceList.GetUrl();
                destinationFolder = destinationUrl;
                sourceId = sourceList.GetId();
                slSP2010 = sourceList;
                sourceContext = slSP2010.GetContext();
                nodePath = parentENodePath;
                // A null view keeps viewId and sourceView as they were, so GetQueryString then
                // uses the no-view queries.
                if (view != null)
                {
                    viewId = view.GetId();
                    sourceView = view;
                }
                // As in the file handler, the filter comes from the exporter's ListUrl.
                qString = runner.ListUrl;
            }

            /// <summary>
            /// Method to Get Query String
            /// </summary>
            /// <param name="query"></param>
            /// <returns></returns>
            public IQueryString GetQueryString(ref IQueryString query)
            {
                // Chooses a query in the same shape as the file handler, but with a different
                // prefix before filters and a different query for the first legacy field probe.
                if ((int)sourceContext.GetVersion().GetServerVersion() >= 2)
                {
                    if (viewId.Equals(System.Guid.Empty))
                    {
                        if (string.IsNullOrEmpty(qString))
                        {
                            // With no view and no filter, the same fixed query as the file handler
                            // is used.
                            query.SetQuery(ExportStrings.Δ());
                        }
                        else
                        {
                            // A filter is appended after a prefix that differs from the unfiltered
                            // query, unlike the file handler, which uses one string for both.
                            query.SetQuery(ExportStrings.И() + qString);
                        }
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(qString))
                        {
                            // With a view and no filter, the view's own query and field set are
                            // used.
                            query.SetQuery(sourceView.GetViewQuery().GetQueryXml());
                            query.SetViewFields(sourceView.GetViewFields());
                        }
                        else
                        {
                            // Merging goes through MergeXmlFragments; if either side fails to
                            // parse, only the filter follows the prefix.
                            query.SetQuery(ExportStrings.И() + MergeXmlFragments(sourceView.GetViewQuery().GetQueryXml(), qString));
                            query.SetViewFields(sourceView.GetViewFields());
                        }
                    }
                }
                else
                {
                    if (viewId.Equals(System.Guid.Empty))
                    {
                        if (string.IsNullOrEmpty(qString))
                        {
                            // Same field probe as the file handler, but the first field found
                            // selects a query specific to this handler; the second field shares
                            // the file handler's query.
                            if (slSP2010.GetFields().Find(ExportStrings.Ε()) != null)
                            {
                                query.SetQuery(ExportStrings.Й());
                            }
                            else if (slSP2010.GetFields().Find(ExportStrings.Η()) != null)
                            {
                                query.SetQuery(ExportStrings.Θ());
                            }
                            else
                            {
                                // When neither field exists the query becomes an empty string.
                                query.SetQuery(string.Empty);
                            }
                        }
                        else
                        {
                            // Legacy servers take the filter unprefixed.
                            query.SetQuery(qString);
                        }
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(qString))
                        {
                            query.SetQuery(sourceView.GetViewQuery().GetQueryXml());
                            query.SetViewFields(sourceView.GetViewFields());
                        }
                        else
                        {
                            // The legacy merge result is used without any prefix.
                            query.SetQuery(MergeXmlFragments(sourceView.GetViewQuery().GetQueryXml(), qString));
                            query.SetViewFields(sourceView.GetViewFields());
                        }
                    }

                }
                return query;
            }

            /// <summary>
            /// Method to Export the Folder
            /// </summary>
            /// <param name="itemResult"></param>
            public void Export(IItemResult itemResult)
            {
                // flag records success for the finally block; only an exception while loading or
                // exporting the item sets it false, which makes the finally call
                // WriteCompletedItem.
                bool flag = true;
                // The request type that gets traced depends on whether the cache-based traverser
                // is enabled.
                RequestType requestType = runner.ExportSettings.UseCacheBasedTraverser ? (RequestType)28 : (RequestType)8;

                // Skipped results are never loaded: the exporter's current paths, created date and
                // status are taken from the result and a summary row is written.
                if (itemResult.IsSkipped())
                {
                    runner.ListRootUrl = itemResult.Path();
                    runner.CurrentSourcePath = itemResult.Path();
                    // The target path is cleared because a skipped item has no destination.
                    runner.CurrentTargetPath = "";
                    runner.CurrentCreatedDate = itemResult.CreatedDateTime();
                    runner.StatusText = ExportStrings.Ί();
                    runner.StatusDetail = ExportStrings.Ό();
                    runner.WriteItemSummary();

                    // With buffering off, the request is traced before returning; with it on, the
                    // method simply ends with no trace.
                    if (!runner.IsBufferingEnabled)
                    {
                        runner.SourceContext.RequestManager.Trace(requestType);

                        return;
                    }
                }
                else
                {
                    try
                    {
                        flag = true;

                        // Runs only on the first non-skipped call: progress is reset and the total
                        // set from the result's item count; folderItem++ stores 0 in
                        // CompletedWeight and then makes folderItem 1, so later calls skip this
                        // block.
                        if (folderItem == 0)
                        {
                            runner.CompletedWeight = 0;
                            // The cast throws if the result is not an ItemResultWithIndex, and the
                            // outer catch only logs it.
                            runner.TotalWeight = ((ItemResultWithIndex)itemResult).ItemsCount();
                            runner.CompletedWeight = folderItem++;
                        }

                        // Without buffering, a non-skipped result is traced and not exported here.
                        if (!runner.IsBufferingEnabled)
                        {
                            runner.SourceContext.RequestManager.Trace(requestType);

                            return;
                        }

                        // Only folder results go on to be loaded and exported.
                        if (!itemResult.IsFolderResult())
                        {
                            return;
                        }

                        ExportBatch itemDocument = null;

                        try
                        {
                            // Legacy servers load the item from the result's raw XML node; newer
                            // ones load it from name, path, id and the form-field dictionary.
                            if ((int)slSP2010.GetContext().GetVersion().GetServerVersion() < 2)
                            {
                                itemDocument = slSP2010.LoadLegacyItem((XmlNode)itemResult.SourceItem());
                            }
                            else
                            {
                                itemDocument = slSP2010.LoadItem(itemResult.Name(), itemResult.Path(), itemResult.ItemId(), (Dictionary<string, object>)itemResult.FormFields());
                            }
                            // Only a loaded batch whose XML is valid counts as processed;
                            // otherwise a message is logged and nothing is exported.
                            if (itemDocument != null && itemDocument.XmlValid())
                            {
                                runner.ProcessedCount++;
                                // An audit entry for the exporter's key, scope and profile id is
                                // recorded between Begin and End.
                                ExportAudit.Begin();
                                ExportAudit.Record(runner.AuditKey, runner.AuditScope, runner.ExportSettings.GetProfileId());
                                ExportAudit.End();

                                // The state is formatted from the parent node path and
                                // folderIndex, which is pre-incremented, so each folder this
                                // handler exports gets the next number.
                                string traverserState = String.Format(ExportStrings.acc(), nodePath, ++folderIndex);

                                // A false return from ExportItem adds one unit to CompletedWeight
                                // and calls ExportToFile; a true return does neither here.
                                if (!runner.ExportItem(itemResult.Path(), destinationFolder, runner.ExportSettings.FolderOptions.ImportWithFolderStructure, 1, itemDocument, sourceView, new ExportState(traverserState)))
                                {
                                    runner.CompletedWeight += 1;
                                    runner.ExportToFile();
                                }
                            }
                            else
                            {
                                ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.Г(), ExportStrings.Д());
                            }
                        }
                        catch (Exception ex)
                        {
                            // On failure the status code is set to -11, with the exception message
                            // as the detail.
                            flag = false;

                            runner.StatusCode = -11;
                            runner.StatusText = ExportStrings.Е();
                            runner.StatusDetail = ex.Message;
                            ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.Г(), ex.Message);
                        }
                        finally
                        {
                            // The batch is disposed whether export succeeded or threw, and the
                            // local is cleared.
                            if (itemDocument != null)
                            {
                                itemDocument.Dispose();
                                itemDocument = null;
                            }
                            // Only failed items are written as completed here; successful ones are
                            // left to ExportItem and ExportToFile.
                            if (!flag)
                            {
                                runner.WriteCompletedItem();
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Errors outside item loading, such as a failed cast in the progress
                        // setup, are only logged and leave the status untouched.
                        ExportLogger.GetLogger().WriteToLog(ExportStrings.Ж(), ExportStrings.З(), ex.Message);
                    }
                }
            }
        }

        /// <summary>
        /// File specific export writer.
        /// </summary>
        internal partial class FileExportWriter : ExportWriter
        {
            /// <summary>
            /// Keeps the exporter whose settings, status fields and helper methods every path and
            /// write step below uses.
            /// </summary>
            internal FileExportWriter(ListExporter e)
            {
                exporter = e;
            }

            /// <summary>
            /// Plain-file output opens no package, so this does nothing.
            /// </summary>
            public void OpenOrCreate(string packagePath)
            {
            }

            /// <summary>
            /// Holds nothing to release.
            /// </summary>
            public void Dispose()
            {
            }

            /// <summary>
            /// Method to Prepare Attachment Export
            /// </summary>
            /// <param name="absoluteDestinationPath"></param>
            /// <param name="sourceItemInstance"></param>
            /// <param name="fileName"></param>
            /// <returns></returns>
            public string PrepareAttachmentExport(string absoluteDestinationPath, ExportJob sourceItemInstance, string fileName)
            {
                // Returns an empty path and prepares no target for attachments.
                return string.Empty;
            }

            public bool WriteAttachmentStream(string filePath, object sourceFileObject, out bool writeNew, DateTime createdDate, DateTime modifiedDate)
            {
                // Reports success with writeNew false and writes no data.
                writeNew = false;
                return true;
            }

            /// <summary>
            /// Zipping is not done by this writer, so this does nothing.
            /// </summary>
            public void ZipExportedFiles(string absoluteDestinationPath)
            {
            }

            /// <summary>
            /// Method to Prepare Export
            /// </summary>
            /// <param name="absoluteDestinationPath"></param>
            /// <param name="sourceFileInstance"></param>
            /// <param name="version"></param>
            /// <param name="CreateVersionFolder"></param>
            /// <param name="doesMHTNeeded"></param>
            /// <returns></returns>
            public string PrepareExport(string absoluteDestinationPath, AttachmentItem sourceFileInstance, IFileVersion version, bool CreateVersionFolder, bool doesMHTNeeded)
            {
                // Stays empty if an exception occurs before a path is built; the catch logs the
                // error and returns whatever had been set.
                string result = string.Empty;

                try
                {
                    if (CreateVersionFolder)//CreateVersionFolder has been passed to avoid ambiguity when version is null 
                    {
                        string _versionFolderName = string.Empty;
                        if (version == null)
                        {
                            // With no version object, the folder name comes from the item's own
                            // version; otherwise from the given version's id.
                            _versionFolderName = exporter.BuildVersionFolderPath(sourceFileInstance, sourceFileInstance.GetVersion().ToString());
                        }
                        else
                        {
                            _versionFolderName = exporter.BuildVersionFolderPath(sourceFileInstance, version.GetId().ToString());
                        }
                        // absoluteDestinationPath now includes the version folder, so every later
                        // step, masking included, works inside it.
                        absoluteDestinationPath = Path.Combine(absoluteDestinationPath, _versionFolderName);

                        // The version folder is created when missing, so the file can be written
                        // straight into it.
                        if (!DirectoryHelper.Exists(absoluteDestinationPath))
                        {
                            DirectoryHelper.CreateDirectory(absoluteDestinationPath);
                        }

                        string _fileName = string.Empty;
                        // Name rules in order: if the κ property equals the λ value, the name
                        // comes from the μ property; otherwise a URL ending in the Б string with
                        // doesMHTNeeded set gets the В string in place of its extension; otherwise
                        // the URL's file name is used.
                        if (version != null && version.GetFile().GetProperties()[ExportStrings.κ()] != null)
                        {
                            if (version.GetFile().GetProperties()[ExportStrings.κ()].ToString().Equals(ExportStrings.λ()))
                            {
                                // Joining GetFileNameWithoutExtension and GetExtension drops the
                                // directory part, e.g. "a/b/report.docx" becomes "report.docx".
                                _fileName = Path.GetFileNameWithoutExtension(version.GetFile().GetProperties()[ExportStrings.μ()].ToString()) + Path.GetExtension(version.GetFile().GetProperties()[ExportStrings.μ()].ToString());
                            }
                            else if (version.GetFile().FileFullURL().EndsWith(ExportStrings.Б(), StringComparison.InvariantCultureIgnoreCase) & doesMHTNeeded)
                            {
                                // The URL's extension is dropped and the В string appended in its
                                // place.
                                _fileName = Path.GetFileNameWithoutExtension(version.GetFile().FileFullURL()) + ExportStrings.В();
                            }
                            else
                            {
                                _fileName = Path.GetFileName(version.GetFile().FileFullURL());
                            }
                        }
                        else if (sourceFileInstance.GetProperties()[ExportStrings.κ()] != null && sourceFileInstance.GetProperties()[ExportStrings.κ()].ToString().Equals(ExportStrings.λ()))
                        {
                            _fileName = Path.GetFileNameWithoutExtension(sourceFileInstance.GetProperties()[ExportStrings.μ()].ToString()) + Path.GetExtension(sourceFileInstance.GetProperties()[ExportStrings.μ()].ToString());
                        }
                        else if (sourceFileInstance.FileFullURL().EndsWith(ExportStrings.Б(), StringComparison.InvariantCultureIgnoreCase) & doesMHTNeeded)
                        {
                            _fileName = Path.GetFileNameWithoutExtension(sourceFileInstance.FileFullURL()) + ExportStrings.В();
                        }
                        else
                        {
                            _fileName = Path.GetFileName(sourceFileInstance.FileFullURL());
                        }
                        // The chosen name is placed inside the version folder.
                        result = Path.Combine(absoluteDestinationPath, _fileName);
                    }
                    else
                    {
                        // Without a version folder, VersionFileOption yields a generated name plus
                        // the source's extension; when it is off, the plain name rules are used in
                        // the destination directory.
                        if (exporter.ExportSettings.FileOptions.VersionFileOption)
                        {
                            string tempFileName = string.Empty;
                            string tempFileExtension = string.Empty;

                            if (version != null && version.GetFile().GetProperties()[ExportStrings.κ()] != null)
                            {
                                if (version.GetFile().GetProperties()[ExportStrings.κ()].ToString().Equals(ExportStrings.λ()))
                                {
                                    // Only the extension is taken here, and the Б/doesMHTNeeded
                                    // rule is not applied, so the original extension is kept.
                                    tempFileExtension = Path.GetExtension(version.GetFile().GetProperties()[ExportStrings.μ()].ToString());
                                }
                                else
                                {
                                    tempFileExtension = Path.GetExtension(version.GetFile().FileFullURL());
                                }
                            }
                            else if (sourceFileInstance.GetProperties()[ExportStrings.κ()] != null && sourceFileInstance.GetProperties()[ExportStrings.κ()].ToString().Equals(ExportStrings.λ()))
                            {
                                tempFileExtension = Path.GetExtension(sourceFileInstance.GetProperties()[ExportStrings.μ()].ToString());
                            }
                            else
                            {
                                tempFileExtension = Path.GetExtension(sourceFileInstance.FileFullURL());
                            }

                            // The extension found above is appended to the name returned by
                            // BuildVersionFileName.
                            tempFileName = exporter.BuildVersionFileName(sourceFileInstance, version) + tempFileExtension;
                            result = Path.Combine(absoluteDestinationPath, tempFileName);
                        }
                        else
                        {
                            string tempFileName = string.Empty;
                            // Same name rules as in the version-folder branch, without any folder.
                            if (version != null && version.GetFile().GetProperties()[ExportStrings.κ()] != null)
                            {
                                if (version.GetFile().GetProperties()[ExportStrings.κ()].ToString().Equals(ExportStrings.λ()))
                                {
                                    tempFileName = Path.GetFileNameWithoutExtension(version.GetFile().GetProperties()[ExportStrings.μ()].ToString()) + Path.GetExtension(version.GetFile().GetProperties()[ExportStrings.μ()].ToString());
                                }
                                else if (version.GetFile().FileFullURL().EndsWith(ExportStrings.Б(), StringComparison.InvariantCultureIgnoreCase) & doesMHTNeeded)
                                {
                                    tempFileName = Path.GetFileNameWithoutExtension(version.GetFile().FileFullURL()) + ExportStrings.В();
                                }
                                else
                                {
                                    tempFileName = Path.GetFileName(version.GetFile().FileFullURL());
                                }
                            }
                            else if (sourceFileInstance.GetProperties()[ExportStrings.κ()] != null && sourceFileInstance.GetProperties()[ExportStrings.κ()].ToString().Equals(ExportStrings.λ()))
                            {
                                tempFileName = Path.GetFileNameWithoutExtension(sourceFileInstance.GetProperties()[ExportStrings.μ()].ToString()) + Path.GetExtension(sourceFileInstance.GetProperties()[ExportStrings.μ()].ToString());
                            }
                            else if (sourceFileInstance.FileFullURL().EndsWith(ExportStrings.Б(), StringComparison.InvariantCultureIgnoreCase) & doesMHTNeeded)
                            {
                                tempFileName = Path.GetFileNameWithoutExtension(sourceFileInstance.FileFullURL()) + ExportStrings.В();
                            }
                            else
                            {
                                tempFileName = Path.GetFileName(sourceFileInstance.FileFullURL());
                            }
                            result = Path.Combine(absoluteDestinationPath, tempFileName);
                        }
                    }

                    // Masking applies only when the computed path already exists and
                    // FileMaskingOption is on; the name is then replaced by GetTagName's result
                    // plus the source extension, in the same directory.
                    if (FileHelper.Exists(result) && exporter.ExportSettings.FileOptions.FileMaskingOption)
                    {
                        string newTag = "";
                        string _tempFileExtension = string.Empty;
                        if (version != null && version.GetFile().GetProperties()[ExportStrings.κ()] != null)
                        {
                            if (version.GetFile().GetProperties()[ExportStrings.κ()].ToString().Equals(ExportStrings.λ()))
                            {
                                _tempFileExtension = Path.GetExtension(version.GetFile().GetProperties()[ExportStrings.μ()].ToString());
                            }
                            else
                            {
                                _tempFileExtension = Path.GetExtension(version.GetFile().FileFullURL());
                            }
                        }
                        else if (sourceFileInstance.GetProperties()[ExportStrings.κ()] != null && sourceFileInstance.GetProperties()[ExportStrings.κ()].ToString().Equals(ExportStrings.λ()))
                        {
                            _tempFileExtension = Path.GetExtension(sourceFileInstance.GetProperties()[ExportStrings.μ()].ToString());
                        }
                        else
                        {
                            _tempFileExtension = Path.GetExtension(sourceFileInstance.FileFullURL());
                        }
                        // GetTagName gets the current full path, which feeds its file-name
                        // placeholder and its uniqueness check.
                        newTag = GetTagName(sourceFileInstance, version, result, string.Empty);
                        // An empty tag leaves only the extension, e.g. "" with ".docx" gives
                        // ".docx".
                        result = Path.Combine(absoluteDestinationPath, $"{newTag}{_tempFileExtension}");
                    }
                    // The final path is stored on the exporter only when no exception occurred.
                    exporter.ExportedFilePath = result;
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.А(), ExportStrings.І(), ex.Message);
                }
                return result;
            }

            /// <summary>
            /// Method to Write Stream
            /// </summary>
            /// <param name="filePath"></param>
            /// <param name="sourceFileObject"></param>
            /// <returns></returns>
            public bool WriteStream(string filePath, object sourceFileObject, out bool result, DateTime createdDate, DateTime modifiedDate)
            {
                // Writes when the target is absent or overwriting is allowed; otherwise the file
                // is counted as skipped, with status 2, and result set to false.
                try
                {
                    if (!FileHelper.Exists(filePath) || exporter.ExportSettings.FileOptions.FileOverWriteOption)//FileOverWriteOption - To visually differentiate it from FileMaskingOption
                    {
                        result = exporter.SaveFileContent(filePath, sourceFileObject, createdDate, modifiedDate, null);
                    }
                    else
                    {
                        result = false;
                        exporter.SkippedCount++;
                        exporter.StatusCode = 2;
                        exporter.StatusText = ExportStrings.ω();
                    }
                    // When the write failed or was skipped and the exporter's
                    // isFileExistsForExportedVersion flag is set, the file at filePath is deleted
                    // and the flag reset.
                    if (!result && exporter.isFileExistsForExportedVersion)
                    {
                        exporter.DeleteExistingFile(filePath);
                        exporter.isFileExistsForExportedVersion = false;
                    }
                }
                catch (Exception ex)
                {
                    // Exceptions report false; the out value is assigned on every path before the
                    // return.
                    result = false;
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.А(), ExportStrings.ϋ(), ex.Message);
                }
                return result;
            }

            /// <summary>
            /// Method To Get TagName For FileMasking
            /// </summary>
            /// <param name="sourceFileInstance"></param>
            /// <param name="fileVersion"></param>
            /// <param name="fileName"></param>
            /// <param name="versionFolderName"></param>
            /// <returns></returns>
            public string GetTagName(AttachmentItem sourceFileInstance, IFileVersion fileVersion, string fileName, string versionFolderName)
            {
                // Returns an empty string when no alternate-name pattern is configured or when any
                // step throws.
                string result = string.Empty;
                try
                {
                    // The pattern is filled by plain string replacement, one placeholder at a time
                    // and in this order, so an inserted value containing a later placeholder would
                    // be replaced as well.
                    if (!string.IsNullOrEmpty(exporter.ExportSettings.FileOptions.AlternateFileName))
                    {
                        result = exporter.ExportSettings.FileOptions.AlternateFileName;
                        // Every date placeholder uses the same format string.
                        result = result.Replace(ExportStrings.Σ(), DateTime.Now.ToString(ExportStrings.Τ()));
                        result = result.Replace(ExportStrings.Υ(), exporter.ExportSettings.GetProfileName());
                        // A new Guid per call makes names differ between calls.
                        result = result.Replace(ExportStrings.β(), Guid.NewGuid().ToString(ExportStrings.γ()));
                        result = result.Replace(ExportStrings.Π(), sourceFileInstance.GetParentList().GetTitle());
                        result = result.Replace(ExportStrings.Φ(), sourceFileInstance.GetCreated().ToString(ExportStrings.Τ()));
                        result = result.Replace(ExportStrings.Ψ(), sourceFileInstance.GetModified().ToString(ExportStrings.Τ()));
                        // Author and editor pass through ConvertEmailToLogin before insertion.
                        result = result.Replace(ExportStrings.δ(), exporter.ConvertEmailToLogin(sourceFileInstance.GetAuthor()));
                        result = result.Replace(ExportStrings.ε(), exporter.ConvertEmailToLogin(sourceFileInstance.GetEditor()));
                        result = result.Replace(ExportStrings.ζ(), sourceFileInstance.GetId().ToString());
                        // The file-name placeholder takes the current path's name without its
                        // extension.
                        result = result.Replace(ExportStrings.Ω(), Path.GetFileNameWithoutExtension(fileName));
                        // The version placeholder comes from the item's own version when no
                        // version object is given, otherwise from that version's id.
                        if (fileVersion == null)
                        {
                            result = result.Replace(ExportStrings.Ϊ(), sourceFileInstance.GetVersion().ToString());
                        }
                        else
                        {
                            result = result.Replace(ExportStrings.Ϊ(), fileVersion.GetId().ToString());
                        }
                        // The folder placeholder takes the part of the item URL's directory after
                        // the last ι separator; if the separator is absent, LastIndexOf gives -1
                        // and the whole directory string is used.
                        if (result.Contains(ExportStrings.θ()))
                        {
                            string tagFolderName = Path.GetDirectoryName(sourceFileInstance.GetUrl());
                            result = result.Replace(ExportStrings.θ(), tagFolderName.Substring(tagFolderName.LastIndexOf(ExportStrings.ι()) + 1));
                        }
                        // The counter placeholder is first swapped for a fixed marker, and numbers
                        // from 1 upward are then tried until the built path does not exist; e.g.
                        // if the names with 1 and 2 exist, 3 is chosen.
                        if (result.Contains(ExportStrings.Ϋ()))
                        {
                            // The extension is worked out with the same rules as in PrepareExport,
                            // so the existence check looks at the name that will actually be
                            // written.
                            string _tempFileExtension = string.Empty;
                            if (fileVersion != null && fileVersion.GetFile().GetProperties()[ExportStrings.κ()] != null)
                            {
                                if (fileVersion.GetFile().GetProperties()[ExportStrings.κ()].ToString().Equals(ExportStrings.λ()))
                                {
                                    _tempFileExtension = Path.GetExtension(fileVersion.GetFile().GetProperties()[ExportStrings.μ()].ToString());
                                }
                                else
                                {
                                    _tempFileExtension = Path.GetExtension(fileVersion.GetFile().FileFullURL());
                                }
                            }
                            else if (sourceFileInstance.GetProperties()[ExportStrings.κ()] != null && sourceFileInstance.GetProperties()[ExportStrings.κ()].ToString().Equals(ExportStrings.λ()))
                            {
                                _tempFileExtension = Path.GetExtension(sourceFileInstance.GetProperties()[ExportStrings.μ()].ToString());
                            }
                            else
                            {
                                _tempFileExtension = Path.GetExtension(sourceFileInstance.FileFullURL());
                            }
                            int count = 1;
                            result = result.Replace(ExportStrings.Ϋ(), ExportStrings.ά());
                            string tempResult = result.Replace(ExportStrings.ά(), count.ToString());
                            // The Ќ format joins the directory of fileName, the candidate name and
                            // the extension into the path that gets checked.
                            string tempFileName = string.Format(ExportStrings.Ќ(), Path.GetDirectoryName(fileName), tempResult, _tempFileExtension);
                            while (FileHelper.Exists(tempFileName))
                            {
                                count += 1;
                                tempResult = result.Replace(ExportStrings.ά(), count.ToString());
                                tempFileName = string.Format(ExportStrings.Ќ(), Path.GetDirectoryName(fileName), tempResult, _tempFileExtension);
                            }
                            // Only the name with its number is returned, not the directory or
                            // extension.
                            result = tempResult;
                        }
                    }
                }
                catch (Exception ex) { ExportLogger.GetLogger().WriteToLog(ExportStrings.Ў(), ExportStrings.Џ(), ex.Message); }
                return result;
            }
        }

        /// <summary>
        /// Zip package writer for exported files.
        /// </summary>
        internal partial class ZipExportWriter : ExportWriter
        {
            /// <summary>
            /// Timestamps default to construction time; the package and entry fields start empty.
            /// </summary>
            internal ZipExportWriter(ListExporter e)
            {
                createdDate = DateTime.Now;
                modifiedDate = DateTime.Now;
                packageName = string.Empty;
                entryName = string.Empty;
                entryPath = string.Empty;
                exporter = e;
            }

            /// <summary>
            /// Both branches open in Update mode, which creates the archive when it is absent; the
            /// branch only changes the logged message.
            /// </summary>
            public void OpenOrCreate(string destinationPackagePath)
            {
                try
                {
                    if (FileHelper.Exists(destinationPackagePath))
                    {
                        ExportLogger.GetLogger().WriteToLog(ExportStrings.Ј(), ExportStrings.Љ(), ExportStrings.Є(), destinationPackagePath);
                        archive = ZipFile.Open(destinationPackagePath, ZipArchiveMode.Update);
                    }
                    else
                    {
                        ExportLogger.GetLogger().WriteToLog(ExportStrings.Ј(), ExportStrings.Љ(), ExportStrings.Њ(), destinationPackagePath);
                        archive = ZipFile.Open(destinationPackagePath, ZipArchiveMode.Update);
                    }
                    // The path is kept for Dispose, which applies the timestamps to it.
                    packageName = destinationPackagePath;
                }
                catch (Exception ex)
                {
                    // On failure the status code is set to -7 and archive is not assigned.
                    exporter.StatusCode = -7;
                    exporter.StatusDetail = ExportStrings.Ћ();
                    exporter.StatusText = ExportStrings.ς();
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.ί(), ExportStrings.Љ(), ex.Message);
                }
            }

            /// <summary>
            /// The archive is disposed before the dates are set, because disposing it writes the
            /// zip to disk and would change its last write time afterwards.
            /// </summary>
            public void Dispose()
            {
                try
                {
                    if (archive != null)
                    {
                        archive.Dispose();
                        archive = null;
                    }
                    // Each date is applied only when its retain option is on, using the
                    // createdDate and modifiedDate values this writer holds, which start at
                    // construction time.
                    if (exporter.ExportSettings.FileOptions.RetainCreatedDate)
                    {
                        DirectoryHelper.SetCreationTime(packageName, createdDate);
                    }
                    if (exporter.ExportSettings.FileOptions.RetainModifiedDate)
                    {
                        FileHelper.SetLastWriteTime(packageName, modifiedDate);
                    }
                }
                catch (Exception ex) { ExportLogger.GetLogger().WriteToLog(ExportStrings.ί(), ExportStrings.Ї(), ex.Message); }
            }
        }
    }
}
