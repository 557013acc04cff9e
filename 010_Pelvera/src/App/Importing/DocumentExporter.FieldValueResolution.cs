/*
 * Resolves raw import values into the identifiers a target list field expects, and writes the
 * results onto the document being exported. Delimited name lists go through three passes: site
 * user lookup, audience representations and term-store login resolution. The passes build grouped
 * strings and a list of names that stayed unresolved. Taxonomy inputs are parsed by
 * TrySplitQualifiedName, looked up by ResolveLookupValue and applied by ApplyResolvedValue, which
 * keeps an exporter-wide cache in _taxoFieldName2TaxoFieldValue. ResolveFieldText resolves single-
 * and multi-term field text and sets the field and its note field through SetFieldValue. Most
 * methods log exceptions through ErrorLog instead of throwing, and report problems as returned
 * message strings, where empty means no error.
 */
using System;
using System.Data;
using System.Web;
using System.Collections.Generic;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.Application.Text;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Dockit.Importing.DocKITListManagement14;
using Pelvera.Dockit.Importing.BdcResolveManagement;
using TaskPreparation;
using Export.Data;

namespace App.Importing
{    
    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, IImportStatus, IFolderImporter
    {
        #region Private Methods

        #region ExtraProperty Methods

        /// <summary>
        /// Method to take the value of lookup field from the columns and rows
        /// </summary>
        /// <param name="lookupNames">The lookup names parameter</param>
        internal string SplitAndResolveValues(string lookupNames, out string taxonomyNames)
        {

            #region Variables
            // Each accumulator gathers one resolution pass. LookupInput holds names found as site
            // users, InputNames holds audience ids from DataRepresentations, and ExpandedInput
            // holds term-store login values. They are combined in the reverse order into
            // taxonomyNames at the end.
            String ExpandedInput = String.Empty;
            String InputNames = String.Empty;
            String LookupInput = String.Empty;
            String TaxInput = string.Empty;
            // tmpnames holds the names still unresolved and shrinks as each pass removes what it
            // resolves, so a later pass only sees leftovers. allResolved collects the names no
            // pass has resolved so far, and it is what the method returns.
            List<string> tmpnames = new List<string>();
            List<string> allResolved = new List<string>();
            #endregion Variables

            try
            {
                // A value wrapped in the delimiter at both ends is split as an RPC multi-value
                // string; anything else is split on plain semicolons, so "a;b" gives two names. A
                // null input throws here and is logged, leaving tmpnames empty, so the method
                // returns an empty string and taxonomyNames holds only the two group separators.
                if (lookupNames.StartsWith(ImportMessages.ValueDelimiter()) && lookupNames.EndsWith(ImportMessages.ValueDelimiter()))
                {
                    tmpnames.AddRange(RpcText.SplitRpcMultiValueString(lookupNames));
                }
                else
                {
                    tmpnames.AddRange(lookupNames.Split(';'));
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryLookup(), ImportMessages.LogSourceSplitValues(), ImportMessages.SplitValuesFailed(), ex.Message);
            }

            string[] namescopy = null;

            try
            {
                // The loop walks a snapshot array because resolved names are removed from tmpnames
                // inside it; enumerating the list itself while removing would throw.
                namescopy = tmpnames.ToArray();
                foreach (string perName in namescopy)
                {
                    string uidString = ImportMessages.UnresolvedId();
                    // Whitespace-only entries are skipped by every pass, so they stay in tmpnames
                    // but are never reported as unresolved.
                    if (!perName.Trim().Equals(string.Empty))
                    {
                        // Looks the trimmed name up as a login name. The first column of a
                        // returned row is taken as the id, and a null row leaves the unresolved
                        // marker in place.
                        DataRow foundRow = Session.GetConnection().FindUser(perName.Trim(), UserIDQueryType.LoginName, true);
                        if (foundRow != null)
                        {
                            uidString = foundRow[0].ToString();
                        }
                        if (uidString != ImportMessages.UnresolvedId())
                        {
                            // Remove deletes only the first equal entry, so a name listed twice is
                            // removed once per occurrence. Every resolved name is followed by the
                            // separator, so LookupInput always ends with one: "a" and "b" give a,
                            // separator, b, separator.
                            tmpnames.Remove(perName);
                            LookupInput = LookupInput + perName.Trim() + ImportMessages.LookupSeparator();
                        }
                        else
                        {
                            // First-pass failures are added without a duplicate check; a later
                            // pass takes a name back out of this list when it resolves it.
                            allResolved.Add(perName);
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                // A failing user lookup stops the first pass. Names not yet visited stay in
                // tmpnames and reach the later passes without having been recorded as unresolved.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryLookup(), ImportMessages.LogSourceSplitValues(), ImportMessages.UserLookupFailed(), ex.Message);
            }
            finally
            {
                namescopy = null;
            }            
            TaxInput = string.Empty;

            try
            {
                // The second pass runs only when DataRepresentations exists. Keys are looked up as
                // the lowercased, trimmed name, so a match depends on the dictionary holding keys
                // in that form.
                if (DataRepresentations != null)
                {
                    namescopy = tmpnames.ToArray();
                    foreach (string perName in namescopy)
                    {
                        string uidString = ImportMessages.UnresolvedId();
                        if (!perName.Trim().Equals(string.Empty))
                        {
                            string perNameKey = perName.ToLowerInvariant().Trim();
                            if (DataRepresentations.ContainsKey(perNameKey))
                            {
                                uidString = DataRepresentations[perNameKey].AudienceID;
                            }
                            if (uidString != ImportMessages.UnresolvedId())
                            {
                                // A name resolved here leaves the unresolved list. Its audience id
                                // is joined to InputNames with the lookup separator placed only
                                // between entries, unlike the trailing separator in LookupInput.
                                if (allResolved.Contains(perName))
                                {
                                    allResolved.Remove(perName);
                                }
                                tmpnames.Remove(perName);
                                if (string.IsNullOrEmpty(InputNames))
                                {
                                    InputNames = uidString.Trim();
                                }
                                else
                                {
                                    InputNames = InputNames + ImportMessages.LookupSeparator() + uidString.Trim();
                                }
                            }
                            else
                            {
                                // The Contains check avoids adding a second copy of a name the
                                // first pass already recorded.
                                if (!allResolved.Contains(perName))
                                {
                                    allResolved.Add(perName);
                                }
                            }
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryLookup(), ImportMessages.LogSourceSplitValues(), ImportMessages.AudienceLookupFailed(), ex.Message);
            }
            finally
            {
                namescopy = null;
            }

            try
            {
                // The third pass needs an available term store. An exception from any call aborts
                // the rest of this loop, leaving the remaining names as the first two passes
                // classified them.
                if (TermStore != null && TermStore.IsAvailable)
                {
                    namescopy = tmpnames.ToArray();
                    foreach (string perName in namescopy)
                    {
                        string uidString = ImportMessages.UnresolvedId();
                        if (!perName.Trim().Equals(string.Empty))
                        {
                            // ResolveLoginName receives the trimmed name; a null or empty answer
                            // counts as unresolved and keeps the name in allResolved.
                            uidString = TermStore.ResolveLoginName(perName.Trim());
                            if (!string.IsNullOrEmpty(uidString))
                            {
                                // When the resolved value starts with the claims prefix, compared
                                // ignoring case, its first seven characters are cut off before
                                // use.
                                if (uidString.StartsWith(ImportMessages.ClaimsPrefix(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    uidString = uidString.Substring(7);
                                }
                                try
                                {
                                    // When the connection reports major version 14 and the
                                    // exporter is not a remote proxy, the trimmed input name
                                    // replaces the resolved login. If the version check throws, it
                                    // is logged and the resolved value is kept.
                                    if (Session.GetConnection().GetVersionInfo().GetMajorVersion() == 14 && !IsRemoteProxy)
                                    {
                                        uidString = perName.Trim();
                                    }
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryVersion(), ImportMessages.LogSourceSplitValues(), ImportMessages.VersionCheckFailed(), ex.Message);
                                }
                                if (allResolved.Contains(perName))
                                {
                                    allResolved.Remove(perName);
                                }
                                tmpnames.Remove(perName);
                                if (string.IsNullOrEmpty(ExpandedInput))
                                {
                                    ExpandedInput = uidString.Trim();
                                }
                                else
                                {
                                    // Entries in this group are joined with the multi-value
                                    // separator rather than the lookup separator used by the other
                                    // two groups.
                                    ExpandedInput = ExpandedInput + ImportMessages.MultiValueSeparator() + uidString.Trim();
                                }
                            }
                            else
                            {
                                if (!allResolved.Contains(perName))
                                {
                                    allResolved.Add(perName);
                                }
                            }
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryLookup(), ImportMessages.LogSourceSplitValues(), ImportMessages.LoginLookupFailed(), ex.Message);
            }
            finally
            {
                namescopy = null;
            }

            // taxonomyNames always has three groups in fixed order: audience ids, term-store
            // logins, then user lookups, separated by the group separator even when a group is
            // empty. For example, "a;b;c" where a is a user, b maps to audience id X and c matches
            // nothing, with no term store, gives X, separator, separator, a plus lookup separator;
            // the method returns "c".
            taxonomyNames = string.Empty;

            if (!string.IsNullOrEmpty(InputNames))
            {
                taxonomyNames = taxonomyNames + InputNames;
            }

            taxonomyNames = taxonomyNames + ImportMessages.GroupSeparator();

            if (!string.IsNullOrEmpty(ExpandedInput))
            {
                taxonomyNames = taxonomyNames + ExpandedInput;
            }

            taxonomyNames = taxonomyNames + ImportMessages.GroupSeparator();

            if (!string.IsNullOrEmpty(LookupInput))
            {
                taxonomyNames = taxonomyNames + LookupInput;
            }


            // The returned names are those no pass resolved, joined with the unresolved separator.
            // An empty string means every non-blank name was resolved, or the input could not be
            // split.
            return string.Join(ImportMessages.UnresolvedSeparator(), allResolved.ToArray());

        }

        /// <summary>
        /// Resolves a taxonomy value for one field row and writes the results onto the document.
        /// Returns the error text from ResolveLookupValue, which is empty when resolution succeeded
        /// or the input was blank. Later exceptions are only logged, so the returned text does not
        /// reflect them.
        /// </summary>
        internal string ApplyResolvedValue(DocumentItem doc, CacheKey row, string fieldName, out string newFieldName)
        {

            String ret = null;
            DocumentItem _doc = null;
            CacheKey _row = null;
            newFieldName = string.Empty;
            string lookupWithIDInDashFormat = string.Empty;

            ContentMigrationHandler.FolderSettings taxonomyDocValues = null;
            try
            {
                _doc = doc;
                _row = row;
                lookupWithIDInDashFormat = fieldName;
                // fieldName is the raw qualified input. ResolveLookupValue parses it, may serve it
                // from the taxonomy cache, and fills newFieldName and taxonomyDocValues.
                ret = ResolveLookupValue(_row, lookupWithIDInDashFormat, out newFieldName, out taxonomyDocValues);

                lookupWithIDInDashFormat = string.Empty;

                // Every write below depends on taxonomyDocValues being returned; without it the
                // document is left unchanged.
                if (taxonomyDocValues != null)
                {
                    // The prefixed new field name goes into the field named by the row's internal
                    // name. That name is first converted with GetRpcInternalName when the row's
                    // table uses naming mode 1.
                    lookupWithIDInDashFormat = ImportMessages.TaxonomyFieldPrefix() + newFieldName;
                    string lookupFieldNameWithoutInternalSuffix = _row.GetInternalName();
                    if (_row.GetTable() != null && _row.GetTable().GetNamingMode() == 1)
                    {
                        lookupFieldNameWithoutInternalSuffix = Pelvera.Windows.Application.Text.RpcText.GetRpcInternalName(_row.GetInternalName());
                    }
                    WriteFieldValue(_doc, lookupFieldNameWithoutInternalSuffix, lookupWithIDInDashFormat);
                    lookupWithIDInDashFormat = null;

                    // Each term is checked twice. It is compared with the row's value label to set
                    // the row's own field, and with the row's related-column map to pass the term
                    // value to a second row.
                    foreach (ContentMigrationHandler.ResolveResponseItem term in taxonomyDocValues.Terms)
                    {
                        // Labels are compared ignoring case. Each matching term writes again to
                        // the same field, so when several terms share the label, the last one
                        // wins.
                        if (string.Equals(term.Label, _row.GetValueLabel(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            newFieldName = term.Value;
                            // An exact ContentRecord document gets the bare term value. Other
                            // documents get it bare only for version families after SP2010, and
                            // prefixed otherwise.
                            if (typeof(ContentRecord).Equals(_doc.GetType()))
                            {
                                lookupWithIDInDashFormat = newFieldName;
                            }
                            else if ((int)_row.GetTable().GetConnection().RequestManager.GetVersionFamily() > (int)SPVersionFamily.SP2010) // From SharePoint 2013, we must skip for prefix letter (C0de_;#xxxx)
                            {
                                lookupWithIDInDashFormat = newFieldName;
                            }
                            else
                            {
                                lookupWithIDInDashFormat = ImportMessages.TaxonomyFieldPrefix() + newFieldName;
                            }
                            WriteFieldValue(_doc, _row.GetFieldName(), lookupWithIDInDashFormat);
                        }

                        // Related columns are keyed by the URL-encoded label, so a label with
                        // spaces or symbols is found only in encoded form; the mapped value is the
                        // field name of another row.
                        String curLabel = HttpUtility.UrlEncode(term.Label);
                        if (_row.GetRelatedColumns().ContainsKey(curLabel))
                        {
                            string idvalue = string.Empty;
                            string wssidLabel = string.Empty;
                            wssidLabel = _row.GetRelatedColumns()[curLabel];
                            if (_row.GetTable() != null)
                            {
                                // Searches the same table for a different row whose field name
                                // matches the mapped name, ignoring case, and passes it the term
                                // value through ResolveFieldValue. It stops at the first such row,
                                // and a failure on one row is logged while the search continues.
                                foreach (CacheKey currentRow in _row.GetTable().GetRows())
                                {
                                    try
                                    {
                                        if (!currentRow.Equals(_row) && string.Equals(wssidLabel, currentRow.GetFieldName(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            if (typeof(ContentFile).Equals(_doc.GetType()))
                                            {
                                                ResolveFieldValue(_doc, currentRow, term.Value, out idvalue);
                                            }
                                            else
                                            {
                                                ResolveFieldValue(_doc, currentRow, term.Value, out idvalue);
                                            }
                                            break;
                                        }
                                    }
                                    catch(Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryField(), ImportMessages.LogSourceApplyValue(), ImportMessages.ApplyRelatedFieldFailed(), ex.Message);
                                    }
                                }
                            }
                        }
                    }
                }                
            }
            catch(Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryField(), ImportMessages.LogSourceApplyValue(), ex.Message);
            }
            return ret;
        }

        /// <summary>
        /// Sets a property only when the document's exact runtime type is ContentFile or
        /// ContentItem. A subclass or any other type is silently ignored, and exceptions from
        /// SetProperty reach the caller.
        /// </summary>
        internal void WriteFieldValue(DocumentItem doc, string fieldName, string fieldValue)
        {
            if (typeof(ContentFile).Equals(doc.GetType()))
            {
                ContentFile doc39 = null;
                doc39 = doc as ContentFile;
                doc39.SetProperty(fieldName, fieldValue);
                doc39 = null;
            }
            else if (typeof(ContentItem).Equals(doc.GetType()))
            {
                ContentItem docx = null;
                docx = doc as ContentItem;
                docx.SetProperty(fieldName, fieldValue);
                docx = null;
            }
        }

        /// <summary>
        /// Splits a taxonomy input into a field name and a value, returning false when neither form
        /// applies. The qualified form is tried first; other text is split at its first colon, so
        /// "Owner:Smith:Jr" gives "Owner" and "Smith:Jr". Text without a colon returns false with
        /// both outputs empty, and a null input throws before either try block.
        /// </summary>
        internal static bool TrySplitQualifiedName(String inputValue, out string fieldname, out string fieldValueString)
        {
            bool hr = false;
            fieldname = string.Empty;
            fieldValueString = string.Empty;

            // The qualified form needs the prefix at the start and the marker somewhere in the
            // text, both matched ignoring case; the last marker occurrence is the split point.
            if (inputValue.StartsWith(ImportMessages.QualifiedNamePrefix(), StringComparison.InvariantCultureIgnoreCase) && inputValue.LastIndexOf(ImportMessages.QualifiedNameMarker(), StringComparison.InvariantCultureIgnoreCase) >= 0)
            {
                try
                {
                    int index = inputValue.LastIndexOf(ImportMessages.QualifiedNameMarker(), StringComparison.InvariantCultureIgnoreCase);
                    // The value starts seven characters past the marker, and the name runs from
                    // offset seven up to the marker. If the marker begins before offset seven, the
                    // name's Substring throws after the value was set, so the method returns false
                    // while fieldValueString still holds text.
                    fieldValueString = inputValue.Substring(index + 7);
                    fieldname = inputValue.Substring(7, index - 7);
                    hr = true;
                }
                catch(Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryTaxonomy(), ImportMessages.LogSourceSplitName(), ImportMessages.SplitQualifiedNameFailed(), ex.Message);
                }
                
            }
            else
            {
                try
                {
                    int index = inputValue.IndexOf(':');
                    if (index > -1)
                    {
                        fieldname = inputValue.Substring(0, index);
                        fieldValueString = inputValue.Substring(index + 1);
                        hr = true;
                    }
                }
                catch(Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryTaxonomy(), ImportMessages.LogSourceSplitName(), ImportMessages.SplitPlainNameFailed(), ex.Message);
                }
            }
            return hr;
        }

        /// <summary>
        /// Looks up taxonomy values for a qualified input and returns an error message, where empty
        /// means success or a blank input. Results are cached per exporter in
        /// _taxoFieldName2TaxoFieldValue, keyed by the full input string, so repeated values skip
        /// the term-store call. Rejected lookups are not cached and are retried on every call.
        /// </summary>
        internal string ResolveLookupValue(CacheKey row, String inputKey, out string newFieldName, out ContentMigrationHandler.FolderSettings taxonomyDocValues)
        {
            string errString = string.Empty;
            string fieldName;
            string fieldValueString;               
            CacheEntry rowReference = null;
            newFieldName = string.Empty;
            taxonomyDocValues = null;
            try
            {
                // Null or whitespace input skips all work and returns no error, with
                // taxonomyDocValues null and newFieldName empty.
                if ((inputKey != null) && (inputKey.Trim() != string.Empty))
                {
                    if ((TermStore != null) && (TermStore.IsAvailable))
                    {
                        if (TrySplitQualifiedName(inputKey, out fieldName, out fieldValueString))
                        {
                            // A cache hit copies the stored field name and values and logs the hit
                            // together with the input key.
                            if (_taxoFieldName2TaxoFieldValue != null && _taxoFieldName2TaxoFieldValue.ContainsKey(inputKey))
                            {

                                rowReference = _taxoFieldName2TaxoFieldValue[inputKey];
                                newFieldName = rowReference.FieldName;
                                taxonomyDocValues = rowReference.Values;

                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryTaxonomy(), ImportMessages.LogSourceResolveLookup(), ImportMessages.LookupFoundInCache(), inputKey);

                            }
                            else
                            {
                                // The term store receives the site URL, list id and row field
                                // name, plus the name and value parsed from the input. errString
                                // is an out parameter the term store may fill with its own reason.
                                taxonomyDocValues = TermStore.GetFieldValueAsTaxonomyValues(row.GetTable().GetConnection().GetSiteUrl(), row.GetTable().GetListId().ToString(), row.GetFieldName(), fieldName, fieldValueString, out errString);
                                // A result counts only when term set id, term store id and new
                                // field name are all present, and only then is it cached. The
                                // ContainsKey check keeps a second insert of the same key from
                                // throwing.
                                if (taxonomyDocValues != null && taxonomyDocValues.TermSetId != null && taxonomyDocValues.TermStoreId != null && taxonomyDocValues.NewFieldName != null)
                                {
                                    newFieldName = taxonomyDocValues.NewFieldName;
                                    if (_taxoFieldName2TaxoFieldValue == null)
                                    {
                                        _taxoFieldName2TaxoFieldValue = new Dictionary<string, CacheEntry>();
                                    }
                                    if ((_taxoFieldName2TaxoFieldValue != null) && (!_taxoFieldName2TaxoFieldValue.ContainsKey(inputKey)))
                                    {
                                        _taxoFieldName2TaxoFieldValue.Add(inputKey, new CacheEntry(newFieldName, taxonomyDocValues));
                                    }
                                }
                                else
                                {
                                    // On rejection, the term store's own message is wrapped with
                                    // the row's display name.
                                    errString = ImportMessages.TaxonomyResolveFailedPrefix() + row.GetDisplayName() + ImportMessages.TaxonomyResolveFailedMiddle() + errString + ImportMessages.TaxonomyResolveFailedSuffix();
                                }
                            }
                        }
                        else
                        {
                            errString = ImportMessages.InvalidTaxonomyValuePrefix() + row.GetDisplayName() + ImportMessages.InvalidTaxonomyValueSuffix();
                        }
                    }
                    else
                    {
                        errString = ImportMessages.TaxonomyUnavailablePrefix() + row.GetDisplayName() + ImportMessages.InvalidTaxonomyValueSuffix();
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception clears newFieldName and returns the exception message as the error
                // text.
                newFieldName = string.Empty;
                errString = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryTaxonomy(), ImportMessages.LogSourceResolveLookup(), ImportMessages.ResolveLookupFailed(), ex.Message);
            }
            return errString;
        }

        /// <summary>
        /// Passes its argument to the term store's full-name lookup and returns the result. It
        /// returns an empty string when the term store is missing or unavailable, or when the
        /// lookup throws, which is only logged.
        /// </summary>
        internal string GetProviderValue(string siteUrl)
        {
            string fullName = string.Empty;
            try
            {
                if (TermStore != null && TermStore.IsAvailable)
                {
                    fullName = TermStore.FindFullNameFromLoginName(siteUrl);
                }
            }
            catch(Exception ex)
            {
               ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryField(), ImportMessages.LogSourceProviderValue(), ImportMessages.ProviderValueFailed(), ex.Message);
            }
            return fullName;
        }

        /// <summary>
        /// Asks the BDC resolver web service for the identifier matching a field of the row's list
        /// against an associated list, and returns that identifier's value or an empty string.
        /// </summary>
        internal string ResolveBdcIdentifier(CacheKey row, String associatedListName, String fieldName)
        {
            BDCFieldsResolver bDCFieldsResolver = null;
            ResolveResult resolveResult = null;
            String resolvedBDCListFieldIdentity = string.Empty;
            try
            {
                bDCFieldsResolver = new BDCFieldsResolver();
                // The service address is the session connection's site URL plus the resolver path,
                // and the call authenticates with the connection's request-manager credentials.
                bDCFieldsResolver.Url = Session.GetConnection().GetSiteUrl() + ImportMessages.BdcResolverServicePath();
                bDCFieldsResolver.Credentials = Session.GetConnection().RequestManager.GetCredentials();
                resolveResult = bDCFieldsResolver.Resolve(row.GetWebUrl(), row.GetListName(), fieldName, associatedListName);

                // A unique match and a multiple match both yield the single Identifier the result
                // carries; any other status leaves the empty string.
                if (resolveResult.Status == ResolveStatus.UniqueMatch || resolveResult.Status == ResolveStatus.MultipleMatch)
                {
                    resolvedBDCListFieldIdentity = resolveResult.Identifier.Value;
                }                
            }
            catch(Exception ex)
            {
                // An exception, including one from a null result, is logged and the empty string
                // is returned. The finally block disposes the proxy on both paths.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryField(), ImportMessages.LogSourceBdcIdentifier(), ex.Message);
            }
            finally
            {
                if (bDCFieldsResolver != null)
                {
                    bDCFieldsResolver.Dispose();
                    bDCFieldsResolver = null;
                }
            }
            return resolvedBDCListFieldIdentity;
        }

        /// <summary>
        /// Sets a document property like WriteFieldValue, matching only the exact ContentFile or
        /// ContentItem types. It reads the document mode first so a failure can be logged with
        /// mode, field name and value instead of propagating.
        /// </summary>
        internal void SetFieldValue(DocumentItem doc, Pelvera.SharePoint.Remoting.SPVersionFamily spversion, String fieldName, String fieldValue)
        {
            string docmode = string.Empty;
            try
            {
                if (typeof(ContentFile).Equals(doc.GetType()))
                {
                    ContentFile doc39 = null;
                    doc39 = doc as ContentFile;
                    docmode = doc39.GetMode();
                    doc39.SetProperty(fieldName, fieldValue);
                    doc39 = null;
                }
                else if (typeof(ContentItem).Equals(doc.GetType()))
                {
                    ContentItem docx = null;
                    docx = doc as ContentItem;
                    docmode = docx.GetMode();
                    docx.SetProperty(fieldName, fieldValue);
                    docx = null;
                }

            }
            catch(Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryBdc(), ImportMessages.SetFieldValueFailed(), docmode, fieldName, fieldValue, ex.Message);
            }
        }

        /// <summary>
        /// Method to take the value of lookup field from the columns and rows
        /// </summary>
        /// <param name="doc">The doc parameter</param>
        /// <param name="row">The Row Parameter</param>
        /// <param name="lookupNames">The lookup names parameter</param>
        internal string ResolveFieldText(DocumentItem doc, CacheKey row, string lookupNames, out string newFieldName)
        {
           // Resolves the text of a single- or multi-term field into term identifiers and writes
           // both the field and its note field. Returns an error message that is empty on full
           // success or for any other field type, which is left untouched. newFieldName carries
           // the label-and-id text written to the note field.
           int tempSize = 100;
           string errString = string.Empty;
           DocumentItem _doc = null;
           CacheKey _row = null;

           string fieldIdentifierString = string.Empty;
           string fieldValue = lookupNames;  
                     
           newFieldName = string.Empty;

           // NotResolved gathers values with invalid term paths, and wrongentries gathers values
           // that were simply not found; only the multi-term branch fills NotResolved.
           string NotResolved = string.Empty;
           string wrongentries = string.Empty;

            try
           {
               _doc = doc;
               _row = row;
               fieldValue = lookupNames;
               // The row must have a table with a connection and request manager. If any is
               // missing, the outer catch logs it and an empty error is returned.
               Pelvera.SharePoint.Remoting.SPVersionFamily pSpVersion = _row.GetTable().GetConnection().RequestManager.GetVersionFamily();
               string fieldType = _row.GetFieldType();
               if (fieldType == ImportMessages.SingleTermFieldType())
               {
                   if (!string.IsNullOrEmpty(fieldValue))
                   {
                       String trimValues = string.Empty;
                       int index = -1;

                       try
                       {

                           tempSize = _row.GetTable().GetPageSize();
                           trimValues = fieldValue.Trim();
                           fieldValue = string.Empty;
                           // A semicolon after the first character means several values; the value
                           // is rejected without any lookup.
                           if (trimValues.IndexOf(';') > 0)
                           {
                               errString = ImportMessages.MultipleValuesNotAllowedPrefix() + _row.GetDisplayName() + ImportMessages.FieldMessageSuffix();
                           }
                           else if (_row != null)
                           {
                               #region BDCFieldsManager

                               // If the term is already resolved, it will be available in the cache, skip the expensive term resolution process. 

                               CacheKey.TermInfo.TermReference listField = _row.GetCachedTerm(trimValues);

                               // The row's cached term is tried first, and FindTermReference runs
                               // only on a cache miss when the row can resolve terms. An invalid
                               // path and any other exception each set their own error text.
                               if (listField == null && _row.CanResolveTerms())
                               {
                                   try
                                   {
                                       listField = FindTermReference(_row, trimValues);
                                   }
                                   catch (InvalidTermPathException)
                                   {
                                       //Cannot Resolve The identifier
                                       listField = null;
                                       errString = ImportMessages.InvalidTermPathPrefix() + trimValues + ImportMessages.InvalidTermPathSuffix();
                                   }
                                   catch (Exception ex)
                                   {
                                       listField = null;
                                       errString = ex.Message;
                                   }
                               }
                               if (listField != null)
                               {
                                   // newFieldName is label, path separator, id. index stays -1 in
                                   // this branch, so fieldIdentifierString becomes -1, value
                                   // delimiter, then that same label-and-id text.
                                   newFieldName = listField.Label + ImportMessages.TermPathSeparator() + listField.Id;
                                   fieldIdentifierString = index + ImportMessages.ValueDelimiter() + newFieldName;
                                   if (string.IsNullOrEmpty(fieldIdentifierString))
                                   {
                                       fieldValue = trimValues;
                                   }
                                   else
                                   {
                                       fieldValue = fieldIdentifierString;
                                   }
                               }
                               else if (string.IsNullOrEmpty(errString))
                               {
                                   // A term that was neither found nor raised an error produces
                                   // the not-found message naming the value and the row's display
                                   // name.
                                   wrongentries = trimValues;
                                   errString = ImportMessages.TermNotFoundPrefix() + wrongentries + ImportMessages.TermNotFoundMiddle() + _row.GetDisplayName() + ImportMessages.TermNotFoundSuffix();
                               }

                               // Both writes happen only when there is no error: the identifier
                               // text goes to the field and the label-and-id text to the row's
                               // note field. SetFieldValue logs its own failures.
                               if (string.IsNullOrEmpty(errString) && !string.IsNullOrEmpty(fieldIdentifierString))
                               {
                                   try
                                   {
                                       SetFieldValue(_doc, pSpVersion, _row.GetFieldName(), fieldIdentifierString);
                                       SetFieldValue(_doc, pSpVersion, _row.GetNoteFieldName(), newFieldName);
                                   }
                                   catch (Exception exx)
                                   {
                                       ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryBdc(), ImportMessages.LogSourceResolveFieldText(), ImportMessages.UpdateSingleTermFailed(), _row.GetDisplayName(), exx.Message);
                                   }
                               }

                               #endregion BDCFieldsManager
                           }
                           else
                           {
                               errString = ImportMessages.InvalidFieldPrefix() + _row.GetDisplayName() + ImportMessages.FieldMessageSuffix();
                           }
                       }
                       catch (Exception ex)
                       {
                           // Any failure inside the single-term branch is logged, and errString
                           // keeps whatever had been set before it.
                           fieldValue = trimValues;
                           ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryBdc(), ImportMessages.LogSourceResolveFieldText(), ex.Message);
                       }
                   }
               }
               else if (fieldType == ImportMessages.MultiTermFieldType())
               {
                   if (!string.IsNullOrEmpty(fieldValue))
                   {
                       String fieldStringTrim = string.Empty;
                       string tmpValue = string.Empty;
                       int fieldIndex = -1;
                      
                       try
                       {
                           tempSize = _row.GetTable().GetPageSize();
                           fieldStringTrim = fieldValue.Trim();
                           fieldValue = string.Empty;
                           if (_row != null)
                           {

                               // Values are split on semicolons with empty entries dropped, so
                               // "A;;B;" yields two values. Each value is resolved on its own, and
                               // failures are collected rather than ending the loop.
                               String[] arrfieldName = fieldStringTrim.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
                               if (arrfieldName != null)
                               {
                                   foreach (string singleValue in arrfieldName)
                                   {
                                       CacheKey.TermInfo.TermReference listField = null;
                                       // The keywords field, compared ignoring case, is resolved
                                       // through the connection's LookupTerm with the row's term
                                       // store and term set. The term set id must parse as a Guid,
                                       // or the branch catch ends processing for all values.
                                       if (string.Equals(_row.GetFieldName(), ImportMessages.KeywordsFieldName(), StringComparison.InvariantCultureIgnoreCase))
                                       {
                                           listField = _row.GetList().GetConnection().LookupTerm(_row.GetTermStoreId(), singleValue, new Guid(_row.GetTermSetId()));
                                           if (listField == null && TermStore != null && TermStore.IsAvailable)
                                           {
                                               // The fallback searches the term store by the last
                                               // path segment, limited to the table's page size. A
                                               // value containing a path separator must match a
                                               // candidate's full path, with list separators turned
                                               // into path separators; otherwise it must match the
                                               // label. Both comparisons ignore case, and the first
                                               // match wins.
                                               tmpValue = singleValue.Trim();
                                               tmpValue = tmpValue.Substring(tmpValue.LastIndexOf(ImportMessages.TermPathSeparator()) + 1).Trim();
                                               TermDetails[] availableTerms = TermStore.GetMultipleTermDetailsFromTermNameUtilizingAvailability(_row.GetTable().GetListId(), _row.GetTermStoreId(), tmpValue, tempSize);
                                               TermDetails matchedTerm = null;
                                               if (availableTerms != null && availableTerms.Length > 0)
                                               {
                                                   if (singleValue.Contains(ImportMessages.TermPathSeparator()))
                                                   {
                                                       foreach (TermDetails perTerm in availableTerms)
                                                       {
                                                           if (string.Equals(perTerm.TermPath.Replace(ImportMessages.TermListSeparator(), ImportMessages.TermPathSeparator()).Trim(), singleValue.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                           {
                                                               matchedTerm = perTerm;
                                                               break;
                                                           }
                                                       }
                                                   }
                                                   else
                                                   {
                                                       foreach (TermDetails perTerm in availableTerms)
                                                       {
                                                           if (string.Equals(perTerm.TermLabel.Trim(), singleValue.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                           {
                                                               matchedTerm = perTerm;
                                                               break;
                                                           }
                                                       }
                                                   }
                                               }
                                               if (matchedTerm != null)
                                               {
                                                   // A matched entry is wrapped into a TermReference
                                                   // from its label, GUID and path, so it joins the
                                                   // same accumulation as cached terms.
                                                   listField = new CacheKey.TermInfo.TermReference(matchedTerm.TermLabel, matchedTerm.TermGUID, matchedTerm.TermPath);
                                               }
                                           }
                                       }
                                       else
                                       {
                                           // Other fields use the same
                                           // cache-then-FindTermReference order as the single-term
                                           // branch, but an invalid path is collected in
                                           // NotResolved instead of ending the loop.
                                           listField = _row.GetCachedTerm(singleValue);

                                           if (listField == null && _row.CanResolveTerms())
                                           {
                                               try
                                               {
                                                   listField = FindTermReference(_row, singleValue);
                                               }
                                               catch (InvalidTermPathException)
                                               {
                                                   listField = null;
                                                   NotResolved = NotResolved + singleValue + ImportMessages.TermListSeparator();
                                               }
                                               catch (Exception ex)
                                               {
                                                   listField = null;
                                                   errString = ex.Message;
                                               }
                                           }
                                       }
                                       if (listField != null)
                                       {
                                           // Each resolved term appends to both strings using the
                                           // configured formats. The list separator precedes every
                                           // newFieldName entry except the first, and the value
                                           // delimiter does the same for fieldIdentifierString.
                                           // fieldIndex stays -1 for every entry.
                                           newFieldName = newFieldName + string.Format(ImportMessages.TermValueFormat(), string.IsNullOrWhiteSpace(newFieldName) ? "" : ImportMessages.TermListSeparator(), listField.Label, listField.Id);
                                           fieldIdentifierString = fieldIdentifierString + string.Format(ImportMessages.TermIdentifierFormat(), string.IsNullOrWhiteSpace(fieldIdentifierString) ? "" : ImportMessages.ValueDelimiter(), fieldIndex, listField.Label, listField.Id);
                                           if (string.IsNullOrEmpty(fieldIdentifierString))
                                           {
                                               fieldValue = fieldStringTrim;
                                           }
                                           else
                                           {
                                               fieldValue = fieldIdentifierString;
                                           }
                                       }
                                       else if (string.IsNullOrEmpty(errString))
                                       {
                                           // Values are recorded as missing only while errString
                                           // is empty, so after a generic lookup exception later
                                           // misses are not listed.
                                           wrongentries = wrongentries + singleValue + ImportMessages.TermListSeparator();
                                       }
                                   }
                               }

                               // Resolved terms are written before the partial-failure messages
                               // are set below, so a value with some good and some bad terms still
                               // writes the good ones. A generic exception message in errString
                               // blocks the write.
                               if (string.IsNullOrEmpty(errString) && !string.IsNullOrEmpty(fieldIdentifierString))
                               {
                                   try
                                   {
                                       SetFieldValue(_doc, pSpVersion, _row.GetFieldName(), fieldIdentifierString);
                                       SetFieldValue(_doc, pSpVersion, _row.GetNoteFieldName(), newFieldName);
                                   }
                                   catch (Exception exa)
                                   {
                                       ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryBdc(), ImportMessages.LogSourceResolveFieldText(), ImportMessages.UpdateMultiTermFailed(), _row.GetDisplayName(), exa.Message);
                                   }
                               }

                               // Invalid paths take priority over missing terms, and either
                               // message replaces any earlier error text. Both end with the
                               // collected values, each followed by the list separator.
                               if (!string.IsNullOrEmpty(NotResolved))
                               {                                                                              
                                   errString = ImportMessages.PartialTermsPrefix() + _row.GetDisplayName() + ImportMessages.InvalidTermPathsMiddle() + NotResolved;
                               }
                               else if (!string.IsNullOrEmpty(wrongentries))
                               {
                                   errString = ImportMessages.PartialTermsPrefix() + _row.GetDisplayName() + ImportMessages.MissingTermsMiddle() + wrongentries;
                               }
                           }
                           else
                           {
                               errString = ImportMessages.InvalidFieldPrefix() + _row.GetDisplayName() + ImportMessages.FieldMessageSuffix();
                           }
                       }
                       catch (Exception ex)
                       {
                           // Any failure in the multi-term branch is logged; fieldValue falls back
                           // to the trimmed input and errString keeps its last value.
                           fieldValue = fieldStringTrim;
                           ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryBdc(), ImportMessages.LogSourceResolveFieldText(), ex.Message);
                       }
                   }
               }
           }
           catch (Exception ex)
           {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryBdc(), ImportMessages.LogSourceResolveFieldText(), ex.Message);
           }
            
           return errString;
        }
        
        /// <summary>
        /// Finds the term details matching a field value by searching the term store for the
        /// value's last path segment. For a plain label, the first candidate returned wins. For a
        /// path, a candidate wins when its parent path equals the text before the last separator.
        /// Returns null when the term store is unavailable, nothing matches, or the search throws.
        /// </summary>
        private TermDetails FindTermDetails(CacheKey row, string fldValue, int size)
        {
            String tempFieldValue = string.Empty;
            bool CompleteValuePresent = false;
            TermDetails termDetails = null;

            string CompletePath = string.Empty;
            string LeastNode = string.Empty;
            string currentNode = string.Empty;

            try
            {
                if (TermStore != null && TermStore.IsAvailable)
                {
                    tempFieldValue = fldValue.Trim();
                    CompletePath = tempFieldValue;
                    // CompletePath receives the text after the last separator and LeastNode the
                    // trimmed text before it. A value without a separator is searched as a whole.
                    if (tempFieldValue.IndexOf(ImportMessages.TermPathSeparator()) >= 0)
                    {
                        CompleteValuePresent = true;
                        int _index = tempFieldValue.LastIndexOf(ImportMessages.TermPathSeparator());
                        if (_index > -1)
                        {
                            CompletePath = tempFieldValue.Substring(_index + 1);
                            LeastNode = tempFieldValue.Substring(0, _index).Trim();
                        }
                    }
                    TermDetails[] _termDetails = TermStore.GetMultipleTermDetailsFromTermNameUtilizingAvailability(row.GetTable().GetListId(), row.GetTermStoreId(), CompletePath, size);
                    if (_termDetails != null && _termDetails.Length > 0)
                    {
                        if (CompleteValuePresent)
                        {
                            String curVal;
                            int curIndex;
                            foreach (TermDetails perTerm in _termDetails)
                            {
                                curVal = string.Empty;
                                currentNode = string.Empty;
                                try
                                {
                                    if (perTerm != null)
                                    {
                                        curVal = perTerm.TermPath.Replace(ImportMessages.TermListSeparator(), ImportMessages.TermPathSeparator()).Trim();
                                        curIndex = curVal.LastIndexOf(ImportMessages.TermPathSeparator());
                                        if (curIndex > -1)
                                        {
                                            // When LeastNode starts with the row's term set name
                                            // and a separator, that name is prefixed to the
                                            // candidate's parent path so both sides compare in the
                                            // same form. For input Set, Parent, Leaf joined by the
                                            // separator, the search uses Leaf, LeastNode is
                                            // Set-separator-Parent, and a candidate with path
                                            // Parent then Leaf matches.
                                            if (LeastNode.StartsWith(row.GetTermSetName() + ImportMessages.TermPathSeparator(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                currentNode = row.GetTermSetName() + ImportMessages.TermPathSeparator() + curVal.Substring(0, curIndex).Trim();
                                            }
                                            else
                                            {
                                                currentNode = curVal.Substring(0, curIndex).Trim();
                                            }
                                        }
                                        else
                                        {
                                            // A candidate path without a separator is a top-level
                                            // term, so its parent is taken to be the term set name
                                            // itself.
                                            currentNode = row.GetTermSetName();
                                        }
                                    }
                                    if (currentNode.Equals(LeastNode, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        termDetails = perTerm;
                                        break;
                                    }
                                }
                                catch(Exception ex)
                                {
                                    // An error on one candidate is logged with the input value,
                                    // and the search moves on to the next candidate.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryTermDetails(), ImportMessages.LogSourceFindTermDetails(), ImportMessages.MatchTermPathFailed(), fldValue, ex.Message);
                                }
                            }
                        }
                        else
                        {
                            termDetails = _termDetails[0];
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                termDetails = null;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogCategoryTermDetails(), ImportMessages.LogSourceFindTermDetails(), fldValue, ex.Message);
            }
            return termDetails;
        }
        #endregion ExtraProperty Methods

        #endregion Private Methods
    }
}
