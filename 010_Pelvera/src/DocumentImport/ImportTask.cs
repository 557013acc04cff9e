/*
 * Adds import helpers to ImportTask: it queues folder upload and download requests on a remote
 * request queue, gathers and resets columns whose mappings carry a prefix, and turns raw text
 * values into field values for the import items. Audience values are split into names and resolved
 * in three passes: first as user logins, then against a lowercase-keyed audience map that
 * LoadGlobalAudiences fills, then as SharePoint groups. Lookup values are resolved through the
 * remote object service and cached by their raw text in Taxonomies_and_Fixed_Value. Entity values
 * are written into the destination field and into sibling columns listed as related columns.
 * Nearly every method catches its own exceptions and writes them to the active error log instead
 * of throwing, so callers get empty or partial results on failure, and TrySplitFieldKey is the
 * shared parser that splits a value into key and value parts.
 */
using System;
using System.Collections.Generic;
using System.Collections.Concurrent;
using System.Collections.ObjectModel;
using System.Data;
using System.Web;
using System.Web.Services.Protocols;
using System.Windows.Forms;
using System.Xml.Serialization;
using Pelvera.DocKIT;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.Dockit.Importing.BdcResolveManagement;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Microsoft.SharePoint.Client;
using Microsoft.BusinessData.MetadataModel.Collections;
using Microsoft.BusinessData.Runtime;
using TaskModels;
using ExportContracts;
using ImportItems;
using Resources;

using SPGlobalAudience = Pelvera.Dockit.Importing.DocKITListManagement12.SPGlobalAudience;


namespace DocumentImport
{
    #region ImportTask
    public partial class ImportTask : AssignerBase, IImportHandler, IColumnWriter, IAssignmentProvider
    {

        #region Internal Members

        /// <summary>
        /// Queues an upload of folder w on documentUploaderRemote and reports progress first. The
        /// call only hands the request to the remote object. The upload itself is not carried out
        /// in this method.
        /// </summary>
        internal void QueueFolderUpload(DocumentSource w, int ProcessID, Dictionary<string, object> UIParams, FolderOption chckFolderOption)
        {
            // When CanImportFiles is false nothing happens, not even a progress update.
            if (CanImportFiles)
            {
                FolderUploadRequest pms = null;
                Dictionary<string, object> uiParams = UIParams;
                // TemplatePath and DelimiterText are shared instance fields. They are overwritten
                // on every call, just before the progress report, so the update reflects this
                // folder.
                TemplatePath = Messages.UIUpdateUploadingFolder();
                DelimiterText = w.GetPath();
                ReportProgress(TemplatePath, ProcessID, UIUpdateState.Updating);
                try
                {
                    // The request is queued only when both the folder and the remote uploader
                    // exist. Otherwise the method returns after the progress update and logs
                    // nothing.
                    if (w != null && documentUploaderRemote != null)
                    {
                        // The request object carries this ImportTask, the folder, the process ID,
                        // the UI parameters and the folder option.
                        pms = new FolderUploadRequest(this, w, ProcessID, uiParams, chckFolderOption);
                        documentUploaderRemote.AddRequest(RequestType.DocumentUploader_UploadDocumentFolder, pms, false, "");
                    }
                }
                catch (SoapException sex)
                {
                    // The SOAP fault detail, when present, is logged rather than the exception message,
                    // because for SOAP faults the server's error text is in Detail.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogProcess(), Messages.ObjectExceptionFolderUpload(), new object[] { sex.Detail != null ? sex.Detail.InnerText : sex.Message, w.GetPath() });
                }
                catch (Exception ex)
                {
                    // Any other failure is logged with its message and the folder path, and
                    // nothing is rethrown.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogProcess(), Messages.ObjectExceptionFolderUpload(), new object[] { ex.Message, w.GetPath() });
                }
                finally
                {
                    pms = null;
                }
            }
        }

        /// <summary>
        /// Mirrors QueueFolderUpload step for step. Only the progress message, the request type and
        /// the error text differ.
        /// </summary>
        internal void QueueFolderDownload(DocumentSource w, int ProcessID, Dictionary<string, object> UIParams, FolderOption chckFolderOption)
        {
            if (CanImportFiles)
            {
                FolderDownloadRequest pms = null;
                Dictionary<string, object> uiParams = UIParams;
                TemplatePath = Messages.UIUpdateDownloadingFolder();
                DelimiterText = w.GetPath();
                ReportProgress(TemplatePath, ProcessID, UIUpdateState.Updating);
                try
                {
                    if (w != null && documentUploaderRemote != null)
                    {
                        pms = new FolderDownloadRequest(this, w, ProcessID, uiParams, chckFolderOption);
                        documentUploaderRemote.AddRequest(RequestType.DocumentUploader_DownloadDocumentFolder, pms, false, "");
                    }
                }
                catch (SoapException sex)
                {
                    // As in the upload path, a SOAP fault's detail text is preferred over the
                    // exception message.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogProcess(), Messages.ObjectExceptionFolderDownload(), new object[] { sex.Detail != null ? sex.Detail.InnerText : sex.Message, w.GetPath() });
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogProcess(), Messages.ObjectExceptionFolderDownload(), new object[] { ex.Message, w.GetPath() });
                }
                finally
                {
                    pms = null;
                }
            }
        }

        /// <summary>
        /// Fills f.PrefixedColumns with every file-property mapping that reports a prefix, using
        /// the mapping itself as both key and value. ApplyPendingItems later walks the values of
        /// this collection. Nothing happens if either argument is null, and processUit is only
        /// checked for null.
        /// </summary>
        internal void CollectImportItems(ref SiteHandler f, ref FieldSet processUit)
        {
            if (f != null && processUit != null)
            {
                try
                {
                    string fcn;
                    foreach (ColumnMapping fp in f.FileProperties)
                    {
                        // fcn is reset for each column so a logged error names the column being
                        // processed, or is empty if reading the internal name itself failed.
                        fcn = string.Empty;
                        // Because each column has its own try, one bad mapping, including an
                        // exception thrown by Add, is logged and skipped while the remaining
                        // columns are still collected.
                        try
                        {
                            fcn = fp.GetInternalColumnName();
                            if (fp != null && fp.HasPrefix())
                            {
                                f.PrefixedColumns.Add(fp, fp);
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogImport(), Messages.ObjectExceptionPrefixedColumns(), new object[] { Messages.ExceptionPrefixedColumnsUIText(), fcn, ex.Message });
                        }
                    }
                }
                catch (Exception ex)
                {
                    // The outer catch covers failures while enumerating FileProperties itself.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogImport(), Messages.ObjectExceptionPrefixedColumns(), ex.Message);
                }
            }
        }

        /// <summary>
        /// Returns true as soon as one mapping's property name starts with the value-phrase marker,
        /// compared without regard to case. An empty collection gives false, and any exception is
        /// logged and also gives false.
        /// </summary>
        private bool HasPrefixedItem(ReadOnlyCollection<ColumnMapping> kvc)
        {
            bool ret = false;
            try
            {
                foreach (ColumnMapping kp in kvc)
                {
                    if (kp.GetPropertyName().StartsWith(Messages.FieldNameIndicatesValuePhrase(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        ret = true;
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                ret = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogProcess(), Messages.ObjectExceptionValuePhraseCollection(), ex.Message);
            }
            return ret;
        }

        /// <summary>
        /// Calls ResetPrefixedInfo with ExportBaseName on each mapping collected in
        /// PrefixedColumns, updating the progress display before each one.
        /// </summary>
        private void ApplyPendingItems(ref SiteHandler f)
        {
            try
            {
                if (f != null)
                {
                    foreach (ColumnMapping dfp in f.PrefixedColumns.Values)
                    {
                        try
                        {
                            // Four shared progress fields are set for each column so the progress
                            // update names the column being reset and the export base name.
                            TemplatePath = Messages.UIUpdateResetingPrefixMetadata();
                            EncodingName = Messages.UITextListItemName();
                            HeaderRow = dfp.GetInternalColumnName();
                            DelimiterText = ExportBaseName;
                            ReportProgress(TemplatePath, UIUpdateState.Updating);
                            dfp.ResetPrefixedInfo(ExportBaseName);
                        }
                        catch (Exception ex)
                        {
                            // A failure on one column is logged with its column name and library
                            // path, and the loop moves on to the next column.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogProcess(), Messages.ObjectExceptionResetingPrefixMetadata(), new object[] { dfp.GetColumnName(), f.DocumentLibrary.GetPath(), ex.Message });
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogProcess(), Messages.ObjectExceptionResetingPrefixMetadata(), ex.Message);
            }
        }

        #endregion

        #region Global FixedValue

        /// <summary>
        /// Keys are audience names lowercased with the invariant culture. The map is null until
        /// LoadGlobalAudiences has run while the remote object service is available.
        /// </summary>
        public Dictionary<string, SPGlobalAudience> AudienceMap
        {
            get { return audiences; }
        }

        /// <summary>
        /// Backed by IsEnabled2, which ResolveAudienceTargets also reads when it decides whether to
        /// keep the raw group name on servers with major version 14.
        /// </summary>
        public bool UseGlobalAudiences
        {
            get
            {
                return IsEnabled2;
            }
            set
            {
                IsEnabled2 = value;
            }
        }

        /// <summary>
        /// Replaces the audience map with a fresh one each time the remote service is available.
        /// When the service is not available, the existing map, which may be null, is left as it
        /// is.
        /// </summary>
        internal void LoadGlobalAudiences()
        {
            if (spObjectRemote != null && spObjectRemote.IsAvailable)
            {
                audiences = new Dictionary<string, SPGlobalAudience>();
                SPGlobalAudience[] spAdinet;
                string AudiErrMsg;
                try
                {
                    spAdinet = null;
                    spAdinet = spObjectRemote.GetGlobalAudiences();
                    if (spAdinet != null)
                    {
                        foreach (SPGlobalAudience adin in spAdinet)
                        {
                            // Keys are lowercased so that ResolveAudienceTargets, which lowercases
                            // its names too, matches regardless of case. If two audience names
                            // differ only by case, Add throws. That stops the loop and leaves the
                            // map holding only the entries added before it.
                            audiences.Add(adin.AudienceName.ToLowerInvariant(), adin);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // The logged message includes the site URL so the log shows which site failed.
                    AudiErrMsg = Messages.ObjectExceptionFixedValueFields() + SiteContext.GetSession().GetSiteUrl() + Messages.ExceptionColumnNameObjectModelUIText();
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogProcess(), Messages.ErrorExceptionFixedValueFields(), new object[] { AudiErrMsg, ex.Message });
                }
            }
        }

        /// <summary>
        /// Sorts the names in pValue into user logins, global audiences and SharePoint groups. The
        /// three resolved sections come back through audienceValue, and the names no pass
        /// recognised are returned joined by semicolons. Example: for "alice;Readers;Team", where
        /// alice is a login, Readers is in the audience map and Team is a group, audienceValue is
        /// Readers' ID, a separator, the group name, a separator, then "alice" followed by its
        /// delimiter, and the return value is empty.
        /// </summary>
        internal string ResolveAudienceTargets(string pValue, out string audienceValue)
        {
            string mres = string.Empty;
            string pnames = string.Empty;
            string gre = string.Empty;
            string ngrp = string.Empty;
            List<string> namesCol = new List<string>();
            List<string> remainCol = new List<string>();
            try
            {
                // A value wrapped in the RPC multi-value marker at both ends is split with the RPC
                // parser, and any other value is split on semicolons. An exception here, such as
                // from a null pValue, is logged and leaves namesCol empty, so every later pass
                // does nothing.
                if (pValue.StartsWith(Messages.RpcMVS()) && pValue.EndsWith(Messages.RpcMVS()))
                {
                    namesCol.AddRange(RpcText.SplitRpcMultiValueString(pValue));
                }
                else
                {
                    namesCol.AddRange(pValue.Split(new char[] { ';' }));
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogProcess(), Messages.ObjectExceptionGlobalAudienceValue(), new object[] { Messages.ExceptionGlobalAudienceValueUIText(), ex.Message });
            }
            string[] tempNames = null;

            string usernameg;
            DataRow usergrow;
            try
            {
                // Each pass loops over a snapshot array because matched names are removed from
                // namesCol inside the loop. Names still left in namesCol go on to the next pass.
                tempNames = namesCol.ToArray();
                foreach (string name in tempNames)
                {
                    // ConstMinusOne is the not-found marker in all three passes.
                    usernameg = Messages.ConstMinusOne();
                    // Blank entries, such as the empty piece after a trailing semicolon, are
                    // skipped in every pass and never reach remainCol.
                    if (name.Trim() != string.Empty)
                    {
                        usergrow = SiteContext.GetSession().GetUserIDByFieldValue(name.Trim(), UserIDQueryType.UserLoginName, true);
                        if (usergrow != null)
                        {
                            // The first column of the returned row is taken as the user ID. Only
                            // whether it differs from the not-found marker matters here.
                            usernameg = usergrow[0].ToString();
                        }
                        if (usernameg != Messages.ConstMinusOne())
                        {
                            namesCol.Remove(name);
                            // Each resolved login is appended followed by the delimiter, so pnames
                            // ends with a trailing delimiter, unlike the other two sections.
                            pnames += name.Trim() + Messages.StringDelimiterGlobalAudiences();
                        }
                        else
                        {
                            // An unresolved name goes into remainCol for now. The later passes
                            // remove it again if it resolves there.
                            remainCol.Add(name);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogProcess(), Messages.ObjectExceptionGlobalAudienceValue(), new object[] { Messages.ExceptionToPopulateUserAudience(), ex.Message });
            }
            finally
            {
                tempNames = null;
            }

            string ids;
            string spgid;
            try
            {
                // This pass is skipped when LoadGlobalAudiences has never filled the map, which
                // leaves the names for the group pass.
                if (audiences != null)
                {
                    tempNames = namesCol.ToArray();
                    foreach (string name in tempNames)
                    {
                        ids = Messages.ConstMinusOne();
                        if (name.Trim() != string.Empty)
                        {
                            // The name is lowercased and trimmed so it matches the keys built in
                            // LoadGlobalAudiences.
                            spgid = name.ToLowerInvariant().Trim();
                            if (audiences.ContainsKey(spgid))
                            {
                                ids = audiences[spgid].AudienceID;
                            }
                            if (ids != Messages.ConstMinusOne())
                            {
                                if (remainCol.Contains(name)) remainCol.Remove(name);
                                namesCol.Remove(name);
                                // IDs are joined with the delimiter between entries, with no
                                // trailing delimiter.
                                if (string.IsNullOrEmpty(ngrp))
                                {
                                    ngrp = ids.Trim();
                                }
                                else
                                {
                                    ngrp += Messages.StringDelimiterGlobalAudiences() + ids.Trim();
                                }
                            }
                            else if (!remainCol.Contains(name))
                            {
                                remainCol.Add(name);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogProcess(), Messages.ObjectExceptionGlobalAudienceValue(), new object[] { Messages.ExceptionToPopulateSPGroupAudience(), ex.Message });
            }
            finally
            {
                tempNames = null;
            }

            string sid;
            try
            {
                // The group pass runs only when the remote service is available. Otherwise the
                // names still unresolved stay in remainCol from the earlier passes.
                if (spObjectRemote != null && spObjectRemote.IsAvailable)
                {
                    tempNames = namesCol.ToArray();
                    foreach (string name in tempNames)
                    {
                        sid = Messages.ConstMinusOne();
                        if (name.Trim() != string.Empty)
                        {
                            sid = spObjectRemote.GetGroupNameByID(name.Trim());
                            if (!string.IsNullOrEmpty(sid))
                            {
                                // When the returned name starts with the member-group prefix, its
                                // first seven characters are dropped before it is used.
                                if (sid.StartsWith(Messages.MemberGroup(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    sid = sid.Substring(7);
                                }
                                try
                                {
                                    // On a server that reports major version 14 while global
                                    // audiences are off, the trimmed input name is used instead of
                                    // the name the service returned. If reading the version fails,
                                    // that is logged and the service's name is kept.
                                    if (SiteContext.GetSession().GetServerInfo().GetMajorVersion() == 14 && !IsEnabled2)
                                    {
                                        sid = name.Trim();
                                    }
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorSharepointVersion(), Messages.ObjectExceptionGlobalAudienceValue(), new object[] { Messages.ExceptionToCheckSharepointVersion(), ex.Message });
                                }
                                if (remainCol.Contains(name)) remainCol.Remove(name);
                                namesCol.Remove(name);
                                if (string.IsNullOrEmpty(gre))
                                {
                                    gre = sid.Trim();
                                }
                                else
                                {
                                    // Group entries use a different delimiter from the one used
                                    // for audience IDs and logins.
                                    gre += Messages.StringDelimiterGlobalIDName() + sid.Trim();
                                }
                            }
                            else if (!remainCol.Contains(name))
                            {
                                remainCol.Add(name);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogProcess(), Messages.ObjectExceptionGlobalAudienceValue(), new object[] { Messages.ExceptionToPopulateSPGroup(), ex.Message });
            }
            finally
            {
                tempNames = null;
            }

            // Both section separators are always written, even when sections are empty. So
            // audienceValue always has three sections in a fixed order: audience IDs, then group
            // names, then user logins.
            mres = string.Empty;
            if (!string.IsNullOrEmpty(ngrp)) mres += ngrp;
            mres += Messages.AudienceSectionSeparator();
            if (!string.IsNullOrEmpty(gre)) mres += gre;
            mres += Messages.AudienceSectionSeparator();
            if (!string.IsNullOrEmpty(pnames)) mres += pnames;
            audienceValue = mres;
            // The return value holds only the names no pass recognised, joined by semicolons. It
            // is empty when every name resolved.
            return string.Join(Messages.StringDelimiterSemicolon(), remainCol.ToArray());
        }

        #endregion

        #region Managed Metadata TaxonomyField Resolvers

        /// <summary>
        /// Writes an entity-backed value into the import item in steps. First the split or raw
        /// value goes into the destination field. Then, if the mapping yields a managed property,
        /// that property goes into the lookup field, and each matching entity instance fills the
        /// destination field and the related columns. The return value is null on every path, and
        /// results come back through fval and the item's field values.
        /// </summary>
        internal string ResolveEntityFieldValue(ImportSession sfp, ColumnMapping df, string myval, out string fval)
        {
            string kc = null;
            string fieldName = null;
            ImportSession syncFP = null;
            ColumnMapping docFileProp = null;
            fval = string.Empty;
            string value = string.Empty;
            string entityKey = string.Empty;
            string entityValue = string.Empty;

            try
            {
                syncFP = sfp;
                docFileProp = df;
                value = myval;
                // A key:value form writes only the value part, and any other text is written
                // whole. Either way the destination field holds something even if later steps
                // fail.
                if (TrySplitFieldKey(myval, out entityKey, out entityValue))
                {
                    SetItemFieldValue(syncFP, docFileProp.GetDestinationFieldName(), entityValue);
                }
                else
                {
                    SetItemFieldValue(syncFP, docFileProp.GetDestinationFieldName(), value);
                }
                // The managed property is looked up from the full original value, not the split
                // value part. An empty result ends the method after the first write.
                fval = docFileProp.GetMMManagedPropertyFromInternal(value);
                if (!string.IsNullOrEmpty(fval))
                {
                    value = fval;
                    fieldName = docFileProp.GetLookupFieldName();
                    // When the parent set reports control type 1, the lookup field name is
                    // converted to its RPC internal name.
                    if (docFileProp.GetParentSet() != null && docFileProp.GetParentSet().GetControlType() == 1)
                    {
                        fieldName = RpcText.GetRpcInternalName(docFileProp.GetLookupFieldName());
                    }
                    SetItemFieldValue(syncFP, fieldName, value);
                    TrySplitFieldKey(myval, out entityKey, out entityValue);
                    // Entity instances are searched only when the value carries a key part.
                    if (!string.IsNullOrEmpty(entityKey))
                    {
                        EntityInstanceCollection instances = docFileProp.FindEntityInstances(entityKey, entityValue);
                        if (instances != null)
                        {
                            string encodedKey, relatedValue, columnName;
                            foreach (EntityInstance instance in instances)
                            {
                                foreach (KeyValuePair<string, object> pair in instance.FieldValues)
                                {
                                    // The entity field named by the mapping overwrites fval and
                                    // the destination field. This can happen once per instance, so
                                    // when there are several instances the last one wins.
                                    if (string.Equals(pair.Key, docFileProp.GetEntityFieldName(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        fval = pair.Value == null ? "" : pair.Value.ToString();
                                        // Library items, and servers whose version converts to an
                                        // integer above 2, get the plain value. Other servers get
                                        // the value with the lookup prefix.
                                        if (typeof(DocumentLibraryItem).Equals(syncFP.GetType()))
                                        {
                                            value = fval;
                                        }
                                        else if ((int)docFileProp.GetParentSet().GetSession().RequestManager.GetServerVersion() > 2)
                                        {
                                            value = fval;
                                        }
                                        else
                                        {
                                            value = Messages.LookupValuePrefix() + fval;
                                        }
                                        SetItemFieldValue(syncFP, docFileProp.GetDestinationFieldName(), value);
                                    }
                                    // Related columns are keyed by URL-encoded field names, so the
                                    // entity field name is encoded before the lookup. For example,
                                    // a field named "Account Name" is looked up as "Account+Name".
                                    encodedKey = HttpUtility.UrlEncode(pair.Key);
                                    if (docFileProp.GetRelatedColumns().ContainsKey(encodedKey))
                                    {
                                        relatedValue = string.Empty;
                                        columnName = string.Empty;
                                        columnName = docFileProp.GetRelatedColumns()[encodedKey];
                                        if (docFileProp.GetParentSet() != null)
                                        {
                                            // The sibling mapping in the same parent set whose
                                            // destination name matches, ignoring case, receives
                                            // the entity value through WriteFieldValue. The search
                                            // stops at the first match.
                                            foreach (ColumnMapping related in docFileProp.GetParentSet().GetColumns())
                                            {
                                                try
                                                {
                                                    if (!related.Equals(docFileProp) && string.Equals(columnName, related.GetDestinationFieldName(), StringComparison.InvariantCultureIgnoreCase))
                                                    {
                                                        if (typeof(FileItem).Equals(syncFP.GetType()))
                                                        {
                                                            WriteFieldValue(syncFP, related, pair.Value == null ? "" : pair.Value.ToString(), out relatedValue);
                                                        }
                                                        else
                                                        {
                                                            WriteFieldValue(syncFP, related, pair.Value == null ? "" : pair.Value.ToString(), out relatedValue);
                                                        }
                                                        break;
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    // A failure writing one related column is logged
                                                    // without stopping the other fields or instances.
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogResolve(), Messages.ObjectExceptionResolveEntityValue(), new object[] { Messages.ExceptionResolveRelatedColumn(), ex.Message });
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogResolve(), Messages.ObjectExceptionResolveEntityValue(), ex.Message);
            }
            return kc;
        }

        /// <summary>
        /// Resolves a key:value lookup text through the remote service. It returns a message
        /// explaining why the value could not be resolved, or an empty string when myval is blank.
        /// On success pval holds the display value and outcome holds the full result. Results are
        /// cached by the raw myval, so a repeated value skips the remote call.
        /// </summary>
        internal string ResolveLookupValue(ColumnMapping df, string myval, out string pval, out ImportSessionState.LookupOutcome outcome)
        {
            string FixedValue = string.Empty;
            string lookupKey, lookupValue;
            ResolvedLookupCache mmcol = null;
            pval = string.Empty;
            outcome = null;
            try
            {
                if (myval != null && myval.Trim() != string.Empty)
                {
                    if (spObjectRemote != null && spObjectRemote.IsAvailable)
                    {
                        if (TrySplitFieldKey(myval, out lookupKey, out lookupValue))
                        {
                            // A cache hit returns the stored display value and outcome and writes
                            // a log entry, and FixedValue stays empty.
                            if (Taxonomies_and_Fixed_Value != null && Taxonomies_and_Fixed_Value.ContainsKey(myval))
                            {
                                mmcol = Taxonomies_and_Fixed_Value[myval];
                                pval = mmcol.Value;
                                outcome = mmcol.Outcome;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogLookup(), Messages.ObjectExceptionFetchingMetadata(), new object[] { Messages.ExceptionFetchingMetadata13(), myval });
                            }
                            else
                            {
                                // The remote call receives the site URL, the list ID and the
                                // destination field name from the mapping's parent set, along with
                                // the split key and value. On success its out text becomes the
                                // return value.
                                outcome = spObjectRemote.ResolveLookup(df.GetParentSet().GetSession().GetSiteUrl(), df.GetParentSet().GetListId().ToString(), df.GetDestinationFieldName(), lookupKey, lookupValue, out FixedValue);

                                // Only an outcome with key, values and display value all present
                                // is accepted and cached. Anything else is wrapped into a
                                // not-found message that includes the column name and the
                                // service's text.
                                if (outcome != null && outcome.Key != null && outcome.Values != null && outcome.DisplayValue != null)
                                {
                                    pval = outcome.DisplayValue;
                                    if (Taxonomies_and_Fixed_Value == null)
                                    {
                                        Taxonomies_and_Fixed_Value = new Dictionary<string, ResolvedLookupCache>();
                                    }
                                    // Failed resolutions are never cached, so they are tried again
                                    // the next time the same value occurs.
                                    if (Taxonomies_and_Fixed_Value != null && !Taxonomies_and_Fixed_Value.ContainsKey(myval))
                                    {
                                        Taxonomies_and_Fixed_Value.Add(myval, new ResolvedLookupCache(pval, outcome));
                                    }
                                }
                                else
                                {
                                    FixedValue = Messages.LookupNotFoundPrefix() + df.GetInternalColumnName() + Messages.LookupNotFoundMiddle() + FixedValue + Messages.LookupNotFoundSuffix();
                                }
                            }
                        }
                        else
                        {
                            // Text without a key separator cannot be resolved and gives the
                            // key-not-valid message.
                            FixedValue = Messages.KeyNotValid() + df.GetInternalColumnName() + Messages.ValueNotResolvedSuffix();
                        }
                    }
                    else
                    {
                        FixedValue = Messages.RemoteNull() + df.GetInternalColumnName() + Messages.ValueNotResolvedSuffix();
                    }
                }
            }
            catch (Exception ex)
            {
                // An exception clears pval, and the exception message is returned as the result
                // text.
                pval = string.Empty;
                FixedValue = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogLookup(), Messages.ObjectExceptionFetchingMetadata(), new object[] { Messages.ExceptionResolveLookupValue(), ex.Message });
            }
            return FixedValue;
        }

        /// <summary>
        /// Returns the remote service's single value for columnValue. It returns an empty string
        /// when the service is unavailable or the call fails.
        /// </summary>
        internal string LookupSingleValue(string columnValue)
        {
            string ret = string.Empty;
            try
            {
                if (spObjectRemote != null && spObjectRemote.IsAvailable)
                {
                    ret = spObjectRemote.GetEnterpriseColumnSingleValueFromServer(columnValue);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogResolve(), Messages.ObjectExceptionEnterpriseValue(), new object[] { Messages.ExceptionEnterpriseValue(), ex.Message });
            }
            return ret;
        }

        /// <summary>
        /// Matches the runtime type exactly, so only FileItem and DocumentSource instances are
        /// written. Any other runtime type, including subclasses of these two, is left unchanged
        /// and nothing is logged.
        /// </summary>
        internal void SetItemFieldValue(ImportSession sfp, string fieldName, string myval)
        {
            if (typeof(FileItem).Equals(sfp.GetType()))
            {
                FileItem fp = null;
                fp = sfp as FileItem;
                fp.SetFieldValue(fieldName, myval);
                fp = null;
            }
            else if (typeof(DocumentSource).Equals(sfp.GetType()))
            {
                DocumentSource fp = null;
                fp = sfp as DocumentSource;
                fp.SetFieldValue(fieldName, myval);
                fp = null;
            }
        }

        /// <summary>
        /// Splits pValue into a key part and a value part. Text that starts with the user indicator
        /// and contains the bottom separator is cut seven characters after its start and seven
        /// characters after the last separator. Any other text is split at its first colon:
        /// "Customer:42" gives key "Customer" and value "42", and "a:b:c" gives "a" and "b:c".
        /// </summary>
        internal static bool TrySplitFieldKey(string pValue, out string type, out string val)
        {
            bool result = false;
            type = string.Empty;
            val = string.Empty;
            if (pValue.StartsWith(Messages.DocKITUserIndicator(), StringComparison.InvariantCultureIgnoreCase) && pValue.LastIndexOf(Messages.FieldNameIndicatesValueBottomSeparator(), StringComparison.InvariantCultureIgnoreCase) >= 0)
            {
                try
                {
                    int ValueSeparatorIndex = pValue.LastIndexOf(Messages.FieldNameIndicatesValueBottomSeparator(), StringComparison.InvariantCultureIgnoreCase);
                    val = pValue.Substring(ValueSeparatorIndex + 7);
                    // If the separator sits too close to the start for these offsets, Substring
                    // throws, and the error is logged and false is returned.
                    type = pValue.Substring(7, ValueSeparatorIndex - 7);
                    result = true;
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogLookup(), Messages.ErrorExceptionValidUserLookup(), new object[] { Messages.ExceptionValidUserLookup1(), ex.Message });
                }
            }
            else
            {
                try
                {
                    int ValueSeparatorIndex = pValue.IndexOf(':');
                    // Without a colon, both outputs stay empty and false is returned.
                    if (ValueSeparatorIndex > -1)
                    {
                        type = pValue.Substring(0, ValueSeparatorIndex);
                        val = pValue.Substring(ValueSeparatorIndex + 1);
                        result = true;
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogLookup(), Messages.ErrorExceptionValidUserLookup(), new object[] { Messages.ExceptionValidUserLookup2(), ex.Message });
                }
            }
            return result;
        }
        #endregion

        #region Misc

        /// <summary>
        /// Asks the Business Data web service at the session's site to resolve myval for the
        /// mapping's GetBuid value and entity names. It returns the identifier for a unique or
        /// multiple match and an empty string otherwise.
        /// </summary>
        internal string ResolveBdcIdentifier(ColumnMapping prop, string fieldName, string myval)
        {
            BDCFieldsResolver bdc = null;
            ResolveResult result = null;
            string ret = string.Empty;
            try
            {
                bdc = new BDCFieldsResolver();
                bdc.Url = SiteContext.GetSession().GetSiteUrl() + Messages.ExceptionBusinessDataWebServiceUrl();
                bdc.Credentials = SiteContext.GetSession().RequestManager.GetCredentials();
                result = bdc.Resolve(prop.GetBuid(), prop.GetEntityNames(), myval, fieldName);
                // When there are several matches, the identifier the service returned is accepted
                // as well.
                if (result.Status == ResolveStatus.UniqueMatch || result.Status == ResolveStatus.MultipleMatch)
                {
                    ret = result.Identifier.Value;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogResolve(), Messages.ObjectExceptionResolveValueByBDC(), ex.Message);
            }
            finally
            {
                // The proxy is disposed whether resolution succeeded, found nothing or threw.
                if (bdc != null)
                {
                    bdc.Dispose();
                    bdc = null;
                }
            }
            return ret;
        }

        /// <summary>
        /// Writes val to fieldName on a FileItem or DocumentSource, chosen by exact runtime type.
        /// The path is read first so a failure is logged with the item's path, the field and the
        /// value.
        /// </summary>
        internal void SetVersionedFieldValue(ImportSession sfp, SPVersionFamily version, string fieldName, string val)
        {
            string itemPath = string.Empty;
            try
            {
                if (typeof(FileItem).Equals(sfp.GetType()))
                {
                    FileItem fp = null;
                    fp = sfp as FileItem;
                    itemPath = fp.GetPath();
                    fp.SetFieldValue(fieldName, val);
                    fp = null;
                }
                else if (typeof(DocumentSource).Equals(sfp.GetType()))
                {
                    DocumentSource fp = null;
                    fp = sfp as DocumentSource;
                    itemPath = fp.GetPath();
                    fp.SetFieldValue(fieldName, val);
                    fp = null;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.MessageErrorLogImport(), Messages.ObjectExceptionSetVersionedField(), new object[] { itemPath, fieldName, val, ex.Message });
            }
        }
        #endregion
    }
    #endregion
}
