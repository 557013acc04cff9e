/*
 * Runs the import of one remote document and records its outcome in shared instance fields.
 * ImportFile first calls ProcessFile, which resets the per-file fields, applies date tokens and
 * import mappings, checks required metadata and the optional metadata rule, and logs and returns
 * false when a check fails. ResolveExistingFile then uses the existing-file and checked-out
 * settings to skip, overwrite, version or check in the destination copy, setting ResultNumber and
 * fb for each case. ImportFile then uploads, reconciles versions, writes the main log entry in a
 * finally block, saves the record and applies the configured document status. Fields such as
 * ResultNumber, fb, ResultRemarks, MetadataValidationMessage, cp, cq and ubryP carry state between
 * these steps, so the steps depend on running in this order.
 */
using System;
using BdcFields;
using Resources;

namespace DocumentImport
{
    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {
        #region method

        /// <summary>
        /// Looks up the list item for the document's FullUrl through ItemLocator. It returns null
        /// when ItemLocator or the document is null, or when the lookup throws; in that case the
        /// exception message is logged and not rethrown. The caller owns the returned item and must
        /// dispose it, as ValidateRequiredMetadata does in its finally block.
        /// </summary>
        private ItemMetadata OpenSourceStream(RemoteDocument SourceFileData)
        {
            ItemMetadata DocKITListItem = null;
            try
            {
                if ((ItemLocator != null) && (SourceFileData != null))
                {
                    DocKITListItem = ItemLocator.GetFile(SourceFileData.FullUrl);
                }
            }
            catch (System.Exception Ex)
            {
                Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.ckx(), ResourceStrings.cry(), Ex.Message);
            }
            return DocKITListItem;
        }

        /// <summary>
        /// Returns false only when the item exists and its properties hold a non-null entry for
        /// FieldName whose string form is non-empty. A null item, a null entry, an empty string or
        /// an exception while reading the properties all count as missing. So if the item could not
        /// be opened, every field checked against it is reported as missing.
        /// </summary>
        private bool IsMetadataMissing(ItemMetadata DocKITListItem, String FieldName)
        {
            bool IsEmpty = true;
            try
            {
                if ((DocKITListItem != null) && (DocKITListItem.GetListItemProperties()[FieldName] != null) && (!String.IsNullOrEmpty(DocKITListItem.GetListItemProperties()[FieldName].ToString())))
                {
                    IsEmpty = false;
                }
            }
            catch (System.Exception Ex)
            {
                // A failed lookup counts the field as missing, so the field is added to the
                // validation message rather than passing silently.
                IsEmpty = true;
                Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.ckx(), ResourceStrings.crx(), Ex.Message);
            }
            return IsEmpty;
        }

        /// <summary>
        /// Adds one entry to MetadataValidationMessage for each candidate field that has no value,
        /// and sets cq and ubryP once a field is found. A candidate is an AppConfig.dep entry that
        /// is non-null and visible, has an empty ParentName and is not among ColumnRegistry.iQouu's
        /// values. When gr is set the field must also be named in gr.ro; otherwise it must be
        /// IsEnabled. When ct is true, fields in ColumnRegistry.dbq are excluded as well.
        /// </summary>
        private void ValidateRequiredMetadata(RemoteDocument SourceFileData)
        {
            ItemMetadata DocKITListItem = null;
            try
            {
                // The existing list item is opened only when neither the existing-file option nor
                // the checked-out option is Overwrite. In the other case DocKITListItem stays
                // null, and IsMetadataMissing reports every candidate field as missing.
                if (((AppConfig2.CheckInSettings.czp != ImportOptions.ExistingFileSettingsOptions.Overwrite) && (AppConfig2.CheckInSettings.T7RBRZ != ImportOptions.CheckedOutUserOptions.Overwrite)))
                {
                    DocKITListItem = this.OpenSourceStream(SourceFileData);
                }
                // MetadataValidationMessage must not be null: the != String.Empty test lets null through, and
                // EndsWith then throws into the outer catch.
                if ((this.MetadataValidationMessage != String.Empty) && (!this.MetadataValidationMessage.EndsWith(ResourceStrings.ϋ())))
                {
                    // Text already in the message that does not end with the ϋ string gets the bxn
                    // string before any field entries are added.
                    this.MetadataValidationMessage += ResourceStrings.bxn();
                }
                // With gr set, membership in gr.ro decides which fields are checked. Without gr,
                // each field's IsEnabled flag decides instead. The ct flag then picks between two
                // loops that differ only in the ColumnRegistry.dbq exclusion.
                if (this.gr != null)
                {
                    try
                    {
                        // When ct is true this loop also skips fields found in ColumnRegistry.dbq;
                        // the else loop does not.
                        if (this.ct == true)
                        {
                            foreach (BdcField lookupSynColumnMap in AppConfig.dep)
                            {
                                if ((lookupSynColumnMap != null) && (lookupSynColumnMap.IsVisible == true) && (this.gr.ro.Contains(lookupSynColumnMap.Name)) && (lookupSynColumnMap.ParentName == String.Empty) && (!ColumnRegistry.iQouu.ContainsValue(lookupSynColumnMap)) && (!ColumnRegistry.dbq.Contains(lookupSynColumnMap))
                                    && (this.IsMetadataMissing(DocKITListItem, lookupSynColumnMap.Name)))
                                {
                                    // cq is set for each missing field. ProcessFile later reads it
                                    // to report code -10, and ImportFile reads it to stop the
                                    // direct upload.
                                    this.cq = true;
                                    // Entries are joined by the ϋ string, and each entry is θ +
                                    // the field Title + cpt. For example, from an empty message,
                                    // missing fields A and B give θAcpt, then ϋ, then θBcpt. The ϋ
                                    // is skipped if cpt itself already ends with it.
                                    if ((this.MetadataValidationMessage != String.Empty) && (!this.MetadataValidationMessage.EndsWith(ResourceStrings.ϋ())))
                                    {
                                        this.MetadataValidationMessage += ResourceStrings.ϋ();
                                    }
                                    this.MetadataValidationMessage = this.MetadataValidationMessage + ResourceStrings.θ() + lookupSynColumnMap.Title + ResourceStrings.cpt();
                                    // ubryP follows whether the message is non-empty after the
                                    // append; ProcessFile and ImportFile use it to decide whether
                                    // the CSV row is written.
                                    this.ubryP = (this.MetadataValidationMessage != String.Empty);
                                }
                            }
                        }
                        else
                        {
                            foreach (BdcField lookupSynColumnMap in AppConfig.dep)
                            {
                                if ((lookupSynColumnMap != null) && (lookupSynColumnMap.IsVisible == true) && (this.gr.ro.Contains(lookupSynColumnMap.Name)) && (lookupSynColumnMap.ParentName == String.Empty) && (!ColumnRegistry.iQouu.ContainsValue(lookupSynColumnMap)) && (this.IsMetadataMissing(DocKITListItem, lookupSynColumnMap.Name)))
                                {
                                    this.cq = true;
                                    if ((this.MetadataValidationMessage != String.Empty) && (!this.MetadataValidationMessage.EndsWith(ResourceStrings.ϋ())))
                                    {
                                        this.MetadataValidationMessage += ResourceStrings.ϋ();
                                    }
                                    this.MetadataValidationMessage = this.MetadataValidationMessage + ResourceStrings.θ() + lookupSynColumnMap.Title + ResourceStrings.cpt();
                                    this.ubryP = (this.MetadataValidationMessage != String.Empty);
                                }
                            }
                        }
                    }
                    catch (System.Exception Ex)
                    {
                        // An exception in the loop stops the remaining fields and is logged with
                        // cpv. The entries, cq and ubryP set before it are kept.
                        Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.crv(), new object[] { ResourceStrings.cpv(), Ex.Message });
                    }
                }
                else
                {
                    try
                    {
                        if (this.ct == true)
                        {
                            foreach (BdcField lookupSynColumnMap in AppConfig.dep)
                            {
                                // Same filter as the gr branch, but IsEnabled replaces the gr.ro
                                // membership test.
                                if ((lookupSynColumnMap != null) && (lookupSynColumnMap.IsVisible == true) && (lookupSynColumnMap.IsEnabled) && (lookupSynColumnMap.ParentName == String.Empty) && (!ColumnRegistry.iQouu.ContainsValue(lookupSynColumnMap)) && (!ColumnRegistry.dbq.Contains(lookupSynColumnMap))
                                    && (this.IsMetadataMissing(DocKITListItem, lookupSynColumnMap.Name)))
                                {
                                    this.cq = true;
                                    if ((this.MetadataValidationMessage != String.Empty) && (!this.MetadataValidationMessage.EndsWith(ResourceStrings.ϋ())))
                                    {
                                        this.MetadataValidationMessage += ResourceStrings.ϋ();
                                    }
                                    this.MetadataValidationMessage = this.MetadataValidationMessage + ResourceStrings.θ() + lookupSynColumnMap.Title + ResourceStrings.cpt();
                                    this.ubryP = (this.MetadataValidationMessage != String.Empty);
                                }
                            }
                        }
                        else
                        {
                            foreach (BdcField lookupSynColumnMap in AppConfig.dep)
                            {
                                // Without ct, ColumnRegistry.dbq is not consulted, so a field
                                // listed there can still be reported.
                                if ((lookupSynColumnMap != null) && (lookupSynColumnMap.IsVisible == true) && (lookupSynColumnMap.IsEnabled) && (lookupSynColumnMap.ParentName == String.Empty) && (!ColumnRegistry.iQouu.ContainsValue(lookupSynColumnMap)) && (this.IsMetadataMissing(DocKITListItem, lookupSynColumnMap.Name)))
                                {
                                    this.cq = true;
                                    if ((this.MetadataValidationMessage != String.Empty) && (!this.MetadataValidationMessage.EndsWith(ResourceStrings.ϋ())))
                                    {
                                        this.MetadataValidationMessage += ResourceStrings.ϋ();
                                    }
                                    this.MetadataValidationMessage = this.MetadataValidationMessage + ResourceStrings.θ() + lookupSynColumnMap.Title + ResourceStrings.cpt();
                                    this.ubryP = (this.MetadataValidationMessage != String.Empty);
                                }
                            }
                        }
                    }
                    catch (System.Exception Ex)
                    {
                        // Logged with crw rather than cpv, so the log shows which of the two
                        // branches failed.
                        Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.crv(), new object[] { ResourceStrings.crw(), Ex.Message });
                    }
                }
            }
            catch (System.Exception Ex)
            {
                // Exceptions raised outside the loops are logged here and not passed to
                // ProcessFile, which goes on with whatever flags and message text were already
                // set.
                Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.crv(), Ex.Message);
            }
            finally
            {
                // The item from OpenSourceStream is disposed on every path through the method,
                // including after a logged error.
                if (DocKITListItem != null)
                {
                    DocKITListItem.Dispose();
                    DocKITListItem = null;
                }
            }
        }

        /// <summary>
        /// Runs the checks before upload for one document and returns true only when ImportFile may
        /// go on to ResolveExistingFile. It returns false when CheckNewFileOption rejects the
        /// document, when ShouldMoveItem declines, when any check fails, and during a task
        /// validation run. In the failure case this method itself writes the remarks, the CSV row
        /// and the main log entry. In all cases it leaves ResultNumber, fb and ResultRemarks
        /// describing the document.
        /// </summary>
        private bool ProcessFile(RemoteDocument SourceFileData, String DestinationFolder, double FileSize)
        {
            // Set before CheckNewFileOption, so these fields hold this document's values even when
            // that call rejects it.
            this.XPmaEZ = DestinationFolder;
            this.currentPath = SourceFileData.FullUrl;

            // CheckNewFileOption returns false for a document that exists while the existing-file
            // option is DontOverwrite. It has already logged and counted that skip, so the else
            // branch only resets the status fields.
            if (this.CheckNewFileOption(SourceFileData, FileSize))
            {
                // ResetState runs before the per-file fields are assigned, so the assignments
                // below are not overwritten by it.
                this.ResetState();

                this.statusText = ResourceStrings.crm();

                // The ZLQ3L test against the ª string recurs through this file. Here it picks cqs
                // or cqt for ez, and in ImportFile it picks between the direct upload and the
                // four-argument overload.
                this.ez = (this.ZLQ3L != ResourceStrings.ª()) ? ResourceStrings.cqs() : ResourceStrings.cqt();

                // These starting values are what later checks test for. Code 0 lets
                // DecideFileAction run in the failure block, and an empty fb lets the cq and
                // pending-actions checks set their own code.
                this.ResultNumber = 0;

                this.ResultRemarks = "";

                this.fb = "";

                this.fd = ResourceStrings.ati();

                this.fe = ResourceStrings.ati();

                // fc records the start time for this document; ImportFile passes it to SaveRecord.
                this.fc = DateTime.Now;

                this.RecordElapsedTime();

                if (this.ZLQ3L != ResourceStrings.ª())
                {
                    this.LoadFileInfo(DestinationFolder);
                }

                // Counted for every document that passes CheckNewFileOption, before any check
                // runs, so documents that fail later are included. totalSize adds cz as it stands
                // here; ImportFile recomputes cz only after a direct upload.
                this.handledItemCount += 1;
                this.totalSize += this.cz;
                // fe takes the document's Author only when the document exists; otherwise it keeps
                // the ati value set above.
                this.cx = SourceFileData.Exists;

                if (this.cx)
                {
                    this.fe = SourceFileData.Author;
                }

                this.WriteSummaryLog();

                // In bOaGt mode, ShouldMoveItem can end processing, and this method then writes no
                // log entry of its own. An Author equal to the Щ string is passed as ati instead.
                if (this.bOaGt)
                {
                    if (!this.ShouldMoveItem(SourceFileData, DestinationFolder, SourceFileData.FullUrl, (SourceFileData.Author == ResourceStrings.Щ()) ? ResourceStrings.ati() : SourceFileData.Author))
                    {
                        return false;
                    }
                }
                this.ReplaceDateTokens(SourceFileData, DestinationFolder);

                // Cleared for each document before the mappings run, so it is empty when
                // ApplyImportMappings starts.
                ColumnRegistry.dbu.Clear();

                this.ApplyImportMappings(SourceFileData, DestinationFolder);

                // This must run after ApplyImportMappings, because it reads MetadataValidationMessage, cq and ubryP,
                // and the cq and ubryP values it sets are used by the checks that follow.
                this.ValidateRequiredMetadata(SourceFileData);

                // The default ErrorOccurred and the empty ErrorMessage matter only when fr is set.
                // Without fr, cp is forced true and neither value is consulted.
                DocumentImporter.MetadataRuleValidationResult MetaDataValidateStatus = DocumentImporter.MetadataRuleValidationResult.ErrorOccurred;

                String ErrorMessage = "";

                if (this.fr)
                {
                    // The rule result combines with the dfp setting. With dfp on, only Satisfied
                    // sets cp; with dfp off, only UnSatisfied sets it; ErrorOccurred clears it.
                    // Any other pair leaves cp unchanged: for example, dfp on with UnSatisfied
                    // keeps cp's earlier value.
                    MetaDataValidateStatus = this.ValidateMetadataRule(out ErrorMessage);

                    if (MetaDataValidateStatus == MetadataRuleValidationResult.Satisfied)
                    {
                        if (AppConfig2.deb.dfp)
                        {
                            this.cp = true;
                        }
                    }
                    else if (MetaDataValidateStatus == MetadataRuleValidationResult.UnSatisfied)
                    {
                        if (!AppConfig2.deb.dfp)
                        {
                            this.cp = true;
                        }
                    }
                    else if (MetaDataValidateStatus == MetadataRuleValidationResult.ErrorOccurred)
                    {
                        this.cp = false;
                    }
                }
                else
                {
                    this.cp = true;
                }


                // A rule error gives -704 and puts the rule's error text in ResultRemarks. Any
                // other reason cp is false gives 20 with crn.
                if (!cp)
                {
                    if (MetaDataValidateStatus == MetadataRuleValidationResult.ErrorOccurred)
                    {
                        this.ResultNumber = -704;
                        this.fb = ResourceStrings.cpb();
                        this.ResultRemarks = ErrorMessage;
                    }
                    else
                    {
                        this.ResultNumber = 20;
                        this.fb = ResourceStrings.crn();
                    }
                }

                // Checks run in sequence and each overwrites ResultNumber and fb. So a false
                // U8PaWZ replaces a rule failure set just above with -705, and hf becomes the
                // remarks.
                if (!this.U8PaWZ)
                {
                    this.ResultNumber = -705;
                    this.fb = ResourceStrings.cpd();
                    this.ResultRemarks = this.hf;
                }

                // When there is validation text and ImportedMetadataTable is set, it is prefixed
                // with cro or crp, unless both ct and cu are set. cro is used when cp is false or
                // cq or cr is set; otherwise crp is used.
                if (this.ubryP)
                {
                    if ((!this.ct) || (!this.cu))
                    {
                        if (this.ImportedMetadataTable != null)
                        {
                            if ((!cp) || (cq) || (cr))
                            {
                                this.MetadataValidationMessage = CombinePath(ResourceStrings.cro(), MetadataValidationMessage);
                            }
                            else
                            {
                                this.MetadataValidationMessage = CombinePath(ResourceStrings.crp(), MetadataValidationMessage);
                            }
                        }
                    }
                }

                // A missing required field gives -10 with cpg only if no earlier check set fb.
                // Otherwise the existing fb text gets bxn and keeps its code. Either way cph or
                // crq is then appended, chosen by ZLQ3L.
                if (this.cq)
                {
                    if (this.fb == "")
                    {
                        this.ResultNumber = -10;
                        this.fb = ResourceStrings.cpg();
                    }
                    else
                    {
                        this.fb += ResourceStrings.bxn();
                    }
                    if (this.ZLQ3L == ResourceStrings.ª())
                    {
                        this.fb += ResourceStrings.cph();
                    }
                    else
                    {
                        this.fb += ResourceStrings.crq();
                    }
                }

                // The file name check runs on validation runs or when czs is on. A failure
                // overrides ResultNumber with -7 and replaces both fb and ResultRemarks,
                // discarding the texts set above.
                if (this._isTaskValidationRun || AppConfig2.CheckInSettings.czs)
                {
                    if (!IsValidFileName(SourceFileData.FullUrl))
                    {
                        this.ResultNumber = -7;
                        this.ResultRemarks = ResourceStrings.cpi();
                        this.fb = ResourceStrings.crr();
                    }
                }

                // Pending actions give -10 with crs only when no earlier check set fb; otherwise
                // the earlier code and text stand.
                if ((!this.HasNoPendingActions) && (this.fb == ""))
                {
                    this.ResultNumber = -10;
                    this.fb = ResourceStrings.crs();
                }

                // The failure block builds the final remarks and writes the CSV row and log entry.
                // On validation runs it may apply permissions, and it counts progress before
                // returning false.
                if (((this.cp == false) || (this.U8PaWZ == false) || (this.cq == true) || (this._isTaskValidationRun == true) || (!HasNoPendingActions)))
                {
                    if (this.ubryP)
                    {
                        // gn guards UpsertSummaryRow, so it runs only when this point is reached
                        // with gn false and ct set, after which gn stays true.
                        if ((this.gn == false) && ct)
                        {
                            this.gn = true;
                            this.UpsertSummaryRow();
                        }
                        // The CSV row gets dt and the validation text, then the same text is added
                        // to ResultRemarks after cnd.
                        this.WriteRowToCsv(this.dt, this.MetadataValidationMessage);
                        this.ResultRemarks = CombinePath(ResultRemarks, ResourceStrings.cnd() + this.MetadataValidationMessage);
                    }
                    // cv only adds a bxn break to the remarks, while cw also appends cne followed
                    // by dq.
                    if ((this.cv == true) && (this.ResultRemarks != String.Empty) && (!this.ResultRemarks.EndsWith(ResourceStrings.ϋ())))
                    {
                        this.ResultRemarks += ResourceStrings.bxn();
                    }
                    if (this.cw == true)
                    {
                        if ((this.ResultRemarks != String.Empty) && (!this.ResultRemarks.EndsWith(ResourceStrings.ϋ())))
                        {
                            this.ResultRemarks += ResourceStrings.bxn();
                        }
                        this.ResultRemarks += ResourceStrings.cne() + this.dq;
                    }
                    // approvalStatusError gets the cow prefix, while dr and ds are appended as
                    // they are. ImportFile's finally adds cnf and cng prefixes to dr and ds.
                    if (this.approvalStatusError != "")
                    {
                        this.ResultRemarks = CombinePath(ResultRemarks, ResourceStrings.cow() + this.approvalStatusError);
                    }
                    if (this.dr != "")
                    {
                        this.ResultRemarks = CombinePath(ResultRemarks, this.dr);
                    }
                    if (this.ds != "")
                    {
                        this.ResultRemarks = CombinePath(ResultRemarks, this.ds);
                    }

                    if (_isTaskValidationRun)
                    {
                        // bo must hold a NetworkCredential here, because the cast throws for any
                        // other type and a null result fails at UserName.
                        System.Net.NetworkCredential NetworkCredential = (System.Net.NetworkCredential)this.bo;

                        if (AppConfig2.NtfsOptions.qyTM0 == Pelvera.DocKIT.NTFSMappingOptions.AssignFromMapping)
                        {
                            // With AssignFromMapping, permissions are applied only when the user
                            // is in the site group or jq accepts the user. Otherwise the remarks
                            // name the user between cot and cou. fx is cleared before
                            // ApplyPermissionsMapping runs.
                            if (this.IsUserInSiteGroup(NetworkCredential.UserName) || this.jq(SourceFileData, null, NetworkCredential.UserName, false))
                            {
                                this.fx = false;
                                this.ApplyPermissionsMapping(SourceFileData, null, DestinationFolder, false);
                            }
                            else
                            {
                                this.ResultRemarks = CombinePath(ResultRemarks, ResourceStrings.cot() + NetworkCredential.UserName + ResourceStrings.cou());
                            }
                        }
                    }

                    // Progress is advanced for rejected documents too, so the total still reaches
                    // the sum of all file sizes.
                    this.CompletedProgressUnits += FileSize;

                    // DecideFileAction runs only when no check set a code. A validation run that
                    // passes every check keeps code 0 and reaches it.
                    if (this.ResultNumber == 0)
                    {
                        this.DecideFileAction(SourceFileData);
                    }
                    this.WriteMainLogEntry();

                    this.RecordElapsedTime();

                    // DecrementRetries runs on this return path and on the success path below, but
                    // not on the early ShouldMoveItem return.
                    this.DecrementRetries();

                    return false;
                }

                this.DecrementRetries();

                // When _isTaskValidationRun is set the method returns false even after all checks pass. The
                // failure block above also returns false, since it is entered whenever _isTaskValidationRun is
                // true.
                if (this._isTaskValidationRun)
                {
                    return false;
                }

                return true;
            }
            else
            {
                this.ResetState();

                this.statusText = ResourceStrings.crt();

                this.ez = (this.ZLQ3L != ResourceStrings.ª()) ? ResourceStrings.cru() : ResourceStrings.cru();

                this.ResultNumber = 0;

                this.ResultRemarks = "";

                this.fb = "";

                this.fd = ResourceStrings.ati();

                this.fe = ResourceStrings.ati();

                this.fc = DateTime.Now;

                this.RecordElapsedTime();
            }
            return false;
        }

        /// <summary>
        /// Returns true whenever czs is off, or when none of ubryP, cs, cr, cw, qsvqbZ and cq is
        /// set. With ct set, any one of them gives false. Without ct, only the five flags other
        /// than ubryP count. For example, with czs on, ct off and only ubryP set, the result is
        /// true.
        /// </summary>
        private bool HasNoPendingActions
        {
            get
            {
                if (AppConfig2.CheckInSettings.czs)
                {
                    if (ubryP || cs || cr || cw || qsvqbZ || cq)
                    {
                        if (ct)
                        {
                            return false;
                        }
                        return ((cs == false) && (cr == false) && (cw == false) && (qsvqbZ == false) && (cq == false));
                    }
                    else
                    {
                        return true;
                    }
                }
                else
                {
                    return true;
                }
            }
        }

        /// <summary>
        /// Decides what happens to a destination copy that exists and sets ResultNumber and fb. It
        /// returns false after logging, counting fm where it skips the document, and advancing
        /// progress when the document is skipped or a step fails. It returns true when the upload
        /// should go ahead.
        /// </summary>
        private bool ResolveExistingFile(RemoteDocument SourceFileData, double FileSize)
        {
            // In bOaGt mode only existence matters. A missing document gives 3 with crb when cy is
            // set, and 1 with crc when it is not. An existing one gives 1 with crd. Every bOaGt
            // case reaches the final return true.
            if (this.bOaGt)
            {
                if (!SourceFileData.Exists)
                {
                    if (this.cy)
                    {
                        this.ResultNumber = 3;
                        this.fb = ResourceStrings.crb();
                    }
                    else
                    {
                        this.ResultNumber = 1;
                        this.fb = ResourceStrings.crc();
                    }
                }
                else
                {
                    this.ResultNumber = 1;
                    this.fb = ResourceStrings.crd();
                }
            }
            else
            {
                // Without bOaGt, a missing document is handled the same way, and an existing one
                // falls to the switch on the existing-file option.
                if (!SourceFileData.Exists)
                {
                    if (this.cy)
                    {
                        this.ResultNumber = 3;
                        this.fb = ResourceStrings.crb();
                    }
                    else
                    {
                        this.ResultNumber = 1;
                        this.fb = ResourceStrings.crc();
                    }
                }
                else
                {
                    // DontOverwrite, CreateNewFile without either name setting, LeaveAsIs on a
                    // checked-out file and the -2 case all log a skip, count fm and progress, and
                    // return false.
                    switch (AppConfig2.CheckInSettings.czp)
                    {
                        case ImportOptions.ExistingFileSettingsOptions.DontOverwrite:
                            {
                                this.ResultNumber = 2;
                                this.fb = ResourceStrings.cra();
                                this.fm++;
                                this.WriteMainLogEntry();
                                this.CompletedProgressUnits += FileSize;
                                this.RecordElapsedTime();
                                return false;
                            }
                        case ImportOptions.ExistingFileSettingsOptions.Overwrite:
                            {
                                // Filled only when a checked-out document cannot be rolled back.
                                // It starts with the ResultRemarks present at that moment,
                                // followed by cre formatted with CheckedOutBy.
                                string CheckOutMessage = "";
                                // The check-out message is built only when rolling back a
                                // checked-out file fails. It is prefixed to ResultRemarks only if the next
                                // step also fails.
                                if ((SourceFileData.IsCheckedOut) && (!this.TryRollbackFolder(SourceFileData)))
                                {
                                    CheckOutMessage = this.ResultRemarks + String.Format(ResourceStrings.cre(), SourceFileData.CheckedOutBy);
                                }
                                // If the undo fails the result is -3 with crf, and the check-out
                                // text goes in front of the current remarks. On success cy is set,
                                // cx is cleared and the result becomes 3 with crb.
                                if (!this.TryUndoFolder(SourceFileData))
                                {
                                    this.ResultNumber = -3;
                                    this.fb = ResourceStrings.crf();
                                    if (CheckOutMessage != "")
                                    {
                                        this.ResultRemarks = CheckOutMessage + ResourceStrings.bxn() + this.ResultRemarks;
                                    }
                                    this.WriteMainLogEntry();
                                    this.CompletedProgressUnits += FileSize;
                                    this.RecordElapsedTime();
                                    return false;
                                }
                                else
                                {
                                    this.cy = true;
                                    SourceFileData.ResetStatus();
                                    this.cx = false;
                                    this.ResultNumber = 3;
                                    this.fb = ResourceStrings.crb();
                                }
                            }
                            break;
                        case ImportOptions.ExistingFileSettingsOptions.CreateNewFile:
                            {
                                // CreateNewFile goes ahead only when czw or czv is non-empty;
                                // otherwise the document is skipped with code 2. Exists is read
                                // again here; when it now reports false, the status is reset and
                                // the result becomes 3 with crg.
                                if (!String.IsNullOrEmpty(AppConfig2.CheckInSettings.czw) || !String.IsNullOrEmpty(AppConfig2.CheckInSettings.czv))
                                {
                                    if (SourceFileData.Exists != true)
                                    {
                                        SourceFileData.ResetStatus();
                                        this.cx = false;
                                        this.ResultNumber = 3;
                                        this.fb = ResourceStrings.crg();
                                    }
                                }
                                else
                                {
                                    this.ResultNumber = 2;
                                    this.fb = ResourceStrings.cra();
                                    this.fm++;
                                    this.WriteMainLogEntry();
                                    this.CompletedProgressUnits += FileSize;
                                    this.RecordElapsedTime();
                                    return false;
                                }
                            }
                            break;
                        case ImportOptions.ExistingFileSettingsOptions.CreateNewVersion:
                            {
                                // When ZLQ3L differs from ª, a new version needs des or mocWeZ,
                                // and without either the document is skipped with -2 and crl.
                                // Under ª that requirement does not apply, but the checked-out
                                // handling below is the same.
                                if (this.ZLQ3L != ResourceStrings.ª())
                                {
                                    if (AppConfig.des || AppConfig.mocWeZ)
                                    {
                                        if (SourceFileData.IsCheckedOut)
                                        {
                                            // For a checked-out document, LeaveAsIs skips it with
                                            // code 2, using cri for task type ª and cra otherwise.
                                            // Overwrite gives 3 with crj. CheckIn calls
                                            // TrySetFolderPermissions and fails with -4 and crk if
                                            // that returns false; on success it resets the status
                                            // and gives 1 with crh. When the task type is ª,
                                            // Overwrite and a successful CheckIn leave
                                            // ResultNumber and fb as they were.
                                            switch (AppConfig2.CheckInSettings.T7RBRZ)
                                            {
                                                case ImportOptions.CheckedOutUserOptions.LeaveAsIs:
                                                    {
                                                        this.ResultNumber = 2;

                                                        if (AppConfig2.GetTaskType() == ResourceStrings.ª())
                                                        {
                                                            this.fb = ResourceStrings.cri();
                                                        }
                                                        else
                                                        {
                                                            this.fb = ResourceStrings.cra();
                                                        }
                                                        this.fm++;
                                                        this.WriteMainLogEntry();
                                                        this.CompletedProgressUnits += FileSize;
                                                        this.RecordElapsedTime();
                                                        return false;
                                                    }
                                                case ImportOptions.CheckedOutUserOptions.Overwrite:
                                                    if (AppConfig2.GetTaskType() != ResourceStrings.ª())
                                                    {
                                                        this.ResultNumber = 3;
                                                        this.fb = ResourceStrings.crj();
                                                    }
                                                    break;
                                                case ImportOptions.CheckedOutUserOptions.CheckIn:
                                                    if (!this.TrySetFolderPermissions(SourceFileData))
                                                    {
                                                        this.ResultNumber = -4;
                                                        this.fb = ResourceStrings.crk();
                                                        this.WriteMainLogEntry();
                                                        this.CompletedProgressUnits += FileSize;
                                                        this.RecordElapsedTime();
                                                        return false;
                                                    }
                                                    SourceFileData.ResetStatus();
                                                    if (AppConfig2.GetTaskType() != ResourceStrings.ª())
                                                    {
                                                        this.ResultNumber = 1;
                                                        this.fb = ResourceStrings.crh();
                                                    }
                                                    break;


                                            }
                                        }
                                        else
                                        {
                                            // A document that is not checked out gives 1 with crh,
                                            // except for task type ª, which keeps the earlier code
                                            // and text.
                                            if (AppConfig2.GetTaskType() != ResourceStrings.ª())
                                            {
                                                this.ResultNumber = 1;
                                                this.fb = ResourceStrings.crh();
                                            }
                                        }
                                    }
                                    else
                                    {
                                        this.ResultNumber = -2;
                                        this.fb = ResourceStrings.crl();
                                        this.fm++;
                                        this.WriteMainLogEntry();
                                        this.CompletedProgressUnits += FileSize;
                                        this.RecordElapsedTime();
                                        return false;
                                    }
                                }
                                else
                                {
                                    if (!SourceFileData.IsCheckedOut)
                                    {
                                        if (AppConfig2.GetTaskType() != ResourceStrings.ª())
                                        {
                                            this.ResultNumber = 1;
                                            this.fb = ResourceStrings.crh();
                                        }
                                    }
                                    else
                                    {
                                        // Same three checked-out options as the branch above, with
                                        // the same codes and texts.
                                        switch (AppConfig2.CheckInSettings.T7RBRZ)
                                        {
                                            case ImportOptions.CheckedOutUserOptions.LeaveAsIs:
                                                {
                                                    this.ResultNumber = 2;

                                                    if (AppConfig2.GetTaskType() == ResourceStrings.ª())
                                                    {
                                                        this.fb = ResourceStrings.cri();
                                                    }
                                                    else
                                                    {
                                                        this.fb = ResourceStrings.cra();
                                                    }

                                                    this.fm++;
                                                    this.WriteMainLogEntry();
                                                    this.CompletedProgressUnits += FileSize;
                                                    this.RecordElapsedTime();
                                                    return false;
                                                }
                                            case ImportOptions.CheckedOutUserOptions.Overwrite:
                                                if (AppConfig2.GetTaskType() != ResourceStrings.ª())
                                                {
                                                    this.ResultNumber = 3;
                                                    this.fb = ResourceStrings.crj();
                                                }
                                                break;
                                            case ImportOptions.CheckedOutUserOptions.CheckIn:
                                                if (!this.TrySetFolderPermissions(SourceFileData))
                                                {
                                                    this.ResultNumber = -4;
                                                    this.fb = ResourceStrings.crk();
                                                    this.WriteMainLogEntry();
                                                    this.CompletedProgressUnits += FileSize;
                                                    this.RecordElapsedTime();
                                                    return false;
                                                }
                                                SourceFileData.ResetStatus();
                                                if (AppConfig2.GetTaskType() != ResourceStrings.ª())
                                                {
                                                    this.ResultNumber = 1;
                                                    this.fb = ResourceStrings.crh();
                                                }
                                                break;
                                        }
                                    }
                                }
                            }
                            break;

                    }
                }
            }
            // Reached by every path that did not skip or fail, including the switch cases that
            // only set a code.
            return true;
        }

        /// <summary>
        /// The only test is an existing document while the existing-file option is DontOverwrite.
        /// That case is logged as a skip with code 2 and cra, counted in fm and progress, and the
        /// method returns false. Every other document returns true with no field changed.
        /// </summary>
        private bool CheckNewFileOption(RemoteDocument SourceFileData, double FileSize)
        {
            if ((SourceFileData.Exists) && (AppConfig2.CheckInSettings.czp == ImportOptions.ExistingFileSettingsOptions.DontOverwrite))
            {
                this.ResultNumber = 2;
                this.fb = ResourceStrings.cra();
                this.fm++;
                this.WriteMainLogEntry();
                this.CompletedProgressUnits += FileSize;
                this.RecordElapsedTime();
                return false;
            }
            return true;
        }

        /// <summary>
        /// Acts only in bOaGt mode, for a positive RowId and a document that exists and is not
        /// checked out; otherwise it returns true and changes nothing. When gl is set, gl.dbn and
        /// qCZj4Z hold and an approval status is configured, the item's approval is set to Pending
        /// through gl.uc8pi. The TryPrepareFolder result is then returned and stored in cn.
        /// ReconcileVersion reads cn to decide on a rollback.
        /// </summary>
        private bool UpdateApprovalStatus(RemoteDocument SourceFileData)
        {
            bool Status = true;
            if (this.bOaGt && (RowId > 0) && (SourceFileData.Exists) && (!SourceFileData.IsCheckedOut))
            {
                if ((this.gl != null) && this.gl.dbn && AppConfig.qCZj4Z && (ImportSettings.MetadataSettings.FileContentApprovalStatus != Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.None))
                {
                    Pelvera.Dockit.Importing.DocKITListManagement12.SPMetadataUpdateDetails VersionUpdateDetails = new Pelvera.Dockit.Importing.DocKITListManagement12.SPMetadataUpdateDetails();
                    VersionUpdateDetails.UpdateType = Pelvera.Dockit.Importing.DocKITListManagement12.SPMetadataUpdateType.UpdateApprovalStatus;
                    VersionUpdateDetails.ApprovalStatusType = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType.Pending;
                    // The comment sent with the Pending status comes from dv.
                    VersionUpdateDetails.Comment = this.dv;
                    this.gl.uc8pi(SourceFileData.FullUrl, VersionUpdateDetails);
                }


                Status = this.TryPrepareFolder(SourceFileData);

                this.cn = Status;
            }
            return Status;
        }

        /// <summary>
        /// Imports one document end to end. ProcessFile and then ResolveExistingFile act as gates,
        /// and the remaining steps run only when both return true. The finally block advances
        /// progress, builds the remarks, writes the CSV row and the main log entry whatever the
        /// upload result. Only on success does the method log size milestones, call SaveRecord and
        /// apply the configured document status.
        /// </summary>
        private void ImportFile(RemoteDocument SourceFileData, String DestinationFolder, double FileSize)
        {
            bool Status = false;
            if (this.ProcessFile(SourceFileData, DestinationFolder, FileSize))
            {
                if (this.ResolveExistingFile(SourceFileData, FileSize))
                {
                    bool CheckInCheckOutProcessResult = true;
                    try
                    {
                        // In bOaGt mode, a false result from UpdateApprovalStatus stops the upload
                        // with -21 and cqy. Without bOaGt the result is ignored.
                        CheckInCheckOutProcessResult = this.UpdateApprovalStatus(SourceFileData);
                        if (!this.bOaGt || CheckInCheckOutProcessResult)
                        {
                            // A false cp from ProcessFile blocks the upload here with -20 and cqx.
                            if (this.cp)
                            {
                                // fe is cleared so that TryUploadItem, through its out parameter,
                                // is the only source of its value.
                                this.fe = string.Empty;

                                if (this.ZLQ3L == ResourceStrings.ª())
                                {
                                    // A missing required field stops the direct upload with -10
                                    // and cqw, while later steps such as the AppConfig.dev step
                                    // still run.
                                    if (this.cq == true)
                                    {
                                        this.ResultNumber = -10;
                                        this.fb = ResourceStrings.cqw();
                                    }
                                    else
                                    {
                                        bool IsPrepared = false;

                                        // The destination is prepared only for a document that is
                                        // not checked out, and only when czr is set or neither des
                                        // nor mocWeZ is. IsPrepared then decides whether the later
                                        // permission step runs.
                                        bool CheckDestinationCheckInStatus = AppConfig2.CheckInSettings.czr || ((!AppConfig.des) && (!AppConfig.mocWeZ));

                                        if (!SourceFileData.IsCheckedOut)
                                        {
                                            if (CheckDestinationCheckInStatus)
                                            {
                                                IsPrepared = TryPrepareFolder(SourceFileData);
                                            }
                                        }

                                        // TryUploadItem fills fe and fd. fd must be numeric text,
                                        // since Convert.ToInt64 throws for anything else and that
                                        // lands in the catch with -7. fd is then replaced by the
                                        // size in the same units as cz.
                                        Status = this.TryUploadItem(SourceFileData, out this.fe, out this.fd);

                                        this.cz = ToKilobytes(Convert.ToInt64(this.fd));

                                        this.fd = this.cz.ToString();

                                        SourceFileData.ResetStatus();

                                        // A successful upload gives code 1, adds cz to fh and
                                        // increments NNjy9.
                                        if (Status)
                                        {
                                            this.ResultNumber = 1;
                                            this.fh += this.cz;
                                            this.NNjy9 = this.NNjy9 + 1;
                                        }

                                        if (IsPrepared)
                                        {
                                            // Writing the document's comment into
                                            // AppConfig2.CheckInSettings keeps it for later
                                            // documents, which then see a non-empty
                                            // CheckInComment.
                                            if (string.IsNullOrEmpty(AppConfig2.CheckInSettings.CheckInComment))
                                            {
                                                AppConfig2.CheckInSettings.CheckInComment = SourceFileData.CheckInComment;
                                            }
                                            // A successful TrySetItemPermissions decrements NNjy9
                                            // when it is positive. On failure, a checked-out
                                            // document gets TrySetFolderPermissions instead, and
                                            // that result is not used.
                                            if (this.TrySetItemPermissions(SourceFileData))
                                            {
                                                if (NNjy9 > 0)
                                                {
                                                    NNjy9--;
                                                }
                                            }
                                            else if (SourceFileData.IsCheckedOut)
                                            {
                                                this.TrySetFolderPermissions(SourceFileData);
                                            }
                                        }

                                        // ReconcileVersion runs only after a successful upload,
                                        // and EnsureFolderExists only if that also succeeds.
                                        // ApplyFileMetadata runs in either case.
                                        if (Status)
                                        {
                                            Status = this.ReconcileVersion(SourceFileData);
                                        }

                                        if (Status)
                                        {
                                            this.EnsureFolderExists(SourceFileData, this.B7msN);
                                        }

                                        this.ApplyFileMetadata(SourceFileData);

                                    }
                                }
                                else
                                {
                                    // When ZLQ3L differs from ª, the four-argument overload does
                                    // the import, and its result becomes Status.
                                    Status = this.ImportFile(SourceFileData, DestinationFolder, true, true);
                                }

                                // With AppConfig.dev, a target item is created from the source
                                // metadata. When it exists, the source gets JDuol, and currentPath
                                // and SourceFileData switch to the target. So SaveRecord and
                                // FinalizeDocumentStatus below act on the target's URL.
                                if (AppConfig != null && AppConfig.dev)
                                {
                                    RemoteDocument TempDestinationFileData = null;
                                    this.dx = SourceFileData.Metadata;
                                    bool FileExists = this.TryCreateTargetItem(SourceFileData, DestinationFolder, out TempDestinationFileData);
                                    if (FileExists && TempDestinationFileData != null)
                                    {

                                        SourceFileData.JDuol();
                                        this.currentPath = TempDestinationFileData.FullUrl;
                                        SourceFileData = TempDestinationFileData;
                                    }
                                }
                            }
                            else
                            {
                                Status = false;
                                this.ResultNumber = -20;
                                this.fb = ResourceStrings.cqx();
                            }
                        }
                        else
                        {
                            Status = false;
                            this.ResultNumber = -21;
                            this.fb = ResourceStrings.cqy();
                        }
                    }
                    catch (System.Exception Ex)
                    {
                        // Any exception from the steps above gives -7 and cqj, puts the message in
                        // ResultRemarks, and logs it.
                        Status = false;
                        this.ResultNumber = -7;
                        this.ResultRemarks = Ex.Message;
                        this.fb = ResourceStrings.cqj();
                        Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.cqz(), Ex.Message);
                    }
                    finally
                    {
                        // Progress is counted once for the document whatever the outcome. The
                        // remarks are built as in ProcessFile's failure block, except that the
                        // validation text is joined with bxn and cnd before the CSV row is
                        // written.
                        this.CompletedProgressUnits += FileSize;

                        if (this.ubryP)
                        {
                            if ((this.gn == false) && ct)
                            {
                                this.gn = true;
                                this.UpsertSummaryRow();
                            }
                            if ((this.ResultRemarks != String.Empty) && (!this.ResultRemarks.EndsWith(ResourceStrings.ϋ())))
                            {
                                this.ResultRemarks += ResourceStrings.bxn();
                            }
                            this.ResultRemarks += ResourceStrings.cnd() + this.MetadataValidationMessage;
                            this.WriteRowToCsv(this.dt, this.MetadataValidationMessage);
                        }

                        // The cv and cw handling matches ProcessFile's failure block.
                        if ((this.cv == true) && (this.ResultRemarks != String.Empty) && (!this.ResultRemarks.EndsWith(ResourceStrings.ϋ())))
                        {
                            this.ResultRemarks += ResourceStrings.bxn();
                        }
                        if (this.cw == true)
                        {
                            if ((this.ResultRemarks != String.Empty) && (!this.ResultRemarks.EndsWith(ResourceStrings.ϋ())))
                            {
                                this.ResultRemarks += ResourceStrings.bxn();
                            }
                            this.ResultRemarks += ResourceStrings.cne() + this.dq;
                        }
                        if (this.approvalStatusError != "")
                        {
                            this.ResultRemarks = CombinePath(ResultRemarks, ResourceStrings.cow() + this.approvalStatusError);
                        }
                        // Unlike ProcessFile, dr and ds are prefixed with cnf and cng here.
                        if (this.dr != "")
                        {
                            this.ResultRemarks = CombinePath(ResultRemarks, ResourceStrings.cnf() + this.dr);
                        }
                        if (this.ds != "")
                        {
                            this.ResultRemarks = CombinePath(ResultRemarks, ResourceStrings.cng() + this.ds);
                        }

                        // The log entry is written with the final ResultNumber, fb and remarks,
                        // before the size logging and FinalizeDocumentStatus change them.
                        this.WriteMainLogEntry();

                        this.RecordElapsedTime();
                    }
                    if (Status)
                    {
                        // Logs the cumulative uploaded size only when it has grown by at least
                        // 51200 since the last log. cz comes from ToKilobytes, so in kilobytes
                        // that is every 50 MB. For example, with lastLoggedSize at 0, a total of 51199 logs
                        // nothing and the next file that pushes fh to 51300 logs and moves the
                        // mark to 51300.
                        if (this.fh >= this.lastLoggedSize + 51200d)
                        {
                            this.lastLoggedSize = this.fh;
                            Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.cpz(), ResourceStrings.btd() + this.fh.ToString());
                        }
                        // SaveRecord receives the URL of the target item when AppConfig.dev
                        // switched SourceFileData above, together with the start time fc and ei.
                        this.SaveRecord(SourceFileData.FullUrl, DestinationFolder, this.fc, this.ei);
                    }
                    // FinalizeDocumentStatus resets the result fields after the log entry above is
                    // already written, so it logs again only when it fails.
                    if (Status)
                    {
                        this.FinalizeDocumentStatus(SourceFileData);
                    }
                }
            }
        }

        /// <summary>
        /// Acts only in bOaGt mode, for a positive RowId and a document that exists and is checked
        /// out; otherwise it returns true. The version is parsed from Author with chj removed, and
        /// a failed parse leaves it 0. If the status option is LeaveAsIs and RowSize equals that
        /// version, TrySetFolderPermissions runs; otherwise TrySetItemPermissions runs. For
        /// example, text reading 2.0 and a RowSize of 2 match, so the folder path is taken.
        /// </summary>
        private bool ReconcileVersion(RemoteDocument SourceFileData)
        {
            bool Status = true;

            if (bOaGt && (RowId > 0) && (SourceFileData.Exists) && (SourceFileData.IsCheckedOut))
            {
                // ResultRemarks and fb are saved here and restored in the finally, so the calls below
                // cannot overwrite the file's message and result text. Only the code -14 survives
                // a failure.
                String TempItg8Message = this.ResultRemarks;
                String TempAfter80Message = this.fb;
                double ExistingVersion = 0;

                try
                {
                    double.TryParse(SourceFileData.Author.Replace(ResourceStrings.chj(), ""), out ExistingVersion);
                    if ((AppConfig2.CheckInSettings.czq == ImportOptions.DocumentStatusOptions.LeaveAsIs) && (this.RowSize == ExistingVersion))
                    {
                        Status = this.TrySetFolderPermissions(SourceFileData);
                    }
                    else
                    {
                        Status = this.TrySetItemPermissions(SourceFileData);
                    }
                    SourceFileData.ResetStatus();
                    if (!Status)
                    {
                        // On failure, the current ResultRemarks is folded into MetadataValidationMessage before the finally
                        // restores ResultRemarks. ubryP is set so the combined text reaches the CSV
                        // report.
                        this.MetadataValidationMessage = CombinePath(MetadataValidationMessage, ResultRemarks);
                        // ubryP keeps any earlier true value and becomes true when the combined
                        // text is non-empty.
                        this.ubryP = this.ubryP || (this.MetadataValidationMessage != string.Empty);

                        // cn holds the TryPrepareFolder result from UpdateApprovalStatus. A
                        // rollback is attempted only when that preparation succeeded, and its
                        // result is not used.
                        if (this.cn)
                        {
                            this.TryRollbackFolder(SourceFileData);
                        }
                    }
                    else
                    {
                        // On success fe takes the document's Author as read after ResetStatus.
                        this.fe = SourceFileData.Author;
                    }
                }
                catch (System.Exception Ex)
                {
                    // An exception counts as failure, so the finally still sets -14 after
                    // restoring ResultRemarks and fb.
                    Status = false;
                    Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.cqv(), Ex.Message);
                }
                finally
                {
                    this.ResultRemarks = TempItg8Message;
                    this.fb = TempAfter80Message;
                    if (!Status)
                    {
                        this.ResultNumber = -14;
                    }
                }
            }
            return Status;
        }

        /// <summary>
        /// Applies the configured document status after a successful import. CheckOut prepares the
        /// document unless it is already checked out, and CheckIn sets folder permissions unless it
        /// is not checked out. Other options do nothing. A failed call gives -6 and a fresh log
        /// entry. An exception is only logged: Status stays true, so no -6 entry follows. The early
        /// returns also pass through the finally with Status true.
        /// </summary>
        private void FinalizeDocumentStatus(RemoteDocument SourceFileData)
        {
            bool Status = true;
            try
            {
                // The status and result fields are reset first, so a -6 entry carries this step's
                // state rather than the upload result already logged.
                this.statusText = ResourceStrings.cqr();
                if (this.ZLQ3L != ResourceStrings.ª())
                {
                    this.ez = ResourceStrings.cqs();
                }
                else
                {
                    this.ez = ResourceStrings.cqt();
                }
                this.ResultNumber = 0;
                this.ResultRemarks = "";
                this.fb = "";
                switch (AppConfig2.CheckInSettings.czq)
                {
                    case ImportOptions.DocumentStatusOptions.CheckOut:
                        {
                            if (SourceFileData.IsCheckedOut)
                            {
                                // Already checked out, so nothing is changed and no entry is
                                // written.
                                return;
                            }
                            Status = this.TryPrepareFolder(SourceFileData);
                        }
                        break;
                    case ImportOptions.DocumentStatusOptions.CheckIn:
                        {
                            if (!SourceFileData.IsCheckedOut)
                            {
                                // Not checked out, so there is nothing to check in and no entry is
                                // written.
                                return;
                            }
                            Status = this.TrySetFolderPermissions(SourceFileData);
                        }
                        break;
                }
            }
            catch (System.Exception Ex)
            {
                Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.cqu(), Ex.Message);
            }
            finally
            {
                if (!Status)
                {
                    // Only ResultNumber is set here; fb and ResultRemarks keep the empty values
                    // from the reset above.
                    this.ResultNumber = -6;
                    this.WriteMainLogEntry();
                }
            }
        }

        #endregion
    }
}
