/*
 * Decides whether each source list item or folder should be copied to the target, and copies files
 * and list items version by version while walking webs and areas recursively. ProcessWeb and
 * ProcessArea call oj for each source and target pair, then recurse into child webs or sub-areas,
 * reporting -800 when no target child is returned. ProcessFile and ProcessListItem pass each
 * object through gate checks and a decision call (nl or ShouldProcessListItem). They then handle
 * the selected historical versions, then the current version. These methods share result fields on
 * the partial class (ResultNumber, ResultRemarks, ew, ez, fa, fb, ey and others). Each step resets
 * those fields, fills them and then calls oJu9V, so the order of assignments before each oJu9V
 * call matters. Exceptions are caught and logged at each level, so one failing object, version or
 * child web does not stop its siblings.
 */
namespace a
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Collections.Specialized;
    using System.Data.SqlTypes;
    using System.IO;
    using System.Linq;
    using System.Security.Cryptography;
    using System.Web;
    using Pelvera.Common.Logging;
    using Pelvera.Exceptions;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.XPlica;
    using Pelvera.XPlica.Client;
    using Pelvera.XPlica.Exporting.Model;
    using Pelvera.XPlica.Exporting.Model.FileOptions;
    using Pelvera.XPlica.Exporting.Model.ItemOptions;
    using Pelvera.XPlica.Exporting.Model.RMA;
    using Pelvera.XPlica.ScriptEditor;

    public partial class TaskRunnerCore : b, __neb8e40d572004dcfc5f37f2a.C0mct
    {
        /// <summary>
        /// Returns true when the item should go on to be copied and false when it should be
        /// skipped. When ju.BaseType is DocumentsLibrary, the whole check is bypassed and the
        /// result stays true. As a side effect it may set jw to the matching target item, which
        /// ProcessListItem later passes by ref to oe and disposes. Any exception gives false after
        /// logging, and result fields assigned before the throw keep their values.
        /// </summary>
        private bool ShouldProcessListItem(SPListItem sourceItem, SPFolder targetFolder, double size)
        {
            RemoteObjectType objectType;
            object remoteObject;
            bool result = true;

            // Holds one entry per key column whose value is non-empty, keyed by kx, and goes to pb
            // after the loop. If two key columns yield the same kx, Add throws, and the outer
            // catch turns that into a false result and a log entry.
            Dictionary<SPField, string> fieldValues = new Dictionary<SPField, string>();

            // These are reset on every call, so nothing from the previous item's lookup leaks into
            // this one.
            _versionSuppressRequired = false;
            objectType = RemoteObjectType.None;
            remoteObject = null;

            try
            {
                if (ju.BaseType != SPDocumentsType.DocumentsLibrary)
                {
                    gt = false;

                    tBhjs(sourceItem.Name);

                    // With ItemAction None, the item is copied without looking for an existing
                    // target item.
                    if (jm.ItemOptions.ItemAction == ItemActionOptions.None)
                        return true;

                    if (jm.ItemOptions.ItemAction == ItemActionOptions.Update)
                    {
                        // ga is split as a comma-separated list of key columns. If it is empty and
                        // T3x3s is false, nothing below runs and the method returns true.
                        if (!string.IsNullOrEmpty(ga))
                        {
                            J6wmX = new NameValueCollection();
                            // For example, "Title, Code" splits into "Title" and " Code". Every
                            // use below trims the segment, so spaces around commas do not matter.
                            string[] keyColumns = ga.Split(',');

                            foreach (string keyColumn in keyColumns)
                            {
                                string sourceColumn = string.Empty;

                                nz(keyColumn.Trim(), keyColumn.Trim());

                                List<MappingColumns> mappings = gf.ColumnMapping.columns;
                                // The query compares gb, not keyColumn, against each Destination,
                                // ignoring case. It is lazy, so gb is read when Any() runs, after
                                // the nz call above has happened.
                                IEnumerable<MappingColumns> matches = from targetColumns in mappings
                                                                      where string.Equals(gb, targetColumns.Destination, StringComparison.InvariantCultureIgnoreCase)
                                                                      select targetColumns;

                                // With a mapping whose Destination matches, the source column is
                                // that mapping's Source; for example, Destination "code" with
                                // Source "ItemCode" gives "ItemCode". Without a match, the key
                                // column name itself is used as the source column.
                                if (matches.Any())
                                {
                                    MappingColumns mapping = matches.First();
                                    sourceColumn = mapping.Source;

                                    mkxJN(sourceColumn);
                                }
                                else
                                {
                                    mkxJN(keyColumn.Trim());
                                    sourceColumn = keyColumn.Trim();
                                }

                                // SNrw1Z and kx are both tested right after this call, and each
                                // must be non-null for the column to count.
                                ny(sourceItem, sourceColumn);

                                // A null SNrw1Z ends the key loop with -700 and a message built
                                // around the key column name. The three calls follow, and result
                                // becomes false, so the target lookup below is skipped.
                                if (SNrw1Z == null)
                                {
                                    ResultNumber = -700;
                                    ResultRemarks = "";
                                    ew = bo.cap() + keyColumn.Trim() + bo.chi();

                                    oJu9V();
                                    nh();
                                    ni();

                                    result = false;
                                    break;
                                }

                                // Same handling as above for a null kx, with a different message
                                // suffix.
                                if (kx == null)
                                {
                                    ResultNumber = -700;
                                    ResultRemarks = "";
                                    ew = bo.cap() + keyColumn.Trim() + bo.chj();

                                    oJu9V();
                                    nh();
                                    ni();

                                    result = false;
                                    break;
                                }

                                // Empty or null values are left out, so such a column takes no
                                // part in the match. Values are HTML-encoded, so "A&B" is stored
                                // as "A&amp;B".
                                if (ky != string.Empty && ky != null)
                                    fieldValues.Add(kx, System.Web.HttpUtility.HtmlEncode(ky));

                                // Clearing both fields means the null checks for the next column
                                // see only what ny set for that column, not a leftover from this
                                // one.
                                SNrw1Z = null;
                                kx = null;
                            }

                            // pb runs even when the loop broke early, in which case fieldValues
                            // holds only the columns handled before the failure.
                            pb(fieldValues);

                            if (result)
                            {
                                // The search covers all folders under targetFolder. jw is assigned
                                // only when the found object is a File; otherwise it keeps its
                                // previous value.
                                remoteObject = targetFolder.GetRemoteObjectByReference(N5FvlZ, ref objectType, SPViewScope.RecursiveAll);

                                if (objectType == RemoteObjectType.File)
                                    jw = remoteObject as SPListItem;

                                // When no existing target item is found, result stays true and the
                                // item is copied as new.
                                if (jw != null && jw.Exists)
                                {
                                    // When ji is set, the target must be strictly older than the
                                    // source. For example, target 10:00 and source 09:00 gives a
                                    // positive comparison, so the method returns false with no
                                    // report. If the source is newer and the option is Skip,
                                    // control falls through to the Skip branch below.
                                    if (ji)
                                    {
                                        DateTime sourceModified = sourceItem.TimeModified;
                                        DateTime targetModified = jw.TimeModified;

                                        int comparison = DateTime.Compare(targetModified, sourceModified);
                                        if (comparison >= 0)
                                            return false;

                                        if (jm.ItemOptions.Option != ExistingItemSettingsOptions.Skip)
                                            return true;
                                    }

                                    // Overwrite always proceeds against the existing item.
                                    if (jm.ItemOptions.Option == ExistingItemSettingsOptions.Overwrite)
                                        return true;

                                    // CreateNewVersion proceeds when ju has versioning. It also
                                    // proceeds when neither currentList nor ju has versioning, but
                                    // then jw is cleared so oe later receives null through ref jw.
                                    // The only remaining case is versioning on currentList but not
                                    // on ju, which is reported as -10 and skipped.
                                    if (jm.ItemOptions.Option == ExistingItemSettingsOptions.CreateNewVersion)
                                    {
                                        if (ju.EnableVersioning)
                                            return true;

                                        if (!currentList.EnableVersioning && !ju.EnableVersioning)
                                        {
                                            jw = null;
                                            return true;
                                        }
                                        else
                                        {
                                            result = false;
                                            ResultNumber = -10;
                                            objectName = sourceItem.Title;
                                            ew = bo.chk();

                                            oJu9V();
                                            nh();
                                            ni();
                                        }
                                    }
                                    else if (jm.ItemOptions.Option == ExistingItemSettingsOptions.Skip)
                                    {
                                        // Skip reports code 2 with both source and target titles
                                        // and calls only oJu9V, without nh and ni.
                                        result = false;
                                        ResultNumber = 2;
                                        objectName = sourceItem.Title;
                                        targetName = jw.Title;
                                        ew = bo.chl();
                                        ResultRemarks = "";

                                        oJu9V();
                                    }
                                }
                            }
                        }
                        else if (T3x3s)
                        {
                            result = false;
                            ResultNumber = -700;
                            ew = bo.cas();
                            ResultRemarks = jMDAlZ;

                            oJu9V();
                            nh();
                            ni();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                result = false;
                PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.Ҹ(), bo.cat(), ex.Message);
            }

            return result;
        }

        /// <summary>
        /// Returns true to continue with the folder and false to skip it, and always leaves the
        /// folder to use in targetFolder. targetFolder starts as targetParent, so an exception
        /// thrown before GetFastFolder still hands the caller the parent. When qb returns false, no
        /// existing-item rules apply and the result is true.
        /// </summary>
        private bool ShouldProcessFolder(SPFolder sourceFolder, SPFolder targetParent, double size, ref SPFolder targetFolder)
        {
            bool result = true;

            targetFolder = targetParent;

            try
            {
                py(sourceFolder.AbsoluteUrl);
                // gt is cleared here just as in the non-library branch of ShouldProcessListItem.
                gt = false;

                string folderName = CleanFolderName(sourceFolder.Name);

                // The target URL is built from the parent's URL plus the name returned by CleanFolderName,
                // not from the raw source name.
                string folderUrl = targetParent.FolderUrl + bo.Ό() + folderName;
                targetFolder = ju.GetFastFolder(folderName, folderUrl);

                pv();

                // The ItemAction and Option rules below run only when qb returns true for this
                // target and source pair.
                if (qb(targetFolder, sourceFolder))
                {
                    targetFolder.ResetStatus();

                    // With ItemAction None, any existing associated item is kept in jw and the
                    // folder is always processed.
                    if (jm.ItemOptions.ItemAction == ItemActionOptions.None)
                    {
                        if (targetFolder.AssociatedItem != null && targetFolder.AssociatedItem.Exists)
                            jw = targetFolder.AssociatedItem;
                        return true;
                    }

                    // The switch runs only for Update when the associated item exists. An Option
                    // value outside the three cases leaves the switch and returns true.
                    if (jm.ItemOptions.ItemAction == ItemActionOptions.Update &&
                        targetFolder.AssociatedItem != null && targetFolder.AssociatedItem.Exists)
                    {
                        switch (jm.ItemOptions.Option)
                        {
                            case (ExistingItemSettingsOptions.Skip):

                                // The outer condition already guarantees that AssociatedItem
                                // exists, so jw is set before jw.Title is read below.
                                if (targetFolder.AssociatedItem != null && targetFolder.AssociatedItem.Exists)
                                    jw = targetFolder.AssociatedItem;

                                ResultNumber = 2;
                                targetName = jw.Title;
                                ew = bo.bva();
                                ResultRemarks = "";

                                oJu9V();

                                return false;

                            // Overwrite continues without putting the existing item into jw.
                            case (ExistingItemSettingsOptions.Overwrite):

                                return true;

                            case (ExistingItemSettingsOptions.CreateNewVersion):

                                if (targetFolder.AssociatedItem != null && targetFolder.AssociatedItem.Exists)
                                    jw = targetFolder.AssociatedItem;

                                return true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // On an exception, targetFolder keeps whatever it held when the throw happened:
                // either the parent or the folder from GetFastFolder.
                result = false;
                PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.Ҹ(), bo.chh(), ex.Message);
            }

            return result;
        }

        /// <summary>
        /// Records in gj the first field passed for each list. Later calls for a list already
        /// present leave its entry unchanged, and a null gj makes the call do nothing. For example,
        /// nm(L, F1) followed by nm(L, F2) leaves gj[L] as F1. Exceptions are logged and not
        /// rethrown.
        /// </summary>
        public void nm(SPList list, SPField field)
        {
            SPField existing = null;

            try
            {
                if (gj != null && !gj.TryGetValue(list, out existing))
                {
                    gj.Add(list, field);
                }
            }
            catch (Exception ex)
            {
                PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.axb(), bo.chg(), ex.Message);
            }
        }

        /// <summary>
        /// Handles one source and target web pair and then, when enabled, each child web
        /// recursively with the same four ref strings. Any change a nested call makes to text1
        /// through text4 is therefore seen by its caller and by later siblings.
        /// </summary>
        private void ProcessWeb(SPWeb sourceWeb, SPWeb targetWeb, ref string text1, ref string text2, ref string text3, ref string text4)
        {
            try
            {
                // gj is replaced at the start of every call, including recursive ones, so its
                // contents cover only the most recently entered web.
                gj = new Dictionary<SPList, SPField>();

                // appendCustomCamlQuery is false only when the source web belongs to the
                // SharePoint 2003 family.
                if (sourceWeb.Version.Family == SPVersionFamily.SharePoint2003)
                    jm.appendCustomCamlQuery = false;
                else
                    jm.appendCustomCamlQuery = true;

                // sp runs before oj. An oj result of Break stops this web and all of its child
                // webs.
                sp();

                if (oj(sourceWeb, targetWeb, ref text1, ref text2, ref text3, ref text4) == TaskRunnerCore.ProcessState.Break)
                    return;

                // Child webs are visited only when ImportAllSitesAndSites and czm are both true. A
                // SharePoint 2003 web with an associated area uses that area's sub-areas; every
                // other web, including a 2003 web with no area, uses sourceWeb.Webs.
                if (jm.SiteOptions.ImportAllSitesAndSites && czm)
                {
                    AreaCollection areas = null;
                    if (sourceWeb.AssociatedArea != null && sourceWeb.Version.Family == SPVersionFamily.SharePoint2003)
                        areas = sourceWeb.AssociatedArea.Areas;

                    if (areas != null && sourceWeb.Version.Family == SPVersionFamily.SharePoint2003)
                    {
                        foreach (Area area in areas)
                        {
                            SPWeb areaWeb = area.AssociatedWeb;

                            // The URL comparison ignores case and skips an area whose web is the
                            // source web itself, so a web is not processed as its own child. czm
                            // is rechecked for each child, so once it turns false the remaining
                            // children are passed over.
                            if (areaWeb != null && !string.Equals(areaWeb.Url, sourceWeb.Url, StringComparison.InvariantCultureIgnoreCase) && czm)
                            {
                                try
                                {
                                    // nr gives the target web for the child under targetWeb using
                                    // kd, and a null result is reported instead of recursing.
                                    SPWeb targetSubWeb = nr(areaWeb, targetWeb, kd);

                                    if (targetSubWeb != null)
                                        ProcessWeb(areaWeb, targetSubWeb, ref text1, ref text2, ref text3, ref text4);
                                    else
                                    {
                                        // Both source URL fields get the child's URL and the
                                        // target fields are emptied before the -800 report. Online
                                        // targets also get extra remarks.
                                        XPmaEZ = areaWeb.Url;
                                        et = "";
                                        er = areaWeb.Url;
                                        eu = "";
                                        ResultNumber = -800;
                                        objectName = areaWeb.Title;
                                        targetName = "";
                                        ew = bo.azy();
                                        if (targetWeb.RequestManager.SharepointType == SharePointType.Online)
                                            ResultRemarks = bo.bac();

                                        oJu9V();
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A failure in one child is logged here and the loop moves on,
                                    // so siblings are still processed.
                                    PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.Ҹ(), bo.che(), ex.Message);
                                }
                            }
                        }
                    }
                    else
                    {
                        // Same steps as the area branch, but over the web's own child webs and
                        // with a different log message.
                        foreach (SPWeb subWeb in sourceWeb.Webs)
                        {
                            if (czm)
                            {
                                try
                                {
                                    SPWeb targetSubWeb = nr(subWeb, targetWeb, kd);

                                    if (targetSubWeb != null)
                                        ProcessWeb(subWeb, targetSubWeb, ref text1, ref text2, ref text3, ref text4);
                                    else
                                    {
                                        XPmaEZ = subWeb.Url;
                                        et = "";
                                        er = subWeb.Url;
                                        eu = "";
                                        ResultNumber = -800;
                                        objectName = subWeb.Title;
                                        targetName = "";
                                        ew = bo.azy();
                                        if (targetWeb.RequestManager.SharepointType == SharePointType.Online)
                                            ResultRemarks = bo.bac();

                                        oJu9V();
                                    }
                                }
                                catch (Exception ex)
                                {
                                    PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.Ҹ(), bo.chf(), ex.Message);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Catches failures from oj and from building the child list, so this web ends
                // quietly and its caller continues with the next sibling.
                PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.Ҹ(), bo.che(), ex.Message);
            }
        }

        /// <summary>
        /// Area counterpart of ProcessWeb. It runs oj on the associated webs of both areas and,
        /// when ImportAllSitesAndSites is set, recurses into each sub-area. Unlike ProcessWeb, it
        /// does not check czm, reset gj or call sp.
        /// </summary>
        private void ProcessArea(Area sourceArea, Area targetArea, ref string text1, ref string text2, ref string text3, ref string text4)
        {
            try
            {
                if (oj(sourceArea.AssociatedWeb, targetArea.AssociatedWeb, ref text1, ref text2, ref text3, ref text4) == TaskRunnerCore.ProcessState.Break)
                    return;

                if (jm.SiteOptions.ImportAllSitesAndSites)
                {
                    foreach (Area subArea in sourceArea.Areas)
                    {
                        try
                        {
                            // nt gives the target sub-area under targetArea; a null result is
                            // reported as -800 instead of recursing.
                            Area targetSubArea = nt(subArea, targetArea);

                            // The recursion passes targetSubArea, so nested subareas are copied
                            // under their own target area.
                            if (targetSubArea != null)
                                ProcessArea(subArea, targetSubArea, ref text1, ref text2, ref text3, ref text4);
                            else
                            {
                                XPmaEZ = subArea.AreaUrl;
                                et = "";
                                er = subArea.AreaUrl;
                                eu = "";
                                ResultNumber = -800;
                                objectName = subArea.AreaName;
                                targetName = "";
                                // The message wraps the sub-area's name between two strings from
                                // bo.
                                ew = bo.cha() + subArea.AreaName + bo.chb();

                                oJu9V();
                            }
                        }
                        catch (Exception ex)
                        {
                            // One failing sub-area is logged and the loop continues with the next.
                            PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.Ҹ(), bo.chc(), ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.Ҹ(), bo.chd(), ex.Message);
            }
        }

        /// <summary>
        /// Handles one file. It runs the gate checks, asks nl whether to continue, then goes
        /// through the selected historical versions and finally the current version. The flags
        /// drive the finally block: report decides the closing oJu9V call, eligible marks that the
        /// file passed the gates, and nothingExported stays true until some version is attempted.
        /// If the sl or sn gate fails, eligible and report stay false, so finally only calls eaBt
        /// and, when gu is set, logs.
        /// </summary>
        private void ProcessFile(SPFile sourceFile, SPFolder targetFolder, double size)
        {
            bool copied = false;
            bool report = false;
            bool nothingExported = false;
            bool limitReached = false;

            int versionCount = 1;
            bool eligible = false;

            // kk is cleared for each file so nothing from the previous file carries over.
            kk = string.Empty;

            try
            {

                nk(sourceFile);

                if (sl(sourceFile.ContainingList) && sn(sourceFile, 1))
                {

                    if (nl(sourceFile, targetFolder, size))
                    {
                        try
                        {
                            // nothingExported starts true here and is cleared only when a version
                            // or the current file passes ok and is attempted. A file whose
                            // versions are all filtered out therefore ends with the closing report
                            // in finally when czm is set.
                            nothingExported = true;
                            eligible = true;
                            string fileName = sourceFile.Name;
                            // Both counters grow once per file, however many versions are handled.
                            handledItemCount++;
                            lb++;

                            newVersionAccepted = false;
                            ep = bo.cey();
                            XPmaEZ = sourceFile.AbsoluteUrl;
                            er = sourceFile.ContainingList.AbsoluteUrl;
                            et = targetFolder.AbsoluteUrl;
                            eu = targetFolder.ContainingList.AbsoluteUrl;

                            ResultNumber = 0;
                            ResultRemarks = "";

                            errorDetails = string.Empty;

                            ev = "";
                            ew = "";

                            // ez, fa and fb start from the same default from bo and are
                            // overwritten once a version is chosen.
                            ez = bo.axa();
                            fa = bo.axa();
                            fb = bo.axa();
                            ey = DateTime.Now;

                            fg = 0d;
                            kl = false;

                            // Historical versions are visited only when VersionType is not
                            // LatestVersion.
                            if (jm.FileOptions.VersionType != ExportVersionType.LatestVersion)
                            {
                                using (SPFileVersionCollection versions = sourceFile.FileVersions)
                                {
                                    // For LastNVersions, versionIndex starts at Count minus N plus
                                    // one and drops by one before each ok call. For example, with
                                    // Count 5 and N 2 it starts at 4, and ok receives 3, 2, 1, 0
                                    // and -1 for the five versions. For other types it stays at
                                    // Count. The current version is always passed -1 further down.
                                    int versionIndex = versions.Count;

                                    if (jm.FileOptions.VersionType == ExportVersionType.LastNVersions)
                                    {
                                        versionIndex = versionIndex - jm.FileOptions.VersionNRange;
                                        versionIndex++;
                                    }

                                    foreach (SPFileVersion version in versions)
                                    {
                                        try
                                        {
                                            // The loop stops at once when czm is false or gu is
                                            // set, even part way through the versions.
                                            if (!czm)
                                                break;

                                            if (gu)
                                                break;

                                            ResultNumber = 0;
                                            ResultRemarks = "";

                                            errorDetails = string.Empty;

                                            ev = "";
                                            ew = "";

                                            ez = bo.axa();
                                            fa = bo.axa();
                                            fb = bo.axa();
                                            ey = DateTime.Now;

                                            isMajorVersion = false;
                                            gv = false;
                                            report = false;
                                            SInaxZ = false;

                                            // versionCount starts at 1 and rises only after a
                                            // version passes ok, so ti always sees one more than
                                            // the number of versions already attempted. When ti
                                            // refuses, limitReached records it so the
                                            // current-version step below does not report the limit
                                            // a second time.
                                            if (!ti(versionCount))
                                            {
                                                limitReached = true;
                                                // The extra message from bo.cgg is set only when ju
                                                // has neither major nor minor versioning; otherwise
                                                // ew stays empty for this -10 report.
                                                if (!ju.EnableVersioning && !ju.EnableMinorVersion)
                                                    ew = bo.cgg();
                                                ResultNumber = -10;
                                                fa = version.ID.ToString();
                                                fb = version.ID.ToString();
                                                report = true;
                                                break;
                                            }

                                            if (jm.FileOptions.VersionType == ExportVersionType.LastNVersions)
                                                versionIndex--;

                                            // ok receives the running index, the version ID and
                                            // its creation time, and its result alone decides
                                            // whether this version is attempted.
                                            if (jm.FileOptions.VersionType == ExportVersionType.All ||
                                                jm.FileOptions.VersionType == ExportVersionType.LastNVersions ||
                                                jm.FileOptions.VersionType == ExportVersionType.SpecificVersions ||
                                                jm.FileOptions.VersionType == ExportVersionType.NewVersions ||
                                                jm.FileOptions.VersionType == ExportVersionType.LastNDaysVersions)
                                            {
                                                if (ok(versionIndex, version.ID, version.Created))
                                                {
                                                    fa = version.ID.ToString();
                                                    // gw and ez come from tk applied to the version
                                                    // size, and fk and totalSize rise before the copy is
                                                    // tried.
                                                    gw = tk(version.Size);
                                                    ez = gw.ToString();

                                                    fk++;

                                                    totalSize += gw;

                                                    // The last argument is false for historical versions
                                                    // and true for the current version further down.
                                                    GkkO9Z(currentList, sourceFile.ListItemProperties, version.Properties, false);
                                                    copied = ob(targetFolder, version);
                                                    if (copied)
                                                    {
                                                        // fg adds up bytes actually copied, for the
                                                        // statistics. totalSize was already raised before the
                                                        // copy, so it also counts attempts that failed.
                                                        fg += version.Size;
                                                        E0Sjd += (ulong)gw;
                                                    }

                                                    // Both updates happen whether or not ob returned
                                                    // true, so a failed attempt still counts toward the
                                                    // ti limit.
                                                    versionCount++;
                                                    nothingExported = false;
                                                }
                                            }


                                        }
                                        catch (Exception ex)
                                        {
                                            // An exception affects only this version. It is
                                            // logged, and the loop continues with the next one.
                                            report = true;
                                            PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.asy(), bo.cgv(), ex.Message);
                                        }
                                        finally
                                        {
                                            // Because finally also runs on break, the
                                            // limit-reached report above is sent before the loop
                                            // ends.
                                            if (report)
                                                oJu9V();
                                        }
                                    }
                                }
                            }

                            // All result fields are reset again so the current-version report does
                            // not inherit values from the last historical version.
                            ResultNumber = 0;
                            ResultRemarks = "";

                            errorDetails = string.Empty;

                            ev = "";
                            ew = "";

                            ez = bo.axa();
                            fa = bo.axa();
                            fb = bo.axa();
                            ey = DateTime.Now;

                            isMajorVersion = false;
                            gv = false;
                            report = false;
                            // fa, gw and ez are set from the current file before any check, so a
                            // -10 report below still carries its version and size.
                            fa = sourceFile.Version.ToString();
                            gw = tk(sourceFile.Size);
                            ez = gw.ToString();
                            SInaxZ = false;

                            if (jm.FileOptions.VersionType == ExportVersionType.LatestVersion ||
                                jm.FileOptions.VersionType == ExportVersionType.All ||
                                jm.FileOptions.VersionType == ExportVersionType.LastNVersions ||
                                jm.FileOptions.VersionType == ExportVersionType.NewVersions ||
                                jm.FileOptions.VersionType == ExportVersionType.LastNDaysVersions ||
                                jm.FileOptions.VersionType == ExportVersionType.SpecificVersions)
                            {
                                // Unlike in the version loop, ok receives -1 as the index for the
                                // current version.
                                if (ok(-1, sourceFile.Version, sourceFile.TimeModified))
                                {
                                    try
                                    {
                                        // totalSize rises only when the current version is
                                        // actually attempted, and gv marks the attempt as the
                                        // current version.
                                        if (czm && !gu && ti(versionCount))
                                        {
                                            totalSize += gw;
                                            gv = true;

                                            GkkO9Z(currentList, sourceFile.ListItemProperties, sourceFile.Properties, true);
                                            copied = ob(targetFolder, sourceFile);
                                            if (copied)
                                            {
                                                fg += sourceFile.Size;
                                                E0Sjd += (ulong)gw;
                                            }

                                            nothingExported = false;
                                        }
                                        else if (!limitReached)
                                        {
                                            if (!gu)
                                            {
                                                limitReached = false;
                                                if (!ju.EnableVersioning && !ju.EnableMinorVersion)
                                                    ew = bo.cgg();

                                                ResultNumber = -10;
                                            }
                                            fb = fa;
                                            report = true;
                                        }

                                    }
                                    catch (Exception ex)
                                    {
                                        report = true;
                                        PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.asy(), bo.cgw(), ex.Message);
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // Any failure in setup or in either version step outside their own
                            // catches ends as -7, with the exception text in ResultRemarks.
                            copied = false;
                            report = true;
                            ResultNumber = -7;
                            ResultRemarks = ex.Message;
                            ew = bo.asd();

                            PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.asy(), bo.cgx(), ex.Message);
                        }
                    }
                    else
                    {
                        // This branch runs when nl returns false. nothingExported is still false
                        // here and eligible is set, so the finally block runs tu and the WhOahm
                        // counters for a skipped file too.
                        report = true;
                        fn++;
                        eligible = true;

                        // Text in jh takes precedence as the skip remark. Without it, a generic
                        // skip message is used only when ew is still empty, so any ew already set
                        // is kept along with its ResultNumber.
                        if (!string.IsNullOrEmpty(jh))
                        {
                            nothingExported = false;
                            ResultNumber = 2;
                            ew = bo.cdp();
                            ResultRemarks = jh;
                        }
                        else if (string.IsNullOrEmpty(ew))
                        {
                            nothingExported = false;
                            et = targetFolder.AbsoluteUrl;
                            targetName = sourceFile.Name;
                            ep = bo.cgy();
                            ew = bo.cdq();
                            ResultNumber = 2;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                copied = false;
                report = true;
                ResultNumber = -7;
                ResultRemarks = ex.Message;
                ew = bo.asd();

                PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.asy(), bo.cgx(), ex.Message);
            }
            finally
            {
                // Covers a file that reached the copy step but had nothing attempted. The message
                // depends on whether currentList has versioning.
                if (nothingExported && czm)
                {
                    report = true;
                    if (currentList.EnableVersioning)
                        ew = bo.cgk();
                    else
                        ew = bo.cgu();
                }

                if (eligible && !nothingExported)
                {
                    // ey holds the time of the last reset above, so tu receives the time the
                    // current-version step began, or an earlier reset if that step was not
                    // reached.
                    tu(sourceFile.AbsoluteUrl, ey, eb, sourceFile.Version.ToString());

                    WhOahm.Instance.IncrementItems();
                    // fg carries only the bytes of versions for which ob returned true.
                    WhOahm.Instance.IncrementSize(dp, ZLQ3L, fg, 1, jm.__n48427b9fcbd9ec5c6fe2d22f());
                    WhOahm.Instance.IncrementStoreIncrementSize();
                }

                if (report)
                    oJu9V();
                // eaBt runs for every file, whether it was copied, skipped or failed.
                eaBt();

                if (gu)
                    PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.Ҹ(), bo.cgx(), new object[] { sourceFile.AbsoluteUrl, bo.cgz() });
            }
        }

        /// <summary>
        /// List-item counterpart of ProcessFile. It uses ShouldProcessListItem instead of nl and oe
        /// instead of ob, passing jw by ref. It also disposes jw at the end, so each item starts
        /// with jw null.
        /// </summary>
        private void ProcessListItem(SPListItem sourceItem, SPFolder targetFolder, double size)
        {
            bool copied = false;
            bool report = false;
            bool nothingExported = false;
            bool limitReached = false;

            int versionCount = 1;

            bool eligible = false;

            // This is set before the try, so it stays in effect even if a later step throws. It
            // remains on the request manager after this method returns.
            targetFolder.RequestManager.UseCsomApi = !czl && jm.ItemOptions.UseCsomApi;

            try
            {
                Fe2qkZ(sourceItem);

                if (sl(sourceItem.ContainingList) && s5Kdi(sourceItem, 1d))
                {
                    // ShouldProcessListItem may leave the existing target item in jw, and oe below
                    // receives it by ref.
                    if (ShouldProcessListItem(sourceItem, targetFolder, size))
                    {
                        try
                        {
                            nothingExported = true;
                            eligible = true;
                            string itemName = sourceItem.Name;
                            // handledItemCount rises here per item, but lb rises only when the
                            // current version is attempted, unlike in ProcessFile.
                            handledItemCount++;

                            ep = bo.cgf();
                            XPmaEZ = sourceItem.AbsoluteUrl;
                            // Source and target parent URLs come from ParentFolder rather than
                            // from the containing list, as ProcessFile does.
                            er = sourceItem.ParentFolder.AbsoluteUrl;
                            objectName = rw(sourceItem);
                            et = targetFolder.AbsoluteUrl;
                            eu = targetFolder.ParentFolder.AbsoluteUrl;

                            ResultNumber = 0;
                            ResultRemarks = "";

                            ev = "";
                            ew = "";

                            ez = bo.axa();
                            fa = bo.axa();
                            fb = bo.axa();
                            ey = DateTime.Now;

                            // Historical versions are skipped both for LatestVersion and when the
                            // web's version family, cast to int, is below 1.
                            if (jm.FileOptions.VersionType != ExportVersionType.LatestVersion &&
                                (int)sourceItem.ContainingList.ParentWeb.Version.Family >= 1)
                            {
                                using (SPListItemVersionCollection versions = sourceItem.Versions)
                                {
                                    // Same index scheme as in ProcessFile: for LastNVersions with
                                    // Count 5 and N 2, ok receives 3, 2, 1, 0 and -1.
                                    int versionIndex = versions.Count;

                                    if (jm.FileOptions.VersionType == ExportVersionType.LastNVersions)
                                    {
                                        versionIndex = versionIndex - jm.FileOptions.VersionNRange;
                                        versionIndex++;
                                    }

                                    foreach (SPListItemVersion version in versions)
                                    {
                                        try
                                        {
                                            if (!czm)
                                                break;

                                            if (gu)
                                                break;

                                            ResultNumber = 0;
                                            ResultRemarks = "";

                                            ev = "";
                                            ew = "";

                                            ez = bo.axa();

                                            errorDetails = string.Empty;

                                            // fa takes the version ID before the limit check, so a
                                            // -10 report for this version names it.
                                            fa = version.ID.ToString();
                                            fb = bo.axa();

                                            ey = DateTime.Now;

                                            isMajorVersion = false;
                                            gv = false;
                                            report = false;

                                            // Unlike in ProcessFile, reaching the limit here does
                                            // not set limitReached, so the current-version step
                                            // below can report the limit again.
                                            if (!ti(versionCount))
                                            {
                                                if (!ju.EnableVersioning && !ju.EnableMinorVersion)
                                                    ew = bo.cgg();
                                                ResultNumber = -10;
                                                report = true;
                                                break;
                                            }

                                            if (jm.FileOptions.VersionType == ExportVersionType.LastNVersions)
                                                versionIndex--;

                                            if (jm.FileOptions.VersionType == ExportVersionType.All ||
                                                jm.FileOptions.VersionType == ExportVersionType.LastNVersions ||
                                                jm.FileOptions.VersionType == ExportVersionType.SpecificVersions ||
                                                jm.FileOptions.VersionType == ExportVersionType.NewVersions ||
                                                jm.FileOptions.VersionType == ExportVersionType.LastNDaysVersions)
                                            {
                                                if (ok(versionIndex, version.ID, version.Created))
                                                {
                                                    fa = version.ID.ToString();
                                                    ez = gw.ToString();

                                                    fk++;

                                                    totalSize += gw;

                                                    // Both property arguments come from the version
                                                    // itself, unlike the file case, which passes the
                                                    // list item's properties as the first.
                                                    GkkO9Z(currentList, version.Properties, version.Properties, false);
                                                    // oe may replace jw through the ref argument. Its
                                                    // result does not change fg or E0Sjd, unlike ob's
                                                    // result in ProcessFile.
                                                    copied = oe(targetFolder, version, ref jw);

                                                    versionCount++;
                                                    nothingExported = false;
                                                }
                                            }

                                        }
                                        catch (Exception ex)
                                        {
                                            report = true;
                                            PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.asy(), bo.cgh(), ex.Message);
                                        }
                                        finally
                                        {
                                            if (report)
                                                oJu9V();
                                        }
                                    }
                                }
                            }

                            ResultNumber = 0;
                            ResultRemarks = "";

                            ev = "";
                            ew = "";

                            ez = bo.axa();

                            errorDetails = string.Empty;

                            fa = bo.axa();
                            fb = bo.axa();
                            ey = DateTime.Now;

                            isMajorVersion = false;
                            gv = false;
                            report = false;
                            fa = sourceItem.Version.ToString();

                            if (jm.FileOptions.VersionType == ExportVersionType.LatestVersion ||
                                        jm.FileOptions.VersionType == ExportVersionType.All ||
                                        jm.FileOptions.VersionType == ExportVersionType.LastNVersions ||
                                        jm.FileOptions.VersionType == ExportVersionType.LastNDaysVersions ||
                                        jm.FileOptions.VersionType == ExportVersionType.SpecificVersions ||
                                        jm.FileOptions.VersionType == ExportVersionType.NewVersions)
                            {
                                if (ok(-1, sourceItem.Version, sourceItem.TimeModified))
                                {
                                    try
                                    {
                                        if (czm && !gu && ti(versionCount))
                                        {
                                            totalSize += gw;
                                            gv = true;

                                            GkkO9Z(currentList, sourceItem.ListItemProperties, sourceItem.Properties, true);
                                            // oe receives the target item found by
                                            // ShouldProcessListItem, or null if that method
                                            // cleared or never set jw.
                                            copied = oe(targetFolder, sourceItem, ref jw);

                                            nothingExported = false;
                                            lb++;
                                            // fg is zeroed here, and this method never adds to it.
                                            fg = 0d;

                                            // BVRSj runs only after a successful copy into a
                                            // target that is not a document library, the same case
                                            // in which ShouldProcessListItem runs its checks.
                                            if (copied && ju.BaseType != SPDocumentsType.DocumentsLibrary)
                                                BVRSj(sourceItem);
                                        }
                                        else if (!limitReached)
                                        {
                                            if (!gu)
                                            {
                                                limitReached = true;
                                                if (!ju.EnableVersioning && !ju.EnableMinorVersion)
                                                    ew = bo.cgg();

                                                ResultNumber = -10;
                                            }
                                            report = true;
                                        }

                                    }
                                    catch (Exception ex)
                                    {
                                        report = true;
                                        PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.asy(), bo.cgi(), ex.Message);
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            copied = false;
                            report = true;
                            ResultNumber = -7;
                            ResultRemarks = ex.Message;
                            ew = bo.asd();

                            PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.asy(), bo.cgj(), ex.Message);
                        }
                    }
                    else
                    {
                        // This branch runs when ShouldProcessListItem returns false. As in
                        // ProcessFile, eligible is set while nothingExported stays false, so
                        // finally still calls tu and the WhOahm counters.
                        report = true;
                        fn++;
                        eligible = true;

                        if (!string.IsNullOrEmpty(jh))
                        {
                            nothingExported = false;
                            ResultNumber = 2;
                            ew = bo.cdp();
                            ResultRemarks = jh;
                        }
                        else if (string.IsNullOrEmpty(ew))
                        {
                            nothingExported = false;
                            ew = bo.cdq();
                            ResultNumber = 2;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Same as the inner catch, except that ew takes a different message from bo.
                copied = false;
                report = true;
                ResultNumber = -7;
                ResultRemarks = ex.Message;
                ew = bo.ә();

                PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.asy(), bo.cgj(), ex.Message);
            }
            finally
            {
                // Unlike ProcessFile, fn also rises here for an item that reached the copy step
                // with nothing attempted.
                if (nothingExported && czm)
                {
                    report = true;
                    fn++;

                    if (currentList.EnableVersioning)
                        ew = bo.cgk();
                    else
                        ew = bo.cgu();
                }

                if (eligible && !nothingExported)
                {
                    tu(sourceItem.AbsoluteUrl, ey, eb, sourceItem.Version.ToString());

                    WhOahm.Instance.IncrementItems();
                    WhOahm.Instance.IncrementSize(dp, ZLQ3L, fg, 0d, jm.__n48427b9fcbd9ec5c6fe2d22f());
                    WhOahm.Instance.IncrementStoreIncrementSize();
                }

                // The closing report goes out before eaBt and before jw is released.
                if (report)
                    oJu9V();
                eaBt();

                if (gu)
                    PelveraLog.Log.GetErrorLogWriter().WriteToLog(bo.Ҹ(), bo.cgj(), new object[] { sourceItem.AbsoluteUrl, bo.cgl() });

                // Disposing and clearing jw after every item means the next ShouldProcessListItem
                // call, which assigns jw only when it finds a File, does not see this item's
                // target.
                if (jw != null)
                {
                    jw.Dispose();
                    jw = null;
                }

                // hh is cleared after each item so nothing from this item carries into the next
                // one.
                if (hh != null)
                    hh = null;
            }
        }
    }
}
