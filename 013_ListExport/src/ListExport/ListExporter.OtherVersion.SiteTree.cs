/*
 * Walks a remote site hierarchy and exports the lists of each node it visits. ExportSiteTree and
 * ExportWebTree recurse depth-first over child nodes. At each node they evaluate the site metadata
 * rules to decide whether that node's own lists are exported, and prepare its output folder. An
 * included node is handed to ExportSiteLists, which picks the lists, optionally through a
 * rule-built query, resets per-list state and calls ExportItem for each list. ExportSettings
 * flags, the report fields and the ref sourceUrl/listUrl strings are shared across the whole
 * recursion. WriteReportRows replays an XML report and writes rows to gm for the elements that
 * follow a given list.
 */
namespace ListExport
{
    public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
    {
        /// <summary>
        /// Strips each listed character from name and returns what is left, for example "Q1: a/b?"
        /// becomes "Q1 ab". Spaces, dots and other characters are kept.
        /// </summary>
        private string SanitizeFileName(string name)
        {
            string result = string.Empty;
            try
            {
                // These are the only characters removed. No other character is checked.
                char[] invalidChars = new char[]
                {
                    '"',
                    '&',
                    '*',
                    ':',
                    '<',
                    '>',
                    '?',
                    '/',
                    '|',
                    '\\'
                };
                // Removes one occurrence per pass and rescans the whole string, so the loop ends
                // only when no listed character remains. The cost grows with the number of
                // removals times the string length.
                while (name.IndexOfAny(invalidChars) != -1)
                {
                    int index = -1;
                    index = name.IndexOfAny(invalidChars);
                    if (index != -1)
                    {
                        name = name.Remove(index, 1);
                    }
                }
                result = name;
            }
            catch (System.Exception ex)
            {
                // A null name makes IndexOfAny throw, so the method logs the message and returns
                // null instead of propagating the exception.
                result = name;
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.abp(), a.ExportStrings.bna(), ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Exports one site node and then recurses into its sub-webs, disposing the node when done.
        /// The site rules only decide whether this node gets a report row and a list export. Child
        /// sites are still visited when this node is excluded, unless ExportTopSite stops at the
        /// top level. Any exception is logged and ends work on this node's subtree, but never
        /// reaches the caller.
        /// </summary>
        private void ExportSiteTree(RemoteSiteModel.SiteNode site, string exportPath, ref string sourceUrl, ref string listUrl, string fileName, bool isTopLevel)
        {
            try
            {
                bool pathReady,
                folderCreated,
                includeSite;
                try
                {
                    // Takes the text after the last separator string in the site URL. If the
                    // separator is absent, LastIndexOf returns -1, so the +1 makes the whole URL
                    // the name.
                    string siteName = site.GetObjectUrl().Substring(
                        site.GetObjectUrl().LastIndexOf(a.ExportStrings.ј()) + 1).Trim();
                    siteName = SanitizeFileName(siteName);
                    // The per-site folder always goes under qs, independent of exportPath. The
                    // sanitized name keeps the folder name free of the characters SanitizeFileName
                    // removes.
                    string siteFolder = System.IO.Path.Combine(qs, siteName);
                    if (!System.IO.Directory.Exists(siteFolder))
                    {
                        System.IO.Directory.CreateDirectory(siteFolder);
                    }
                    site.__n1f5f2d945b53d631df6959cb(string.Format(a.ExportStrings.blq(), siteFolder, a.ExportStrings.bbf()));
                }
                catch (System.Exception ex)
                {
                    // A failure while building this folder is logged and the export goes on with
                    // the rest of the node.
                    Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.bmw(), new object[]
                    {
                        a.ExportStrings.bls(),
                        ex.Message
                    });
                }
                // When root folders are enabled, the path is extended with the site's BYp5WZ()
                // value. Children receive this extended path, so nested sites produce nested
                // folders.
                if (ExportSettings.FolderOptions.CreateRootFolder)
                {
                    exportPath = CombineExportPath(exportPath, site.BYp5WZ());
                }
                pathReady = false;
                folderCreated = false;
                // && binds tighter than ||. The block runs when item rules exist without an item
                // filter query, or folder rules exist without a folder filter query.
                if (ExportSettings.ItemRuleSettings.ItemFilterQuery == string.Empty && ExportSettings.ItemMetadataRules.Count > 0 || ExportSettings.FolderRuleSettings.FolderFilterQuery == string.Empty && ExportSettings.FolderMetadataRules.Count > 0)
                {
                    // Resets appendCustomCamlQuery for every site visited: false for an Unknown
                    // server family, true otherwise. ExportSiteLists may later set it to true for
                    // a list with template id 101.
                    if (site.GetObjectVersion().GetServerFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.Unknown)
                    {
                        ExportSettings.appendCustomCamlQuery = false;
                    }
                    else
                    {
                        ExportSettings.appendCustomCamlQuery = true;
                    }
                    RemoveDefaultRules();
                }
                includeSite = false;
                if (ExportSettings.SiteRuleSettings.ApplyExportCondition)
                {
                    // The running result starts as true, so with no rules the site is included
                    // only when ExportIfRuleSatisfied is set.
                    bool ruleMatched = true;
                    foreach (Pelvera.SPListX.Exporting.Model.ExportRules rule in ExportSettings.SiteMetadataRules)
                    {
                        string ruleValue = string.Empty;
                        string ruleOperator = string.Empty;
                        string displayRule = rule.DisplayRule;
                        string ruleCondition = "";
                        // Both delimiter positions come from the raw display rule. The field name
                        // is the text strictly between them; for example, openIndex 3 and
                        // closeIndex 9 give Substring(4, 5).
                        int openIndex = displayRule.IndexOf(a.ExportStrings.agn());
                        int closeIndex = displayRule.IndexOf(a.ExportStrings.ago());
                        // If the closing delimiter is missing or comes before the opening one, the
                        // length goes negative and Substring throws. The outer catch then logs,
                        // skips this node's lists and subtree, and the finally still disposes the
                        // site.
                        string ruleField = rule.DisplayRule.Substring(openIndex + 1, closeIndex - (openIndex + 1)).Trim();
                        // Two field names take part. The ags field compares the site URL with the
                        // __n1953fde343b39b9acb0f4be5() part removed, and the bmt field, handled
                        // below, compares BYp5WZ(). Rules naming any other field fall through to
                        // the continue and are ignored.
                        if (!(ruleField == a.ExportStrings.bmt()))
                        {
                            if (ruleField == a.ExportStrings.ags())
                            {
                                // If ParseRule returns the ahk value, this URL comparison is
                                // negated: a mismatch counts as a match.
                                if (string.Equals(c.u.ParseRule(ref displayRule, closeIndex, openIndex, ref ruleValue, ref ruleOperator, ref ruleCondition), a.ExportStrings.ahk(), System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // With the aga operator or no operator, this rule's outcome
                                    // replaces the running result, whatever earlier rules decided.
                                    if (string.Equals(ruleOperator, a.ExportStrings.aga(), System.StringComparison.InvariantCultureIgnoreCase) || string.IsNullOrEmpty(ruleOperator))
                                    {
                                        if (!string.Equals(site.GetObjectUrl().Replace(site.__n1953fde343b39b9acb0f4be5(), "").Trim(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            ruleMatched = true;
                                        }
                                        else
                                        {
                                            ruleMatched = false;
                                        }
                                    }
                                    else
                                    {
                                        // For any other operator in the negated form, a false
                                        // running result is kept as is. Only a true result is
                                        // re-tested, so one failing rule makes all later rules of
                                        // this kind irrelevant.
                                        if (!ruleMatched)
                                        {
                                            continue;
                                        }
                                        if (!string.Equals(site.GetObjectUrl().Replace(site.__n1953fde343b39b9acb0f4be5(), "").Trim(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            ruleMatched = true;
                                        }
                                        else
                                        {
                                            ruleMatched = false;
                                        }
                                        continue;
                                    }
                                }
                                else
                                {
                                    // Plain form of the URL rule: case-insensitive equality after
                                    // trimming. The aga operator or an empty operator again
                                    // overwrites the running result.
                                    if (string.Equals(ruleOperator, a.ExportStrings.aga(), System.StringComparison.InvariantCultureIgnoreCase) || string.IsNullOrEmpty(ruleOperator))
                                    {
                                        if (string.Equals(site.GetObjectUrl().Replace(site.__n1953fde343b39b9acb0f4be5(), "").Trim(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            ruleMatched = true;
                                        }
                                        else
                                        {
                                            ruleMatched = false;
                                        }
                                        continue;
                                    }
                                    // For other operators in the plain form, the rule is only
                                    // tested while the running result is false. A true result
                                    // falls through to the continue and is kept.
                                    if (!ruleMatched)
                                    {
                                        if (string.Equals(site.GetObjectUrl().Replace(site.__n1953fde343b39b9acb0f4be5(), "").Trim(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            ruleMatched = true;
                                        }
                                        else
                                        {
                                            ruleMatched = false;
                                        }
                                        continue;
                                    }
                                }
                            }
                            // Ends every ags path and skips rules with unrecognised field names.
                            continue;
                        }
                        // When ParseRule returns the ahk value, the comparison is negated. Otherwise
                        // a plain equality test on BYp5WZ decides the rule.
                        if (string.Equals(c.u.ParseRule(ref displayRule, closeIndex, openIndex, ref ruleValue, ref ruleOperator, ref ruleCondition), a.ExportStrings.ahk(), System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            // For the bmt field the operator checked is Ι rather than aga. An Ι or
                            // empty operator overwrites the running result.
                            if (string.Equals(ruleOperator, a.ExportStrings.Ι(), System.StringComparison.InvariantCultureIgnoreCase) || string.IsNullOrEmpty(ruleOperator))
                            {
                                if (!string.Equals(site.BYp5WZ(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    ruleMatched = true;
                                    continue;
                                }
                                ruleMatched = false;
                                continue;
                            }
                            else
                            {
                                // Other operators in the negated form: a false result stays false
                                // and a true one is re-tested against BYp5WZ().
                                if (!ruleMatched)
                                {
                                    continue;
                                }
                                if (!string.Equals(site.BYp5WZ(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    ruleMatched = true;
                                    continue;
                                }
                                ruleMatched = false;
                                continue;
                            }
                        }
                        // Other operators in the plain form: a true result is kept and only a
                        // false one is re-tested.
                        if (string.Equals(ruleOperator, a.ExportStrings.Ι(), System.StringComparison.InvariantCultureIgnoreCase) || string.IsNullOrEmpty(ruleOperator))
                        {
                            if (string.Equals(site.BYp5WZ(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                            {
                                ruleMatched = true;
                                continue;
                            }
                            ruleMatched = false;
                            continue;
                        }
                        else
                        {
                            if (ruleMatched)
                            {
                                continue;
                            }
                            if (string.Equals(site.BYp5WZ(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                            {
                                ruleMatched = true;
                                continue;
                            }
                            ruleMatched = false;
                            continue;
                        }
                    }
                    // Example: rules leave ruleMatched false. With ExportIfRuleSatisfied the site
                    // is excluded; without it the site is included, because the condition is then
                    // treated as an exclusion filter.
                    if (ExportSettings.SiteRuleSettings.ExportIfRuleSatisfied)
                    {
                        if (ruleMatched)
                        {
                            includeSite = true;
                        }
                    }
                    else if (!ruleMatched)
                    {
                        includeSite = true;
                    }
                }
                else
                {
                    includeSite = true;
                }
                if (includeSite)
                {
                    try
                    {
                        try
                        {
                            // The directory is only created when physical files are exported and
                            // vq returns false for the path. folderCreated records that this call
                            // made it, which later selects the hn status.
                            if (ExportSettings.FileOptions.ExportPhysicalFile && !a.DirectoryHelper.vq(exportPath))
                            {
                                a.DirectoryHelper.EnsureDirectory(exportPath);
                                folderCreated = true;
                            }
                            // Set even when no directory was needed, so the report row below is
                            // still written for sites that only export metadata.
                            pathReady = true;
                        }
                        catch (System.Exception ex)
                        {
                            Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.bmw(), new object[]
                            {
                                a.ExportStrings.bmx(),
                                ex.Message
                            });
                            // A failed directory creation suppresses the report row in the finally
                            // block, but the list export below still runs.
                            pathReady = false;
                        }
                    }
                    finally
                    {
                        // Runs after the try or the catch. It fills the shared report fields for
                        // one row describing this site and writes it, only when the path step
                        // succeeded.
                        if (pathReady)
                        {
                            hj = site.GetObjectUrl();
                            ListRootUrl = site.GetObjectUrl();
                            hk = exportPath;
                            hv = site.BYp5WZ();
                            // The row carries result 1 with empty remarks, the site URL, the
                            // output path and fileName as the view name.
                            ResultNumber = 1;
                            ResultRemarks = "";
                            hm = "";
                            hq = System.DateTime.Now;
                            hl = a.ExportStrings.bmy();
                            ViewName = fileName;
                            OOkLy = 1;
                            // Status choice: bmz when this call created the folder. Otherwise bae
                            // when vq is false for the path and
                            // CreateTopLevelFolderForEmptyListItems is off. In every other case it
                            // is baf.
                            if (folderCreated)
                            {
                                hn = a.ExportStrings.bmz();
                                ht = "";
                            }
                            else if (!a.DirectoryHelper.vq(exportPath) && !ExportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems)
                            {
                                hn = a.ExportStrings.bae();
                            }
                            else
                            {
                                hn = a.ExportStrings.baf();
                            }
                            // Cleared before writing so the flag cannot carry into later use
                            // within this call.
                            pathReady = false;
                            WriteCompletedItem();
                            // The site itself adds a zero-count entry keyed by its URL and output
                            // path.
                            AddItemCountsForFolder(ListRootUrl, hk, 0, 0, 0.0, 0.0);
                            iN1Ko = string.Empty;
                        }
                    }
                    // At the top level with ExportAllSubsites the top site's own lists are not
                    // exported; only its descendants are. Below the top level, lists are always
                    // exported for included nodes.
                    if (isTopLevel)
                    {
                        if (ExportSettings.SiteTraversalOptions.ExportSiteoption != Pelvera.SPListX.Exporting.Model.SiteOptions.ExportSiteOption.ExportAllSubsites && ExportSiteLists(site, exportPath, ref sourceUrl, ref listUrl, fileName) == ListExporter.ProcessState.Break)
                        {
                            // A Break from the list export stops this node before its children.
                            // The finally still disposes the site, and siblings in the caller's
                            // loop continue, because this method returns nothing.
                            return;
                        }
                    }
                    else if (ExportSiteLists(site, exportPath, ref sourceUrl, ref listUrl, fileName) == ListExporter.ProcessState.Break)
                    {
                        return;
                    }
                }
                // ExportTopSite ends the walk after the top node, so no sub-webs are visited.
                if (isTopLevel && ExportSettings.SiteTraversalOptions.ExportSiteoption == Pelvera.SPListX.Exporting.Model.SiteOptions.ExportSiteOption.ExportTopSite)
                {
                    return;
                }
                // Each child gets a new name from BuildFileName(fileName) and inherits exportPath,
                // extended above if root folders are on. sourceUrl and listUrl are shared by
                // reference down the tree.
                foreach (RemoteSiteModel.SiteNode childSite in site.GetSubWebs())
                {
                    try
                    {
                        ExportSiteTree(childSite, exportPath, ref sourceUrl, ref listUrl, BuildFileName(fileName), false);
                    }
                    catch (System.Exception ex)
                    {
                        // A failing child is logged so that its siblings are still exported.
                        Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.bmw(), ex.Message);
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Catches anything not caught above, including rule-parsing errors, so the
                // caller's loop over siblings is not interrupted.
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.bmw(), ex.Message);
            }
            finally
            {
                // Each call disposes the node it was given, so children are disposed before their
                // parent, once their own subtree is done.
                site.Dispose();
            }
        }

        /// <summary>
        /// Same rule evaluation and traversal as ExportSiteTree, but for web nodes reached through
        /// GetSubFolderNodes, with rule values read from web.GetWebNode(). It writes no report row,
        /// builds no per-site folder under qs, and disposes nothing. A directory failure ends this
        /// node's subtree through the outer catch.
        /// </summary>
        private void ExportWebTree(RemoteSiteModel.WebNode web, string exportPath, ref string sourceUrl, ref string listUrl, string fileName, bool isTopLevel)
        {
            try
            {
                bool includeWeb = false;
                if (ExportSettings.SiteRuleSettings.ApplyExportCondition)
                {
                    bool ruleMatched = true;
                    // Rule semantics match ExportSiteTree exactly: an overwrite for the aga/Ι or
                    // empty operator, false sticking in the negated form, and true sticking in the
                    // plain form.
                    foreach (Pelvera.SPListX.Exporting.Model.ExportRules rule in ExportSettings.SiteMetadataRules)
                    {
                        string ruleValue = string.Empty;
                        string ruleOperator = string.Empty;
                        string displayRule = rule.DisplayRule;
                        string ruleCondition = "";
                        int openIndex = displayRule.IndexOf(a.ExportStrings.agn());
                        int closeIndex = displayRule.IndexOf(a.ExportStrings.ago());
                        string ruleField = rule.DisplayRule.Substring(openIndex + 1, closeIndex - (openIndex + 1)).Trim();
                        if (!(ruleField == a.ExportStrings.bmt()))
                        {
                            if (ruleField == a.ExportStrings.ags())
                            {
                                if (string.Equals(c.u.ParseRule(ref displayRule, closeIndex, openIndex, ref ruleValue, ref ruleOperator, ref ruleCondition), a.ExportStrings.ahk(), System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    if (string.Equals(ruleOperator, a.ExportStrings.aga(), System.StringComparison.InvariantCultureIgnoreCase) || string.IsNullOrEmpty(ruleOperator))
                                    {
                                        if (!string.Equals(web.GetWebNode().GetObjectUrl().Replace(web.GetWebNode().__n1953fde343b39b9acb0f4be5(), "").Trim(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            ruleMatched = true;
                                        }
                                        else
                                        {
                                            ruleMatched = false;
                                        }
                                    }
                                    else
                                    {
                                        if (!ruleMatched)
                                        {
                                            continue;
                                        }
                                        if (!string.Equals(web.GetWebNode().GetObjectUrl().Replace(web.GetWebNode().__n1953fde343b39b9acb0f4be5(), "").Trim(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            ruleMatched = true;
                                        }
                                        else
                                        {
                                            ruleMatched = false;
                                        }
                                        continue;
                                    }
                                }
                                else
                                {
                                    if (string.Equals(ruleOperator, a.ExportStrings.aga(), System.StringComparison.InvariantCultureIgnoreCase) || string.IsNullOrEmpty(ruleOperator))
                                    {
                                        if (string.Equals(web.GetWebNode().GetObjectUrl().Replace(web.GetWebNode().__n1953fde343b39b9acb0f4be5(), "").Trim(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            ruleMatched = true;
                                        }
                                        else
                                        {
                                            ruleMatched = false;
                                        }
                                        continue;
                                    }
                                    if (!ruleMatched)
                                    {
                                        if (string.Equals(web.GetWebNode().GetObjectUrl().Replace(web.GetWebNode().__n1953fde343b39b9acb0f4be5(), "").Trim(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            ruleMatched = true;
                                        }
                                        else
                                        {
                                            ruleMatched = false;
                                        }
                                        continue;
                                    }
                                }
                            }
                            continue;
                        }
                        if (string.Equals(c.u.ParseRule(ref displayRule, closeIndex, openIndex, ref ruleValue, ref ruleOperator, ref ruleCondition), a.ExportStrings.ahk(), System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (string.Equals(ruleOperator, a.ExportStrings.Ι(), System.StringComparison.InvariantCultureIgnoreCase) || string.IsNullOrEmpty(ruleOperator))
                            {
                                if (!string.Equals(web.GetWebNode().BYp5WZ(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    ruleMatched = true;
                                    continue;
                                }
                                ruleMatched = false;
                                continue;
                            }
                            else
                            {
                                if (!ruleMatched)
                                {
                                    continue;
                                }
                                if (!string.Equals(web.GetWebNode().BYp5WZ(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    ruleMatched = true;
                                    continue;
                                }
                                ruleMatched = false;
                                continue;
                            }
                        }
                        if (string.Equals(ruleOperator, a.ExportStrings.Ι(), System.StringComparison.InvariantCultureIgnoreCase) || string.IsNullOrEmpty(ruleOperator))
                        {
                            if (string.Equals(web.GetWebNode().BYp5WZ(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                            {
                                ruleMatched = true;
                                continue;
                            }
                            ruleMatched = false;
                            continue;
                        }
                        else
                        {
                            if (ruleMatched)
                            {
                                continue;
                            }
                            if (string.Equals(web.GetWebNode().BYp5WZ(), ruleValue, System.StringComparison.InvariantCultureIgnoreCase))
                            {
                                ruleMatched = true;
                                continue;
                            }
                            ruleMatched = false;
                            continue;
                        }
                    }
                    // Same final decision as for sites: include on a match when
                    // ExportIfRuleSatisfied is set, and on no match otherwise.
                    if (ExportSettings.SiteRuleSettings.ExportIfRuleSatisfied)
                    {
                        if (ruleMatched)
                        {
                            includeWeb = true;
                        }
                    }
                    else if (!ruleMatched)
                    {
                        includeWeb = true;
                    }
                }
                else
                {
                    includeWeb = true;
                }
                // The node name is appended even when the node is excluded, so children of an
                // excluded node still nest under its folder.
                exportPath = System.IO.Path.Combine(exportPath, web.GetName());
                if (includeWeb)
                {
                    // Unlike ExportSiteTree, there is no local try here. A creation failure goes
                    // to the outer catch and skips this node's lists and all its children.
                    if (ExportSettings.FileOptions.ExportPhysicalFile && !a.DirectoryHelper.vq(exportPath))
                    {
                        a.DirectoryHelper.EnsureDirectory(exportPath);
                    }
                    if (isTopLevel)
                    {
                        if (ExportSettings.SiteTraversalOptions.ExportSiteoption != Pelvera.SPListX.Exporting.Model.SiteOptions.ExportSiteOption.ExportAllSubsites && ExportSiteLists(web.GetWebNode(), exportPath, ref sourceUrl, ref listUrl, fileName) == ListExporter.ProcessState.Break)
                        {
                            return;
                        }
                    }
                    else if (ExportSiteLists(web.GetWebNode(), exportPath, ref sourceUrl, ref listUrl, fileName) == ListExporter.ProcessState.Break)
                    {
                        return;
                    }
                }
                if (isTopLevel && ExportSettings.SiteTraversalOptions.ExportSiteoption == Pelvera.SPListX.Exporting.Model.SiteOptions.ExportSiteOption.ExportTopSite)
                {
                    return;
                }
                // Children get a fresh BuildFileName(fileName) and the path that now includes this
                // node's name.
                foreach (RemoteSiteModel.WebNode childWeb in web.GetSubFolderNodes())
                {
                    try
                    {
                        ExportWebTree(childWeb, exportPath, ref sourceUrl, ref listUrl, BuildFileName(fileName), false);
                    }
                    catch (System.Exception ex)
                    {
                        // One failing child is logged and the loop moves on to the next.
                        Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.bmu(), ex.Message);
                    }
                }
            }
            catch (System.Exception ex)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.bmv(), ex.Message);
            }
        }

        /// <summary>
        /// Exports every selected list of one site through ExportItem and returns Break as soon as
        /// one list asks to stop. Otherwise it returns None, including when lists fail or the list
        /// lookup throws, because every exception is logged here.
        /// </summary>
        private ListExporter.ProcessState ExportSiteLists(RemoteSiteModel.SiteNode site, string exportPath, ref string sourceUrl, ref string listUrl, string fileName)
        {
            string itemFileName = string.Empty;
            try
            {
                // Counters are reset once per site, not per list, so they accumulate over all
                // lists of this site.
                ResetCounters();
                RemoteSiteModel.ListCollection lists = null;
                if (ExportSettings.ListRuleSettings.ApplyExportCondition)
                {
                    // With list rules on, a query is built from the metadata rules. An empty query
                    // falls back to all lists, so the filter then has no effect.
                    string listQuery = c.u.tb(ExportSettings.MetadataRules, ExportSettings.ListRuleSettings.ExportIfRuleSatisfied);
                    if (!string.IsNullOrEmpty(listQuery))
                    {
                        lists = site.QueryLists(listQuery);
                    }
                    else
                    {
                        lists = site.GetLists();
                    }
                }
                else
                {
                    lists = site.GetLists();
                }
                // An empty collection leaves eg unchanged and exports nothing.
                if (lists.Count > 0)
                {
                    eg = exportPath;
                    foreach (RemoteSiteModel.DocumentEntry list in lists)
                    {
                        try
                        {
                            // Each list gets its own name from the same base fileName passed in by
                            // the tree walk.
                            itemFileName = BuildFileName(fileName);
                            currentList = list;
                            if (currentList != null)
                            {
                                // Per-list state is replaced before each list so nothing from the
                                // previous list leaks into this one.
                                writtenFileName = "";
                                ViewList = new System.Collections.Generic.List<Pelvera.SPListX.Exporting.Model.ListViewInformation>();
                                metadataFileNames = new System.Collections.Generic.List<string>();
                                if (ExportSettings.ItemRuleSettings.ItemFilterQuery == string.Empty && ExportSettings.ItemMetadataRules.Count > 0 || ExportSettings.FolderRuleSettings.FolderFilterQuery == string.Empty && ExportSettings.FolderMetadataRules.Count > 0)
                                {
                                    // When the flag is false, default rules are removed for every
                                    // list. A list with template id 101 also sets the flag, so
                                    // later lists in the run skip this removal until
                                    // ExportSiteTree resets the flag for the next site.
                                    if (!ExportSettings.appendCustomCamlQuery && currentList.GetListTemplateId() == 101)
                                    {
                                        RemoveDefaultRules();
                                        ExportSettings.appendCustomCamlQuery = true;
                                    }
                                    else if (!ExportSettings.appendCustomCamlQuery && currentList.GetListTemplateId() != 101)
                                    {
                                        RemoveDefaultRules();
                                    }
                                }
                                // Runs after any RemoveDefaultRules call above, so the queries are
                                // built from the rule lists as they stand after that step.
                                BuildFilterQuery(ExportSettings.FolderMetadataRules);
                                BuildFilterQueryForVersion(ExportSettings.ItemMetadataRules);
                                Prefix = "";
                                EnsureDataColumns();
                                // Columns must be prepared before ExportItem, which works from
                                // ColumnSet and listColumns.
                                LoadColumnSource(currentList, ref ColumnSet, true);
                                ObjectUrl = currentList.GetFullUrl();
                                // listUrl is a ref parameter, so the caller and the rest of the
                                // recursion see the URL of the last list processed.
                                listUrl = currentList.GetFullUrl();
                                ListRootUrl = currentList.GetFullUrl();
                                listColumns = currentList.GetListFields();
                                // Both NameNormalizer values are static, so they are overwritten
                                // for each list and hold the last list's values afterwards.
                                c.NameNormalizer.TimeOffsetMinutes = currentList.b3xyB();
                                c.NameNormalizer.bwv = currentList.__n44743630dc4ac83e8f128480();
                                // This sets a shared option to true while each list is exported.
                                // The previous value is restored afterwards, so sites visited
                                // after this one see the original setting.
                                bool createRootFolder = ExportSettings.FolderOptions.CreateRootFolder;
                                ExportSettings.FolderOptions.CreateRootFolder = true;
                                try
                                {
                                    if (ExportItem(itemFileName) == ListExporter.ProcessState.Break)
                                    {
                                        // Returning here skips the remaining lists of this site;
                                        // the finally below still restores CreateRootFolder first.
                                        return ListExporter.ProcessState.Break;
                                    }
                                }
                                finally
                                {
                                    ExportSettings.FolderOptions.CreateRootFolder = createRootFolder;
                                }
                            }
                            else
                            {
                                // A null entry is recorded as a failed row with result -700 and
                                // sourceUrl as remarks, followed by a summary row and a report
                                // save. The loop then moves on.
                                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.bmp(), a.ExportStrings.bmq());
                                listUrl = string.Empty;
                                ResultNumber = -700;
                                ResultRemarks = sourceUrl;
                                hn = a.ExportStrings.ғ();
                                hz = a.ExportStrings.җ();
                                WriteCompletedItem();
                                AddOrUpdateItem(ListRootUrl, hk, 0.0, 0.0, 0.0, 0.0);
                                WriteSummaryRow();
                                hn = a.ExportStrings.bmr();
                                SaveReport();
                            }
                        }
                        catch (System.Exception ex)
                        {
                            // A failing list is logged and the next list is still exported.
                            Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.bmp(), new object[]
                            {
                                a.ExportStrings.bms(),
                                ex.Message
                            });
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Reached when fetching lists fails or no collection comes back. The method then
                // reports None, so the caller continues as if nothing stopped.
                Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.bmp(), ex.Message);
            }
            return ListExporter.ProcessState.None;
        }

        /// <summary>
        /// Reads the bml XML file under qs and writes a row to gm for each alc element that comes
        /// after the element whose list name and URL match resumeListName and resumeListUrl. The
        /// reader is kept in dt.
        /// </summary>
        private void WriteReportRows(string resumeListName, string resumeListUrl)
        {
            string reportFolder = System.IO.Path.Combine(qs, a.ExportStrings.bml());
            dt = System.Xml.XmlReader.Create(string.Format(a.ExportStrings.blq(), reportFolder, a.ExportStrings.bml()), XmlSettings);
            bool startWriting = false;
            dt.MoveToElement();
            // Reads the whole document, checking every node. Only start tags named alc
            // (case-insensitive) are used.
            while (dt.Read())
            {
                if (dt.NodeType == System.Xml.XmlNodeType.Element && string.Equals(a.ExportStrings.alc(), dt.Name, System.StringComparison.InvariantCultureIgnoreCase))
                {
                    try
                    {
                        // The write happens before the match test, so the matching element itself
                        // is never written. For elements A, B (match), C and D, only C and D are
                        // written. With no match, nothing is written; with several matches,
                        // writing starts after the first.
                        if (startWriting)
                        {
                            string itemName = dt.GetAttribute(a.ExportStrings.bmm());
                            string itemUrl = dt.GetAttribute(a.ExportStrings.μ());
                            string itemType = dt.GetAttribute(a.ExportStrings.ato());
                            string listName = dt.GetAttribute(a.ExportStrings.abl());
                            // GetListDelimiter's value fills the first column, and aee is used
                            // when it returns an empty string.
                            string userName = ExportContracts.__nf776f51e76bf0b3817de4de5.GetListDelimiter();
                            if (userName == string.Empty)
                            {
                                userName = a.ExportStrings.aee();
                            }
                            // Each row has fifteen values, all passed through sfiqp. The item name
                            // fills two columns, and several columns are fixed strings or empty.
                            gm.WriteLine(a.ExportStrings.aux(), new object[]
                            {
                                userName,
                                FieldNameResolver.ValueFormatter.sfiqp((object)hq),
                                FieldNameResolver.ValueFormatter.sfiqp((object)hg),
                                FieldNameResolver.ValueFormatter.sfiqp((object)itemName),
                                FieldNameResolver.ValueFormatter.sfiqp((object)itemName),
                                FieldNameResolver.ValueFormatter.sfiqp((object)itemType),
                                FieldNameResolver.ValueFormatter.sfiqp((object)""),
                                FieldNameResolver.ValueFormatter.sfiqp((object)""),
                                FieldNameResolver.ValueFormatter.sfiqp((object)""),
                                FieldNameResolver.ValueFormatter.sfiqp((object)a.ExportStrings.auj()),
                                FieldNameResolver.ValueFormatter.sfiqp((object)a.ExportStrings.bmn()),
                                FieldNameResolver.ValueFormatter.sfiqp((object)""),
                                FieldNameResolver.ValueFormatter.sfiqp((object)a.ExportStrings.Ί()),
                                FieldNameResolver.ValueFormatter.sfiqp((object)listName),
                                FieldNameResolver.ValueFormatter.sfiqp((object)itemUrl)
                            });
                            // Flushing after every row keeps the rows already written on disk if a
                            // later element fails.
                            gm.Flush();
                        }
                        // Comparison is case-insensitive on both attributes. Once set,
                        // startWriting stays true for the rest of the document.
                        if (string.Equals(dt.GetAttribute(a.ExportStrings.abl()), resumeListName, System.StringComparison.InvariantCultureIgnoreCase) && string.Equals(dt.GetAttribute(a.ExportStrings.μ()), resumeListUrl, System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            startWriting = true;
                        }
                    }
                    catch (System.Exception ex)
                    {
                        // An error on one element is logged and reading continues with the next
                        // node.
                        Logging.ExportLogger.GetLogger().WriteToLog(a.ExportStrings.Я(), a.ExportStrings.bmo(), ex.Message);
                    }
                }
            }
        }
    }
}
