/*
 * Turns text for single- and multi-valued taxonomy fields into term and lookup strings and writes
 * them onto an item. Terms are found in the field's own term collection, in a term cache or in an
 * external term store, and missing path levels are created when the field allows fill-in. The code
 * also builds a condition DataTable and the update and delete rule query strings from the job's
 * rule settings, then adds one typed column per updatable field. These members share instance
 * state: refreshFields, termStore, conditionTable, dateFilters and the rulesSupportQuery,
 * updateRuleQuery and deleteRuleQuery values. PrepareConditionTable applies update rules before
 * delete rules, and AddFieldColumns does nothing until conditionTable exists.
 */
namespace Pelvera.DocKIT.AllList.Updating.Engine
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Text;
    using Pelvera.DocKIT.AllList.Updating.Contracts;
    using Pelvera.DocKIT.AllList.Updating.DocKITListManagement14;
    using Pelvera.DocKIT.AllList.Updating.Fields;
    using Pelvera.DocKIT.AllList.Updating.Items;
    using Pelvera.DocKIT.AllList.Updating.Model;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.Windows.Application.Text;

    public partial class JobUpdateSettings : UpdaterBase, IListUpdater
    {
        /// <summary>
        /// Returns an error message and passes the resolved term string back through termValue. The
        /// message is empty on success, and also when the field type is null or is neither taxonomy
        /// type. Exceptions inside either branch are logged and swallowed, so a failure there can
        /// still return an empty message.
        /// </summary>
        internal string ResolveTaxonomyValue(ItemValueSet item, FieldInfo field, string value, out string termValue)
        {
            // termLimit starts at 100 and is overwritten with the list's term lookup limit; the
            // multi-value branch passes it on to termStore.GetTerms.
            int termLimit = 100;
            string errorMessage = string.Empty;
            string lookupValue = string.Empty;
            termValue = string.Empty;
            string missingTerms = string.Empty;
            string invalidTerms = string.Empty;
            // A field whose type cannot be read returns an empty message, which looks the same as
            // success.
            string fieldType = field.GetFieldType();
            if (fieldType == null)
            {
                return errorMessage;
            }
            if (fieldType == StringTable.TaxonomyFieldType())
            {
                // A null or empty value is skipped entirely: nothing is written to the item and no
                // error is reported.
                if (!string.IsNullOrEmpty(value))
                {
                    string trimmedValue = string.Empty;
                    int lookupId = -1;
                    try
                    {
                        termLimit = field.GetList().GetTermLookupLimit();
                        trimmedValue = value.Trim();
                        value = string.Empty;
                        // Any semicolon after the first character counts as a second value, so the
                        // single-value field gets an error and nothing is written.
                        if (trimmedValue.IndexOf(';') > 0)
                        {
                            errorMessage = string.Concat(StringTable.MultipleValuesNotAllowedPrefix(), field.GetTitle(), StringTable.FieldMessageSuffix());
                        }
                        else if (field != null)
                        {
                            // The field's own term collection is searched first. Only a miss on a
                            // fill-in field leads to GetOrCreateLocalTerm, which may add the term
                            // and its missing parent levels locally.
                            FieldInfo.TaxonomyTerms.TermValue term = field.FindTerm(trimmedValue);
                            if (term == null && field.AllowsFillIn())
                            {
                                try
                                {
                                    term = GetOrCreateLocalTerm(field, trimmedValue);
                                }
                                catch (InvalidTermNameException)
                                {
                                    term = null;
                                    // Names containing a double quote, semicolon, <, > or | get
                                    // their own message, separate from the generic one taken from
                                    // any other exception below.
                                    errorMessage = string.Concat(StringTable.InvalidTermNamePrefix(), trimmedValue, StringTable.InvalidTermNameSuffix());
                                }
                                catch (Exception ex)
                                {
                                    term = null;
                                    errorMessage = ex.Message;
                                }
                            }
                            if (term != null)
                            {
                                // For a term labelled Sales with id G, termValue is Sales, the
                                // path separator, then G. lookupValue puts lookupId, which is
                                // still -1 here, and the lookup separator in front of that.
                                termValue = string.Concat(term.Label, StringTable.PathSeparator(), term.Id);
                                lookupValue = string.Concat(lookupId, StringTable.LookupSeparator(), termValue);
                                if (string.IsNullOrEmpty(lookupValue))
                                {
                                    value = trimmedValue;
                                }
                                else
                                {
                                    value = lookupValue;
                                }
                            }
                            else if (string.IsNullOrEmpty(errorMessage))
                            {
                                missingTerms = trimmedValue;
                                // A term that was neither found nor created reports not found only
                                // when creation did not already set a more specific message.
                                errorMessage = string.Concat(StringTable.TermNotFoundPrefix(), missingTerms, StringTable.TermNotFoundFieldPart(), field.GetTitle(), StringTable.TermNotFoundSuffix());
                            }
                            if (string.IsNullOrEmpty(errorMessage) && !string.IsNullOrEmpty(lookupValue))
                            {
                                try
                                {
                                    // lookupId never changes from -1 in this method, so the field
                                    // is queued in refreshFields whenever it is not already
                                    // listed. The Contains check keeps it to a single entry.
                                    if (lookupId == -1 && !refreshFields.Contains(field))
                                    {
                                        refreshFields.Add(field);
                                    }
                                    // Two item fields are set: the field itself gets the lookup
                                    // string and its companion taxonomy value field gets the
                                    // label-and-id string. A failure here is only logged, so the
                                    // caller sees no error.
                                    SetItemValue(item, field.GetInternalName(), lookupValue);
                                    SetItemValue(item, field.GetTaxonomyValueFieldName(), termValue);
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TaxonomyLogSource(), StringTable.SetTaxonomyValueContext(),
                                        new object[] { StringTable.SetValueFailedMessage(), field.GetTitle(), ex.Message });
                                }
                            }
                        }
                        else
                        {
                            errorMessage = string.Concat(StringTable.FieldNotFoundPrefix(), field.GetTitle(), StringTable.FieldMessageSuffix());
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any exception in this branch is logged, and errorMessage keeps whatever
                        // was set before the throw, possibly nothing.
                        value = trimmedValue;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogSource(), StringTable.ResolveTaxonomyValueContext(), ex.Message);
                    }
                }
            }
            else if (fieldType == StringTable.TaxonomyMultiFieldType())
            {
                if (!string.IsNullOrEmpty(value))
                {
                    string trimmedValue = string.Empty;
                    string termLabel = string.Empty;
                    int lookupId = -1;
                    try
                    {
                        termLimit = field.GetList().GetTermLookupLimit();
                        trimmedValue = value.Trim();
                        value = string.Empty;
                        if (field != null)
                        {
                            // Entries are split on semicolons and empty entries are dropped, so
                            // A;;B yields A and B. A value made only of semicolons yields no
                            // entries, so it writes nothing and reports nothing.
                            string[] values = trimmedValue.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
                            if (values != null)
                            {
                                foreach (string entry in values)
                                {
                                    FieldInfo.TaxonomyTerms.TermValue term = null;
                                    // The enterprise keywords field, matched case-insensitively by
                                    // internal name, is resolved through the list schema's term
                                    // cache and then the external term store, never by local
                                    // creation. Every other field uses its own terms, with
                                    // optional fill-in.
                                    if (string.Equals(field.GetInternalName(), StringTable.EnterpriseKeywordsFieldName(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // A term set id that is not a GUID string makes new Guid
                                        // throw, which ends the whole loop in the outer catch.
                                        term = field.GetListSchema().GetTermCache().FindTerm(field.GetTermStoreId(), entry, new Guid(field.GetTermSetId()));
                                        if (term == null && termStore != null && termStore.IsAvailable)
                                        {
                                            // The store is queried by the last path segment only.
                                            // Without a separator LastIndexOf returns -1, so
                                            // Substring(0) keeps the whole entry.
                                            termLabel = entry.Substring(entry.LastIndexOf(StringTable.PathSeparator()) + 1).Trim();
                                            TermDetails[] terms = termStore.GetTerms(field.GetList().GetSiteUrl(), field.GetTermStoreId(), termLabel, termLimit);
                                            TermDetails match = null;
                                            if (terms != null && terms.Length > 0)
                                            {
                                                // An entry that has a path is compared with each
                                                // candidate's full TermPath after its delimiters are
                                                // turned into path separators; otherwise only the
                                                // label is compared. Both comparisons are trimmed
                                                // and case-insensitive, and the first match wins.
                                                if (entry.Contains(StringTable.PathSeparator()))
                                                {
                                                    foreach (TermDetails candidate in terms)
                                                    {
                                                        if (string.Equals(candidate.TermPath.Replace(StringTable.Delimiter(), StringTable.PathSeparator()).Trim(), entry.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            match = candidate;
                                                            break;
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    foreach (TermDetails candidate in terms)
                                                    {
                                                        if (string.Equals(candidate.TermLabel.Trim(), entry.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            match = candidate;
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                            if (match != null)
                                            {
                                                // The store result is wrapped as a TermValue from
                                                // its label, GUID and path, so the code below treats
                                                // it like a locally found term.
                                                term = new FieldInfo.TaxonomyTerms.TermValue(match.TermLabel, match.TermGUID, match.TermPath);
                                            }
                                        }
                                    }
                                    else
                                    {
                                        term = field.FindTerm(entry);
                                        if (term == null && field.AllowsFillIn())
                                        {
                                            try
                                            {
                                                term = GetOrCreateLocalTerm(field, entry);
                                            }
                                            catch (InvalidTermNameException)
                                            {
                                                term = null;
                                                // Invalid names are collected, each followed by the
                                                // delimiter, and the loop moves on to the next
                                                // entry.
                                                invalidTerms = string.Concat(invalidTerms, entry, StringTable.Delimiter());
                                            }
                                            catch (Exception ex)
                                            {
                                                term = null;
                                                // Any other creation failure sets errorMessage, and
                                                // a later failure overwrites it. While it is set,
                                                // the item write below is blocked and further
                                                // entries are not listed as missing.
                                                errorMessage = ex.Message;
                                            }
                                        }
                                    }
                                    if (term != null)
                                    {
                                        // Each resolved term is appended through the format
                                        // strings. The delimiter or lookup separator goes in front
                                        // only once the string already holds an earlier term, so
                                        // two terms give first, separator, second, with no leading
                                        // separator.
                                        termValue = string.Concat(termValue, string.Format(StringTable.TermValueFormat(),
                                            string.IsNullOrWhiteSpace(termValue) ? "" : StringTable.Delimiter(), term.Label, term.Id));
                                        lookupValue = string.Concat(lookupValue, string.Format(StringTable.LookupValueFormat(),
                                            string.IsNullOrWhiteSpace(lookupValue) ? "" : StringTable.LookupSeparator(), lookupId, term.Label, term.Id));
                                        if (string.IsNullOrEmpty(lookupValue))
                                        {
                                            value = trimmedValue;
                                        }
                                        else
                                        {
                                            value = lookupValue;
                                        }
                                    }
                                    else if (string.IsNullOrEmpty(errorMessage))
                                    {
                                        // Missing entries are collected, delimiter-terminated,
                                        // only while no creation error has been set.
                                        missingTerms = string.Concat(missingTerms, entry, StringTable.Delimiter());
                                    }
                                }
                            }
                            // Terms that resolved are written even when other entries were invalid
                            // or missing, because those messages are built only after this write.
                            if (string.IsNullOrEmpty(errorMessage) && !string.IsNullOrEmpty(lookupValue))
                            {
                                try
                                {
                                    if (lookupId == -1 && !refreshFields.Contains(field))
                                    {
                                        refreshFields.Add(field);
                                    }
                                    SetItemValue(item, field.GetInternalName(), lookupValue);
                                    SetItemValue(item, field.GetTaxonomyValueFieldName(), termValue);
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TaxonomyLogSource(), StringTable.SetTaxonomyValueContext(),
                                        new object[] { StringTable.SetMultiValueFailedMessage(), field.GetTitle(), ex.Message });
                                }
                            }
                            // Invalid names take precedence over missing terms, so only one of the
                            // two lists is reported. Either one replaces a creation error set
                            // earlier in the loop.
                            if (!string.IsNullOrEmpty(invalidTerms))
                            {
                                errorMessage = string.Concat(StringTable.InvalidValuesPrefix(), field.GetTitle(), StringTable.InvalidTermNamesPart(), invalidTerms);
                            }
                            else if (!string.IsNullOrEmpty(missingTerms))
                            {
                                errorMessage = string.Concat(StringTable.InvalidValuesPrefix(), field.GetTitle(), StringTable.TermsNotFoundPart(), missingTerms);
                            }
                        }
                        else
                        {
                            errorMessage = string.Concat(StringTable.FieldNotFoundPrefix(), field.GetTitle(), StringTable.FieldMessageSuffix());
                        }
                    }
                    catch (Exception ex)
                    {
                        // As in the single-value branch, exceptions are only logged and the
                        // message built so far is returned.
                        value = trimmedValue;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogSource(), StringTable.ResolveTaxonomyValueContext(), ex.Message);
                    }
                }
            }
            return errorMessage;
        }

        /// <summary>
        /// Looks a term up in the external term store by its last path segment. When the path has
        /// parents, it picks the candidate whose parent path matches. It returns null when the
        /// store is null or unavailable, when nothing matches, or when the outer block throws.
        /// </summary>
        private TermDetails FindTermByPath(FieldInfo field, string path, int termLimit)
        {
            string trimmedPath = string.Empty;
            bool hasParentPath = false;
            TermDetails result = null;
            string termLabel = string.Empty;
            string parentPath = string.Empty;
            string candidateParentPath = string.Empty;
            try
            {
                if (termStore != null && termStore.IsAvailable)
                {
                    trimmedPath = path.Trim();
                    termLabel = trimmedPath;
                    int separatorIndex;
                    // Only a path that contains a separator gets a parent. For root id R and
                    // segments Dept and Sales, termLabel is Sales and parentPath is R, separator,
                    // Dept.
                    if (trimmedPath.IndexOf(StringTable.PathSeparator()) >= 0)
                    {
                        hasParentPath = true;
                        separatorIndex = trimmedPath.LastIndexOf(StringTable.PathSeparator());
                        if (separatorIndex > -1)
                        {
                            termLabel = trimmedPath.Substring(separatorIndex + 1);
                            parentPath = trimmedPath.Substring(0, separatorIndex).Trim();
                        }
                    }
                    TermDetails[] terms = termStore.GetTerms(field.GetList().GetSiteUrl(), field.GetInternalName(), termLabel, termLimit);
                    if (terms != null && terms.Length > 0)
                    {
                        if (hasParentPath)
                        {
                            string termPath;
                            int index;
                            foreach (TermDetails term in terms)
                            {
                                termPath = string.Empty;
                                candidateParentPath = string.Empty;
                                try
                                {
                                    if (term != null)
                                    {
                                        // Each candidate's TermPath has its delimiters converted
                                        // to separators, and its parent part is everything before
                                        // the last separator.
                                        termPath = term.TermPath.Replace(StringTable.Delimiter(), StringTable.PathSeparator()).Trim();
                                        index = termPath.LastIndexOf(StringTable.PathSeparator());
                                        if (index > -1)
                                        {
                                            // When the wanted parent starts with the root id plus
                                            // a separator, as every path built by
                                            // GetOrCreateTermByPath does, the candidate's parent
                                            // gets the same prefix. A candidate Dept, separator,
                                            // Sales thus becomes R, separator, Dept and matches
                                            // the example above.
                                            if (parentPath.StartsWith(string.Concat(field.GetRootTermId(), StringTable.PathSeparator()), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                candidateParentPath = string.Concat(field.GetRootTermId(), StringTable.PathSeparator(), termPath.Substring(0, index).Trim());
                                            }
                                            else
                                            {
                                                candidateParentPath = termPath.Substring(0, index).Trim();
                                            }
                                        }
                                        else
                                        {
                                            // A candidate without any separator is a single level,
                                            // so its parent is taken to be the root term id. That
                                            // matches a wanted path made of the root id and one
                                            // segment.
                                            candidateParentPath = field.GetRootTermId();
                                        }
                                    }
                                    // The comparison is case-insensitive, and the first matching
                                    // candidate is returned.
                                    if (candidateParentPath.Equals(parentPath, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        result = term;
                                        break;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A failure on one candidate is logged, and the loop goes on
                                    // with the next one.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TaxonomyLogSource(), StringTable.FindTermContext(),
                                        new object[] { StringTable.FindTermFailedMessage(), path, ex.Message });
                                }
                            }
                        }
                        else
                        {
                            // Without a parent path, the first store result is returned, whatever
                            // its place in the hierarchy.
                            result = terms[0];
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                result = null;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TaxonomyLogSource(), StringTable.FindTermContext(),
                    new object[] { path, ex.Message });
            }
            return result;
        }

        /// <summary>
        /// Finds the deepest existing level of a separator-joined path in the external term store,
        /// creates the remaining levels under it, and returns what termStore.CreateTerms gives
        /// back. It returns null when the field is null or disallows fill-in, and also when every
        /// level already exists, since nothing is created then. Bad names throw
        /// InvalidTermNameException; lookup and creation failures throw ApplicationException.
        /// </summary>
        internal TermDetails GetOrCreateTermByPath(FieldInfo field, string path)
        {
            TermDetails result = null;
            string error = string.Empty;
            if (field != null && field.AllowsFillIn())
            {
                string source = path;
                string[] parts;
                string remainingPath, currentPath, parentId;
                bool canContinue, hasInvalidName;
                int termLimit, index;
                string part;
                int level;
                TermDetails term;
                // Empty segments are dropped, so doubled or leading separators do not produce
                // empty levels.
                parts = source.Split(new string[] { StringTable.PathSeparator() }, StringSplitOptions.RemoveEmptyEntries);
                remainingPath = string.Empty;
                currentPath = string.Empty;
                // parentId starts at the field's root term id, so when the very first segment is
                // missing the whole path is created under the root.
                parentId = field.GetRootTermId();
                canContinue = true;
                hasInvalidName = false;
                termLimit = field.GetListSchema().GetTermLookupLimit();
                try
                {
                    for (index = 0; index < parts.Length; index++)
                    {
                        part = parts[index];
                        // Every segment is validated before any lookup, so a single bad segment
                        // stops the call before anything is searched or created.
                        if (part.IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1)
                        {
                            hasInvalidName = true;
                            canContinue = false;
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    canContinue = false;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogSource(), StringTable.CreateTermContext(),
                        new object[] { StringTable.ValidateTermNameFailedMessage(), ex.Message });
                }
                if (hasInvalidName)
                {
                    // This exception is thrown outside the try blocks, so it reaches the caller
                    // unchanged.
                    throw new InvalidTermNameException(path);
                }
                for (level = 0; level < ((Array)parts).LongLength; level++)
                {
                    try
                    {
                        if (!canContinue)
                        {
                            break;
                        }
                        // Each level looks up the root id plus the first level+1 segments. For
                        // segments A, B, C where only A and B exist, the third lookup misses,
                        // remainingPath becomes C and parentId holds B's GUID.
                        currentPath = string.Concat(field.GetRootTermId(), StringTable.PathSeparator(), string.Join(StringTable.PathSeparator(), parts, 0, level + 1));
                        term = FindTermByPath(field, currentPath, termLimit);
                        if (term == null)
                        {
                            remainingPath = string.Join(StringTable.PathSeparator(), parts, level, parts.Length - level);
                            break;
                        }
                        // Moving parentId forward after each hit is what lets CreateTerms attach
                        // the missing tail to the deepest existing term.
                        parentId = term.TermGUID;
                    }
                    catch (Exception ex)
                    {
                        // A lookup failure stops the walk and records a generic message. That
                        // message is thrown at the end, and no creation is attempted.
                        canContinue = false;
                        error = StringTable.TermCreationFailedMessage();
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogSource(), StringTable.CreateTermContext(),
                            new object[] { StringTable.TermLookupFailedMessage(), ex.Message });
                    }
                }
                try
                {
                    // Creation runs only when a missing tail was found. new Guid throws if
                    // parentId is not a GUID string, which ends in the catch below and becomes an
                    // ApplicationException.
                    if (canContinue && !string.IsNullOrEmpty(remainingPath))
                    {
                        result = termStore.CreateTerms(field.GetList().GetSiteUrl(), field.GetInternalName(), new Guid(parentId), remainingPath);
                    }
                }
                catch (Exception ex)
                {
                    error = ex.Message;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogSource(), StringTable.CreateTermContext(), ex.Message);
                }
            }
            // Any recorded error, already logged above, is rethrown as an ApplicationException
            // that carries only the message text.
            if (!string.IsNullOrWhiteSpace(error))
            {
                throw new ApplicationException(error);
            }
            return result;
        }

        /// <summary>
        /// Does the same walk as GetOrCreateTermByPath, but against the field's own term
        /// collection. Lookups use field.FindTerm with a path that begins with the separator and
        /// has no root id, and missing levels go to field.CreateTerms. It is static and touches no
        /// instance state such as termStore. ResolveTaxonomyValue relies on its
        /// InvalidTermNameException to report bad names apart from other failures.
        /// </summary>
        internal static FieldInfo.TaxonomyTerms.TermValue GetOrCreateLocalTerm(FieldInfo field, string path)
        {
            FieldInfo.TaxonomyTerms.TermValue result = null;
            string error = string.Empty;
            if (field != null && field.AllowsFillIn())
            {
                string source = path;
                string[] parts;
                string remainingPath, currentPath, parentId;
                bool canContinue, hasInvalidName;
                int index;
                string part;
                int level;
                FieldInfo.TaxonomyTerms.TermValue term;
                parts = source.Split(new string[] { StringTable.PathSeparator() }, StringSplitOptions.RemoveEmptyEntries);
                remainingPath = string.Empty;
                currentPath = string.Empty;
                Guid emptyId = Guid.Empty;
                // The parent starts as the empty GUID's string, which is what CreateTerms receives
                // when the first segment itself is missing.
                parentId = emptyId.ToString();
                canContinue = true;
                hasInvalidName = false;
                try
                {
                    for (index = 0; index < parts.Length; index++)
                    {
                        part = parts[index];
                        if (part.IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1)
                        {
                            hasInvalidName = true;
                            canContinue = false;
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    canContinue = false;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogSource(), StringTable.CreateLocalTermContext(),
                        new object[] { StringTable.ValidateTermNameFailedMessage(), ex.Message });
                }
                if (hasInvalidName)
                {
                    throw new InvalidTermNameException(path);
                }
                for (level = 0; level < ((Array)parts).LongLength; level++)
                {
                    try
                    {
                        if (!canContinue)
                        {
                            break;
                        }
                        // For segments A and B the lookups are separator plus A, then separator
                        // plus A, separator, B.
                        currentPath = string.Concat(StringTable.PathSeparator(), string.Join(StringTable.PathSeparator(), parts, 0, level + 1));
                        term = field.FindTerm(currentPath);
                        if (term == null)
                        {
                            remainingPath = string.Join(StringTable.PathSeparator(), parts, level, parts.Length - level);
                            break;
                        }
                        // Local terms carry their identifier in Id, not in TermGUID as store terms
                        // do.
                        parentId = term.Id;
                    }
                    catch (Exception ex)
                    {
                        canContinue = false;
                        error = StringTable.TermCreationFailedMessage();
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogSource(), StringTable.CreateLocalTermContext(),
                            new object[] { StringTable.TermLookupFailedMessage(), ex.Message });
                    }
                }
                try
                {
                    if (canContinue && !string.IsNullOrEmpty(remainingPath))
                    {
                        // If every level already exists, remainingPath stays empty, nothing is
                        // created and null is returned.
                        result = field.CreateTerms(parentId, remainingPath);
                    }
                }
                catch (Exception ex)
                {
                    error = ex.Message;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogSource(), StringTable.CreateLocalTermContext(), ex.Message);
                }
            }
            if (!string.IsNullOrWhiteSpace(error))
            {
                throw new ApplicationException(error);
            }
            return result;
        }

        /// <summary>
        /// Stores both apply-condition flags and builds the condition table only when the update or
        /// delete settings ask for import conditions. Otherwise conditionTable keeps whatever it
        /// held before, possibly null.
        /// </summary>
        private void PrepareConditionTable()
        {
            try
            {
                applyUpdateCondition = settings.UpdateRuleSettings.ApplyImportCondition;
                applyDeleteCondition = settings.DeleteRuleSettings.ApplyImportCondition;
                if (applyUpdateCondition || applyDeleteCondition)
                {
                    conditionTable = new DataTable();
                    if (importTable != null)
                    {
                        // Clone copies the import table's columns but none of its rows, and each
                        // copied column name then gets the import suffix.
                        conditionTable = importTable.Clone();
                        foreach (DataColumn column in conditionTable.Columns)
                        {
                            column.ColumnName = string.Concat(column.ColumnName, StringTable.ImportColumnSuffix());
                        }
                    }
                    // Fourteen fixed condition columns follow: four DateTime, one double and nine
                    // string. Their names must stay unique against the renamed import columns;
                    // otherwise Add throws, and the outer catch skips rule loading.
                    conditionTable.Columns.Add(new DataColumn(StringTable.ConditionDateColumn1(), typeof(DateTime)));
                    conditionTable.Columns.Add(new DataColumn(StringTable.ConditionDateColumn3(), typeof(DateTime)));
                    conditionTable.Columns.Add(new DataColumn(StringTable.ConditionDateColumn2(), typeof(DateTime)));
                    conditionTable.Columns.Add(new DataColumn(StringTable.ConditionDateColumn4(), typeof(DateTime)));
                    conditionTable.Columns.Add(new DataColumn(StringTable.ConditionNumberColumn(), typeof(double)));
                    conditionTable.Columns.Add(new DataColumn(StringTable.ConditionTextColumn1(), typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(StringTable.ConditionTextColumn2(), typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(StringTable.ConditionTextColumn3(), typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(StringTable.ConditionTextColumn4(), typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(StringTable.ConditionTextColumn7(), typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(StringTable.ConditionTextColumn5(), typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(StringTable.ConditionTextColumn6(), typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(StringTable.ConditionTextColumn8(), typeof(string)));
                    conditionTable.Columns.Add(new DataColumn(StringTable.ConditionTextColumn9(), typeof(string)));
                    List<UpdateRules> updateRules;
                    List<DeleteRules> deleteRules;
                    try
                    {
                        // Update rules are applied before delete rules because ApplyDeleteRules
                        // starts from the rulesSupportQuery value ApplyUpdateRules left behind. A
                        // null or empty rule list is skipped, leaving its query string untouched.
                        updateRules = settings.UpdateRuleSettings.metadataRules;
                        deleteRules = settings.DeleteRuleSettings.deleteRules;
                        if (updateRules != null && updateRules.Count > 0)
                        {
                            ApplyUpdateRules(updateRules);
                        }
                        if (deleteRules != null && deleteRules.Count > 0)
                        {
                            ApplyDeleteRules(deleteRules);
                        }
                    }
                    catch (Exception ex)
                    {
                        // A rule failure is logged here, so the condition table built above is
                        // kept.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.RulesLogSource(), StringTable.LoadRulesContext(), ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.RulesLogSource(), StringTable.PrepareConditionTableContext(), ex.Message);
            }
        }

        /// <summary>
        /// Joins the rule texts into updateRuleQuery and collects date filters from date-range
        /// sub-rules. It sets rulesSupportQuery to true, then clears it when a rule names an import
        /// column other than the four allowed condition columns, or when the folder content type
        /// option is None.
        /// </summary>
        private void ApplyUpdateRules(List<UpdateRules> rules)
        {
            try
            {
                StringBuilder query = new StringBuilder();
                rulesSupportQuery = true;
                int openIndex, closeIndex;
                string columnName;
                MetadataSubRules subRule;
                foreach (UpdateRules rule in rules)
                {
                    if (!string.IsNullOrEmpty(rule.InternalRule))
                    {
                        // A rule with ready-made text is appended with the separator. Its column
                        // name is taken from between the first open and first close markers: with
                        // the open marker at index 3 and the close marker at 10, Substring(4, 6)
                        // takes the six characters between them. If either marker is missing, the
                        // arguments are invalid and the catch ends the loop.
                        query.Append(string.Concat(rule.InternalRule, StringTable.RuleSeparator()));
                        openIndex = rule.InternalRule.IndexOf(StringTable.ColumnOpenMarker());
                        closeIndex = rule.InternalRule.IndexOf(StringTable.ColumnCloseMarker());
                        columnName = rule.InternalRule.Substring(openIndex + 1, closeIndex - (openIndex + 1)).Trim();
                        // A column with the import marker clears query support unless it is one of
                        // the four condition columns named here.
                        if (columnName.EndsWith(StringTable.ImportColumnMarker(), StringComparison.InvariantCultureIgnoreCase) && columnName != StringTable.ConditionTextColumn1() && columnName != StringTable.ConditionTextColumn7() && columnName != StringTable.ConditionNumberColumn() && columnName != StringTable.ConditionTextColumn2())
                        {
                            rulesSupportQuery = false;
                        }
                    }
                    else if (rule.SubRules.Operator == StringTable.DateRangeOperator())
                    {
                        // A rule without text must have SubRules; a null SubRules throws and ends
                        // the loop in the catch.
                        subRule = rule.SubRules;
                        if (subRule.InternalName == StringTable.ConditionDateColumn1())
                        {
                            // Date-range sub-rules on the first and second condition date columns
                            // add a DateFilter, flagged true for the first and false for the
                            // second. Other columns add no filter but still get rule text.
                            dateFilters.Add(new DateFilter(subRule.Value, true));
                        }
                        else if (subRule.InternalName == StringTable.ConditionDateColumn2())
                        {
                            dateFilters.Add(new DateFilter(subRule.Value, false));
                        }
                        // The generated text is written back into rule.InternalRule, so a later
                        // pass over the same settings treats this rule as one with ready-made
                        // text.
                        rule.InternalRule = string.Concat(subRule.Relation, StringTable.ColumnOpenMarker(), subRule.InternalName, StringTable.RelationOperator(), StringFormat.Quotes((object)subRule.Value));
                        query.Append(string.Concat(rule.InternalRule, StringTable.RuleSeparator()));
                    }
                    // Both values are set on every iteration, so after a failure updateRuleQuery
                    // holds the rules processed before it. A FolderContentTypeOption of None
                    // clears the flag, and the && keeps it false for the rest of the loop.
                    rulesSupportQuery = rulesSupportQuery && !(settings.Metadata.FolderContentTypeOption == Pelvera.DocKIT.Controls.ContentTypeOptions.None);
                    updateRuleQuery = query.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.RulesLogSource(), StringTable.UpdateRulesContext(), ex.Message);
            }
        }

        /// <summary>
        /// Same as the update rules, except that every rule's text is appended, even an empty one.
        /// Both methods write to the same rulesSupportQuery flag, so the delete rules, which run
        /// second, keep a false value left by the update rules.
        /// </summary>
        private void ApplyDeleteRules(List<DeleteRules> rules)
        {
            try
            {
                StringBuilder query = new StringBuilder();
                // With no update rules the flag starts as true; otherwise it keeps the value
                // ApplyUpdateRules produced.
                rulesSupportQuery = settings.UpdateRuleSettings.metadataRules == null || settings.UpdateRuleSettings.metadataRules.Count == 0 || rulesSupportQuery;
                int openIndex, closeIndex;
                string columnName;
                foreach (DeleteRules rule in rules)
                {
                    query.Append(string.Concat(rule.InternalRule, StringTable.RuleSeparator()));
                    if (!string.IsNullOrEmpty(rule.InternalRule))
                    {
                        // Only non-empty text is searched for its column; missing markers throw
                        // into the catch, as in ApplyUpdateRules.
                        openIndex = rule.InternalRule.IndexOf(StringTable.ColumnOpenMarker());
                        closeIndex = rule.InternalRule.IndexOf(StringTable.ColumnCloseMarker());
                        columnName = rule.InternalRule.Substring(openIndex + 1, closeIndex - (openIndex + 1)).Trim();
                        if (columnName.EndsWith(StringTable.ImportColumnMarker(), StringComparison.InvariantCultureIgnoreCase) && columnName != StringTable.ConditionTextColumn1() && columnName != StringTable.ConditionTextColumn7() && columnName != StringTable.ConditionNumberColumn() && columnName != StringTable.ConditionTextColumn2())
                        {
                            rulesSupportQuery = false;
                        }
                    }
                    // deleteRuleQuery is refreshed on every pass, and a content type option of
                    // None clears the flag for the remaining rules.
                    rulesSupportQuery = rulesSupportQuery && !(settings.Metadata.FolderContentTypeOption == Pelvera.DocKIT.Controls.ContentTypeOptions.None);
                    deleteRuleQuery = query.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.RulesLogSource(), StringTable.DeleteRulesContext(), ex.Message);
            }
        }

        /// <summary>
        /// Adds one condition column per updatable list field, named with the field column suffix.
        /// It is typed DateTime, int or double according to the field type, and string for every
        /// other type. It does nothing while conditionTable is null, which is the case when
        /// PrepareConditionTable found neither condition enabled and no table existed before.
        /// </summary>
        private void AddFieldColumns()
        {
            try
            {
                if (conditionTable != null)
                {
                    foreach (FieldInfo field in listSchema.GetFields())
                    {
                        // The Contains check skips names already present, so a repeated call or a
                        // duplicate internal name adds no column and does not throw. The excluded
                        // field name never gets a column.
                        if (field.IsUpdatable() && field.GetInternalName() != StringTable.ExcludedFieldName() && !conditionTable.Columns.Contains(string.Concat(field.GetInternalName(), StringTable.FieldColumnSuffix())))
                        {
                            if (field.GetFieldType() == StringTable.DateTimeFieldType())
                            {
                                conditionTable.Columns.Add(new DataColumn(string.Concat(field.GetInternalName(), StringTable.FieldColumnSuffix()), typeof(DateTime)));
                            }
                            else if (field.GetFieldType() == StringTable.IntegerFieldType())
                            {
                                conditionTable.Columns.Add(new DataColumn(string.Concat(field.GetInternalName(), StringTable.FieldColumnSuffix()), typeof(int)));
                            }
                            else if (field.GetFieldType() == StringTable.NumberFieldType())
                            {
                                conditionTable.Columns.Add(new DataColumn(string.Concat(field.GetInternalName(), StringTable.FieldColumnSuffix()), typeof(double)));
                            }
                            else
                            {
                                conditionTable.Columns.Add(new DataColumn(string.Concat(field.GetInternalName(), StringTable.FieldColumnSuffix()), typeof(string)));
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // One try covers the whole loop, so a failure on one field leaves all later fields
                // without columns.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.FieldsLogSource(), StringTable.AddFieldColumnsContext(), ex.Message);
            }
        }
    }
}
