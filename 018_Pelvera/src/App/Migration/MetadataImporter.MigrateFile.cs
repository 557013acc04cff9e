/*
 * Copies one source document or list item version into a target library and then carries the
 * item's related settings across. Metadata is read into instance fields that the partial class
 * shares, and the file is opened as a stream, with a proxy retry if that fails, or as a web
 * response for large files. The existing-file option then decides whether the upload happens. A
 * successful copy is followed by alert, workflow, web part, check-in, permission and
 * pending-result steps. Several fields outlive the call and steer later versions of the same item:
 * km, kn, newVersionAccepted, pendingOperations, ng6c6, Dji7UZ, jr, ju and jv.
 */
namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        /// <summary>
        /// Returns false if any step throws, or if an upload is declined in the stream or response
        /// branches. It returns true otherwise, including when the CSOM branch runs. source must be
        /// a DocumentFile or a SourceListItem of exactly that runtime type; any other object leaves
        /// stream null.
        /// </summary>
        private bool MigrateFile(RemoteSiteModel.ExportItem exportItem, object source, System.Collections.Hashtable properties)
        {
            // succeeded is set to false only in the outer catch, so the later tests on it fail
            // only after an exception.
            bool succeeded = true;
            System.IO.Stream stream = null;
            System.Net.HttpWebResponse response = null;
            string fileName = "";
            string sourceUrl = "";
            bool downloadFailed = false;
            // kc and tZAXpZ are cleared on every call, so a non-empty kc found near the end was
            // set while this call ran, and that causes a PendingOperation to be queued.
            kc = string.Empty;
            tZAXpZ = 0;
            RemoteSiteModel.DocumentFile documentFile = null;
            RemoteSiteModel.SourceListItem listItem = null;
            bool isLargeFile = false;
            // useStream is the inverse of isLargeFile, which is computed in each source branch
            // below.
            bool useStream = true;
            bool isPublished = false;
            // deferredForWebParts is set only when the file is added to a MigrationGroup. It then
            // suppresses the view update, the check-in and SyncFileMetadata for this call.
            bool deferredForWebParts = false;
            string fieldValue = string.Empty;
            string existingVersionLabel = string.Empty;
            try
            {
                if (source != null)
                {
                    // The two creation dates are reset per item, so values from a previous call
                    // never reach the MigrationRecord built below.
                    createdDateUtc = System.DateTime.MinValue;
                    gt = System.DateTime.MinValue;
                    // Equals on GetType matches the exact type only, so a subclass of either model
                    // type takes neither branch.
                    if (typeof(RemoteSiteModel.DocumentFile).Equals(source.GetType()))
                    {
                        documentFile = source as RemoteSiteModel.DocumentFile;
                        // existingVersionLabel holds what sn returns for the source URL. The
                        // version-comparison blocks parse it and compare it with eh.
                        existingVersionLabel = sn(documentFile.GetFullUrl());
                        fileName = documentFile.RpBinZ();
                        sourceUrl = documentFile.GetFullUrl();
                        dw = Strings.cmb();
                        eh = documentFile.GetObjectVersion().ToString();
                        // A version counts as major when its minor part is zero, so 3.0 gives true
                        // and 3.2 gives false.
                        isMajorVersion = documentFile.GetObjectVersion().Minor == 0;
                        // SInaxZ can be true only for a major version, and only when the
                        // SiteSettings flag holds and at least one of the two other flags is
                        // false.
                        SInaxZ = SiteSettings.__n1c5b1d8e326d96069b1abf1a() && (!SiteSettings.__ne8c9393ff2519c6b3e0ef511() || !FieldMappingSource.__ne8c9393ff2519c6b3e0ef511()) && isMajorVersion;
                        itemSize = ve(documentFile.GetObjectSize());
                        wPSmDZ = documentFile.GetObjectSize();
                        itemStatus = documentFile.__n53024a1aa48d930a7d22293a();
                        itemCreated = documentFile.GetTimeCreated();
                        itemModified = documentFile.GetTimeModified();
                        itemTitle = documentFile.nQbPw();
                        itemDisplayName = documentFile.GetLastModifiedBy();
                        itemVersion = documentFile.PFGFDZ();
                        itemLevel = documentFile.__n857ece109a0b8f81cde4a137();
                        itemOwner = documentFile.__na9ab47c819acd40444456dc7();
                        itemDescription = documentFile.__n4c7869d08b6753c8fb8f4e0c();
                        t8jNQZ = documentFile.__n0d3891ea263c6e4fd46ec63c();
                        itemPropertyValues = documentFile.GetItemProperties();
                        // A file is large only when its size exceeds dvw and gnRTuZ is false. A
                        // large file loses the stream and is fetched as an HttpWebResponse on
                        // older servers.
                        isLargeFile = itemSize > dvw && !gnRTuZ;
                        useStream = !isLargeFile;
                        eaBt();
                        isPublished = documentFile.lgpjUZ();
                        try
                        {
                            // On a server of the SharePoint2010 family or newer, the parameterless
                            // stream call is used whatever the size. Older servers pick the
                            // Direct-layer stream for small files and the response for large ones.
                            if (FieldMappingSource.GetWeb().GetObjectVersion().GetServerFamily() >= Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2010)
                                stream = documentFile.__n0f3305955420f1db4e7d83b2();
                            else if (useStream)
                                stream = documentFile.__n0f3305955420f1db4e7d83b2(Strings.ү(), Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType.Direct);
                            else
                                response = documentFile.wIdKN();
                        }
                        catch (System.Exception ex)
                        {
                            // A download exception is not rethrown. It is logged and flagged so
                            // that the proxy retry after this block can try again.
                            downloadFailed = true;
                            Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bml(), Strings.cmc(), ex.Message);
                        }
                    }
                    else if (typeof(RemoteSiteModel.SourceListItem).Equals(source.GetType()))
                    {
                        // For a list item, name, URL, title, created date and version come from
                        // zer9I(). The version id, size and modified date come from the item
                        // itself.
                        listItem = source as RemoteSiteModel.SourceListItem;
                        fileName = listItem.zer9I().RpBinZ();
                        sourceUrl = listItem.zer9I().GetFullUrl();
                        existingVersionLabel = sn(sourceUrl);
                        dw = Strings.cmd() + listItem.GetObjectId().ToString() + Strings.cil();
                        eh = listItem.GetObjectId().ToString();
                        isMajorVersion = listItem.GetObjectId().Minor == 0;
                        SInaxZ = SiteSettings.__n1c5b1d8e326d96069b1abf1a() && (!SiteSettings.__ne8c9393ff2519c6b3e0ef511() || !FieldMappingSource.__ne8c9393ff2519c6b3e0ef511()) && isMajorVersion;
                        itemSize = ve(listItem.GetObjectSize());
                        wPSmDZ = listItem.GetObjectSize();
                        itemStatus = listItem.__n53024a1aa48d930a7d22293a();
                        itemCreated = listItem.zer9I().GetTimeCreated();
                        itemModified = listItem.GetCreated();
                        itemTitle = listItem.zer9I().nQbPw();
                        itemDisplayName = listItem.__n0d26c979d233b36a5ede87a3();
                        itemPropertyValues = listItem.GetItemProperties();
                        itemVersion = listItem.zer9I().PFGFDZ();
                        string userName = string.Empty;
                        isPublished = listItem.lgpjUZ();
                        int parsedLevel;
                        // A numeric PFGFDZ value is used as itemLevel unchanged. Any other value
                        // is resolved through FindUserId as a login name, so "12" is kept while a
                        // login name becomes the id the web returns.
                        if (!int.TryParse(listItem.PFGFDZ(), out parsedLevel))
                        {
                            itemLevel = FieldMappingSource.GetWeb().FindUserId(listItem.PFGFDZ(), Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.LoginName, ref userName);
                        }
                        else
                        {
                            itemLevel = listItem.PFGFDZ();
                        }
                        itemOwner = listItem.__na9ab47c819acd40444456dc7();
                        itemDescription = listItem.__n4c7869d08b6753c8fb8f4e0c();
                        t8jNQZ = listItem.__n0d3891ea263c6e4fd46ec63c();
                        isLargeFile = itemSize > dvw && !gnRTuZ;
                        useStream = !isLargeFile;
                        eaBt();
                        try
                        {
                            // Unlike the document branch, a small file always gets the
                            // parameterless stream here, whatever the server family, and the
                            // Direct layer argument is not passed.
                            if (useStream || FieldMappingSource.GetWeb().GetObjectVersion().GetServerFamily() >= Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2010)
                                stream = listItem.__n0f3305955420f1db4e7d83b2();
                            else
                                response = listItem.wIdKN();
                        }
                        catch (System.Exception ex)
                        {
                            downloadFailed = true;
                            Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bml(), Strings.cme(), ex.Message);
                        }
                    }
                    else
                        stream = null;
                }

                // The retry uses the Proxy layer once. It has no own catch, so a second failure
                // goes to the outer catch and the whole item fails.
                if (downloadFailed)
                {
                    if ((object)documentFile != null)
                        stream = documentFile.__n0f3305955420f1db4e7d83b2(Strings.ү(), Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType.Proxy);
                    else if ((object)listItem != null)
                        stream = listItem.__n0f3305955420f1db4e7d83b2(Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType.Proxy);

                    // A success message is logged only when the proxy retry produced a stream. A
                    // null result falls through to the stream-null log further down.
                    if (stream != null)
                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bml(), Strings.cmc(), Strings.cmf());
                }

                bool shouldUpload = true;

                // pj receives the source URL before the target name is settled, and before km is
                // read.
                pj(sourceUrl);

                // A non-empty km makes this version go to the name chosen for an earlier version,
                // which the PrependOrAppend branch records. Otherwise the name passes through
                // tBhjs.
                if (km == string.Empty)
                    fileName = tBhjs(fileName);
                else
                    fileName = km;

                // The target path is the export item's relative URL and the file name, joined by
                // Strings.bme().
                RemoteSiteModel.DocumentFile targetFile = SiteSettings.r0cFN(fileName, exportItem.GetRelativeUrl() + Strings.bme() + fileName);

                targetName = fileName;

                // kn is set whenever the target is missing. In LastNVersions mode this blocks the
                // one-time switch to another target that the PrependOrAppend branch makes when kn
                // is false.
                if (!targetFile.ObjectExists())
                    kn = true;

                // NewVersions mode uploads only when the source was modified later than the
                // target, or when its version number is higher. newVersionAccepted remembers a positive
                // decision so that later versions of the same item skip this test.
                if (targetFile.ObjectExists() && ExportConfig.FileOptions.Option == Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.NewVersions && !newVersionAccepted)
                {
                    bool isNewerVersion = false;
                    targetFile.GetObjectVersion().ToString();
                    try
                    {
                        // Example: eh "3.0" against an existing label "2.1" makes isNewerVersion
                        // true. A parse failure is logged and leaves it false, so only the date
                        // test below decides.
                        System.Version versionNumber = System.Version.Parse(eh);
                        if (!string.IsNullOrEmpty(existingVersionLabel))
                        {
                            System.Version existingVersionNumber = System.Version.Parse(existingVersionLabel);
                            isNewerVersion = versionNumber > existingVersionNumber;
                            Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bml(), Strings.cmg(), versionNumber, existingVersionNumber);
                        }
                    }
                    catch (System.Exception ex)
                    {
                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bml(), Strings.cir(), ex.Message);
                    }

                    // The upload goes ahead if the source was modified after the target, or
                    // failing that, if the version is newer. A source modified at 10:00 against a
                    // target at 09:00 uploads whatever the versions are.
                    shouldUpload = System.DateTime.Compare(itemModified, targetFile.GetTimeModified()) > 0 ? true : isNewerVersion;
                    newVersionAccepted = shouldUpload;
                    Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bml(), Strings.cmh(), itemModified, targetFile.GetTimeModified(), isNewerVersion);
                }
                else if (targetFile.ObjectExists() && ExportConfig.FileOptions.Option == Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.PrependOrAppend)
                {
                    // With LatestVersion, targetFile is replaced by what cIeY8Z returns, and km is
                    // not recorded.
                    if (ExportConfig.FileOptions.VersionType == Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LatestVersion)
                        targetFile = cIeY8Z(targetFile, exportItem);
                    else if ((object)listItem != null)
                    {
                        // The first major version (1.0) and the first minor version of a major
                        // (for example 0.1 or 2.1) switch targets, and km keeps the new name for
                        // later versions.
                        if (isMajorVersion && listItem.GetObjectId().Major == 1)
                        {
                            targetFile = cIeY8Z(targetFile, exportItem);
                            km = targetFile.RpBinZ();
                        }
                        else if (!isMajorVersion && listItem.GetObjectId().Minor == 1)
                        {
                            targetFile = cIeY8Z(targetFile, exportItem);
                            km = targetFile.RpBinZ();
                        }
                        else if (ExportConfig.FileOptions.VersionType == Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.SpecificVersions ||
                            ExportConfig.FileOptions.VersionType == Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LastNDaysVersions
                            || ExportConfig.FileOptions.VersionType == Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LastNVersions)
                        {
                            // For ranged version types, the version whose text equals
                            // VersionStartRange switches targets, whether it is major or minor.
                            if (isMajorVersion && listItem.GetObjectId().ToString() == ExportConfig.FileOptions.VersionStartRange)
                            {
                                targetFile = cIeY8Z(targetFile, exportItem);
                                km = targetFile.RpBinZ();
                            }
                            else if (!isMajorVersion && listItem.GetObjectId().ToString() == ExportConfig.FileOptions.VersionStartRange)
                            {
                                targetFile = cIeY8Z(targetFile, exportItem);
                                km = targetFile.RpBinZ();
                            }
                            else if (ExportConfig.FileOptions.VersionType == Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LastNVersions && !kn)
                            {
                                targetFile = cIeY8Z(targetFile, exportItem);
                                km = targetFile.RpBinZ();
                                kn = true;
                            }
                        }
                        else
                            shouldUpload = true;
                    }
                    else if (km != string.Empty)
                        shouldUpload = true;
                    else if ((object)listItem == null && AwEuw == 0 && ExportConfig.FileOptions.VersionType != Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LatestVersion)
                        targetFile = cIeY8Z(targetFile, exportItem);
                }
                else if (targetFile.ObjectExists() && migrateOnFallback)
                {
                    bool isNewerVersion = false;
                    targetFile.GetObjectVersion().ToString();
                    // With LatestVersion the version comparison is skipped, so only the modified
                    // dates decide.
                    if (ExportConfig.FileOptions.VersionType != Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LatestVersion)
                    {
                        try
                        {
                            // In this branch the version strings are compared as doubles, so 4.0
                            // against an existing 3.5 counts as newer. A conversion failure is
                            // logged and leaves the flag false.
                            double versionNumber = System.Convert.ToDouble(eh);
                            if (!string.IsNullOrEmpty(existingVersionLabel))
                            {
                                double existingVersionNumber = System.Convert.ToDouble(existingVersionLabel);
                                isNewerVersion = versionNumber > existingVersionNumber;
                                Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bml(), Strings.cmi(), versionNumber, existingVersionNumber);
                            }
                        }
                        catch (System.Exception ex)
                        {
                            Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bml(), Strings.cir(), ex.Message);
                        }
                    }

                    shouldUpload = System.DateTime.Compare(itemModified, targetFile.GetTimeModified()) > 0 ? true : isNewerVersion;

                    Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bml(), Strings.cmj(),
                        itemModified, targetFile.GetTimeModified(), isNewerVersion);

                    // A declined upload is recorded with ResultNumber 2 and a reason before oJu9V
                    // runs. Execution continues, and the stream or response branch then returns
                    // false.
                    if (!shouldUpload)
                    {
                        ResultNumber = 2;
                        ed = Strings.cit();
                        oJu9V();
                    }

                    // The outcome is stored so that later calls see whether this item's newer
                    // version was accepted.
                    newVersionAccepted = shouldUpload;
                }

                // The CSOM branch runs only when xFLKoZ() is above 1 and the source is published.
                // It rewrites a single field on the target instead of uploading the downloaded
                // content.
                if ((int)SiteSettings.GetWeb().RequestManager.xFLKoZ() > 1 && isPublished != false)
                {
                    // TryPrepareFile runs only if FinishItemExport succeeds, because && stops at
                    // the first false result. Both calls receive the same target.
                    if (FinishItemExport(targetFile, sourceUrl, 1) && TryPrepareFile(targetFile, 1))
                    {
                        if ((object)listItem != null)
                        {
                            // fieldValue stays empty when the source lacks the Strings.cgq()
                            // property or holds null for it, so the target field is then cleared.
                            if (listItem.GetItemProperties().ContainsKey(Strings.cgq()) && listItem.GetItemProperties()[Strings.cgq()] != null)
                                fieldValue = listItem.GetItemProperties()[Strings.cgq()].ToString();
                        }
                        else if ((object)documentFile != null &&
                            documentFile.GetItemProperties().ContainsKey(Strings.cgq()) &&
                            documentFile.GetItemProperties()[Strings.cgq()] != null)
                            fieldValue = documentFile.GetItemProperties()[Strings.cgq()].ToString();

                        // The context is created for the target web and disposed at the end of the
                        // using block, even when a query throws.
                        using (Microsoft.SharePoint.Client.ClientContext context = ClientContextFactory2.GetNewClientContext(SiteSettings.GetWeb().GetObjectUrl()))
                        {
                            Microsoft.SharePoint.Client.List list = context.Web.Lists.GetById(SiteSettings.GetObjectId());
                            context.Load(list);
                            // The list must be loaded and the query run before EnableVersioning
                            // and EnableMinorVersions can be read.
                            context.ExecuteQuery();
                            bool created = false;
                            bool versioningEnabled = list.EnableVersioning;
                            bool minorVersionsEnabled = list.EnableMinorVersions;
                            Microsoft.SharePoint.Client.File file = null;
                            if (!targetFile.ObjectExists())
                            {
                                // A missing target is created as a wiki page template file in the
                                // list's root folder. created records this for the result message.
                                file = list.RootFolder.Files.AddTemplateFile(targetFile.GetObjectUrl(), Microsoft.SharePoint.Client.TemplateFileType.WikiPage);
                                created = true;
                            }
                            else
                                file = context.Web.GetFileByServerRelativeUrl(targetFile.GetObjectUrl());
                            // This round trip commits the file creation, or loads the existing
                            // file, before its list item is requested.
                            context.ExecuteQuery();
                            // Forcing isPublished here makes the final block check the file in as
                            // a minor version.
                            isPublished = true;

                            Microsoft.SharePoint.Client.ListItem fileItem = file.ListItemAllFields;
                            context.Load(fileItem);
                            // The item has to be loaded before it can be assigned, and the second
                            // query saves the field change.
                            context.ExecuteQuery();
                            fileItem[Strings.cgq()] = fieldValue;
                            fileItem.Update();
                            context.ExecuteQuery();
                            // ResetStatus is called after the server-side change and before the
                            // ObjectExists checks that follow.
                            targetFile.ResetStatus();
                            // The created and updated results both use ResultNumber 1 and differ
                            // only in the message in ed. The URLs and names reported come from the
                            // target and from the source type.
                            if (created)
                            {
                                ed = Strings.cmk();
                                ResultNumber = 1;
                                ea = targetFile.GetFullUrl();
                                targetName = targetFile.RpBinZ();
                                eb = SiteSettings.GetFullUrl();
                                if (typeof(RemoteSiteModel.SourceListItem).Equals(source.GetType()))
                                {
                                    XPmaEZ = listItem.zer9I().GetFullUrl();
                                    dy = FieldMappingSource.GetFullUrl();
                                    objectName = listItem.zer9I().RpBinZ();
                                }
                                else
                                {
                                    XPmaEZ = documentFile.GetFullUrl();
                                    dy = FieldMappingSource.GetFullUrl();
                                    objectName = documentFile.RpBinZ();
                                }

                                oJu9V();
                            }
                            else
                            {
                                ResultNumber = 1;
                                ed = Strings.cml();
                                ea = targetFile.GetFullUrl();
                                targetName = targetFile.RpBinZ();
                                eb = SiteSettings.GetFullUrl();
                                if (typeof(RemoteSiteModel.SourceListItem).Equals(source.GetType()))
                                {
                                    XPmaEZ = listItem.zer9I().GetFullUrl();
                                    dy = FieldMappingSource.GetFullUrl();
                                    objectName = listItem.zer9I().RpBinZ();
                                }
                                else
                                {
                                    XPmaEZ = documentFile.GetFullUrl();
                                    dy = FieldMappingSource.GetFullUrl();
                                    objectName = documentFile.RpBinZ();
                                }

                                oJu9V();
                            }
                        }
                    }
                }
                else if (stream != null)
                {
                    if (SiteSettings.__n44743630dc4ac83e8f128480() == 1)
                    {
                        if (shouldUpload)
                            UploadFile(targetFile, sourceUrl, 1, StripCustomProperties(stream, fileName));
                        else
                            return false;
                    }
                    else
                        UploadDocumentStream(exportItem, source, fileName, 1, stream, itemSize);
                }
                else if (!useStream)
                {
                    if (shouldUpload)
                        UploadFile(targetFile, sourceUrl, 1, useStream, response);
                    else
                        return false;
                }

                // This log line is also written after the CSOM and response branches, because
                // neither of them sets a stream.
                if (stream == null)
                {
                    Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bml(), Strings.cmc(), Strings.cmm());
                    // A declined upload that had no stream ends the call here with false in the
                    // same mode the stream branch tests.
                    if (SiteSettings.__n44743630dc4ac83e8f128480() == 1 && shouldUpload == false)
                        return false;
                }

                // Post-processing needs no exception so far, a true gn, and a target that exists
                // after the upload.
                if (succeeded && gn && targetFile.ObjectExists())
                {
                    // Only for list template id 117, and only when the target name ends with
                    // Strings.cmn(), is VnG6EZ called with the target URL.
                    if (SiteSettings.GetListTemplateId() == 117 && targetFile.RpBinZ().EndsWith(Strings.cmn(), System.StringComparison.InvariantCultureIgnoreCase))
                        SiteSettings.GetWeb().VnG6EZ(targetFile.GetFullUrl());

                    // jr maps each source list item id to its target item id for alert migration.
                    // An id already present is not added twice, which keeps Add from throwing on
                    // repeated versions.
                    if (ExportConfig.SharePointContentOptions.AlertOption == Pelvera.XPlica.Exporting.Model.SPContentOptions.AlertOptions.Migrate
                        && (object)documentFile != null && (object)targetFile != null && (object)documentFile.GetListItems() != null
                        && (object)targetFile.GetListItems() != null && jr != null
                        && !jr.ContainsKey(documentFile.GetListItems().GetObjectId()))
                        jr.Add(documentFile.GetListItems().GetObjectId(), targetFile.GetListItems().GetObjectId());

                    if (ExportConfig.SharePointContentOptions.WorkflowOption == Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowSettings.Migrate
                        && ExportConfig.SharePointContentOptions.WorkflowType != Pelvera.XPlica.Exporting.Model.SPContentOptions.ExportWorkFlowType.Empty
                        && (object)documentFile != null && (object)targetFile != null && (object)documentFile.GetListItems() != null
                        && (object)targetFile.GetListItems() != null && ju != null
                        && !ju.ContainsKey(targetFile.GetListItems())
                        && ((System.Collections.CollectionBase)documentFile.GetListItems().__n94fdd11cfb912fdac9f4450c()).Count > 0)
                    {
                        // The source's PermissionEntry2 entries are copied into a new list and
                        // stored in ju under the target item. A target already in ju keeps its
                        // first list.
                        System.Collections.Generic.List<RemoteSiteModel.PermissionEntry2> permissionEntries =
                            new System.Collections.Generic.List<RemoteSiteModel.PermissionEntry2>();
                        foreach (RemoteSiteModel.PermissionEntry2 entry in (System.Collections.CollectionBase)documentFile.GetListItems().__n94fdd11cfb912fdac9f4450c())
                            permissionEntries.Add(entry);
                        ju.Add(targetFile.GetListItems(), permissionEntries);
                    }

                    // Active workflow names are collected only when k5DmO is set and both webs are
                    // of the SharePoint2013 family. An empty result adds nothing to jv.
                    if (k5DmO && ExportConfig.SharePointContentOptions.WorkflowOption == Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowSettings.Migrate
                        && ExportConfig.SharePointContentOptions.WorkflowType != Pelvera.XPlica.Exporting.Model.SPContentOptions.ExportWorkFlowType.Empty
                        && (object)documentFile != null && (object)targetFile != null && documentFile.GetList().GetWeb().GetObjectVersion().GetServerFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2013
                        && targetFile.GetList().GetWeb().GetObjectVersion().GetServerFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2013
                        && (object)documentFile.GetListItems() != null && (object)targetFile.GetListItems() != null
                        && jv != null && !jv.ContainsKey(targetFile.GetListItems()))
                    {
                        System.Collections.Generic.List<string> workflowNames = GetItemActiveWorkflowNames(documentFile.GetListItems());
                        if (workflowNames.Count > 0)
                            jv.Add(targetFile.GetListItems(), workflowNames);
                    }

                    // v93rl receives both webs and the source and target URLs, for documents only.
                    if ((object)documentFile != null)
                        v93rl(FieldMappingSource.GetWeb(), SiteSettings.GetWeb(),
                            documentFile.GetFullUrl(), targetFile.GetFullUrl());

                    if (ExportConfig.Webparts.option == Pelvera.XPlica.Exporting.Model.WebParts.ExportWebpartType.Empty && ExportConfig.Webparts.pageWebparts == Pelvera.XPlica.Exporting.Model.WebParts.PageWebparts.Empty)
                    {
                        // When webPartAction is Retain, a target for which SHPGf() is true is left
                        // alone. Any other action always proceeds.
                        if (ExportConfig.Webparts.webPartAction != Pelvera.XPlica.Exporting.Model.WebParts.ExistingWebpartSettings.Retain || (ExportConfig.Webparts.webPartAction == Pelvera.XPlica.Exporting.Model.WebParts.ExistingWebpartSettings.Retain && !targetFile.SHPGf()))
                        {
                            if ((object)documentFile != null && documentFile.SHPGf())
                            {
                                // A source document for which SHPGf() is true is recorded for a
                                // later web part pass, and the check-in and view update below are
                                // skipped for it.
                                deferredForWebParts = true;
                                try
                                {
                                    System.Collections.Generic.IEnumerable<MigrationGroup> groups =
                                        System.Linq.Enumerable.Cast<MigrationGroup>(ng6c6);
                                    // Groups are matched on source list and target list URLs,
                                    // ignoring case, so each list pair has one group collecting
                                    // its records.
                                    System.Collections.Generic.IEnumerable<MigrationGroup> matches =
                                        System.Linq.Enumerable.Where<MigrationGroup>(groups,
                                            group => string.Equals(group.dwj.GetFullUrl(), FieldMappingSource.GetFullUrl(), System.StringComparison.InvariantCultureIgnoreCase)
                                                && string.Equals(group.dwi.GetFullUrl(), SiteSettings.GetFullUrl(), System.StringComparison.InvariantCultureIgnoreCase)
                                        );

                                    // The record captures the names, the parent folder URLs, the
                                    // approval and status values, the titles, and both pairs of
                                    // created and modified dates from the current shared fields.
                                    MigrationRecord record = new MigrationRecord();
                                    record.dwo = documentFile.RpBinZ();
                                    record.EakBAZ = targetFile.RpBinZ();
                                    record.dwp = documentFile.__nd8854e557838932bfe799d76().GetRelativeUrl();
                                    record.JS7vYZ = targetFile.__nd8854e557838932bfe799d76().GetRelativeUrl();
                                    record.dwq = approvalStatus;
                                    record.IQWmi = approvalAuthor;
                                    record.SbgasZ = itemStatus;
                                    record.dwt = defaultWebTitle;
                                    record.PLJQH = defaultListTitle;
                                    record.dwr = itemCreated;
                                    record.dws = createdDateUtc;

                                    record.rCFx3 = itemModified;
                                    record.o62uwZ = gt;
                                    record.pGfFq = SInaxZ;

                                    // With no matching group a new one is created for the pair.
                                    // Otherwise the record is appended to the first match.
                                    if (System.Linq.Enumerable.Count<MigrationGroup>(matches) == 0)
                                    {
                                        MigrationGroup newGroup = new MigrationGroup();
                                        newGroup.dwj = documentFile.GetList();
                                        newGroup.dwi = targetFile.GetList();
                                        newGroup.dwn.Add(record);
                                        ng6c6.Add(newGroup);
                                    }
                                    else if (System.Linq.Enumerable.Count<MigrationGroup>(matches) > 0)
                                    {
                                        MigrationGroup existingGroup = new MigrationGroup();
                                        existingGroup = System.Linq.Enumerable.FirstOrDefault<MigrationGroup>(matches);
                                        existingGroup.dwn.Add(record);
                                    }
                                }
                                catch (System.Exception ex)
                                {
                                    Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bhs(),
                                        Strings.cmo(), targetFile.RpBinZ(), ex.Message);
                                }

                                // The web-level group in Dji7UZ is keyed on the source and target
                                // web URLs and is added once per pair, when k5DmO is false.
                                if (!k5DmO)
                                {
                                    try
                                    {
                                        System.Collections.Generic.IEnumerable<MigrationGroup> siteGroups =
                                            System.Linq.Enumerable.Cast<MigrationGroup>(Dji7UZ);
                                        System.Collections.Generic.IEnumerable<MigrationGroup> siteMatches =
                                            System.Linq.Enumerable.Where<MigrationGroup>(siteGroups,
                                                group => string.Equals(group.dwk, FieldMappingSource.GetWeb().GetObjectUrl(), System.StringComparison.InvariantCultureIgnoreCase)
                                                    && string.Equals(group.dwl, SiteSettings.GetWeb().GetObjectUrl(), System.StringComparison.InvariantCultureIgnoreCase)
                                            );
                                        if (System.Linq.Enumerable.Count<MigrationGroup>(siteMatches) == 0)
                                        {
                                            MigrationGroup siteGroup = new MigrationGroup();
                                            siteGroup.dwm = FieldMappingSource.GetWeb();
                                            siteGroup.sk8iJZ = SiteSettings.GetWeb();

                                            siteGroup.dwk = FieldMappingSource.GetWeb().GetObjectUrl();
                                            siteGroup.dwl = SiteSettings.GetWeb().GetObjectUrl();
                                            Dji7UZ.Add(siteGroup);
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bhs(),
                                            Strings.cmp(), ex.Message);
                                    }
                                }
                            }

                            try
                            {
                                // The view update needs the file not deferred,
                                // __n7f94165e1ce3efd0c51d088c() equal to Strings.dzm() ignoring
                                // case, and a ViewUpdater whose dyq is true.
                                if (!deferredForWebParts && documentFile.__n7f94165e1ce3efd0c51d088c().Equals(Strings.dzm(), System.StringComparison.InvariantCultureIgnoreCase)
                                    && ViewUpdater != null && ViewUpdater.dyq)
                                {
                                    System.String localPath =
                                        string.Empty;
                                    System.Uri siteUri =
                                        new System.Uri(FieldMappingSource.GetWeb().GetObjectUrl());
                                    localPath = siteUri.LocalPath;

                                    // A blank local path of the source web URL is replaced by
                                    // Strings.bme(), so auy always receives a non-empty path.
                                    if (string.IsNullOrEmpty(localPath.Trim()))
                                        localPath = Strings.bme();

                                    if (localPath != null && localPath != string.Empty)
                                        try
                                        {
                                            ViewUpdater.auy(localPath, targetFile.GetFullUrl());
                                        }
                                        catch (System.Exception ex)
                                        {
                                            Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bml(),
                                                Strings.cmq(), ex.Message);
                                        }
                                }
                            }
                            catch (System.Exception ex)
                            {
                                Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(),
                                    Strings.cmr(), ex.Message);
                            }

                            // A checked-out target is checked in as a minor version if the source
                            // was published, and with an overwrite check-in otherwise.
                            if (!deferredForWebParts)
                            {
                                try
                                {
                                    targetFile.ResetStatus();
                                    if (targetFile.__n3a58cf484cbab43c1b6169c8())
                                    {
                                        if (isPublished)
                                            targetFile.CheckIn("", Pelvera.SharePoint.Remoting.RequestManagement.CheckInType.MinorCheckIn);
                                        else
                                            targetFile.CheckIn("", Pelvera.SharePoint.Remoting.RequestManagement.CheckInType.OverwriteCheckIn);
                                    }
                                }
                                catch (System.Exception ex)
                                {
                                    Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bml(), Strings.cms(), ex.Message);
                                }
                            }
                        }
                    }

                    // Permissions are copied unless the option is DoNotMigrate, and only when the
                    // source server family is known.
                    if (ExportConfig.PermissionSettings.option != Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate
                        && FieldMappingSource.GetWeb().GetObjectVersion().GetServerFamily() > Pelvera.SharePoint.Remoting.SPVersionFamily.Unknown)
                        MigratePermissions((AuthModels.PermissionTarget)documentFile, true, targetFile.GetObjectUrl(), targetFile.GetFullUrl(), sourceUrl, documentFile.__nfecd04faa5184d46841d4c5c());


                    // Pending results are flushed when no web part export is configured, or when
                    // permissions are migrated.
                    if ((ExportConfig.Webparts.option == Pelvera.XPlica.Exporting.Model.WebParts.ExportWebpartType.Empty
                        && ExportConfig.Webparts.pageWebparts == Pelvera.XPlica.Exporting.Model.WebParts.PageWebparts.Empty)
                        || (ExportConfig.PermissionSettings.option != Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate
                        && FieldMappingSource.GetWeb().GetObjectVersion().GetServerFamily() > Pelvera.SharePoint.Remoting.SPVersionFamily.Unknown))
                    {
                        // The current item's pending text in kc is queued first and then cleared,
                        // so it is replayed with the others and not queued twice.
                        if (!string.IsNullOrEmpty(kc))
                        {
                            targetName = targetFile.RpBinZ();
                            if ((object)documentFile != null)
                                objectName = documentFile.RpBinZ();

                            PendingOperation pending =
                                new PendingOperation(ea, objectName, targetName, eh, defaultApprovalState, eg, kc,
                                ResultRemarks, tZAXpZ);
                            pendingOperations.Add(pending);
                            kc = string.Empty;
                        }

                        // Each queued operation is copied back into the shared result fields
                        // before oJu9V runs. The fields therefore end up holding the last
                        // operation's values.
                        foreach (PendingOperation operation in pendingOperations)
                        {
                            ea = operation.Url;
                            objectName = operation.dym;
                            targetName = operation.FIvFQ;
                            eh = operation.dyn;
                            defaultApprovalState = operation.u1wCR;
                            eg = operation.fvsLKZ;
                            ed = operation.dyo;
                            ResultNumber = operation.IivpQ;
                            oJu9V();
                        }
                    }

                    try
                    {
                        // Only the Strings.cmt() value survives: the staged collection is cleared,
                        // that value alone is restaged, and __nb1de322261b38d327e7f44a5 is then
                        // called.
                        if (targetFile.leFw1Z()[Strings.cmt()] != null)
                        {
                            System.String preservedValue = targetFile.leFw1Z()[Strings.cmt()];
                            targetFile.leFw1Z().Clear();
                            targetFile.StageMetadataValue(Strings.cmt(), preservedValue);
                            targetFile.__nb1de322261b38d327e7f44a5(false, "");
                        }
                    }
                    catch (System.Exception ex)
                    {
                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bml(),
                            Strings.cmu(), ex.Message);
                    }
                }
                else if (!gn && !string.IsNullOrEmpty(kc))
                {
                    if ((ExportConfig.Webparts.option == Pelvera.XPlica.Exporting.Model.WebParts.ExportWebpartType.Empty
                        && ExportConfig.Webparts.pageWebparts == Pelvera.XPlica.Exporting.Model.WebParts.PageWebparts.Empty)
                        || (ExportConfig.PermissionSettings.option != Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate
                        && FieldMappingSource.GetWeb().GetObjectVersion().GetServerFamily() > Pelvera.SharePoint.Remoting.SPVersionFamily.Unknown))
                    {
                        PendingOperation pendingOperation =
                            new PendingOperation(ea, objectName, targetName, eh, defaultApprovalState, eg, kc,
                            ResultRemarks, tZAXpZ);
                        pendingOperations.Add(pendingOperation);
                        kc = string.Empty;
                    }
                }

                // This block runs for list items and documents alike, unless the file was deferred
                // for the web part pass.
                if (!deferredForWebParts)
                {
                    try
                    {
                        if (isPublished)
                        {
                            targetFile.ResetStatus();
                            if (targetFile.__n3a58cf484cbab43c1b6169c8())
                                targetFile.CheckIn("", Pelvera.SharePoint.Remoting.RequestManagement.CheckInType.MinorCheckIn);
                        }

                        // SyncFileMetadata runs only when no exception has occurred and the target
                        // exists.
                        if (succeeded && targetFile.ObjectExists())
                            SyncFileMetadata(targetFile);
                    }
                    catch (System.Exception ex)
                    {
                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(
                            Strings.bml(), Strings.cmv(), ex.Message);
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Any exception in the steps above ends here. The error fields are set to
                // ResultNumber -1, the exception message and the export item URL.
                succeeded = false;
                Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.big(), Strings.cmc(), ex.Message);
                ResultNumber = -1;
                ed = Strings.cmw();
                ResultRemarks = ex.Message;
                ea = exportItem.GetFullUrl();
            }
            finally
            {
                // The finally block closes the stream on every exit, including the early returns
                // of false and the exception path.
                if (stream != null)
                {
                    stream.Close();
                    stream.Dispose();
                    stream = null;
                }
            }

            // After a failure, isListRuleActive is set before oJu9V runs with the error values set
            // in the catch.
            if (!succeeded)
            {
                isListRuleActive = true;
                oJu9V();
            }

            return succeeded;
        }
    }
}
