/*
 * Works out the created, modified and discussion last-updated dates for folders and list items,
 * and stores each result in instance fields instead of returning it. Every date goes through the
 * same steps. CheckServiceStatusForSystemDate gates the block, an Import… setting switches it on,
 * and a SystemDateUpdateOptions switch picks the source: MinValue, a server property, user-entered
 * text, or a column read from io. When that fails, a configured alternate date may stand in.
 * Folder and list-item methods share gy with RHTEP for created results and gz with ir for modified
 * results, so a later call overwrites or appends to what an earlier one left. The discussion
 * methods append to MetadataValidationMessage and raise ubryP, and the parameterless overload
 * works from the hg value already in place.
 */
using System;

namespace a
{
    /// <summary>
    /// Methods here keep no state of their own between calls; every resolved date lands in a field,
    /// so a caller reads qPBhn, hc, hd, he, createdDate, createdDateUtc, ha, hb, hg or hf after the
    /// matching method returns.
    /// </summary>
    public class TaskRunnerCore : b, __neb8e40d572004dcfc5f37f2a.C0mct
    {

        #region Export Folder methods

        /// <summary>
        /// Resolves the folder's created date into qPBhn (and hc) and then its modified date into
        /// hd (and he), in two independent blocks that run in that order. parentFolder is not read.
        /// Both blocks pass false as the first argument of CheckServiceStatusForSystemDate; the
        /// second argument is true for the created block and false for the modified block.
        /// </summary>
        private void SetFolderDates(Pelvera.SharePoint.Remoting.SPFolder parentFolder, Pelvera.SharePoint.Remoting.SPFolder folder)
        {
            // Reused for both blocks and reassigned before the modified block, so a created-date
            // check failure never reaches the modified-date reporting.
            System.String dateCheckMessage = "";
            // Becomes true only in the alternate step. At the end of a block it decides whether
            // the message replaces the output text or is appended to it.
            System.Boolean alternateApplied = false;
            // An empty string from CheckServiceStatusForSystemDate means the created-date checks passed. Any other text
            // skips the whole created block and is appended to RHTEP with gy set.
            dateCheckMessage = CheckServiceStatusForSystemDate(false, true);
            if (dateCheckMessage == "")
            {
                // When ImportFolderCreatedDate is false the block does nothing: qPBhn, hc, gy and
                // RHTEP keep whatever they held before the call.
                if (gf.MetadataSettings.ImportFolderCreatedDate)
                {
                    System.String dateText = "";
                    System.String message = "";
                    // Each case leaves qPBhn with a value. Any failure fills message, and a
                    // non-empty message is what triggers the alternate step and the reporting
                    // below.
                    switch (gf.MetadataSettings.FolderCreatedDateOptions)
                    {
                        // TimeCreated stores MinValue in qPBhn, leaves hc untouched and produces
                        // no message.
                        case Pelvera.XPlica.SystemDateUpdateOptions.TimeCreated:
                            qPBhn = System.DateTime.MinValue;
                            break;
                        // When jt.SystemFields has an entry under bo.bnr(), the value comes from
                        // the folder's list item property keyed by the encoded internal name and
                        // is written only to hc. qPBhn is not changed on that path.
                        case Pelvera.XPlica.SystemDateUpdateOptions.ColumnValue:
                            Pelvera.SharePoint.Remoting.SPField createdField = null;

                            if (jt.SystemFields.TryGetValue(bo.bnr(), out createdField))
                            {
                                // A null field or a null property value leaves hc as it was and
                                // yields no message, so the alternate step is skipped.
                                if (createdField != null && folder.ListItemProperties[TextUtilities.FieldNameEncoder.EncodeFieldName(createdField.InternalName)] != null)
                                {
                                    try
                                    {
                                        // DateTime.TryParse writes hc directly. On text it cannot
                                        // read, hc becomes DateTime.MinValue and no message is
                                        // recorded.
                                        System.DateTime.TryParse(folder.ListItemProperties[TextUtilities.FieldNameEncoder.EncodeFieldName(createdField.InternalName)].ToString(), out hc);
                                    }
                                    catch (System.Exception ex)
                                    {
                                        message = bo.bgu() + gf.MetadataSettings.FolderCreatedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                        qPBhn = System.DateTime.MinValue;
                                        alternateApplied = false;
                                    }
                                }
                            }
                            else
                            {
                                // Without a matching system field both values come from the folder
                                // itself, so the created date is still set without reading any
                                // list item property.
                                qPBhn = folder.TimeCreated;
                                // Rebuilding from Ticks with DateTimeKind.Utc keeps the same clock
                                // reading and only marks it as UTC; 10:00 with kind Local becomes
                                // 10:00 UTC, with no time-zone shift.
                                hc = new DateTime(qPBhn.Ticks, DateTimeKind.Utc);
                            }

                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.UserProvided:
                            // Reset first, so a failed parse below can never leave a date from an
                            // earlier call in qPBhn.
                            qPBhn = System.DateTime.MinValue;
                            dateText = gf.MetadataSettings.FolderCreatedDate;
                            // The format is DateFormat, then the bo.avd() text, then TimeFormat.
                            // Only when that combined string trims to empty is the culture-based
                            // Parse used instead of ParseExact.
                            System.String userDateFormat = jm.Lookup.DateFormat + bo.avd() + jm.Lookup.TimeFormat;

                            try
                            {
                                // Parse reads the text by the current culture's rules, so the same
                                // text can resolve differently on machines with different regional
                                // settings. ParseExact requires the text to match the trimmed
                                // format exactly under the invariant culture, and extra or missing
                                // parts throw FormatException.
                                if (userDateFormat.Trim() == "")
                                {
                                    qPBhn = System.DateTime.Parse(dateText, System.Globalization.CultureInfo.CurrentCulture);
                                }
                                else
                                {
                                    qPBhn = System.DateTime.ParseExact(dateText, userDateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                }
                            }
                            catch (System.Exception ex)
                            {
                                // The message holds the configured setting, the exception text and
                                // the quoted input, built from bo.bgu(), bo.bna() and bo.avd().
                                // qPBhn falls back to MinValue.
                                message = bo.bgu() + gf.MetadataSettings.FolderCreatedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                qPBhn = System.DateTime.MinValue;
                                alternateApplied = false;
                            }

                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.ColumnMapping:
                            // Reset before io is checked, so every failing ColumnMapping path
                            // leaves qPBhn at MinValue.
                            qPBhn = System.DateTime.MinValue;

                            // With io null no parse is tried; the bo.bnb() message is set instead,
                            // so the alternate step below can still supply a date.
                            if (io != null)
                            {
                                // The column is looked up on ImportedMetadataTable, but the value is read from io.
                                // A configured column name missing from ImportedMetadataTable produces a message
                                // instead of an exception.
                                if (ImportedMetadataTable.Columns.Contains(gf.MetadataSettings.FolderCreatedDate))
                                {
                                    // The cell is turned into text and parsed with the same format
                                    // rule as UserProvided. An empty value fails both Parse and
                                    // ParseExact, which leads to the catch.
                                    dateText = io[gf.MetadataSettings.FolderCreatedDate].ToString();
                                    System.String columnDateFormat = jm.Lookup.DateFormat + bo.avd() + jm.Lookup.TimeFormat;

                                    try
                                    {
                                        if (columnDateFormat.Trim() == "")
                                        {
                                            qPBhn = System.DateTime.Parse(dateText, System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            qPBhn = System.DateTime.ParseExact(dateText, columnDateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        message = bo.bgu() + gf.MetadataSettings.FolderCreatedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                        qPBhn = System.DateTime.MinValue;
                                    }
                                }
                                else
                                {
                                    // A missing column is reported with bo.bli(), the configured
                                    // column name and bo.bnl(). qPBhn stays at the MinValue set
                                    // above.
                                    message = bo.bli() + gf.MetadataSettings.FolderCreatedDate + bo.bnl();
                                }
                            }
                            else
                            {
                                // Reached only when io is null.
                                message = bo.bnb();
                            }

                            break;
                    }

                    // The alternate step runs only when there is a failure message and
                    // jm.Lookup.ColumnMappingTemplate is non-empty. Without a template, any
                    // failure goes straight to the reporting step with alternateApplied false.
                    if (message != System.String.Empty && gf != null && jm.Lookup.ColumnMappingTemplate != System.String.Empty)
                    {
                        // Any AlternateFolderCreatedDate other than bo.bll() (compared
                        // case-insensitively) is parsed as a date. An exact match takes the else
                        // branch instead.
                        if (!String.Equals(gf.MetadataSettings.AlternateFolderCreatedDate, bo.bll(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                // The alternate text is parsed with the current culture only,
                                // without the DateFormat and TimeFormat settings used for the
                                // primary value.
                                qPBhn = System.DateTime.Parse(gf.MetadataSettings.AlternateFolderCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                alternateApplied = true;
                                // On success the failure text is replaced by a notice naming the
                                // alternate value, so RHTEP receives only the notice.
                                message = bo.bns() + gf.MetadataSettings.AlternateFolderCreatedDate + bo.bnc();
                            }
                            catch (System.Exception ex)
                            {
                                // If the alternate text also fails, the message is replaced by the
                                // new exception text and the alternate value. The first failure's
                                // text is lost, and the created date stays at MinValue.
                                alternateApplied = false;
                                message = bo.dce() + ex.Message + bo.bgu() + gf.MetadataSettings.AlternateFolderCreatedDate + bo.bnd();
                            }
                        }
                        else
                        {
                            // qPBhn is not reassigned here, so it keeps what the switch left; on
                            // each failing path that is MinValue. The notice shows the current
                            // time via DateTime.Now.
                            alternateApplied = true;
                            message = bo.blm() + DateTime.Now.ToString() + bo.bnc();
                        }
                    }

                    if (message != System.String.Empty)
                    {
                        // With an alternate applied, the notice overwrites RHTEP and clears gy.
                        // Otherwise gy is set and the message is appended after bo.bnt(), keeping
                        // any earlier RHTEP text.
                        if (alternateApplied)
                        {
                            gy = false;
                            RHTEP = message;
                        }
                        else
                        {
                            gy = true;
                            RHTEP += bo.bnt() + message;
                        }
                    }
                }
            }
            else
            {
                // A failed check marks gy and appends the check text after bo.bne(). No created
                // date is resolved and no alternate is tried.
                gy = true;
                RHTEP += bo.bne() + dateCheckMessage;
            }

            // The modified block runs whatever the created block did; it mirrors it with hd and
            // he, the FolderModified… settings, and gz with ir.
            dateCheckMessage = CheckServiceStatusForSystemDate(false, false);
            if (dateCheckMessage == "")
            {
                // When ImportFolderModifiedDate is false, hd, he, gz and ir keep their earlier
                // values.
                if (gf.MetadataSettings.ImportFolderModifiedDate)
                {
                    System.String dateText = "";
                    System.String message = "";
                    switch (gf.MetadataSettings.FolderModifiedDateOptions)
                    {
                        case Pelvera.XPlica.SystemDateUpdateOptions.TimeCreated:
                            hd = System.DateTime.MinValue;
                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.ColumnValue:
                            Pelvera.SharePoint.Remoting.SPField modifiedField = null;

                            // The server field is looked up under bo.bnu(). A found field with a
                            // property value writes only he; a missing field copies
                            // folder.TimeModified into hd and he.
                            if (jt.SystemFields.TryGetValue(bo.bnu(), out modifiedField))
                            {
                                if (modifiedField != null && folder.ListItemProperties[TextUtilities.FieldNameEncoder.EncodeFieldName(modifiedField.InternalName)] != null)
                                {
                                    try
                                    {
                                        // As with the created date, an unreadable value turns he
                                        // into MinValue without any message.
                                        System.DateTime.TryParse(folder.ListItemProperties[TextUtilities.FieldNameEncoder.EncodeFieldName(modifiedField.InternalName)].ToString(), out he);
                                    }
                                    catch (System.Exception ex)
                                    {
                                        message = bo.bgu() + gf.MetadataSettings.FolderModifiedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                        hd = System.DateTime.MinValue;
                                        alternateApplied = false;
                                    }
                                }
                            }
                            else
                            {
                                hd = folder.TimeModified;
                                // Same UTC relabel as for the created date: the clock reading is
                                // kept and only the kind changes.
                                he = new DateTime(hd.Ticks, DateTimeKind.Utc);
                            }

                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.UserProvided:
                            // Reset first, so a failed parse cannot leave a stale value in hd.
                            hd = System.DateTime.MinValue;
                            dateText = gf.MetadataSettings.FolderModifiedDate;
                            System.String userDateFormat = jm.Lookup.DateFormat + bo.avd() + jm.Lookup.TimeFormat;

                            try
                            {
                                if (userDateFormat.Trim() == "")
                                {
                                    // Parse uses the current culture when no format is configured;
                                    // ParseExact uses the configured format and the invariant
                                    // culture.
                                    hd = System.DateTime.Parse(dateText, System.Globalization.CultureInfo.CurrentCulture);
                                }
                                else
                                {
                                    hd = System.DateTime.ParseExact(dateText, userDateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                }
                            }
                            catch (System.Exception ex)
                            {
                                message = bo.bgu() + gf.MetadataSettings.FolderModifiedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                hd = System.DateTime.MinValue;
                                alternateApplied = false;
                            }

                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.ColumnMapping:
                            // Reset before io is checked, so each failing ColumnMapping path
                            // leaves hd at MinValue.
                            hd = System.DateTime.MinValue;

                            if (io != null)
                            {
                                // The column is checked on ImportedMetadataTable and then read
                                // from io, as in the created block.
                                if (ImportedMetadataTable.Columns.Contains(gf.MetadataSettings.FolderModifiedDate))
                                {
                                    dateText = io[gf.MetadataSettings.FolderModifiedDate].ToString();
                                    System.String columnDateFormat = jm.Lookup.DateFormat + bo.avd() + jm.Lookup.TimeFormat;

                                    try
                                    {
                                        if (columnDateFormat.Trim() == "")
                                        {
                                            hd = System.DateTime.Parse(dateText, System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            hd = System.DateTime.ParseExact(dateText, columnDateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        message = bo.bgu() + gf.MetadataSettings.FolderModifiedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                        hd = System.DateTime.MinValue;
                                        alternateApplied = false;
                                    }
                                }
                                else
                                {
                                    // The missing-column message ends with bo.bnv(), while the
                                    // created block uses bo.bnl().
                                    message = bo.bli() + gf.MetadataSettings.FolderModifiedDate + bo.bnv();
                                }
                            }
                            else
                            {
                                // Reached only when io is null; the same bo.bnb() message as in
                                // the created block.
                                message = bo.bnb();
                            }

                            break;
                    }

                    // Same gate as the created block: a failure message plus a non-empty
                    // jm.Lookup.ColumnMappingTemplate.
                    if (message != System.String.Empty && gf != null && jm.Lookup.ColumnMappingTemplate != System.String.Empty)
                    {
                        if (!String.Equals(gf.MetadataSettings.AlternateFolderModifiedDate, bo.bll(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                // Parsed with the current culture only; on success hd holds the
                                // alternate date and the failure message is replaced.
                                hd = System.DateTime.Parse(gf.MetadataSettings.AlternateFolderModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                                alternateApplied = true;
                                // The success notice here is built from bo.blm(), the alternate
                                // text and bo.bnf().
                                message = bo.blm() + gf.MetadataSettings.AlternateFolderModifiedDate + bo.bnf();
                            }
                            catch (System.Exception ex)
                            {
                                alternateApplied = false;
                                // Both failures reduce to this one message, and hd stays at the
                                // MinValue set by the failing branch.
                                message = bo.dce() + ex.Message + bo.bgu() + gf.MetadataSettings.AlternateFolderModifiedDate + bo.bnd();
                            }
                        }
                        else
                        {
                            // hd is left as the switch set it (MinValue on every failing path).
                            // Only the notice is replaced, naming the current time.
                            message = bo.blm() + DateTime.Now.ToString() + bo.bnf();
                            alternateApplied = true;
                        }
                    }

                    if (message != System.String.Empty)
                    {
                        // gz and ir follow the same replace-or-append rule as gy and RHTEP, with
                        // bo.bnh() placed before appended text.
                        if (alternateApplied)
                        {
                            gz = false;
                            ir = message;
                        }
                        else
                        {
                            gz = true;
                            ir += bo.bnh() + message;
                        }
                    }
                }
            }
            else
            {
                // A failed modified-date check sets gz and appends after bo.bnh(); hd and he are
                // not touched.
                gz = true;
                ir += bo.bnh() + dateCheckMessage;
            }
        }
        #endregion End of Export Folder methods

        #region Export of list item methods

        /// <summary>
        /// Works out the discussion last updated date for a folder into hg, and into hf for the
        /// ColumnValue option. Messages accumulate in MetadataValidationMessage and failures set ubryP.
        /// </summary>
        private void SetDiscussionLastUpdatedDate(Pelvera.SharePoint.Remoting.SPFolder folder)
        {
            System.String dateCheckMessage = "";
            // Uses the created-date variant of the check (second argument true), unlike the
            // parameterless overload, which passes false.
            dateCheckMessage = CheckServiceStatusForSystemDate(false, true);
            System.Boolean alternateApplied = false;
            if (dateCheckMessage == "")
            {
                // When ImportDiscussionBoardLastUpdatedDate is false, hg, hf,
                // MetadataValidationMessage and ubryP are left as they were.
                if (gf.MetadataSettings.ImportDiscussionBoardLastUpdatedDate)
                {
                    System.String dateText = "";
                    System.String message = "";

                    switch (gf.MetadataSettings.DiscussionBoardLastUpdatedDateOptions)
                    {
                        case Pelvera.XPlica.SystemDateUpdateOptions.TimeCreated:
                            // TimeCreated stores MinValue in hg and leaves hf unchanged, with no
                            // message.
                            hg = System.DateTime.MinValue;
                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.ColumnValue:
                            Pelvera.SharePoint.Remoting.SPField lastUpdatedField = null;

                            // The server field is looked up under bo.bnj(). A found field with a
                            // non-null property value writes only hf, and hg is not changed on
                            // that path.
                            if (jt.SystemFields.TryGetValue(bo.bnj(), out lastUpdatedField))
                            {
                                if (lastUpdatedField != null && folder.ListItemProperties[TextUtilities.FieldNameEncoder.EncodeFieldName(lastUpdatedField.InternalName)] != null)
                                {
                                    try
                                    {
                                        // An unreadable value makes hf MinValue without a message,
                                        // so ubryP is not raised for it.
                                        System.DateTime.TryParse(folder.ListItemProperties[TextUtilities.FieldNameEncoder.EncodeFieldName(lastUpdatedField.InternalName)].ToString(), out hf);
                                    }
                                    catch (System.Exception ex)
                                    {
                                        // This message names the field's DisplayName, built with
                                        // bo.bnk() and bo.azb(), instead of the configured setting
                                        // and the quoted input.
                                        message = bo.bgu() + lastUpdatedField.DisplayName + bo.bnk() + ex.Message + bo.azb();
                                        alternateApplied = false;
                                        hg = System.DateTime.MinValue;
                                    }
                                }
                            }
                            else
                            {
                                // Without a matching field both hg and hf take
                                // folder.DiscussionLastUpdated directly; unlike the folder dates,
                                // no UTC relabel is applied.
                                hg = folder.DiscussionLastUpdated;
                                hf = hg;
                            }

                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.UserProvided:
                            // UserProvided does not reset hg before parsing, but each failed parse
                            // sets hg to MinValue in the catch, so no stale value survives a
                            // failure.
                            dateText = gf.MetadataSettings.DiscussionBoardLastUpdatedDate;
                            System.String userDateFormat = jm.Lookup.DateFormat + bo.avd() + jm.Lookup.TimeFormat;

                            try
                            {
                                if (userDateFormat.Trim() == "")
                                {
                                    hg = System.DateTime.Parse(dateText, System.Globalization.CultureInfo.CurrentCulture);
                                }
                                else
                                {
                                    hg = System.DateTime.ParseExact(dateText, userDateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                }
                            }
                            catch (System.Exception ex)
                            {
                                message = bo.bgu() + gf.MetadataSettings.DiscussionBoardLastUpdatedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                hg = System.DateTime.MinValue;
                                alternateApplied = false;
                            }

                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.ColumnMapping:
                            // Reset before io is checked, so each failing ColumnMapping path
                            // leaves hg at MinValue.
                            hg = System.DateTime.MinValue;
                            dateText = "";

                            if (io != null)
                            {
                                if (ImportedMetadataTable.Columns.Contains(gf.MetadataSettings.DiscussionBoardLastUpdatedDate))
                                {
                                    dateText = io[gf.MetadataSettings.DiscussionBoardLastUpdatedDate].ToString();
                                    System.String columnDateFormat = jm.Lookup.DateFormat + bo.avd() + jm.Lookup.TimeFormat;

                                    try
                                    {
                                        if (columnDateFormat.Trim() == "")
                                        {
                                            hg = System.DateTime.Parse(dateText, System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            hg = System.DateTime.ParseExact(dateText, columnDateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        message = bo.bgu() + gf.MetadataSettings.DiscussionBoardLastUpdatedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                        hg = System.DateTime.MinValue;
                                        alternateApplied = false;
                                    }
                                }
                                else
                                {
                                    // A missing column yields bo.bli(), the column name and
                                    // bo.bnl(), the same suffix as the folder created-date case.
                                    message = bo.bli() + gf.MetadataSettings.DiscussionBoardLastUpdatedDate + bo.bnl();
                                }
                            }
                            else
                            {
                                // With io null, the message is bo.bnm(), which differs from the
                                // bo.bnb() used by the folder and list-item methods.
                                message = bo.bnm();
                            }

                            break;
                    }


                    // Unlike the folder and list-item methods, the alternate step appends its
                    // notice with += rather than replacing the message, so the original failure
                    // text still reaches MetadataValidationMessage.
                    if (!String.IsNullOrEmpty(message) && gf != null && jm.Lookup.ColumnMappingTemplate != String.Empty)
                    {
                        if (!String.Equals(gf.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate, bo.bll(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                // Parsed with the current culture only, without the configured
                                // date and time formats.
                                hg = System.DateTime.Parse(gf.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                alternateApplied = true;
                                message += bo.bnn() + gf.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate + bo.bno();
                            }
                            catch (System.Exception ex)
                            {
                                alternateApplied = false;
                                // The appended text holds bo.bnp(), the alternate value, bo.baf()
                                // and the exception text. alternateApplied stays false, so ubryP
                                // may be raised below.
                                message += bo.bnp() + gf.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate + bo.baf() + ex.Message;
                            }
                        }
                        else
                        {
                            // hg keeps what the switch left (MinValue on each failing path). Only
                            // bo.bnq() is appended to the message.
                            message += bo.bnq();
                            alternateApplied = true;
                        }
                    }

                    // MetadataValidationMessage only grows across calls and is never reset in this method.
                    if (!String.IsNullOrEmpty(message))
                    {
                        MetadataValidationMessage += message;

                        // With an alternate applied, the message is still recorded but ubryP is
                        // left as it was.
                        if (!alternateApplied)
                        {
                            // ubryP is sticky: once true it stays true. It is set only when no
                            // alternate was applied, and then only if MetadataValidationMessage holds any text,
                            // including text from earlier calls.
                            ubryP = ubryP || (MetadataValidationMessage != System.String.Empty);
                        }
                    }
                }
            }
            else
            {
                // A failed check is appended without any separator, and when its text is non-empty
                // ubryP ends true. No alternate date is considered on this path.
                MetadataValidationMessage += dateCheckMessage;
                ubryP = ubryP || MetadataValidationMessage != System.String.Empty;
            }
        }

        /// <summary>
        /// Overload with no folder. It uses the modified-date checks, CheckServiceStatusForSystemDate(false, false), and
        /// works from the hg value already set.
        /// </summary>
        private void SetDiscussionLastUpdatedDate()
        {
            System.String dateCheckMessage = "";
            System.Boolean alternateApplied = false;
            // The second argument false selects the other check variant than the folder overload;
            // the created-date check is not run here.
            dateCheckMessage = CheckServiceStatusForSystemDate(false, false);
            if (dateCheckMessage == "")
            {
                // When ImportDiscussionBoardLastUpdatedDate is false, nothing is changed.
                if (gf.MetadataSettings.ImportDiscussionBoardLastUpdatedDate)
                {
                    String dateText = "";
                    String message = "";

                    switch (gf.MetadataSettings.DiscussionBoardLastUpdatedDateOptions)
                    {
                        case Pelvera.XPlica.SystemDateUpdateOptions.TimeCreated:
                            // TimeCreated stores MinValue in hg and leaves hf unchanged.
                            hg = System.DateTime.MinValue;
                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.ColumnValue:
                            // No folder is available, so hf simply takes hg as the caller left it.
                            // Nothing is parsed and no message is set; hg must already hold a
                            // value before this call.
                            hf = hg;
                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.UserProvided:
                            // The date text and format rule are the same as in the folder
                            // overload, but the failure message below omits the quoted input.
                            dateText = gf.MetadataSettings.DiscussionBoardLastUpdatedDate;
                            System.String userDateFormat = jm.Lookup.DateFormat + bo.avd() + jm.Lookup.TimeFormat;

                            try
                            {
                                if (userDateFormat.Trim() == "")
                                {
                                    hg = System.DateTime.Parse(dateText, System.Globalization.CultureInfo.CurrentCulture);
                                }
                                else
                                {
                                    hg = System.DateTime.ParseExact(dateText, userDateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                }
                            }
                            catch (System.Exception ex)
                            {
                                // This failure message ends with the exception text and carries no
                                // quoted input, unlike the other parse failures in this file.
                                message = bo.bgu() + gf.MetadataSettings.DiscussionBoardLastUpdatedDate + bo.bna() + ex.Message;
                                hg = System.DateTime.MinValue;
                                alternateApplied = false;
                            }

                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.ColumnMapping:
                            // Reset before io is checked, so each failing ColumnMapping path
                            // leaves hg at MinValue.
                            hg = System.DateTime.MinValue;
                            dateText = "";

                            if (io != null)
                            {
                                if (ImportedMetadataTable.Columns.Contains(gf.MetadataSettings.DiscussionBoardLastUpdatedDate))
                                {
                                    dateText = io[gf.MetadataSettings.DiscussionBoardLastUpdatedDate].ToString();
                                    System.String columnDateFormat = jm.Lookup.DateFormat + bo.avd() + jm.Lookup.TimeFormat;

                                    try
                                    {
                                        if (columnDateFormat.Trim() == "")
                                        {
                                            hg = System.DateTime.Parse(dateText, System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            hg = System.DateTime.ParseExact(dateText, columnDateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        message = bo.bgu() + gf.MetadataSettings.DiscussionBoardLastUpdatedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                        hg = System.DateTime.MinValue;
                                        alternateApplied = false;
                                    }
                                }
                                else
                                {
                                    // A missing column here ends with bo.blj(), while the folder
                                    // overload uses bo.bnl().
                                    message = bo.bli() + gf.MetadataSettings.DiscussionBoardLastUpdatedDate + bo.blj();
                                }
                            }
                            else
                            {
                                // With io null, this overload reports bo.blu() instead of
                                // bo.bnm().
                                message = bo.blu();
                            }

                            break;
                    }

                    // Same gate as the folder overload: a non-empty message and a non-empty
                    // jm.Lookup.ColumnMappingTemplate.
                    if (!String.IsNullOrEmpty(message) && gf != null && jm.Lookup.ColumnMappingTemplate != String.Empty)
                    {
                        if (!String.Equals(gf.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate, bo.bll(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                // On success no notice is added. The original failure text is
                                // still appended to MetadataValidationMessage, but because
                                // alternateApplied is true, ubryP is not raised.
                                hg = System.DateTime.Parse(gf.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                alternateApplied = true;
                            }
                            catch (System.Exception ex)
                            {
                                alternateApplied = false;
                                // A failed alternate appends bo.dce(), the alternate value,
                                // bo.baf() and the exception text. alternateApplied stays false,
                                // so ubryP is raised below.
                                message += bo.dce() + gf.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate + bo.baf() + ex.Message;
                            }
                        }
                        else
                        {
                            alternateApplied = true;
                            // hg keeps the MinValue from the failing branch, and only bo.bni() is
                            // appended.
                            message += bo.bni();
                        }
                    }

                    if (!String.IsNullOrEmpty(message))
                    {
                        // The text is appended to whatever MetadataValidationMessage already
                        // holds; nothing is replaced.
                        MetadataValidationMessage += message;

                        if (!alternateApplied)
                        {
                            ubryP = ubryP || MetadataValidationMessage != System.String.Empty;
                        }
                    }
                }
            }
            else
            {
                // A failed check appends its text as it stands; hg and hf are not touched.
                MetadataValidationMessage += dateCheckMessage;
                ubryP = ubryP || MetadataValidationMessage != System.String.Empty;
            }
        }
        #endregion Export of list item methods

        #region Export of List item data methods

        /// <summary>
        /// Works out the list item created date into createdDate and the modified date into ha. It reads
        /// property values from itemPropertyValues; listItem is not read here. Created results go to gy and
        /// RHTEP, modified results to gz and ir, the same fields the folder method uses.
        /// </summary>
        private void SetListItemDates(Pelvera.SharePoint.Remoting.SPListItem listItem)
        {
            System.String dateCheckMessage = "";
            System.Boolean alternateApplied = false;

            // The first argument is true here and false in the folder and discussion methods; the
            // second argument selects the created variant.
            dateCheckMessage = CheckServiceStatusForSystemDate(true, true);
            // The created block also runs when the check fails, provided kh is non-null and kh.czw
            // is true. In that case the check text is discarded rather than reported.
            if ((dateCheckMessage == "") || (kh != null && kh.czw))
            {
                // When ImportFileCreatedDate is false, createdDate, createdDateUtc, gy and RHTEP
                // keep their earlier values.
                if (gf.MetadataSettings.ImportFileCreatedDate)
                {
                    System.String dateText = "";
                    System.String message = "";
                    switch (gf.MetadataSettings.FileCreatedDateOptions)
                    {
                        case Pelvera.XPlica.SystemDateUpdateOptions.TimeCreated:
                            // TimeCreated stores MinValue in createdDate and leaves createdDateUtc
                            // untouched, with no message.
                            createdDate = System.DateTime.MinValue;
                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.ColumnValue:
                            Pelvera.SharePoint.Remoting.SPField createdField = null;

                            // When no field is found under bo.aus(), createdDateUtc copies createdDate as it
                            // stands on entry. Nothing is read from the server.
                            if (jt.SystemFields.TryGetValue(bo.aus(), out createdField))
                            {
                                // The value is read from itemPropertyValues, keyed by the encoded
                                // internal name of the field found under bo.aus(). A null value
                                // leaves createdDateUtc as it was, with no message.
                                if (createdField != null && (itemPropertyValues[TextUtilities.FieldNameEncoder.EncodeFieldName(createdField.InternalName)] != null))
                                {

                                    try
                                    {
                                        // TryParse failure sets createdDateUtc to MinValue without a
                                        // message.
                                        System.DateTime.TryParse(itemPropertyValues[TextUtilities.FieldNameEncoder.EncodeFieldName(createdField.InternalName)].ToString(), out createdDateUtc);
                                    }
                                    catch (System.Exception ex)
                                    {
                                        // The catch resets createdDate, not createdDateUtc, which
                                        // is the field the TryParse above writes.
                                        message = bo.bgu() + gf.MetadataSettings.FileCreatedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                        createdDate = System.DateTime.MinValue;
                                        alternateApplied = false;
                                    }
                                }
                            }
                            else
                            {
                                createdDateUtc = createdDate;
                            }

                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.UserProvided:
                            // Reset first, so a failed parse cannot leave a created date from an
                            // earlier item.
                            createdDate = System.DateTime.MinValue;
                            dateText = gf.MetadataSettings.FileCreatedDate;
                            System.String userDateFormat = jm.Lookup.DateFormat + bo.avd() + jm.Lookup.TimeFormat;

                            try
                            {
                                if (userDateFormat.Trim() == "")
                                {
                                    // Parse with the current culture is used only when the
                                    // combined format trims to empty; otherwise ParseExact
                                    // enforces the format under the invariant culture.
                                    createdDate = System.DateTime.Parse(dateText, System.Globalization.CultureInfo.CurrentCulture);
                                }
                                else
                                {
                                    createdDate = System.DateTime.ParseExact(dateText, userDateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                }
                            }
                            catch (System.Exception ex)
                            {
                                message = bo.bgu() + gf.MetadataSettings.FileCreatedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                createdDate = System.DateTime.MinValue;
                                alternateApplied = false;
                            }

                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.ColumnMapping:
                            // Reset before io is checked, so each failing ColumnMapping path
                            // leaves createdDate at MinValue.
                            createdDate = System.DateTime.MinValue;

                            if (io != null)
                            {
                                if (ImportedMetadataTable.Columns.Contains(gf.MetadataSettings.FileCreatedDate))
                                {
                                    // The cell text is parsed with the same format rule as
                                    // UserProvided; an empty value fails and leads to the catch.
                                    dateText = io[gf.MetadataSettings.FileCreatedDate].ToString();
                                    System.String columnDateFormat = jm.Lookup.DateFormat + bo.avd() + jm.Lookup.TimeFormat;

                                    try
                                    {
                                        if (columnDateFormat.Trim() == "")
                                        {
                                            createdDate = System.DateTime.Parse(dateText, System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            createdDate = System.DateTime.ParseExact(dateText, columnDateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        message = bo.bgu() + gf.MetadataSettings.FileCreatedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                        createdDate = System.DateTime.MinValue;
                                        alternateApplied = false;
                                    }
                                }
                                else
                                {
                                    // A missing column yields bo.bli(), the column name and
                                    // bo.blj().
                                    message = bo.bli() + gf.MetadataSettings.FileCreatedDate + bo.blj();
                                }
                            }
                            else
                            {
                                // Reached only when io is null; the alternate step may still
                                // supply a date.
                                message = bo.bnb();
                            }

                            break;
                    }


                    // The alternate step runs only when there is a failure message and a non-empty
                    // jm.Lookup.ColumnMappingTemplate. Otherwise the failure is reported with
                    // alternateApplied false.
                    if (message != System.String.Empty && gf != null && jm.Lookup.ColumnMappingTemplate != System.String.Empty)
                    {
                        // Any AlternateFileCreatedDate other than bo.bll() (compared
                        // case-insensitively) is parsed with the current culture. A match keeps
                        // createdDate as the switch left it.
                        if (!String.Equals(gf.MetadataSettings.AlternateFileCreatedDate, bo.bll(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                createdDate = System.DateTime.Parse(gf.MetadataSettings.AlternateFileCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                alternateApplied = true;
                                // On success the notice reports DateTime.Now rather than the
                                // alternate text that was actually applied, while createdDate holds the
                                // parsed alternate value.
                                message = bo.blm() + DateTime.Now.ToString() + bo.bnc();
                            }
                            catch (System.Exception ex)
                            {
                                alternateApplied = false;
                                // The alternate failure replaces the original message, and
                                // createdDate stays at MinValue.
                                message = bo.dce() + ex.Message + bo.bgu() + gf.MetadataSettings.AlternateFileCreatedDate + bo.bnd();
                            }
                        }
                        else
                        {
                            // createdDate is not reassigned, so it keeps the MinValue from the
                            // failing branch. The notice names the current time.
                            alternateApplied = true;
                            message = bo.blm() + DateTime.Now.ToString() + bo.bnc();
                        }
                    }
                    if (message != System.String.Empty)
                    {
                        // An applied alternate overwrites RHTEP and clears gy. Otherwise the
                        // message is appended after bo.bne(), where the folder method uses
                        // bo.bnt().
                        if (alternateApplied)
                        {
                            gy = false;
                            RHTEP = message;
                        }
                        else
                        {
                            gy = true;
                            RHTEP += bo.bne() + message;
                        }
                    }
                }
            }
            else
            {
                // Reached only when the check failed and kh did not allow the block to run. gy is
                // set, and the check text is appended after bo.bne().
                gy = true;
                RHTEP += bo.bne() + dateCheckMessage;
            }

            // The modified block has no kh override: whenever this check returns text, the
            // modified date is skipped and only reported.
            dateCheckMessage = CheckServiceStatusForSystemDate(true, false);
            if (dateCheckMessage == "")
            {
                // When ImportFileModifiedDate is false, ha, hb, gz and ir keep their earlier
                // values.
                if (gf.MetadataSettings.ImportFileModifiedDate)
                {
                    System.String dateText = "";
                    System.String message = "";
                    // Reset here, so a true left by the created block cannot decide whether a
                    // modified-date message replaces ir or is appended to it.
                    alternateApplied = false;
                    switch (gf.MetadataSettings.FileModifiedDateOptions)
                    {
                        case Pelvera.XPlica.SystemDateUpdateOptions.TimeCreated:
                            // TimeCreated stores MinValue in ha and leaves hb untouched.
                            ha = System.DateTime.MinValue;
                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.ColumnValue:
                            Pelvera.SharePoint.Remoting.SPField modifiedField = null;

                            // The field is looked up under bo.aut(). A found field with a non-null
                            // property value writes only hb, and ha is not changed on that path.
                            if (jt.SystemFields.TryGetValue(bo.aut(), out modifiedField))
                            {
                                if (modifiedField != null && (itemPropertyValues[TextUtilities.FieldNameEncoder.EncodeFieldName(modifiedField.InternalName)] != null))
                                {

                                    try
                                    {
                                        // An unreadable property value makes hb MinValue with no
                                        // message recorded.
                                        System.DateTime.TryParse(itemPropertyValues[TextUtilities.FieldNameEncoder.EncodeFieldName(modifiedField.InternalName)].ToString(), out hb);
                                    }
                                    catch (System.Exception ex)
                                    {
                                        message = bo.bgu() + gf.MetadataSettings.FileModifiedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                        ha = System.DateTime.MinValue;
                                        alternateApplied = false;

                                    }
                                }
                            }
                            else
                            {
                                // Without a matching field, hb copies ha as it stands on entry;
                                // nothing is read from the server and no UTC relabel is applied.
                                hb = ha;
                            }
                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.UserProvided:
                            // Reset first, so a failed parse cannot leave a stale modified date in
                            // ha.
                            ha = System.DateTime.MinValue;
                            dateText = gf.MetadataSettings.FileModifiedDate;
                            System.String userDateFormat = jm.Lookup.DateFormat + bo.avd() + jm.Lookup.TimeFormat;

                            try
                            {
                                if (userDateFormat.Trim() == "")
                                {
                                    // The current culture is used only without a configured
                                    // format; otherwise ParseExact with the invariant culture must
                                    // match the text exactly.
                                    ha = System.DateTime.Parse(dateText, System.Globalization.CultureInfo.CurrentCulture);
                                }
                                else
                                {
                                    ha = System.DateTime.ParseExact(dateText, userDateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                }
                            }
                            catch (System.Exception ex)
                            {
                                message = bo.bgu() + gf.MetadataSettings.FileModifiedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                ha = System.DateTime.MinValue;
                                alternateApplied = false;
                            }

                            break;
                        case Pelvera.XPlica.SystemDateUpdateOptions.ColumnMapping:
                            // Reset before io is checked, so each failing ColumnMapping path
                            // leaves ha at MinValue.
                            ha = System.DateTime.MinValue;

                            if (io != null)
                            {
                                if (ImportedMetadataTable.Columns.Contains(gf.MetadataSettings.FileModifiedDate))
                                {
                                    // The column is confirmed on ImportedMetadataTable and then
                                    // read from io, as in the created block.
                                    dateText = io[gf.MetadataSettings.FileModifiedDate].ToString();
                                    System.String columnDateFormat = jm.Lookup.DateFormat + bo.avd() + jm.Lookup.TimeFormat;

                                    try
                                    {
                                        if (columnDateFormat.Trim() == "")
                                        {
                                            ha = System.DateTime.Parse(dateText, System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            ha = System.DateTime.ParseExact(dateText, columnDateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        message = bo.bgu() + gf.MetadataSettings.FileModifiedDate + bo.bna() + ex.Message + bo.avd() + TextUtilities.FilterQuoter.Quotes(dateText);
                                        ha = System.DateTime.MinValue;
                                        alternateApplied = false;
                                    }
                                }
                                else
                                {
                                    // A missing column yields bo.bli(), the column name and
                                    // bo.blj(), the same suffix as the created date.
                                    message = bo.bli() + gf.MetadataSettings.FileModifiedDate + bo.blj();
                                }
                            }
                            else
                            {

                                // Reached only when io is null.
                                message = bo.bnb();
                            }
                            break;
                    }

                    // Same gate as the created block: a non-empty message and a non-empty
                    // jm.Lookup.ColumnMappingTemplate.
                    if (!String.IsNullOrEmpty(message) && (gf != null) && jm.Lookup.ColumnMappingTemplate != String.Empty)
                    {
                        if (!String.Equals(gf.MetadataSettings.AlternateFileModifiedDate, bo.bll(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                // On success ha holds the alternate date, and the notice built
                                // from bo.blm(), the alternate text and bo.bnf() replaces the
                                // failure message.
                                ha = System.DateTime.Parse(gf.MetadataSettings.AlternateFileModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                                alternateApplied = true;
                                message = bo.blm() + gf.MetadataSettings.AlternateFileModifiedDate + bo.bnf();
                            }
                            catch (System.Exception ex)
                            {
                                alternateApplied = false;
                                // The alternate failure replaces the original message, and ha
                                // stays at MinValue.
                                message = bo.dce() + ex.Message + bo.bgu() + gf.MetadataSettings.AlternateFileModifiedDate + bo.bnd();
                            }
                        }
                        else
                        {
                            alternateApplied = true;
                            // ha keeps the MinValue from the failing branch; this notice names the
                            // current time and ends with bo.bng().
                            message = bo.blm() + DateTime.Now.ToString() + bo.bng();
                        }
                    }
                    if (message != System.String.Empty)
                    {
                        // Same replace-or-append rule as the folder modified date: an applied
                        // alternate overwrites ir and clears gz; otherwise gz is set and the text
                        // is appended after bo.bnh().
                        if (alternateApplied)
                        {
                            gz = false;
                            ir = message;
                        }
                        else
                        {
                            gz = true;
                            ir += bo.bnh() + message;
                        }
                    }
                }
            }
            else
            {
                // A failed modified-date check sets gz and appends its text after bo.bnh(); ha and
                // hb are left unchanged.
                gz = true;
                ir += bo.bnh() + dateCheckMessage;
            }
        }
        #endregion End of Export of list item methods
    }
}
