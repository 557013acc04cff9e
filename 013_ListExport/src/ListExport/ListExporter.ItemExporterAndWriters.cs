/*
 * Exports document library items to local storage, either as loose files in a folder or as parts
 * inside a single package file. ItemExporter is prepared once with the runner, source list, view
 * and destination. It builds the item query from the view and any explicit query, and for each
 * item passed in by a listener it loads the document record and hands it to the runner's
 * ExportItem. FileStreamWriter and FileNameResolver both implement IArchiveWriter: the first
 * resolves names to paths on disk, the second to part URIs in an open package, renaming through a
 * tag template when a target exists and masking is on. Both writers report back through the owning
 * ListExporter's status code, status text, skipped count and DestinationPath.
 */
namespace ListExport
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Xml;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.SPListX.Exporting.ProcessManagement;
    using ExportModel;

    /// <summary>
    /// Class which deals with file download operations for the given list item.
    /// </summary>
    public partial class ListExporter : ExportJobBase, IMetadataTracker, ExportHostModel.IExportCallbacks
    {
        #region Platform Specific Class

        /// <summary>
        /// Class which exports item(s).
        /// </summary>
        private partial class ItemExporter : IListItemExportHandler
        {
            #region Constructor

            /// <summary>
            /// Sets the defaults for a handler used before Prepare: no view (Guid.Empty), no
            /// explicit query and a prepareStep of 0. A prepareStep of 0 makes the first Export
            /// call run the one-time progress setup.
            /// </summary>
            public ItemExporter()
            {
                parentNodePath = string.Empty;
                viewGuid = Guid.Empty;
                explicitPath = string.Empty;
                prepareStep = 0;
            }

            #endregion

            /// <summary>
            /// Wraps the raw query fragment between two string-table texts so it parses as one XML
            /// document. It then finds the first direct child of that root whose name matches the
            /// query element name, ignoring case, and returns that element's first child. Returns
            /// null for null or empty input, when nothing matches, or when parsing fails; a failure
            /// is logged with the input and the exception message.
            /// </summary>
            private XmlNode ExtractQueryNode(string editProperties)
            {
                // ---------------------- Method Scope Variable Declaration ---------------------- //
                XmlNode properties = null;

                try
                {
                    // Empty input skips parsing entirely and reaches the final return, which
                    // yields null.
                    if (!string.IsNullOrEmpty(editProperties))
                    {
                        XmlDocument xd = new XmlDocument();
                        // The prefix and suffix give fragments made of several sibling elements a
                        // single root. LoadXml throws on malformed text, which the catch below
                        // turns into a null result.
                        xd.LoadXml(StringTable.ReadText051() + editProperties + StringTable.ReadText052());
                        // Only direct children of the wrapper root are examined, so a matching
                        // element nested deeper is not found. The query is lazy, so Count and
                        // FirstOrDefault each enumerate the children.
                        IEnumerable<XmlNode> prpElements = xd.FirstChild.ChildNodes.Cast<XmlNode>().Where(element => element.Name.Equals(StringTable.ReadText037(), StringComparison.InvariantCultureIgnoreCase));
                        int count = prpElements.Count();
                        if (count > 0)
                        {
                            XmlNode element = prpElements.FirstOrDefault();

                            if (element != null)
                            {
                                // The matched element's first child is returned, which may be a
                                // text node, or null when the element is empty.
                                properties = element.FirstChild;
                            }
                        }
                        return properties;
                    }
                }
                catch (Exception ex)
                {
                    // After logging, control falls through to the last return, and properties is
                    // still null because the exception happened before it was assigned.
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText053(), StringTable.ReadText054(), new object[] { editProperties, ex.Message });
                }
                return properties;
            }

            /// <summary>
            /// Merges the query of the view with the explicit query.
            /// </summary>
            /// <param name="viewQuery">Query of the view</param>
            /// <param name="explicitQuery">Explicit query</param>
            /// <returns>Merged query if both queries hold a query node else the explicit query</returns>
            private string MergeXmlNodes(string viewQuery, string explicitQuery)
            {
                // Both start null so that a missing view node leaves explicitNode null as well,
                // and the explicit query is returned untouched.
                XmlNode viewNode = null;
                XmlNode explicitNode = null;

                try
                {
                    // The explicit query is parsed only when the view yields a node, because a
                    // merge needs both sides.
                    viewNode = ExtractQueryNode(viewQuery);
                    if (viewNode != null)
                    {
                        explicitNode = ExtractQueryNode(explicitQuery);
                    }
                    if (explicitNode != null)
                    {
                        // Builds a fresh document with a root named like the query element,
                        // holding a group element with both conditions. For example, if the view's
                        // query element holds condition V and the explicit one holds E, the result
                        // is root > group > V, E.
                        XmlDocument document = new XmlDocument();
                        XmlElement root = document.CreateElement(StringTable.ReadText037());
                        XmlElement group = document.CreateElement(StringTable.ReadText049());
                        // ImportNode with deep set to true copies each node and its children into
                        // this document. Appending a node owned by another XmlDocument throws, so
                        // the import is required.
                        XmlNode importedViewNode = document.ImportNode(viewNode, true);
                        XmlNode importedExplicitNode = document.ImportNode(explicitNode, true);
                        // The view condition is appended before the explicit one, which fixes
                        // their order inside the group.
                        document.AppendChild(root);
                        root.AppendChild(group);
                        group.AppendChild(importedViewNode);
                        group.AppendChild(importedExplicitNode);
                        return root.OuterXml;
                    }
                    // When either side lacks a query node, the explicit query is returned as given
                    // and the view's own filter is not included.
                    return explicitQuery;
                }
                catch (Exception ex)
                {
                    // On any failure the error is logged and the explicit query is used on its
                    // own.
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText039(), StringTable.ReadText050(), ex.Message);
                }
                return explicitQuery;
            }

            /// <summary>
            /// Type of the list item export handler.
            /// </summary>
            public ListItemExportHandlerType HandlerType
            {
                // Always reports File, so the runner treats this handler as one that exports
                // documents.
                get
                {
                    return ListItemExportHandlerType.File;
                }
            }

            #region ------------------- IE.Export Method ---------------------

            /// <summary>
            /// Method which exports file from SharePoint document library into 
            /// local machine folder.
            /// </summary>
            /// <param name="itemResult">Instance which has information about the item</param>
            public void Export(ExportItemResult itemResult)
            {
                // Verifying whether the cancel option has been clicked by the end user.
                if (itemResult.IsCancelled())
                {
                    // A cancelled item returns before any progress counter or shared state is
                    // touched.
                    return;
                }

                // ----------------------- Method Scope Variable Declaration --------------------- //
                bool result = true;
                // Declared outside the try blocks so the inner finally can dispose it, whichever
                // way the load or export ends.
                RemoteSiteModel.DocumentRecord fileResult = null;

                try
                {
                    // result only turns false in the inner catch, and the finally uses it to
                    // decide whether to end the export.
                    result = true;

                    // ----------- This block of code is executed only once --------------- //
                    if (prepareStep == 0)
                    {
                        // Runs only on the first call, while prepareStep is 0. It resets progress
                        // and reads the total count; the cast requires itemResult to be a
                        // ListItemFileResult, and any other type throws into the outer catch. The
                        // post-increment then assigns 0 to CurrentItemIndex and makes prepareStep
                        // 1, so this block is skipped from then on.
                        runner.CurrentItemIndex = 0d;
                        runner.TotalItemCount = ((ListItemFileResult)itemResult).GetTotalCount();

                        //setting flag indicating first item version is exported.
                        runner.CurrentItemIndex = prepareStep++;
                    }

                    // Verifying whether export process can be allowed to process next request.
                    if (!runner.CanExport)
                    {
                        // When the runner cannot export yet, a ListItems request is scheduled and
                        // the method returns without exporting this item in this call.
                        runner.SourceContext.RequestManager.ScheduleRequest(RequestType.ListItems);
                        return;
                    }
                    try
                    {
                        try
                        {
                            // To stop logging server calls
                            runner.TaskRunnerEventSource.EnableServerCallLogging(false);

                            // Preparing object instance for File Result class
                            if (sourceList.GetContext().GetServerInfo().GetVersion() < MetaData.ServerVersion.SPO)
                            {
                                // Servers below the SPO version get the record built from the
                                // item's raw XML node. Newer servers get it from the item path,
                                // list id, item id and field-value dictionary. Each cast requires
                                // the matching raw data type.
                                fileResult = sourceList.LoadDocument((XmlNode)itemResult.GetRawData());
                            }
                            else
                            {
                                fileResult = sourceList.LoadDocument(itemResult.GetItemPath(), itemResult.GetListId(), itemResult.GetItemId(), (Dictionary<string, object>)itemResult.GetFieldValues());
                            }

                            // Exporting single item
                            if (fileResult.IsExportable())
                            {
                                // Only records that report themselves exportable are handed to the
                                // runner, along with the destination, item path, view id and
                                // parent node path.
                                runner.ExportItem(destinationUrl, itemResult.GetItemPath(), 1d, fileResult, viewGuid, parentNodePath);
                            }
                        }
                        catch (Exception ex)
                        {
                            // A load or export failure marks the result false and sets status -11
                            // with the exception message. It is then logged, and the finally block
                            // ends the export.
                            result = false;
                            runner.StatusCode = -11;
                            runner.StatusText = StringTable.ReadText087();
                            runner.ErrorMessage = ex.Message;

                            Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText088(), StringTable.ReadText089(), new object[] { ex.Message, ex.StackTrace });
                        }
                    }
                    finally
                    {
                        // The record is disposed in every case, success or failure, and the
                        // variable is cleared.
                        if (fileResult != null)
                        {
                            fileResult.Dispose();
                            fileResult = null;
                        }

                        if (!result)
                        {
                            // OnExportEnded runs here only after a failure; a successful item
                            // leaves the run going.
                            runner.OnExportEnded();
                        }
                    }

                    // counter for debugging.
                    if (runner.ExportedCount != 0 && runner.ExportedCount % 100 == 0)
                    {
                        // Writes a progress line every 100 exported items. The zero check keeps it
                        // quiet before anything is exported. For example, a count of 200 logs and
                        // 201 does not.
                        Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText088(), StringTable.ReadText089(), StringTable.ReadText059() + runner.ExportedCount.ToString());
                    }
                }
                catch (Exception ex)
                {
                    // Swallows anything else after logging, so the listeners that call Export
                    // never see an exception from it.
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText088(), StringTable.ReadText090(), ex.Message);
                }
            }
            #endregion

            #region ------------------- IE.GetQueryString Method ---------------------
            /// <summary>
            /// Method which returns the query object for export file.
            /// </summary>
            /// <param name="query">Instance of query for export</param>
            /// <returns>Query object with fields which has to be retrieved also their values have to fetch</returns>
            public RemoteSiteModel.ItemRequestQuery GetQueryString(ref RemoteSiteModel.ItemRequestQuery query)
            {
                // Picks the query by server version, by whether a view was set in Prepare, and by
                // whether an explicit query exists. On SPO and newer, the view-less queries and
                // the merged query get the string-table prefix ReadText045; the plain view query
                // does not. On older servers no prefix is added anywhere.
                if (sourceContext.GetServerInfo().GetVersion() >= MetaData.ServerVersion.SPO)
                {
                    // No view: the base query is the prefix alone, and an explicit query is
                    // appended to it when present.
                    if (viewGuid.Equals(Guid.Empty))
                    {
                        // This assignment is overwritten on the next line when an explicit query
                        // exists, so it only stands for the no-explicit case.
                        query.SetQuery(StringTable.ReadText045());
                        if (!string.IsNullOrEmpty(explicitPath))
                        {
                            query.SetQuery(StringTable.ReadText045() + explicitPath);
                        }
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(explicitPath))
                        {
                           // With a view and no explicit query, the view's query text and view
                           // fields are used as they are.
                           query.SetQuery(view.GetQuery().GetText());
                           query.SetViewFields(view.GetViewFields());
                        }
                        else
                        {
                            // With both a view and an explicit query, MergeXmlNodes combines them.
                            // If either lacks a query node, only the explicit query follows the
                            // prefix.
                            query.SetQuery(StringTable.ReadText045() + MergeXmlNodes(view.GetQuery().GetText(), explicitPath));
                            query.SetViewFields(view.GetViewFields());
                        }
                    }
                }
                else
                {
                    // Older servers, no view: the query depends on the explicit query or, failing
                    // that, on which fields the list has.
                    if (viewGuid.Equals(Guid.Empty))
                    {
                        if (string.IsNullOrEmpty(explicitPath))
                        {
                            // Two fields are checked in order, and the first one found chooses the
                            // query. When neither exists the query is set to an empty string.
                            if (sourceList.GetFields().FindField(StringTable.ReadStringAt16732Len18()) != null)
                            {
                                query.SetQuery(StringTable.ReadText061());
                            }
                            else if (sourceList.GetFields().FindField(StringTable.ReadStringAt2556Len14()) != null)
                            {
                                query.SetQuery(StringTable.ReadText048());
                            }
                            else
                            {
                                query.SetQuery(string.Empty);
                            }
                        }
                        else
                        {
                            // On older servers the explicit query is used verbatim, with no
                            // prefix.
                            query.SetQuery(explicitPath);
                        }
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(explicitPath))
                        {
                           query.SetQuery(view.GetQuery().GetText());
                           query.SetViewFields(view.GetViewFields());
                        }
                        else
                        {
                            // Same merge as the newer-server branch but without the prefix; view
                            // fields are taken from the view in both cases.
                            query.SetQuery(MergeXmlNodes(view.GetQuery().GetText(), explicitPath));
                            query.SetViewFields(view.GetViewFields());
                        }
                    }
                }
                // Returns the same instance that was passed by ref and changed in place.
                return query;
            }
            #endregion

            #region ------------------- IE.ExportSetup Method ---------------------
            /// <summary>
            /// Setup the up variables and preparation of the export operation 
            /// such as fields, backup settings and folder preparation.
            /// </summary>
            /// <param name="runnerCore">Exporter instance which has the current instance of the export settings</param>
            /// <param name="sourceList">Source list from which the items are exported</param>
            /// <param name="view">View of the source list</param>
            /// <param name="destinationUrl">Destination of the export</param>
            /// <param name="parentENodePath">Path of the parent node</param>
            public void Prepare(ListExporter runnerCore, RemoteSiteModel.ExportContext sourceList, RemoteSiteModel.ListViewInfo view, string destinationUrl, string parentENodePath)
            {
                // Initializing variables declared at global level.
                runner = runnerCore;
                // Prepare must run before Export or GetQueryString, since both read runner,
                // sourceList, sourceContext and the view state set here.
                this.sourceList = sourceList;
                sourceContext = this.sourceList.GetContext();
                this.destinationUrl = destinationUrl;
                parentNodePath = parentENodePath;
                // A null view leaves the previous view and viewGuid in place. On a fresh handler
                // viewGuid stays Guid.Empty, so GetQueryString takes its no-view branches.
                if (view != null)
                {
                    this.view = view;
                    viewGuid = view.GetId();
                }
                // The explicit query is copied from the runner now, so later changes on the runner
                // are not seen by this handler.
                explicitPath = runner.ExplicitPath;
            }
            #endregion
        }
        #endregion

        #region Win32 Specific Class

        /// <summary>
        /// Class which exports the items as files into a folder.
        /// </summary>
        internal partial class FileStreamWriter : IArchiveWriter
        {
            #region ------------------- Constructor -------------------
            /// <summary>
            /// Constructor for FileStreamWriter class.
            /// </summary>
            /// <param name="Win32Process"></param>
            internal FileStreamWriter(ListExporter Win32Process)
            {
                // Every setting, status field and name builder this writer uses is reached through
                // owner.
                owner = Win32Process;
            }
            #endregion
          
            #region IFileExporter Members

            #region ------------------- IFileExporter.OpenOrCreate Method --------------------
            /// <summary>
            /// Opens or creates if the file not exists.
            /// </summary>
            /// <param name="packagePath">string variable which implies the path of file</param>
            public void OpenOrCreate(string packagePath)
            {
                // No operations required in this class.
            }
            #endregion

            #region ------------------- IFileExporter.Flush & IFileExporter.Close Method---------------------
            /// <summary>
            /// Closes the opened file.
            /// </summary>           
            public void Dispose()
            {
                // No operations required in this class.
            }
            #endregion

            #region ------------------- IFileExporter.PrepareExport Method ------------------
            /// <summary>
            /// Prepares the destination path.
            /// </summary>
            /// <param name="absoluteDestinationPath"></param>
            /// <param name="sourceFileInstance"></param>
            /// <param name="version"></param>
            /// <param name="CreateVersionFolder"></param>
            /// <returns></returns>
            public string PrepareExport(string absoluteDestinationPath, RemoteSiteModel.DocumentRecord sourceFileInstance, RemoteSiteModel.ExportFileVersion version, bool CreateVersionFolder)
            {
                // Builds the full local path for one file or version and records it in
                // owner.DestinationPath. There are three modes: a per-version folder, a versioned
                // file name, or the plain name. An existing target is renamed through GetTagName
                // only when masking is on. After an exception the method logs and returns whatever
                // path had been built so far, which starts as an empty string.
                string completePath = string.Empty;

                try
                {
                    // Version-folder mode creates a subfolder for the version and keeps the file's
                    // own name inside it.
                    if (CreateVersionFolder)
                    {
                        string fileFolderName = string.Empty;

                        if (version == null)
                        {
                            // With no version object the folder name is built from the record's
                            // version label; otherwise it uses the version's id.
                            fileFolderName = owner.BuildVersionFolderName(
                                sourceFileInstance,
                                sourceFileInstance.GetVersionLabel().ToString());
                        }
                        else
                        {
                            fileFolderName = owner.BuildVersionFolderName(
                                sourceFileInstance,
                                version.GetId().ToString());
                        }

                        // Assigning the latest path.
                        absoluteDestinationPath = System.IO.Path.Combine(absoluteDestinationPath, fileFolderName);

                        //verifying whether the selected version folder already existing in the destination.
                        if (!FileSystemHelpers.DirectoryHelper.Exists(absoluteDestinationPath))
                        {
                            //Creating version folder.
                            FileSystemHelpers.DirectoryHelper.Create(absoluteDestinationPath);
                        }

                        // Name source rule, repeated throughout this file: a version whose file
                        // has the property is used first. If that property equals the ReadText069
                        // value, the name comes from the ReadText070 property; if not, it comes
                        // from the file's server URL.
                        string versionFileName = string.Empty;

                        // A version whose file lacks the property falls through to the same checks
                        // on the current record.
                        if (version != null && version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()] != null)
                        {
                            if (version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                            {
                                // Joining GetFileNameWithoutExtension and GetExtension keeps only
                                // the last segment of the property value. For example,
                                // "a/b/report.docx" gives "report" + ".docx", that is
                                // "report.docx".
                                versionFileName = System.IO.Path.GetFileNameWithoutExtension(version.GetFile().GetProperties()[StringTable.ReadText070()].ToString()) + System.IO.Path.GetExtension(version.GetFile().GetProperties()[StringTable.ReadText070()].ToString());
                            }
                            else
                            {
                                versionFileName = System.IO.Path.GetFileName(version.GetFile().GetServerUrl());
                            }
                        }
                        else if (sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()] != null && sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                        {
                            versionFileName = System.IO.Path.GetFileNameWithoutExtension(sourceFileInstance.GetProperties()[StringTable.ReadText070()].ToString()) + System.IO.Path.GetExtension(sourceFileInstance.GetProperties()[StringTable.ReadText070()].ToString());
                        }
                        else
                        {
                            versionFileName = System.IO.Path.GetFileName(sourceFileInstance.GetServerUrl());
                        }

                        // The file goes inside the version folder that was created just above when
                        // it was missing.
                        completePath = System.IO.Path.Combine(absoluteDestinationPath, versionFileName);
                    }
                    else
                    {
                        #region ------------------ File Versioning Export Operation -----------------
                        // The version-file option encodes the version in the name itself instead
                        // of in a folder.
                        if (owner.Settings.FileOptions.VersionFileOption)
                        {
                            // Holds the original file name.
                            string originalFileName = string.Empty;
                            string fileExtension = string.Empty;

                            // Verifying whether the File Instance is a version instance? If so, then obtaining the name from the version 
                            // otherwise from the current instance.
                            if (version != null && version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()] != null)
                            {
                                if (version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                                {
                                    fileExtension = System.IO.Path.GetExtension(version.GetFile().GetProperties()[StringTable.ReadText070()].ToString());
                                }
                                else
                                {
                                    fileExtension = System.IO.Path.GetExtension(version.GetFile().GetServerUrl());
                                }
                            }
                            else if (sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()] != null && sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                            {
                                fileExtension = System.IO.Path.GetExtension(sourceFileInstance.GetProperties()[StringTable.ReadText070()].ToString());
                            }
                            else
                            {
                                fileExtension = System.IO.Path.GetExtension(sourceFileInstance.GetServerUrl());
                            }

                            // Obtain the name of the item for File along with name and version number.
                            originalFileName = owner.BuildVersionFileName(sourceFileInstance, version);
                            // The file name is whatever BuildVersionFileName returns plus the
                            // extension picked above. For example, a returned name X and an
                            // extension ".pdf" give X.pdf.
                            string tempFileName = originalFileName + fileExtension;

                            // Combining the original file name with destination path to create a destination file path.
                            completePath = System.IO.Path.Combine(absoluteDestinationPath, tempFileName);
                        }
                        #endregion

                        #region ------------------ Normal Export Operation -----------------
                        else
                        {
                            // Plain mode keeps the source file name unchanged, chosen by the same
                            // property rule.
                            string FileName = string.Empty;

                            if (version != null && version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()] != null)
                            {
                                if (version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                                {
                                    FileName = System.IO.Path.GetFileNameWithoutExtension(version.GetFile().GetProperties()[StringTable.ReadText070()].ToString()) + System.IO.Path.GetExtension(version.GetFile().GetProperties()[StringTable.ReadText070()].ToString());
                                }
                                else
                                {
                                    FileName = System.IO.Path.GetFileName(version.GetFile().GetServerUrl());
                                }
                            }
                            else if (sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()] != null && sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                            {
                                FileName = System.IO.Path.GetFileNameWithoutExtension(sourceFileInstance.GetProperties()[StringTable.ReadText070()].ToString()) + System.IO.Path.GetExtension(sourceFileInstance.GetProperties()[StringTable.ReadText070()].ToString());
                            }
                            else
                            {
                                FileName = System.IO.Path.GetFileName(sourceFileInstance.GetServerUrl());
                            }

                            // Combining the original file name with destination path to create a destination file path.
                            completePath = System.IO.Path.Combine(absoluteDestinationPath, FileName);
                        }
                        #endregion
                    }

                    // Verification for existance of file
                    if (FileSystemHelpers.FileHelper.Exists(completePath))
                    {
                        // Without masking the existing path is kept, and WriteStream later decides
                        // between overwriting and skipping.
                        if (owner.Settings.FileOptions.FileMaskingOption)
                        {
                            string extension = "";
                            string FileName = "";

                            if (version != null && version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()] != null)
                            {
                                if (version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                                {
                                    extension = System.IO.Path.GetExtension(version.GetFile().GetProperties()[StringTable.ReadText070()].ToString());
                                }
                                else
                                {
                                    extension = System.IO.Path.GetExtension(version.GetFile().GetServerUrl());
                                }
                            }
                            else if (sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()] != null && sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                            {
                                extension = System.IO.Path.GetExtension(sourceFileInstance.GetProperties()[StringTable.ReadText070()].ToString());
                            }
                            else
                            {
                                extension = System.IO.Path.GetExtension(sourceFileInstance.GetServerUrl());
                            }

                            // completePath is passed so the file-name token takes the existing
                            // name and the counter token searches the same directory.
                            FileName = GetTagName(sourceFileInstance, version, completePath, string.Empty);
                            // Only the directory of the original path is kept, and the tag name is
                            // joined with the extension picked above.
                            completePath = System.IO.Path.Combine(absoluteDestinationPath, FileName + extension);
                        }
                    }
                    // The owner sees the final resolved path, after any rename.
                    owner.DestinationPath = completePath;
                }
                catch (Exception ex)
                {
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText086(), StringTable.ReadText080(), ex.Message);
                }
                // Callers use the returned path as the filePath for WriteStream.
                return completePath;
            }
            #endregion

            #region ------------------ IFileExporter.WriteStream Method ---------------
            /// <summary>
            /// Writes stream to the file.
            /// </summary>
            /// <param name="filePath"></param>
            /// <param name="sourceFileObject"></param>
            /// <param name="result"></param>
            /// <returns></returns>
            public bool WriteStream(
                string filePath,
                object sourceFileObject,
                out bool result,
                DateTime createdDate,
                DateTime modifiedDate)
            {
                // Writes only when the file is absent or overwrite is enabled. Otherwise the item
                // counts as skipped with status 2. result is the out parameter and is also the
                // return value.
                try
                {
                    //Verification for existance of file
                    if (!FileSystemHelpers.FileHelper.Exists(filePath) || owner.Settings.FileOptions.FileOverWriteOption)
                    {   	
                        // A null stream is passed as the last argument, whereas the package writer
                        // passes a part stream.
                        result = owner.WriteFile(
                                filePath, sourceFileObject,
                                createdDate, modifiedDate, null);
                    }
                    else
                    {
                        result = false;
                        
                        // A skip leaves the existing file in place and records the skip on the
                        // owner.
                        owner.SkippedCount++;
                        owner.StatusCode = 2;
                        owner.StatusText = StringTable.ReadText018();
                    }

                    // Delete file if primary stream operation is not successfull 
                    // and the deletion on failure is allowed.
                    if (!result && owner.DeleteOnFailure)
                    {
                        // This runs for any false result while DeleteOnFailure is set. Clearing
                        // the flag means one deletion per time the flag is set.
                        owner.DeleteExistingFile(filePath);
                        owner.DeleteOnFailure = false;
                    }
                }
                catch (Exception ex)
                {
                    // Exceptions are logged and reported as a failed write instead of being
                    // thrown.
                    result = false;
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText086(), StringTable.ReadText079(), ex.Message);
                }
                return result;
            }
            #endregion

            #region ---------------------- GetTagName Method -----------------------
            /// <summary>
            /// Expands the AlternateFileName template by replacing tokens with values: current
            /// time, profile name, a new GUID, folder name, created and modified dates, author,
            /// editor, id, and the file name without extension. It also replaces the version label
            /// or id, the parent folder name, and a counter that makes the name unique. With no
            /// template it returns an empty string. After an exception it logs and returns the
            /// partly expanded text.
            /// </summary>
            public string GetTagName(RemoteSiteModel.DocumentRecord sourceFileInstance, RemoteSiteModel.ExportFileVersion fileVersion, string fileName, string versionFolderName)
            {
                string Tagname = string.Empty;
                try
                {
                    if (!string.IsNullOrEmpty(owner.Settings.FileOptions.AlternateFileName))
                    {
                        Tagname = owner.Settings.FileOptions.AlternateFileName;

                        // Each Replace is literal and replaces every occurrence, and a token
                        // missing from the template changes nothing. All dates use the same
                        // string-table format.
                        Tagname = Tagname.Replace(StringTable.ReadStringAt2212Len22(), DateTime.Now.ToString(StringTable.ReadStringAt14974Len30()));
                        Tagname = Tagname.Replace(StringTable.ReadStringAt1098Len20(), owner.Settings.GetProfileName());
                        // A new GUID is made on each call, so two calls with the same template
                        // give different names.
                        Tagname = Tagname.Replace(StringTable.ReadStringAt6276Len12(), System.Guid.NewGuid().ToString(StringTable.ReadGuidFormat()));
                        Tagname = Tagname.Replace(StringTable.ReadText063(), sourceFileInstance.GetFolder().GetName());
                        Tagname = Tagname.Replace(StringTable.ReadStringAt11708Len26(), sourceFileInstance.GetCreatedDate().ToString(StringTable.ReadStringAt14974Len30()));
                        Tagname = Tagname.Replace(StringTable.ReadStringAt6Len28(), sourceFileInstance.GetModifiedDate().ToString(StringTable.ReadStringAt14974Len30()));
                        Tagname = Tagname.Replace(StringTable.ReadText064(), owner.FormatOwnerName(sourceFileInstance.GetAuthor()));
                        Tagname = Tagname.Replace(StringTable.ReadText065(), owner.FormatOwnerName(sourceFileInstance.GetEditor()));
                        Tagname = Tagname.Replace(StringTable.ReadText066(), sourceFileInstance.GetId().ToString());
                        Tagname = Tagname.Replace(StringTable.ReadStringAt10778Len20(), System.IO.Path.GetFileNameWithoutExtension(fileName));
                        // With no version object the record's version label fills the version
                        // token; otherwise the version's id does.
                        if (fileVersion == null)
                        {
                            Tagname = Tagname.Replace(StringTable.ReadStringAt2238Len30(), sourceFileInstance.GetVersionLabel().ToString());
                        }
                        else
                        {
                            Tagname = Tagname.Replace(StringTable.ReadStringAt2238Len30(), fileVersion.GetId().ToString());
                        }
                        // The parent folder token is resolved from the original URL by taking the
                        // text after the last separator of its directory, e.g. a directory ending
                        // in "/Docs" gives "Docs". GetDirectoryName may normalize the separators
                        // to the platform's, so that one is looked for too.
                        if (Tagname.Contains(StringTable.ReadText068()))
                        {
                            string parentFolderName = System.IO.Path.GetDirectoryName(sourceFileInstance.GetOriginalUrl());
                            Tagname = Tagname.Replace(StringTable.ReadText068(), parentFolderName.Substring(Math.Max(parentFolderName.LastIndexOf(StringTable.ReadSeparator()), parentFolderName.LastIndexOf(System.IO.Path.DirectorySeparatorChar)) + 1));
                        }
                        // The counter token is resolved last, after every other token, so the
                        // uniqueness check sees the nearly final name.
                        if (Tagname.Contains(StringTable.ReadStringAt44562Len14()))
                        {
                            // The extension follows the same name source rule as PrepareExport and
                            // is used only to build the candidate paths for the existence check.
                            string extension = "";
                            if (fileVersion != null && fileVersion.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()] != null)
                            {
                                if (fileVersion.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                                {
                                    extension = System.IO.Path.GetExtension(fileVersion.GetFile().GetProperties()[StringTable.ReadText070()].ToString());
                                }
                                else
                                {
                                    extension = System.IO.Path.GetExtension(fileVersion.GetFile().GetServerUrl());
                                }
                            }
                            else if (sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()] != null && sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                            {
                                extension = System.IO.Path.GetExtension(sourceFileInstance.GetProperties()[StringTable.ReadText070()].ToString());
                            }
                            else
                            {
                                extension = System.IO.Path.GetExtension(sourceFileInstance.GetServerUrl());
                            }
                            // The counter starts at 1. The token is first swapped for the
                            // ReadText001 placeholder, and then the placeholder is swapped for the
                            // number.
                            int count = 1;
                            // Defaulting the destination value.
                            Tagname = Tagname.Replace(StringTable.ReadStringAt44562Len14(), StringTable.ReadText001());
                            string _FileName = Tagname.Replace(StringTable.ReadText001(), count.ToString());
                            // Candidates are formed with the ReadText002 format from the directory
                            // of fileName, the candidate name and the extension, and each is
                            // checked with FileHelper.Exists.
                            string sFormat = string.Format(StringTable.ReadText002(), System.IO.Path.GetDirectoryName(fileName), _FileName, extension);
                            // Keeps counting while a candidate exists. For example, if candidates
                            // 1 and 2 exist, the loop stops at 3 and the name uses 3.
                            while (FileSystemHelpers.FileHelper.Exists(sFormat))
                            {
                                count = count + 1;
                                _FileName = Tagname.Replace(StringTable.ReadText001(), count.ToString());
                                sFormat = string.Format(StringTable.ReadText002(), System.IO.Path.GetDirectoryName(fileName), _FileName, extension);
                            }
                            // The returned name has no extension; both callers append it
                            // themselves.
                            Tagname = _FileName;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // A failure part way leaves Tagname holding the tokens replaced so far.
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText084(), StringTable.ReadText085(), ex.Message);
                }
                return Tagname;
            }
            #endregion
            #endregion
        }
        #endregion

        #region ---- Nested Class -----

        #region ExportListener
        /// <summary>
        /// Class which forwards each item to the wrapped exporter.
        /// </summary>
        public partial class ExportListener : IExportListener
        {
            /// <summary>
            /// Forwards the item to wrappedExporter when one is set; when it is null the call does
            /// nothing. Exceptions are logged and not rethrown.
            /// </summary>
            public void OnExport(ExportItemResult itemResult)
            {
                try
                {
                    if (wrappedExporter != null)
                    {
                        wrappedExporter.Export(itemResult);
                    }
                }
                catch (Exception ex)
                {
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText093(), StringTable.ReadText092(), ex.Message);
                }
            }
        }
        #endregion

        #region DelegatingExportListener

        /// <summary>
        /// Class represents the event to be executed while each file
        /// is processed for export.
        /// </summary>
        public partial class DelegatingExportListener : IExportListener
        {
            /// <summary>
            /// The handler is fixed when the listener is built, and every OnExport call goes to it.
            /// </summary>
            public DelegatingExportListener(IListItemExportHandler handler)
            {
                exporter = handler;
            }
            public void OnExport(ExportItemResult itemResult)
            {
                try
                {
                    // No null check here: a null handler raises a NullReferenceException, which
                    // the catch logs.
                    exporter.Export(itemResult);
                }
                catch (Exception ex)
                {
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText091(), StringTable.ReadText092(), ex.Message);
                }
            }
        }
        #endregion

        #region FileNameResolver
        /// <summary>
        /// Class which exports the items into a package file.
        /// </summary>
        internal partial class FileNameResolver : IArchiveWriter
        {
            #region ------------------- Constructor -------------------
            /// <summary>
            /// Constructor for FileNameResolver class.
            /// </summary>
            /// <param name="Win32Process"></param>
            internal FileNameResolver(ListExporter Win32Process)
            {
                // Both dates default to the current time, so Dispose has a created date to stamp
                // even when no item was written.
                createdDate = DateTime.Now;
                modifiedDate = DateTime.Now;

                packagePath = string.Empty;
                fileExtension = string.Empty;

                // Settings, status fields and name builders are all reached through owner.
                owner = Win32Process;
            }
            #endregion

            #region ------------------- IFileExporter.OpenOrCreate Method --------------------
            /// <summary>
            /// Opens or creates if the file not exists.
            /// </summary>
            /// <param name="destinationPackagePath">string variable which implies the path of file</param>
            public void OpenOrCreate(string destinationPackagePath)
            {
                // Must run before PrepareExport and WriteStream, because both use package.
                try
                {
                    package = System.IO.Packaging.Package.Open(destinationPackagePath, System.IO.FileMode.OpenOrCreate);

                    // packagePath is updated only after a successful open; PrepareExport returns
                    // it and Dispose stamps it.
                    packagePath = destinationPackagePath;
                }
                catch (Exception ex)
                {
                    // A failed open sets status -7 with error texts and logs, and package keeps
                    // its previous value.
                    owner.StatusCode = -7;
                    owner.ErrorMessage = StringTable.ReadText082();
                    owner.StatusText = StringTable.ReadText076();
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText078(), StringTable.ReadText083(), ex.Message);
                }
            }
            #endregion

            #region ------------------- IFileExporter.Flush & IFileExporter.Close Method---------------------
            /// <summary>
            /// Closes the opened file.
            /// </summary>           
            public void Dispose()
            {

                // Flushes before closing so buffered part data reaches the file. Clearing package
                // means a second Dispose skips the close.
                try
                {
                    // Verifying whether the package is instantiated and closing the package if so.
                    if (package != null)
                    {
                        package.Flush();
                        package.Close();
                        package = null;
                    }

        
                    // When RetainCreatedDate is set, the package path's creation time becomes the
                    // created date stored by the last WriteStream, or the construction time if
                    // none was stored.
                    if (owner.Settings.FileOptions.RetainCreatedDate)
                    {
                        FileSystemHelpers.DirectoryHelper.SetCreationTime(packagePath, createdDate);
                    }
                }
                catch (Exception ex)
                {
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText078(), StringTable.ReadText081(), ex.Message);
                }
            }
            #endregion

            #region ------------------- IFileExporter.PrepareExport Method ------------------
            /// <summary>
            /// Prepares the destination path.
            /// </summary>
            /// <param name="absoluteDestinationPath"></param>
            /// <param name="sourceFileInstance"></param>
            /// <param name="version"></param>
            /// <param name="CreateVersionFolder"></param>
            /// <returns></returns>
            public string PrepareExport(string absoluteDestinationPath, RemoteSiteModel.DocumentRecord sourceFileInstance, RemoteSiteModel.ExportFileVersion version, bool CreateVersionFolder)
            {
                // Resolves the part path inside the package using the same naming modes and name
                // source rule as the folder writer. It turns that path into a part URI stored in
                // partUri and returns packagePath instead of the part path. WriteStream uses
                // partUri, so it must follow the matching PrepareExport call.
                try
                {
                    string completePath = string.Empty;
                    // Declared outside the branch so the masking step below can reuse it. It stays
                    // empty outside version-folder mode, and Path.Combine then gives the name
                    // alone.
                    string fileFolderName = string.Empty;

                    if (CreateVersionFolder)
                    {
                        if (version == null)
                        {
                            fileFolderName = owner.BuildVersionFolderName(
                                sourceFileInstance, sourceFileInstance.GetVersionLabel().ToString());
                        }
                        else
                        {
                            fileFolderName = owner.BuildVersionFolderName(
                                sourceFileInstance, version.GetId().ToString());
                        }

                        string versionFileName = string.Empty;

                        if (version != null && version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()] != null)
                        {
                            if (version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                            {
                                versionFileName = System.IO.Path.GetFileNameWithoutExtension(version.GetFile().GetProperties()[StringTable.ReadText070()].ToString()) + System.IO.Path.GetExtension(version.GetFile().GetProperties()[StringTable.ReadText070()].ToString());
                            }
                            else
                            {
                                versionFileName = System.IO.Path.GetFileName(version.GetFile().GetServerUrl());
                            }
                        }
                        else if (sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()] != null && sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                        {
                            versionFileName = System.IO.Path.GetFileNameWithoutExtension(sourceFileInstance.GetProperties()[StringTable.ReadText070()].ToString()) + System.IO.Path.GetExtension(sourceFileInstance.GetProperties()[StringTable.ReadText070()].ToString());
                        }
                        else
                        {
                            versionFileName = System.IO.Path.GetFileName(sourceFileInstance.GetServerUrl());
                        }

                       // This is a relative folder/name path inside the package, so no directory
                       // is created on disk.
                       completePath = System.IO.Path.Combine(fileFolderName, versionFileName);
                    }
                    else
                    {
                        #region ------------------ File Versioning Export Operation -----------------
                        // If file versioning enabled
                        if (owner.Settings.FileOptions.VersionFileOption)
                        {
                            // Holds the original file name.
                            string orginalFileName = string.Empty;
                            string fileextention = string.Empty;

                            // Verifying whether the File Instance is a version instance? If so, then obtaining the name from the version 
                            // otherwise from the current instance.
                            if (version != null && version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()] != null)
                            {
                                if (version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                                {
                                    fileextention = System.IO.Path.GetExtension(version.GetFile().GetProperties()[StringTable.ReadText070()].ToString());
                                }
                                else
                                {
                                    fileextention = System.IO.Path.GetExtension(version.GetFile().GetServerUrl());
                                }
                            }
                            else if (sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()] != null && sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                            {
                                fileextention = System.IO.Path.GetExtension(sourceFileInstance.GetProperties()[StringTable.ReadText070()].ToString());
                            }
                            else
                            {
                                fileextention = System.IO.Path.GetExtension(sourceFileInstance.GetServerUrl());
                            }

                            // Stored in the field that WriteStream passes to ResolveDefaultName
                            // for the part's content type; it is assigned only in this branch.
                            fileExtension = fileextention;

                            // Obtain the name of the item for File along with name and version number.
                            orginalFileName = owner.BuildVersionFileName(sourceFileInstance, version);

                            // Combining the original file name with its extension.
                            completePath = orginalFileName + fileextention;
                        }
                        #endregion

                        #region ------------------ Normal Export Operation -----------------
                        else// normal operation
                        {
                            string FileName = string.Empty;

                            if (version != null && version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()] != null)
                            {
                                if (version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                                {
                                    FileName = System.IO.Path.GetFileNameWithoutExtension(version.GetFile().GetProperties()[StringTable.ReadText070()].ToString()) + System.IO.Path.GetExtension(version.GetFile().GetProperties()[StringTable.ReadText070()].ToString());
                                }
                                else
                                {
                                    FileName = System.IO.Path.GetFileName(version.GetFile().GetServerUrl());
                                }
                            }
                            else if (sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()] != null && sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                            {
                                FileName = System.IO.Path.GetFileNameWithoutExtension(sourceFileInstance.GetProperties()[StringTable.ReadText070()].ToString()) + System.IO.Path.GetExtension(sourceFileInstance.GetProperties()[StringTable.ReadText070()].ToString());
                            }
                            else
                            {
                                FileName = System.IO.Path.GetFileName(sourceFileInstance.GetServerUrl());
                            }

                            // Plain mode puts the file at the package root under its source name.
                            completePath = FileName;
                        }
                        #endregion
                    }

                    // Verifying whether the specified part is available in the file or not. 
                    partUri = System.IO.Packaging.PackUriHelper.CreatePartUri(new System.Uri(StringTable.ReadSeparator() + completePath, System.UriKind.Relative));
                    // The part URI is built from the separator plus the relative path, so it
                    // starts at the package root. An existing part is renamed only when masking is
                    // on.
                    if (package.PartExists(partUri))
                    {
                        if (owner.Settings.FileOptions.FileMaskingOption)
                        {
                            string extension = "";
                            string FileName = "";
                            if (version != null && version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()] != null)
                            {
                                if (version.GetFile().GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                                {
                                    extension = System.IO.Path.GetExtension(version.GetFile().GetProperties()[StringTable.ReadText070()].ToString());
                                }
                                else
                                {
                                    extension = System.IO.Path.GetExtension(version.GetFile().GetServerUrl());
                                }
                            }
                            else if (sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()] != null && sourceFileInstance.GetProperties()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                            {
                                extension = System.IO.Path.GetExtension(sourceFileInstance.GetProperties()[StringTable.ReadText070()].ToString());
                            }
                            else
                            {
                                extension = System.IO.Path.GetExtension(sourceFileInstance.GetServerUrl());
                            }

                            // GetTagName receives the part path, so its file-name token uses the
                            // part's name.
                            FileName = GetTagName(sourceFileInstance, version, completePath, fileFolderName);
                            completePath = System.IO.Path.Combine(fileFolderName, FileName + extension);
                            // partUri is rebuilt so the following WriteStream creates the renamed
                            // part and not the existing one.
                            partUri = System.IO.Packaging.PackUriHelper.CreatePartUri(new System.Uri(StringTable.ReadSeparator() + completePath, System.UriKind.Relative));

                        }
                    }
                }
                catch (Exception ex)
                {
                    // Logs and still returns packagePath; partUri may hold the value from this
                    // call or from an earlier one.
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText078(), StringTable.ReadText080(), ex.Message);
                }
                return packagePath;
            }
            #endregion

            #region ------------------ IFileExporter.WriteStream Method ---------------
            /// <summary>
            /// Writes stream to the file.
            /// </summary>
            /// <param name="filePath"></param>
            /// <param name="sourceFileObject"></param>
            /// <param name="result"></param>
            /// <returns></returns>
            public bool WriteStream(string filePath, object sourceFileObject, out bool result, DateTime createdDate, DateTime modifiedDate)
            {
                // Uses the partUri set by the last PrepareExport call.
                bool isFileExisting = false;
                try
                {
                    // Decides between a new part, an overwrite, and a skip.
                    isFileExisting = package.PartExists(partUri);

                    //Verification for existance of file
                    if (!isFileExisting || owner.Settings.FileOptions.FileOverWriteOption)
                    {                        
                        // Package.CreatePart throws when the part already exists, so an overwrite
                        // deletes it first.
                        if (isFileExisting && owner.Settings.FileOptions.FileOverWriteOption)
                        {
                            package.DeletePart(partUri);
                        }
                            
                        if (package != null)
                        {
                            // Content type comes from ResolveDefaultName with the stored
                            // extension, and the part is compressed with Normal.
                            System.IO.Packaging.PackagePart filePart = package.CreatePart(
                                       partUri,
                                       ResolveDefaultName(fileExtension),
                                       System.IO.Packaging.CompressionOption.Normal);

                            // The owner writes the content through the part's stream, unlike the
                            // folder writer, which passes null.
                            result = owner.WriteFile(
                                filePath, sourceFileObject,
                                createdDate, modifiedDate, filePart.GetStream());

                            // On success, an overwrite sets only the overwrite text, leaving
                            // StatusCode as it was; a new part sets its own text and status 1.
                            if (result)
                            {
                                if (isFileExisting && owner.Settings.FileOptions.FileOverWriteOption)
                                {
                                    owner.StatusText = StringTable.ReadText073();
                                }
                                else
                                {
                                    owner.StatusText = StringTable.ReadText074();
                                    owner.StatusCode = 1;
                                }
                            }

                            // DestinationPath always names the package file, never the part inside
                            // it.
                            owner.DestinationPath = packagePath;

                            if (!result)
                            {
                                // A failed write removes the part just created if DeleteOnFailure
                                // is set, then clears the flag so it applies once.
                                if (owner.DeleteOnFailure)
                                {
                                    package.DeletePart(partUri);
                                    owner.DeleteOnFailure = false;
                                }
                            }
                            // The dates passed in are stored after the write, so Dispose stamps
                            // the package with the last item's created date.
                            this.createdDate = createdDate;
                            this.modifiedDate = modifiedDate;
                        }
                        else
                        {
                            // With no open package, the owner gets status -1 with error message,
                            // text and detail, and the result is false.
                            owner.StatusCode = -1;
                            owner.ErrorMessage = StringTable.ReadText075();
                            owner.StatusText = StringTable.ReadText076();
                            owner.ErrorDetail = StringTable.ReadText077();
                            result = false;
                        }
                    }
                    else
                    {
                        // A skip sets FileAlreadyExists, counts the item as skipped and sets
                        // status 2, leaving the existing part untouched.
                        result = false;                 
                        owner.FileAlreadyExists = true;
                        owner.SkippedCount++;
                        owner.StatusCode = 2;
                        owner.StatusText = StringTable.ReadText018();
                    }

                    // Updating the base path.
                    owner.DestinationPath = packagePath;
                }
                catch (Exception ex)
                {
                    // Exceptions give status -7 with a status text and a false result, and they
                    // are logged instead of thrown.
                    result = false;
                    owner.StatusCode = -7;
                    owner.StatusText = StringTable.ReadStringAt6196Len68();
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText078(), StringTable.ReadText079(), ex.Message);
                }
                return result;
            }
            #endregion
        }
        #endregion

        #endregion
    }
}
