/*
 * Turns text values for single-valued and multi-valued managed metadata fields into term labels
 * paired with GUIDs, then writes them onto a remote list item and returns any error text, with an
 * empty string meaning success. SetMetadataValueForTaxonomy first tries the field's own term
 * lookups and then falls back to CreateUnavailableTermUsingRom, which walks a slash-separated path
 * and adds only the missing tail of terms. Keyword fields also query the `_x64updater` service, as
 * do GetTermDetail and CreateUnavailableTermUsingWS. Resolved fields are recorded in the shared
 * `_unresolvedTaxonomyFields` list. PrepareCAMLQuery builds an equality CAML filter on a reference
 * field's target column.
 */
using System;
using System.Linq;
using Pelvera.DMS;
using Pelvera.DMS.AllList;
using Pelvera.Windows.Application.Logging;
using Pelvera.Dockit.AllList.Updating.ListManagement;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.XPlica.Exporting.SOM;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Taxonomy functions

        /// <summary>
        /// Returns an error string and sets `compiledValue`, which is empty when nothing resolves.
        /// The single-valued path produces Label + FORWARD_SLASH + Guid. The multi-valued path
        /// joins entries with the MMS format and semicolons. On success it writes both the hidden
        /// taxonomy value field and the out-label field of `remoteObject`. A field type that is
        /// neither taxonomy type, or an empty `value`, returns an empty string and writes nothing.
        /// </summary>
        internal string SetMetadataValueForTaxonomy(RemoteListItem remoteObject, Field field, string value, out string compiledValue)
        {
            // Only the multi-valued branch uses this for the row limit of the x64 term query. It
            // is overwritten from the source field before use, so 100 applies only if that read is
            // never reached.
            int rowLimit = 100;
            string compiledErrorValue = string.Empty;
            string formatedOutTermlabelsWithIds = string.Empty;
            string outTermsLabels = string.Empty;
            string unresolvedInvalidTermLabels = string.Empty;

            // Set up front because every path out of the method, including the early returns for
            // other field types, must assign the out parameter.
            compiledValue = string.Empty;

            string fieldTypeName = field.TypeAsString;

            #region single valued taxonomy field

            if (fieldTypeName == Declarations.TAXONOMY_FIELD_TYPE)
            {
                if (!string.IsNullOrEmpty(value))
                {
                    string sValue = string.Empty;

                    int termId = -1;

                    try
                    {
                        // Any exception from here on, including a null `field`, is caught by the
                        // outer handler below. It is logged and not returned as error text.
                        rowLimit = field.ListInfo.SourceField.TaxonomyTermRowLimit;

                        sValue = value.Trim();
                        value = string.Empty;

                        // A semicolon anywhere after the first character marks the input as
                        // several values, which this field type rejects. For example, "A;B" gives
                        // a semicolon index of 1, so it is reported as an error and no lookup is
                        // made.
                        if (sValue.IndexOf(';') > 0)
                        {
                            compiledErrorValue = "Invalid term label : " + field.InternalName + " does not support Multi value type.";
                        }
                        else if (field != null)
                        {
                            //support closed Managed Metadata Field
                            TermDetails termdetails = field.ResolveClosedTermSetTerm(sValue);
                            // Creating a missing term is attempted only when the field both failed
                            // to resolve the label and permits updates with unavailable terms.
                            // Otherwise termdetails stays null and the generic invalid-label
                            // message below applies.
                            if (termdetails == null &&  field.AllowsUnAvailableMetadataTermsUpdation())
                            {
                                try
                                {
                                    // Can throw ExceptionUnSupportedTaxonomyFieldValue when a path
                                    // segment holds one of the characters it rejects. It can throw
                                    // ApplicationException when path lookup or term creation
                                    // fails. Both cases are turned into error text instead of
                                    // escaping.
                                    termdetails = CreateUnavailableTermUsingRom(field, sValue);
                                }
                                catch (ExceptionUnSupportedTaxonomyFieldValue)
                                {
                                    termdetails = null;
                                    compiledErrorValue = "Invalid term label : " + sValue + " : " + "Reason : Pipe character supported by field";
                                }
                                catch (Exception ex)
                                {
                                    termdetails = null;
                                    compiledErrorValue = ex.Message;
                                }
                            }

                            if (termdetails != null)
                            {
                                compiledValue = termdetails.Label + Declarations.FORWARD_SLASH + termdetails.Guid;
                                // `termId` is never changed from -1 in this branch, so the stored
                                // lookup value always starts with "-1;#". For example, label
                                // "North" with GUID g gives compiledValue "North" + FORWARD_SLASH
                                // + "g" and the stored value "-1;#North" + FORWARD_SLASH + "g".
                                formatedOutTermlabelsWithIds = termId + ";#" + compiledValue;

                                if (string.IsNullOrEmpty(formatedOutTermlabelsWithIds))
                                {
                                    value = sValue;
                                }
                                else
                                {
                                    value = formatedOutTermlabelsWithIds;
                                }
                            }
                            else if (string.IsNullOrEmpty(compiledErrorValue))
                            {
                                outTermsLabels = sValue;
                                // This message is built only when no more specific error, such as
                                // one from term creation, has already been recorded.
                                compiledErrorValue = Declarations.ERR_INVALID_TERM_LABEL + outTermsLabels + Declarations.ERR_INVALID_TERM_LABEL_FOR_FIELD + field.InternalName + Declarations.ERR_INVALID_TERM_LABEL_END;
                            }

                            // Writing happens only when there is no error and a formatted value
                            // exists, so a failed lookup leaves the remote item untouched.
                            if (string.IsNullOrEmpty(compiledErrorValue) && !string.IsNullOrEmpty(formatedOutTermlabelsWithIds))
                            {
                                try
                                {
                                    // With the -1 id the field is added to the shared unresolved
                                    // list, and the Contains check keeps it from being added twice
                                    // across items.
                                    if (termId == -1 && !_unresolvedTaxonomyFields.Contains(field))
                                        _unresolvedTaxonomyFields.Add(field);
                                    // The hidden taxonomy value field gets the "-1;#..." form and
                                    // the out-label field gets the plain Label/Guid form. Both
                                    // calls share one try, so if the first throws, the second is
                                    // skipped.
                                    SetTaxonomyValue(remoteObject, field.TaxonomyFieldValueInternalName, formatedOutTermlabelsWithIds);
                                    SetTaxonomyValue(remoteObject, field.OutTermLabelInternalName, compiledValue);
                                }
                                catch (Exception ex)
                                {
                                    // A failed write is only logged. The method still returns an
                                    // empty error string, so callers see success.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Declarations.ERR_COMPONENT, Declarations.ERR_SETOUTTARGETFIELDVALUE_WASUNSUCCESSFUL, Declarations.ERR_FAILED_TO_SET_TAXONOMY_VALUE, field.InternalName, ex.Message);
                                }
                            }
                        }
                        else
                        {
                            compiledErrorValue = "Unable to get fieldinfo for the field : " + field.InternalName;
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any unexpected failure is logged here. Whatever error text was built
                        // before the exception is still returned.
                        value = sValue;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Declarations.ERR_SINGLETAXONOMYFIELDVALUES, Declarations.ERR_EXCPETIONWASRAISEDWHILESETTINGTAXONOMYVALUE, ex.Message);
                    }
                }
            }
            #endregion
            #region multivalued taxonomy field

            else if (fieldTypeName == Declarations.MULTI_TAXONOMY_FIELD_TYPE)
            {
                if (!string.IsNullOrEmpty(value))
                {
                    string sValue = string.Empty;
                    string labelWithPath = string.Empty;

                    int termId = -1;

                    try
                    {
                        // Read before the null check below. The value caps how many candidate
                        // terms the x64 label query returns for keyword fields.
                        rowLimit = field.ListInfo.SourceField.TaxonomyTermRowLimit;

                        sValue = value.Trim();
                        value = string.Empty;

                        if (field != null)
                        {
                            string[] fieldValues = null; // split values
                            // Empty entries are dropped, so "A;;B;" yields the two labels "A" and
                            // "B". Each label is resolved on its own, and the results are
                            // accumulated.
                            fieldValues = sValue.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);

                            foreach (string splitedtaxonomyFieldValue in fieldValues)
                            {
                                TermDetails termdetails = null;

                                // Fields whose hidden value column is "Keywords", compared without
                                // regard to case, resolve against the default keyword term store.
                                // All other fields use the closed term set path further down.
                                if (string.Equals(field.TaxonomyFieldValueInternalName, "Keywords", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // The first attempt is the site's default keyword store,
                                    // matched on label, the field's LCID and the field's term
                                    // store id. The id string is parsed into a Guid here, so a
                                    // malformed id throws and is caught by the outer handler.
                                    termdetails = field.Site.TermStoreManager.DefaultKeywordTermStore.GetTermByLabel(field.CultureLCID, splitedtaxonomyFieldValue, new Guid(field.MMSWSS_TermStoreId));

                                    if (termdetails == null)
                                    {
                                        // The external x64 query is used only when the updater
                                        // exists and reports that it can update system metadata.
                                        if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                                        {
                                            // get all terms by label for the given termStoreId and termStoreLCID.
                                            Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails[] termDetails = _x64updater.GetTermsByLabel(field.ListInfo.Web.TargetDetails.TempSite.TermStoreManager.DefaultKeywordTermStore.Guid, field.CultureLCID, splitedtaxonomyFieldValue, rowLimit);

                                            Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails termToBeAdded = null;
                                            if (termDetails != null && termDetails.Length > 0)
                                            {
                                                // A label that contains the separator is treated as
                                                // a path and compared against each candidate's full
                                                // TermPath. TermPath uses semicolons, so they are
                                                // converted to the separator first. Labels without a
                                                // separator are compared against TermLabel only.
                                                if (splitedtaxonomyFieldValue.Contains(Declarations.FORWARD_SLASH))
                                                {
                                                    foreach (Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails term in termDetails)
                                                    {
                                                        // The comparison ignores case and surrounding
                                                        // spaces, and the first candidate that matches wins.
                                                        // For example, "Region/North" matches a TermPath of
                                                        // "Region;North".
                                                        if (string.Equals(term.TermPath.Replace(Declarations.SEMICOLON, Declarations.FORWARD_SLASH).Trim(), splitedtaxonomyFieldValue.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            termToBeAdded = term;
                                                            break;
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    foreach (Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails term in termDetails)
                                                    {
                                                        if (string.Equals(term.TermLabel.Trim(), splitedtaxonomyFieldValue.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            termToBeAdded = term;
                                                            break;
                                                        }
                                                    }
                                                }
                                            }

                                            // The service's term type is copied into the local
                                            // TermDetails type so the rest of the loop handles one
                                            // type only.
                                            if (termToBeAdded != null)
                                                termdetails = new TermDetails(termToBeAdded.TermLabel, termToBeAdded.TermGUID, termToBeAdded.TermPath);
                                        }

                                        if (termdetails == null)
                                        {
                                            // If the lookup and the x64 query both fail, the
                                            // keyword store tries to add the label and resolve it
                                            // in one step.
                                            termdetails = field.Site.TermStoreManager.DefaultKeywordTermStore.AddTermAndResolve(splitedtaxonomyFieldValue);
                                        }

                                        if (termdetails == null)
                                        {
                                            if (field.AllowsUnAvailableMetadataTermsUpdation())
                                            {
                                                try
                                                {
                                                    // As a last resort the term is created through the
                                                    // path walk. The term store cache is then refreshed
                                                    // so that the label lookup below can see a term
                                                    // created without details returned.
                                                    termdetails = CreateUnavailableTermUsingRom(field, splitedtaxonomyFieldValue);
                                                    field.Site.TermStoreManager.RefreshCache();

                                                    if (termdetails == null)
                                                    {
                                                        termdetails = field.Site.TermStoreManager.DefaultKeywordTermStore.GetTermByLabel(field.CultureLCID, splitedtaxonomyFieldValue, new Guid(field.MMSWSS_TermStoreId));
                                                    }

                                                    if (termdetails != null)
                                                    {
                                                        // A term found by either route is saved into the
                                                        // keyword store.
                                                        field.Site.TermStoreManager.DefaultKeywordTermStore.SaveTerm(termdetails);
                                                    }
                                                }
                                                catch (ExceptionUnSupportedTaxonomyFieldValue)
                                                {
                                                    termdetails = null;
                                                    // Labels with rejected characters are collected,
                                                    // each followed by SEMICOLON. After the loop they
                                                    // take precedence over plain unresolved labels in
                                                    // the returned error.
                                                    unresolvedInvalidTermLabels = unresolvedInvalidTermLabels + splitedtaxonomyFieldValue + Declarations.SEMICOLON;
                                                }
                                                catch (Exception ex)
                                                {
                                                    termdetails = null;
                                                    // An unexpected failure records its message. From
                                                    // then on, unresolved labels are no longer
                                                    // collected, and the final write is skipped.
                                                    compiledErrorValue = ex.Message;
                                                }
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    // Non-keyword fields try the field's closed term set first,
                                    // then creation through the path walk when the field allows
                                    // unavailable terms, with the same two catch outcomes as the
                                    // keyword path.
                                    termdetails = field.ResolveClosedTermSetTerm(splitedtaxonomyFieldValue);
                                    if (termdetails == null && field.AllowsUnAvailableMetadataTermsUpdation())
                                    {
                                        try
                                        {
                                            termdetails = CreateUnavailableTermUsingRom(field, splitedtaxonomyFieldValue);
                                        }
                                        catch (ExceptionUnSupportedTaxonomyFieldValue)
                                        {
                                            termdetails = null;
                                            unresolvedInvalidTermLabels = unresolvedInvalidTermLabels + splitedtaxonomyFieldValue + Declarations.SEMICOLON;
                                        }
                                        catch (Exception ex)
                                        {
                                            termdetails = null;
                                            compiledErrorValue = ex.Message;
                                        }
                                    }
                                }
                                if (termdetails != null)
                                {
                                    // Entries are joined with SEMICOLON, and the separator is
                                    // added only once compiledValue already holds text. For two
                                    // terms A and B this gives the format of A, then SEMICOLON,
                                    // then the format of B.
                                    compiledValue = compiledValue + string.Format(Declarations.MMS_FORMATED_OUTTERMLABELSWITHIDS,(string.IsNullOrWhiteSpace(compiledValue)? "": Declarations.SEMICOLON), termdetails.Label, termdetails.Guid);
                                    // Builds the lookup value with ";#" between entries, and every
                                    // entry carries termId -1. The exact layout comes from the
                                    // MULTIOUTTERMLABELSWITHIDS format.
                                    formatedOutTermlabelsWithIds = formatedOutTermlabelsWithIds + string.Format(Declarations.MMS_FORMATED_MULTIOUTTERMLABELSWITHIDS, new object[] {(string.IsNullOrWhiteSpace(formatedOutTermlabelsWithIds)? "" : ";#"), termId, termdetails.Label, termdetails.Guid });

                                    if (string.IsNullOrEmpty(formatedOutTermlabelsWithIds))
                                    {
                                        value = sValue;
                                    }
                                    else
                                    {
                                        value = formatedOutTermlabelsWithIds;
                                    }
                                }
                                else if (string.IsNullOrEmpty(compiledErrorValue))
                                {
                                    // Unresolved labels are gathered with a trailing SEMICOLON,
                                    // but only while no exception message has been recorded.
                                    outTermsLabels = outTermsLabels + splitedtaxonomyFieldValue + Declarations.SEMICOLON;
                                }
                            }
                        }

                        // The write happens when at least one label resolved and no exception
                        // message exists, so a mix of good and bad labels still stores the good
                        // ones and reports the bad ones.
                        if (string.IsNullOrEmpty(compiledErrorValue) && !string.IsNullOrEmpty(formatedOutTermlabelsWithIds))
                        {
                            try
                            {
                                if (termId == -1 && !_unresolvedTaxonomyFields.Contains(field))
                                    _unresolvedTaxonomyFields.Add(field);
                                SetTaxonomyValue(remoteObject, field.TaxonomyFieldValueInternalName, formatedOutTermlabelsWithIds);
                                SetTaxonomyValue(remoteObject, field.OutTermLabelInternalName, compiledValue);
                            }
                            catch (Exception ex)
                            {
                                // A write failure is logged only and does not change the returned
                                // error text.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Declarations.ERR_COMPONENT, Declarations.ERR_SETOUTTARGETFIELDVALUE_WASUNSUCCESSFUL, "Failed to set value for field :", field.InternalName, ex.Message);
                            }
                        }

                        // These assignments replace any earlier message. For example, with input
                        // "A;B" where only A resolves, A is written and the return is "Invalid
                        // term labels : " + InternalName + SEMICOLON + "B" + SEMICOLON.
                        if (!string.IsNullOrEmpty(unresolvedInvalidTermLabels))
                        {
                            compiledErrorValue = "Invalid term labels : " + field.InternalName + Declarations.SEMICOLON + unresolvedInvalidTermLabels;
                        }
                        else if (!string.IsNullOrEmpty(outTermsLabels))
                        {
                            compiledErrorValue = "Invalid term labels : " + field.InternalName + Declarations.SEMICOLON + outTermsLabels;
                        }
                    }
                    catch (Exception ex)
                    {
                        // Unexpected failures are logged. The error text built so far, possibly
                        // empty, is what gets returned.
                        value = sValue;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Declarations.ERR_MULTITAXONOMYFIELDVALUES, Declarations.ERR_EXCPETIONWASRAISEDWHILESETTINGTAXONOMYVALUE, ex.Message);
                    }
                }
            }
            #endregion

            return compiledErrorValue;
        }

        /// <summary>
        /// Looks up one term through the x64 updater and returns null when the updater is missing
        /// or cannot update system metadata, when nothing matches, or when an error occurs. A plain
        /// label returns the first term the service gives back. A path label compares each
        /// candidate's parent path with the requested parent.
        /// </summary>
        private Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails GetTermDetail(Field field, string termLabel, int maxResultCollectionSize)
        {
            string actualLabel = string.Empty;
            bool isPathLabel = false;
            Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails termDetails = null;
            string parentLabel = string.Empty;
            string currentParentLabel = string.Empty;
            string rootTermPath = string.Empty;
            try
            {
                if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                {
                    actualLabel = termLabel.Trim();
                    parentLabel = actualLabel;
                    // Splits at the last separator: `parentLabel` becomes the final segment that
                    // is queried, and `currentParentLabel` holds the path above it. For example,
                    // "Root/Region/North" queries "North" and expects the parent "Root/Region".
                    if (actualLabel.IndexOf(Declarations.FORWARD_SLASH) >= 0)
                    {
                        isPathLabel = true;
                        int slashIndex = actualLabel.LastIndexOf(Declarations.FORWARD_SLASH);
                        if (slashIndex > -1)
                        {
                            parentLabel = actualLabel.Substring(slashIndex + 1);
                            currentParentLabel = actualLabel.Substring(0, slashIndex).Trim();
                        }
                    }
                    // The query is keyed by the keyword store GUID of the target's temp site and
                    // by the field's taxonomy value internal name, and the result count is capped
                    // by `maxResultCollectionSize`.
                    Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails[] terms =
                       _x64updater.GetTermsByLabel(field.ListInfo.Web.TargetDetails.TempSite.TermStoreManager.DefaultKeywordTermStore.Guid, field.TaxonomyFieldValueInternalName, parentLabel, maxResultCollectionSize);

                    if (terms != null && terms.Length > 0)
                    {
                        if (isPathLabel)
                        {
                            foreach (Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails tempterm in terms)
                            {
                                rootTermPath = string.Empty;
                                string termParentLabel = string.Empty;
                                try
                                {
                                    if (tempterm != null)
                                    {
                                        // Candidate paths use semicolons, which are changed to the
                                        // separator so they can be compared with the requested
                                        // path.
                                        rootTermPath = tempterm.TermPath.Replace(Declarations.SEMICOLON, Declarations.FORWARD_SLASH).Trim();

                                        int slashIndex = rootTermPath.LastIndexOf(Declarations.FORWARD_SLASH);
                                        if (slashIndex > -1)
                                        {
                                            // When the requested parent begins with the field's
                                            // root term label, the root label is prefixed to the
                                            // candidate's parent. For example, candidate
                                            // "Region;North" becomes parent "Region", then
                                            // "Root/Region", which matches.
                                            if (currentParentLabel.StartsWith(field.RootTermLabel + Declarations.FORWARD_SLASH, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                termParentLabel = field.RootTermLabel + Declarations.FORWARD_SLASH +  rootTermPath.Substring(0, slashIndex).Trim();
                                            }
                                            else
                                            {
                                                termParentLabel = rootTermPath.Substring(0, slashIndex).Trim();
                                            }
                                        }
                                        else
                                        {
                                            // A candidate whose path has no separator sits
                                            // directly under the root, so its parent is taken to
                                            // be the root term label.
                                            termParentLabel = field.RootTermLabel;
                                        }
                                    }

                                    if (termParentLabel.Equals(currentParentLabel, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        termDetails = tempterm;
                                        break;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A failing candidate is logged and skipped, and the search
                                    // goes on with the next one.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Declarations.ERR_COMPONENT, Declarations.ERR_RESOLVEHIERARCHICALTERMSET_UNABLETOADDTERM,
                                    Declarations.ERR_UNABLE_TO_RESOLVE_INVALID_TERM, termLabel, ex.Message);
                                }
                            }
                        }
                        else
                        {
                            // Without a path, the first returned term is accepted as is, with no
                            // further check on its label.
                            termDetails = terms[0];
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                termDetails = null;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Declarations.ERR_COMPONENT, Declarations.ERR_RESOLVEHIERARCHICALTERMSET_UNABLETOADDTERM,
                    termLabel, ex.Message);
            }

            return termDetails;
        }

        /// <summary>
        /// Walks a slash-separated value down from the field's root term using GetTermDetail. It
        /// adds the first missing segment and everything below it under the deepest term found,
        /// through `_x64updater.AddTerms`. Rejected characters throw
        /// ExceptionUnSupportedTaxonomyFieldValue. Other recorded failures throw
        /// ApplicationException. When the whole path already exists, nothing is added and null is
        /// returned.
        /// </summary>
        internal Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails CreateUnavailableTermUsingWS(Field field, string taxonomyFieldValue)
        {
            Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails termDetails = null;
            string errorMessage = string.Empty;
            if (field != null)
            {
                if (field.AllowsUnAvailableMetadataTermsUpdation())
                {
                    // Empty segments are dropped, so "/A//B/" becomes the two segments "A" and
                    // "B".
                    string[] outTermLabels = taxonomyFieldValue.Split(new string[] { Declarations.FORWARD_SLASH }, StringSplitOptions.RemoveEmptyEntries);
                    string remainingTermLabels = string.Empty;
                    string currentParentTermLabel = string.Empty;
                    string currentParentTermGuid = field.RootTermGuid;
                    // Works as a go-ahead flag: it is cleared by a rejected character or by any
                    // error in the walk, and when cleared, both the walk and the add are skipped.
                    bool isFirstIterationCompleted = true;
                    bool isTaxonomyFalueContainsInvalidChar = false;
                    int maxResultCollectionSize = field.ListInfo.Web.TaxonomyTermRowLimit;

                    try
                    {
                        for (int inc = 0; inc < outTermLabels.Length; inc++)
                        {
                            // A segment containing a double quote, semicolon, angle bracket or
                            // pipe stops the scan, and the whole value is rejected below.
                            if (outTermLabels[inc].IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1)
                            {
                                isTaxonomyFalueContainsInvalidChar = true;
                                isFirstIterationCompleted = false;
                                break;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        isFirstIterationCompleted = false;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Declarations.ERR_COMPONENT, Declarations.ERR_UNABLE_TO_RESOLVE, Declarations.ERR_PROBLEM_IN_SPLITING_TAXONOMY, ex.Message);
                    }

                    if (isTaxonomyFalueContainsInvalidChar)
                    {
                        throw new ExceptionUnSupportedTaxonomyFieldValue(taxonomyFieldValue);
                    }
                    for (int inc = 0; inc < outTermLabels.Length; inc++)
                    {
                        try
                        {
                            if (isFirstIterationCompleted == false)
                                break;
                            // Each step checks a longer prefix under the root. For "Region/North"
                            // with root "Root", step 0 checks "Root/Region" and step 1 checks
                            // "Root/Region/North".
                            currentParentTermLabel = field.RootTermLabel + Declarations.FORWARD_SLASH + string.Join(Declarations.FORWARD_SLASH, outTermLabels, 0, inc + 1);
                            Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails tempTermDetails =
                                GetTermDetail(field, currentParentTermLabel, maxResultCollectionSize);
                            if (tempTermDetails == null)
                            {
                                // The first missing segment and all below it become the text to
                                // add. If "Region" exists but "North" does not, the remaining
                                // labels are "North" and the parent GUID is that of Region.
                                remainingTermLabels = string.Join(Declarations.FORWARD_SLASH, outTermLabels, inc, outTermLabels.Length - inc);
                                break;
                            }
                            else
                            {
                                // The parent GUID moves down to the deepest existing term, so new
                                // terms are attached there.
                                currentParentTermGuid = tempTermDetails.TermGUID;
                            }
                        }
                        catch (Exception ex)
                        {
                            isFirstIterationCompleted = false;
                            // A lookup failure records a generic reason, which is thrown as
                            // ApplicationException after the add step is skipped.
                            errorMessage = Declarations.ERR_REASON_TECHNICAL_ISSUE;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Declarations.ERR_COMPONENT, Declarations.ERR_UNABLE_TO_RESOLVE, Declarations.DETAILS_OF_ERROR, ex.Message);
                        }
                    }
                    try
                    {
                        if (isFirstIterationCompleted)
                        {
                            //Add term to set
                            if (!string.IsNullOrEmpty(remainingTermLabels))
                                termDetails = _x64updater.AddTerms(field.ListInfo.Web.TargetDetails.TempSite.TermStoreManager.DefaultKeywordTermStore.Guid, field.TaxonomyFieldValueInternalName, new Guid(currentParentTermGuid), remainingTermLabels);
                        }
                    }
                    catch (Exception ex)
                    {
                        errorMessage = ex.Message;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Declarations.ERR_COMPONENT, Declarations.ERR_UNABLE_TO_RESOLVE, ex.Message);
                    }
                }
            }
            // Any recorded failure, whether from the walk or from adding terms, is raised to the
            // caller as ApplicationException carrying the stored message.
            if (!string.IsNullOrWhiteSpace(errorMessage))
                throw new ApplicationException(errorMessage);

            return termDetails;
        }

        /// <summary>
        /// Same walk as CreateUnavailableTermUsingWS, but it resolves each prefix through the
        /// field's closed term set and adds missing terms through the term store manager of the
        /// target's temp site. Being static, it does not touch `_x64updater`. When even the first
        /// segment is missing, the parent is Guid.Empty with an empty label.
        /// </summary>
        internal static TermDetails CreateUnavailableTermUsingRom(Field field, string taxonomyFieldValue)
        {
            TermDetails termDetails = null;
            string errorMessage = string.Empty;
            if (field != null)
            {
                if (field.AllowsUnAvailableMetadataTermsUpdation())
                {
                    string[] outTermLabels = taxonomyFieldValue.Split(new string[] { Declarations.FORWARD_SLASH }, StringSplitOptions.RemoveEmptyEntries);
                    string remainingTermLabels = string.Empty;
                    string currentParentTermLabel = string.Empty;
                    string currentParentTermGuid, currentParentTermLabelName;
                    currentParentTermGuid = Guid.Empty.ToString();
                    currentParentTermLabelName = string.Empty;
                    bool isFirstIterationCompleted = true;
                    bool isTaxonomyFalueContainsInvalidChar = false;

                    try
                    {
                        for (int inc = 0; inc < outTermLabels.Length; inc++)
                        {
                            // Uses the same rejected characters as the web service variant.
                            // Callers turn the resulting exception into a per-label error.
                            if (outTermLabels[inc].IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1)
                            {
                                isTaxonomyFalueContainsInvalidChar = true;
                                isFirstIterationCompleted = false;
                                break;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        isFirstIterationCompleted = false;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Declarations.ERR_COMPONENT, Declarations.ERR_UNABLE_TO_RESOLVE_ROMCLOUD, Declarations.ERR_PROBLEM_IN_SPLITING_TAXONOMY, ex.Message);
                    }

                    if (isTaxonomyFalueContainsInvalidChar)
                    {
                        throw new ExceptionUnSupportedTaxonomyFieldValue(taxonomyFieldValue);
                    }
                    for (int inc = 0; inc < outTermLabels.Length; inc++)
                    {
                        try
                        {
                            if (isFirstIterationCompleted == false)
                                break;
                            // Prefixes start with a leading separator and no root label. For
                            // "Region/North", step 0 resolves "/Region" and step 1 resolves
                            // "/Region/North".
                            currentParentTermLabel = Declarations.FORWARD_SLASH + string.Join(Declarations.FORWARD_SLASH, outTermLabels, 0, inc + 1);
                            TermDetails tempTermDetails = field.ResolveClosedTermSetTerm(currentParentTermLabel);
                            if (tempTermDetails == null)
                            {
                                remainingTermLabels = string.Join(Declarations.FORWARD_SLASH, outTermLabels, inc, outTermLabels.Length - inc);
                                break;
                            }
                            else
                            {
                                currentParentTermGuid = tempTermDetails.Guid;
                                // The parent's label is kept along with its GUID because
                                // AddTermToClosedTermSet takes both.
                                currentParentTermLabelName = tempTermDetails.Label;
                            }
                        }
                        catch (Exception ex)
                        {
                            isFirstIterationCompleted = false;
                            // A resolution failure stops the walk, skips the add, and is thrown
                            // below as ApplicationException with the generic reason.
                            errorMessage = Declarations.ERR_REASON_TECHNICAL_ISSUE;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Declarations.ERR_COMPONENT, Declarations.ERR_UNABLE_TO_RESOLVE_ROMCLOUD, Declarations.DETAILS_OF_ERROR, ex.Message);
                        }
                    }
                    try
                    {
                        if (isFirstIterationCompleted)
                        {
                            //Add term to set using ROM.
                            if (!string.IsNullOrEmpty(remainingTermLabels))
                                termDetails = field.ListInfo.Web.TargetDetails.TempSite.TermStoreManager.AddTermToClosedTermSet(currentParentTermGuid, currentParentTermLabelName, remainingTermLabels);
                        }
                    }
                    catch (Exception ex)
                    {
                        errorMessage = ex.Message;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Declarations.ERR_COMPONENT, Declarations.ERR_UNABLE_TO_RESOLVE_ROMCLOUD, ex.Message);
                    }
                }
            }
            // Errors from the walk or from the add are surfaced as ApplicationException. Callers
            // in this class catch them and use the message as error text.
            if (!string.IsNullOrWhiteSpace(errorMessage))
                throw new ApplicationException(errorMessage);

            return termDetails;
        }
        #endregion

        #region CAML query functions
        /// <summary>
        /// Returns a CAML filter that tests the reference field for equality with `referenceValue`,
        /// or an empty string if building it fails. Criteria and expression both start as null, so
        /// SetCAMLQueryString always takes its simple branch from here.
        /// </summary>
        private string PrepareCAMLQuery(Field referenceField, string referenceValue)
        {
            Model.Criteria criteria = null;
            Model.Expression expression = null;
            string camlQuery = string.Empty;

            try
            {
                // The ref arguments let SetCAMLQueryString return the criteria it built. This
                // wrapper discards them in finally and keeps only the query text.
                camlQuery = SetCAMLQueryString(referenceField, referenceValue, ref criteria, ref expression);
            }

            #region General exception block
            catch (Exception ex)
            {
                camlQuery = string.Empty;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Declarations.ERR_COMPONENT, Declarations.ERR_ERROR_OCCURRED_IN_GENERATING_VIEW, ex.Message);
            }
            #endregion
            finally
            {
                expression = null;
                criteria = null;
            }
            return camlQuery;
        }

        /// <summary>
        /// Builds one Equals test on the field's target internal name and wraps its CAML in the
        /// criteria start and end tags. It extends an existing expression, combines with existing
        /// criteria using And, or creates a new simple criterion when both are null. The built
        /// objects are passed back through the ref parameters.
        /// </summary>
        private string SetCAMLQueryString(Field referenceField, string value, ref Model.Criteria exportCriteria, ref Model.Expression exportExpression)
        {
            string fieldSPName = referenceField.TargetInternalName;
            string strippedFieldValue = value;
            string fieldType = referenceField.TypeAsString;
            // The operation and condition are fixed, so every query built here is an equality test
            // joined with And.
            string operation = CamlQueryConstants.EQUALS;
            string condition = CamlQueryConstants.AND;
            string queryString = string.Empty;

            try
            {
                if (exportExpression != null)
                {
                    // When an expression already exists, the new test is folded into it and the
                    // whole expression is re-rendered, so the result holds all the earlier
                    // conditions plus this one.
                    exportExpression = CreateComplexCAMLQueryString(exportExpression, condition, operation, fieldSPName, fieldType, strippedFieldValue);
                    queryString = CamlQueryConstants.CriteriaStartTag + exportExpression.GetCAML() + CamlQueryConstants.CriteriaEndTag;

                    // Clears the accumulated state only when the condition is empty. With the
                    // fixed And condition set above, the state is kept.
                    if (string.IsNullOrEmpty(condition))
                    {
                        exportExpression = null;
                        exportCriteria = null;
                    }
                }
                else if (exportExpression == null && exportCriteria != null)
                {
                    // With only criteria present, they are combined with the new test into a fresh
                    // expression, which is handed back through the ref parameter for later calls.
                    exportExpression = CreateComplexCAMLQueryString(exportCriteria, condition, operation, fieldSPName, fieldType, strippedFieldValue);
                    queryString = CamlQueryConstants.CriteriaStartTag + exportExpression.GetCAML() + CamlQueryConstants.CriteriaEndTag;
                }
                else
                {
                    // The first and only condition becomes simple criteria, returned through
                    // `exportCriteria` so a later call could extend it.
                    exportCriteria = CreateSimpleCAMLQueryString(operation, fieldSPName, fieldType, strippedFieldValue);
                    queryString = CamlQueryConstants.CriteriaStartTag + exportCriteria.GetCAML() + CamlQueryConstants.CriteriaEndTag;
                }

            }

            #region General exception block
            catch (Exception ex)
            {
                // Any failure yields an empty query and a log entry. Callers must treat an empty
                // string as "no filter built".
                queryString = string.Empty;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Declarations.ERR_COMPONENT, Declarations.ERR_ERROR_OCCURRED_IN_SETTING_CAMLQUERY, ex.Message);
            }
            #endregion
            return queryString;
        }


        #endregion
    }
}
