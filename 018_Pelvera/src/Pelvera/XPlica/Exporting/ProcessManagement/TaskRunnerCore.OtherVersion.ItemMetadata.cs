/*
 * Writes one item's metadata to a remote list and records the outcome in shared result fields. jr
 * prepares an item: it picks the lookup row for a key, stages values from that row and from the
 * source columns through ApplyLookupRow, lc and the la overloads, and works out
 * approvalStatusError, gj and gk. kx and G6XRp gate the item through kr and SXL9Z and write it
 * with ky or kz. In their finally blocks they advance ProcessIndex, fold
 * MetadataValidationMessage, gh and approvalStatusError into ResultRemarks, then call oJu9V and
 * eaBt. The writers read UUlxKZ, which the list-item ApplyLookupRow clears and the list-item la
 * sets, and fr, which that la copies from fn.
 */
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    ///<summary>
    /// Handles the migration.
    ///</summary>
    public partial class TaskRunnerCore:TaskRunnerBase,__neb8e40d572004dcfc5f37f2a.C0mct
    {
        /// <summary>
        /// Processes one list item and records its outcome: ResultNumber holds the status code, cn the
        /// status text, ResultRemarks the message, and cs and NNjy9 the running totals. If kr rejects the
        /// item, only fd is set; progress is not advanced and nothing is reported.
        /// </summary>
        private void kx(string sourceName, double progressStep, bool useUpdatedMessage, ref r61hVZ.ExportItem listItem)
        {
            bool succeeded = false;
            if (kr(listItem, sourceName, progressStep))
            {
                // When SXL9Z returns false the method ends at once. Unlike a false kr, fd is not
                // set, and ProcessIndex and the result fields are left as they were.
                if (SXL9Z(listItem, progressStep))
                {
                    try
                    {
                        // ew decides whether a write is attempted at all. When it is false the
                        // item gets status 20 and the s8MOg.p.afl() text, cz counts it, and no
                        // write call is made.
                        if (ew)
                        {
                            // A true CanAllowToImport also skips the write: status -10 is
                            // recorded, and neither cs nor NNjy9 moves.
                            if (CanAllowToImport)
                            {
                                ResultNumber = -10;
                                cn = s8MOg.p.afg();
                            }
                            else
                            {
                                try
                                {
                                    // The item receives s8MOg.p.aet() through
                                    // __n99d790ba6c131d657552087c before its status is reset and
                                    // the write runs.
                                    listItem.__n99d790ba6c131d657552087c(s8MOg.p.aet());

                                    listItem.ResetStatus();
                                    // Overload resolution picks the ExportItem overload of ky; cr
                                    // receives its itemStatus and cp its itemVersion. On failure
                                    // ky has already set ResultNumber to -800 and set cn, and
                                    // neither branch below runs, so those values stand. For
                                    // example, a SaveMetadata that returns false leaves -800 and
                                    // the remarks that ky merged.
                                    succeeded = ky(listItem, out cr, out cp);
                                    // ResetStatus runs again after ky, so the version read into cr
                                    // in the finally block is taken only after one more reset.
                                    listItem.ResetStatus();

                                    // Option 0 selects the afh() text; any other option on success
                                    // selects afi() or afp() by useUpdatedMessage. Both success
                                    // paths clear ResultRemarks, set status 1, add ff to cs and
                                    // add one to NNjy9.
                                    if (succeeded && dr.ItemOptions.Option == 0)
                                    {
                                        ResultRemarks = "";
                                        cn = s8MOg.p.afh();
                                        // cl takes the full URL of the object returned by
                                        // __nd8854e557838932bfe799d76, and is set only on success.
                                        cl = listItem.__nd8854e557838932bfe799d76().GetFullUrl();
                                        ResultNumber = 1;
                                        cs += ff;
                                        NNjy9++;
                                    }
                                    else if (succeeded)
                                    {
                                        ResultRemarks = "";
                                        if (useUpdatedMessage)
                                        {
                                            cn = s8MOg.p.afi();
                                        }
                                        else
                                        {
                                            cn = s8MOg.p.afp();
                                        }
                                        cl = listItem.__nd8854e557838932bfe799d76().GetFullUrl();
                                        ResultNumber = 1;
                                        cs += ff;
                                        NNjy9++;
                                    }
                                }
                                catch (System.Exception ex)
                                {
                                    succeeded = false;
                                    ResultNumber = -7;
                                    ResultRemarks = ex.Message;
                                    cn = s8MOg.p.afj();
                                    RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aaq(), s8MOg.p.afk(), ex.Message);
                                }
                                finally
                                {
                                    // This overwrites the cr value ky produced, also after an
                                    // exception. If GetObjectVersion throws here, the outer catch
                                    // records status -7.
                                    cr = listItem.GetObjectVersion().ToString();
                                }
                            }
                        }
                        else
                        {
                            succeeded = false;
                            ResultNumber = 20;
                            cn = s8MOg.p.afl();
                            cz++;
                        }
                    }
                    catch (System.Exception ex)
                    {
                        succeeded = false;
                        ResultNumber = -7;
                        ResultRemarks = ex.Message;
                        cn = s8MOg.p.afj();
                        RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aaq(), s8MOg.p.afm(), ex.Message);
                    }
                    finally
                    {
                        // Progress moves by progressStep for every item that passed both kr and
                        // SXL9Z, whatever the outcome, exceptions included.
                        ProcessIndex += progressStep;
                        if (ubryP)
                        {
                            // ea latches. This method never clears it, so gs runs at most once
                            // here, for the first item with ez set while ea was still false.
                            if (!ea && ez)
                            {
                                ea = true;
                                gs();
                            }
                            // The adk() separator is added only when the remarks already hold text
                            // that does not end with xp(). An empty message gets no leading
                            // separator, and an existing ending is not doubled.
                            if (ResultRemarks != string.Empty && !ResultRemarks.EndsWith(s8MOg.p.xp()))
                            {
                                ResultRemarks = ResultRemarks + s8MOg.p.adk();
                            }
                            ResultRemarks = ResultRemarks + s8MOg.p.adj() + MetadataValidationMessage;
                            // gm receives the row gi chosen by jr together with the validation
                            // message, after the message has been appended to the remarks.
                            gm(gi, MetadataValidationMessage);
                        }
                        // When fa is set, gh is appended after the adl() text, using the same
                        // separator rule as above.
                        if (fa)
                        {
                            if (ResultRemarks != string.Empty && !ResultRemarks.EndsWith(s8MOg.p.xp()))
                            {
                                ResultRemarks = ResultRemarks + s8MOg.p.adk();
                            }
                            ResultRemarks = ResultRemarks + s8MOg.p.adl() + gh;
                        }
                        // An approval-status error from jr (approvalStatusError) is merged into the item
                        // message here.
                        if (approvalStatusError != "")
                        {
                            ResultRemarks = hq(ResultRemarks, s8MOg.p.afn() + approvalStatusError);
                        }
                        // Any positive status with remarks that are not blank after trimming gets
                        // afo() appended to cn. Status 1 from a write qualifies, and so does
                        // status 20 from the ew branch; -7, -10 and -800 never do. Example: status
                        // 1 with remarks "x" gives cn equal to afh() followed by afo().
                        if (ResultNumber > 0 && ResultRemarks.Trim() != string.Empty)
                        {
                            cn = cn + s8MOg.p.afo();
                        }
                        // oJu9V and eaBt run last, after every result field is final, on success,
                        // refusal and exception alike.
                        oJu9V();
                        eaBt();
                    }
                }
            }
            else
            {
                fd = true;
            }
        }

        /// <summary>
        /// Follows the same flow as kx but writes with kz. On success with an option other than 0,
        /// the status text is always afi(). When IsRomWSAccessible is also true, targetFolder is
        /// replaced by what dv.Ifpm9 returns for the source folder's relative URL joined by wv() to
        /// fr, the value the list-item la copies from fn.
        /// </summary>
        private void G6XRp(string sourceName, r61hVZ.LibraryFolder sourceFolder, double progressStep, ref r61hVZ.ExportItem listItem, ref r61hVZ.LibraryFolder targetFolder)
        {
            bool succeeded = false;
            if (kr(listItem, sourceName, progressStep))
            {
                if (SXL9Z(listItem, progressStep))
                {
                    try
                    {
                        if (ew)
                        {
                            if (CanAllowToImport)
                            {
                                ResultNumber = -10;
                                cn = s8MOg.p.afg();
                            }
                            else
                            {
                                try
                                {
                                    // On failure kz sets -800 and replaces ResultRemarks with its
                                    // error. The branches below then do not run, so that status
                                    // stands.
                                    succeeded = kz(listItem, out cr, out cp);
                                    if (succeeded && dr.ItemOptions.Option == 0)
                                    {
                                        ResultRemarks = "";
                                        cn = s8MOg.p.afh();
                                        cl = listItem.__nd8854e557838932bfe799d76().GetFullUrl();
                                        ResultNumber = 1;
                                        cs += ff;
                                        NNjy9++;
                                    }
                                    else if (succeeded)
                                    {
                                        ResultRemarks = "";
                                        if (IsRomWSAccessible)
                                        {
                                            // The caller's targetFolder changes through the ref
                                            // parameter only on this path. A failed write or an
                                            // unreachable remote service leaves it as passed in.
                                            targetFolder = dv.Ifpm9(sourceFolder.GetRelativeUrl() + s8MOg.p.wv() + fr);
                                        }

                                        cn = s8MOg.p.afi();
                                        cl = listItem.__nd8854e557838932bfe799d76().GetFullUrl();
                                        ResultNumber = 1;
                                        cs += ff;
                                        NNjy9++;
                                    }
                                }
                                catch (System.Exception ex)
                                {
                                    succeeded = false;
                                    ResultNumber = -7;
                                    ResultRemarks = ex.Message;
                                    cn = s8MOg.p.afj();
                                    RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aaq(), s8MOg.p.afk(), ex.Message);
                                }
                                finally
                                {
                                    // Here ResetStatus runs in the finally block, after the write
                                    // or any exception, before the version is read into cr.
                                    listItem.ResetStatus();
                                    cr = listItem.GetObjectVersion().ToString();
                                }
                            }
                        }
                        else
                        {
                            succeeded = false;
                            ResultNumber = 20;
                            cn = s8MOg.p.afl();
                            cz++;
                        }
                    }
                    catch (System.Exception ex)
                    {
                        succeeded = false;
                        ResultNumber = -7;
                        ResultRemarks = ex.Message;
                        cn = s8MOg.p.afj();
                        RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aaq(), s8MOg.p.afm(), ex.Message);
                    }
                    finally
                    {
                        ProcessIndex += progressStep;
                        if (ubryP)
                        {
                            if (!ea && ez)
                            {
                                ea = true;
                                gs();
                            }
                            if (ResultRemarks != string.Empty && !ResultRemarks.EndsWith(s8MOg.p.xp()))
                            {
                                ResultRemarks = ResultRemarks + s8MOg.p.adk();
                            }
                            ResultRemarks = ResultRemarks + s8MOg.p.adj() + MetadataValidationMessage;
                            gm(gi, MetadataValidationMessage);
                        }
                        if (fa)
                        {
                            if (ResultRemarks != string.Empty && !ResultRemarks.EndsWith(s8MOg.p.xp()))
                            {
                                ResultRemarks = ResultRemarks + s8MOg.p.adk();
                            }
                            ResultRemarks = ResultRemarks + s8MOg.p.adl() + gh;
                        }
                        if (approvalStatusError != "")
                        {
                            ResultRemarks = hq(ResultRemarks, s8MOg.p.afn() + approvalStatusError);
                        }
                        if (ResultNumber > 0 && ResultRemarks.Trim() != string.Empty)
                        {
                            cn = cn + s8MOg.p.afo();
                        }
                        oJu9V();
                        eaBt();
                    }
                }
            }
            else
            {
                fd = true;
            }
        }

        /// <summary>
        /// Prepares one list item for writing. It chooses the lookup row, stages metadata from that
        /// row and from the source columns, and sets ez, gi, ubryP, ey, MetadataValidationMessage,
        /// rowAttachment, approvalStatusError, gj and gk, which kx and G6XRp read.
        /// </summary>
        private void jr(r61hVZ.ExportItem listItem, string key)
        {
            System.Data.DataRow[] rows = null;
            // rowAttachment is cleared first, so an item without a lookup row or attachment column
            // ends with an empty value rather than an earlier one.
            rowAttachment = "";
            rows = jq(key);
            // An existing entry is handled with AddDefaultProperties only when either
            // overwrite option is chosen, and never when fc is set.
            if (listItem.ObjectExists() && !fc)
            {
                if (dr.FileOptions.Option == Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.Overwrite || dr.FileOptions.UserCheckedOutAction == Pelvera.XPlica.Exporting.Model.FileOptions.CheckedOutUserOptions.Overwrite)
                {
                    listItem.AddDefaultProperties();
                }
            }

            // Only the first matching row is used; further rows for the same key are ignored. With
            // no rows and no ImportedMetadataTable, ez and gi keep the values they already had.
            // This method only ever sets ubryP to true; it never clears it.
            if (rows != null && rows.Length != 0)
            {
                this.ez = true;
                this.gi = rows[0];
            }
            else if (ImportedMetadataTable != null)
            {
                this.ez = false;
                if (this.fe || this.dr.Lookup.DoesMetadataContainForDocumentVersions)
                {
                    ubryP = true;
                }
            }

            Hd6Am(listItem);

            // listItem's type picks the ExportItem overload of ApplyLookupRow, which also clears
            // UUlxKZ before staging, and its hasChanges output lands in ey. When this branch is
            // skipped, MetadataValidationMessage keeps its earlier value going into the merge
            // below.
            if (this.ez && this.gi != null)
            {
                MetadataValidationMessage = ApplyLookupRow(listItem, this.gi, out ey);
                ubryP = ubryP || MetadataValidationMessage != string.Empty;
            }

            // lc's messages are merged into MetadataValidationMessage through hq. ey is passed by
            // reference, so lc works on the value the lookup step left. Any non-empty combined
            // message turns ubryP on, which makes kx append it to the remarks.
            MetadataValidationMessage = hq(MetadataValidationMessage, lc(listItem, ref ey));
            ubryP = ubryP || MetadataValidationMessage != string.Empty;

            if (rows != null && rows.Length != 0 && !string.IsNullOrEmpty(attachmentColumn))
            {
                // gi is rows[0] here, set above. A DBNull cell gives an empty string.
                rowAttachment = System.DBNull.Value.Equals(gi[attachmentColumn]) ? "" : gi[attachmentColumn].ToString();
            }

            ld(listItem);
            le(listItem);

            approvalStatusError = "";
            // lo(true) runs first. Only when it reports no error does the configured approval
            // source get to set approvalStatusError, gj and gk.
            approvalStatusError = lo(true);

            if (approvalStatusError == "")
            {
                switch (dr.Metadata.FileContentApprovalStatus)
                {
                    // None means Pending with no comment. SharePointColumn has li check fs and
                    // takes gk from t8jNQZ, and gj is not assigned in that case here.
                    case Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions.None:
                        {
                            approvalStatusError = "";
                            gj = Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType.Pending;
                            gk = "";
                            break;
                        }
                    case Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions.SharePointColumn:
                        {
                            approvalStatusError = li(fs, false);
                            gk = t8jNQZ;
                            break;
                        }
                    case Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions.MetadataFileColumn:
                        {
                            // With no lookup row this option leaves approvalStatusError, gj and gk at their
                            // earlier values.
                            if (rows == null || rows.Length == 0)
                                break;
                            // Both columns are read from rows[0] by their configured names. A name
                            // the row's table lacks makes the DataRow indexer throw out of jr.
                            approvalStatusError = li(rows[0][dr.Metadata.FileContentApprovalStatusColumnName].ToString(), false);
                            gk = rows[0][dr.Metadata.FileContentApprovalStatusComment].ToString();
                            break;
                        }
                    default:
                        {
                            approvalStatusError = "";
                            // The option value is cast straight to SPContentApprovalStatusType.
                            // This relies on the numeric values of the remaining
                            // ContentApprovalStatusOptions members matching that enum. The comment
                            // comes from FileContentApprovalStatusComment.
                            gj = (Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType)dr.Metadata.FileContentApprovalStatus;
                            gk = dr.Metadata.FileContentApprovalStatusComment;
                            break;
                        }
                }
            }
            rows = null;
        }

        /// <summary>
        /// Saves a document record's metadata, bracketed by ki on entry and by kj or kk on exit.
        /// itemStatus receives the object version and itemVersion the object size. If the save
        /// throws, both keep s8MOg.p.aby().
        /// </summary>
        private bool ky(r61hVZ.DocumentRecord file, out string itemStatus, out string itemVersion)
        {
            bool succeeded = true;
            string errorMessage = string.Empty;
            bool checkedOut = false;

            itemStatus = s8MOg.p.aby();
            itemVersion = s8MOg.p.aby();

            try
            {
                try
                {
                    // ki runs only when dv.__n9adad7cd7c18e76640cc5020 returns true and
                    // file.__n3a58cf484cbab43c1b6169c8 returns false, and its result later decides
                    // whether kj or kk runs. Errors in this step are logged, and the save still
                    // goes ahead.
                    if (dv.__n9adad7cd7c18e76640cc5020())
                    {
                        file.ResetStatus();
                        if (!file.__n3a58cf484cbab43c1b6169c8())
                            checkedOut = ki(file);
                    }
                }
                catch (System.Exception ex)
                {
                    RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aeh(), s8MOg.p.adg(), s8MOg.p.afc(), ex.Message);
                }
                // A false return without an exception also counts as failure. errorMessage is then
                // empty, so the failure path below clears ResultRemarks.
                succeeded = file.SaveMetadata();

                itemStatus = file.GetObjectVersion().ToString();
                itemVersion = file.GetObjectSize().ToString();
            }
            catch (System.Exception ex)
            {
                errorMessage = ex.Message;
                succeeded = false;
            }
            finally
            {
                // On failure kj runs and on success kk, each only if ki returned true; their
                // exceptions are logged and do not change succeeded. Unlike the ExportItem
                // overload, failure replaces ResultRemarks instead of merging into it.
                if (!succeeded)
                {
                    try
                    {
                        if (checkedOut)
                            kj(file);
                    }
                    catch (System.Exception ex)
                    {
                        RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.afd(), s8MOg.p.adg(), s8MOg.p.zm(), ex.Message);
                    }
                    ResultNumber = -800;
                    cn = s8MOg.p.adi();
                    ResultRemarks = errorMessage;
                }
                else
                {
                    try
                    {
                        if (checkedOut)
                            kk(file);
                    }
                    catch (System.Exception ex)
                    {
                        RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.afd(), s8MOg.p.adg(), s8MOg.p.afe(), ex.Message);
                    }
                    ResultRemarks = "";
                    cn = s8MOg.p.aff();
                }
            }
            return succeeded;
        }

        /// <summary>
        /// Writes a list item. SharePoint12 targets go through lj and the update details; other
        /// versions use the remote service when it is reachable. Any other case falls back to
        /// SaveMetadata. Failure sets status -800 and adds the error to the existing message without
        /// replacing it.
        /// </summary>
        private bool ky(r61hVZ.ExportItem listItem, out string itemStatus, out string itemVersion)
        {
            bool succeeded = true;
            string errorMessage = string.Empty;
            Pelvera.XPlica.Exporting.XPlicaListManagement12.SPMetadataUpdateDetails updateDetails = null;

            itemStatus = s8MOg.p.aby();
            // itemVersion is assigned only here, so callers always receive s8MOg.p.aag() in it.
            itemVersion = s8MOg.p.aag();

            try
            {
                // co, ci and ck record the time, the afa() text and the item URL before any write,
                // so they are set even when the write fails.
                co = System.DateTime.Now;
                ci = s8MOg.p.afa();
                ck = listItem.GetFullUrl();

                // The server family of dv's web chooses the path. SharePoint12 uses the update
                // details from lj; every other family depends on IsRomWSAccessible.
                if (dv.GetWeb().GetObjectVersion().GetServerFamily() == Pelvera.Office.SharePoint.Remoting.SPVersionFamily.SharePoint12)
                {
                    updateDetails = lj(listItem);
                    // The remote write is used only when there is something to send: _versionSuppressRequired,
                    // UUlxKZ, or a non-empty update type.
                    if (_versionSuppressRequired || UUlxKZ || updateDetails.UpdateType != Pelvera.XPlica.Exporting.XPlicaListManagement12.SPMetadataUpdateType.UpdateNone)
                    {
                        if (IsRomWSAccessible)
                        {
                            if (listItem.ObjectExists())
                            {
                                // Nothing returned by the dz calls is checked, so on these paths
                                // succeeded stays true unless they throw.
                                dz.UpdateListItem(listItem, _versionSuppressRequired, updateDetails);
                            }
                            else
                            {
                                dz.AddListItem(listItem, true, updateDetails);
                            }
                        }
                        else
                        {
                            succeeded = listItem.SaveMetadata();
                        }
                    }
                    else
                    {
                        succeeded = listItem.SaveMetadata();
                    }
                }
                else if (IsRomWSAccessible)
                {
                    // On the non-SharePoint12 remote path, the item first receives s8MOg.p.aax()
                    // through __n99d790ba6c131d657552087c. This is the same first argument AkzZAZ
                    // passes to StageMetadataValue.
                    listItem.__n99d790ba6c131d657552087c(s8MOg.p.aax());

                    if (listItem.ObjectExists())
                    {
                        // For list template ids 108 and 103, an existing item goes straight to
                        // dz.UpdateListItem with no SaveMetadata call.
                        if (dv.GetListTemplateId() == 108 || dv.GetListTemplateId() == 103)
                        {
                            dz.UpdateListItem(listItem, true);
                        }
                        else
                        {
                            // When UUlxKZ is set, meaning la staged a field of the Π() type,
                            // SaveMetadata runs first and dz.UpdateListItem follows. Without it,
                            // SaveMetadata alone writes the item.
                            if (UUlxKZ)
                            {
                                // isNew is read before SaveMetadata so that it describes the item before
                                // it is saved.
                                bool isNew = !listItem.ObjectExists();
                                succeeded = listItem.SaveMetadata();

                                if (isNew)
                                {
                                    listItem.ResetStatus();
                                }
                                dz.UpdateListItem(listItem, true);
                            }
                            else
                            {
                                succeeded = listItem.SaveMetadata();
                            }
                        }
                    }
                    else
                    {
                        if (UUlxKZ)
                        {
                            // Here the item did not exist when checked above, so isNew normally
                            // holds and ResetStatus runs between SaveMetadata and
                            // dz.UpdateListItem.
                            bool isNew = !listItem.ObjectExists();
                            succeeded = listItem.SaveMetadata();

                            if (isNew)
                            {
                                listItem.ResetStatus();
                            }
                            dz.UpdateListItem(listItem, true);
                        }
                        else
                        {
                            succeeded = listItem.SaveMetadata();
                        }
                    }

                    listItem.ResetStatus();
                    itemStatus = listItem.GetObjectVersion().ToString();

                    if (succeeded)
                    {
                        // lm is called only after a successful write. A false result does not fail
                        // the write; it only merges afb() into ResultRemarks.
                        if (!lm(listItem))
                        {
                            ResultRemarks = hq(ResultRemarks, s8MOg.p.afb());
                        }
                    }
                }
                else
                {
                    succeeded = listItem.SaveMetadata();
                }

                // The status is reset and itemStatus re-read on every path, overwriting the value
                // taken inside the remote branch.
                listItem.ResetStatus();

                itemStatus = listItem.GetObjectVersion().ToString();
            }
            catch (System.Exception ex)
            {
                errorMessage = ex.Message;
                succeeded = false;
            }
            finally
            {
                // Failure merges errorMessage into the existing remarks through hq. Success sets
                // cn to adh() but leaves ResultRemarks, including any afb() note, in place.
                if (!succeeded)
                {
                    ResultNumber = -800;
                    cn = s8MOg.p.adi();
                    ResultRemarks = hq(ResultRemarks, errorMessage);
                }
                else
                {
                    cn = s8MOg.p.adh();
                }
            }
            return succeeded;
        }

        /// <summary>
        /// Writes a list item for G6XRp. itemVersion is always an empty string, and itemStatus
        /// keeps s8MOg.p.aby() if the write throws before the version is read.
        /// </summary>
        private bool kz(r61hVZ.ExportItem listItem, out string itemStatus, out string itemVersion)
        {
            bool succeeded = true;
            string errorMessage = string.Empty;

            itemStatus = s8MOg.p.aby();
            itemVersion = "";

            try
            {
                co = System.DateTime.Now;
                ci = s8MOg.p.afa();
                ck = listItem.GetFullUrl();

                if (IsRomWSAccessible)
                {
                    // With the remote service reachable, fr is staged under s8MOg.p.Һ() before any
                    // write. An existing item is then sent with dz.UpdateListItemByID alone,
                    // without SaveMetadata.
                    listItem.StageMetadataValue(s8MOg.p.Һ(), fr);

                    if (listItem.ObjectExists())
                    {
                        dz.UpdateListItemByID(listItem, _versionSuppressRequired);
                    }
                    else
                    {
                        // A new item with UUlxKZ set is saved first and then updated through dz.
                        // Otherwise __n99d790ba6c131d657552087c receives Һ() and SaveMetadata
                        // alone writes the item.
                        if (UUlxKZ)
                        {
                            succeeded = listItem.SaveMetadata();
                            dz.UpdateListItemByID(listItem, _versionSuppressRequired);
                        }
                        else
                        {
                            listItem.__n99d790ba6c131d657552087c(s8MOg.p.Һ());
                            succeeded = listItem.SaveMetadata();
                        }

                    }
                }
                else
                {
                    succeeded = listItem.SaveMetadata();
                }

                // lm's result is ignored here, unlike in ky, and lm runs even when SaveMetadata
                // returned false.
                lm(listItem);

                itemStatus = listItem.GetObjectVersion().ToString();
            }
            catch (System.Exception ex)
            {
                errorMessage = ex.Message;
                succeeded = false;
            }
            finally
            {
                // Failure replaces ResultRemarks with the error, and success clears it, so kz
                // leaves no earlier remark behind.
                if (!succeeded)
                {
                    ResultNumber = -800;
                    cn = s8MOg.p.adi();
                    ResultRemarks = errorMessage;
                }
                else
                {
                    ResultRemarks = "";
                    cn = s8MOg.p.adh();
                }
            }
            return succeeded;
        }

        /// <summary>
        /// Stages every mapped lookup column of row onto file. Returns the collected messages, or
        /// an empty string when there are none.
        /// </summary>
        private string ApplyLookupRow(r61hVZ.DocumentRecord file, System.Data.DataRow row, out bool hasChanges)
        {
            System.Text.StringBuilder summary = new System.Text.StringBuilder();

            hasChanges = false;

            try
            {
                // dv.__n965495fcc50b36c6074d23f6 is set to false for the whole loop and back to
                // true in finally, even when the loop throws.
                dv.__n965495fcc50b36c6074d23f6(false);
                foreach (System.Data.DataColumn column in du.ExternalSourceAssociatedFields.Keys)
                {
                    r61hVZ.RemoteListField field = null;
                    try
                    {
                        field = du.ExternalSourceAssociatedFields[column];

                        // Null fields are skipped and never staged. So are fields whose display
                        // name matches acz(), ada() or adb(), compared case-insensitively under
                        // the invariant culture.
                        if (field == null || string.Compare(s8MOg.p.acz(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(s8MOg.p.ada(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(s8MOg.p.adb(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                            continue;

                        // A DBNull cell becomes an empty string. A column absent from row throws
                        // and is caught below, so only that column is lost.
                        string value = row[column].ToString();
                        string assignedValue = string.Empty;

                        string message = la(file, field, value, out assignedValue, AssignMetadataFrom.LookUp);

                        CheckRequiredValue(field, value, assignedValue, message, summary, ref hasChanges);
                    }

                    catch (System.Exception ex)
                    {
                        // A failure on one column is logged and the loop moves on; the summary
                        // keeps what earlier columns added.
                        RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aaq(), s8MOg.p.aey(), ex.Message);
                    }
                }
                return summary.Length == 0 ? string.Empty : summary.ToString();
            }
            catch (System.Exception ex)
            {
                // An error outside the per-column handler, such as one while enumerating the keys,
                // is logged, and the method returns an empty string, discarding the summary.
                RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aaq(), s8MOg.p.aez(), ex.Message);
            }
            finally
            {
                dv.__n965495fcc50b36c6074d23f6(true);
            }
            return string.Empty;
        }

        private string ApplyLookupRow(r61hVZ.ExportItem listItem, System.Data.DataRow row, out bool hasChanges)
        {
            System.Text.StringBuilder summary = new System.Text.StringBuilder();

            hasChanges = false;

            try
            {
                dv.__n965495fcc50b36c6074d23f6(false);
                // UUlxKZ is cleared before the loop, so afterwards it is true only if la met a
                // field of the Π() type for this row. ky and kz read it to choose their write
                // path.
                UUlxKZ = false;
                foreach (System.Data.DataColumn column in du.ExternalSourceAssociatedFields.Keys)
                {
                    r61hVZ.RemoteListField field = null;
                    try
                    {
                        field = du.ExternalSourceAssociatedFields[column];

                        if (field == null || string.Compare(s8MOg.p.acz(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(s8MOg.p.ada(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(s8MOg.p.adb(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                            continue;

                        string value = row[column].ToString();
                        string assignedValue = string.Empty;

                        string message = la(listItem, field, value, out assignedValue, TaskRunnerCore.AssignMetadataFrom.LookUp);

                        CheckRequiredValue(field, value, assignedValue, message, summary, ref hasChanges);
                    }
                    catch (System.Exception ex)
                    {
                        RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aaq(), s8MOg.p.aey(), ex.Message);
                    }
                }
                return summary.Length == 0 ? string.Empty : summary.ToString();
            }
            catch (System.Exception ex)
            {
                RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aaq(), s8MOg.p.aez(), ex.Message);
            }
            finally
            {
                dv.__n965495fcc50b36c6074d23f6(true);
            }
            return string.Empty;
        }

        /// <summary>
        /// Stages one value on an item with SharePoint as the source. The exact runtime type is
        /// compared, so a subclass of DocumentRecord, LibraryFolder or ExportItem matches no branch
        /// and assignedValue stays null. la's message is dropped; only assignedValue comes back.
        /// </summary>
        private void PfXV6Z(__n83f100b874dda354e66bd637.__n9d3725be7786878e408922eb item, r61hVZ.RemoteListField field, string value, out string assignedValue)
        {
            assignedValue = null;
            AssignMetadataFrom source = AssignMetadataFrom.SharePoint;
            try
            {
                if (typeof(r61hVZ.DocumentRecord).Equals(item.GetType()))
                {
                    r61hVZ.DocumentRecord file = null;
                    file = item as r61hVZ.DocumentRecord;
                    la(file, field, value, out assignedValue, source);
                    file = null;
                }
                else if (typeof(r61hVZ.LibraryFolder).Equals(item.GetType()))
                {
                    r61hVZ.LibraryFolder folder = null;
                    folder = item as r61hVZ.LibraryFolder;
                    la(folder, field, value, out assignedValue, source);
                    folder = null;
                }
                else if (typeof(r61hVZ.ExportItem).Equals(item.GetType()))
                {
                    r61hVZ.ExportItem listItem = null;
                    listItem = item as r61hVZ.ExportItem;
                    la(listItem, field, value, out assignedValue, source);
                    listItem = null;
                }
            }
            catch (System.Exception ex)
            {
                RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aeh(), s8MOg.p.aex(), ex.Message);
            }
        }

        /// <summary>
        /// Stages one field value on a document record, chosen by field type name, and returns the
        /// message for it, empty when none. Fields of the Π(), aek() or ael() type go to uBzz8Z or
        /// jd and are not staged here.
        /// </summary>
        private string la(r61hVZ.DocumentRecord file, r61hVZ.RemoteListField field, string value, out string assignedValue, TaskRunnerCore.AssignMetadataFrom source)
        {
            string storedValue = string.Empty;
            string message = string.Empty;

            assignedValue = string.Empty;

            try
            {
                if (field.GetFieldTypeName() == s8MOg.p.Π())
                {
                    message = uBzz8Z(file, field, value, out assignedValue);
                }
                else
                {
                    if (field.GetFieldTypeName() == s8MOg.p.aek() || field.GetFieldTypeName() == s8MOg.p.ael())
                    {
                        message = jd(file, field, value, out assignedValue);
                    }
                    else
                    {
                        if (field.GetFieldTypeName() == s8MOg.p.aem())
                        {
                            // A lookup value is taken as it is. A value from another source goes
                            // through iz, and any message from iz gets aen() appended.
                            if (source == AssignMetadataFrom.LookUp)
                            {
                                assignedValue = value;
                            }
                            else
                            {
                                message = iz(value, out assignedValue);
                                if (!string.IsNullOrEmpty(message))
                                {
                                    message = message + s8MOg.p.aen();
                                }
                            }
                            // storedValue is aeo() followed by the assigned value. For every type
                            // handled in this branch and the next, the record receives
                            // storedValue, not assignedValue.
                            storedValue = s8MOg.p.aeo() + assignedValue;
                        }
                        else
                        {
                            message = field.GetCompiledValue(value, ref assignedValue, ref storedValue);
                        }
                        file.StageMetadataValue(field.GetInternalName(), storedValue);
                    }
                }
            }
            catch (System.Exception ex)
            {
                // An exception becomes the returned message, so callers pass it to
                // CheckRequiredValue like any other validation text.
                message = ex.Message;
                RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aeh(), s8MOg.p.aew(), ex.Message);
            }

            return message;
        }

        /// <summary>
        /// Uses the same type dispatch as the document-record overload, except for what is staged:
        /// the folder receives storedValue when dv.__n44743630dc4ac83e8f128480 returns 1, and
        /// assignedValue otherwise.
        /// </summary>
        private string la(r61hVZ.LibraryFolder folder, r61hVZ.RemoteListField field, string value, out string assignedValue, TaskRunnerCore.AssignMetadataFrom source)
        {
            string storedValue = string.Empty;
            string message = string.Empty;

            assignedValue = string.Empty;

            try
            {
                if (field.GetFieldTypeName() == s8MOg.p.Π())
                {
                    message = uBzz8Z(folder, field, value, out assignedValue);
                }
                else
                {
                    if (field.GetFieldTypeName() == s8MOg.p.aek() || field.GetFieldTypeName() == s8MOg.p.ael())
                    {
                        message = jd(folder, field, value, out assignedValue);
                    }
                    else if (field.GetFieldTypeName() == s8MOg.p.aem())
                    {
                        if (source == AssignMetadataFrom.LookUp)
                        {
                            assignedValue = value;
                        }
                        else
                        {
                            message = iz(value, out assignedValue);

                            if (!string.IsNullOrEmpty(message))
                            {
                                message = message + s8MOg.p.aen();
                            }
                        }
                        storedValue = s8MOg.p.aeo() + assignedValue;
                    }
                    else
                    {
                        message = field.GetCompiledValue(value, ref assignedValue, ref storedValue);
                    }

                    if (dv.__n44743630dc4ac83e8f128480() == 1)
                    {
                        folder.StageMetadataValue(field.GetInternalName(), storedValue);
                    }
                    else
                    {
                        folder.StageMetadataValue(field.GetInternalName(), assignedValue);
                    }

                }
            }
            catch (System.Exception ex)
            {
                message = ex.Message;
                RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aeh(), s8MOg.p.aev(), ex.Message);
            }

            return message;
        }

        /// <summary>
        /// Stages one field on a list item. It differs from the other overloads in four ways: it
        /// sets UUlxKZ for Π() fields, converts aep() date fields itself, always stages
        /// assignedValue, and updates fr.
        /// </summary>
        private string la(r61hVZ.ExportItem listItem, r61hVZ.RemoteListField field, string value, out string assignedValue, TaskRunnerCore.AssignMetadataFrom source)
        {
            string storedValue = string.Empty;
            string message = string.Empty;
            bool setValue = true;

            assignedValue = string.Empty;

            try
            {
                if (field.GetFieldTypeName() == s8MOg.p.Π())
                {
                    // UUlxKZ is set before uBzz8Z runs, so it stays true even if uBzz8Z throws.
                    UUlxKZ = true;
                    message = uBzz8Z(listItem, field, value, out assignedValue);
                }
                else
                {
                    if (field.GetFieldTypeName() == s8MOg.p.aek() || field.GetFieldTypeName() == s8MOg.p.ael())
                    {
                        message = jd(listItem, field, value, out assignedValue);
                    }
                    else if (field.GetFieldTypeName() == s8MOg.p.aem())
                    {
                        if (source == AssignMetadataFrom.LookUp)
                        {
                            assignedValue = value;
                        }
                        else
                        {
                            message = iz(value, out assignedValue);

                            if (!string.IsNullOrEmpty(message))
                            {
                                message = message + s8MOg.p.aen();
                            }
                        }
                        storedValue = s8MOg.p.aeo() + assignedValue;
                    }
                    else if (field.GetFieldTypeName() == s8MOg.p.aep())
                    {
                        // An empty date value sets nothing: setValue turns false and the field is
                        // not staged.
                        if (!string.IsNullOrEmpty(value))
                        {
                            // Text from the last aeq() onward is dropped, and the rest is trimmed
                            // and parsed by Convert.ToDateTime with the current culture. An
                            // unparsable value throws, and its text becomes the returned message.
                            if (value.Contains(s8MOg.p.aeq()) || value.EndsWith(s8MOg.p.acx()))
                            {
                                if (value.Contains(s8MOg.p.aeq()))
                                {
                                    value = value.Substring(0, value.LastIndexOf(s8MOg.p.aeq()));
                                }
                                value = value.Trim();
                                System.DateTime date = System.Convert.ToDateTime(value);
                                // In this form, b3xyB() minutes are subtracted unless the server
                                // is SharePoint12 or the display name equals yv(). For example,
                                // 10:00 with b3xyB() returning 60 becomes 09:00, then is formatted
                                // with aer() plus the aes() suffix.
                                if (dv.GetWeb().GetObjectVersion().GetServerFamily() != Pelvera.Office.SharePoint.Remoting.SPVersionFamily.SharePoint12
                                    && !string.Equals(field.GetDisplayName(), s8MOg.p.yv(), System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    date = date.AddMinutes((double)(-(dv.b3xyB())));
                                }
                                assignedValue = date.ToString(s8MOg.p.aer()) + s8MOg.p.aes();
                            }
                            else
                            {
                                // Values without aeq() or a trailing acx() are shifted only on
                                // SharePoint11 servers.
                                System.DateTime date = System.Convert.ToDateTime(value);
                                if (dv.GetWeb().GetObjectVersion().GetServerFamily() == Pelvera.Office.SharePoint.Remoting.SPVersionFamily.SharePoint11)
                                {
                                    date = date.AddMinutes((double)(-(dv.b3xyB())));
                                }
                                assignedValue = date.ToString(s8MOg.p.aer()) + s8MOg.p.aes();
                            }
                        }
                        else
                        {
                            setValue = false;
                        }
                    }
                    else
                    {
                        message = field.GetCompiledValue(value, ref assignedValue, ref storedValue);
                    }
                    if (setValue)
                        listItem.StageMetadataValue(field.GetInternalName(), assignedValue);

                    // When the internal name equals Ι(), fn is also staged under aet() and copied
                    // into fr, even if setValue was false. kz and G6XRp later use fr.
                    if ((field.GetInternalName() == s8MOg.p.Ι()))
                    {
                        listItem.StageMetadataValue(s8MOg.p.aet(), fn);
                        fr = fn;
                    }
                }
            }
            catch (System.Exception ex)
            {
                message = ex.Message;
                RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aeh(), s8MOg.p.aeu(), ex.Message);
            }

            return message;
        }

        /// <summary>
        /// Filters a value list against a field's choices. Under AlwaysAddNewValues it calls
        /// hgebMZ(true) on the field and returns values unchanged. Otherwise it splits on ';',
        /// keeps untrimmed parts the choices contain, joins them with adv() and drops the trailing
        /// adv(). For "A;B;C" with choices A and C, the result is A, adv(), C. An exception is
        /// logged, and whatever was built so far is returned.
        /// </summary>
        private string lb(r61hVZ.RemoteListField field, string values)
        {
            string[] parts = null;
            string result = string.Empty;

            try
            {

                if (dr.Metadata.FillInFieldAppendType == Pelvera.XPlica.Exporting.Model.FillInFieldAppendType.AlwaysAddNewValues)
                {
                    field.hgebMZ(true);
                    result = values;
                }
                else
                {
                    parts = values.Split(';');
                    foreach (string part in parts)
                    {
                        if (field.GetChoices().Contains(part))
                        {
                            result = result + part + s8MOg.p.adv();
                        }
                    }

                    if (result.EndsWith(s8MOg.p.adv()))
                    {
                        result = result.Substring(0, result.LastIndexOf(s8MOg.p.adv()));
                    }
                }
            }
            catch (System.Exception ex)
            {
                RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aeh(), s8MOg.p.aej(), ex.Message);
            }

            return result;
        }

        /// <summary>
        /// Stages value on listItem under s8MOg.p.aax(). A null item is skipped, and a staging
        /// error is only logged.
        /// </summary>
        private void AkzZAZ(r61hVZ.ExportItem listItem, string value)
        {
            try
            {
                if (listItem != null)
                {
                    listItem.StageMetadataValue(s8MOg.p.aax(), value);
                }
            }
            catch (System.Exception ex)
            {
                RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aeh(), s8MOg.p.aei(), ex.Message);
            }
        }

        /// <summary>
        /// Stages the source library's column values on file and returns the collected messages.
        /// Nothing is staged when ExportSharePointColumns is None, yet the finally block still sets
        /// dv's date format and user-id query type from dr.Lookup.
        /// </summary>
        private string lc(r61hVZ.DocumentRecord file, ref bool hasChanges)
        {
            System.Text.StringBuilder summary = new System.Text.StringBuilder();
            System.Globalization.CultureInfo culture;
            LibraryMetadataColumn column;
            try
            {
                if (dr.Metadata.ExportSharePointColumns != Pelvera.XPlica.Exporting.Model.MetadataCopyOptions.None)
                {
                    // While the loop runs, dv uses the list locale's short date and long time
                    // patterns joined by acx(), and the default user-id query type. An invalid
                    // locale id throws here, is logged, and yields an empty result.
                    culture = new System.Globalization.CultureInfo(currentList.GetLocaleId(), false);
                    dv.__n9d60999e0873437f81ae32ae(culture.DateTimeFormat.ShortDatePattern + s8MOg.p.acx() + culture.DateTimeFormat.LongTimePattern);
                    dv.__n4390fbaffb518faa00719c01(default(Pelvera.Office.SharePoint.Remoting.RequestManagement.UserIDQueryType));

                    foreach (r61hVZ.RemoteListField field in du.SourceLibraryMetadataColumns.Keys)
                    {
                        column = du.SourceLibraryMetadataColumns[field];
                        if (field != null)
                        {
                            // A field counts only when dt holds its internal name. The column
                            // object from dt then replaces the one from the mapping and supplies
                            // the value.
                            if (dt.ContainsKey(column.InternalName))
                            {
                                column = (LibraryMetadataColumn)dt[column.InternalName];
                                string assignedValue = string.Empty;
                                string value = string.Empty;
                                string message = string.Empty;

                                // A null ColumnValue skips la, but CheckRequiredValue still runs
                                // with an empty value and assignedValue.
                                if (column.ColumnValue != null)
                                {
                                    value = field.__nbbbb3d40d1c5215319553234(column.ColumnValue.ToString());
                                    message = la(file, field, value, out assignedValue, TaskRunnerCore.AssignMetadataFrom.SharePoint);
                                }
                                // hasChanges is not reset here. When jr calls this, it arrives
                                // with whatever ApplyLookupRow left in ey.
                                CheckRequiredValue(field, value, assignedValue, message, summary, ref hasChanges);
                            }
                        }
                    }
                }
                return summary.Length == 0 ? string.Empty : summary.ToString();
            }
            catch (System.Exception ex)
            {
                RG6vRZ.ErrorLogAccess.GetErrorLogWriter().WriteToLog(s8MOg.p.aaq(), s8MOg.p.aeg(), ex.Message);
            }
            finally
            {
                // Restores dv to the lookup's date format, acx() and time format, and to its
                // user-id query type. This also runs after the early return or an exception.
                dv.__n9d60999e0873437f81ae32ae(dr.Lookup.DateFormat + s8MOg.p.acx() + dr.Lookup.TimeFormat);
                dv.__n4390fbaffb518faa00719c01(dr.Lookup.MetadataUserIDQueryType);
            }
            return string.Empty;
        }
    }
}
