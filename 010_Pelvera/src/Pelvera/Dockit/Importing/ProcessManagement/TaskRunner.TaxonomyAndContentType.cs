/*
 * Maps values from an import onto SharePoint list metadata: resolving Business Data Connectivity
 * identifiers, writing managed-metadata (taxonomy) fields with creation of missing terms, and
 * picking the content type of an imported file. For taxonomy fields, SetMetadataValueForTaxonomy
 * looks each value up by several routes (the field's FindTerm, the site's GetTermByLabel and term
 * cache, and a label search through _x64updater). When a term is missing, it can fall back to
 * CreateUnavailableTermUsingRom. It then writes the result through SetTaxonomyValue to both the
 * field and its note field. GetTermDetail and CreateUnavailableTermUsingWS walk term paths the
 * same way, but through _x64updater. Most methods log exceptions and return an empty string, null
 * or a message, while the term-creation methods throw. The code relies on state kept by the rest
 * of the partial class: _list, _x64updater, _taskSettings and _taskType.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Pelvera.Dockit.Importing.Model;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;

using Field = Pelvera.SharePoint.Lists.ListField;
using RemoteObject = Pelvera.SharePoint.Lists.RemoteItem;
namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        #region BDC Metadata

        /// <summary>
        /// Resolves queryValue against the external entity configured on the field and returns the
        /// identifier of the match. It returns an empty string when there is no unique or multiple
        /// match, and also when any step throws, because the exception is only logged.
        /// </summary>
        internal string Resolve(Field field, string fieldName, string queryValue)
        {
            BdcResolveManagement.BDCFieldsResolver _resolver = null;
            BdcResolveManagement.ResolveResult _result = null;
            string strResult = string.Empty;

            try
            {
                _resolver = new BdcResolveManagement.BDCFieldsResolver();
                // The web service endpoint sits under the site URL of the task's list, and it is
                // called with that site's request credentials.
                _resolver.Url = _list.GetSite().GetUrl() + "/_vti_bin/BDCFieldsResolver.asmx";
                _resolver.Credentials = _list.GetSite().RequestManager.GetCredentials();
                // The entity namespace and name come from the field definition. The value and the
                // field name come from the caller.
                _result = _resolver.Resolve(field.GetEntityNamespace(), field.GetEntityName(), queryValue, fieldName);
                // When several entities match, the identifier reported in the result is still
                // accepted, so a MultipleMatch is treated as success.
                if (_result.Status == BdcResolveManagement.ResolveStatus.UniqueMatch || _result.Status == BdcResolveManagement.ResolveStatus.MultipleMatch)
                {
                    strResult = _result.Identifier.Value;
                }
            }
            catch (Exception ex)
            {
                // The failure is recorded in the error log, and strResult stays empty, so callers
                // see the same result as for no match.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message);
            }
            finally
            {
                // The resolver proxy is disposed on every path, including after a logged
                // exception, so no client is left open.
                if (_resolver != null)
                {
                    _resolver.Dispose();
                    _resolver = null;
                }
            }
            return strResult;
        }

        #endregion BDC Metadata

        #region MMD Metadata

        /// <summary>
        /// Writes compiledValue into the field internalName of a file or a folder. Any other
        /// runtime type is left untouched and produces no error. versionFamily is accepted but not
        /// read here.
        /// </summary>
        internal void SetTaxonomyValue(RemoteObject remoteObject, SPVersionFamily versionFamily, string internalName, string compiledValue)
        {
            string url = string.Empty;
            try
            {
                object spRemoteObject = remoteObject;
                // The exact runtime type is compared, so subclasses of FileDetails or
                // RemoteFolder match neither branch.
                if (typeof(FileDetails).Equals(spRemoteObject.GetType()))
                {
                    var itemRemoteObject = spRemoteObject as FileDetails;
                    // The URL is captured before the write so that the log entry below can name
                    // the item whose update failed.
                    url = itemRemoteObject.GetUrl();
                    itemRemoteObject.SetFieldValue(internalName, compiledValue);
                }
                else if (typeof(RemoteFolder).Equals(spRemoteObject.GetType()))
                {
                    var folderRemoteObject = spRemoteObject as RemoteFolder;
                    url = folderRemoteObject.GetUrl();
                    folderRemoteObject.SetFieldValue(internalName, compiledValue);
                }
            }
            catch (Exception ex)
            {
                // Exceptions stop here and are not rethrown, so a failed write never reaches the
                // caller's own catch around this call.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, url, internalName, compiledValue, ex.Message);
            }
        }

        /// <summary>
        /// Writes ovalue into a taxonomy field and returns a user-facing message. An empty return
        /// means nothing needs reporting. The out value compiledValue holds the term text written
        /// to the field's note field, or an empty string when nothing was written.
        /// </summary>
        internal string SetMetadataValueForTaxonomy(RemoteObject oremoteObject, Field ofield, string ovalue, out string compiledValue)
        {
            int resultCollectionSize = 100;
            string strResult = string.Empty;
            RemoteObject remoteObject = null;
            Field tempField = null;
            string strAssignValue = string.Empty;
            string tempString = string.Empty;
            compiledValue = string.Empty;
            string labelStringResult = string.Empty;
            string tempStrTocreateUnavailableTerm = string.Empty;

            try
            {
                remoteObject = oremoteObject;
                tempField = ofield;
                strAssignValue = ovalue;
                // The version family is read once and passed through to every SetTaxonomyValue
                // call below.
                SPVersionFamily versionFamily = tempField.GetParentList().GetSite().RequestManager.GetVersionFamily();
                // Only two taxonomy modes are handled. For any other mode, nothing is written and
                // an empty message is returned.
                switch (tempField.GetTaxonomyMode())
                {
                    case "PSTaxonomy_MultiValue":
                        {
                            // An empty input is not an error in this mode: the method returns an
                            // empty message and writes nothing.
                            if (String.IsNullOrEmpty(strAssignValue))
                            {
                                return strResult;
                            }

                            string compiledValueTemp = String.Empty;

                            int tempWssId = -1;
                            try
                            {
                                resultCollectionSize = tempField.GetParentList().GetTermResultCollectionSize();
                                compiledValueTemp = strAssignValue.Trim();
                                strAssignValue = string.Empty;
                                // This mode accepts exactly one term. A semicolon after the first
                                // character is rejected with a message. Because the check is ">
                                // 0", a semicolon that is the very first character does not
                                // trigger the rejection.
                                if (compiledValueTemp.IndexOf(';') > 0)
                                {
                                    strResult = "Check Taxonomy field value. Metadata Mapping cannot have multiple values: \"" + tempField.GetTitle() + "\".";
                                }
                                else if (tempField != null)
                                {
                                    // The value is looked up as typed. Only when the lookup fails
                                    // and the field allows it is a missing term created from the
                                    // value, which may be a pipe path.
                                    Field.TermStore.Term selectedTerm = tempField.FindTerm(compiledValueTemp);
                                    if (selectedTerm == null && tempField.CanCreateUnavailableTerms())
                                    {
                                        try
                                        {
                                            selectedTerm = CreateUnavailableTermUsingRom(tempField, compiledValueTemp);
                                        }
                                        catch (InvalidTermCharactersException)
                                        {
                                            selectedTerm = null;
                                            // Characters that the term store does not allow
                                            // produce their own message. Any other creation
                                            // failure passes its exception text back as the
                                            // message.
                                            strResult = "Taxonomy field value \"" + compiledValueTemp + "\" is not compatible to create unavailable terms.";
                                        }
                                        catch (Exception ex)
                                        {
                                            selectedTerm = null;
                                            strResult = ex.Message;
                                        }
                                    }

                                    if (selectedTerm != null)
                                    {
                                        // For a term named "Paid" with id G, compiledValue becomes
                                        // "Paid|G" and tempString becomes "-1;#Paid|G". The -1
                                        // comes from tempWssId.
                                        compiledValue = selectedTerm.Name + "|" + selectedTerm.Id;
                                        tempString = tempWssId + ";#" + compiledValue;
                                        if (String.IsNullOrEmpty(tempString))
                                        {
                                            strAssignValue = compiledValueTemp;
                                        }
                                        else
                                        {
                                            strAssignValue = tempString;
                                        }
                                    }
                                    else
                                    {
                                        // A message already set by a failed creation is kept. Only
                                        // a plain miss gets the "check the termstore" text.
                                        if (String.IsNullOrEmpty(strResult))
                                        {
                                            labelStringResult = compiledValueTemp;
                                            strResult = "Metadata value \"" + labelStringResult + "\" for " + tempField.GetTitle() + " was not updated. Check whether this term exists in termstore.";
                                        }
                                    }

                                    // The field is written only when no message has been set. The
                                    // lookup value goes to the field itself, and compiledValue
                                    // goes to its note field, in that order.
                                    if (String.IsNullOrEmpty(strResult) && !String.IsNullOrEmpty(tempString))
                                    {
                                        try
                                        {
                                            SetTaxonomyValue(remoteObject, versionFamily, tempField.GetInternalName(), tempString);
                                            SetTaxonomyValue(remoteObject, versionFamily, tempField.GetNoteFieldName(), compiledValue);
                                        }
                                        catch (Exception exe)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "SetMetadataValueForTaxonomy failed in  calling SetTaxonomyValue for ", tempField.GetTitle(), exe.Message);
                                        }
                                    }
                                }
                                else
                                {
                                    strResult = "SetManagedType: Field doesnt exist in the list: \"" + tempField.GetTitle() + "\".";
                                }
                            }
                            catch (Exception ex)
                            {
                                // Any unexpected failure in this mode is logged. The method then
                                // returns whatever message had been built up so far.
                                strAssignValue = compiledValueTemp;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message);
                            }

                            break;
                        }

                    case "PSTaxonomy_AllValues":

                        // Handles one or more semicolon-separated terms. Every term that is found
                        // is written, and the terms that are not found are gathered for the
                        // message at the end.
                        if (!String.IsNullOrEmpty(strAssignValue))
                        {
                            string compiledValueTemp = String.Empty;
                            string assignValueTemp = String.Empty;

                            int tempWssId = -1;
                            try
                            {
                                resultCollectionSize = tempField.GetParentList().GetTermResultCollectionSize();
                                compiledValueTemp = strAssignValue.Trim();
                                strAssignValue = string.Empty;
                                if (tempField != null)
                                {
                                    string[] strSplitValues = null;
                                    // Empty entries are removed, so input such as "A;;B" yields
                                    // two values and input such as ";" yields none.
                                    strSplitValues = compiledValueTemp.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
                                    if (strSplitValues != null)
                                    {
                                        foreach (string itemValue in strSplitValues)
                                        {
                                            Field.TermStore.Term selectedTerm = null;
                                            // For the field internally named TaxonomyFieldType,
                                            // the lookup tries, in order: the term set by label,
                                            // the _x64updater search, the site cache, and finally
                                            // creation. Other fields use only FindTerm and
                                            // creation.
                                            if (String.Equals(tempField.GetInternalName(), "TaxonomyFieldType", StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                // The lookup is scoped to the field's term set and
                                                // anchor. GetAnchorId must therefore hold a valid
                                                // GUID string, or the Guid constructor throws into
                                                // the outer catch.
                                                selectedTerm = tempField.GetOwner().GetSite().GetTermByLabel(tempField.GetTermSetId(), itemValue, new Guid(tempField.GetAnchorId()));
                                                if (selectedTerm == null)
                                                {
                                                    if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                                                    {
                                                        // The search runs on the label after the last pipe
                                                        // only. For example, "Finance|Invoices" searches for
                                                        // "Invoices", and the full text is then used to
                                                        // choose among the hits.
                                                        assignValueTemp = itemValue.Split('|').Last().Trim();
                                                        var terms = _x64updater.GetTermsByLabel(tempField.GetParentList().GetID(), tempField.GetInternalName(), assignValueTemp, resultCollectionSize);
                                                        Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails selectedTerm1 = null;
                                                        if (terms != null && terms.Length > 0)
                                                        {
                                                            // A value containing a pipe must equal a candidate's
                                                            // whole path. A value without a pipe must equal the
                                                            // candidate's label. In both cases the comparison
                                                            // ignores case and trims surrounding spaces.
                                                            if (itemValue.Contains("|"))
                                                            {
                                                                foreach (Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails termDetail in terms)
                                                                {
                                                                    // The stored path separates levels with semicolons.
                                                                    // For example, "Finance;Invoices" becomes
                                                                    // "Finance|Invoices" before it is compared with the
                                                                    // typed value.
                                                                    if (String.Equals(termDetail.TermPath.Replace(";", "|").Trim(), itemValue.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                                    {
                                                                        selectedTerm1 = termDetail;
                                                                        break;
                                                                    }
                                                                }
                                                            }
                                                            else
                                                            {
                                                                foreach (Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails termDetail in terms)
                                                                {
                                                                    if (String.Equals(termDetail.TermLabel.Trim(), itemValue.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                                    {
                                                                        selectedTerm1 = termDetail;
                                                                        break;
                                                                    }
                                                                }
                                                            }
                                                        }

                                                        if (selectedTerm1 != null)
                                                        {
                                                            // The search result is converted to the field's own
                                                            // term type, so the rest of the loop treats every
                                                            // source alike.
                                                            selectedTerm = new Field.TermStore.Term(selectedTerm1.TermLabel, selectedTerm1.TermGUID, selectedTerm1.TermPath);
                                                        }
                                                    }
                                                }

                                                if (selectedTerm == null)
                                                {
                                                    // The site-level cache is consulted with the raw
                                                    // item text only after both live lookups have
                                                    // returned nothing.
                                                    selectedTerm = tempField.GetOwner().GetSite().GetCachedTerm(itemValue);
                                                }

                                                if (selectedTerm == null && tempField.CanCreateUnavailableTerms())
                                                {
                                                    try
                                                    {
                                                        // After a creation the term cache is refreshed. If
                                                        // creation returned no term, the term set is
                                                        // searched by label again. Any term obtained this
                                                        // way is added to the cache, so a repeat of the
                                                        // value in the same input finds it there.
                                                        selectedTerm = CreateUnavailableTermUsingRom(tempField, itemValue);
                                                        tempField.GetOwner().GetSite().RefreshTermCache();
                                                        if (selectedTerm == null)
                                                        {
                                                            selectedTerm = tempField.GetOwner().GetSite().GetTermByLabel(tempField.GetTermSetId(), itemValue, new Guid(tempField.GetAnchorId()));
                                                        }
                                                        if (selectedTerm != null)
                                                        {
                                                            tempField.GetOwner().GetSite().AddTermToCache(selectedTerm);
                                                        }
                                                    }
                                                    catch (InvalidTermCharactersException)
                                                    {
                                                        selectedTerm = null;
                                                        // Values with characters the term store does not
                                                        // allow are collected with trailing semicolons. They
                                                        // are reported together after the loop rather than
                                                        // stopping it.
                                                        tempStrTocreateUnavailableTerm = tempStrTocreateUnavailableTerm + itemValue + ";";
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        selectedTerm = null;
                                                        // Other creation failures record the exception text.
                                                        // A set strResult then suppresses the write below
                                                        // and the collection of plain misses.
                                                        strResult = ex.Message;
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                // For the remaining fields the value is looked up
                                                // directly, and creation is tried only when the
                                                // field permits it.
                                                selectedTerm = tempField.FindTerm(itemValue);
                                                if (selectedTerm == null && tempField.CanCreateUnavailableTerms())
                                                {
                                                    try
                                                    {
                                                        selectedTerm = CreateUnavailableTermUsingRom(tempField, itemValue);
                                                    }
                                                    catch (InvalidTermCharactersException)
                                                    {
                                                        selectedTerm = null;
                                                        tempStrTocreateUnavailableTerm = tempStrTocreateUnavailableTerm + itemValue + ";";
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        selectedTerm = null;
                                                        strResult = ex.Message;
                                                    }
                                                }
                                            }

                                            if (selectedTerm != null)
                                            {
                                                // Both values grow per found term. For A with id a
                                                // and B with id b, compiledValue is "A;a;B;b" and
                                                // tempString is "-1;#A;a;#-1;#B;b".
                                                compiledValue = compiledValue + string.Format("{0}{1};{2}", (string.IsNullOrWhiteSpace(compiledValue) ? "" : ";"), selectedTerm.Name, selectedTerm.Id);
                                                tempString = tempString + string.Format("{0}{1};#{2};{3}", (string.IsNullOrWhiteSpace(tempString) ? "" : ";#"), tempWssId, selectedTerm.Name, selectedTerm.Id);
                                                if (String.IsNullOrEmpty(tempString))
                                                {
                                                    strAssignValue = compiledValueTemp;
                                                }
                                                else
                                                {
                                                    strAssignValue = tempString;
                                                }
                                            }
                                            else
                                            {
                                                if (String.IsNullOrEmpty(strResult))
                                                {
                                                    // Unfound values are collected, with trailing
                                                    // semicolons, only while no exception message is
                                                    // pending.
                                                    labelStringResult = labelStringResult + itemValue + ";";
                                                }
                                            }
                                        }
                                    }
                                    // assign the terms to the taxonomy field. if error, just log it to messages.
                                    if (String.IsNullOrEmpty(strResult) && !String.IsNullOrEmpty(tempString))
                                    {
                                        // A partial list is still written. For example, with
                                        // "A;Missing;B", A and B are written, and the message
                                        // below then names "Missing;".
                                        try
                                        {
                                            SetTaxonomyValue(remoteObject, versionFamily, tempField.GetInternalName(), tempString);
                                            SetTaxonomyValue(remoteObject, versionFamily, tempField.GetNoteFieldName(), compiledValue);
                                        }
                                        catch (Exception exe)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "SetMetadataValueForTaxonomy failed in calling SetTaxonomyValue for ", tempField.GetTitle(), exe.Message);
                                        }
                                    }
                                    // When several kinds of problem occur, the invalid-character
                                    // list takes precedence over the unfound list. Either one
                                    // replaces any exception text that was set earlier.
                                    if (!string.IsNullOrEmpty(tempStrTocreateUnavailableTerm))
                                    {
                                        strResult = "Taxonomy field \"" + tempField.GetTitle() + "\" values are not compatible to create unavailable terms: " + tempStrTocreateUnavailableTerm;
                                    }
                                    else if (!String.IsNullOrEmpty(labelStringResult))
                                    {
                                        strResult = "Taxonomy field \"" + tempField.GetTitle() + "\" values were not updated. Check whether these terms exist in termstore: " + labelStringResult;
                                    }
                                }
                                else
                                {
                                    strResult = "SetManagedType: Field doesnt exist in the list: \"" + tempField.GetTitle() + "\".";
                                }
                            }
                            catch (Exception ex)
                            {
                                strAssignValue = compiledValueTemp;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message);
                            }
                        }
                        break;
                    default:
                        break;
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message);
            }
            // Failures caught by the outermost handler are only logged. The caller receives
            // whatever message had been built before the failure.
            return strResult;
        }

        /// <summary>
        /// Finds a term through _x64updater by label, optionally qualified by a pipe-separated
        /// parent path. It returns null when the updater is unavailable, when nothing matches, or
        /// when the lookup throws.
        /// </summary>
        private XPlica.Exporting.XPlicaListManagement14.TermDetails GetTermDetail(Field field, string termLabel, int maxResultCollectionSize)
        {
            string custTerm = string.Empty;
            bool containPath = false;
            XPlica.Exporting.XPlicaListManagement14.TermDetails selectedTerm1 = null;
            string customTermName = string.Empty;
            string parentPath = string.Empty;
            string filterablePath = string.Empty;
            try
            {
                if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                {
                    custTerm = termLabel.Trim();
                    customTermName = custTerm;
                    // For a label with a pipe, the part after the last pipe is searched for, and
                    // the part before it is kept as the parent path that a candidate must match.
                    if (custTerm.IndexOf("|") >= 0)
                    {
                        containPath = true;
                        int lastInd = custTerm.LastIndexOf("|");
                        if (lastInd > -1)
                        {
                            customTermName = custTerm.Substring(lastInd + 1);
                            parentPath = custTerm.Substring(0, lastInd).Trim();
                        }
                    }
                    // At most maxResultCollectionSize candidates are requested from the list's
                    // field, all carrying the bare term name.
                    var terms = _x64updater.GetTermsByLabel(field.GetParentList().GetID(), field.GetInternalName(), customTermName, maxResultCollectionSize);
                    if (terms != null && terms.Length > 0)
                    {
                        if (containPath)
                        {
                            foreach (Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails termDetail in terms)
                            {
                                string termPath = string.Empty;
                                filterablePath = string.Empty;
                                try
                                {
                                    if (termDetail != null)
                                    {
                                        // Worked case with term set "Docs" and label
                                        // "Docs|Finance|Invoices". The parent path is
                                        // "Docs|Finance". A candidate path "Finance;Invoices"
                                        // gives "Finance". Because the parent path starts with
                                        // "Docs|", the candidate's parent becomes "Docs|Finance",
                                        // which matches.
                                        termPath = termDetail.TermPath.Replace(";", "|").Trim();
                                        int lastInd = termPath.LastIndexOf("|");
                                        if (lastInd > -1)
                                        {
                                            // The term set name is prefixed to the candidate's
                                            // parent only when the requested parent path itself
                                            // starts with it, so both forms of input compare like
                                            // with like.
                                            if (parentPath.StartsWith(string.Concat(field.GetTermSetName(), "|"), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                filterablePath = field.GetTermSetName() + "|" + termPath.Substring(0, lastInd).Trim();
                                            }
                                            else
                                            {
                                                filterablePath = termPath.Substring(0, lastInd).Trim();
                                            }
                                        }
                                        else
                                        {
                                            // A candidate whose path has no pipe is a top-level
                                            // term, and its parent counts as the term set itself.
                                            // In the example, a candidate "Invoices" gives "Docs",
                                            // which does not equal "Docs|Finance".
                                            filterablePath = field.GetTermSetName();
                                        }
                                    }

                                    if (filterablePath.Equals(parentPath, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        selectedTerm1 = termDetail;
                                        break;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A failure while checking one candidate is logged, and the
                                    // loop moves on to the next candidate.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "Parent Path", termLabel, ex.Message);
                                }
                            }
                        }
                        else
                        {
                            // Without a parent path, the first candidate returned is taken,
                            // whatever its position in the hierarchy.
                            selectedTerm1 = terms[0];
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                selectedTerm1 = null;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, termLabel, ex.Message);
            }
            return selectedTerm1;
        }

        /// <summary>
        /// Creates the missing tail of a pipe-separated term path through _x64updater. The first
        /// level that cannot be found, and every level after it, is created under the deepest level
        /// that was found. It returns the created term, or null when no level is missing.
        /// </summary>
        internal XPlica.Exporting.XPlicaListManagement14.TermDetails CreateUnavailableTermUsingWS(Field field, string taxonomyFieldValue)
        {
            XPlica.Exporting.XPlicaListManagement14.TermDetails result = null;
            string errorString = string.Empty;
            if (field != null)
            {
                if (field.CanCreateUnavailableTerms())
                {
                    // Empty segments are dropped, so "Finance||Paid" is walked as the two levels
                    // Finance and Paid.
                    string[] termNames = taxonomyFieldValue.Split(new string[] { "|" }, StringSplitOptions.RemoveEmptyEntries);
                    string unavailableTerms = string.Empty;
                    // guidStr starts with the term set value and is replaced by each found level's
                    // TermGUID. The final value is parsed as the Guid of the parent for AddTerms.
                    string guidStr = field.GetTermSetName();
                    bool contains = true;
                    bool forbiddenCharsAvailable = false;
                    int resultCollectionSize = field.GetOwner().GetTermResultCollectionSize();
                    try
                    {
                        for (int i = 0; i < termNames.Length; i++)
                        {
                            // Any listed character in a segment ends the scan. The method then
                            // throws before any lookup or creation is attempted.
                            if (termNames[i].IndexOfAny(new char[] { '\"', ';', '<', '>', '|' }) != -1)
                            {
                                forbiddenCharsAvailable = true;
                                contains = false;
                                break;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        contains = false;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().ToString(), "ProcessManagement", "Error finding  terms to create unavailable ,termNames", ex.Message);
                    }
                    if (forbiddenCharsAvailable)
                    {
                        // Callers catch this type separately so that such values can be reported
                        // as not fit for term creation.
                        throw new InvalidTermCharactersException(taxonomyFieldValue);
                    }
                    for (int i = 0; i < termNames.Length; i++)
                    {
                        try
                        {
                            if (!contains)
                            {
                                break;
                            }
                            // Each step checks a longer prefix qualified by the term set name. For
                            // "Finance|Invoices|Paid", step 0 checks "Set|Finance", step 1 checks
                            // "Set|Finance|Invoices", and so on, with Set being the term set name.
                            string termToVerify = string.Concat(field.GetTermSetName(), "|", string.Join("|", termNames, 0, (i + 1)));
                            XPlica.Exporting.XPlicaListManagement14.TermDetails tstTerm = GetTermDetail(field, termToVerify, resultCollectionSize);
                            if (tstTerm == null)
                            {
                                // If Finance exists but Invoices does not, this becomes
                                // "Invoices|Paid", created under Finance's GUID. When every level
                                // exists, it stays empty and nothing is created.
                                unavailableTerms = string.Join("|", termNames, i, termNames.Length - i);
                                break;
                            }
                            else
                            {
                                guidStr = tstTerm.TermGUID;
                            }
                        }
                        catch (Exception ex)
                        {
                            // A failed lookup stops the walk at the next step and prevents any
                            // creation, and the method then throws with a fixed message.
                            contains = false;
                            errorString = "Unable to create unavailable term";
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().ToString(), "ProcessManagement", "Error finding  to create unavailable Field", ex.Message);
                        }
                    }
                    try
                    {
                        if (contains && !string.IsNullOrEmpty(unavailableTerms))
                        {
                            // The terms are added on the list's web for the field's internal name,
                            // under the parent GUID found above.
                            result = _x64updater.AddTerms(field.GetParentList().GetWebUrl(), field.GetInternalName(), new Guid(guidStr), unavailableTerms);
                        }
                    }
                    catch (Exception ex)
                    {
                        errorString = ex.Message;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().ToString(), "ProcessManagement", ex.Message);
                    }
                }
            }
            // Errors that were logged above are raised only here, after the walk and the creation
            // attempt have finished.
            if (!string.IsNullOrWhiteSpace(errorString))
            {
                throw new ApplicationException(errorString);
            }
            return result;
        }

        /// <summary>
        /// Creates the missing tail of a pipe-separated term path in the field's term set, through
        /// the field's own term store access. This requires CanCreateUnavailableTerms. It returns
        /// the created term, the deepest existing term when every level already exists, or null
        /// when nothing was found or created.
        /// </summary>
        internal static Field.TermStore.Term CreateUnavailableTermUsingRom(Field field, string taxonomyFieldValue)
        {
            Field.TermStore.Term result = null;
            string errorString = string.Empty;
            if (field != null)
            {
                if (field.CanCreateUnavailableTerms())
                {
                    // The steps match CreateUnavailableTermUsingWS, but lookups and creation go
                    // through the field itself. Because the method is static, it logs under the
                    // declaring type.
                    string[] termNames = taxonomyFieldValue.Split(new string[] { "|" }, StringSplitOptions.RemoveEmptyEntries);
                    string unavailableTerms = string.Empty;
                    string cguidstr, cidstr;
                    Guid emptyGuid = Guid.Empty;
                    // Until a level is found, the parent passed to CreateTerms is the empty Guid
                    // with an empty name.
                    cguidstr = emptyGuid.ToString();
                    cidstr = string.Empty;
                    bool contains = true;
                    bool forbiddenCharsAvailable = false;
                    try
                    {
                        for (int i = 0; i < termNames.Length; i++)
                        {
                            // The same character rule applies as in the web-service path. The
                            // method throws before touching the term store.
                            if (termNames[i].IndexOfAny(new char[] { '\"', ';', '<', '>', '|' }) != -1)
                            {
                                forbiddenCharsAvailable = true;
                                contains = false;
                                break;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        contains = false;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.FullName, System.Reflection.MethodInfo.GetCurrentMethod().Name, "Error finding  terms to create unavailable ,termNames", ex.Message);
                    }
                    if (forbiddenCharsAvailable)
                    {
                        throw new InvalidTermCharactersException(taxonomyFieldValue);
                    }
                    for (int i = 0; i < termNames.Length; i++)
                    {
                        try
                        {
                            if (!contains)
                            {
                                break;
                            }
                            // Here the prefix has a leading pipe and no term set name. For
                            // example, step 1 of "Finance|Invoices" checks "|Finance|Invoices"
                            // with FindTerm.
                            string termToVerify = string.Concat("|", string.Join("|", termNames, 0, (i + 1)));
                            var tstTerm = field.FindTerm(termToVerify);
                            if (tstTerm == null)
                            {
                                unavailableTerms = string.Join("|", termNames, i, (termNames.Length - i));
                                break;
                            }
                            else
                            {
                                // Each found level becomes both the parent for creation and the
                                // provisional result. This is how an existing full path returns
                                // its deepest term.
                                cguidstr = tstTerm.Id;
                                cidstr = tstTerm.Name;
                                result = tstTerm;
                            }
                        }
                        catch (Exception ex)
                        {
                            // A failed lookup stops the walk, prevents creation, and leads to an
                            // ApplicationException at the end.
                            contains = false;
                            errorString = "Unable to create unavailable term";

                            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.FullName, System.Reflection.MethodInfo.GetCurrentMethod().Name, "Error finding  to create unavailable Field", ex.Message);
                        }
                    }
                    try
                    {
                        // Nothing is created when a lookup failed, or when every level already
                        // exists and unavailableTerms is still empty. In the latter case the
                        // deepest existing term is the result.
                        if (contains && !string.IsNullOrEmpty(unavailableTerms))
                        {
                            // The missing levels are created under the id and name of the deepest
                            // level found.
                            result = field.CreateTerms(cguidstr, cidstr, unavailableTerms);
                        }
                    }
                    catch (Exception ex)
                    {
                        errorString = ex.Message;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.FullName, System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message);
                    }
                }
            }
            // Callers in this file catch this exception as a general Exception and pass its text
            // back as the field's message.
            if (!string.IsNullOrWhiteSpace(errorString))
            {
                throw new ApplicationException(errorString);
            }
            return result;
        }

        #endregion MMD Metadata

        #region Content Type

        /// <summary>
        /// Chooses the content type for an imported file from the configured source, applies it
        /// through SetContentType, and falls back to the list's default content type. The result
        /// carries the chosen type and any message for the import log.
        /// </summary>
        private ContentTypeResult AssignContentType(Dictionary<string, object> metadata, ListDetails olist, FileDetails fileDetails, Field contentTypeDetails, Field contentTypeIDDetails, string absoluteSourcePath)
        {
            string strErrorMsg = string.Empty;
            bool isContentTypeAdvanceSettingActive = false;
            ContentTypeResult resultStatus = null;
            ListDetails list = null;
            FileDetails spFileDetails = null;
            SPContentType cType = null;
            Field tempContentTypeDetails = null;
            Field tempContentTypeIDDetails = null;
            Dictionary<string, object> metadataCollection = null;
            string tempFilepath = string.Empty;
            try
            {
                resultStatus = new ContentTypeResult();
                metadataCollection = metadata;
                tempContentTypeDetails = contentTypeDetails;
                tempContentTypeIDDetails = contentTypeIDDetails;
                spFileDetails = fileDetails;
                list = olist;
                tempFilepath = absoluteSourcePath;
                resultStatus.Title = "ContentType";
                // With no content type setting, no source is tried, and only the list default
                // below can supply a type.
                if (_taskSettings.DocumentContentType != null)
                {
                    switch (_taskSettings.DocumentContentType.SourceType)
                    {
                        case "File Property":
                            // File properties are read from the source file, except for OCR and
                            // Extract tasks, which get an explanatory message instead.
                            if (_taskType != "OCR" && _taskType != "Extract")
                            {
                                string getFileProperty = string.Empty;
                                getFileProperty = FetchFileProperties(_taskSettings.DocumentContentType.Source, tempFilepath, out strErrorMsg);
                                if (!string.IsNullOrEmpty(strErrorMsg))
                                {
                                    // When the property cannot be read, SetContentType is skipped
                                    // and the read error is reported.
                                    break;
                                }

                                strErrorMsg = SetContentType(spFileDetails, getFileProperty, tempContentTypeDetails, tempContentTypeIDDetails, ref cType);
                            }
                            else
                            {
                                strErrorMsg = "Reading file properties is not supported for FoxitOCR and Extract(XPlica) inputs.";
                            }
                            break;

                        case "Metadata Mapping":

                            // With no metadata at all, no type is set from the mapping and no
                            // message is produced. The list default below then applies.
                            if (metadataCollection != null && metadataCollection.Count > 0)
                            {
                                // The lookup uses the lowercased Source, so the key must be stored
                                // in lower case unless the dictionary's comparer ignores case.
                                if (metadataCollection.ContainsKey(_taskSettings.DocumentContentType.Source.ToLower()))
                                {
                                    strErrorMsg = SetContentType(spFileDetails, metadataCollection[_taskSettings.DocumentContentType.Source.ToLower()].ToString(), tempContentTypeDetails, tempContentTypeIDDetails, ref cType);
                                }
                                else
                                {
                                    strErrorMsg = "Mapping not found for \"" + _taskSettings.DocumentContentType.Source + "\" field";
                                }
                            }
                            break;

                        case "Extraction":
                            // The configured expression is evaluated against the metadata and the
                            // source file, and its text is used as the content type.
                            string tempValue = Evaluate(_taskSettings.DocumentContentType.Source, metadataCollection, tempFilepath, out strErrorMsg).ToString();
                            if (!String.IsNullOrEmpty(strErrorMsg))
                            {
                                strErrorMsg = "Unable to evaluate " + resultStatus.Title + " : " + strErrorMsg;
                            }
                            strErrorMsg = SetContentType(spFileDetails, tempValue, tempContentTypeDetails, tempContentTypeIDDetails, ref cType);
                            break;

                        case "Static Value":
                            // The configured Source text itself is used as the content type.
                            strErrorMsg = SetContentType(spFileDetails, _taskSettings.DocumentContentType.Source, tempContentTypeDetails, tempContentTypeIDDetails, ref cType);
                            break;

                        default:
                            break;
                    }

                    // With the advance-setting flag false, as it is set above, any error is
                    // appended to ActionMessage under a "ContentType" label.
                    if (!string.IsNullOrEmpty(strErrorMsg))
                    {
                        if (!isContentTypeAdvanceSettingActive)
                        {
                            resultStatus.ActionMessage = AppendActionString(" ContentType : ", strErrorMsg);
                        }
                        else
                        {
                            resultStatus.ErrorMessage = strErrorMsg;
                        }
                    }
                }

                // No mapped value and default not present
                if (cType == null)
                {
                    // This covers a missing setting, an unknown source type, and a value
                    // SetContentType could not resolve. A list without content types leaves the
                    // result null.
                    if (list.GetContentTypeCount() > 0)
                    {
                        cType = list.GetDefaultContentType();
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message);
            }
            // The type is attached even after a logged exception. It is then whatever was chosen
            // before the failure, possibly null.
            resultStatus.ContentType = cType;
            return resultStatus;
        }

        #endregion Content Type
    }
}
