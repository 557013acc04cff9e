/*
 * Resolves an Active Directory group's members and writes them to XML, reads child counts for a
 * library folder, and exports one SharePoint folder or list to a local path. WriteGroupMembers
 * splits a domain out of the group name. It tries each matching configured credential profile in
 * turn, or the current domain when none match, and logs failures instead of throwing. ExportFolder
 * drives the main path: it resets many shared instance fields, evaluates rules, and computes a
 * target path. It may then write metadata, create a local folder and report it through kn, and
 * finally send item and subfolder export requests through fy.SendRequest. GetChildCounts feeds
 * ExportFolder two flags that decide whether those requests are sent. The counters fg, G5S1RZ, ey
 * and ex build up between kn calls and are zeroed after each one, and ev and ew are zeroed after
 * each kk call.
 */
namespace Pelvera.SPListX.Exporting
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.DirectoryServices.AccountManagement;
    using System.Linq;
    using System.Net;
    using System.Threading.Tasks;
    using System.Xml;
    using ADCredentialsInformaitons = Pelvera.SPListX.Exporting.Model.ADCredentialsInformaitons;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.SharePoint.Remoting.RequestManagement;

    public partial class ListExporter : g, IMetadataTracker, __na963f81adc3205f5338c655e.C0mct
    {
        /// <summary>
        /// Writes at most one element per call for the named group, listing its members' names.
        /// Errors are logged and swallowed. On several paths that find no group, or that fail, the
        /// group name is added to ha instead.
        /// </summary>
        private void WriteGroupMembers(XmlTextWriter writer, string groupName)
        {
            string userName;
            bool membersWritten;
            PrincipalContext context;
            string[] nameParts, addressParts;
            List<ADCredentialsInformaitons> credentials;
            NetworkCredential credential;
            string[] profileParts;
            GroupPrincipal group;
            PrincipalSearchResult<Principal> members;
            IEnumerable<string> memberNames;
            GroupPrincipal domainGroup;
            PrincipalSearchResult<Principal> domainMembers;
            IEnumerable<string> domainMemberNames;
            // Stays empty only if an exception is thrown before one of the three branches below
            // assigns it.
            string domain = string.Empty;

            userName = string.Empty;
            membersWritten = false;
            context = null;
            try
            {
                try
                {
                    if (groupName.Contains(b.ar.μ()))
                    {
                        nameParts = groupName.Split(new char[] { '\\' });
                        domain = nameParts[0];
                    }
                    else if (groupName.Contains(b.ar.xc()))
                    {
                        addressParts = groupName.Split(new char[] { '@' });
                        domain = addressParts[1];
                    }
                    else
                    {
                        domain = groupName;
                    }
                    // When hc is null no directory lookup is tried at all, and the group name goes
                    // straight into ha.
                    if (hc != null)
                    {
                        // Only credential entries whose ServerName equals the derived domain
                        // exactly (case-sensitive string equality) are tried, in list order. An
                        // empty result switches to the current-domain lookup below.
                        credentials = hc.ActiveDirectoryCredential.Cast<ADCredentialsInformaitons>().Where(information => information.ServerName == domain).ToList<ADCredentialsInformaitons>();
                        if (credentials.Count > 0)
                        {
                            foreach (ADCredentialsInformaitons information in credentials)
                            {
                                try
                                {
                                    // The password comes from the stored profile credential. The
                                    // user name drops any prefix before the backslash, so a
                                    // profile "CORP\svc" logs in as "svc".
                                    credential = (NetworkCredential)__na963f81adc3205f5338c655e.Qen7jZ.GetProfileCredential(information.ProfileName);
                                    if (information.ProfileName.Contains(b.ar.μ()))
                                    {
                                        profileParts = information.ProfileName.Split(new char[] { '\\' });
                                        userName = profileParts[1];
                                    }
                                    else
                                    {
                                        userName = information.ProfileName;
                                    }
                                    // The context is kept in the shared variable so that the outer
                                    // finally can dispose the last one created.
                                    if (!membersWritten)
                                    {
                                        // With SSLValue set, the context uses
                                        // ContextOptions.SecureSocketLayer and a null container.
                                        // Otherwise the overload with default options is used.
                                        if (information.SSLValue)
                                        {
                                            context = new PrincipalContext(ContextType.Domain, information.ServerName, (string)null, ContextOptions.SecureSocketLayer, userName, credential.Password);
                                        }
                                        else
                                        {
                                            context = new PrincipalContext(ContextType.Domain, information.ServerName, userName, credential.Password);
                                        }
                                        // The lookup uses the full groupName string as the
                                        // SamAccountName, including any domain prefix or suffix it
                                        // carries.
                                        group = GroupPrincipal.FindByIdentity(context, IdentityType.SamAccountName, groupName);
                                        if (group != null)
                                        {
                                            // Local-scope groups are skipped and the next matching
                                            // credential is tried. The continue also bypasses the
                                            // ha.Add below, so a group found only as Local is
                                            // neither written nor recorded. A null GroupScope is
                                            // accepted.
                                            if (group.GroupScope.HasValue && group.GroupScope.Value == GroupScope.Local)
                                            {
                                                continue;
                                            }
                                            // The name projection is lazy. Members are enumerated
                                            // while the loop below writes them, so directory
                                            // errors raised there land in the per-credential
                                            // catch.
                                            members = group.GetMembers();
                                            memberNames = members.Cast<Principal>().Select(memberPrincipal => memberPrincipal.Name);
                                            membersWritten = true;
                                            // Output shape: an outer element carrying the group
                                            // name and a fixed second attribute, an inner element,
                                            // then one child element per member name. Both
                                            // elements are closed before the break.
                                            writer.WriteStartElement(b.ar.xd());
                                            writer.WriteAttributeString(b.ar.xe(), groupName);
                                            writer.WriteAttributeString(b.ar.xf(), b.ar.xg());
                                            writer.WriteStartElement(b.ar.xh());
                                            foreach (string memberName in memberNames)
                                            {
                                                writer.WriteElementString(b.ar.xi(), memberName);
                                            }
                                            writer.WriteEndElement();
                                            writer.WriteEndElement();
                                            // Stops trying further credentials once one of them
                                            // has produced the group's element.
                                            break;
                                        }
                                        // Reached when FindByIdentity returned null for this
                                        // credential. With several failing credentials the same
                                        // name can be added to ha more than once.
                                        ha.Add(groupName);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // An exception for one credential is logged and the loop goes
                                    // on to the next matching credential.
                                    membersWritten = false;
                                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.xj(), b.ar.xk(), ex.Message);
                                }
                            }
                        }
                        else
                        {
                            // No credential matches the domain, so a PrincipalContext for the
                            // current domain is built with the process's own identity. The using
                            // block disposes it at the end of the block.
                            try
                            {
                                using (context = new PrincipalContext(ContextType.Domain))
                                {
                                    domainGroup = GroupPrincipal.FindByIdentity(context, IdentityType.SamAccountName, groupName);
                                    if (domainGroup != null)
                                    {
                                        // The scope test mirrors the credential path: null or
                                        // non-Local scope is written. A Local group writes nothing
                                        // and is not added to ha.
                                        if (!domainGroup.GroupScope.HasValue || domainGroup.GroupScope.Value != GroupScope.Local)
                                        {
                                            domainMembers = domainGroup.GetMembers();
                                            domainMemberNames = domainMembers.Cast<Principal>().Select(memberPrincipal => memberPrincipal.Name);
                                            membersWritten = true;
                                            writer.WriteStartElement(b.ar.xd());
                                            writer.WriteAttributeString(b.ar.xe(), groupName);
                                            writer.WriteAttributeString(b.ar.xf(), b.ar.xg());
                                            writer.WriteStartElement(b.ar.xh());
                                            foreach (string memberName in domainMemberNames)
                                            {
                                                writer.WriteElementString(b.ar.xi(), memberName);
                                            }
                                            writer.WriteEndElement();
                                            writer.WriteEndElement();
                                        }
                                    }
                                    else
                                    {
                                        ha.Add(groupName);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // Any failure in the current-domain lookup records the group name
                                // in ha and logs the message.
                                ha.Add(groupName);
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.xj(), b.ar.xk(), ex.Message);
                            }
                        }
                    }
                    else
                    {
                        ha.Add(groupName);
                    }
                }
                catch (Exception ex)
                {
                    // Catches failures outside the per-credential handlers, for example while
                    // filtering credentials, and only logs them without touching ha.
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.xj(), b.ar.xk(), ex.Message);
                }
            }
            finally
            {
                // Disposes whichever context was assigned last, including the one already disposed
                // by the using block above.
                if (context != null)
                {
                    context.Dispose();
                }
            }
        }

        /// <summary>
        /// Sets two ref flags that tell ExportFolder whether it should request items and
        /// subfolders. Both start true. They are narrowed only for the SP2010 server family when
        /// the folder and its list item properties exist. Any other case, or any exception, leaves
        /// or restores both as true.
        /// </summary>
        private void GetChildCounts(RemoteSiteModel.LibraryFolder folder, ref bool hasItems, ref bool hasSubFolders)
        {
            try
            {
                hasItems = true;
                hasSubFolders = true;
                if (currentWeb != null && currentWeb.GetObjectVersion().GetServerFamily() == SPVersionFamily.SP2010 && folder != null && folder.GetListItemProperties() != null)
                {
                    Hashtable properties = folder.GetListItemProperties();
                    int itemCount = 0;
                    int folderCount = 0;
                    // Each count is read by calling ToString on a property value, and an
                    // unparsable value counts as 0. For example, "3" and "0" give hasItems true
                    // and hasSubFolders false. A missing key yields null, ToString throws, and the
                    // catch sets both flags back to true.
                    if (!int.TryParse(properties[b.ar.wx()].ToString(), out itemCount))
                    {
                        itemCount = 0;
                    }
                    if (!int.TryParse(properties[b.ar.wy()].ToString(), out folderCount))
                    {
                        folderCount = 0;
                    }
                    hasSubFolders = folderCount > 0;
                    hasItems = itemCount > 0;
                    // Logs the folder URL together with the two derived flags for this folder.
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.vu(), new object[] { folder.GetFullUrl(), b.ar.wz(), hasSubFolders, b.ar.xa(), hasItems });
                    properties = null;
                }
            }
            catch (Exception ex)
            {
                hasItems = true;
                hasSubFolders = true;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.xb(), ex.Message);
            }
        }

        /// <summary>
        /// Exports one folder or list. The source is matched by exact runtime type, so subclasses
        /// of LibraryFolder or SiteList do not match. Returns false when a list item with view
        /// fields is refused, when the folder step fails, when DoNotImportAnyContent is set, or
        /// after items when ImportTopLevelOnly is set. Otherwise it returns true, including after
        /// caught exceptions. The order is: reset shared fields, metadata and local folder
        /// creation, item request, then subfolder request.
        /// </summary>
        private bool ExportFolder(string folderUrl, string destinationPath, bool createSubFolder, double level, object source, RemoteSiteModel.ListViewInfo listItem, ListExporter.i status)
        {
            bool success = true;
            bool folderProcessed = false;
            string errorMessage = string.Empty;
            bool folderCreated = false, exportItemFolder = false;
            // Guid.Empty when no listItem is given, which disables the per-item folder branch
            // further down.
            Guid itemId = listItem != null ? listItem.GetObjectId() : Guid.Empty;
            RemoteSiteModel.LibraryFolder folder = null;
            // Both dates default to the current time and are replaced with the server times for a
            // folder source. They are used only to stamp a local folder this call created.
            DateTime createdDate = DateTime.Now;
            DateTime modifiedDate = DateTime.Now;
            string folderName;
            string targetPath = destinationPath;
            string sourceUrl = folderUrl;
            string folderTitle = folderUrl;
            RemoteSiteModel.SiteList sourceList = null;
            bool isList = false;
            // Both flags default to true. Only GetChildCounts, which is called for folder sources
            // only, can clear them, so a list source always counts as having items and subfolders.
            bool hasSubFolders = true;
            bool hasItems = true;
            Task<string> permissionTask;
            bool exportListDirectly;
            RemoteSiteModel.ContentTypeInfo listSettings;
            string listFileName, itemFolderName;
            ListExporter.j itemRequest;
            ListExporter.n alternateItemRequest;
            ListExporter.k folderRequest;
            // Per-call reset of shared fields. clImz is read after ApplyFilterRules to set hy or
            // hx, and ev and ew are passed to kk after each item request.
            clImz = string.Empty;
            ew = 0;
            ev = 0;
            et = false;
            // These two lines run before any try block, so a null status or currentWeb throws
            // straight to the caller instead of being logged.
            MB3y8Z = status.mg;
            ed = currentWeb.GetObjectVersion().GetServerFamily().ToString();
            try
            {
                try
                {
                    // Any other source type, or a null source, leaves folder null. The first
                    // dereference then throws into the outer catch, which logs, and the method
                    // still returns true.
                    if (typeof(RemoteSiteModel.LibraryFolder).Equals(source.GetType()))
                    {
                        folder = (RemoteSiteModel.LibraryFolder)source;
                        createdDate = folder.GetTimeCreated();
                        modifiedDate = folder.GetTimeModified();
                        exportItemFolder = false;
                        // For a folder, a subfolder is created only if the caller asked for one
                        // and either the folder's own check or
                        // CreateTopLevelFolderForEmptyListItems holds.
                        createSubFolder = createSubFolder && (folder.__n65654c40500017ff5c31e1be() || fz.FolderOptions.CreateTopLevelFolderForEmptyListItems);
                        // May clear hasItems or hasSubFolders, which later skips the item or
                        // subfolder request for this folder.
                        GetChildCounts(folder, ref hasItems, ref hasSubFolders);
                    }
                    else if (typeof(RemoteSiteModel.SiteList).Equals(source.GetType()))
                    {
                        sourceList = (RemoteSiteModel.SiteList)source;
                        // For a list, its root folder stands in as the folder, and both dates are
                        // simply the current time.
                        folder = sourceList.GetRootFolder();
                        createdDate = DateTime.Now;
                        modifiedDate = DateTime.Now;
                        // True when the metadata type is View, or when physical files are exported
                        // without a metadata file and the view option is not DoNotExportView. It
                        // enables the per-item folder branch and exempts the view-fields early
                        // return.
                        exportItemFolder = fz.Metadata.MetadataType == Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.View || (fz.FileOptions.ExportPhysicalFile && !fz.Metadata.CreateMetadataFile && !(fz.ViewOptions.ViewOptionType == Pelvera.SPListX.Exporting.Model.ViewOptions.ExportViewOption.DoNotExportView));
                        isList = true;
                        createSubFolder = createSubFolder && (sourceList.__nca6afaa0bee23aa7b51b4e07() > 0 || fz.FolderOptions.CreateTopLevelFolderForEmptyListItems);
                    }
                    // A non-empty ib forces rulesValid false, which routes the folder to the
                    // branch that records ib with ResultNumber -4. Otherwise lo judges lists and
                    // lp judges folders.
                    if (string.IsNullOrEmpty(ib))
                    {
                        if (isList)
                            rulesValid = lo(sourceList);
                        else
                            rulesValid = lp(folder, destinationPath, 1d);
                    }
                    else
                        rulesValid = false;

                    folderTitle = folder.GetFullUrl();
                    sourceUrl = folderUrl;
                    // A trailing b.ar.vp() separator is cut off first. The text after the last
                    // remaining separator then becomes the folder name. With no separator,
                    // LastIndexOf returns -1 and the whole URL is used.
                    if (sourceUrl.EndsWith(b.ar.vp()))
                        sourceUrl = sourceUrl.Substring(0, sourceUrl.LastIndexOf(b.ar.vp()));
                    folderName = sourceUrl.Substring(sourceUrl.LastIndexOf(b.ar.vp()) + 1);
                    folderName = CleanFolderName(folderName);
                    targetPath = destinationPath;
                    // An empty cleaned name means no subfolder is appended even when
                    // createSubFolder is true, so content goes directly into destinationPath.
                    if (createSubFolder && folderName.Length > 0)
                        targetPath = System.IO.Path.Combine(targetPath, folderName);

                    // The shared fields for this folder's report row are filled in before ju() and
                    // Lrplb() run: ResultNumber 0, empty remarks, OOkLy 1, and ef stamped with the
                    // current time.
                    dw = b.ar.vq();
                    dx = b.ar.vr();
                    dy = folder.GetFullUrl();
                    LoggedObjectPath = folderTitle + b.ar.vp();
                    dz = targetPath;
                    ek = folder.BYp5WZ();
                    OOkLy = 1;
                    ResultNumber = 0;
                    ResultRemarks = "";
                    eb = "";
                    ec = "";
                    eh = b.ar.Ѕ();
                    ei = b.ar.Ѕ();
                    ef = DateTime.Now;
                    ju();
                    Lrplb();
                    // Starts null so the finally below only disposes a task that was actually
                    // started.
                    permissionTask = null;
                    try
                    {
                        folderProcessed = false;
                        exportListDirectly = false;
                        // The metadata and folder-creation phase runs only with ImportTopLevelOnly
                        // or ImportWithFolderStructure. Otherwise success stays true and control
                        // goes straight to the content checks.
                        if (fz.FolderOptions.ImportTopLevelOnly || fz.FolderOptions.ImportWithFolderStructure)
                        {
                            // This metadata block applies to folders only. Lists skip it even when
                            // metadata columns are requested.
                            if (fz.Metadata.ExportMetadataColumns != 0 && !isList)
                            {
                                if (fz.PermissionOptions.ExportPermission && fz.PermissionOptions.ExportItemPermissions && currentWeb.__n3bb7b983834f2523ff7a01f9())
                                {
                                    // The permissions XML is fetched on a background task so the
                                    // content type lookup can proceed. Its Result is read only in
                                    // the non-direct branch below.
                                    permissionTask = Task<string>.Factory.StartNew(() => GetItemPermissionsXml(folder));
                                }
                                folderProcessed = true;
                                dy = folder.__nd8854e557838932bfe799d76().GetFullUrl();
                                listSettings = currentList.GetContentTypes().GetByInternalNameOrTitle(folder.__na9ab47c819acd40444456dc7());
                                // exportListDirectly starts false. A value of 0 sets it true. The
                                // branch for 1 only ever assigns false, and any other value leaves
                                // it false.
                                if (currentList.__n44743630dc4ac83e8f128480() == 1)
                                {
                                    if (listSettings != null && !listSettings.Id.Equals(b.ar.vs(), StringComparison.InvariantCultureIgnoreCase) && currentList.__ne8c9393ff2519c6b3e0ef511())
                                        exportListDirectly = false;
                                }
                                else if (currentList.__n44743630dc4ac83e8f128480() == 0)
                                    exportListDirectly = true;
                                if (rulesValid)
                                {
                                    if (exportListDirectly)
                                    {
                                        // Direct path: kg derives a file name from the folder's
                                        // items, the items and attachments are exported at level
                                        // 1, and the ev and ew counters are cleared afterwards.
                                        listFileName = kg(folder.GetListItems());
                                        ExportItemAndAttachments(targetPath, listFileName, 1d, folder.GetListItems(), true, itemId);
                                        CZZm0Z(folderTitle);
                                        LoggedObjectPath = folderTitle + b.ar.vp();
                                        OOkLy = 1;
                                        ev = 0;
                                        ew = 0;
                                    }
                                    else
                                    {
                                        if (permissionTask != null)
                                        {
                                            // Blocks until the permission task finishes. A fault
                                            // there surfaces as an exception caught by the handler
                                            // that follows this phase.
                                            gv = permissionTask.Result;
                                        }
                                        if (fz.Metadata.CreateMetadataFile)
                                        {
                                            // The metadata file is written by kh only when the
                                            // folder's own check or
                                            // CreateTopLevelFolderForEmptyListItems holds. kj is
                                            // called either way.
                                            if (folder.__n65654c40500017ff5c31e1be() || fz.FolderOptions.CreateTopLevelFolderForEmptyListItems)
                                                kh(folder.GetList(), folder.GetListItemProperties(), folder.GetItemProperties(), folder.GetFullUrl(), targetPath, itemId, true);
                                        }
                                        kj(folder.GetFullUrl(), ef, df);
                                    }
                                }
                            }

                            // Folder creation and the item-folder step run only for valid rules
                            // and a list template id other than 108. Everything else goes to the
                            // else branch that records ib or a default status.
                            if (rulesValid && folder.GetList().GetListTemplateId() != 108)
                            {
                                if (createSubFolder && fz.FileOptions.ExportPhysicalFile)
                                {
                                    ei = "";
                                    folderCreated = false;
                                    errorMessage = string.Empty;
                                    folderProcessed = true;
                                    try
                                    {
                                        // The folder is created only when a.u.pg(targetPath)
                                        // returns false. Each of fg, fe, ff and G5S1RZ then goes
                                        // up by one before kn reports them.
                                        if (!a.u.pg(targetPath) && rulesValid)
                                        {
                                            fg++;
                                            fe++;
                                            ff++;
                                            G5S1RZ++;
                                            a.u.lDpGfZ(targetPath, folderName);
                                            folderCreated = true;
                                            folderProcessed = true;
                                            kj(folder.GetFullUrl(), ef, df);
                                            success = true;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        success = false;
                                        errorMessage = ex.Message;
                                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vt(), b.ar.vu(), errorMessage);
                                    }
                                    finally
                                    {
                                        // On success ResultNumber becomes 1 and success is reset
                                        // to false. Only the item-folder step below sets it back
                                        // to true, so the later return check depends on that
                                        // second step.
                                        if (success)
                                        {
                                            ResultNumber = 1;
                                            success = false;
                                            // ec takes one of three constants: folder created; not
                                            // created while a.u.pg is false and the empty-folder
                                            // option is off; or neither.
                                            if (folderCreated)
                                            {
                                                ec = b.ar.vv();
                                                ei = "";
                                                dz = targetPath;
                                                if (fz.FileOptions.RetainCreatedDate)
                                                    a.u.pi(targetPath, createdDate);
                                                if (fz.FileOptions.RetainModifiedDate)
                                                    a.u.pj(targetPath, modifiedDate);
                                            }
                                            else if (!a.u.pg(targetPath) && !fz.FolderOptions.CreateTopLevelFolderForEmptyListItems)
                                            {
                                                ec = b.ar.vw();
                                                dz = targetPath;
                                            }
                                            else
                                            {
                                                ec = b.ar.vx();
                                                dz = targetPath;
                                            }
                                            // Both cases report through kn and then zero fg,
                                            // G5S1RZ, ey and ex, so each kn call sees only counts
                                            // gathered since the previous report. it() always runs
                                            // after creation, but without creation only when gx is
                                            // set.
                                            if (folderProcessed && folderCreated)
                                            {
                                                folderProcessed = false;
                                                it();
                                                gx = false;
                                                MB3y8Z = status.mg;
                                                kn(folder.GetFullUrl(), dz, fg, G5S1RZ, ey, ex);
                                                fg = 0;
                                                G5S1RZ = 0;
                                                ey = 0d;
                                                ex = 0d;
                                            }
                                            else if (folderProcessed && !folderCreated)
                                            {
                                                if (gx)
                                                {
                                                    it();
                                                    gx = false;
                                                }
                                                folderProcessed = false;
                                                MB3y8Z = status.mg;
                                                kn(folder.GetFullUrl(), dz, fg, G5S1RZ, ey, ex);
                                                fg = 0;
                                                G5S1RZ = 0;
                                                ey = 0d;
                                                ex = 0d;
                                            }
                                        }
                                    }
                                }
                                else if (!fz.FolderOptions.CreateRootFolder)
                                {
                                    MB3y8Z = status.mg;
                                    ec = b.ar.vy();
                                    kn(folder.GetFullUrl(), dz, fg, G5S1RZ, ey, ex);
                                    fg = 0;
                                    G5S1RZ = 0;
                                    ey = 0d;
                                    ex = 0d;
                                }
                                // A list item whose GetViewFieldsXml() is true ends the export
                                // with false, after logging its BYp5WZ(), unless exportItemFolder
                                // is set.
                                if (listItem != null && listItem.GetViewFieldsXml() && !exportItemFolder)
                                {
                                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vz(), b.ar.wa(), string.Format(b.ar.wb(), listItem.BYp5WZ()));
                                    return false;
                                }
                                try
                                {
                                    folderProcessed = false;
                                    // Per-item folder: runs only when exportItemFolder is set and
                                    // a real itemId is present. It appends
                                    // x3HNg(listItem.BYp5WZ()) to targetPath, so the later item
                                    // and subfolder requests and the final date stamping all use
                                    // this deeper path.
                                    if (currentList.__nca6afaa0bee23aa7b51b4e07() > 0 || fz.FolderOptions.CreateTopLevelFolderForEmptyListItems)
                                    {
                                        if (exportItemFolder && itemId != Guid.Empty)
                                        {
                                            itemFolderName = x3HNg(listItem.BYp5WZ());
                                            targetPath = System.IO.Path.Combine(targetPath, itemFolderName);
                                            errorMessage = string.Empty;
                                            // The shared report fields are filled in again, this
                                            // time for the item folder's row, and fe is
                                            // incremented once for it.
                                            dw = b.ar.vq();
                                            dx = b.ar.wc();
                                            dy = folder.GetFullUrl();
                                            LoggedObjectPath = folderTitle + b.ar.vp();
                                            dz = targetPath;
                                            ek = listItem.BYp5WZ();
                                            OOkLy = 1;
                                            ResultNumber = 0;
                                            ResultRemarks = "";
                                            eb = "";
                                            ec = "";
                                            eh = b.ar.Ѕ();
                                            ei = b.ar.Ѕ();
                                            ef = DateTime.Now;
                                            ju();
                                            Lrplb();
                                            fe++;
                                            if (fz.FileOptions.ExportPhysicalFile)
                                            {
                                                folderProcessed = true;
                                                // Created only when a.u.pg returns false. Otherwise
                                                // folderCreated is explicitly false, and no counters
                                                // are incremented for it.
                                                if (!a.u.pg(targetPath))
                                                {
                                                    a.u.lDpGfZ(targetPath, itemFolderName);
                                                    folderCreated = true;
                                                }
                                                else
                                                {
                                                    folderCreated = false;
                                                }
                                            }
                                        }
                                    }
                                    // Set even when neither branch above ran, so a skipped item
                                    // folder still counts as success for the return check below.
                                    success = true;
                                }
                                catch (Exception ex)
                                {
                                    success = false;
                                    errorMessage = ex.Message;
                                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vt(), b.ar.vu(), errorMessage);
                                }
                                finally
                                {
                                    if (success)
                                    {
                                        ResultNumber = 1;
                                        if (folderCreated)
                                        {
                                            ec = b.ar.vv();
                                            ei = "";
                                            dz = targetPath;
                                        }
                                        else if (!a.u.pg(targetPath) && !fz.FolderOptions.CreateTopLevelFolderForEmptyListItems)
                                        {
                                            ec = b.ar.vw();
                                            dz = targetPath;
                                        }
                                        else
                                        {
                                            ec = b.ar.vx();
                                            dz = targetPath;
                                        }
                                        // Unlike the first report, counters are incremented here
                                        // only when the item folder was actually created. MB3y8Z
                                        // takes status.g1ReX() instead of status.mg.
                                        if (folderProcessed && folderCreated)
                                        {
                                            folderProcessed = false;
                                            it();
                                            fg++;
                                            ff++;
                                            G5S1RZ++;
                                            MB3y8Z = status.g1ReX();
                                            kn(folder.GetFullUrl(), dz, fg, G5S1RZ, ey, ex);
                                            fg = 0;
                                            G5S1RZ = 0;
                                            ey = 0d;
                                            ex = 0d;
                                        }
                                        else if (folderProcessed && !folderCreated)
                                        {
                                            folderProcessed = false;
                                            it();
                                            MB3y8Z = status.g1ReX();
                                            kn(folder.GetFullUrl(), dz, fg, G5S1RZ, ey, ex);
                                            fg = 0;
                                            G5S1RZ = 0;
                                            ey = 0d;
                                            ex = 0d;
                                        }
                                    }
                                    else
                                    {
                                        // Failure marks the row with ResultNumber -1 and joins the
                                        // exception message with any existing remarks through
                                        // JoinPath.
                                        ResultNumber = -1;
                                        ec = b.ar.wd();
                                        if (errorMessage != string.Empty)
                                        {
                                            ResultRemarks = JoinPath(errorMessage, ResultRemarks);
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // Invalid rules caused by ib produce ResultNumber -4 with ib in
                                // the remarks, an eo value built from the list URL, and fb 0. If
                                // no branch set ec, the row falls back to ResultNumber 0 with an
                                // empty dz.
                                if (!string.IsNullOrEmpty(ib))
                                {
                                    folderProcessed = true;
                                    ec = b.ar.we();
                                    ResultRemarks = JoinPath(b.ar.wf(), ib);
                                    ResultNumber = -4;
                                    eo = b.ar.wg() + folder.GetList().GetFullUrl() + b.ar.wh();
                                    fb = 0;
                                }
                                if (string.IsNullOrEmpty(ec))
                                {
                                    ResultNumber = 0;
                                    dz = "";
                                    ec = b.ar.wi();
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Exceptions from the whole metadata and folder phase are only logged.
                        // success keeps whatever value it had, so a failure in the direct export
                        // still lets item requests go ahead.
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vt(), b.ar.vu(), ex.Message);
                    }
                    finally
                    {
                        // The task is disposed only if it ran to completion. A faulted task, or
                        // one whose Result was never read and that is still running, is left
                        // alone.
                        if (permissionTask != null && permissionTask.Status == TaskStatus.RanToCompletion)
                        {
                            permissionTask.Dispose();
                            permissionTask = null;
                        }
                    }
                    // Stops before any item or subfolder request on failure or when
                    // DoNotImportAnyContent is set.
                    if (!success || fz.FolderOptions.DoNotImportAnyContent)
                        return false;
                    // Two mutually exclusive item requests are chosen by whether
                    // __n44743630dc4ac83e8f128480() equals 1. Both require azy, rulesValid,
                    // hasItems and not ImportFolderStructureOnly.
                    if (!fz.FolderOptions.ImportFolderStructureOnly && azy)
                    {
                        if (hasItems && currentList.__n44743630dc4ac83e8f128480() != 1 && rulesValid)
                        {
                            itemRequest = null;
                            dw = b.ar.wj();
                            dx = b.ar.wk();
                            LoggedObjectPath = folderTitle;
                            dz = targetPath;
                            Lrplb();
                            // Item filter rules run only when the condition is enabled, the rule
                            // list is non-empty and ExportIfRuleSatisfied is set. hy becomes true
                            // when ApplyFilterRules left clImz non-empty.
                            if (fz.ItemRuleSettings.ApplyExportCondition && fz.ItemMetadataRules.Count > 0 && fz.ItemRuleSettings.ExportIfRuleSatisfied)
                            {
                                ApplyFilterRules(fz.ItemMetadataRules, hw);
                                hy = !string.IsNullOrEmpty(clImz);
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("", b.ar.wl(), clImz);
                            }
                            try
                            {
                                try
                                {
                                    // The request carries the web URL, the trimmed source URL, the
                                    // possibly deepened target path, the list id, listItem and
                                    // level.
                                    itemRequest = new ListExporter.j(this, currentList.GetWeb().GetObjectUrl(), sourceUrl, targetPath, currentList.GetObjectId(), listItem, level);
                                    fy.SendRequest(RequestType.ExportListItems, itemRequest, false);
                                }
                                catch (Exception ex)
                                {
                                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.wm(), ex.Message);
                                }
                            }
                            finally
                            {
                                // Runs even if sending failed. It clears the filter text and el,
                                // reports through kk with the item counters, and then zeroes ev
                                // and ew for the next request.
                                itemRequest = null;
                                clImz = string.Empty;
                                el = false;
                                kk(folder.GetFullUrl(), targetPath, ev, ew, ey, ex);
                                ev = 0;
                                ew = 0;
                            }
                        }
                    }
                    if (!fz.FolderOptions.ImportFolderStructureOnly && azy)
                    {
                        if (hasItems && currentList.__n44743630dc4ac83e8f128480() == 1 && rulesValid)
                        {
                            alternateItemRequest = null;
                            dw = b.ar.wn();
                            dx = b.ar.wo();
                            LoggedObjectPath = folderTitle;
                            dz = targetPath;
                            Lrplb();
                            if (fz.ItemRuleSettings.ApplyExportCondition && fz.ItemMetadataRules.Count > 0 && fz.ItemRuleSettings.ExportIfRuleSatisfied)
                            {
                                ApplyFilterRules(fz.ItemMetadataRules, hw);
                                hy = !string.IsNullOrEmpty(clImz);
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("", b.ar.wp(), clImz);
                            }
                            try
                            {
                                try
                                {
                                    // Same flow as the request above but built as ListExporter.n.
                                    // A SoapException is logged with its Detail text instead of
                                    // Message.
                                    alternateItemRequest = new ListExporter.n(this, currentList.GetWeb().GetObjectUrl(), sourceUrl, targetPath, currentList.GetObjectId(), listItem, level);
                                    fy.SendRequest(RequestType.ExportListItems, alternateItemRequest, false);
                                }
                                catch (System.Web.Services.Protocols.SoapException ex)
                                {
                                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.wq(), new object[] { ex.Detail.InnerText, currentList.GetWeb().GetObjectUrl(), sourceUrl, targetPath });
                                }
                                catch (Exception ex)
                                {
                                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.wq(), new object[] { ex.Message, currentList.GetWeb().GetObjectUrl(), sourceUrl, targetPath });
                                }
                            }
                            finally
                            {
                                alternateItemRequest = null;
                                clImz = string.Empty;
                                el = false;
                                // Reports through kk and resets the counters in the same way as
                                // the other item branch, whatever the outcome of the send.
                                kk(folder.GetFullUrl(), targetPath, ev, ew, ey, ex);
                                ev = 0;
                                ew = 0;
                            }
                        }
                    }

                    // With ImportTopLevelOnly, items of this folder are exported but no subfolder
                    // request is made.
                    if (fz.FolderOptions.ImportTopLevelOnly)
                        return false;

                    // The subfolder request needs azy, rulesValid and hasSubFolders. It uses the
                    // folder rule set with hv, sets hx from clImz, and passes status.g1ReX().
                    if (azy && rulesValid && hasSubFolders)
                    {
                        folderRequest = null;
                        dw = b.ar.wr();
                        dx = b.ar.ws();
                        LoggedObjectPath = folderTitle;
                        dz = targetPath;
                        Lrplb();
                        if (fz.FolderRuleSettings.ApplyExportCondition && fz.FolderMetadataRules.Count > 0 && fz.FolderRuleSettings.ExportIfRuleSatisfied)
                        {
                            ApplyFilterRules(fz.FolderMetadataRules, hv);
                            hx = !string.IsNullOrEmpty(clImz);
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("", b.ar.wt(), clImz);
                        }
                        try
                        {
                            try
                            {
                                // Passes the same URLs, target path and level as the item
                                // requests, plus the status value for the child folders.
                                folderRequest = new ListExporter.k(this, currentList.GetWeb().GetObjectUrl(), sourceUrl, targetPath, currentList.GetObjectId(), listItem, level, status.g1ReX());
                                fy.SendRequest(RequestType.ExportFolders, folderRequest, false);
                            }
                            catch (System.Web.Services.Protocols.SoapException ex)
                            {
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.wu(), new object[] { ex.Detail.InnerText, currentList.GetWeb().GetObjectUrl(), sourceUrl, targetPath });
                            }
                            catch (Exception ex)
                            {
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.wu(), new object[] { ex.Message, currentList.GetWeb().GetObjectUrl(), sourceUrl, targetPath });
                            }
                        }
                        finally
                        {
                            // Only the filter text is cleared here. There is no kk report and no
                            // counter reset, unlike the item requests.
                            folderRequest = null;
                            clImz = string.Empty;
                        }
                    }
                    else if (folderProcessed)
                    {
                        // When no subfolder request is sent, it() still runs if this call left
                        // folderProcessed set, either from the metadata block or from the ib
                        // branch.
                        it();
                    }
                }
                catch (Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.wv(), new object[] { ex.Message, currentList.GetWeb().GetObjectUrl(), sourceUrl, targetPath });
                }
            }
            finally
            {
                // Runs after every request for this folder, so a folder created here gets its
                // retained dates applied last. targetPath is the final path, which is the item
                // folder when one was used.
                try
                {
                    if (folderCreated)
                    {
                        if (fz.FileOptions.RetainCreatedDate)
                            a.u.pi(targetPath, createdDate);
                        if (fz.FileOptions.RetainModifiedDate)
                            a.u.pj(targetPath, modifiedDate);
                    }
                }
                catch (Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ww(), new object[] { ex.Message, currentList.GetWeb().GetObjectUrl(), sourceUrl, targetPath });
                }
            }
            // Returned on every path that did not return false earlier, including after exceptions
            // that were logged.
            return true;
        }
    }
}
