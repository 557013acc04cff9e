/*
 * Resolves and stages metadata for one item on a destination list: author and editor user ids,
 * then a content type. The file also renames items, resets and reads per-item fields, and fetches
 * lookup rows. UpdateSystemUsers and UpdateContentType first try the configured source. When that
 * yields a message, cz is set and _taskType equals a.y.um(), they walk a chain of fallbacks before
 * deciding whether the message is a note or a failure. Both read the lookup row held in en, and
 * both reset and then set dj, so dj reflects only the last of them to run. Values reach the item
 * only through StageMetadataValue on the ExportItem.
 */
using System.Data;

namespace ListUpdaterEngine
{
    public class TaskRunnerCore : f, __nd696e69bc17857f94b8e2375.C0mct
    {
        /// <summary>
        /// Author and editor are handled independently, each half only when its Import flag is set.
        /// Nothing is returned: outcomes land in _isCreatedByError and _createdByErrorDescription,
        /// or in di and _modifiedByErrorDescription. The raw lookup results stay in dv and dw.
        /// </summary>
        private void UpdateSystemUsers(RemoteSiteModel.ExportItem itemUpdate)
        {
            if (this._taskSettings.Metadata.ImportFileCreatedBy)
            {
                // createdById stays 0 unless a lookup returns a positive number; 0 or a negative
                // value counts as not found in every check below, and it also blocks the final
                // write.
                int createdById = 0;
                string alternateError = string.Empty;
                // dj is cleared here and set true only by the two alternate-user branches below;
                // its value at the end decides whether a message is stored as it is or labelled as
                // a failure.
                this.dj = false;
                string createdBy = "";
                // Clearing the outcome fields first means a skipped or successful run leaves no
                // message from a previous item.
                this._isCreatedByError = false;
                this._createdByErrorDescription = "";
                // A non-empty result from ix(true, true) skips the whole resolution and goes
                // straight to the else branch at the end of this block.
                string createdByError = this.ix(true, true);
                if (string.IsNullOrEmpty(createdByError))
                {
                    // The cases set eKgRG, the account that the mapping steps later match against;
                    // only SpecificUser and LookupFile look up an id here.
                    switch (this._taskSettings.Metadata.FileCreatedByOptions)
                    {
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None:
                            // None leaves createdById at 0 with no error, so no fallback runs and
                            // nothing is written.
                            this.eKgRG = "";
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.SpecificUser:
                            this.eKgRG = this._taskSettings.Metadata.FileCreatedBy;
                            // The lookup result is kept in dv because dv, not createdById, is the
                            // value staged on the author field; any later lookup in this block
                            // overwrites it.
                            this.dv = this._destinationList.GetWeb().FindUserId(this.eKgRG, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.LoginName, ref this.dy);
                            // A null dv converts to 0 and so counts as not found; a non-numeric
                            // value makes Convert.ToInt32 throw, and this method has no catch.
                            createdById = System.Convert.ToInt32(this.dv);
                            if (createdById <= 0)
                            {
                                createdByError = a.y.ajs() + Pelvera.Windows.Application.Text.StringFormat.Quotes(this.eKgRG);
                            }
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.LookupFile:
                            // With no lookup row, this case sets no error and no id. The author
                            // field is then left unwritten, because the write at the end
                            // requires createdById > 0.
                            if (this.en != null)
                            {
                                // When the column is missing, an error is recorded and the lookup
                                // below is skipped.
                                if (this.ImportedMetadataTable.Columns.Contains(this._taskSettings.Metadata.FileCreatedBy))
                                {
                                    // The cell is read as text; a DBNull cell gives an empty
                                    // string, which is still passed to FindUserId.
                                    this.eKgRG = this.en[this._taskSettings.Metadata.FileCreatedBy].ToString();
                                }
                                else
                                {
                                    createdByError = a.y.yo() + this._taskSettings.Metadata.FileCreatedBy + a.y.yp();
                                }
                                if (string.IsNullOrEmpty(createdByError))
                                {
                                    this.dv = this._destinationList.GetWeb().FindUserId(this.eKgRG, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.LoginName, ref this.dy);
                                    createdById = System.Convert.ToInt32(this.dv);
                                    if (createdById <= 0)
                                    {
                                        createdByError = a.y.ajv() + Pelvera.Windows.Application.Text.StringFormat.Quotes(this.eKgRG);
                                    }
                                }
                            }
                            break;
                        default:
                            // SourceUser and DoNotUpdateUsers are not listed here, although the
                            // editor block handles them, so for the author they also end in this
                            // message naming the option.
                            createdByError = a.y.ajt() + this._taskSettings.Metadata.FileCreatedByOptions.ToString() + a.y.aju();
                            break;
                    }
                    // createdBy keeps the account from the primary step; the user and domain
                    // mappings below match against it, not against the alternate account.
                    createdBy = this.eKgRG;
                    // Fallbacks apply only when cz is present and _taskType matches the expected mode.
                    // In any other mode the first error stands.
                    if (!string.IsNullOrEmpty(createdByError) && this.cz != null && this._taskType == a.y.um())
                    {
                        // The alternate account is looked up unless the setting equals the value
                        // of a.y.aje(), compared ignoring case; in that case the else branch sets
                        // dj and builds a message from co without any lookup.
                        if (!string.Equals(this.cz.MetadataSettings.AlternateFileCreatedBy, a.y.aje(), System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            // This lookup replaces both dv and createdById, so a success here is
                            // what the author write uses.
                            this.dv = this._destinationList.GetWeb().FindUserId(this.cz.MetadataSettings.AlternateFileCreatedBy, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.LoginName, ref this.dy);
                            createdById = System.Convert.ToInt32(this.dv);
                            if (createdById <= 0)
                            {
                                alternateError = a.y.amf() + Pelvera.Windows.Application.Text.StringFormat.Quotes(this.cz.MetadataSettings.AlternateFileCreatedBy);
                            }
                            // Success turns the error into a message naming the alternate account
                            // and sets dj. That skips both mapping steps and keeps the message
                            // from being flagged as a failure.
                            if (string.IsNullOrEmpty(alternateError))
                            {
                                createdByError = a.y.ajn() + this.cz.MetadataSettings.AlternateFileCreatedBy + a.y.ajw();
                                this.dj = true;
                            }
                            else
                            {
                                // On failure the message names both the configured and the
                                // alternate account, and dj stays false, so the mapping steps run
                                // next.
                                createdByError = a.y.ajx() + this.cz.MetadataSettings.FileCreatedBy + a.y.ajy() + this.cz.MetadataSettings.AlternateFileCreatedBy + a.y.ajz();
                            }
                        }
                        else
                        {
                            // No lookup is made here, so createdById keeps its primary value,
                            // which is 0 or less whenever the primary step set an error; the
                            // author field is therefore not written.
                            this.dj = true;
                            createdByError = a.y.ajn() + this.co + a.y.ajw();
                        }
                        if (!string.IsNullOrEmpty(createdByError) && !this.dj)
                        {
                            // The result of __n7c6805c69d6f2747d1d935f8 for UserTemplateName is
                            // kept in da, and its UsersList is scanned for the first entry whose
                            // Source equals createdBy, ignoring case.
                            this.da = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.UserTemplateName, true, false);
                            System.Collections.Generic.List<Pelvera.DocKIT.Controls.MappingUsers> usersList = this.da.PermissionsMapping.UsersList;
                            string mappedUser = string.Empty;
                            foreach (Pelvera.DocKIT.Controls.MappingUsers userMapping in usersList)
                            {
                                if (string.Equals(userMapping.Source, createdBy, System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    mappedUser = userMapping.Destination;
                                    break;
                                }
                            }
                            // An empty mappedUser leaves createdById at the failed alternate
                            // value, so the check below replaces the message with one naming the
                            // original account.
                            if (!string.IsNullOrEmpty(mappedUser))
                            {
                                this.dv = this._destinationList.GetWeb().FindUserId(mappedUser, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.LoginName, ref this.dy);
                                createdById = System.Convert.ToInt32(this.dv);
                            }
                            if (createdById <= 0)
                            {
                                createdByError = a.y.ajx() + createdBy + a.y.aka();
                            }
                            else
                            {
                                // Clearing the message on success keeps the domain step from
                                // running and leaves the failure flag unset.
                                createdByError = string.Empty;
                            }
                        }
                        if (!string.IsNullOrEmpty(createdByError) && !this.dj)
                        {
                            // Domain mapping runs only when user mapping produced no positive id.
                            // Each mapping's Source may list several domains separated by commas;
                            // each entry and the account's domain are trimmed and compared
                            // ignoring case.
                            this.da = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.DomainTemplateName, false, true);
                            System.Collections.Generic.List<Pelvera.DocKIT.Controls.MappingDomains> domainsList = this.da.PermissionsMapping.DomainsList;
                            string mappedAccount = string.Empty;
                            __nd696e69bc17857f94b8e2375.NTFSAttributeReader accountParser = new __nd696e69bc17857f94b8e2375.NTFSAttributeReader();
                            // domainName is compared with each Source entry, and userName is
                            // combined with the matching Destination to form the account that is
                            // looked up.
                            string domainName = accountParser.GetDomainName(createdBy);
                            string userName = accountParser.umsqI(createdBy);
                            foreach (Pelvera.DocKIT.Controls.MappingDomains domainMapping in domainsList)
                            {
                                string[] sourceDomains = domainMapping.Source.Split(new char[] { ',' });
                                foreach (string sourceDomain in sourceDomains)
                                {
                                    if (string.Equals(sourceDomain.Trim(), domainName.Trim(), System.StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // The destination decides the account's form. If it
                                        // contains a.y.Ё(), the user name comes first, joined by
                                        // a.y.yi(); otherwise the destination comes first, joined
                                        // by a.y.yh(). For user u and destination d this gives u +
                                        // yi + d or d + yh + u.
                                        if (domainMapping.Destination.Contains(a.y.Ё()))
                                        {
                                            mappedAccount = userName + a.y.yi() + domainMapping.Destination;
                                            // break leaves only the inner loop, so the outer loop
                                            // keeps scanning, and a later mapping that lists the
                                            // same domain replaces mappedAccount.
                                            break;
                                        }
                                        mappedAccount = domainMapping.Destination + a.y.yh() + userName;
                                        break;
                                    }
                                }
                            }
                            if (!string.IsNullOrEmpty(mappedAccount))
                            {
                                this.dv = this._destinationList.GetWeb().FindUserId(mappedAccount, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.LoginName, ref this.dy);
                                createdById = System.Convert.ToInt32(this.dv);
                            }
                            // Unlike the user step, a positive id here does not clear
                            // createdByError, so the failure is still recorded while the id is
                            // staged below.
                            if (createdById <= 0)
                            {
                                createdByError = a.y.ajx() + createdBy + a.y.aka();
                            }
                        }
                    }
                    // A non-empty message becomes either a plain note, when a fallback was used,
                    // or a labelled failure that also sets _isCreatedByError.
                    if (!string.IsNullOrEmpty(createdByError))
                    {
                        if (this.dj)
                        {
                            this._createdByErrorDescription = createdByError;
                        }
                        else
                        {
                            // The label from a.y.akb() and the message go through jv, and
                            // _isCreatedByError is set only on this path and in the else branch at
                            // the end.
                            this._createdByErrorDescription = this.jv(a.y.akb(), createdByError);
                            this._isCreatedByError = true;
                        }
                    }
                    // The field is written only when the item reports the check from GetWeb as
                    // true. The write happens even when an error is pending, provided the id is
                    // positive.
                    if (itemUpdate.GetWeb().__n3bb7b983834f2523ff7a01f9())
                    {
                        // The field is found by the name from a.y.Ί() among the destination list's
                        // fields.
                        RemoteSiteModel.RemoteListField authorField = this._destinationList.GetListFields().GetByInternalNameOrTitle(a.y.Ί());
                        // The first clause adds nothing to the second. The write depends only on
                        // createdById > 0, as in the editor block below.
                        if ((string.IsNullOrEmpty(createdByError) && createdById > 0) || createdById > 0)
                        {
                            // dv is staged rather than createdById, so the value written is the
                            // raw result of the last lookup that ran.
                            itemUpdate.StageMetadataValue(authorField, this.dv);
                        }
                    }
                }
                else
                {
                    // When ix reported a problem, the author gets no lookup and no staging; only
                    // the failure state is set.
                    this._isCreatedByError = true;
                    this._createdByErrorDescription = this.jv(a.y.akb(), createdByError);
                }
            }
            // This mirrors the creator block, using dx/dw/dz for the values, di for the failure
            // flag and _modifiedByErrorDescription for the message.
            if (this._taskSettings.Metadata.ImportFileModifiedBy)
            {
                int modifiedById = 0;
                string alternateError = string.Empty;
                this.dj = false;
                string modifiedBy = "";
                // di is cleared here and set true only on the two failure paths of this block.
                this.di = false;
                this._modifiedByErrorDescription = "";
                // The second argument differs from the author call, ix(true, true).
                string modifiedByError = this.ix(true, false);
                if (string.IsNullOrEmpty(modifiedByError))
                {
                    switch (this._taskSettings.Metadata.FileModifiedByOptions)
                    {
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None:
                            this.dx = "";
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.SpecificUser:
                            this.dx = this._taskSettings.Metadata.FileModifiedBy;
                            this.dw = this._destinationList.GetWeb().FindUserId(this.dx, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.LoginName, ref this.dz);
                            modifiedById = System.Convert.ToInt32(this.dw);
                            if (modifiedById <= 0)
                            {
                                modifiedByError = a.y.akc() + Pelvera.Windows.Application.Text.StringFormat.Quotes(this.dx);
                            }
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.LookupFile:
                            if (this.en != null)
                            {
                                if (this.ImportedMetadataTable.Columns.Contains(this._taskSettings.Metadata.FileModifiedBy))
                                {
                                    this.dx = this.en[this._taskSettings.Metadata.FileModifiedBy].ToString();
                                }
                                else
                                {
                                    modifiedByError = a.y.yo() + this._taskSettings.Metadata.FileModifiedBy + a.y.yp();
                                }
                                if (string.IsNullOrEmpty(modifiedByError))
                                {
                                    this.dw = this._destinationList.GetWeb().FindUserId(this.dx, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.LoginName, ref this.dz);
                                    modifiedById = System.Convert.ToInt32(this.dw);
                                    if (modifiedById <= 0)
                                    {
                                        modifiedByError = a.y.akc() + Pelvera.Windows.Application.Text.StringFormat.Quotes(this.dx);
                                    }
                                }
                            }
                            break;
                        // These two options take the id straight from the item through
                        // __n857ece109a0b8f81cde4a137 instead of a login lookup. dx is not
                        // assigned in this case, so modifiedBy keeps whatever dx held before.
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.SourceUser:
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.DoNotUpdateUsers:
                            this.dw = itemUpdate.__n857ece109a0b8f81cde4a137().ToString();
                            modifiedById = System.Convert.ToInt32(this.dw);
                            if (modifiedById <= 0)
                            {
                                modifiedByError = a.y.akc() + Pelvera.Windows.Application.Text.StringFormat.Quotes(this.dx);
                            }
                            break;
                        default:
                            // Any option not listed above yields a message naming that option.
                            modifiedByError = a.y.ajt() + this._taskSettings.Metadata.FileModifiedByOptions.ToString() + a.y.akd();
                            break;
                    }
                    modifiedBy = this.dx;
                    // The fallback chain matches the author's, using AlternateFileModifiedBy, with
                    // dw and dz in each lookup.
                    if (!string.IsNullOrEmpty(modifiedByError) && this.cz != null && this._taskType == a.y.um())
                    {
                        if (!string.Equals(this.cz.MetadataSettings.AlternateFileModifiedBy, a.y.aje(), System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            this.dw = this._destinationList.GetWeb().FindUserId(this.cz.MetadataSettings.AlternateFileModifiedBy, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.LoginName, ref this.dz);
                            modifiedById = System.Convert.ToInt32(this.dw);
                            if (modifiedById <= 0)
                            {
                                alternateError = a.y.ake() + Pelvera.Windows.Application.Text.StringFormat.Quotes(this.cz.MetadataSettings.AlternateFileModifiedBy);
                            }
                            if (string.IsNullOrEmpty(alternateError))
                            {
                                modifiedByError = a.y.ajn() + this.cz.MetadataSettings.AlternateFileModifiedBy + a.y.akf();
                                this.dj = true;
                            }
                            else
                            {
                                modifiedByError = a.y.akg() + this.cz.MetadataSettings.FileModifiedBy + a.y.ajy() + this.cz.MetadataSettings.AlternateFileModifiedBy + a.y.akh();
                            }
                        }
                        else
                        {
                            // As for the author, no lookup is made here, so modifiedById stays at
                            // 0 or less and the editor is not written.
                            this.dj = true;
                            modifiedByError = a.y.ajn() + this.co + a.y.akf();
                        }
                        if (!string.IsNullOrEmpty(modifiedByError) && !this.dj)
                        {
                            this.da = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.UserTemplateName, true, false);
                            System.Collections.Generic.List<Pelvera.DocKIT.Controls.MappingUsers> usersList = this.da.PermissionsMapping.UsersList;
                            string mappedUser = string.Empty;
                            foreach (Pelvera.DocKIT.Controls.MappingUsers userMapping in usersList)
                            {
                                if (string.Equals(userMapping.Source, modifiedBy, System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    mappedUser = userMapping.Destination;
                                    break;
                                }
                            }
                            if (!string.IsNullOrEmpty(mappedUser))
                            {
                                this.dw = this._destinationList.GetWeb().FindUserId(mappedUser, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.LoginName, ref this.dz);
                                modifiedById = System.Convert.ToInt32(this.dw);
                            }
                            if (modifiedById <= 0)
                            {
                                modifiedByError = a.y.akg() + modifiedBy + a.y.aka();
                            }
                            else
                            {
                                // Clearing the error here skips the domain step and leaves di
                                // unset.
                                modifiedByError = string.Empty;
                            }
                        }
                        if (!string.IsNullOrEmpty(modifiedByError) && !this.dj)
                        {
                            this.da = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.DomainTemplateName, false, true);
                            System.Collections.Generic.List<Pelvera.DocKIT.Controls.MappingDomains> domainsList = this.da.PermissionsMapping.DomainsList;
                            string mappedAccount = string.Empty;
                            __nd696e69bc17857f94b8e2375.NTFSAttributeReader accountParser = new __nd696e69bc17857f94b8e2375.NTFSAttributeReader();
                            string domainName = accountParser.GetDomainName(modifiedBy);
                            string userName = accountParser.umsqI(modifiedBy);
                            foreach (Pelvera.DocKIT.Controls.MappingDomains domainMapping in domainsList)
                            {
                                string[] sourceDomains = domainMapping.Source.Split(new char[] { ',' });
                                foreach (string sourceDomain in sourceDomains)
                                {
                                    if (string.Equals(sourceDomain.Trim(), domainName.Trim(), System.StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (domainMapping.Destination.Contains(a.y.Ё()))
                                        {
                                            mappedAccount = userName + a.y.yi() + domainMapping.Destination;
                                            break;
                                        }
                                        mappedAccount = domainMapping.Destination + a.y.yh() + userName;
                                        // As above, a later mapping that lists the same domain
                                        // overwrites mappedAccount.
                                        break;
                                    }
                                }
                            }
                            if (!string.IsNullOrEmpty(mappedAccount))
                            {
                                this.dw = this._destinationList.GetWeb().FindUserId(mappedAccount, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.LoginName, ref this.dz);
                                modifiedById = System.Convert.ToInt32(this.dw);
                            }
                            // A positive id from the domain step leaves modifiedByError in place,
                            // so di is set below while the editor is still staged.
                            if (modifiedById <= 0)
                            {
                                modifiedByError = a.y.akg() + modifiedBy + a.y.aka();
                            }
                        }
                    }
                    if (!string.IsNullOrEmpty(modifiedByError))
                    {
                        if (this.dj)
                        {
                            this._modifiedByErrorDescription = modifiedByError;
                        }
                        else
                        {
                            // The label comes from a.y.aki(), and di is set only when no fallback
                            // set dj.
                            this._modifiedByErrorDescription = this.jv(a.y.aki(), modifiedByError);
                            this.di = true;
                        }
                    }
                    if (itemUpdate.GetWeb().__n3bb7b983834f2523ff7a01f9())
                    {
                        RemoteSiteModel.RemoteListField editorField = this._destinationList.GetListFields().GetByInternalNameOrTitle(a.y.Ώ());
                        // As for the author field, the editor is written only for a strictly
                        // positive id.
                        if ((string.IsNullOrEmpty(modifiedByError) && modifiedById > 0) || modifiedById > 0)
                        {
                            // dw is staged, holding the raw lookup result or the value taken from
                            // the item.
                            itemUpdate.StageMetadataValue(editorField, this.dw);
                        }
                    }
                }
                else
                {
                    // When ix reported a problem, the editor gets no lookup and no staging.
                    this.di = true;
                    this._modifiedByErrorDescription = this.jv(a.y.aki(), modifiedByError);
                }
            }
        }
        /// <summary>
        /// Picks a content type for a folder or a file from the matching option, applies it through
        /// ApplyContentType and sorts the result. el ends up empty, holds a note when dj is set, or
        /// holds a labelled failure with df set; gs keeps the content type that was picked, if any.
        /// </summary>
        private void UpdateContentType(RemoteSiteModel.ExportItem itemUpdate, bool isFolder)
        {
            string contentTypeName = "";
            // dj, df and el are reset so the outcome reflects only this call; dj is also used by
            // UpdateSystemUsers.
            this.dj = false;
            this.df = false;
            this.el = "";
            try
            {
                if (isFolder)
                {
                    switch (this._taskSettings.Metadata.FolderContentTypeOption)
                    {
                        // Default stages nothing: it records the list's first content type in gs
                        // and leaves el empty, so no fallback runs.
                        case Pelvera.DocKIT.Controls.ContentTypeOptions.Default:
                            if (this._destinationList.GetContentTypes() != null && this._destinationList.GetContentTypes().Count > 0)
                            {
                                this.gs = this._destinationList.GetContentTypes().GetByInternalNameOrTitle(0);
                            }
                            break;
                        case Pelvera.DocKIT.Controls.ContentTypeOptions.Specific:
                            // In the folder branch, Specific, Function and LookupFile record the
                            // chosen name with AddContentTypeSource before applying it; the file
                            // branch does so only for the alternate.
                            this.AddContentTypeSource(this._taskSettings.Metadata.FolderContentType, Pelvera.DocKIT.AllList.Updating.ProcessManagement.ContentTypeSource.Specific);
                            this.el = this.ApplyContentType(itemUpdate, this._taskSettings.Metadata.FolderContentType, isFolder);
                            break;
                        case Pelvera.DocKIT.Controls.ContentTypeOptions.Function:
                            // jy receives the configured value and the lookup row en, returns the
                            // name to use, and fills _FunctionerrorMessage through its out
                            // parameter.
                            contentTypeName = this.jy(this._taskSettings.Metadata.FolderContentType, this.en, out this._FunctionerrorMessage);
                            this.AddContentTypeSource(contentTypeName, Pelvera.DocKIT.AllList.Updating.ProcessManagement.ContentTypeSource.Function);
                            this.el = this.ApplyContentType(itemUpdate, contentTypeName, isFolder);
                            // For the Function option, the message is formatted together with the
                            // function's extra output _FunctionerrorMessage. As a result el is non-empty even
                            // when the apply succeeded, so the alternate path below can still run.
                            this.el = string.Format(a.y.ajk(), this.el, this._FunctionerrorMessage);
                            break;
                        case Pelvera.DocKIT.Controls.ContentTypeOptions.LookupFile:
                            if (this.en != null)
                            {
                                if (this.ImportedMetadataTable.Columns.Contains(this._taskSettings.Metadata.FolderContentType))
                                {
                                    // The cell value is kept in ek as well as being applied.
                                    this.ek = this.en[this._taskSettings.Metadata.FolderContentType].ToString();
                                    this.AddContentTypeSource(this.ek, Pelvera.DocKIT.AllList.Updating.ProcessManagement.ContentTypeSource.LookupFile);
                                    this.el = this.ApplyContentType(itemUpdate, this.ek, isFolder);
                                }
                                else
                                {
                                    // A missing column sets an error without calling
                                    // ApplyContentType, which lets the alternate path run.
                                    this.el = a.y.yo() + this._taskSettings.Metadata.FolderContentType + a.y.yp();
                                }
                            }
                            else
                            {
                                // Without a lookup row gs is cleared and el stays empty, so
                                // neither the fallback nor the failure step applies.
                                this.gs = null;
                            }
                            break;
                        default:
                            this.el = a.y.ajl() + this._taskSettings.Metadata.FolderContentTypeOption.ToString() + a.y.ajm();
                            break;
                    }
                    if (!string.IsNullOrEmpty(this.el) && this.cz != null && this._taskType == a.y.um())
                    {
                        // The alternate goes through the same ApplyContentType call; its own
                        // error, if any, replaces el and reaches the failure step below.
                        if (!string.Equals(this.cz.MetadataSettings.AlternateFolderContentType, a.y.aje(), System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            string alternateContentType = this.cz.MetadataSettings.AlternateFolderContentType;
                            this.AddContentTypeSource(alternateContentType, Pelvera.DocKIT.AllList.Updating.ProcessManagement.ContentTypeSource.LookupFile);
                            this.el = this.ApplyContentType(itemUpdate, alternateContentType, isFolder);
                            if (string.IsNullOrEmpty(this.el))
                            {
                                this.dj = true;
                                this.el = a.y.ajn() + this.cz.MetadataSettings.AlternateFolderContentType + a.y.ajo();
                            }
                        }
                        else
                        {
                            this.dj = true;
                            // When the alternate setting equals a.y.aje(), no content type is
                            // applied; dj is set and the message from a.y.ajp() is kept as the
                            // note.
                            this.el = a.y.ajp();
                        }
                    }
                    if (!string.IsNullOrEmpty(this.el) && !this.dj)
                    {
                        // The label from a.y.ajq() is passed with el to jv; df is set true only
                        // here and at the matching step of the file branch.
                        this.el = this.jv(a.y.ajq(), this.el);
                        this.df = true;
                    }
                }
                else
                {
                    // The file branch has no default case, so an unlisted option leaves el empty
                    // and gs unchanged.
                    switch (this._taskSettings.Metadata.FileContentTypeOption)
                    {
                        case Pelvera.DocKIT.Controls.ContentTypeOptions.Default:
                            if (this._destinationList.GetContentTypes() != null && this._destinationList.GetContentTypes().Count > 0)
                            {
                                this.gs = this._destinationList.GetContentTypes().GetByInternalNameOrTitle(0);
                            }
                            break;
                        case Pelvera.DocKIT.Controls.ContentTypeOptions.Specific:
                            this.el = this.ApplyContentType(itemUpdate, this._taskSettings.Metadata.FileContentType, isFolder);
                            break;
                        case Pelvera.DocKIT.Controls.ContentTypeOptions.Function:
                            this.el = this.ApplyContentType(itemUpdate, this.jy(this._taskSettings.Metadata.FileContentType, this.en, out this._FunctionerrorMessage), isFolder);
                            this.el = string.Format(a.y.ajk(), this.el, this._FunctionerrorMessage);
                            break;
                        case Pelvera.DocKIT.Controls.ContentTypeOptions.LookupFile:
                            if (this.en != null)
                            {
                                // Unlike the folder branch, no column check comes first. A missing
                                // column makes the DataRow indexer throw ArgumentException, which
                                // the catch at the end logs, leaving el empty and df false.
                                string lookupContentType = this.en[this._taskSettings.Metadata.FileContentType].ToString();
                                this.el = this.ApplyContentType(itemUpdate, lookupContentType, isFolder);
                            }
                            else
                            {
                                // Without a lookup row the file branch puts the first content type
                                // in gs, or null when the list has none; nothing is staged.
                                if (this._destinationList.GetContentTypes() != null && this._destinationList.GetContentTypes().Count > 0)
                                {
                                    this.gs = this._destinationList.GetContentTypes().GetByInternalNameOrTitle(0);
                                }
                                else
                                {
                                    this.gs = null;
                                }
                            }
                            break;
                    }
                    if (!string.IsNullOrEmpty(this.el) && this.cz != null && this._taskType == a.y.um())
                    {
                        if (!string.Equals(this.cz.MetadataSettings.AlternateFileContentType, a.y.aje(), System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            string alternateContentType = this.cz.MetadataSettings.AlternateFileContentType;
                            this.AddContentTypeSource(alternateContentType, Pelvera.DocKIT.AllList.Updating.ProcessManagement.ContentTypeSource.LookupFile);
                            this.el = this.ApplyContentType(itemUpdate, alternateContentType, isFolder);
                            if (string.IsNullOrEmpty(this.el))
                            {
                                this.dj = true;
                                this.el = a.y.ajn() + this.cz.MetadataSettings.AlternateFileContentType + a.y.ajo();
                            }
                        }
                        else
                        {
                            this.dj = true;
                            // Here the note names the first content type in the list, the one at
                            // index 0.
                            this.el = a.y.ajn() + this._destinationList.GetContentTypes().GetByInternalNameOrTitle(0).__ne4a280d20f0fb19bff4121a7 + a.y.ajo();
                        }
                    }
                    if (!string.IsNullOrEmpty(this.el) && !this.dj)
                    {
                        this.el = this.jv(a.y.ajq(), this.el);
                        this.df = true;
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Any exception is only logged; the fields keep whatever values they had when it
                // was thrown.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.xz(), a.y.ame(), ex.Message);
            }
        }
        /// <summary>
        /// Finds the destination list's content type whose __ne4a280d20f0fb19bff4121a7 equals the
        /// trimmed contentTypeName, ignoring case, and stages its compiled name and id on the item.
        /// Returns an empty string on success or for a null name, and a formatted message
        /// otherwise.
        /// </summary>
        private string ApplyContentType(RemoteSiteModel.ExportItem itemUpdate, string contentTypeName, bool isFolder)
        {
            string error = "";
            string firstValue = "";
            string secondValue = "";
            try
            {
                // gs is cleared first, so after the loop a null gs means no content type matched;
                // callers read gs afterwards.
                gs = null;
                if (contentTypeName != null)
                {
                    if (isFolder)
                    {
                        foreach (RemoteSiteModel.ContentTypeInfo contentType in _destinationList.GetContentTypes())
                        {
                            // Only the first match counts, because every matching branch ends in
                            // break.
                            if (string.Compare(contentType.__ne4a280d20f0fb19bff4121a7, contentTypeName.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                            {
                                this.gs = contentType;
                                // A folder may take only a content type whose Id starts with
                                // a.y.act(); a file may take only one whose Id does not. A match
                                // of the wrong kind still sets gs, so the not-found check below
                                // does not replace the message about the wrong kind.
                                if (this.gs.Id.StartsWith(a.y.act(), System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    _listCache.ayd.GetCompiledValue(contentType.__ne4a280d20f0fb19bff4121a7, ref firstValue, ref secondValue, false);
                                    // Folders write secondValue from each GetCompiledValue split, while
                                    // files write firstValue.
                                    itemUpdate.StageMetadataValue(_listCache.ayd.GetInternalName(), secondValue);
                                    // The same firstValue and secondValue variables are passed by
                                    // ref to both GetCompiledValue calls.
                                    _listCache.BtwH3Z.GetCompiledValue(contentType.Id, ref firstValue, ref secondValue, false);
                                    itemUpdate.StageMetadataValue(_listCache.BtwH3Z.GetInternalName(), secondValue);
                                    break;
                                }
                                else
                                {
                                    error = string.Format(a.y.ama(), contentTypeName);
                                    break;
                                }
                            }
                        }
                    }
                    else
                    {
                        foreach (RemoteSiteModel.ContentTypeInfo contentType in _destinationList.GetContentTypes())
                        {
                            if (string.Compare(contentType.__ne4a280d20f0fb19bff4121a7, contentTypeName.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                            {
                                this.gs = contentType;
                                if (!this.gs.Id.StartsWith(a.y.act(), System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    _listCache.ayd.GetCompiledValue(contentType.__ne4a280d20f0fb19bff4121a7, ref firstValue, ref secondValue, false);
                                    itemUpdate.StageMetadataValue(_listCache.ayd.GetInternalName(), firstValue);
                                    _listCache.BtwH3Z.GetCompiledValue(contentType.Id, ref firstValue, ref secondValue, false);
                                    itemUpdate.StageMetadataValue(_listCache.BtwH3Z.GetInternalName(), firstValue);
                                    break;
                                }
                                else
                                {
                                    error = string.Format(a.y.amb(), contentTypeName);
                                    break;
                                }
                            }
                        }
                    }
                    // An empty contentTypeName is not null, so it is searched too; with no match
                    // it ends here with the message from a.y.amc().
                    if (gs == null)
                    {
                        error = string.Format(a.y.amc(), contentTypeName);
                    }
                }
                return error;
            }
            catch (System.Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.xr(), a.y.amd(), ex.Message);
            }
            // After a logged exception the method returns an empty string, so UpdateContentType
            // sees no error text; values staged before the throw stay staged.
            return "";
        }
        /// <summary>
        /// Renames listItem and returns false only when the rename fails or throws. A null or empty
        /// name makes no change. A name containing a.y.wy() is not applied either; it only adds a
        /// remark through jv. Both cases return true.
        /// </summary>
        private bool ApplyItemName(RemoteSiteModel.LibraryFolder listItem, string name)
        {
            bool succeeded = true;
            string errorDetail = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(name))
                {
                    if (name.Contains(a.y.wy()))
                    {
                        ResultRemarks = jv(a.y.alw() + Pelvera.Windows.Application.Text.StringFormat.Quotes(name) + a.y.alx(), ResultRemarks);
                    }
                    else
                    {
                        // The outcome comes from __n751e1d710104b7dcb595cd24; a false result, like
                        // an exception, leads to the failure handling in finally.
                        succeeded = listItem.__n751e1d710104b7dcb595cd24(name);
                        if (succeeded)
                        {
                            this._actionStatus = a.y.aly() + Pelvera.Windows.Application.Text.StringFormat.Quotes(name);
                        }
                    }
                }
            }
            catch (System.Web.Services.Protocols.SoapException ex)
            {
                // For a SoapException the inner text of Detail is used when Detail is present, and
                // Message otherwise.
                errorDetail = ex.Detail != null ? ex.Detail.InnerText : ex.Message;
                succeeded = false;
            }
            catch (System.Exception ex2)
            {
                errorDetail = ex2.Message;
                succeeded = false;
            }
            finally
            {
                // finally runs after either catch has filled errorDetail, so any false return
                // comes with ResultNumber -705 and a failure status. errorDetail is added to
                // ResultRemarks only when it is non-empty, which is not the case when the rename
                // simply returned false.
                if (!succeeded)
                {
                    ResultNumber = -705;
                    this._actionStatus = a.y.alz() + Pelvera.Windows.Application.Text.StringFormat.Quotes(name);
                    if (errorDetail != string.Empty)
                    {
                        ResultRemarks = jv(ResultRemarks, errorDetail);
                    }
                }
            }
            return succeeded;
        }
        /// <summary>
        /// Returns per-item fields to their starting values. Setting en to null makes the
        /// LookupFile options in UpdateSystemUsers and UpdateContentType skip the lookup until a
        /// row is assigned again. el and df are cleared so no earlier content type outcome carries
        /// over.
        /// </summary>
        private void ResetItemState()
        {
            this.db = false;
            this.dd = false;
            this.dc = false;
            this.de = false;
            ubryP = false;
            this.df = false;
            this.ej = "";
            // The creation and modification times start at the current UTC time, while their Utc
            // counterparts start at DateTime.MinValue.
            _folderTimeCreated = System.DateTime.UtcNow;
            this._folderTimeCreatedUtc = System.DateTime.MinValue;
            this._folderTimeLastModified = System.DateTime.UtcNow;
            this._folderTimeLastModifiedUtc = System.DateTime.MinValue;
            this.ee = a.y.afd();
            this.eg = string.Empty;
            this.ef = a.y.afd();
            modifiedByAccount = string.Empty;
            this.MetadataValidationMessage = "";
            this.el = "";
            this.en = null;
            // go receives a new list instance rather than being cleared, so any holder of the
            // previous list keeps its contents.
            this.go = new System.Collections.Generic.List<RemoteSiteModel.RemoteListField>();
            // eo starts at Pending for each item.
            eo = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPContentApprovalStatusType.Pending;
            ep = "";
            approvalStatusError = "";
        }
        /// <summary>
        /// Sets defaults first and overwrites them from listItem only when ObjectExists returns
        /// true. For a missing item the creation date stays at the current local time, the modified
        /// date at DateTime.MinValue, and the text fields empty.
        /// </summary>
        private void ReadItemProperties(RemoteSiteModel.LibraryFolder listItem)
        {
            this.itemCreatedDate = System.DateTime.Now;
            this.dr = System.DateTime.MinValue;
            itemAuthor = string.Empty;
            this.dt = string.Empty;
            ds = string.Empty;
            Rvpqe = string.Empty;
            this.du = string.Empty;
            try
            {
                if (listItem.ObjectExists())
                {
                    this.itemCreatedDate = listItem.GetTimeCreated();
                    this.dr = listItem.GetTimeModified();
                    this.ds = listItem.RpBinZ();
                    Rvpqe = listItem.__na9ab47c819acd40444456dc7();
                    this.du = listItem.__n4c7869d08b6753c8fb8f4e0c();
                    // The author and last-modified-by values pass through umsqI of
                    // __n50b53c3f47d9ba6326c782b6 before being stored.
                    itemAuthor = __ne731725b715cfff53ae3cbb0.__n50b53c3f47d9ba6326c782b6.umsqI(listItem.nQbPw());
                    this.dt = __ne731725b715cfff53ae3cbb0.__n50b53c3f47d9ba6326c782b6.umsqI(listItem.GetLastModifiedBy());
                }
            }
            catch (System.Exception ex)
            {
                // An exception is logged and ends the reads, so fields read before it keep their
                // new values and the rest keep their defaults.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.aiv(), a.y.alv(), ex.Message);
            }
        }
        /// <summary>
        /// Returns the lookup rows for key, or null when no source applies or an exception was
        /// logged.
        /// </summary>
        private DataRow[] GetLookupRows(string key)
        {
            DataRow[] result = null;
            try
            {
                if (this.ImportedMetadataTable != null)
                {
                    // With the batch file used as the lookup file, the key is ignored and the
                    // first row of Lookup.axl is returned every time. An empty table throws
                    // IndexOutOfRangeException, which is logged, and null is returned.
                    if (this._taskSettings.IsBatchFileUsedAsLookupFile)
                    {
                        result = new DataRow[1] { this._taskSettings.Lookup.axl.Rows[0] };
                    }
                    else
                    {
                        // Otherwise the rows come from DataTable.Select with a filter built from
                        // a.y.alt() and the quoted key; no match gives an empty array, not null.
                        result = this.ImportedMetadataTable.Select(string.Format(a.y.alt(), Pelvera.Windows.Application.Text.StringFormat.Quotes(key)));
                    }
                }
                else if (this._taskType == a.y.ώ() && this._folderMetadataTable != null && this._folderMetadataTable.Rows.Count > 0)
                {
                    // With no imported table and _taskType equal to a.y.ώ(), the first row of
                    // _folderMetadataTable is returned for every key.
                    result = new DataRow[1] { this._folderMetadataTable.Rows[0] };
                }
            }
            catch (System.Exception ex)
            {
                // The key is written to the log together with the message.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.xz(), a.y.alu(), ex.Message, key);
            }
            return result;
        }
    }
}
