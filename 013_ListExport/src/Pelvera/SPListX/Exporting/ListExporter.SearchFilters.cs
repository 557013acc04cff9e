/*
 * Builds the filter and search queries that decide what a list export includes. ApplyFilterRules
 * turns ExportRules into query text in clImz, first expanding multi-value rules with
 * NewSearchFilterHandler, and IsVersionIncluded with ConvertToLocalDate decides which versions
 * qualify. For search, qo calls qn to connect and detect the search service, which fills jw, ju,
 * js and scopeDisplayGroups, then writes the query into ib. qp and SearchWithFreeText build
 * keyword queries into ib, IsActiveScope sets jt and jv for qp, and qr builds a filter from rules
 * checked against js. Every method except IsVersionIncluded catches and logs its exceptions,
 * reporting through searchErrorMessage, ResultNumber and ResultRemarks.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.Search;
using Pelvera.SharePoint.Remoting.UI;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX.Exporting;
namespace Pelvera.SPListX.Exporting
{
    public partial class ListExporter : u, __na963f81adc3205f5338c655e.C0mct, IMetadataTracker
    {
        /// <summary>
        /// The result is left in clImz, and io may be set. The grouped path is taken only for a
        /// non-basic filter whose query contains bg.aoj(), bg.aok() or bg.aol(). Otherwise the
        /// stored folder or item query is used with display names swapped for internal names. An
        /// exception is logged and clImz keeps whatever was built before it.
        /// </summary>
        private void ApplyFilterRules(System.Collections.Generic.List<Pelvera.SPListX.Exporting.Model.ExportRules> rules, string filterQuery, bool isFolderFilter)
        {
            try
            {
                if (!hw.isBasicFilterType && (filterQuery.Contains(bg.aoj()) || filterQuery.Contains(bg.aok()) || filterQuery.Contains(bg.aol())))
                {
                    // Trailing parentheses and spaces are trimmed from each InternalRule before it
                    // is looked for in the current query segment.
                    char[] charArray = { ')', '(', ' ' };
                    b.qrUBcZ parserTree = null;
                    b.i booleanExpression = null;
                    int count = 0;
                    // Reassigning the parameter only replaces the local reference.
                    // NewSearchFilterHandler builds a new list and only reads the old one, so the
                    // caller's list is not changed.
                    rules = NewSearchFilterHandler(rules);
                    foreach (ExportRules customFilterParameter in rules)
                    {
                        if (customFilterParameter.DisplayRule.Contains(bg.aom()))
                        {
                            count++;
                        }
                    }
                    // When more than one rule contains bg.aom(), grouping is skipped entirely: io
                    // is set and clImz gets a fixed text chosen by isFolderFilter.
                    if (count > 1)
                    {
                        this.io = true;
                        if (isFolderFilter)
                        {
                            this.clImz = bg.aon();
                        }
                        else
                        {
                            this.clImz = bg.aoo();
                        }
                    }
                    else if (filterQuery.Contains(b.f.bj(filterQuery)))
                    {
                        // Rules are matched against the non-empty segments in order. A rule whose
                        // trimmed InternalRule is not in the current segment moves i on and closes
                        // the group built so far. With segments S0 and S1 and rules R1, R2 and R3
                        // where only R3 is in S1, R3 fails the S0 test, so the R1–R2 group goes
                        // into jr and R3 starts the next group. More mismatches than segments make
                        // array[i] throw into the catch.
                        string[] array = filterQuery.Split(b.f.buUAz(), System.StringSplitOptions.RemoveEmptyEntries);
                        this.jr = new System.Collections.Generic.List<b.i>();
                        int i = 0;
                        foreach (ExportRules exportRule in rules)
                        {
                            if (!array[i].Contains(exportRule.InternalRule.TrimEnd(charArray)))
                            {
                                i++;
                                // Each closed group is added to jr.
                                if (booleanExpression != null)
                                {
                                    this.jr.Add(booleanExpression);
                                }
                                else
                                {
                                    this.jr.Add(parserTree);
                                }
                                parserTree = null;
                                booleanExpression = null;
                            }
                            // parserTree and booleanExpression go by ref to b.f.bo. They were
                            // reset to null at each group boundary, so every group starts from
                            // empty values.
                            b.f.bo(exportRule, ref parserTree, ref booleanExpression, ref clImz, listColumns, ref io);
                        }
                        // The last open group is added if it has a booleanExpression, or if jr
                        // already holds two or more groups. Otherwise it stays in parserTree for
                        // the single-group join below.
                        if (booleanExpression != null)
                        {
                            this.jr.Add(booleanExpression);
                        }
                        else if (this.jr.Count > 1 && parserTree != null)
                        {
                            this.jr.Add(parserTree);
                        }
                        // When there are two or more groups, they are joined in order with the
                        // operator chosen in TrimmedMatch, either cp or co.
                        if (this.jr.Count > 1)
                        {
                            // The fold runs from the left, so groups G0, G1 and G2 become (G0 op
                            // G1) op G2, and the CAML is written once at the end.
                            booleanExpression = this.jr[0];
                            for (int k = 1; k < this.jr.Count; k++)
                            {
                                if (string.Equals(b.f.TrimmedMatch, bg.aop()))
                                {
                                    booleanExpression = b.i.cp(booleanExpression, this.jr[k]);
                                }
                                else
                                {
                                    booleanExpression = b.i.co(booleanExpression, this.jr[k]);
                                }
                            }
                            this.clImz = bg.aoq() + booleanExpression.ToCaml() + bg.aor();
                        }
                        else
                        {
                            // With at most one closed group, jr[0] is joined with the open
                            // parserTree through b.r.fp or b.r.JoinOr, using the same TrimmedMatch
                            // test. If jr is empty, jr[0] throws and the catch logs it.
                            if (string.Equals(b.f.TrimmedMatch, bg.aop()))
                            {
                                booleanExpression = b.r.fp(new b.i[] { jr[0], parserTree });
                            }
                            else
                            {
                                booleanExpression = b.r.JoinOr(new b.i[] { jr[0], parserTree });
                            }
                            this.clImz = bg.aoq() + booleanExpression.ToCaml() + bg.aor();
                            booleanExpression = null;
                            parserTree = null;
                        }
                    }
                    else
                    {
                        // Without the split marker, every rule goes to b.f.bw in one call and jr
                        // is left empty.
                        this.jr = new System.Collections.Generic.List<b.i>();
                        b.f.bw(rules, ref clImz, listColumns, ref io);
                    }
                }
                else
                {
                    // The basic path starts from the stored folder or item query chosen by
                    // isFolderFilter, not from filterQuery.
                    if (isFolderFilter)
                    {
                        this.clImz = hw.FolderRuleSettings.FolderFilterQuery;
                    }
                    else
                    {
                        this.clImz = hw.ItemRuleSettings.ItemFilterQuery;
                    }
                    // Occurrences of both bg.aos() and bg.aot() are replaced with bg.з() before
                    // any field names are swapped.
                    if (this.clImz.Contains(bg.aos()) || this.clImz.Contains(bg.aot()))
                    {
                        this.clImz = this.clImz.Replace(bg.aos(), bg.з()).Replace(bg.aot(), bg.з());
                    }
                    foreach (ExportRules exportRule in rules)
                    {
                        string fieldName = string.Empty;
                        string text;
                        text = string.Empty;
                        b.f.bs(exportRule.DisplayRule, ref fieldName, ref text);

                        // A field with a matching display name has its name replaced in the query
                        // by the internal name from GetInternalName. Otherwise the rule's own text is used.
                        var matches = from field in listColumns.Cast<RemoteSiteModel.RemoteListField>() where field.EvJwZ() == fieldName select field;
                        // Only the first matching field is used. Replace swaps every occurrence of
                        // fieldName in clImz, not just the first.
                        if (matches.Count() > 0)
                        {
                            clImz = clImz.Replace(fieldName, matches.FirstOrDefault().GetInternalName());
                        }
                        else
                        {
                            this.clImz = this.clImz.Replace(fieldName, text);
                        }
                        // The loop stops at the first rule whose display text contains bg.aom(),
                        // after that rule's names are swapped. Later rules get no replacement.
                        if (exportRule.DisplayRule.Contains(bg.aom()))
                        {
                            this.io = true;
                            break;
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(),
                    bg.aou(), ex.Message);
            }
        }
        /// <summary>
        /// Expands a rule whose SubRules type is one of the six listed types and whose value
        /// contains bg.aof(). The value is split on ';', and each non-empty part becomes its own
        /// ExportRules with a matching MetadataSubRules. All other rules are copied unchanged and
        /// in order. On an exception, the rules collected so far are returned and the rest are
        /// dropped.
        /// </summary>
        private List<ExportRules> NewSearchFilterHandler(List<ExportRules> rules)
        {
            List<ExportRules> returnRules = new List<ExportRules>();
            try
            {
                foreach (ExportRules rule in rules)
                {
                    if (rule.SubRules != null)
                    {
                        string ruleType = rule.SubRules.Type;
                        if (ruleType != null && (ruleType == bg.aob() || ruleType == bg.aoc() || ruleType == bg.aod()
                            || ruleType == bg.ª() || ruleType == bg.aaj() || ruleType == bg.aoe()))
                        {
                            if (rule.SubRules.Value.Contains(bg.aof()))
                            {
                                string[] splitRuleValue = rule.SubRules.Value.Split(';');
                                int ruleCount = 0;
                                // If the display rule lacks bg.aog(), IndexOf gives -1 and
                                // Substring throws, which ends the expansion through the catch.
                                int indexOfAndOperator = rule.DisplayRule.IndexOf(bg.aog());
                                string preAndString = rule.DisplayRule.Substring(0, indexOfAndOperator);
                                // The display text is kept up to and including the first bg.θ().
                                // Without one, IndexOf gives -1 and the result is an empty string.
                                string ruleWithoutOperator = rule.DisplayRule.Substring(0, rule.DisplayRule.IndexOf(bg.θ()) + 1);
                                foreach (string sRule in splitRuleValue)
                                {
                                    if (!string.IsNullOrEmpty(sRule))
                                    {
                                        ruleCount++;
                                        string currentRule = ruleWithoutOperator + bg.Ұ() + rule.SubRules.Operator + bg.aoh() + sRule + bg.ο();
                                        // From the second part on, bg.bre() is put in front when
                                        // nothing comes before bg.aog() in the display rule. Parts
                                        // x, y and z give three rules, with the second and third
                                        // prefixed. Empty parts from adjacent ';' are skipped and
                                        // not counted.
                                        if (ruleCount > 1 && string.IsNullOrEmpty(preAndString))
                                            currentRule = bg.bre() + currentRule;
                                        ExportRules exportRule = new ExportRules(currentRule, "");
                                        exportRule.SubRules = new MetadataSubRules(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.Operator, sRule, rule.SubRules.Type, bg.abm());
                                        returnRules.Add(exportRule);
                                    }
                                }
                            }
                            else
                                returnRules.Add(rule);
                        }
                        else
                            returnRules.Add(rule);
                    }
                    else
                        returnRules.Add(rule);
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.aoi(), ex.Message);
            }
            return returnRules;
        }
        /// <summary>
        /// Subtracts currentList.b3xyB() minutes and keeps only the date part. With a value of 120,
        /// 01:00 on some day becomes 23:00 the day before, then midnight of that earlier day. A
        /// failure is logged and DateTime.MinValue is returned.
        /// </summary>
        private DateTime ConvertToLocalDate(DateTime date)
        {
            System.DateTime localDate;
            try
            {
                localDate = date.AddMinutes(0 - currentList.b3xyB()).Date;
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                    bg.act(), bg.aoa(), ex.Message);
                return System.DateTime.MinValue;
            }
            return localDate;
        }
        /// <summary>
        /// When hg contains bg.anz(), a version dated no later than je whose number is not above
        /// LEjUr is rejected first. Otherwise VersionType decides, and any type not handled below
        /// returns false. This method has no catch, so exceptions from ParseLabel are not handled
        /// here.
        /// </summary>
        internal bool IsVersionIncluded(int ItemType, System.Version vn, DateTime dt)
        {
            bool bProceed = true;
            if (hg.Contains(bg.anz()))
            {
                System.Version appVersion;
                // A version string that cannot be parsed counts as 0.0.
                if (!System.Version.TryParse(LEjUr, out appVersion))
                {
                    appVersion = new System.Version(0, 0);
                }

                // A result of zero or less means dt is on or before je. For example, je at noon
                // and dt at 09:00 the same day give a negative value, so the version number check
                // applies.
                int intModify = System.DateTime.Compare(dt, je);

                if (intModify < 0 || intModify == 0)
                {
                    // A version no higher than the stored app version is skipped.
                    if (appVersion >= vn)
                    {
                        return false;
                    }
                }
            }
            // VersionType 0 accepts every version that got past the check above.
            if (bProceed && hw.FileOptions.VersionType == 0)
            {
                return true;
            }
            else if (bProceed && hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.SpecificVersions)
            {
                // The range is inclusive at both ends. With a range from 1.0 to 2.0, versions 1.5
                // and 2.0 pass and 2.1 fails.
                return ((vn >= RemoteSiteModel.VersionLabelValue.ParseLabel(hw.FileOptions.VersionStartRange.ToString())
                    && vn <= RemoteSiteModel.VersionLabelValue.ParseLabel(hw.FileOptions.VersionEndRange.ToString())));
            }
            else if (bProceed && hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.SpecificDateVersions)
            {
                if (hw.FileOptions.ExportVersionWithEndDate)
                {
                    ConvertToLocalDate(hw.FileOptions.VersionEndDate);

                    // Compares whole days. Both bounds are shifted by the offset in ConvertToLocalDate before the
                    // comparison.
                    return (dt.Date >= ConvertToLocalDate(hw.FileOptions.VersionStartDate) && dt.Date <= ConvertToLocalDate(hw.FileOptions.VersionEndDate));
                }
                // Without an end date, only the start date bounds the range.
                return dt.Date >= ConvertToLocalDate(hw.FileOptions.VersionStartDate);
            }
            else if (bProceed && hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.MajorVersions)
            {
                // A major version has minor number 0, so 3.0 passes and 3.2 fails. MinorVersions
                // below is the reverse.
                return vn.Minor == 0;
            }
            else if (bProceed && hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.MinorVersions)
            {
                return vn.Minor != 0;
            }
            else if (bProceed && hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.LatestVersion)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// When hj contains bg.ъ(), the text between its first and last '#' is parsed with the
        /// invariant culture and AdjustToUniversal; for prefix#D#suffix, D is parsed. With fewer
        /// than two '#', a Substring call throws. A parse failure or any other failure is logged,
        /// and Today is returned, as it is when hj lacks bg.ъ().
        /// </summary>
        private DateTime ParseExportDate()
        {
            DateTime exportEndDate = System.DateTime.Today;
            CultureInfo provider = CultureInfo.InvariantCulture;
            try
            {
                if (hj.Contains(bg.ъ()))
                {
                    string exportEndDateDB = hj.Substring(hj.IndexOf('#') + 1);
                    exportEndDateDB = exportEndDateDB.Substring(0, exportEndDateDB.LastIndexOf('#'));
                    exportEndDate = DateTime.Parse(exportEndDateDB, provider, DateTimeStyles.AdjustToUniversal);
                    TimeZoneInfo.ConvertTimeToUtc(exportEndDate);
                }
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                    bg.act(), bg.any(), ex.Message);
            }
            return exportEndDate;
        }

        /// <summary>
        /// Numbers the distinct inner texts of the child nodes under the first child of web.Vkdgi()
        /// as "0", "1" and so on, skipping repeats, and returns the text numbered expXml. Choices
        /// A, B, A, C give 0 for A, 1 for B and 2 for C, so "2" returns C. An unknown key returns
        /// null, because TryGetValue overwrites strLookup. An exception is logged and the empty
        /// string is returned.
        /// </summary>
        private string qm(RemoteSiteModel.RemoteListField web, string expXml)
        {
            Dictionary<string, string> dicLookup = new Dictionary<string, string>();
            string strLookup = string.Empty;
            try
            {
                XmlNode choiceNode = web.Vkdgi().FirstChild;
                int count = 0;
                foreach (XmlNode choice in choiceNode.ChildNodes)
                {
                    if (!dicLookup.ContainsValue(choice.InnerText))
                    {
                        dicLookup.Add(count.ToString(), choice.InnerText);
                        count++;
                    }
                }
                dicLookup.TryGetValue(expXml, out strLookup);
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(),
                    bg.anx(), ex.Message);
            }
            return strLookup;
        }
        /// <summary>
        /// Opens a new COM connection in hv, connects to webUrl and keeps the web in jw. On SP2007
        /// or later it reads the search service into ju and sets searchServiceType, loading js and
        /// scopeDisplayGroups for FAST and None. The searchServiceType field is what is returned,
        /// so when no branch sets it the value from an earlier call comes back. That happens with
        /// no web, no service, an unknown type, a family below SP2007, or an exception, which also
        /// sets ResultNumber -500.
        /// </summary>
        private SearchServiceType qn(string webUrl)
        {
            try
            {
                this.hv = new RemoteConnection.WebConnection(gf, gi(), gh, hw.SourceSite.Provider, OVau3Z);
                this.hv.SetConnectionType(ConnectionType.COM);
                System.String errorMsg = String.Empty;
                jw = hv.ConnectToWeb(webUrl, ref errorMsg, null);
                if (jw != null)
                {
                    if (jw.GetObjectVersion().GetServerFamily() >= SPVersionFamily.SP2007)
                    {
                        this.ju = jw.GetSearchService();
                        if (ju != null)
                        {
                            // When the settings ask for CoreSearchResults, a FAST service is
                            // switched to None. The checks below call __ne4e49f9f48beede450bd055a
                            // again after the switch.
                            if (this.ju.__ne4e49f9f48beede450bd055a() == SearchServiceType.FAST
                                && hw.SearchRuleSettings.SearchType == SearchMethod.CoreSearchResults)
                            {
                                ju.__n5422ed33649095f0bd723e37(SearchServiceType.None);
                            }
                            if (ju.__ne4e49f9f48beede450bd055a() == SearchServiceType.FAST)
                            {
                                searchServiceType = SearchServiceType.FAST;
                                this.js = ju.__n7ed5691269936f9d224384a6();
                                this.scopeDisplayGroups = ju.GetScopes();
                            }
                            else if (ju.__ne4e49f9f48beede450bd055a() == SearchServiceType.STSADM)
                            {
                                searchServiceType = SearchServiceType.STSADM;
                            }
                            else if (ju.__ne4e49f9f48beede450bd055a() == SearchServiceType.None)
                            {
                                searchServiceType = SearchServiceType.None;
                                // A failure loading metadata and scopes for the None type is
                                // swallowed, leaving js and scopeDisplayGroups as they were. A
                                // success writes a log entry with a value from each.
                                try
                                {
                                    this.js = ju.__n7ed5691269936f9d224384a6();
                                    this.scopeDisplayGroups = ju.GetScopes();
                                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                                        bg.ama(), bg.ant(), new object[] { this.scopeDisplayGroups.__nf39aa3e85a3b7f8f08a00fcd().ToString(), this.js.__nf39aa3e85a3b7f8f08a00fcd().ToString() });
                                }
                                catch (System.Exception)
                                {
                                }
                            }
                            else
                            {
                                // Any other service type only records the service's own error
                                // message.
                                this.searchErrorMessage = ju.ServiceErrorMessage;
                            }
                        }
                    }
                    else
                    {
                        if (jw.GetObjectVersion().GetServerFamily() == SPVersionFamily.SPNone)
                        {
                            // An SPNone family is reported with ResultNumber -900. Other families
                            // below SP2007 leave the result fields unchanged.
                            this.ResultNumber = -900;
                            this.kx = bg.anu();
                            this.ResultRemarks = bg.anv();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                this.ResultRemarks = ex.Message;
                this.ResultNumber = -500;
                this.searchErrorMessage = bg.anw();
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                    bg.ama(), bg.ant(), ex.Message);
            }
            return searchServiceType;
        }
        /// <summary>
        /// qn runs first because the branches below read the jw, js and scopeDisplayGroups it sets.
        /// If the connection returned no web, jw is null and the version check throws into the
        /// catch.
        /// </summary>
        private void qo(SearchRules rule, string webUrl)
        {
            try
            {
                this.ib = new StringBuilder();
                SearchServiceType serviceType = qn(webUrl);
                this.ATidJ = webUrl;
                // Servers up to SP2010 use the connected web's URL and a generator chosen by
                // service type. Newer servers use webUrl and always __n618e39e3415f0a516f85d333.
                // For SP2010 or older with a type other than FAST, STSADM or None, ib stays empty.
                if (jw.GetObjectVersion().GetServerFamily() <= SPVersionFamily.SP2010)
                {
                    rule.WebUrl = jw.GetObjectUrl();
                    if (serviceType == SearchServiceType.FAST)
                    {
                        this.ib.Append(DestinationTrees.UFHjgZ.__n03907e2e682faa1a98fe681b(
                            rule, this.js,
                            this.scopeDisplayGroups, ref this.searchErrorMessage, hw.SearchRuleSettings.PropertyCollection));
                    }
                    else if (serviceType == SearchServiceType.STSADM)
                    {
                        // SearchWithFreeText assigns a fresh StringBuilder to ib, replacing the
                        // one created above.
                        SearchWithFreeText(rule);
                    }
                    else if (serviceType == SearchServiceType.None)
                    {
                        this.ib.Append(DestinationTrees.UFHjgZ.JGBmp(
                            rule, this.js,
                            this.scopeDisplayGroups, ref this.searchErrorMessage, ref this.jx, hw.SearchRuleSettings.PropertyCollection));
                    }
                }
                else
                {
                    rule.WebUrl = webUrl;
                    this.ib.Append(DestinationTrees.UFHjgZ.__n618e39e3415f0a516f85d333(
                        rule, this.js,
                        this.scopeDisplayGroups, ref this.searchErrorMessage, ref this.jx, hw.SearchRuleSettings.PropertyCollection));
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                    bg.ama(),
                    bg.ans(), ex.Message);
            }
        }

        /// <summary>
        /// Text is appended only when KeywordSearch is set, in the order AllKeywords, AnyKeyword,
        /// ExactPhrase, NoneOfTheseWords. Each non-empty value is followed by bg.Ұ(). Otherwise ib
        /// is left empty.
        /// </summary>
        private void SearchWithFreeText(SearchRules rule)
        {
            ib = new StringBuilder();
            try
            {
                if (rule.KeywordSearch)
                {
                    if (!string.IsNullOrEmpty(rule.AllKeywords))
                    {
                        ib.Append(rule.AllKeywords + bg.Ұ());
                    }
                    if (!string.IsNullOrEmpty(rule.AnyKeyword))
                    {
                        ib.Append(rule.AnyKeyword + bg.Ұ());
                    }
                    if (!string.IsNullOrEmpty(rule.ExactPhrase))
                    {
                        ib.Append(rule.ExactPhrase + bg.Ұ());
                    }
                    if (!string.IsNullOrEmpty(rule.NoneOfTheseWords))
                    {
                        ib.Append(rule.NoneOfTheseWords + bg.Ұ());
                    }
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                    bg.ama(),
                    bg.anr(), ex.Message);
            }
        }

        /// <summary>
        /// Builds a keyword query in ib in a fixed order: all keywords, exact phrase, any keyword,
        /// excluded words, the text from qs(rule), then the scope. For all keywords, exact phrase
        /// and excluded words, bg.anf() goes between the new part and any earlier content.
        /// </summary>
        private void qp(SearchRules rule, string webUrl)
        {
            ib = new StringBuilder();
            try
            {
                if (!string.IsNullOrEmpty(rule.AllKeywords))
                {
                    if (!string.IsNullOrEmpty(ib.ToString()))
                    {
                        ib.Append(bg.anf());
                    }
                    ib.Append(bg.ang() + TextUtilities.FilterQuoter.Quotes(rule.AllKeywords) + bg.Ќ());
                }
                if (!string.IsNullOrEmpty(rule.ExactPhrase))
                {
                    if (!string.IsNullOrEmpty(ib.ToString()))
                    {
                        ib.Append(bg.anf());
                    }
                    ib.Append(bg.anh() + TextUtilities.FilterQuoter.Quotes(TextUtilities.FilterQuoter.sfiqp(rule.ExactPhrase)) + bg.Ќ());
                }
                if (!string.IsNullOrWhiteSpace(rule.AnyKeyword))
                {
                    string anyKeyword = rule.AnyKeyword;
                    // The any-keyword part begins with bg.ani() when earlier parts exist and with
                    // bg.Ұ() when it comes first.
                    string orStatement = ib.Length > 0 ? bg.ani() : bg.Ұ();
                    if (anyKeyword.Contains(bg.Ұ()))
                    {
                        // Several words are wrapped between bg.ank() and bg.Ќ(), each written with
                        // bg.anj(), and all but the first preceded by bg.anl(). Three words give
                        // three entries with two bg.anl() separators. A value that splits into no
                        // words adds nothing.
                        string[] words = anyKeyword.Split(new char[] { ' ' }, System.StringSplitOptions.RemoveEmptyEntries);
                        int iWordsLength = words.Length;
                        if (iWordsLength == 1)
                        {
                            ib.AppendFormat(bg.anj(), orStatement, words[0]);
                        }
                        else if (iWordsLength > 1)
                        {
                            ib.AppendFormat(bg.ank(), orStatement);
                            for (int i = 0; i <= iWordsLength - 1; i++)
                            {
                                ib.AppendFormat(bg.anj(), (i > 0 ? bg.anl() : string.Empty), words[i]);
                            }
                            ib.Append(bg.Ќ());
                        }
                    }
                    else
                    {
                        ib.AppendFormat(bg.anj(), orStatement, anyKeyword);
                    }
                }
                if (!string.IsNullOrEmpty(rule.NoneOfTheseWords))
                {
                    if (!string.IsNullOrEmpty(ib.ToString()))
                    {
                        ib.Append(bg.anf());
                    }
                    ib.Append(bg.anm() + TextUtilities.FilterQuoter.Quotes(rule.NoneOfTheseWords) + bg.Ќ());
                }
                if (rule.Rules.Count > 0)
                {
                    string ruleString = qs(rule);

                    // The separator is skipped when jv is already set. jv here is whatever an
                    // earlier IsActiveScope call left, because this call's scope check runs below.
                    if (!string.IsNullOrEmpty(ib.ToString())
                        && string.IsNullOrEmpty(this.jv))
                    {
                        ib.Append(bg.anf());
                    }

                    ib.Append(ruleString != null ? ruleString : "");
                }
                // rule.Scope only decides whether the check runs; IsActiveScope matches
                // hw.SearchRuleSettings.Scope. On a match it stores the group's name in jt, which
                // the appended clause quotes.
                if (!string.IsNullOrEmpty(rule.Scope) && IsActiveScope())
                {
                    ib.Append(bg.ann()
                        + TextUtilities.FilterQuoter.sfiqp(bg.ano()) + bg.anp() + TextUtilities.FilterQuoter.Quotes(this.jt) + bg.Ќ());
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                    bg.aen(), bg.anq(), ex.Message);
            }
        }

        /// <summary>
        /// Validate that the scope is an active scope.
        /// </summary>
        /// <returns>Does the scope exist?</returns>
        private bool IsActiveScope()
        {
            bool retval = false;
            try
            {
                // Every group's display name is compared with the configured scope, ignoring case.
                // The loop does not stop at a match, so the last match sets jt. If none matches,
                // jv gets a message naming the scope. A null scopeDisplayGroups throws into the
                // catch, and the result is false.
                foreach (__nb4d7df16034c50d179745818.__n60c1ef974dd1354a77bbc029 scopeDisplayGroup in this.scopeDisplayGroups)
                {
                    if (string.Compare(scopeDisplayGroup.GetDisplayName(), hw.SearchRuleSettings.Scope, StringComparison.InvariantCultureIgnoreCase) == 0)
                    {
                        jt = scopeDisplayGroup.GetDisplayName();
                        retval = true;
                    }
                }
                if (!retval)
                {
                    this.jv = bg.anb() + hw.SearchRuleSettings.Scope
                        + bg.anc();
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                    bg.aen(), bg.ane(), ex.Message);
            }
            return retval;
        }
        /// <summary>
        /// Generates core search results query
        /// </summary>
        public string qr(SearchRules rule)
        {
            // A rule with subRules is appended with bg.Ұ() only if a js entry has the same display
            // name, ignoring case, and qv returns true for the two type names. A rejected type or
            // a missing name only sets searchErrorMessage, so a later error overwrites an earlier
            // one. Rules without subRules or a wrapping prefix are appended as they are.
            System.Text.StringBuilder filter_ = new System.Text.StringBuilder();
            bool matchFound = false;
            try
            {
                foreach (Rules filterRule in rule.Rules)
                {
                    if (filterRule.subRules != null)
                    {
                        matchFound = false;
                        foreach (__nb4d7df16034c50d179745818.lG8WY metaData in this.js)
                        {
                            if (string.Compare(filterRule.subRules.DisplayName, metaData.__n313a0c4f1a3f0045bf215c1c(), StringComparison.InvariantCultureIgnoreCase) == 0)
                            {
                                matchFound = true;
                                if (qv(filterRule.subRules.type, metaData.GetFieldTypeName()))
                                {
                                    filter_.Append(filterRule.InternalRule + bg.Ұ());
                                }
                                else
                                {
                                    this.searchErrorMessage = bg.amq();
                                }
                                break;
                            }
                        }
                        if (!matchFound)
                        {
                            this.searchErrorMessage = bg.amu() + filterRule.subRules.DisplayName + bg.ams();
                        }

                    }
                    else if (filterRule.InternalRule.StartsWith(bg.amv()))
                    {
                        // A rule starting with bg.amv() or bg.amx() wraps everything built so far.
                        // The rule text after its first five or four characters and the current
                        // filter are formatted into bg.amw() or bg.amy(), and the result replaces
                        // the builder's content. Later rules append to the wrapped text.
                        string filterBroadIfEmpty = string.Format(bg.amw(), filterRule.InternalRule.Substring(5), filter_.ToString());
                        filter_.Clear();
                        filter_.Append(filterBroadIfEmpty);
                    }
                    else if (filterRule.InternalRule.StartsWith(bg.amx()))
                    {
                        string filterExcludeIfEmpty = string.Format(bg.amy(), filterRule.InternalRule.Substring(4), filter_.ToString());
                        filter_.Clear();
                        filter_.Append(filterExcludeIfEmpty);
                    }
                    else
                        filter_.Append(filterRule.InternalRule);
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                    bg.amz(), bg.ana(), ex.Message);
            }
            // On an exception, the filter built before the failure is returned.
            return filter_.ToString();
        }
    }
}
