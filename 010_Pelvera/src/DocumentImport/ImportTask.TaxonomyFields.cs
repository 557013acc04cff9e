/*
 * Resolves managed metadata text from an import column into term labels and ids, writes them into
 * the import session's lookup field and its companion note field, and builds the content type and
 * content approval status results for an imported file. ApplyTermMetadata looks each value up on
 * the column, through label and cached lookups on the connection, or through MetadataUpdater. When
 * the column allows term creation, it creates missing paths with ResolveTermByPath.
 * ResolveTermDetails walks a path the same way but uses FindChildTerm and
 * MetadataUpdater.CreateTerms. The two Build methods choose a value from the import profile's
 * metadata settings, try the alternate setting when that fails, and report the outcome as an error
 * or warning in a MetadataResult.
 */
using System;
using System.Collections.Generic;
using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint.Remoting;
using Pelvera.DocKIT.Controls;
using TaskModels;

using TermDetails = Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails;
using SPContentApprovalStatusType = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
    {
        #region Taxonomy Fields handling

        /// <summary>
        /// Returns an error message, which is empty on success, and sets termValue to the resolved
        /// label and id text. The field type selects one of two branches: a single-term column that
        /// rejects several values, and a managed metadata column that accepts a semicolon-separated
        /// list. For any other field type, or for an empty value, nothing is looked up or written
        /// and the empty message comes back. Exceptions are logged rather than thrown, so a failure
        /// inside a branch can still return an empty message.
        /// </summary>
        internal string ApplyTermMetadata(ImportSession session, ColumnMapping mapping, string value, out string termValue)
        {
            // Both branches overwrite this with the site context's language id before any use.
            int languageId = 100;
            string errorMessage = string.Empty;
            ImportSession currentSession = null;
            ColumnMapping column = null;
            string columnValue = string.Empty;
            string lookupValue = string.Empty;
            termValue = string.Empty;
            string missingTerms = string.Empty;
            string invalidTerms = string.Empty;

            try
            {
                currentSession = session;
                column = mapping;
                columnValue = value;
                // The version family is read once here and passed to every SetVersionedFieldValue
                // call in both branches.
                SPVersionFamily versionFamily = column.GetSiteContext().GetConnection().RequestManager.GetVersionFamily();

                string fieldType = column.GetFieldType();
                if (fieldType == Resources.Messages.SingleTermFieldType())
                {
                    #region Single managed metadata value
                    if (!string.IsNullOrEmpty(columnValue))
                    {
                        string sourceValue = string.Empty;
                        int lookupId = -1;

                        try
                        {
                            languageId = column.GetSiteContext().GetLanguageId();
                            sourceValue = columnValue.Trim();
                            columnValue = string.Empty;

                            // Only a semicolon after the first character rejects the value. For
                            // "A;B" the index is 1, so the error names the column and no term is
                            // looked up. A value that starts with a semicolon has index 0 and
                            // passes this check.
                            if (sourceValue.IndexOf(';') > 0)
                            {
                                errorMessage = Resources.Messages.MultipleTermsNotAllowed() + column.GetDisplayName() + Resources.Messages.ColumnSuffix();
                            }
                            else
                            {
                                if (column != null)
                                {
                                    // A direct lookup on the column comes first. Only when it
                                    // finds nothing and the column allows creating terms is the
                                    // value treated as a path to resolve or create.
                                    TermReference term = column.FindTerm(sourceValue);
                                    if (term == null && column.CanCreateTerms())
                                    {
                                        try
                                        {
                                            term = ResolveTermByPath(column, sourceValue);
                                        }
                                        catch (InvalidTermException)
                                        {
                                            // ResolveTermByPath throws InvalidTermException when a
                                            // path part holds one of its rejected characters, and
                                            // this message wraps the source value. Other
                                            // exceptions, such as a failed lookup or creation
                                            // rethrown as ApplicationException, pass their text
                                            // through unchanged.
                                            term = null;
                                            errorMessage = Resources.Messages.InvalidTermPathPrefix() + sourceValue + Resources.Messages.InvalidTermPathSuffix();
                                        }
                                        catch (Exception termException)
                                        {
                                            term = null;
                                            errorMessage = termException.Message;
                                        }
                                    }

                                    if (term != null)
                                    {
                                        // termValue is the label, the term separator and the term
                                        // id, and it is what goes to the note field. lookupValue
                                        // puts -1 and the lookup separator in front of it, so for
                                        // label L and id G the lookup field gets -1, the lookup
                                        // separator, L, the term separator, then G.
                                        termValue = term.Label + Resources.Messages.TermSeparator() + term.Id;
                                        lookupValue = lookupId.ToString() + Resources.Messages.LookupSeparator() + termValue;
                                        if (string.IsNullOrEmpty(lookupValue))
                                            columnValue = sourceValue;
                                        else
                                            columnValue = lookupValue;
                                    }
                                    else
                                    {
                                        // A term that stays null with no earlier error was neither
                                        // found nor created, for example because the column does
                                        // not allow creating terms. The not-found message then
                                        // names both the value and the column.
                                        if (string.IsNullOrEmpty(errorMessage))
                                        {
                                            missingTerms = sourceValue;
                                            errorMessage = Resources.Messages.TermNotFoundPrefix() + missingTerms + Resources.Messages.TermNotFoundInColumn() + column.GetDisplayName() + Resources.Messages.TermNotFoundSuffix();
                                        }
                                    }

                                    #region Update status for values found by Text provider expression.
                                    // Both the lookup field and its companion note field are
                                    // written only when there is no error. A failed write is
                                    // logged and returned as the error.
                                    if (string.IsNullOrEmpty(errorMessage) && !string.IsNullOrEmpty(lookupValue))
                                    {
                                        try
                                        {
                                            // The lookup field is written before the note field.
                                            // If the first write throws, the note field is not
                                            // written and the exception text becomes the returned
                                            // error.
                                            SetVersionedFieldValue(currentSession, versionFamily, column.GetInternalName(), lookupValue);
                                            SetVersionedFieldValue(currentSession, versionFamily, column.GetNoteFieldName(), termValue);
                                        }
                                        catch (Exception updateException)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportModuleName(), Resources.Messages.ApplyTermMetadataSource(), new object[] { Resources.Messages.TextTermUpdateFailed(), column.GetDisplayName(), updateException.Message });
                                            errorMessage = updateException.Message;
                                        }
                                    }
                                    #endregion
                                }
                                else
                                {
                                    errorMessage = Resources.Messages.ColumnNotFoundPrefix() + column.GetDisplayName() + Resources.Messages.ColumnSuffix();
                                }
                            }
                        }
                        catch (Exception valueException)
                        {
                            // On an unexpected failure the message only goes to the log.
                            // errorMessage keeps whatever it held before the exception, so the
                            // caller can receive an empty message.
                            columnValue = sourceValue;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportModuleName(), Resources.Messages.ApplyTermMetadataSource(), valueException.Message);
                        }
                    }
                    #endregion
                }
                else if (fieldType == Resources.Messages.ManagedMetadataFieldType())
                {
                    #region Managed Metadata
                    if (!string.IsNullOrEmpty(columnValue))
                    {
                        string sourceValue = string.Empty;
                        string searchLabel = string.Empty;
                        int lookupId = -1;

                        try
                        {
                            languageId = column.GetSiteContext().GetLanguageId();
                            sourceValue = columnValue.Trim();
                            // columnValue is cleared here and is only set again from a resolved
                            // term.
                            columnValue = string.Empty;
                            if (column != null)
                            {
                                string[] values = null;
                                // RemoveEmptyEntries drops blank segments, so "A;;B;" yields two
                                // items, A and B. Items are not trimmed here; the path and label
                                // comparisons below trim them.
                                values = sourceValue.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);

                                // Can hold multiple managed metadata values depending upon multi column or not.
                                if (values != null)
                                {
                                    foreach (string item in values)
                                    {
                                        TermReference term = null;

                                        // A column whose internal name matches the keywords field
                                        // name, ignoring case, goes through a longer chain: a
                                        // label lookup, then a MetadataUpdater search, then the
                                        // connection's term cache, then creation. Every other
                                        // column uses the same find-then-create sequence as the
                                        // single-term branch.
                                        if (string.Equals(column.GetInternalName(), Resources.Messages.KeywordsFieldName(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            // The lookup is scoped to the column's term set and
                                            // anchor. new Guid throws a FormatException for an
                                            // anchor id that is not a GUID string, and the catch
                                            // at the end of this branch then ends the whole item
                                            // loop.
                                            term = column.GetWebContext().GetConnection().GetTermByLabel(column.GetTermSetId(), item, new Guid(column.GetAnchorId()));
                                            if (term == null)
                                            {
                                                // MetadataUpdater is consulted only when it exists
                                                // and has UseManagedMetadata set. Otherwise the
                                                // chain goes straight to the cache.
                                                if (MetadataUpdater != null && MetadataUpdater.UseManagedMetadata) // Use DK Managed Metadata only if Term GUID is not found.
                                                {
                                                    TermDetails[] terms = MetadataUpdater.GetTerms(column.GetSiteContext().GetSiteUrl(), column.GetTermSetId(), searchLabel, languageId);
                                                    TermDetails match = null;
                                                    if (terms != null && terms.Length > 0)
                                                    {
                                                        // An item that contains the term separator is
                                                        // treated as a path and matched against each
                                                        // candidate's full path, after the value separator
                                                        // in TermPath is replaced by the term separator. Any
                                                        // other item is matched against the label. Both
                                                        // comparisons trim and ignore case, and the first
                                                        // match wins.
                                                        if (item.Contains(Resources.Messages.TermSeparator()))
                                                        {
                                                            foreach (TermDetails pathTerm in terms)
                                                            {
                                                                if (string.Equals(pathTerm.TermPath.Replace(Resources.Messages.ValueSeparator(), Resources.Messages.TermSeparator()).Trim(), item.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                                {
                                                                    match = pathTerm;
                                                                    break;
                                                                }
                                                            }
                                                        }
                                                        else
                                                        {
                                                            foreach (TermDetails labelTerm in terms)
                                                            {
                                                                if (string.Equals(labelTerm.TermLabel.Trim(), item.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                                {
                                                                    match = labelTerm;
                                                                    break;
                                                                }
                                                            }
                                                        }
                                                    }

                                                    if (match != null)
                                                    {
                                                        // The matched details become a TermReference with
                                                        // label, GUID and path, so the steps below handle it
                                                        // like any other found term.
                                                        term = new TermReference(match.TermLabel, match.TermGUID, match.TermPath);
                                                    }
                                                }

                                                if (term == null)
                                                {
                                                    // The connection's cache can hold terms resolved for
                                                    // earlier items, because the creation step below
                                                    // adds each term it obtains to the cache.
                                                    term = column.GetWebContext().GetConnection().FindCachedTerm(item);
                                                }

                                                if (term == null && column.CanCreateTerms())
                                                {
                                                    try
                                                    {
                                                        // If creation returns nothing, a fresh label lookup
                                                        // in the term set and anchor is tried. A term
                                                        // obtained either way is added to the connection's
                                                        // cache after it has been cleared.
                                                        term = ResolveTermByPath(column, item);
                                                        column.GetWebContext().GetConnection().ClearTermCache();
                                                        if (term == null)
                                                        {
                                                            term = column.GetWebContext().GetConnection().GetTermByLabel(column.GetTermSetId(), item, new Guid(column.GetAnchorId()));
                                                        }
                                                        if (term != null)
                                                        {
                                                            column.GetWebContext().GetConnection().AddTermToCache(term);
                                                        }
                                                    }
                                                    catch (InvalidTermException)
                                                    {
                                                        // Invalid items are collected, each followed by the
                                                        // value separator, and reported together after the
                                                        // loop. The loop goes on with the next item.
                                                        term = null;
                                                        invalidTerms = invalidTerms + item + Resources.Messages.ValueSeparator();
                                                    }
                                                    catch (Exception termException)
                                                    {
                                                        term = null;
                                                        // A general failure stores its text in errorMessage.
                                                        // This stops later unresolved items from being added
                                                        // to missingTerms and blocks the field writes after
                                                        // the loop.
                                                        errorMessage = termException.Message;
                                                    }
                                                }
                                            }
                                        }
                                        else
                                        {
                                            term = column.FindTerm(item);
                                            if (term == null && column.CanCreateTerms())
                                            {
                                                try
                                                {
                                                    term = ResolveTermByPath(column, item);
                                                }
                                                catch (InvalidTermException)
                                                {
                                                    term = null;
                                                    invalidTerms = invalidTerms + item + Resources.Messages.ValueSeparator();
                                                }
                                                catch (Exception termException)
                                                {
                                                    term = null;
                                                    errorMessage = termException.Message;
                                                }
                                            }
                                        }

                                        if (term != null)
                                        {
                                            #region Set successfully resolved Managed Metadata as column value.
                                            // Each resolved term is appended using the format
                                            // resources, and the leading separator is empty only
                                            // for the first term. For terms T1 and T2, termValue
                                            // holds T1's entry, the value separator, then T2's
                                            // entry. lookupValue grows the same way, using the
                                            // lookup separator and the -1 id.
                                            termValue = termValue + string.Format(Resources.Messages.TermValueFormat(), (string.IsNullOrWhiteSpace(termValue) ? "" : Resources.Messages.ValueSeparator()), term.Label, term.Id);
                                            lookupValue = lookupValue + string.Format(Resources.Messages.LookupTermValueFormat(), (string.IsNullOrWhiteSpace(lookupValue) ? "" : Resources.Messages.LookupSeparator()), lookupId, term.Label, term.Id);
                                            #endregion

                                            if (string.IsNullOrEmpty(lookupValue))
                                                columnValue = sourceValue;
                                            else
                                                columnValue = lookupValue;
                                        }
                                        else
                                        {
                                            // A missing item is recorded only while no error
                                            // message is set.
                                            if (string.IsNullOrEmpty(errorMessage))
                                            {
                                                missingTerms = missingTerms + item + Resources.Messages.ValueSeparator();
                                            }
                                        }
                                    }
                                }

                                #region Update status for values found by Managed Metadata provider expression.
                                // The writes run when no general error occurred and at least one
                                // term resolved, even if other items were missing or invalid. For
                                // "A;B" with only A found, the fields get A alone and the
                                // missing-terms message is still returned. Unlike the single-term
                                // branch, a failed write here is only logged and does not change
                                // the returned message.
                                if (string.IsNullOrEmpty(errorMessage) && !string.IsNullOrEmpty(lookupValue))
                                {
                                    try
                                    {
                                        SetVersionedFieldValue(currentSession, versionFamily, column.GetInternalName(), lookupValue);
                                        SetVersionedFieldValue(currentSession, versionFamily, column.GetNoteFieldName(), termValue);
                                    }
                                    catch (Exception updateException)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportModuleName(), Resources.Messages.ApplyTermMetadataSource(), new object[] { Resources.Messages.ManagedTermUpdateFailed(), column.GetDisplayName(), updateException.Message });
                                    }
                                }
                                #endregion

                                // Invalid terms take precedence over missing ones, and either list
                                // replaces any general error message set during the loop. Each
                                // list ends with a trailing value separator.
                                if (!string.IsNullOrEmpty(invalidTerms))
                                {
                                    errorMessage = Resources.Messages.TermErrorPrefix() + column.GetDisplayName() + Resources.Messages.InvalidTermsLabel() + invalidTerms;
                                }
                                else if (!string.IsNullOrEmpty(missingTerms))
                                {
                                    errorMessage = Resources.Messages.TermErrorPrefix() + column.GetDisplayName() + Resources.Messages.MissingTermsLabel() + missingTerms;
                                }
                            }
                            else
                            {
                                errorMessage = Resources.Messages.ColumnNotFoundPrefix() + column.GetDisplayName() + Resources.Messages.ColumnSuffix();
                            }
                        }
                        catch (Exception valueException)
                        {
                            // As in the single-term branch, failures here are only logged. Terms
                            // appended before the failure stay in termValue, which reaches the
                            // caller through the out parameter.
                            columnValue = sourceValue;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportModuleName(), Resources.Messages.ApplyTermMetadataSource(), valueException.Message);
                        }
                    }
                    #endregion
                }
            }
            catch (Exception ex)
            {
                // This catches failures before either branch starts, such as reading the version
                // family or the field type, and the method returns whatever message had been set.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportModuleName(), Resources.Messages.ApplyTermMetadataSource(), ex.Message);
            }
            return errorMessage;
        }

        /// <summary>
        /// Finds an existing term for a path through MetadataUpdater. It returns null when the
        /// updater is absent, UseManagedMetadata is off, nothing matches, or the lookup throws. The
        /// path is split at its last term separator into a label and a parent path, and terms with
        /// that label are fetched. A candidate matches when its own parent path equals the
        /// requested one. A path with no separator takes the first candidate returned.
        /// ResolveTermDetails calls this once per level, with the term set root at the front of the
        /// path.
        /// </summary>
        private TermDetails FindChildTerm(ColumnMapping column, string termPath, int languageId)
        {
            string path = string.Empty;
            bool hasParent = false;
            TermDetails result = null;

            string label = string.Empty;
            string parentPath = string.Empty;
            string candidateParent = string.Empty;

            try
            {
                if (MetadataUpdater != null && MetadataUpdater.UseManagedMetadata)
                {
                    path = termPath.Trim();

                    label = path;
                    if (path.IndexOf(Resources.Messages.TermSeparator()) >= 0)
                    {
                        hasParent = true;
                        int separatorIndex = path.LastIndexOf(Resources.Messages.TermSeparator());
                        if (separatorIndex > -1)
                        {
                            // For a path made of the root, A and B joined by the term separator,
                            // label is the text after the last separator and parentPath is the
                            // root, the separator and A.
                            label = path.Substring(separatorIndex + 1);
                            parentPath = path.Substring(0, separatorIndex).Trim();
                        }
                    }

                    // Candidates are fetched by label alone, within the column's term set and for
                    // the given language. The parent check below chooses among terms that share
                    // the label.
                    TermDetails[] terms = MetadataUpdater.GetTerms(column.GetSiteContext().GetSiteUrl(), column.GetTermSetId(), label, languageId);
                    if (terms != null && terms.Length > 0)
                    {
                        if (hasParent)
                        {
                            #region Hierarchy based match
                            string candidatePath = string.Empty;
                            foreach (TermDetails candidate in terms)
                            {
                                candidatePath = string.Empty;
                                candidateParent = string.Empty;
                                try
                                {
                                    if (candidate != null)
                                    {
                                        // Candidate paths from the store use the value separator
                                        // between levels, and replacing it lets them be compared
                                        // with the term-separated input.
                                        candidatePath = candidate.TermPath.Replace(Resources.Messages.ValueSeparator(), Resources.Messages.TermSeparator()).Trim();

                                        #region Get Parent
                                        // The candidate's parent is its path up to the last
                                        // separator. Because callers may or may not start the path
                                        // with the term set root, the root is put in front only
                                        // when parentPath itself begins with the root and a
                                        // separator. A candidate path with no separator sits
                                        // directly under the set, so its parent is the root
                                        // itself.
                                        int parentIndex = candidatePath.LastIndexOf(Resources.Messages.TermSeparator());
                                        if (parentIndex > -1)
                                        {
                                            // Term store level
                                            if (parentPath.StartsWith(column.GetTermSetRoot() + Resources.Messages.TermSeparator(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                candidateParent = column.GetTermSetRoot() + Resources.Messages.TermSeparator() + candidatePath.Substring(0, parentIndex).Trim();
                                            }
                                            else
                                            {
                                                candidateParent = candidatePath.Substring(0, parentIndex).Trim();
                                            }
                                        }
                                        else
                                        {
                                            candidateParent = column.GetTermSetRoot();
                                        }
                                        #endregion
                                    }

                                    // Take levels A then B under root R. Level one asks for label
                                    // A with parent R; a candidate with path A has no separator,
                                    // so its parent is R and it matches. Level two asks for label
                                    // B with parent R, separator, A. The candidate path A,
                                    // separator, B gives parent A, and R is prefixed because
                                    // parentPath starts with R and the separator, so it matches
                                    // too. The comparison ignores case, and the first matching
                                    // candidate is kept.
                                    if (candidateParent.Equals(parentPath, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        result = candidate;
                                        break;
                                    }
                                }
                                catch (Exception candidateException)
                                {
                                    // A failing candidate is logged and skipped, and the search
                                    // goes on with the next one.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.FindTermModuleName(), Resources.Messages.FindChildTermSource(), new object[] { Resources.Messages.FindChildTermFailed(), termPath, candidateException.Message });
                                }
                            }
                            #endregion
                        }
                        else
                        {
                            #region First match
                            // Without a parent there is nothing to tell candidates apart, so the
                            // first result is used even when several terms share the label.
                            result = terms[0];
                            #endregion
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure outside a single candidate returns null. ResolveTermDetails treats
                // that as a missing level and starts creating terms from there.
                result = null;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.FindTermModuleName(), Resources.Messages.FindChildTermSource(), new object[] { termPath, ex.Message });
            }

            return result;
        }

        /// <summary>
        /// Explicitly process managed metadata hierarchy's from text provider expression values on demand.
        /// </summary>
        internal TermDetails ResolveTermDetails(ColumnMapping column, string termPath)
        {
            // Finds the deepest existing term along a term-separated path and creates the rest
            // through MetadataUpdater, returning TermDetails. It returns null without any lookup
            // when the column is null or cannot create terms. It throws InvalidTermException when
            // a part holds a rejected character, and ApplicationException when a level lookup or
            // the creation fails.
            TermDetails result = null;
            string error = string.Empty;

            if (column != null && column.CanCreateTerms())
            {
                // Splitting drops empty segments, so leading, trailing or doubled separators do
                // not produce empty levels.
                string[] parts = termPath.Split(new string[] { Resources.Messages.TermSeparator() }, StringSplitOptions.RemoveEmptyEntries);
                string remainingPath = string.Empty; // Non existing path from left..
                string currentPath = string.Empty; // Considering path with level.
                string parentId = Guid.Empty.ToString();
                bool canContinue = true;

                bool hasInvalidCharacters = false;
                int languageId = column.GetWebContext().GetLanguageId();
                try
                {
                    for (int partIndex = 0; partIndex < parts.Length; partIndex++)
                    {
                        string part = parts[partIndex];
                        // Any of these five characters in any part rejects the whole path before
                        // any lookup or creation.
                        if (part.IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1)
                        {
                            hasInvalidCharacters = true;
                            canContinue = false;
                            break;
                        }
                    }
                }
                catch (Exception validationException)
                {
                    canContinue = false;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.TermStoreModuleName(), Resources.Messages.ResolveTermDetailsSource(), new object[] { Resources.Messages.InvalidTermPathFound(), validationException.Message });
                }

                if (hasInvalidCharacters)
                {
                    throw new InvalidTermException(termPath);
                }

                // Levels are checked from the top down. For parts A, B and C where A and B exist,
                // levels 0 and 1 set result and parentId to B's term. Level 2 finds nothing, so
                // remainingPath becomes C, which is then created under B.
                for (int level = 0; level < parts.LongLength; level++)
                {
                    try
                    {
                        if (!canContinue)
                        {
                            break;
                        }
                        // Each level's path starts with the term set root, so FindChildTerm
                        // compares parents with the root included.
                        currentPath = column.GetTermSetRoot() + Resources.Messages.TermSeparator() + string.Join(Resources.Messages.TermSeparator(), parts, 0, level + 1);

                        TermDetails existingTerm = FindChildTerm(column, currentPath, languageId);
                        if (existingTerm == null)
                        {
                            remainingPath = string.Join(Resources.Messages.TermSeparator(), parts, level, parts.Length - level);
                            break;
                        }
                        else
                        {
                            // When every level exists, remainingPath stays empty and nothing is
                            // created, so the deepest existing term is the result.
                            parentId = existingTerm.TermGUID;
                            result = existingTerm;
                        }
                    }
                    catch (Exception levelException)
                    {
                        // A lookup failure stops the loop and sets an error, so no creation is
                        // attempted and the method throws below.
                        canContinue = false;
                        error = Resources.Messages.TermResolveFailed();
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.TermStoreModuleName(), Resources.Messages.ResolveTermDetailsSource(), new object[] { Resources.Messages.TermPathLookupFailed(), levelException.Message });
                    }
                }

                try
                {
                    if (canContinue && !string.IsNullOrEmpty(remainingPath))
                    {
                        // The parent id starts as an empty GUID, so creation begins at the term
                        // set when the first level is missing. Failures here set error, so the method throws.
                        result = MetadataUpdater.CreateTerms(column.GetSiteContext().GetSiteUrl(), column.GetInternalName(), new Guid(parentId), remainingPath, out error);
                    }
                }
                catch (Exception createException)
                {
                    // A thrown creation error replaces any error reported through the out
                    // parameter.
                    error = createException.Message;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.TermStoreModuleName(), Resources.Messages.ResolveTermDetailsSource(), createException.Message);
                }
            }

            // Any non-blank error, whether from a level lookup or from creation, is raised as
            // ApplicationException, and a partial result is not returned.
            if (!string.IsNullOrWhiteSpace(error))
            {
                throw new ApplicationException(error);
            }
            return result;
        }

        /// <summary>
        /// Explicitly process managed metadata hierarchy's from text provider expression values on demand.
        /// </summary>
        internal static TermReference ResolveTermByPath(ColumnMapping column, string termPath)
        {
            // Static counterpart of ResolveTermDetails that works on TermReference. It looks up
            // each level with column.FindTerm and creates the remaining path with
            // column.CreateTermPath. The null-column, rejected-character and exception rules are
            // the same. ApplyTermMetadata calls it for values that the column's direct lookup did
            // not find.
            TermReference result = null;
            string error = string.Empty;

            if (column != null && column.CanCreateTerms())
            {
                string[] parts = termPath.Split(new string[] { Resources.Messages.TermSeparator() }, StringSplitOptions.RemoveEmptyEntries);
                string remainingPath = string.Empty;
                string currentPath = string.Empty;
                string parentId = Guid.Empty.ToString();
                string parentLabel = string.Empty;

                bool canContinue = true;
                bool hasInvalidCharacters = false;
                try
                {
                    for (int partIndex = 0; partIndex < parts.Length; partIndex++)
                    {
                        string part = parts[partIndex];
                        if (part.IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1)
                        {
                            hasInvalidCharacters = true;
                            canContinue = false;
                            break;
                        }
                    }
                }
                catch (Exception validationException)
                {
                    canContinue = false;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.TermStoreModuleName(), Resources.Messages.ResolveTermByPathSource(), new object[] { Resources.Messages.InvalidTermPathFound(), validationException.Message });
                }

                if (hasInvalidCharacters)
                {
                    throw new InvalidTermException(termPath);
                }

                for (int level = 0; level < parts.LongLength; level++)
                {
                    try
                    {
                        if (!canContinue)
                        {
                            break;
                        }
                        // Unlike ResolveTermDetails, the level path begins with the term separator
                        // instead of the term set root. For parts A and B, level 1 looks up the
                        // separator, A, the separator, then B.
                        currentPath = Resources.Messages.TermSeparator() + string.Join(Resources.Messages.TermSeparator(), parts, 0, level + 1);

                        TermReference existingTerm = column.FindTerm(currentPath);
                        if (existingTerm == null)
                        {
                            remainingPath = string.Join(Resources.Messages.TermSeparator(), parts, level, parts.Length - level);
                            break;
                        }
                        else
                        {
                            // CreateTermPath receives both the id and the label of the deepest
                            // existing level. When the first level is missing, it gets the empty
                            // GUID and an empty label.
                            parentId = existingTerm.Id;
                            parentLabel = existingTerm.Label;
                            // When the whole path already exists, the deepest existing term is
                            // returned.
                            result = existingTerm;
                        }
                    }
                    catch (Exception levelException)
                    {
                        canContinue = false;
                        error = Resources.Messages.TermResolveFailed();
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.TermStoreModuleName(), Resources.Messages.ResolveTermByPathSource(), new object[] { Resources.Messages.TermPathLookupFailed(), levelException.Message });
                    }
                }

                try
                {
                    if (canContinue && !string.IsNullOrEmpty(remainingPath))
                    {
                        result = column.CreateTermPath(parentId, parentLabel, remainingPath);
                    }
                }
                catch (Exception createException)
                {
                    error = createException.Message;
                    // A creation failure is logged, and the error set here makes the method throw
                    // ApplicationException below.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.TermStoreModuleName(), Resources.Messages.ResolveTermByPathSource(), createException.Message);
                }
            }

            if (!string.IsNullOrWhiteSpace(error))
            {
                throw new ApplicationException(error);
            }

            return result;
        }
        #endregion

        #region File mappings used by Static value provider
        /// <summary>
        /// Only used to get content type.
        /// </summary>
        private MetadataResult BuildContentTypeResult(Dictionary<string, object> staticValues, FieldSet fieldSet, FileItem file, ColumnMapping column, ColumnMapping parentColumn, string filePath)
        {
            // Chooses the file's content type according to the import profile's
            // FileContentTypeOption and returns it as the MetadataResult's Value, together with an
            // error or warning message. When no profile is set, or the chosen option yields
            // nothing, the field set's first content type is used. Exceptions are logged, and the
            // result is still returned with whatever content type had been found.
            string message = string.Empty;
            bool isWarning = false;
            MetadataResult result = null;
            FieldSet fields = null;
            FileItem currentFile = null;
            ColumnDefinition contentType = null;
            ColumnMapping currentColumn = null;
            ColumnMapping currentParentColumn = null;
            Dictionary<string, object> values = null;
            string currentPath = string.Empty;

            try
            {
                result = new MetadataResult();
                values = staticValues;
                currentColumn = column;
                currentParentColumn = parentColumn;
                currentFile = file;
                fields = fieldSet;
                currentPath = filePath;

                result.SettingName = Resources.Messages.ContentTypeSettingName();

                if (ImportProfile != null)
                {
                    switch (ImportProfile.MetadataSettings.FileContentTypeOption)
                    {
                        case MetadataContentTypeOptions.Default:
                            // The Default option takes the first content type of the field set,
                            // and leaves contentType null when there are none.
                            if (fields.GetContentTypes() != null && fields.GetContentTypes().Count > 0)
                            {
                                contentType = fields.GetContentTypes().ItemAt(0);
                            }
                            break;

                        case MetadataContentTypeOptions.ListContentType:
                            // ApplyNamedFieldValue fills contentType by reference and returns a
                            // message that is empty on success.
                            message = ApplyNamedFieldValue(currentFile, ImportProfile.MetadataSettings.FileContentType, currentColumn, currentParentColumn, ref contentType);
                            break;

                        case MetadataContentTypeOptions.DocKitMaps:
                            // For DocKitMaps, the configured setting is run through
                            // ApplyRenameRule with the static values and the file path, and the
                            // resulting text names the content type to apply.
                            string mappedValue = ApplyRenameRule(ImportProfile.MetadataSettings.FileContentType, values, currentPath, out message).ToString();
                            if (!string.IsNullOrEmpty(message))
                            {
                                message = Resources.Messages.RenameRuleErrorPrefix() + result.SettingName + Resources.Messages.RenameRuleErrorSeparator() + message;
                            }
                            message = ApplyNamedFieldValue(currentFile, mappedValue, currentColumn, currentParentColumn, ref contentType);
                            break;

                        case MetadataContentTypeOptions.Static:
                            if (values != null && values.Count > 0)
                            {
                                // Static values are looked up by the lowercased setting name, so
                                // their dictionary keys must be lowercase to match. A null or
                                // empty dictionary sets no message, and the fallback below
                                // applies.
                                if (values.ContainsKey(ImportProfile.MetadataSettings.FileContentType.ToLower()))
                                {
                                    message = ApplyNamedFieldValue(currentFile, values[ImportProfile.MetadataSettings.FileContentType.ToLower()].ToString(), currentColumn, currentParentColumn, ref contentType);
                                }
                                else
                                {
                                    message = Resources.Messages.StaticValueMissingPrefix() + ImportProfile.MetadataSettings.FileContentType + Resources.Messages.StaticValueMissingSuffix();
                                }
                            }

                            break;

                        case MetadataContentTypeOptions.Text:
                        case MetadataContentTypeOptions.Expression:
                            // List item and folder tasks get an unavailable message here, and only
                            // other task types read the attribute from the file path.
                            if (TaskType != Resources.Messages.ListItemTaskType() && TaskType != Resources.Messages.FolderTaskType())
                            {
                                string attributeValue = string.Empty;
                                attributeValue = GetFileAttribute(ImportProfile.MetadataSettings.FileContentType, currentPath, out message);
                                if (string.IsNullOrEmpty(message))
                                {
                                    message = ApplyNamedFieldValue(currentFile, attributeValue, currentColumn, currentParentColumn, ref contentType);
                                }
                            }
                            else
                            {
                                message = Resources.Messages.ContentTypeFileAttributesUnavailable();
                            }
                            break;
                    }

                    // Any message here counts as a failure. It is logged, and the alternate
                    // content type is tried when one is configured. If the alternate applies, the
                    // outcome becomes a warning that names it. If the alternate fails, its own
                    // message is logged and reported as the error. With no alternate, the original
                    // message is replaced by a not-resolved warning.
                    if (!string.IsNullOrEmpty(message))
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportModuleName(), Resources.Messages.BuildContentTypeSource(), message);
                        if (!string.IsNullOrEmpty(ImportProfile.MetadataSettings.AlternateFileContentType))
                        {
                            message = ApplyNamedFieldValue(currentFile, ImportProfile.MetadataSettings.AlternateFileContentType, currentColumn, currentParentColumn, ref contentType);
                            if (string.IsNullOrEmpty(message))
                            {
                                isWarning = true;
                                message = Resources.Messages.AlternateValueAppliedPrefix() + ImportProfile.MetadataSettings.AlternateFileContentType + Resources.Messages.AlternateContentTypeAppliedSuffix();
                            }
                            else
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportModuleName(), Resources.Messages.BuildContentTypeSource(), new object[] { Resources.Messages.AlternateContentTypeFailed(), message });
                            }
                        }
                        else
                        {
                            isWarning = true;
                            message = Resources.Messages.ContentTypeNotResolved();
                        }
                    }

                    if (!string.IsNullOrEmpty(message))
                    {
                        if (!isWarning)
                        {
                            result.ErrorMessage = CombinePath(Resources.Messages.ContentTypeErrorPrefix(), message);
                        }
                        else
                        {
                            result.WarningMessage = message;
                        }
                    }
                }

                #region Use the first content type if none was resolved
                // This fallback also runs after an error was reported, so Value holds the first
                // content type whenever the field set has one.
                if (contentType == null && fields.GetContentTypes() != null && fields.GetContentTypes().Count > 0)
                {
                    contentType = fields.GetContentTypes().ItemAt(0);
                }
                #endregion
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportModuleName(), Resources.Messages.BuildContentTypeSource(), ex.Message);
            }
            result.Value = contentType;
            return result;
        }
        #endregion

        #region Apply file metadata
        /// <summary>
        /// Only used to set content approval status.
        /// </summary>
        private MetadataResult BuildApprovalStatusResult(Dictionary<string, object> staticValues, FieldSet fieldSet, string filePath)
        {
            // Chooses the content approval status according to FileContentApprovalStatus and
            // returns it in a MetadataResult, along with an error or warning. Status starts at
            // Pending and keeps that value on every path that does not assign it, including a
            // failed profile check and exceptions.
            bool isWarning = false;
            string message = string.Empty;
            MetadataResult result = null;
            Dictionary<string, object> values = null;
            FieldSet fields = null;
            string currentPath = string.Empty;
            SPContentApprovalStatusType status = SPContentApprovalStatusType.Pending;

            try
            {
                result = new MetadataResult();
                values = staticValues;
                fields = fieldSet;
                currentPath = filePath;

                result.SettingName = Resources.Messages.ApprovalStatusSettingName();

                if (ImportProfile != null)
                {
                    // BuildApprovalSuffix runs first. A non-empty message from it skips the option
                    // switch and is returned as the error, with the status left at Pending.
                    message = BuildApprovalSuffix(true, fields);
                    if (string.IsNullOrEmpty(message))
                    {
                        switch (ImportProfile.MetadataSettings.FileContentApprovalStatus)
                        {
                            case MetadataContentApprovalStatusOptions.Default:
                                message = string.Empty;
                                status = SPContentApprovalStatusType.Pending;
                                break;

                            case MetadataContentApprovalStatusOptions.PageCreator:
                                if (!string.IsNullOrEmpty(ImportProfile.MetadataSettings.FileContentApprovalStatusColumnName))
                                {
                                    // PageCreator passes the configured column name itself to
                                    // ParseApprovalStatus. When that name is empty, status stays
                                    // Pending and no message is set.
                                    status = ParseApprovalStatus(fields, ImportProfile.MetadataSettings.FileContentApprovalStatusColumnName, false, out message);
                                }
                                break;

                            case MetadataContentApprovalStatusOptions.Static:
                                if (values != null && values.Count > 0)
                                {
                                    // As for content types, static values are found by the
                                    // lowercased setting name. A null or empty dictionary leaves
                                    // status at Pending with no message.
                                    if (values.ContainsKey(ImportProfile.MetadataSettings.FileContentApprovalStatusColumnName.ToLower()))
                                    {
                                        status = ParseApprovalStatus(fields, values[ImportProfile.MetadataSettings.FileContentApprovalStatusColumnName.ToLower()].ToString(), false, out message);
                                    }
                                    else
                                    {
                                        message = Resources.Messages.StaticValueMissingPrefix() + ImportProfile.MetadataSettings.FileContentApprovalStatusColumnName + Resources.Messages.StaticValueMissingSuffix();
                                    }
                                }
                                break;

                            case MetadataContentApprovalStatusOptions.File:
                            case MetadataContentApprovalStatusOptions.HashTag:
                                // Only list item tasks are excluded here, so folder tasks can read
                                // file attributes for approval status, unlike the content type
                                // setting. The true argument to ParseApprovalStatus is passed only
                                // for attribute values.
                                if (TaskType != Resources.Messages.ListItemTaskType())
                                {
                                    if (!string.IsNullOrEmpty(ImportProfile.MetadataSettings.FileContentApprovalStatusColumnName))
                                    {
                                        string attributeValue = string.Empty;
                                        attributeValue = GetFileAttribute(ImportProfile.MetadataSettings.FileContentApprovalStatusColumnName, filePath, out message);
                                        if (string.IsNullOrEmpty(message))
                                        {
                                            status = ParseApprovalStatus(fields, attributeValue, true, out message);
                                        }
                                    }
                                }
                                else
                                {
                                    message = Resources.Messages.ApprovalFileAttributesUnavailable();
                                }
                                break;

                            case MetadataContentApprovalStatusOptions.Expression:
                                status = ParseApprovalStatus(fields, ApplyRenameRule(ImportProfile.MetadataSettings.FileContentApprovalStatusColumnName, values, currentPath, out message), false, out message);
                                break;

                            default:
                                message = string.Empty;
                                // Any other option value is cast straight to the approval status
                                // type, so these option values map onto statuses by their
                                // underlying number.
                                status = (SPContentApprovalStatusType)ImportProfile.MetadataSettings.FileContentApprovalStatus;
                                break;
                        }

                        // The alternate status counts as applied only when it parses without a
                        // message, and the result is then a warning. If parsing the alternate
                        // fails, its message becomes the error. Without an alternate, the result
                        // is a warning whose text depends on whether the field set has content
                        // approval.
                        if (!string.IsNullOrEmpty(message))
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportModuleName(), Resources.Messages.BuildApprovalStatusSource(), message);
                            if (!string.IsNullOrEmpty(ImportProfile.MetadataSettings.AlternateFileContentApprovalStatus))
                            {
                                status = ParseApprovalStatus(fields, ImportProfile.MetadataSettings.AlternateFileContentApprovalStatus, false, out message);
                                if (string.IsNullOrEmpty(message))
                                {
                                    isWarning = true;
                                    message = Resources.Messages.AlternateValueAppliedPrefix() + ImportProfile.MetadataSettings.AlternateFileContentApprovalStatus + Resources.Messages.AlternateApprovalAppliedSuffix();
                                }
                            }
                            else
                            {
                                isWarning = true;
                                if (fields.HasContentApproval())
                                {
                                    message = Resources.Messages.ApprovalNotConfigured();
                                }
                                else
                                {
                                    message = Resources.Messages.ApprovalStatusNotResolved();
                                }
                            }
                        }

                        if (!string.IsNullOrEmpty(message))
                        {
                            if (!isWarning)
                            {
                                message = CombinePath(Resources.Messages.ApprovalStatusErrorPrefix(), message);
                                result.ErrorMessage = message;
                            }
                            else
                            {
                                result.WarningMessage = message;
                            }
                        }
                    }
                    else
                    {
                        result.ErrorMessage = message;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportModuleName(), Resources.Messages.BuildApprovalStatusSource(), ex.Message);
            }
            // Value is set on every return, including the error and exception paths, so callers
            // check ErrorMessage to know whether the status was resolved.
            result.Value = status;
            return result;
        }
        #endregion
    }
}
