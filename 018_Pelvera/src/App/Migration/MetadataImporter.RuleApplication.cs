/*
 * Builds CAML queries from migration rules, resolves or creates mapped folder paths, checks
 * whether an item already exists at the target, and uploads document content. ExpandSubRules
 * splits multi-valued sub-rules into single-value rules. ApplyMigrationRules then either sets a
 * fixed fallback query or drives ApplyRuleSet and ApplyRule, which pass a condition and a clause
 * between calls by ref and rewrite the camlQuery field after each step. ProcessExistingItem runs
 * FindItem with camlQuery as it stands after ApplyReferenceValues and stores any file it finds in
 * targetFile. UploadDocumentStream calls ProcessExistingItem, then CreateTargetFile, then
 * ProcessStream, so that order matters.
 */
namespace App.Migration
{
    using AuthModels;
    using ItemModels;
    using Logging;
    using SheetReading;
    using System;
    using System.Collections.Generic;
    using System.Collections.Specialized;
    using System.IO;
    using System.Web;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.XPlica.Exporting.Model;
    using Pelvera.XPlica.Exporting.ProcessManagement;

    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        /// <summary>
        /// Picks the write path by exact runtime type, since typeof(...).Equals(GetType()) does not
        /// match subclasses. A DocumentFile gets LegacyValuePrefix when its server version, cast to
        /// int, is below 2. An ExportItem gets the prefix only when the version is below 2 and its
        /// site mode is 1. A FileItem gets the value unchanged. Any other type is ignored without
        /// error.
        /// </summary>
        internal void SetFieldValue(PermissionTarget target, string fieldName, string fieldValue)
        {
            if (typeof(DocumentFile).Equals(target.GetType()))
            {
                DocumentFile document = null;
                document = target as DocumentFile;
                // Example: a server version that casts to 1 fails the test, so the value is
                // written as LegacyValuePrefix() + fieldValue; 2 or more writes fieldValue as
                // given.
                if ((int)document.GetContext().GetServer().GetVersion() >= 2)
                {
                    document.SetValue(fieldName, fieldValue);
                }
                else
                {
                    document.SetValue(fieldName, Strings.LegacyValuePrefix() + fieldValue);
                }
                document = null;
                return;
            }
            if (typeof(ExportItem).Equals(target.GetType()))
            {
                ExportItem exportItem = null;
                exportItem = target as ExportItem;
                // Both conditions must hold: a version-1 server whose site mode is not 1 still
                // receives the raw value.
                if (((int)exportItem.GetSite().GetContext().GetServer().GetVersion() < 2) && (exportItem.GetSite().GetMode() == 1))
                {
                    fieldValue = Strings.LegacyValuePrefix() + fieldValue;
                }
                exportItem.SetValue(fieldName, fieldValue);
                exportItem = null;
                return;
            }
            if (typeof(FileItem).Equals(target.GetType()))
            {
                FileItem fileItem = null;
                fileItem = target as FileItem;
                fileItem.SetValue(fieldName, fieldValue);
                fileItem = null;
            }
        }

        /// <summary>
        /// Splits path on PathSeparator, dropping empty segments, and rejects it if any segment
        /// holds a forbidden character. It then walks ever longer prefixes to find the deepest one
        /// the column already maps, and calls CreatePath for the rest under that item. Returns null
        /// when column is null, has no mappings, or every prefix already exists, since
        /// remainingPath then stays empty. Lookup or creation errors end in an
        /// ApplicationException.
        /// </summary>
        internal static ColumnDefinition.Mappings.ResolvedItem ResolveItemByPath(ColumnDefinition column, string path)
        {
            ColumnDefinition.Mappings.ResolvedItem resolved = null;
            string error = string.Empty;
            if ((column != null) && column.HasMappings())
            {
                string[] segments = path.Split(new string[] { Strings.PathSeparator() }, StringSplitOptions.RemoveEmptyEntries);
                string remainingPath = string.Empty;
                string currentPath = string.Empty;
                // Starts as the empty Guid string, so when the first segment is unmapped
                // CreatePath receives that value as the parent.
                string parentId = Guid.Empty.ToString();
                bool canResolve = true;
                bool hasInvalidCharacters = false;
                try
                {
                    for (int index = 0; index < segments.Length; index++)
                    {
                        string segment = segments[index];
                        // Rejects a double quote, semicolon, angle brackets or a pipe in any
                        // segment; the throw further down sits outside every try, so the caller
                        // receives InvalidPathException.
                        if (segment.IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1)
                        {
                            hasInvalidCharacters = true;
                            canResolve = false;
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // A failure here only blocks resolution; error stays empty, so the method
                    // returns null instead of throwing.
                    canResolve = false;
                    ExportLogger.GetInstance().WriteToLog(Strings.ResolveLogSource(), Strings.ResolveLogFormat(), new object[] { Strings.PathValidationStep(), ex.Message });
                }
                if (hasInvalidCharacters)
                {
                    throw new InvalidPathException(path);
                }
                // Example with segments A, B, C where only A is mapped: the first pass finds
                // separator+A and takes its ItemId as parentId. The second pass misses
                // separator+A+separator+B, so remainingPath becomes B and C joined by the
                // separator, and the loop stops.
                for (int index = 0; index < segments.Length; index++)
                {
                    try
                    {
                        if (!canResolve)
                        {
                            break;
                        }
                        currentPath = Strings.PathSeparator() + string.Join(Strings.PathSeparator(), segments, 0, index + 1);
                        ColumnDefinition.Mappings.ResolvedItem existing = column.FindByPath(currentPath);
                        if (existing == null)
                        {
                            remainingPath = string.Join(Strings.PathSeparator(), segments, index, segments.Length - index);
                            break;
                        }
                        parentId = existing.ItemId;
                    }
                    catch (Exception ex)
                    {
                        // Sets error so the method throws at the end; canResolve false makes later
                        // passes break at once and skips CreatePath.
                        canResolve = false;
                        error = Strings.FolderLookupError();
                        ExportLogger.GetInstance().WriteToLog(Strings.ResolveLogSource(), Strings.ResolveLogFormat(), new object[] { Strings.FolderLookupStep(), ex.Message });
                    }
                }
                try
                {
                    // Runs only if some prefix was missing; a fully mapped path leaves resolved
                    // null.
                    if (canResolve && !string.IsNullOrEmpty(remainingPath))
                    {
                        resolved = column.CreatePath(parentId, remainingPath);
                    }
                }
                catch (Exception ex)
                {
                    // The CreatePath message becomes the text of the ApplicationException thrown
                    // below.
                    error = ex.Message;
                    ExportLogger.GetInstance().WriteToLog(Strings.ResolveLogSource(), Strings.ResolveLogFormat(), ex.Message);
                }
            }
            // Whitespace-only text counts as no error here, so nothing is thrown for it.
            if (!string.IsNullOrWhiteSpace(error))
            {
                throw (new ApplicationException(error));
            }
            return resolved;
        }

        /// <summary>
        /// Decides whether the upload may go on and may set targetFile to a file already at the
        /// destination. When site mode is 1 nothing is checked and it returns true. In Update mode
        /// with reference columns, it reads each column's value from the document and looks the
        /// item up with camlQuery. It returns false only when a reference column or value is
        /// missing, a required reference template is absent, or an exception is thrown.
        /// </summary>
        private bool ProcessExistingItem(ExportItem exportItem, DocumentFile document)
        {
            this.isExistingItem = false;
            RemoteObjectType objectType = 0;
            object foundObject = null;
            bool succeeded = true;
            // Maps each reference column to its HTML-encoded value; Dictionary.Add throws on a
            // repeated column, which the outer catch turns into false.
            Dictionary<ColumnDefinition, string> referenceEntries = new Dictionary<ColumnDefinition, string>();
            try
            {
                if (SiteSettings.GetMode() != 1)
                {
                    this.metadataApplied = false;
                    // Metadata is prepared before the Skip check, so it runs even when the item is
                    // skipped.
                    this.PrepareMetadata(document.GetMetadata());
                    if (ExportConfig.ItemOptions.ItemAction == ItemActionOptions.Skip)
                    {
                        return true;
                    }
                    if (ExportConfig.ItemOptions.ItemAction == ItemActionOptions.Update)
                    {
                        if (!string.IsNullOrEmpty(this.referenceColumns))
                        {
                            this.referenceValues = new NameValueCollection();
                            // Example: "Title, Code" splits on commas into "Title" and " Code",
                            // and each is trimmed before lookup; the error message uses the name
                            // as split.
                            string[] columnNames = this.referenceColumns.Split(new char[] { ',' });
                            foreach (string columnName in columnNames)
                            {
                                this.FindReferenceColumn(columnName.Trim());
                                this.ReadReferenceValue(document, columnName.Trim());
                                // The two checks read the fields set after the two calls above;
                                // each reports code -700, updates progress, writes the report and
                                // stops the loop.
                                if (this.referenceField == null)
                                {
                                    this.errorCode = -700;
                                    this.errorDetail = string.Empty;
                                    this.errorMessage = Strings.ReferenceColumnPrefix() + columnName + Strings.ColumnNotFoundSuffix();
                                    this.ReportError();
                                    this.UpdateProgress();
                                    this.WriteReport();
                                    succeeded = false;
                                    break;
                                }
                                if (this.referenceColumn == null)
                                {
                                    this.errorCode = -700;
                                    this.errorDetail = string.Empty;
                                    this.errorMessage = Strings.ReferenceColumnPrefix() + columnName + Strings.ColumnValueMissingSuffix();
                                    this.ReportError();
                                    this.UpdateProgress();
                                    this.WriteReport();
                                    succeeded = false;
                                    break;
                                }
                                // Every column adds an entry to referenceValues, but only
                                // non-empty values reach referenceEntries.
                                this.referenceValues.Set(this.referenceField.InternalName(), this.referenceValue);
                                if ((this.referenceValue != string.Empty) && (this.referenceValue != null))
                                {
                                    referenceEntries.Add(this.referenceColumn, HttpUtility.HtmlEncode(this.referenceValue));
                                }
                                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogSource(), Strings.ReferenceValueLogFormat(), new object[] { Strings.ReferenceValueLogLabel(), this.referenceColumn.DisplayName(), this.referenceValue });
                                // Cleared so the next column's null checks do not see values left
                                // over from this one.
                                this.referenceField = null;
                                this.referenceColumn = null;
                            }
                            // Runs even after a failed column, with only the entries gathered
                            // before the break.
                            this.ApplyReferenceValues(referenceEntries);
                            if (succeeded)
                            {
                                // targetFile is replaced only when the result is a
                                // FileObject_WebOperation; otherwise it keeps whatever value it
                                // already had.
                                foundObject = exportItem.FindItem(this.camlQuery, ref objectType, SPViewScope.DefaultValue);
                                if (objectType == RemoteObjectType.FileObject_WebOperation)
                                {
                                    this.targetFile = foundObject as FileItem;
                                }
                                if ((this.targetFile != null) && this.targetFile.Exists())
                                {
                                    // Overwrite and CreateNewVersion return true at once; other
                                    // options fall through and also return true unless an earlier
                                    // step failed.
                                    switch (ExportConfig.ItemOptions.Option)
                                    {
                                        case ItemOptions.ExistingItemSettingsOptions.Overwrite:
                                            return true;
                                        case ItemOptions.ExistingItemSettingsOptions.CreateNewVersion:
                                            return true;
                                    }
                                }
                            }
                        }
                        else if (this.requireReferenceTemplate)
                        {
                            succeeded = false;
                            this.errorCode = -700;
                            this.errorMessage = Strings.ReferenceTemplatePrefix() + ExportConfig.ItemOptions.ReferenceTemplateName + Strings.ClosingMark();
                            this.errorDetail = this.templateDetail;
                            this.ReportError();
                            this.UpdateProgress();
                            this.WriteReport();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception is logged and yields false, which stops UploadDocumentStream from
                // calling CreateTargetFile.
                succeeded = false;
                ExportLogger.GetInstance().WriteToLog(Strings.RuleLogSource(), Strings.ExistingItemError(), ex.Message);
            }
            return succeeded;
        }

        /// <summary>
        /// Accepts a DocumentFile, or a SourceListItem whose document is used, matched by exact
        /// type. After the existing-item check it may create the target, then buffers the content
        /// and hands it to ProcessStream. Any failure is logged and sets errorCode to -801 instead
        /// of propagating.
        /// </summary>
        private void UploadDocumentStream(ExportItem exportItem, object source, string targetName, double version, Stream content, double size)
        {
            DocumentFile document = null;
            SourceListItem listItem = null;
            try
            {
                if (typeof(DocumentFile).Equals(source.GetType()))
                {
                    document = source as DocumentFile;
                }
                else if (typeof(SourceListItem).Equals(source.GetType()))
                {
                    listItem = source as SourceListItem;
                    document = listItem.GetDocument();
                }
                if (this.ProcessExistingItem(exportItem, document))
                {
                    // Called only when ProcessExistingItem returns true; it receives targetFile by
                    // ref and may replace it.
                    this.CreateTargetFile(null, exportItem, false, ref this.targetFile, targetName);
                }
                if ((this.targetFile != null) && (content != null))
                {
                    // CopyTo reads from content's current position and leaves the buffer at its
                    // end, so the rewind is needed for ProcessStream to see the data.
                    MemoryStream buffer = new MemoryStream();
                    content.CopyTo(buffer);
                    if (buffer != null)
                    {
                        buffer.Position = 0;
                    }
                    this.targetFile.PrepareUpload();
                    this.ProcessStream(buffer, this.targetFile, targetName);
                }
            }
            catch (Exception ex)
            {
                this.errorCode = -801;
                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogSource(), Strings.UploadStreamError(), ex.Message);
            }
        }

        /// <summary>
        /// Opens the source stream and rewinds it, which needs a seekable stream. It adds the
        /// converted size to totalSize, then builds a DocumentFile at the target URL and passes it
        /// to the other UploadFile overload with version 1.
        /// </summary>
        private void UploadFile(string sourcePath, FileItem sourceFile, ExportItem exportItem)
        {
            try
            {
                string fileName = string.Empty;
                Stream content = sourceFile.OpenStream(sourcePath);
                content.Position = 0;
                itemSize = this.ConvertSize(content.Length);
                this.itemSizeText = itemSize.ToString();
                this.totalSize += itemSize;
                // Keeps the text after the last UrlSeparator; with no separator LastIndexOf
                // returns -1, so Substring(0) keeps the whole path.
                fileName = sourcePath.Substring(sourcePath.LastIndexOf(Strings.UrlSeparator()) + 1);
                // The target URL is the export item's URL, UrlSeparator, then the file name.
                DocumentFile document = SiteSettings.CreateDocument(fileName, exportItem.GetUrl() + Strings.UrlSeparator() + fileName);
                this.UploadFile(document, sourceFile.GetServerRelativeUrl(), 1d, content);
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogSource(), Strings.UploadFileError(), ex.Message);
            }
        }

        /// <summary>
        /// Wraps the file, its context, site and id string in an ExportRequest and submits it as
        /// ExportMetadata; a submit failure is only logged.
        /// </summary>
        private void QueueExportRequest(FileItem file, ExportItem exportItem)
        {
            try
            {
                ExportRequest request = new ExportRequest(this, file.GetContext(), file, exportItem, file.GetSite(), file.GetId().ToString());
                ClientContextFactory.Submit(RequestType.ExportMetadata, request, false, string.Empty);
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogSource(), Strings.QueueRequestError(), ex.Message);
            }
        }

        /// <summary>
        /// Returns a new list in the same order. A rule whose sub-rule has one of eight listed
        /// types and whose Value contains ValueDelimiter becomes one rule per non-empty value.
        /// Other rules are copied as they are. If an exception occurs, the rules added so far are
        /// returned and the rest are dropped.
        /// </summary>
        private List<MigrationRules> ExpandSubRules(List<MigrationRules> rules)
        {
            List<MigrationRules> expanded = new List<MigrationRules>();
            try
            {
                foreach (MigrationRules rule in rules)
                {
                    if (rule.SubRules != null)
                    {
                        string subRuleType = rule.SubRules.Type;
                        if ((subRuleType != null) && (subRuleType == Strings.SubRuleType1() || subRuleType == Strings.SubRuleType2() || subRuleType == Strings.SubRuleType3() || subRuleType == Strings.SubRuleType4() || subRuleType == Strings.SubRuleType5() || subRuleType == Strings.SubRuleType6() || subRuleType == Strings.SubRuleType7() || subRuleType == Strings.SubRuleType8()))
                        {
                            if (rule.SubRules.Value.Contains(Strings.ValueDelimiter()))
                            {
                                // Example: Value "a;b;" gives "a", "b" and an empty string; the
                                // empty one is skipped, so two rules result with count 1 and 2.
                                string[] values = rule.SubRules.Value.Split(new char[] { ';' });
                                int count = 0;
                                // If RuleFieldStart is absent IndexOf returns -1 and Substring
                                // throws, which ends the expansion through the catch.
                                int prefixEnd = rule.DisplayRule.IndexOf(Strings.RuleFieldStart());
                                string prefix = rule.DisplayRule.Substring(0, prefixEnd);
                                // fieldPart runs from the start of DisplayRule up to and including
                                // the first ClosingMark, with the prefix replaced by its encoded
                                // form.
                                string fieldPart = rule.DisplayRule.Substring(0, rule.DisplayRule.IndexOf(Strings.ClosingMark()) + 1);
                                if (!string.IsNullOrEmpty(prefix))
                                {
                                    fieldPart = fieldPart.Replace(prefix, CamlUtil.EncodeName(prefix));
                                }
                                foreach (string value in values)
                                {
                                    if (!string.IsNullOrEmpty(value))
                                    {
                                        count++;
                                        string displayRule = fieldPart + Strings.RuleOperatorSeparator() + rule.SubRules.Operator + Strings.RuleValueOpen() + value + Strings.RuleValueClose();
                                        // The first value keeps the encoded prefix; each later one
                                        // gets RuleOrPrefix and has the encoded prefix removed.
                                        if (count > 1)
                                        {
                                            if (string.IsNullOrEmpty(prefix))
                                            {
                                                displayRule = Strings.RuleOrPrefix() + displayRule;
                                            }
                                            else
                                            {
                                                displayRule = Strings.RuleOrPrefix() + displayRule.Replace(CamlUtil.EncodeName(prefix), string.Empty);
                                            }
                                        }
                                        MigrationRules splitRule = new MigrationRules(displayRule, string.Empty);
                                        // Each split rule carries a copy of the sub-rule with a
                                        // single value and SubRuleDefaultMode.
                                        splitRule.SubRules = new MetadataSubRules(rule.SubRules.DisplayName, rule.SubRules.InternalName, rule.SubRules.Operator, value, rule.SubRules.Type, Strings.SubRuleDefaultMode());
                                        expanded.Add(splitRule);
                                    }
                                }
                                // Skips the final Add so the multi-valued rule itself is not kept
                                // alongside its parts.
                                continue;
                            }
                        }
                    }
                    expanded.Add(rule);
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogSource(), Strings.ExpandSubRulesError(), ex.Message);
            }
            return expanded;
        }

        /// <summary>
        /// First scans all rules. More than one date rule, or any unsupported token, sets
        /// isMigrationDisabled and a fixed fallback query. Otherwise, when itemRuleField holds a
        /// group separator, rules are assigned to groups and the group clauses are merged. With no
        /// separator the work passes to ApplyRuleSet. In the last two paths any date rule disables
        /// migration and returns true without building a query.
        /// </summary>
        private bool ApplyMigrationRules(List<MigrationRules> rules, ListSchema schema, bool useRecursiveQuery, bool includeTimeValue)
        {
            CamlFieldCondition condition = null;
            CamlClause clause = null;
            int groupIndex = 0;
            int dateRuleCount = 0;
            bool isSupported = true;
            char[] trimChars = new char[] { ')', '(', ' ' };
            try
            {
                foreach (MigrationRules rule in rules)
                {
                    if (rule.DisplayRule.Contains(Strings.DateRuleMarker()))
                    {
                        dateRuleCount++;
                    }
                    if ((rule.DisplayRule.Contains(Strings.UnsupportedRuleToken1()) || rule.DisplayRule.Contains(Strings.UnsupportedRuleToken2())) || (rule.DisplayRule.Contains(Strings.UnsupportedRuleToken3()) || rule.DisplayRule.Contains(Strings.UnsupportedRuleToken4())))
                    {
                        isSupported = false;
                    }
                }
                if ((dateRuleCount > 1) || !isSupported)
                {
                    isMigrationDisabled = true;
                    if (useRecursiveQuery)
                    {
                        // The fallback is chosen by useRecursiveQuery alone; the rules play no
                        // part in it.
                        this.camlQuery = Strings.FallbackQueryRecursive();
                    }
                    else
                    {
                        this.camlQuery = Strings.FallbackQuery();
                    }
                }
                else if (itemRuleField.Contains(CamlUtil.FindGroupSeparator(itemRuleField)))
                {
                    string[] groups = itemRuleField.Split(CamlUtil.GroupSeparators(), StringSplitOptions.RemoveEmptyEntries);
                    foreach (MigrationRules rule in rules)
                    {
                        if (rule.DisplayRule.Contains(Strings.DateRuleMarker()))
                        {
                            isMigrationDisabled = true;
                            return true;
                        }
                        // A rule belongs to the current group when the group text contains its
                        // InternalRule with trailing parentheses and spaces trimmed; groupIndex
                        // past the last group throws, which the catch turns into false.
                        if (groups[groupIndex].Contains(rule.InternalRule.TrimEnd(trimChars)))
                        {
                            this.ApplyRule(rule, ref condition, ref clause, schema, includeTimeValue);
                        }
                        else
                        {
                            // Moving to a new group replaces ruleClauses with just the finished
                            // clause, so only the latest finished group is kept.
                            groupIndex++;
                            this.ruleClauses = new List<CamlClause>();
                            this.ruleClauses.Add(clause);
                            condition = null;
                            clause = null;
                            this.ApplyRule(rule, ref condition, ref clause, schema, includeTimeValue);
                        }
                    }
                    // Example: groups "(A and B)" and "(C)" with rules A, B, C. A and B build
                    // clause X, then C switches group, leaving ruleClauses [X] and building only
                    // condition C. Clause stays null, so the single-entry branch below groups X
                    // with C.
                    if (clause != null)
                    {
                        this.ruleClauses.Add(clause);
                    }
                    if (this.ruleClauses.Count > 1)
                    {
                        clause = null;
                        // Only the first two entries are combined; with more groups the earlier
                        // ones were already replaced at each switch.
                        clause = CamlClause.Combine(this.ruleClauses[0], this.ruleClauses[1]);
                        this.camlQuery = Strings.QueryOpen() + clause.ToCaml() + Strings.QueryClose();
                    }
                    else
                    {
                        clause = CamlOrGroup.Create(new CamlClause[] { this.ruleClauses[0], condition });
                        this.camlQuery = Strings.QueryOpen() + clause.ToCaml() + Strings.QueryClose();
                        clause = null;
                        condition = null;
                    }
                }
                else
                {
                    foreach (MigrationRules rule in rules)
                    {
                        if (rule.DisplayRule.Contains(Strings.DateRuleMarker()))
                        {
                            isMigrationDisabled = true;
                            return true;
                        }
                    }
                    return this.ApplyRuleSet(rules, schema, includeTimeValue);
                }
            }
            catch (Exception ex)
            {
                // The query may be left half built when false is returned.
                ExportLogger.GetInstance().WriteToLog(Strings.RuleLogSource(), Strings.ApplyRulesError(), ex.Message);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Resets ruleClauses and applies each rule in order, passing condition and clause through
        /// by ref, so camlQuery ends up holding the state after the last rule. ApplyRule's own
        /// false result is not checked, so only exceptions thrown here make this return false.
        /// </summary>
        private bool ApplyRuleSet(List<MigrationRules> rules, ListSchema schema, bool includeTimeValue)
        {
            CamlFieldCondition condition = null;
            CamlClause clause = null;
            try
            {
                this.ruleClauses = new List<CamlClause>();
                foreach (MigrationRules rule in rules)
                {
                    this.ApplyRule(rule, ref condition, ref clause, schema, includeTimeValue);
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.RuleLogSource(), Strings.ApplyRuleSetError(), ex.Message);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Parses InternalRule into join operator, field, type, value and compare operator; if
        /// either rule text is empty all of them stay empty. Then it advances a small state
        /// machine: an open clause gets the new condition appended, a lone condition becomes a
        /// clause, and otherwise a date range or a plain condition starts fresh. Each branch
        /// rewrites camlQuery with QueryOpen and QueryClose around it.
        /// </summary>
        private bool ApplyRule(MigrationRules rule, ref CamlFieldCondition condition, ref CamlClause clause, ListSchema schema, bool includeTimeValue)
        {
            try
            {
                string joinOperator = string.Empty;
                string fieldName = string.Empty;
                string fieldValue = string.Empty;
                string fieldType = string.Empty;
                string compareOperator = string.Empty;
                if ((!string.IsNullOrEmpty(rule.DisplayRule) && !string.IsNullOrEmpty(rule.InternalRule)))
                {
                    CamlUtil.ParseRule(rule.InternalRule, ref joinOperator, ref fieldName, ref fieldType, ref fieldValue, ref compareOperator, schema);
                }
                if (clause != null)
                {
                    clause = this.AppendCondition(clause, joinOperator, compareOperator, fieldName, fieldType, fieldValue, includeTimeValue);
                    this.camlQuery = Strings.QueryOpen() + clause.ToCaml() + Strings.QueryClose();
                    // An empty join operator ends the chain, so the next rule starts a new
                    // condition while camlQuery keeps the finished clause.
                    if (string.IsNullOrEmpty(joinOperator))
                    {
                        clause = null;
                        condition = null;
                    }
                }
                else if ((clause == null) && (condition != null))
                {
                    clause = this.AppendCondition(condition, joinOperator, compareOperator, fieldName, fieldType, fieldValue, includeTimeValue);
                    this.camlQuery = Strings.QueryOpen() + clause.ToCaml() + Strings.QueryClose();
                }
                else if (rule.DisplayRule.Contains(Strings.DateRuleMarker()))
                {
                    // For date rules the parsed value holds the range name, so it is moved into
                    // compareOperator for the checks below.
                    compareOperator = fieldValue;
                    DateTime rangeStart, rangeEnd;
                    if (string.Equals(compareOperator, Strings.TodayRange(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        this.ComputeDateRange(DateRangeEnum.ChangedOnToday, out rangeStart, out rangeEnd);
                        // Today keeps the parsed field type, while Yesterday forces
                        // DateTimeFieldType; both match only rangeEnd and do not build a range
                        // clause.
                        condition = CamlFieldCondition.Matching(fieldName, fieldType, rangeEnd.ToString(Strings.CamlDateFormat()), includeTimeValue);
                        this.camlQuery = Strings.QueryOpen() + condition.ToCaml() + Strings.QueryClose();
                    }
                    else if (string.Equals(compareOperator, Strings.YesterdayRange(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        this.ComputeDateRange(DateRangeEnum.ChangedOnYesterday, out rangeStart, out rangeEnd);
                        condition = CamlFieldCondition.Matching(fieldName, Strings.DateTimeFieldType(), rangeEnd.ToString(Strings.CamlDateFormat()), includeTimeValue);
                        this.camlQuery = Strings.QueryOpen() + condition.ToCaml() + Strings.QueryClose();
                    }
                    else if (string.Equals(compareOperator, Strings.UnsupportedDateRange1(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(compareOperator, Strings.UnsupportedDateRange2(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(compareOperator, Strings.UnsupportedDateRange3(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(compareOperator, Strings.UnsupportedDateRange4(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        // These four range names only disable migration; condition, clause and
                        // camlQuery are left as they were.
                        isMigrationDisabled = true;
                    }
                    else
                    {
                        // An unrecognised name makes BuildDateRangeClause return null, so ToCaml
                        // throws and the catch empties camlQuery.
                        clause = this.BuildDateRangeClause(compareOperator, fieldName, includeTimeValue);
                        this.camlQuery = Strings.QueryOpen() + clause.ToCaml() + Strings.QueryClose();
                    }
                }
                else
                {
                    condition = this.CreateCondition(compareOperator, fieldName, fieldType, fieldValue, includeTimeValue);
                    this.camlQuery = Strings.QueryOpen() + condition.ToCaml() + Strings.QueryClose();
                }
            }
            catch (Exception ex)
            {
                // Clearing the query ensures a failed rule never leaves a stale query for FindItem
                // to use.
                this.camlQuery = string.Empty;
                ExportLogger.GetInstance().WriteToLog(Strings.RuleLogSource(), Strings.ApplyRuleError(), ex.Message);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Matches a column against a value using the default join and compare operators and the
        /// column's own name and type. It follows the same state machine as the rule overload but
        /// has no date handling. The reset after appending happens only if DefaultJoinOperator
        /// returns empty.
        /// </summary>
        private bool ApplyRule(ColumnDefinition column, string value, ref CamlFieldCondition condition, ref CamlClause clause, bool includeTimeValue)
        {
            try
            {
                string fieldName = column.InternalName();
                string fieldValue = value;
                string fieldType = column.FieldType();
                string joinOperator = Strings.DefaultJoinOperator();
                string compareOperator = Strings.DefaultCompareOperator();
                if (clause != null)
                {
                    clause = this.AppendCondition(clause, joinOperator, compareOperator, fieldName, fieldType, fieldValue, includeTimeValue);
                    this.camlQuery = Strings.QueryOpen() + clause.ToCaml() + Strings.QueryClose();
                    if (string.IsNullOrEmpty(joinOperator))
                    {
                        clause = null;
                        condition = null;
                    }
                }
                else if ((clause == null) && (condition != null))
                {
                    clause = this.AppendCondition(condition, joinOperator, compareOperator, fieldName, fieldType, fieldValue, includeTimeValue);
                    this.camlQuery = Strings.QueryOpen() + clause.ToCaml() + Strings.QueryClose();
                }
                else
                {
                    condition = this.CreateCondition(compareOperator, fieldName, fieldType, fieldValue, includeTimeValue);
                    this.camlQuery = Strings.QueryOpen() + condition.ToCaml() + Strings.QueryClose();
                }
            }
            catch (Exception ex)
            {
                this.camlQuery = string.Empty;
                ExportLogger.GetInstance().WriteToLog(Strings.RuleLogSource(), Strings.ApplyRuleError(), ex.Message);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Maps six range names, compared case-insensitively, to DateRangeEnum values, and gets the
        /// start and end from ComputeDateRange. It returns a CamlOrGroup of OnOrAfter start and
        /// OnOrBefore end as a DateTimeFieldType, formatted with CamlDateFormat. An unknown name,
        /// or an exception, which is logged with the range, returns null.
        /// </summary>
        private CamlClause BuildDateRangeClause(string range, string fieldName, bool includeTimeValue)
        {
            CamlClause clause = null;
            string fieldType = Strings.DateTimeFieldType();
            try
            {
                DateTime rangeStart, rangeEnd;
                if (string.Equals(range, Strings.ThisWeekRange(), StringComparison.InvariantCultureIgnoreCase))
                {
                    this.ComputeDateRange(DateRangeEnum.WithinThisWeek, out rangeStart, out rangeEnd);
                    clause = CamlOrGroup.Create(new CamlClause[] { CamlFieldCondition.OnOrAfter(fieldName, fieldType, rangeStart.ToString(Strings.CamlDateFormat()), includeTimeValue), CamlFieldCondition.OnOrBefore(fieldName, fieldType, rangeEnd.ToString(Strings.CamlDateFormat()), includeTimeValue) });
                }
                else if (string.Equals(range, Strings.ThisMonthRange(), StringComparison.InvariantCultureIgnoreCase))
                {
                    this.ComputeDateRange(DateRangeEnum.WithinThisMonth, out rangeStart, out rangeEnd);
                    clause = CamlOrGroup.Create(new CamlClause[] { CamlFieldCondition.OnOrAfter(fieldName, fieldType, rangeStart.ToString(Strings.CamlDateFormat()), includeTimeValue), CamlFieldCondition.OnOrBefore(fieldName, fieldType, rangeEnd.ToString(Strings.CamlDateFormat()), includeTimeValue) });
                }
                else if (string.Equals(range, Strings.LastWeekRange(), StringComparison.InvariantCultureIgnoreCase))
                {
                    this.ComputeDateRange(DateRangeEnum.WithinLastWeek, out rangeStart, out rangeEnd);
                    clause = CamlOrGroup.Create(new CamlClause[] { CamlFieldCondition.OnOrAfter(fieldName, fieldType, rangeStart.ToString(Strings.CamlDateFormat()), includeTimeValue), CamlFieldCondition.OnOrBefore(fieldName, fieldType, rangeEnd.ToString(Strings.CamlDateFormat()), includeTimeValue) });
                }
                else if (string.Equals(range, Strings.LastMonthRange(), StringComparison.InvariantCultureIgnoreCase))
                {
                    this.ComputeDateRange(DateRangeEnum.WithinLastMonth, out rangeStart, out rangeEnd);
                    clause = CamlOrGroup.Create(new CamlClause[] { CamlFieldCondition.OnOrAfter(fieldName, fieldType, rangeStart.ToString(Strings.CamlDateFormat()), includeTimeValue), CamlFieldCondition.OnOrBefore(fieldName, fieldType, rangeEnd.ToString(Strings.CamlDateFormat()), includeTimeValue) });
                }
                else if (string.Equals(range, Strings.LastOneWeekRange(), StringComparison.InvariantCultureIgnoreCase))
                {
                    this.ComputeDateRange(DateRangeEnum.LastOneWeek, out rangeStart, out rangeEnd);
                    clause = CamlOrGroup.Create(new CamlClause[] { CamlFieldCondition.OnOrAfter(fieldName, fieldType, rangeStart.ToString(Strings.CamlDateFormat()), includeTimeValue), CamlFieldCondition.OnOrBefore(fieldName, fieldType, rangeEnd.ToString(Strings.CamlDateFormat()), includeTimeValue) });
                }
                else if (string.Equals(range, Strings.LastTwoWeeksRange(), StringComparison.InvariantCultureIgnoreCase))
                {
                    this.ComputeDateRange(DateRangeEnum.LastTwoWeek, out rangeStart, out rangeEnd);
                    clause = CamlOrGroup.Create(new CamlClause[] { CamlFieldCondition.OnOrAfter(fieldName, fieldType, rangeStart.ToString(Strings.CamlDateFormat()), includeTimeValue), CamlFieldCondition.OnOrBefore(fieldName, fieldType, rangeEnd.ToString(Strings.CamlDateFormat()), includeTimeValue) });
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.RuleLogSource(), Strings.DateRangeError(), new object[] { range, ex.Message });
            }
            return clause;
        }
    }
}
