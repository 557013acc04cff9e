/*
 * Resolves the created-by and modified-by users of one migrated item to user IDs on the
 * destination web, with one overload for RemoteSiteModel.DocumentRecord and one for
 * RemoteSiteModel.ExportItem. Each overload first runs the jv(true) pre-check, and only an empty
 * result lets resolution go ahead; any other result is logged and may raise dz. For each enabled
 * user kind, the option in _taskSettings.Metadata chooses a source name and FindUserId looks it up
 * on the destination web. If that fails, fallbacks are tried in a fixed order: the alternate user
 * from dv, then the user mapping template, then the domain mapping template. The outcome stays in
 * fields shared across calls (eKgRG, er, et, es, eg, dx, MetadataValidationMessage, ubryP), and
 * the ExportItem overload also logs each error and stages the found ID on the item.
 */
namespace ListUpdaterEngine {
    using System;
    using System.Collections.Generic;
    using Pelvera.DocKIT;
    using Pelvera.DocKIT.Controls;
    
    /// <summary>
    /// Decides the created-by and modified-by users for the current migrated file. Settings come
    /// from _taskSettings.Metadata, fallback settings come from dv, and the mapping templates come from
    /// _taskSettings.Lookup. The resolved names and lookup results are kept in eKgRG/er (created by) and et/es
    /// (modified by).
    /// </summary>
    public class TaskRunnerCore : d, __nd696e69bc17857f94b8e2375.C0mct {
        
        /// <summary>
        /// DocumentRecord overload: results are left only in fields, with eKgRG and er for created
        /// by, et and es for modified by, and eg marking that an alternate user from dv was
        /// accepted. Nothing is staged on e. Its only use here is to read the last-modified user in
        /// the MigrationUser case.
        /// </summary>
        private void UpdateSystemUsers(RemoteSiteModel.DocumentRecord e) {
            string preCheckMessage = "";
            // jv(true) is treated as passing only when it returns exactly the empty string; any
            // other text counts as the failure message and is handled by the else branch at the
            // end of the method.
            preCheckMessage = jv(true);
            // eg is cleared before the created-by block so a true value left by an earlier call
            // cannot skip the mapping fallbacks; the modified-by block clears it again for the
            // same reason.
            this.eg = false;
            string createdByUser = "";
            if ((preCheckMessage == "")) {
                // Created-by resolution runs only when importing that user is enabled. When it is
                // off, eKgRG and er keep whatever they held from before.
                if (this._taskSettings.Metadata.ImportFileCreatedBy) {
                    string createdByError = "";
                    Pelvera.DocKIT.Controls.SystemUserUpdateOptions createdByOption = this._taskSettings.Metadata.FileCreatedByOptions;
                    switch (createdByOption) {
                        // None clears the name without any lookup or error, so er is not touched
                        // and, with no error, the fallback chain does not run.
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None:
                            this.eKgRG = "";
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.Specific:
                            this.eKgRG = this._taskSettings.Metadata.FileCreatedBy;
                            // Specific uses the same configured name for every item. A FindUserId
                            // result equal to u.ahc() is the not-found case that produces an error
                            // quoting the name.
                            this.er = this._destinationList.GetWeb().FindUserId(this.eKgRG, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                            if ((this.er == u.ahc())) {
                                createdByError = (u.ajv() 
                                            + TextUtilities.FilterQuoter.Quotes(this.eKgRG));
                            }
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.FromMetadataColumn:
                            // FromMetadataColumn reads the name from the current metadata row fe.
                            // When fe is null the case does nothing at all: no lookup, no error,
                            // and eKgRG keeps its previous value.
                            if ((this.fe != null)) {
                                // The configured column name is checked against
                                // ImportedMetadataTable before fe is indexed with it, so a missing
                                // column produces a message instead of a lookup by that name.
                                if (this.ImportedMetadataTable.Columns.Contains(this._taskSettings.Metadata.FileCreatedBy)) {
                                    this.eKgRG = this.fe[this._taskSettings.Metadata.FileCreatedBy].ToString();
                                }
                                else {
                                    createdByError = (u.aaq() 
                                                + (this._taskSettings.Metadata.FileCreatedBy + u.aar()));
                                }
                                // After a missing column, this lookup still runs with whatever
                                // eKgRG already held. If it fails, its not-found message replaces
                                // the missing-column message.
                                this.er = this._destinationList.GetWeb().FindUserId(this.eKgRG, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                                if ((this.er == u.ahc())) {
                                    createdByError = (u.ajy() 
                                                + TextUtilities.FilterQuoter.Quotes(this.eKgRG));
                                }
                            }
                            break;
                        // Any other option value, MigrationUser included, is not handled for
                        // created by and yields an error naming the option. That error then enters
                        // the fallback chain like any failed lookup.
                        default:
                            createdByError = (u.ajw() 
                                        + (this._taskSettings.Metadata.FileCreatedByOptions.ToString() + u.ajx()));
                            break;
                    }
                    // createdByUser keeps the name that was tried. Both mapping steps below use it
                    // as their source key, so an empty name can only match an entry with an empty
                    // Source.
                    createdByUser = this.eKgRG;
                    // The fallbacks run only when resolution failed, dv is present and _taskType
                    // equals u.ua(). Otherwise the error stays as it is.
                    if ((!string.IsNullOrEmpty(createdByError) && ((this.dv != null) && (this._taskType == u.ua())))) {
                        // The alternate user is tried only when AlternateFileCreatedBy differs
                        // from u.aiv(), ignoring case. When it equals that value, u.ajl() is
                        // appended to the current error and the mapping steps follow.
                        if ((0 != String.Compare(this.dv.MetadataSettings.AlternateFileCreatedBy, u.aiv(), StringComparison.InvariantCultureIgnoreCase))) {
                            this.er = this._destinationList.GetWeb().FindUserId(this.dv.MetadataSettings.AlternateFileCreatedBy, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                            // If the alternate is not found, its not-found message replaces the
                            // original error, and eg stays false so the mapping steps still run.
                            if ((this.er == u.ahc())) {
                                createdByError = (u.ajy() 
                                            + TextUtilities.FilterQuoter.Quotes(this.dv.MetadataSettings.AlternateFileCreatedBy));
                            }
                            // If the alternate is found, er holds its ID, a note naming it is
                            // appended, and eg is set, which skips both mapping steps. The error
                            // text therefore stays non-empty even on this success path.
                            if ((this.er != u.ahc())) {
                                createdByError = (createdByError 
                                            + (u.ajj() 
                                            + (this.dv.MetadataSettings.AlternateFileCreatedBy + u.ajk())));
                                this.eg = true;
                            }
                        }
                        else {
                            createdByError = (createdByError + u.ajl());
                        }
                        if ((!string.IsNullOrEmpty(createdByError) && (this.eg == false))) {
                            // User mapping step. The template named by Lookup.UserTemplateName is
                            // loaded into dx on every call that reaches here, and its UsersList is
                            // scanned for the first entry whose Source equals createdByUser,
                            // ignoring case.
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.UserTemplateName, true, false);
                            List<Pelvera.DocKIT.Controls.MappingUsers> lstMappingUser = this.dx.PermissionsMapping.UsersList;
                            string destinationUserName = string.Empty;
                            foreach (Pelvera.DocKIT.Controls.MappingUsers user in lstMappingUser) {
                                if ((0 == String.Compare(user.Source, createdByUser, StringComparison.InvariantCultureIgnoreCase))) {
                                    destinationUserName = user.Destination;
                                    break;
                                }
                            }
                            // With no matching entry, nothing is looked up and the error stays as
                            // it is. A found destination clears the error, which stops the domain
                            // step. A destination that is not found replaces the error with a
                            // message quoting it.
                            if ((string.IsNullOrEmpty(destinationUserName) == false)) {
                                this.er = this._destinationList.GetWeb().FindUserId(destinationUserName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                                if ((this.er == u.ahc())) {
                                    createdByError = (u.ajy() 
                                                + TextUtilities.FilterQuoter.Quotes(destinationUserName));
                                }
                                else {
                                    createdByError = "";
                                }
                            }
                        }
                        if ((!string.IsNullOrEmpty(createdByError) && (this.eg == false))) {
                            // Domain mapping step. It runs only if an error survived the user
                            // mapping and no alternate was accepted. It loads the template named
                            // by Lookup.DomainTemplateName into dx and reads its DomainsList.
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.DomainTemplateName, false, true);
                            List<Pelvera.DocKIT.Controls.MappingDomains> lstDomainMapping = this.dx.PermissionsMapping.DomainsList;
                            string DestinationDomain = string.Empty;
                            __nd696e69bc17857f94b8e2375.NTFSAttributeReader objCreatedBy = new __nd696e69bc17857f94b8e2375.NTFSAttributeReader();
                            // GetDomainName and umsqI split the original name into the parts that are
                            // matched and rebuilt below.
                            string actualDomainValue = objCreatedBy.GetDomainName(createdByUser);
                            string actualUsername = objCreatedBy.umsqI(createdByUser);
                            foreach (Pelvera.DocKIT.Controls.MappingDomains domain in lstDomainMapping) {
                                // A Source may list several domains separated by commas. Each part
                                // is trimmed and compared, ignoring case, with the trimmed domain
                                // of the user. Example: Source "A, B" splits into "A" and " B", so
                                // a user whose domain part is "b" matches the second part.
                                string[] strArray = domain.Source.Split(',');
                                foreach (string value in strArray) {
                                    if ((0 == String.Compare(value.Trim(), actualDomainValue.Trim(), StringComparison.InvariantCultureIgnoreCase))) {
                                        // Destinations containing u.xg() get the user part first,
                                        // as actualUsername + u.axt() + Destination. All others
                                        // get the destination first. Example: user part "jo" and a
                                        // matched Destination "X" without u.xg() give "X" + u.va()
                                        // + "jo".
                                        if (domain.Destination.Contains(u.xg())) {
                                            DestinationDomain = (actualUsername + (u.axt() + domain.Destination));
                                            // break leaves only the inner loop over the split
                                            // parts. The outer loop goes on, so a later entry that
                                            // also matches overwrites DestinationDomain and the
                                            // last match wins.
                                            break;
                                        }
                                        else {
                                            DestinationDomain = (domain.Destination + (u.va() + actualUsername));
                                            break;
                                        }
                                    }
                                }
                            }
                            // When no domain matched, DestinationDomain stays empty and no lookup
                            // runs, so the earlier error and er stand. A failed lookup replaces
                            // the error, while a successful one sets er but leaves createdByError
                            // unchanged.
                            if ((string.IsNullOrEmpty(DestinationDomain) == false)) {
                                this.er = this._destinationList.GetWeb().FindUserId(DestinationDomain, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                                if ((this.er == u.ahc())) {
                                    createdByError = (u.ajy() 
                                                + TextUtilities.FilterQuoter.Quotes(DestinationDomain));
                                }
                            }
                        }
                    }
                }
                // Modified-by resolution follows the same sequence using et, es and the
                // FileModifiedBy settings. It also handles MigrationUser, which the created-by
                // switch treats as unsupported.
                if (this._taskSettings.Metadata.ImportFileModifiedBy) {
                    string modifiedByError = "";
                    // Resetting eg here keeps an alternate accepted for created by from
                    // suppressing the modified-by mapping steps.
                    this.eg = false;
                    string modifiedByUser = "";
                    Pelvera.DocKIT.Controls.SystemUserUpdateOptions modifiedByOption = this._taskSettings.Metadata.FileModifiedByOptions;
                    switch (modifiedByOption) {
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None:
                            this.et = "";
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.Specific:
                            this.et = this._taskSettings.Metadata.FileModifiedBy;
                            this.es = this._destinationList.GetWeb().FindUserId(this.et, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                            if ((this.es == u.ahc())) {
                                modifiedByError = (u.akc() 
                                            + TextUtilities.FilterQuoter.Quotes(this.et));
                            }
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.FromMetadataColumn:
                            if ((this.fe != null)) {
                                if (this.ImportedMetadataTable.Columns.Contains(this._taskSettings.Metadata.FileModifiedBy)) {
                                    this.et = this.fe[this._taskSettings.Metadata.FileModifiedBy].ToString();
                                }
                                else {
                                    modifiedByError = (u.aaq() 
                                                + (this._taskSettings.Metadata.FileModifiedBy + u.aar()));
                                }
                                this.es = this._destinationList.GetWeb().FindUserId(this.et, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                                if ((this.es == u.ahc())) {
                                    modifiedByError = (u.akc() 
                                                + TextUtilities.FilterQuoter.Quotes(this.et));
                                }
                            }
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.MigrationUser:
                            // MigrationUser takes the last-modified user recorded on e and looks
                            // that name up on the destination web.
                            this.et = e.GetLastModifiedBy();
                            this.es = this._destinationList.GetWeb().FindUserId(this.et, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                            if ((this.es == u.ahc())) {
                                modifiedByError = (u.akc() 
                                            + TextUtilities.FilterQuoter.Quotes(this.et));
                            }
                            break;
                        // Any option not listed above gives an error naming the option, built with
                        // u.akd() rather than the created-by suffix.
                        default:
                            modifiedByError = (u.ajw() 
                                        + (this._taskSettings.Metadata.FileModifiedByOptions.ToString() + u.akd()));
                            break;
                    }
                    modifiedByUser = this.et;
                    if ((!string.IsNullOrEmpty(modifiedByError) && ((this.dv != null) && (this._taskType == u.ua())))) {
                        // Same gate as for created by, but it uses AlternateFileModifiedBy. A
                        // found alternate appends a note and sets eg; one not found replaces the
                        // error.
                        if ((0 != String.Compare(this.dv.MetadataSettings.AlternateFileModifiedBy, u.aiv(), StringComparison.InvariantCultureIgnoreCase))) {
                            this.es = this._destinationList.GetWeb().FindUserId(this.dv.MetadataSettings.AlternateFileModifiedBy, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                            if ((this.es == u.ahc())) {
                                modifiedByError = (u.ake() 
                                            + TextUtilities.FilterQuoter.Quotes(this.dv.MetadataSettings.AlternateFileModifiedBy));
                            }
                            if ((this.es != u.ahc())) {
                                modifiedByError = (modifiedByError 
                                            + (u.ajj() 
                                            + (this.dv.MetadataSettings.AlternateFileModifiedBy + u.ajk())));
                                this.eg = true;
                            }
                        }
                        else {
                            modifiedByError = (modifiedByError + u.ajl());
                        }
                        if ((!string.IsNullOrEmpty(modifiedByError) && (this.eg == false))) {
                            // The mapping template is reloaded here even if the created-by block
                            // loaded it into dx during the same call.
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.UserTemplateName, true, false);
                            List<Pelvera.DocKIT.Controls.MappingUsers> lstMappingUser = this.dx.PermissionsMapping.UsersList;
                            string destinationUserName = string.Empty;
                            foreach (Pelvera.DocKIT.Controls.MappingUsers user in lstMappingUser) {
                                if ((0 == String.Compare(user.Source, modifiedByUser, StringComparison.InvariantCultureIgnoreCase))) {
                                    destinationUserName = user.Destination;
                                    break;
                                }
                            }
                            if ((string.IsNullOrEmpty(destinationUserName) == false)) {
                                this.es = this._destinationList.GetWeb().FindUserId(destinationUserName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                                // Only a found destination clears the error. Unlike the created-by
                                // step, the not-found check that follows runs whether or not an
                                // entry matched.
                                if ((this.es != u.ahc())) {
                                    modifiedByError = "";
                                }
                            }
                            // With no matching entry, es still holds the result of the previous
                            // lookup. If that equals u.ahc(), the error is rebuilt with the empty
                            // destination name quoted.
                            if ((this.es == u.ahc())) {
                                modifiedByError = (u.ake() 
                                            + TextUtilities.FilterQuoter.Quotes(destinationUserName));
                            }
                        }
                        if ((!string.IsNullOrEmpty(modifiedByError) && (this.eg == false))) {
                            // Domain step for modified by, using the same split, compare and
                            // rebuild rules as for created by, with modifiedByUser as the source.
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.DomainTemplateName, false, true);
                            List<Pelvera.DocKIT.Controls.MappingDomains> lstDomainMapping = this.dx.PermissionsMapping.DomainsList;
                            string DestinationDomain = string.Empty;
                            __nd696e69bc17857f94b8e2375.NTFSAttributeReader objCreatedBy = new __nd696e69bc17857f94b8e2375.NTFSAttributeReader();
                            string actualDomainValue = objCreatedBy.GetDomainName(modifiedByUser);
                            string actualUsername = objCreatedBy.umsqI(modifiedByUser);
                            foreach (Pelvera.DocKIT.Controls.MappingDomains domain in lstDomainMapping) {
                                string[] strArray = domain.Source.Split(',');
                                foreach (string value in strArray) {
                                    if ((0 == String.Compare(value.Trim(), actualDomainValue.Trim(), StringComparison.InvariantCultureIgnoreCase))) {
                                        if (domain.Destination.Contains(u.xg())) {
                                            DestinationDomain = (actualUsername + (u.axt() + domain.Destination));
                                            break;
                                        }
                                        else {
                                            DestinationDomain = (domain.Destination + (u.va() + actualUsername));
                                            break;
                                        }
                                    }
                                }
                            }
                            // When no domain matched, es keeps its earlier value, and the check
                            // that follows tests that value.
                            if ((string.IsNullOrEmpty(DestinationDomain) == false)) {
                                this.es = this._destinationList.GetWeb().FindUserId(DestinationDomain, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                            }
                            // A not-found result here rebuilds the error quoting DestinationDomain
                            // and returns at once, leaving es at the not-found value.
                            if ((this.es == u.ahc())) {
                                modifiedByError = (u.ake() 
                                            + TextUtilities.FilterQuoter.Quotes(DestinationDomain));
                                return;
                            }
                        }
                    }
                }
            }
            else {
                // A failed pre-check is appended to the running log in MetadataValidationMessage through kp. ubryP is
                // set once that log is non-empty, and stays set.
                this.MetadataValidationMessage = this.kp(this.MetadataValidationMessage, preCheckMessage);
                this.ubryP = (this.ubryP || (this.MetadataValidationMessage != string.Empty));
                // Under the TakeAction fail-safe, a failed pre-check also sets dz. Under any other
                // option, only the message is recorded.
                if ((this._taskSettings.Metadata.SystemUserFailSafeOptions == SystemUserFailSafeOptions.TakeAction)) {
                    this.dz = true;
                }
            }
        }
        
        /// <summary>
        /// ExportItem overload. It uses the same order of steps, but success means the returned ID,
        /// converted with Convert.ToInt32, is above zero. Each block's error is appended to
        /// MetadataValidationMessage, and a found ID is staged on e. Unlike the other overload, eg
        /// is reset inside each block rather than before the pre-check.
        /// </summary>
        private void UpdateSystemUsers(RemoteSiteModel.ExportItem e) {
            string preCheckMessage = "";
            preCheckMessage = jv(true);
            if ((preCheckMessage == "")) {
                if (this._taskSettings.Metadata.ImportFileCreatedBy) {
                    string createdByError = "";
                    // createdByUserId starts at 0. None, a null fe, or a failed lookup with no
                    // successful fallback leaves it at 0 or below, and then nothing is staged.
                    int createdByUserId = 0;
                    // alternateError records only the alternate lookup's failure, so the branch
                    // that follows can tell an accepted alternate from a rejected one without
                    // looking at the running error.
                    string alternateError = string.Empty;
                    this.eg = false;
                    string createdByUser = "";
                    Pelvera.DocKIT.Controls.SystemUserUpdateOptions createdByOption = this._taskSettings.Metadata.FileCreatedByOptions;
                    switch (createdByOption) {
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None:
                            this.eKgRG = "";
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.Specific:
                            this.eKgRG = this._taskSettings.Metadata.FileCreatedBy;
                            this.er = this._destinationList.GetWeb().FindUserId(this.eKgRG, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                            // Zero or a negative ID counts as not found. Example: a returned 7
                            // passes, while 0 or -1 produces the error quoting eKgRG.
                            createdByUserId = Convert.ToInt32(this.er);
                            if ((createdByUserId <= 0)) {
                                createdByError = (u.ajv() 
                                            + TextUtilities.FilterQuoter.Quotes(this.eKgRG));
                            }
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.FromMetadataColumn:
                            if ((this.fe != null)) {
                                if (this.ImportedMetadataTable.Columns.Contains(this._taskSettings.Metadata.FileCreatedBy)) {
                                    this.eKgRG = this.fe[this._taskSettings.Metadata.FileCreatedBy].ToString();
                                }
                                else {
                                    createdByError = (u.aaq() 
                                                + (this._taskSettings.Metadata.FileCreatedBy + u.aar()));
                                }
                                this.er = this._destinationList.GetWeb().FindUserId(this.eKgRG, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                                // As in the other overload, this lookup also runs after a
                                // missing-column message, using whatever eKgRG held, and on
                                // failure its message replaces that one.
                                createdByUserId = Convert.ToInt32(this.er);
                                if ((createdByUserId <= 0)) {
                                    createdByError = (u.ajy() 
                                                + TextUtilities.FilterQuoter.Quotes(this.eKgRG));
                                }
                            }
                            break;
                        default:
                            createdByError = (u.ajw() 
                                        + (this._taskSettings.Metadata.FileCreatedByOptions.ToString() + u.ajx()));
                            break;
                    }
                    createdByUser = this.eKgRG;
                    // The fallback chain runs only when resolution failed, dv is present and _taskType
                    // equals u.ua().
                    if ((!string.IsNullOrEmpty(createdByError) && ((this.dv != null) && (this._taskType == u.ua())))) {
                        if ((0 != String.Compare(this.dv.MetadataSettings.AlternateFileCreatedBy, u.aiv(), StringComparison.InvariantCultureIgnoreCase))) {
                            this.er = this._destinationList.GetWeb().FindUserId(this.dv.MetadataSettings.AlternateFileCreatedBy, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                            createdByUserId = Convert.ToInt32(this.er);
                            if ((createdByUserId <= 0)) {
                                // A rejected alternate is noted in alternateError first; the
                                // running error is replaced only in the else branch below.
                                alternateError = (u.akh() 
                                            + TextUtilities.FilterQuoter.Quotes(this.dv.MetadataSettings.AlternateFileCreatedBy));
                            }
                            // An accepted alternate appends a note built with u.aki() and sets eg,
                            // which skips both mapping steps. createdByUserId then holds the
                            // alternate's ID, so it gets staged.
                            if (string.IsNullOrEmpty(alternateError)) {
                                createdByError = (createdByError 
                                            + (u.aki() 
                                            + (this.dv.MetadataSettings.AlternateFileCreatedBy + u.ajk())));
                                this.eg = true;
                            }
                            else {
                                // A rejected alternate replaces the whole error with a message
                                // combining dv's FileCreatedBy and the alternate name.
                                createdByError = (u.ajz() 
                                            + (this.dv.MetadataSettings.FileCreatedBy 
                                            + (u.aka() 
                                            + (this.dv.MetadataSettings.AlternateFileCreatedBy + u.akb()))));
                            }
                        }
                        else {
                            // When the alternate equals u.aiv(), u.akj() is appended and the
                            // mapping steps follow, with createdByUserId still holding the first
                            // lookup's result.
                            createdByError = (createdByError + u.akj());
                        }
                        if ((!string.IsNullOrEmpty(createdByError) && (this.eg == false))) {
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.UserTemplateName, true, false);
                            List<Pelvera.DocKIT.Controls.MappingUsers> lstMappingUser = this.dx.PermissionsMapping.UsersList;
                            string destinationUserName = string.Empty;
                            foreach (Pelvera.DocKIT.Controls.MappingUsers user in lstMappingUser) {
                                if ((0 == String.Compare(user.Source, createdByUser, StringComparison.InvariantCultureIgnoreCase))) {
                                    destinationUserName = user.Destination;
                                    break;
                                }
                            }
                            // createdByUserId keeps the ID from the last lookup. When no entry
                            // matches, the check below sees that earlier value. If the value is
                            // above zero (as after a missing column when the stale name was still
                            // found), the error is neither cleared nor rebuilt.
                            if ((string.IsNullOrEmpty(destinationUserName) == false)) {
                                this.er = this._destinationList.GetWeb().FindUserId(destinationUserName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                                createdByUserId = Convert.ToInt32(this.er);
                                if ((createdByUserId > 0)) {
                                    createdByError = "";
                                }
                            }
                            // An ID at zero or below rebuilds the error as u.ajz() + createdByUser
                            // + u.ajk(), replacing whichever message came before.
                            if ((createdByUserId <= 0)) {
                                createdByError = (u.ajz() 
                                            + (createdByUser + u.ajk()));
                            }
                        }
                        if ((!string.IsNullOrEmpty(createdByError) && (this.eg == false))) {
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.DomainTemplateName, false, true);
                            List<Pelvera.DocKIT.Controls.MappingDomains> lstDomainMapping = this.dx.PermissionsMapping.DomainsList;
                            string DestinationDomain = string.Empty;
                            __nd696e69bc17857f94b8e2375.NTFSAttributeReader objCreatedBy = new __nd696e69bc17857f94b8e2375.NTFSAttributeReader();
                            string actualDomainValue = objCreatedBy.GetDomainName(createdByUser);
                            string actualUsername = objCreatedBy.umsqI(createdByUser);
                            foreach (Pelvera.DocKIT.Controls.MappingDomains domain in lstDomainMapping) {
                                string[] strArray = domain.Source.Split(',');
                                foreach (string value in strArray) {
                                    if ((0 == String.Compare(value.Trim(), actualDomainValue.Trim(), StringComparison.InvariantCultureIgnoreCase))) {
                                        if (domain.Destination.Contains(u.xg())) {
                                            DestinationDomain = (actualUsername + (u.axt() + domain.Destination));
                                            break;
                                        }
                                        else {
                                            DestinationDomain = (domain.Destination + (u.va() + actualUsername));
                                            break;
                                        }
                                    }
                                }
                            }
                            // A successful domain lookup sets createdByUserId but does not clear
                            // createdByError. The message is still logged below while the ID is
                            // staged.
                            if ((string.IsNullOrEmpty(DestinationDomain) == false)) {
                                this.er = this._destinationList.GetWeb().FindUserId(DestinationDomain, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                                createdByUserId = Convert.ToInt32(this.er);
                            }
                            // A failure here, or no domain match with an earlier ID at zero or
                            // below, rebuilds the error naming createdByUser.
                            if ((createdByUserId <= 0)) {
                                createdByError = (u.ajz() 
                                            + (createdByUser + u.ajk()));
                            }
                        }
                    }
                    // Every outcome of the block goes through kp, including the note left by an
                    // accepted alternate. Because that note is non-empty, an accepted alternate
                    // also sets ubryP.
                    this.MetadataValidationMessage = this.kp(this.MetadataValidationMessage, createdByError);
                    this.ubryP = (this.ubryP || (this.MetadataValidationMessage != string.Empty));
                    // Staging happens only when the web of e passes __n3bb7b983834f2523ff7a01f9().
                    // The target field is found by internal name or title using u.έ().
                    if (e.GetWeb().__n3bb7b983834f2523ff7a01f9()) {
                        RemoteSiteModel.RemoteListField SharePointUser = this._destinationList.GetListFields().GetByInternalNameOrTitle(u.έ());
                        // The condition reduces to createdByUserId > 0, because the left part
                        // implies the right. An ID above zero is staged even when createdByError
                        // is non-empty, as after an accepted alternate.
                        if (((string.IsNullOrEmpty(createdByError) && (createdByUserId > 0)) 
                                    || (createdByUserId > 0))) {
                            // The value staged is er as FindUserId returned it, not the converted
                            // createdByUserId.
                            e.StageMetadataValue(SharePointUser, this.er);
                        }
                    }
                }
                // Modified-by block of this overload. It adds the MigrationUser option, reads
                // last-modified from e, and stages to the field named by u.ΰ().
                if (this._taskSettings.Metadata.ImportFileModifiedBy) {
                    string modifiedByError = "";
                    int modifiedByUserId = 0;
                    string alternateModifiedError = string.Empty;
                    // eg is reset so an alternate accepted for created by cannot skip the
                    // modified-by mapping steps.
                    this.eg = false;
                    string modifiedByUser = "";
                    Pelvera.DocKIT.Controls.SystemUserUpdateOptions modifiedByOption = this._taskSettings.Metadata.FileModifiedByOptions;
                    switch (modifiedByOption) {
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None:
                            this.et = "";
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.Specific:
                            this.et = this._taskSettings.Metadata.FileModifiedBy;
                            this.es = this._destinationList.GetWeb().FindUserId(this.et, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                            modifiedByUserId = Convert.ToInt32(this.es);
                            if ((modifiedByUserId <= 0)) {
                                modifiedByError = (u.akc() 
                                            + TextUtilities.FilterQuoter.Quotes(this.et));
                            }
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.FromMetadataColumn:
                            if ((this.fe != null)) {
                                if (this.ImportedMetadataTable.Columns.Contains(this._taskSettings.Metadata.FileModifiedBy)) {
                                    this.et = this.fe[this._taskSettings.Metadata.FileModifiedBy].ToString();
                                }
                                else {
                                    modifiedByError = (u.aaq() 
                                                + (this._taskSettings.Metadata.FileModifiedBy + u.aar()));
                                }
                                this.es = this._destinationList.GetWeb().FindUserId(this.et, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                                modifiedByUserId = Convert.ToInt32(this.es);
                                if ((modifiedByUserId <= 0)) {
                                    modifiedByError = (u.akc() 
                                                + TextUtilities.FilterQuoter.Quotes(this.et));
                                }
                            }
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.MigrationUser:
                            this.et = e.GetLastModifiedBy();
                            this.es = this._destinationList.GetWeb().FindUserId(this.et, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                            // MigrationUser converts the ID the same way: the last-modified name
                            // from e must resolve to an ID above zero, or the error quotes that
                            // name.
                            modifiedByUserId = Convert.ToInt32(this.es);
                            if ((modifiedByUserId <= 0)) {
                                modifiedByError = (u.akc() 
                                            + TextUtilities.FilterQuoter.Quotes(this.et));
                            }
                            break;
                        default:
                            modifiedByError = (u.ajw() 
                                        + (this._taskSettings.Metadata.FileModifiedByOptions.ToString() + u.akd()));
                            break;
                    }
                    modifiedByUser = this.et;
                    if ((!string.IsNullOrEmpty(modifiedByError) && ((this.dv != null) && (this._taskType == u.ua())))) {
                        if ((0 != String.Compare(this.dv.MetadataSettings.AlternateFileModifiedBy, u.aiv(), StringComparison.InvariantCultureIgnoreCase))) {
                            this.es = this._destinationList.GetWeb().FindUserId(this.dv.MetadataSettings.AlternateFileModifiedBy, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                            modifiedByUserId = Convert.ToInt32(this.es);
                            // The modified-by alternate uses u.ake() for its not-found note, kept
                            // apart from modifiedByError until the test that follows.
                            if ((modifiedByUserId <= 0)) {
                                alternateModifiedError = (u.ake() 
                                            + TextUtilities.FilterQuoter.Quotes(this.dv.MetadataSettings.AlternateFileModifiedBy));
                            }
                            if (string.IsNullOrEmpty(alternateModifiedError)) {
                                modifiedByError = (modifiedByError 
                                            + (u.aki() 
                                            + (this.dv.MetadataSettings.AlternateFileModifiedBy + u.ajk())));
                                this.eg = true;
                            }
                            else {
                                // A rejected alternate replaces the error with a message combining
                                // dv's FileModifiedBy and the alternate name.
                                modifiedByError = (u.akf() 
                                            + (this.dv.MetadataSettings.FileModifiedBy 
                                            + (u.aka() 
                                            + (this.dv.MetadataSettings.AlternateFileModifiedBy + u.akg()))));
                            }
                        }
                        else {
                            // When the alternate equals u.aiv(), u.akj() is appended and the
                            // mapping steps run.
                            modifiedByError = (modifiedByError + u.akj());
                        }
                        if ((!string.IsNullOrEmpty(modifiedByError) && (this.eg == false))) {
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.UserTemplateName, true, false);
                            List<Pelvera.DocKIT.Controls.MappingUsers> lstMappingUser = this.dx.PermissionsMapping.UsersList;
                            string destinationUserName = string.Empty;
                            foreach (Pelvera.DocKIT.Controls.MappingUsers user in lstMappingUser) {
                                if ((0 == String.Compare(user.Source, modifiedByUser, StringComparison.InvariantCultureIgnoreCase))) {
                                    destinationUserName = user.Destination;
                                    break;
                                }
                            }
                            if ((string.IsNullOrEmpty(destinationUserName) == false)) {
                                this.es = this._destinationList.GetWeb().FindUserId(destinationUserName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                                modifiedByUserId = Convert.ToInt32(this.es);
                                if ((modifiedByUserId > 0)) {
                                    modifiedByError = "";
                                }
                            }
                            // As for created by, with no matching entry the earlier
                            // modifiedByUserId decides this test. At zero or below, the error is
                            // rebuilt naming modifiedByUser.
                            if ((modifiedByUserId <= 0)) {
                                modifiedByError = (u.akf() 
                                            + (modifiedByUser + u.ajk()));
                            }
                        }
                        if ((!string.IsNullOrEmpty(modifiedByError) && (this.eg == false))) {
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.DomainTemplateName, false, true);
                            List<Pelvera.DocKIT.Controls.MappingDomains> lstDomainMapping = this.dx.PermissionsMapping.DomainsList;
                            string DestinationDomain = string.Empty;
                            __nd696e69bc17857f94b8e2375.NTFSAttributeReader objCreatedBy = new __nd696e69bc17857f94b8e2375.NTFSAttributeReader();
                            string actualDomainValue = objCreatedBy.GetDomainName(modifiedByUser);
                            string actualUsername = objCreatedBy.umsqI(modifiedByUser);
                            foreach (Pelvera.DocKIT.Controls.MappingDomains domain in lstDomainMapping) {
                                string[] strArray = domain.Source.Split(',');
                                foreach (string value in strArray) {
                                    if ((0 == String.Compare(value.Trim(), actualDomainValue.Trim(), StringComparison.InvariantCultureIgnoreCase))) {
                                        if (domain.Destination.Contains(u.xg())) {
                                            DestinationDomain = (actualUsername + (u.axt() + domain.Destination));
                                            break;
                                        }
                                        else {
                                            DestinationDomain = (domain.Destination + (u.va() + actualUsername));
                                            break;
                                        }
                                    }
                                }
                            }
                            // A found domain destination sets modifiedByUserId but leaves the
                            // previous error text in place, so it is both logged and staged.
                            if ((string.IsNullOrEmpty(DestinationDomain) == false)) {
                                this.es = this._destinationList.GetWeb().FindUserId(DestinationDomain, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName);
                                modifiedByUserId = Convert.ToInt32(this.es);
                            }
                            if ((modifiedByUserId <= 0)) {
                                modifiedByError = (u.akf() 
                                            + (modifiedByUser + u.ajk()));
                            }
                        }
                    }
                    // The modified-by result is appended through kp, and ubryP latches once the
                    // log is non-empty.
                    this.MetadataValidationMessage = this.kp(this.MetadataValidationMessage, modifiedByError);
                    this.ubryP = (this.ubryP || (this.MetadataValidationMessage != string.Empty));
                    if (e.GetWeb().__n3bb7b983834f2523ff7a01f9()) {
                        // The modified-by field is found by u.ΰ() and staged with es under the
                        // same web check, again requiring only an ID above zero.
                        RemoteSiteModel.RemoteListField modifiedByField = this._destinationList.GetListFields().GetByInternalNameOrTitle(u.ΰ());
                        if (((string.IsNullOrEmpty(modifiedByError) && (modifiedByUserId > 0)) 
                                    || (modifiedByUserId > 0))) {
                            e.StageMetadataValue(modifiedByField, this.es);
                        }
                    }
                }
            }
            else {
                // A failed pre-check is handled exactly as in the DocumentRecord overload: the
                // message is logged, ubryP is latched, and dz is set under TakeAction.
                this.MetadataValidationMessage = this.kp(this.MetadataValidationMessage, preCheckMessage);
                this.ubryP = (this.ubryP || (this.MetadataValidationMessage != string.Empty));
                if ((this._taskSettings.Metadata.SystemUserFailSafeOptions == SystemUserFailSafeOptions.TakeAction)) {
                    this.dz = true;
                }
            }
        }
    }
}
