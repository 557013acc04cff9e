/*
 * Works out a folder's created-by, modified-by and content-type metadata for one item update, and
 * validates mapped column values before they are written. ProcessFolderCreatedByInfo resolves a
 * user id for created-by and then for modified-by from the configured option. When that fails for
 * the matching source type, it falls back to the mapping template's alternate, then the user
 * template, then the domain template; ProcessFolderContentTypeInfo uses the same alternate pattern
 * for the content type. These methods return nothing and leave their results in shared fields such
 * as _folderCreatedByError, _folderContentTypeFailed and _changeFolderCreatedbyAdmin, which each
 * section resets, so a section's flag must be read before the next section runs. PreProcessData
 * walks the metadata columns, skips the reference column that IsCreateReferenceItem reports,
 * validates each value, retries defaults and mapped user names, and collects the error text.
 */
using System;
using System.IO;
using System.Text;
using System.Linq;
using System.Data;
using System.Web;
using System.Net.Mail;
using System.Data.SqlClient;
using System.Web.Services;
using System.Windows.Forms;
using System.Media;
using System.Globalization;
using Pelvera.Windows.Application;
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;
using Pelvera.DocKIT.AllList.Updating.ProcessManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Services;
using Pelvera.Windows.Application.Logging;
using Pelvera.DocKIT.AllList.Updating.SocialManagement;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.SharePoint.FileFolderMapping;
using Pelvera.Windows.Application.Threading;
using Pelvera.DocKIT.Controls;
using Pelvera.DocKIT.AllList.Updating.FilterManagement;
using Pelvera.Windows.Application.Text;
using Pelvera.DocKIT.AllList.Management;
using Pelvera.DocKIT.AllList.Lookup;
using Pelvera.DocKIT.SharePoint.Metadata;
using Pelvera.DocKIT;
using System.Security.Cryptography;
using Pelvera.SharePoint.Remoting.AppManagement;
using Pelvera.Windows.Application.Security;

namespace Pelvera.DocKIT.AllList.Updating
{
    public partial class IncrementalUpdate : UserControl
    {
        /// <summary>
        /// Metadata Column Mapping for Folder CreatedBy Information
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>

        private void ProcessFolderCreatedByInfo(ItemUpdateEventArgs e)
        {

            // Resolves the folder's created-by and modified-by users in two independent passes.
            // Each pass first checks the mapping with ValidateFolderUserMapping, then picks a name
            // from the configured option and looks up its id. When that fails and a mapping
            // template applies, it tries the template's alternate user, the user template and the
            // domain template in turn. Outcomes are left in the _folder...Failed and
            // _folder...Error fields rather than returned. A substitution by the alternate or the
            // current login is stored as error text without setting the Failed flag.
            string _status = "";
            // i holds the last id returned by GetUserId, converted to an int. A value above zero
            // is the only sign that a user was found, and it decides whether the field is written
            // further down. It starts at 0, so any option that never calls GetUserId leaves the
            // field untouched.
            int i = 0;
            // Set only when the template's alternate user cannot be resolved; staying empty is
            // what marks the alternate lookup as successful.
            string domainExceptionErrorText = string.Empty;
            // Holds the name chosen by the configured option, so the user and domain template
            // steps map the originally requested name, not the alternate.
            string _returnedDestinationOption = "";


            // With the import setting off, the whole created-by pass is skipped and the created-by
            // fields keep whatever an earlier call left in them.
            if (_updateSettings.Metadata.ImportFolderCreatedBy)
            {
                // Reset the outcome fields first. _changeFolderCreatedbyAdmin is also reset by the
                // modified-by and content-type passes, so it only describes whichever pass set it
                // last.
                _changeFolderCreatedbyAdmin = false;
                _folderCreatedByFailed = false;
                _folderCreatedByError = "";
                // Called with (false, true) here and with (false, false) in the modified-by pass.
                // Any non-empty text it returns sends the pass straight to the failure branch at
                // the end, with no user lookup.
                _status = ValidateFolderUserMapping(false, true);
                if (string.IsNullOrEmpty(_status))
                {
                    // Each case sets _folderCreatedBy and, apart from NoChange, asks the site
                    // service for an id. GetUserId returns the id as a string and fills
                    // _folderCreatedByLoginName through ref. Convert.ToInt32 turns the id into i,
                    // and zero or less counts as not found.
                    switch (_updateSettings.Metadata.FolderCreatedByOptions)
                    {
                        case MetadataSystemUserUpdateOptions.NoChange:
                            // NoChange clears the name and makes no lookup, so i stays 0. No
                            // status is raised, and the field write below is skipped.
                            _folderCreatedBy = "";
                            break;
                        case MetadataSystemUserUpdateOptions.StaticValue:
                            _folderCreatedBy = _updateSettings.Metadata.FolderCreatedBy;
                            // The configured name is looked up directly. For example, an id string
                            // of "12" gives i = 12 and no status, while "0" gives i = 0 and a
                            // not-found message quoting the name.
                            _folderCreatedByUserId = _siteConnection.GetService().GetUserId(_folderCreatedBy, UserIDQueryType.AuthenticationName, ref _folderCreatedByLoginName);
                            i = Convert.ToInt32(_folderCreatedByUserId);
                            if (i <= 0)
                            {
                                _status = _n168158aaed90791b9ba99986.__nb954fae7512b1774056f941f() + StringFormat.Quotes(_folderCreatedBy);
                            }
                            break;
                        case MetadataSystemUserUpdateOptions.LookUpValue:
                            // With no lookup row, this case does nothing: no name, no lookup and
                            // no status, so the pass ends quietly with i = 0.
                            if (_lookupRow != null)
                            {
                                // The setting names a lookup column here. When the column is
                                // missing, the status records that, but the id lookup below still
                                // runs with the current _folderCreatedBy, and a failed lookup
                                // replaces the column message with the not-found message.
                                if (_lookupTable.Columns.Contains(_updateSettings.Metadata.FolderCreatedBy))
                                {
                                    _folderCreatedBy = _lookupRow[_updateSettings.Metadata.FolderCreatedBy].ToString();
                                }
                                else
                                {
                                    _status = _n168158aaed90791b9ba99986.__n07c16029664f15fdbf1a074b() + _updateSettings.Metadata.FolderCreatedBy + _n168158aaed90791b9ba99986.__n2dfb702e6df729d803e0d295();
                                }
                                _folderCreatedByUserId = _siteConnection.GetService().GetUserId(_folderCreatedBy.ToString(), UserIDQueryType.AuthenticationName, ref _folderCreatedByLoginName);
                                i = Convert.ToInt32(_folderCreatedByUserId);
                                if(i <=0){
                                     _status =  _n168158aaed90791b9ba99986.__nb954fae7512b1774056f941f() + StringFormat.Quotes(_folderCreatedBy);
                                }
                            }
                            break;
                        // Any other option reaches this branch, including the current-user options
                        // that only the modified-by pass handles, and is reported as unsupported.
                        default:
                            _status = _n168158aaed90791b9ba99986.__ne6a7577f35aedfc961f0e080() + _updateSettings.Metadata.FolderCreatedByOptions.ToString() + _n168158aaed90791b9ba99986.__n3403cc2d7ab1f3c2e0e8010e();
                            break;
                    }
                    // Records the requested name. The steps below change only the id and login
                    // name fields, never _folderCreatedBy.
                    _returnedDestinationOption = _folderCreatedBy;

                    // The fallback chain runs only when resolving left a status, a mapping
                    // template is loaded, and _sourceType equals the value returned by
                    // __nf5cbec11f315117f54f276c8. For any other source type, a status goes
                    // straight to the classification below.
                    if (!string.IsNullOrEmpty(_status) && (_mappingTemplate != null) && (_sourceType == _n168158aaed90791b9ba99986.__nf5cbec11f315117f54f276c8()))
                    {
                        // When the template's alternate user differs, ignoring case, from the
                        // value returned by __nadab60c1e81344af3ffda921, that alternate is
                        // resolved. Otherwise the else branch names the current login as the
                        // substitute and resolves no id.
                        if (0 != string.Compare(_mappingTemplate.MetadataSettings.AlternateFolderCreatedBy, _n168158aaed90791b9ba99986.__nadab60c1e81344af3ffda921(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            _folderCreatedByUserId = _siteConnection.GetService().GetUserId(_mappingTemplate.MetadataSettings.AlternateFolderCreatedBy, UserIDQueryType.AuthenticationName, ref _folderCreatedByLoginName);
                            i = Convert.ToInt32(_folderCreatedByUserId);
                            if (i <= 0)
                            {
                                domainExceptionErrorText = _n168158aaed90791b9ba99986.__nec6da3ea5211deef02b9139a() + StringFormat.Quotes(_mappingTemplate.MetadataSettings.AlternateFolderCreatedBy);
                            }
                            // An empty domainExceptionErrorText means the alternate resolved. The
                            // status then becomes a substitution notice and
                            // _changeFolderCreatedbyAdmin is set, which keeps the template steps
                            // from running and keeps the pass from being marked failed.
                            if (string.IsNullOrEmpty(domainExceptionErrorText))
                            {
                                _status = _n168158aaed90791b9ba99986.__n65d528faecf681db3c9b6b09() + _mappingTemplate.MetadataSettings.AlternateFolderCreatedBy + _n168158aaed90791b9ba99986.__nd880cf3814253c807ff9db20();
                                _changeFolderCreatedbyAdmin = true;
                            }
                            else
                            {
                                // When the alternate cannot be resolved either, the status names
                                // both the template's user and its alternate. The flag stays
                                // false, so the user and domain template steps are tried next.
                                _status = _n168158aaed90791b9ba99986.__n97c52c1995b983ba8ac8ff12() + _mappingTemplate.MetadataSettings.FolderCreatedBy + _n168158aaed90791b9ba99986.__n29bf69df8bb887b1bc3d336f() + _mappingTemplate.MetadataSettings.AlternateFolderCreatedBy + _n168158aaed90791b9ba99986.__n9329fd3e7a59b7223061adfd();
                            }
                        }
                        else
                        {
                            // This branch makes no lookup, so i keeps the value from the switch
                            // and the field write below depends on that earlier result, even
                            // though the flag marks a substitution.
                            _status = _n168158aaed90791b9ba99986.__n65d528faecf681db3c9b6b09() + _currentLoginName + _n168158aaed90791b9ba99986.__nd880cf3814253c807ff9db20();
                            _changeFolderCreatedbyAdmin = true;
                        }

                        // User template step: the first entry whose Source equals the original
                        // name, ignoring case, supplies the destination name to resolve.
                        if (!string.IsNullOrEmpty(_status) && !_changeFolderCreatedbyAdmin)
                        {
                            //if alternate user is available
                            _permissionsMappingSettings = PermissionsMappingSettings.GetTemplateSettings(_updateSettings.Lookup.UserTemplateName, true, false);
                            // GetTemplateSettings is loaded on every call and stored in the shared
                            // _permissionsMappingSettings field, replacing whatever template it
                            // held.
                            List<MappingUsers> allUserTemplateUserList = _permissionsMappingSettings.PermissionsMapping.UsersList;

                            string changeCreatedBy = string.Empty;
                            foreach (MappingUsers mappingUsers in allUserTemplateUserList)
                            {
                                if (string.Equals(mappingUsers.Source, _returnedDestinationOption, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    changeCreatedBy = mappingUsers.Destination;
                                    break;
                                }
                            }
                            // With no matching entry, no lookup is made and i keeps its previous
                            // value. The check below then reports the original name as not found
                            // whenever that value is zero or less.
                            if (!string.IsNullOrEmpty(changeCreatedBy))
                            {
                                _folderCreatedByUserId = _siteConnection.GetService().GetUserId(changeCreatedBy, UserIDQueryType.AuthenticationName, ref _folderCreatedByLoginName);
                                i = Convert.ToInt32(_folderCreatedByUserId);
                                if (i > 0)
                                {
                                    _status = "";
                                }
                            }
                            // Runs after any lookup attempt. A successful mapping (i > 0) has
                            // already cleared the status; anything else replaces it with a message
                            // naming the original user.
                            if (i <= 0)
                            {
                                _status = _n168158aaed90791b9ba99986.__n97c52c1995b983ba8ac8ff12() + _returnedDestinationOption + _n168158aaed90791b9ba99986.__nd9f20789dafeb640ac1b14be();
                            }
                        }

                        // Domain template step, reached only when the user template did not
                        // resolve. replaceFolderCreatedBy holds GetDomainName of the original name
                        // and is compared with each source domain. getDomainNameFromUserName holds
                        // GetUserNameWithoutDomain of that name and is joined to the destination.
                        if (!string.IsNullOrEmpty(_status) && !_changeFolderCreatedbyAdmin)
                        {
                            //if alternate domain is available

                            _permissionsMappingSettings = PermissionsMappingSettings.GetTemplateSettings(_updateSettings.Lookup.DomainTemplateName, false, true);
                            List<MappingDomains> allDomainTemplateSourceDomainList = _permissionsMappingSettings.PermissionsMapping.DomainsList;
                            string allDomainsWithDestination = string.Empty;

                            FileReferenceUrlProcess fileReferenceUrlProcess = new FileReferenceUrlProcess();
                            string replaceFolderCreatedBy = fileReferenceUrlProcess.GetDomainName(_returnedDestinationOption);
                            string getDomainNameFromUserName = fileReferenceUrlProcess.GetUserNameWithoutDomain(_returnedDestinationOption);

                            // Each Source may list several domains separated by commas, each
                            // trimmed and compared ignoring case; a Source of "A, B" matches a
                            // domain "b". The break leaves only the inner loop, so when several
                            // DomainsList entries match, the last one's candidate is kept.
                            foreach (MappingDomains source in allDomainTemplateSourceDomainList)
                            {
                                string[] splitSource = source.Source.Split(new char[] { ',' });
                                foreach (string s in splitSource)
                                {
                                    if (string.Equals(s.Trim(), replaceFolderCreatedBy.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // The destination's form decides the order. When it
                                        // contains the value returned by
                                        // __necc69f16583b27321049b1dc, the user part comes first
                                        // with one separator; otherwise the destination comes
                                        // first with another.
                                        if (source.Destination.Contains(_n168158aaed90791b9ba99986.__necc69f16583b27321049b1dc()))
                                        {
                                            allDomainsWithDestination = (getDomainNameFromUserName + _n168158aaed90791b9ba99986.__nb51634d9092712f3a28fcc38() + source.Destination);
                                        }
                                        else
                                        {
                                            allDomainsWithDestination = source.Destination + _n168158aaed90791b9ba99986.__n5b325b8a89edaf3ebc57d6c2() + getDomainNameFromUserName;
                                        }
                                        break;
                                    }
                                }
                            }

                            // Only a non-empty candidate is looked up. Success clears the status;
                            // failure or no match sets the not-found message below.
                            if (!string.IsNullOrEmpty(allDomainsWithDestination))
                            {
                                _folderCreatedByUserId = _siteConnection.GetService().GetUserId(allDomainsWithDestination, UserIDQueryType.AuthenticationName, ref _folderCreatedByLoginName);
                                i = Convert.ToInt32(_folderCreatedByUserId);
                                if (i > 0)
                                {
                                    _status = "";
                                }
                            }

                            if (i <= 0)
                            {
                                _status = _n168158aaed90791b9ba99986.__n97c52c1995b983ba8ac8ff12() + _returnedDestinationOption + _n168158aaed90791b9ba99986.__nd9f20789dafeb640ac1b14be();
                            }
                        }
                    }

                    // Final classification. With the substitution flag set, the status is stored
                    // as-is in _folderCreatedByError and _folderCreatedByFailed stays false.
                    // Otherwise the status is wrapped by GetUpdatedErrorDetails with the value of
                    // __n20c21aaeceb8da25184e5db4 and the pass is marked failed.
                    if (!string.IsNullOrEmpty(_status))
                    {
                        if (_changeFolderCreatedbyAdmin)
                        {
                            _folderCreatedByError = _status;
                        }
                        else
                        {
                            _folderCreatedByError = GetUpdatedErrorDetails(_n168158aaed90791b9ba99986.__n20c21aaeceb8da25184e5db4(), _status);
                            _folderCreatedByFailed = true;
                        }
                    }

                    // The write happens only when the service allows user fields to be updated.
                    // The field is found by the internal name returned by
                    // __nadfa022e7912413369051655. The value written is _folderCreatedByUserValue,
                    // which this method never assigns; i only decides whether it is written.
                    if (e.GetService().CanUpdateUserFields())
                    {
                        ListFieldNode item = _siteConnection.GetListFields().GetFieldByInternalName(_n168158aaed90791b9ba99986.__nadfa022e7912413369051655());
                        // The field is written only when a lookup resolved a user id. When
                        // ImportFolderCreatedBy was set but NoChange was chosen, i stays 0
                        // and the field is not written.
                        if (i > 0)
                        {
                            e.GetListItem().SetFieldValue(item, _folderCreatedByUserValue);
                        }
                    }
                }
                else
                {
                    // A non-empty validation result marks the pass failed without any user lookup
                    // or field write.
                    _folderCreatedByFailed = true;
                    _folderCreatedByError = GetUpdatedErrorDetails(_n168158aaed90791b9ba99986.__n20c21aaeceb8da25184e5db4(), _status);
                }
            }


            #region FolderModifiedByInfo
            // The modified-by pass mirrors the created-by pass with its own locals (_status1, j,
            // _returnedDestinationOption1) and runs after it in the same call.
            if (_updateSettings.Metadata.ImportFolderModifiedBy)
            {
                string _status1 = "";
                int j = 0;
                string domainExceptionErrorText1 = string.Empty;
                // Resetting the shared flag here discards the created-by value, which that pass
                // has already used when setting _folderCreatedByError.
                _changeFolderCreatedbyAdmin = false;
                string _returnedDestinationOption1 = "";
                _folderModifiedByFailed = false;
                _folderModifiedByError = "";

                // Differs from the created-by call only in its second argument. Non-empty text
                // jumps to the failure branch at the end of the pass.
                _status1 = ValidateFolderUserMapping(false, false);
                if (string.IsNullOrEmpty(_status1))
                {
                    switch (_updateSettings.Metadata.FolderModifiedByOptions)
                    {
                        case MetadataSystemUserUpdateOptions.NoChange:
                            _folderModifiedBy = "";
                            break;
                        case MetadataSystemUserUpdateOptions.StaticValue:
                            _folderModifiedBy = _updateSettings.Metadata.FolderModifiedBy;
                            _folderModifiedByUserId = _siteConnection.GetService().GetUserId(_folderModifiedBy, UserIDQueryType.AuthenticationName, ref _folderModifiedByLoginName);
                            j = Convert.ToInt32(_folderModifiedByUserId);
                            if (j <= 0)
                            {
                                _status1 = _n168158aaed90791b9ba99986.__nbe36f5011c49331bcd3c50e2() + StringFormat.Quotes(_folderModifiedBy);
                            }
                            break;
                        case MetadataSystemUserUpdateOptions.LookUpValue:
                            if (_lookupRow != null)
                            {
                                if (_lookupTable.Columns.Contains(_updateSettings.Metadata.FolderModifiedBy))
                                {
                                    _folderModifiedBy = _lookupRow[_updateSettings.Metadata.FolderModifiedBy].ToString();
                                }
                                else
                                {
                                    _status1 = _n168158aaed90791b9ba99986.__n07c16029664f15fdbf1a074b() + _updateSettings.Metadata.FolderModifiedBy + _n168158aaed90791b9ba99986.__n2dfb702e6df729d803e0d295();
                                }
                                _folderModifiedByUserId = _siteConnection.GetService().GetUserId(_folderModifiedBy.ToString(), UserIDQueryType.AuthenticationName, ref _folderModifiedByLoginName);
                                j = Convert.ToInt32(_folderModifiedByUserId);
                                if (j <= 0)
                                {
                                    _status1 = _n168158aaed90791b9ba99986.__nbe36f5011c49331bcd3c50e2() + StringFormat.Quotes(_folderModifiedBy);
                                }
                            }
                            break;
                        // Both current-user options take the id from the event arguments instead
                        // of looking up a name. _folderModifiedBy and the login name keep their
                        // earlier values, so a non-positive id produces a message quoting whatever
                        // _folderModifiedBy already holds.
                        case MetadataSystemUserUpdateOptions.CurrentUser:
                        case MetadataSystemUserUpdateOptions.CurrentSystemUser:
                            _folderModifiedByUserId = e.GetCurrentUserId().ToString();
                            j = Convert.ToInt32(_folderModifiedByUserId);
                            if (j <= 0)
                            {
                                _status1 = _n168158aaed90791b9ba99986.__nbe36f5011c49331bcd3c50e2() + StringFormat.Quotes(_folderModifiedBy);
                            }
                            break;
                        default:
                            _status1 = _n168158aaed90791b9ba99986.__ne6a7577f35aedfc961f0e080() + _updateSettings.Metadata.FolderModifiedByOptions.ToString() + _n168158aaed90791b9ba99986.__n6a67c236217bcb9a9d7f1966();
                            break;
                    }
                    // Empty for NoChange and holding the static or lookup name otherwise. For the
                    // current-user options, it is whatever _folderModifiedBy held before this
                    // pass.
                    _returnedDestinationOption1 = _folderModifiedBy;

                    // The same fallback conditions as the created-by pass, using the modified-by
                    // alternate and the modified-by messages.
                    if (!string.IsNullOrEmpty(_status1) && (_mappingTemplate != null) && (_sourceType == _n168158aaed90791b9ba99986.__nf5cbec11f315117f54f276c8()))
                    {
                        if (0 != string.Compare(_mappingTemplate.MetadataSettings.AlternateFolderModifiedBy, _n168158aaed90791b9ba99986.__nadab60c1e81344af3ffda921(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            _folderModifiedByUserId = _siteConnection.GetService().GetUserId(_mappingTemplate.MetadataSettings.AlternateFolderModifiedBy, UserIDQueryType.AuthenticationName, ref _folderModifiedByLoginName);
                            j = Convert.ToInt32(_folderModifiedByUserId);
                            if (j <= 0)
                            {
                                domainExceptionErrorText1 = _n168158aaed90791b9ba99986.__n5906b9a8fef3ff99d3bf43e3() + StringFormat.Quotes(_mappingTemplate.MetadataSettings.AlternateFolderModifiedBy);
                            }
                            if (string.IsNullOrEmpty(domainExceptionErrorText1))
                            {
                                _changeFolderCreatedbyAdmin = true;
                                _status1 = _n168158aaed90791b9ba99986.__n65d528faecf681db3c9b6b09() + _mappingTemplate.MetadataSettings.AlternateFolderModifiedBy + _n168158aaed90791b9ba99986.__nede34b201b061ec5a0e1ef9f();
                            }
                            else
                            {
                                _status1 = _n168158aaed90791b9ba99986.__n43bf56ad7e7e839e3510b51f() + _mappingTemplate.MetadataSettings.FolderModifiedBy + _n168158aaed90791b9ba99986.__n29bf69df8bb887b1bc3d336f() + _mappingTemplate.MetadataSettings.AlternateFolderModifiedBy + _n168158aaed90791b9ba99986.__nb1edb4ef6e92566ba9c36943();
                            }
                        }
                        else
                        {
                            _changeFolderCreatedbyAdmin = true;
                            _status1 = _n168158aaed90791b9ba99986.__n65d528faecf681db3c9b6b09() + _currentLoginName + _n168158aaed90791b9ba99986.__nede34b201b061ec5a0e1ef9f();
                        }


                        // Unlike the created-by pass, GetUserId is called even when no user
                        // template entry matched, in which case the name passed is empty. Its
                        // result then decides the status as before: above zero clears it, and
                        // anything else sets the not-found message naming the original user.
                        if (!string.IsNullOrEmpty(_status1) && !_changeFolderCreatedbyAdmin)
                        {
                            //if alternate user is available
                            _permissionsMappingSettings = PermissionsMappingSettings.GetTemplateSettings(_updateSettings.Lookup.UserTemplateName, true, false);
                            List<MappingUsers> allUserTemplateUserList = _permissionsMappingSettings.PermissionsMapping.UsersList;

                            string changeCreatedBy = string.Empty;
                            foreach (MappingUsers mappingUsers in allUserTemplateUserList)
                            {
                                if (string.Equals(mappingUsers.Source, _returnedDestinationOption1, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    changeCreatedBy = mappingUsers.Destination;
                                    break;
                                }
                            }

                            _folderModifiedByUserId = _siteConnection.GetService().GetUserId(changeCreatedBy, UserIDQueryType.AuthenticationName, ref _folderModifiedByLoginName);
                            j = Convert.ToInt32(_folderModifiedByUserId);
                            if (j > 0)
                            {
                                _status1 = "";
                            }
                            if (j <= 0)
                            {
                                _status1 = _n168158aaed90791b9ba99986.__n43bf56ad7e7e839e3510b51f() + _returnedDestinationOption1 + _n168158aaed90791b9ba99986.__nd9f20789dafeb640ac1b14be();
                            }
                        }

                        // Domain step as in the created-by pass, except that the final lookup also
                        // runs when no domain matched and the candidate is still empty.
                        if (!string.IsNullOrEmpty(_status1) && !_changeFolderCreatedbyAdmin)
                        {
                            //if alternate domain is available

                            _permissionsMappingSettings = PermissionsMappingSettings.GetTemplateSettings(_updateSettings.Lookup.DomainTemplateName, false, true);
                            List<MappingDomains> allDomainTemplateSourceDomainList = _permissionsMappingSettings.PermissionsMapping.DomainsList;
                            string allDomainsWithDestination = string.Empty;

                            FileReferenceUrlProcess fileReferenceUrlProcess = new FileReferenceUrlProcess();
                            string replaceFolderCreatedBy = fileReferenceUrlProcess.GetDomainName(_returnedDestinationOption1);
                            string getDomainNameFromUserName = fileReferenceUrlProcess.GetUserNameWithoutDomain(_returnedDestinationOption1);

                            foreach (MappingDomains source in allDomainTemplateSourceDomainList)
                            {
                                string[] splitSource = source.Source.Split(new char[] { ',' });
                                foreach (string s in splitSource)
                                {
                                    if (string.Equals(s.Trim(), replaceFolderCreatedBy.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (source.Destination.Contains(_n168158aaed90791b9ba99986.__necc69f16583b27321049b1dc()))
                                        {
                                            allDomainsWithDestination = (getDomainNameFromUserName + _n168158aaed90791b9ba99986.__nb51634d9092712f3a28fcc38() + source.Destination);
                                        }
                                        else
                                        {
                                            allDomainsWithDestination = source.Destination + _n168158aaed90791b9ba99986.__n5b325b8a89edaf3ebc57d6c2() + getDomainNameFromUserName;
                                        }
                                        break;
                                    }
                                }
                            }

                            _folderModifiedByUserId = _siteConnection.GetService().GetUserId(allDomainsWithDestination, UserIDQueryType.AuthenticationName, ref _folderModifiedByLoginName);
                            j = Convert.ToInt32(_folderModifiedByUserId);
                            if (j > 0)
                            {
                                _status1 = "";
                            }
                            if (j <= 0)
                            {
                                _status1 = _n168158aaed90791b9ba99986.__n43bf56ad7e7e839e3510b51f() + _returnedDestinationOption1 + _n168158aaed90791b9ba99986.__nd9f20789dafeb640ac1b14be();
                            }
                        }
                    }

                    // The field write comes before the error classification here, so a resolved id
                    // (j > 0) is written even while status text remains. The field is found by the
                    // internal name from __n95e989aa20b65b0d0053e940 and receives
                    // _folderModifiedByUserValue.
                    if (e.GetService().CanUpdateUserFields())
                    {
                        ListFieldNode item = _siteConnection.GetListFields().GetFieldByInternalName(_n168158aaed90791b9ba99986.__n95e989aa20b65b0d0053e940());
                        // As with CreatedBy, only a resolved user id is written.
                        if (j > 0)
                        {
                            e.GetListItem().SetFieldValue(item, _folderModifiedByUserValue);
                        }
                    }
                    // With the flag set, the text is only a notice and Failed stays false.
                    // Otherwise it is wrapped with the value of __n4ec01b244d35f2ad09e622ba and
                    // the pass fails. Both returns sit at the end of the method, so nothing is
                    // skipped by them.
                    if (!string.IsNullOrEmpty(_status1))
                    {
                        if (_changeFolderCreatedbyAdmin)
                        {
                            _folderModifiedByError = _status1;
                            return;
                        }
                        else
                        {
                            _folderModifiedByError = GetUpdatedErrorDetails(_n168158aaed90791b9ba99986.__n4ec01b244d35f2ad09e622ba(), _status1);
                            _folderModifiedByFailed = true;
                            return;
                        }
                    }
                }

                else
                {
                    // Validation failed: no lookup, no field write, and the pass is marked failed
                    // with the wrapped validation text.
                    _folderModifiedByFailed = true;
                    _folderModifiedByError = GetUpdatedErrorDetails(_n168158aaed90791b9ba99986.__n4ec01b244d35f2ad09e622ba(), _status1);
                }

            }
            #endregion
        }


        /// <summary>
        /// Manages the Metadata Result
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        private void ProcessFolderContentTypeInfo(ItemUpdateEventArgs e)
        {
            // Chooses the folder's content type through SetFolderContentType and checks it with
            // ValidateContentType, leaving the outcome in _folderContentTypeFailed and
            // _folderContentTypeError. An invalid choice is retried with the template's alternate
            // under the same conditions as the user passes, and a successful substitution is kept
            // as notice text. _returnedContentType is used only by the Function case.
            string _returnedContentType = "";


            //set the default values
            _changeFolderCreatedbyAdmin = false;
            // Failed and error start cleared together with the shared flag, so the result of an
            // earlier item does not carry into this one.
            _folderContentTypeFailed = false;
            _folderContentTypeError = "";

            try
            {

                #region FolderContentTypeInfo
                // NoChange sets _folderContentType to null and reports nothing. Every other
                // recognised option passes a name and a ContentTypeSource to SetFolderContentType
                // before validating it, so the content type is set even when validation then
                // rejects it.
                switch (_updateSettings.Metadata.FolderContentTypeOption)
                {
                    case MetadataContentTypeOptions.NoChange:
                        _folderContentType = null;
                        break;
                    case MetadataContentTypeOptions.StaticValue:
                        SetFolderContentType(_updateSettings.Metadata.FolderContentType, ContentTypeSource.Specific);
                        _folderContentTypeError = ValidateContentType(e, _updateSettings.Metadata.FolderContentType);
                        break;

                    case MetadataContentTypeOptions.Function:
                        // EvaluateContentTypeFunction computes the name from the configured
                        // function and the lookup row. It also returns the function text through
                        // _contentTypeFunctionText, which is used in the error message.
                        _returnedContentType = EvaluateContentTypeFunction(_updateSettings.Metadata.FolderContentType, _lookupRow, out _contentTypeFunctionText);
                        SetFolderContentType(_returnedContentType, ContentTypeSource.Function);
                        _folderContentTypeError = ValidateContentType(e, _returnedContentType);
                        // The function result's error is wrapped with the function text only
                        // when validation returned an error, so a valid content type leaves
                        // _folderContentTypeError empty.
                        if (!string.IsNullOrEmpty(_folderContentTypeError))
                        {
                            _folderContentTypeError = string.Format(_n168158aaed90791b9ba99986.__n3eb92752720878482fca40c9(), _folderContentTypeError, _contentTypeFunctionText);
                        }
                        break;

                    case MetadataContentTypeOptions.LookUpValue:
                        // With no lookup row, LookUpValue behaves like NoChange: the content type
                        // is cleared and no error is raised. A missing column, by contrast, is an
                        // error, and no content type is set.
                        if (_lookupRow != null)
                        {
                            if (_lookupTable.Columns.Contains(_updateSettings.Metadata.FolderContentType))
                            {
                                // The looked-up name is kept in _lookupContentTypeName as well as
                                // applied.
                                _lookupContentTypeName = _lookupRow[_updateSettings.Metadata.FolderContentType].ToString();
                                SetFolderContentType(_lookupContentTypeName, ContentTypeSource.LookupFile);
                                _folderContentTypeError = ValidateContentType(e, _lookupContentTypeName);
                            }
                            else
                            {
                                _folderContentTypeError = _n168158aaed90791b9ba99986.__n07c16029664f15fdbf1a074b() + _updateSettings.Metadata.FolderContentType + _n168158aaed90791b9ba99986.__n2dfb702e6df729d803e0d295();
                            }
                        }
                        else
                        {
                            _folderContentType = null;
                        }
                        break;
                    default:
                        _folderContentTypeError = _n168158aaed90791b9ba99986.__n8afa3038cffd0652b7a159f7() + _updateSettings.Metadata.FolderContentTypeOption.ToString() + _n168158aaed90791b9ba99986.__nfe6e2de0dd79770cc4428c0f();
                        break;

                }

                // The fallback needs the same three conditions as the user passes: an error, a
                // loaded mapping template, and the matching _sourceType.
                if (!string.IsNullOrEmpty(_folderContentTypeError) && (_mappingTemplate != null) && (_sourceType == _n168158aaed90791b9ba99986.__nf5cbec11f315117f54f276c8()))
                {
                    // When the alternate differs from the value returned by
                    // __nadab60c1e81344af3ffda921, it replaces the chosen content type and is
                    // validated. If that validation fails, its error text stays and the flag stays
                    // false, so the pass is marked failed below.
                    if (0 != string.Compare(_mappingTemplate.MetadataSettings.AlternateFolderContentType, _n168158aaed90791b9ba99986.__nadab60c1e81344af3ffda921(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        string alternateContentTypeName = _mappingTemplate.MetadataSettings.AlternateFolderContentType;
                        SetFolderContentType(alternateContentTypeName, ContentTypeSource.Specific);
                        _folderContentTypeError = ValidateContentType(e, alternateContentTypeName);
                        if (string.IsNullOrEmpty(_folderContentTypeError))
                        {
                            // On success, the error field holds a notice built with
                            // AlternateFileContentType, and the flag keeps the pass from being
                            // marked failed.
                            _changeFolderCreatedbyAdmin = true;
                            _folderContentTypeError = _n168158aaed90791b9ba99986.__n65d528faecf681db3c9b6b09() + _mappingTemplate.MetadataSettings.AlternateFileContentType + _n168158aaed90791b9ba99986.__n1cda6bac67b03e88514248d7();
                        }
                    }
                    else
                    {
                        // No alternate is configured, so a fixed notice is recorded and the flag
                        // is set. No content type is reassigned, and _folderContentType keeps what
                        // the switch set.
                        _changeFolderCreatedbyAdmin = true;
                        _folderContentTypeError = _n168158aaed90791b9ba99986.__na168b6870b89e6dd1b1f4f2f();
                    }

                }

                // Only a real failure is wrapped with the value of __nc513dfda967731edec784b99 and
                // marks the pass failed. An exception in this block is only logged, so the flags
                // keep whatever values they had reached.
                if (!string.IsNullOrEmpty(_folderContentTypeError) && !_changeFolderCreatedbyAdmin)
                {
                    _folderContentTypeError = GetUpdatedErrorDetails(_n168158aaed90791b9ba99986.__nc513dfda967731edec784b99(), _folderContentTypeError);
                    _folderContentTypeFailed = true;
                }
                #endregion
            }
            catch (System.Exception ex)
            {
                //Log only any exception occurred while doing the below operations
                ErrorLog.ActiveErrorLogWriter.WriteToLog(_n168158aaed90791b9ba99986.__n42e7828ef42cd3c6d2b0f76a(), _n168158aaed90791b9ba99986.__n77455e8e26d654dd18000ea6(), ex.Message);
            }
        }

        #region CompareReferenceColumn
        /// <summary>
        /// Compares the reference column.
        /// </summary>
        /// <param name="headerNode">The header node.</param>
        /// <returns></returns>
        private bool IsCreateReferenceItem(ItemUpdateEventArgs e, ListFieldNode headerNode)
        {
            // Returns true only when headerNode's title equals the ReferenceColumn setting
            // (invariant culture, ignoring case) and the action option allows it. CreateNew gives
            // false, Update and UpdateOrCreate give whether the item already exists, and any other
            // option gives true. A null node, a different title or an exception gives false.
            // PreProcessData skips a column whenever this is true.
            try
            {
                if (headerNode != null && string.Compare(_updateSettings.Metadata.ReferenceColumn, headerNode.GetTitle(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                {
                    switch (_itemActionOption)
                    {
                        case ItemActionOptions.CreateNew:
                            return false;
                        case ItemActionOptions.Update:
                        case ItemActionOptions.UpdateOrCreate:
                            // For example, with UpdateOrCreate the reference column is skipped for
                            // an existing item and processed for a new one.
                            return e.ItemExists();
                        default:
                            return true;

                    }
                }
            }

            catch (System.Exception ex)
            {
                // The error is logged and control falls through to the false result below.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(_n168158aaed90791b9ba99986.__n42e7828ef42cd3c6d2b0f76a(), _n168158aaed90791b9ba99986.__nb8310a90fdd812f78fe094be(), ex.Message);
            }

            return false;

        }

        #endregion

        /// <summary>
        /// This function is used to process the 
        /// folder metadata
        /// </summary>
        /// <param name="e">The item being processed.</param>
        /// <param name="rowResult">
        /// This <see cref="System.Data.DataRow"/> holds the source values
        /// of the item
        /// </param>
        /// <param name="validityCheck">
        /// Set when a column value fails the validation
        /// </param>
        /// <returns>The collected error text, or an empty string.</returns>
        private string PreProcessData(ItemUpdateEventArgs e, DataRow rowResult, out bool validityCheck)
        {
            // Validates each mapped metadata column for one item and returns the collected error
            // text. The result is empty when no column added anything or when an exception stopped
            // the loop. For each column it resolves the field, skips reserved or already handled
            // fields, reads the value from rowResult and validates it with ValidateFieldValue. It
            // then retries with a mapped default and, for the two user field types, with names
            // mapped through the user and domain templates, and hands the outcome to
            // AppendFieldResult.
            StringBuilder _sbFinalErrorResult = new StringBuilder();
            // Starts false and is passed by ref to AppendFieldResult, the only call in this method
            // that can change it.
            validityCheck = false;
            // Fields already handled in this call; a second column mapped to the same field is
            // skipped.
            List<ListFieldNode> allLookupFields = new List<ListFieldNode>();
            // Declared outside the loop, so a mapping found for one column stays set for later
            // columns. The Destination check after validation limits the default-value
            // substitution to the column it was found for.
            MappingColumns mappedContentTypeColumn = null;
            try
            {
                // Dates are handled as Unspecified while the columns are validated. The finally
                // block always sets the kind back to Utc, including after an exception.
                _siteConnection.SetDateTimeKind(DateTimeKind.Unspecified);

                foreach (DataColumn _loopdatacolumn in _metadataColumns.DataColumns)
                {
                    try
                    {
                        ListFieldNode _lookupField = null;
                        // A column whose field lookup gives null is skipped by the test below.
                        _lookupField = _metadataColumns.FieldsByColumn[_loopdatacolumn];

                        // Skip conditions: a null field; a title equal to the value returned by
                        // __nad034237f9fcb2b96c4db763; an internal name equal to any of ten
                        // returned values; a field already handled; the reference column as judged
                        // by IsCreateReferenceItem; and, for the matching _sourceType, a column
                        // not in _textFilterColumns.
                        if (_lookupField == null || string.Compare(_n168158aaed90791b9ba99986.__nad034237f9fcb2b96c4db763(), _lookupField.GetTitle(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                          string.Compare(_n168158aaed90791b9ba99986.__na905b8f9f29b100bcead48ed(), _lookupField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                          string.Compare(_n168158aaed90791b9ba99986.__n2f56e1dfe2527241d37f7823(), _lookupField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                          string.Compare(_n168158aaed90791b9ba99986.__nb3ca2891164218d6b9ee46a2(), _lookupField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                          string.Compare(_n168158aaed90791b9ba99986.__nf552aab182f1bc36387fad10(), _lookupField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                          string.Compare(_n168158aaed90791b9ba99986.__na56e7afeb9cad670e09b67f7(), _lookupField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                          string.Compare(_n168158aaed90791b9ba99986.__n9a7ff8f38bb22bec29e7baa6(), _lookupField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                          string.Compare(_n168158aaed90791b9ba99986.__nfb21fb61647adc85283d37b8(), _lookupField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                          string.Compare(_n168158aaed90791b9ba99986.__n75127ddd084c9607a60cdbdb(), _lookupField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                          string.Compare(_n168158aaed90791b9ba99986.__n01057d93afeb78b2bc9731d4(), _lookupField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                          string.Compare(_n168158aaed90791b9ba99986.__ne9b0276f99bcd79fba6738d9(), _lookupField.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                          allLookupFields.Contains(_lookupField) || IsCreateReferenceItem(e, _lookupField) || (_sourceType == _n168158aaed90791b9ba99986.__nf5cbec11f315117f54f276c8() && !_textFilterColumns.Contains(_loopdatacolumn)))
                        {
                            continue;
                        }

                        // Added only after the skip test, so only fields that are actually
                        // processed count as handled.
                        allLookupFields.Add(_lookupField);
                        String _columnvalue = string.Empty;

                        // There are three ways to read the value. For the matching source type
                        // with FileFolder mapping, the value is read by field title. For that
                        // source type otherwise, it is read through the column mapping and then by
                        // the column's own name. For any other source type, it is read by field
                        // title.
                        if (_sourceType == _n168158aaed90791b9ba99986.__nf5cbec11f315117f54f276c8())
                        {
                            // The FileFolder read requires the lookup table to contain the column
                            // as well as the FileFolder mapping option.
                            if (_lookupTable.Columns.Contains(_loopdatacolumn.ColumnName) && (_updateSettings.Lookup.MappingOption == ColumnMappingOption.FileFolder))
                            {
                                //Code to get the Data from Source File System using the File Name Column
                                _columnvalue = rowResult[_lookupField.GetTitle().Replace('.', '#')].ToString();
                            }
                            else
                            {
                                //Code to get the Colum Mapping details for reading the Source Data from CSV File
                                foreach (MappingColumns mappingDesc in _mappingTemplate.ColumnMapping.Columns)
                                {
                                    // The first mapping whose type equals the value returned by
                                    // __nd5414d8913fd056c07f236c4 and whose Destination is this
                                    // column, ignoring case, is kept. Its value is read from the
                                    // mapping's Source column and trimmed, or left empty when the
                                    // lookup table lacks this column.
                                    if (string.Equals(mappingDesc.type, _n168158aaed90791b9ba99986.__nd5414d8913fd056c07f236c4(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(mappingDesc.Destination, _loopdatacolumn.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mappedContentTypeColumn = mappingDesc;
                                        if (_lookupTable.Columns.Contains(_loopdatacolumn.ColumnName))
                                        {
                                            _columnvalue = rowResult[mappingDesc.Source].ToString().Trim();
                                            break;
                                        }
                                        else
                                        {
                                            _columnvalue = "";
                                            break;
                                        }
                                    }
                                }

                                //This block of code helps to get the values from the CSV File actually not mapped with any field for folder
                                if (string.IsNullOrEmpty(_columnvalue) && _lookupTable.Columns.Contains(_loopdatacolumn.ColumnName))
                                {
                                    // Reached when the mapping gave nothing. The row's column of
                                    // the same name supplies the value, and unlike the mapped read
                                    // it is not trimmed.
                                    _columnvalue = rowResult[_loopdatacolumn.ColumnName.Trim()].ToString();
                                }
                            }
                        }
                        else
                        {
                            // Row columns are addressed by the field title with each '.' replaced
                            // by '#', so a title "A.B" reads column "A#B".
                            _columnvalue = rowResult[_lookupField.GetTitle().Replace('.', '#')].ToString();
                        }


                        string errorText = string.Empty;
                        string destinationStatus = string.Empty;
                        // A non-empty status from ValidateFieldValue is what triggers the retries
                        // below. The status and errorText are both handed to AppendFieldResult at
                        // the end.
                        destinationStatus = ValidateFieldValue(e, _lookupField, _columnvalue, out errorText);

                        // Default-value retry. If the mapping's DefaultValue equals the value
                        // returned by __nadab60c1e81344af3ffda921, continue drops the column and
                        // nothing is appended for it. Otherwise the trimmed default replaces the
                        // value. Validation is then repeated, even when the mapping belonged to
                        // another column.
                        if (!string.IsNullOrEmpty(destinationStatus) && (mappedContentTypeColumn != null))
                        {
                            if (string.Equals(mappedContentTypeColumn.Destination, _loopdatacolumn.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (string.Equals(mappedContentTypeColumn.DefaultValue, _n168158aaed90791b9ba99986.__nadab60c1e81344af3ffda921(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    continue;
                                }
                                _columnvalue = mappedContentTypeColumn.DefaultValue.Trim();
                            }

                            destinationStatus = ValidateFieldValue(e, _lookupField, _columnvalue, out errorText);
                        }

                        //Metadata Mapping for UserManagement
                        if (!string.IsNullOrEmpty(destinationStatus))
                        {
                            // The user retry applies only to the two field types returned by
                            // __n119eacfefced5ce83936e5648 and __nf92c131dd952653bbb883c25a, and
                            // only to a non-empty value.
                            if (_lookupField.GetFieldType() == _n168158aaed90791b9ba99986.__n119eacfefced5ce83936e5648() || _lookupField.GetFieldType() == _n168158aaed90791b9ba99986.__nf92c131dd952653bbb883c25a())
                            {
                                if (!string.IsNullOrEmpty(_columnvalue))
                                {
                                    //for user management, columnvalue will hold the username available in the CSV and destionation field may hold 
                                    //Display Name of the user
                                    string[] splitColumnValue = _columnvalue.Split(';');

                                    // changeCreatedBy holds the name appended for the current
                                    // entry. It starts as the entry itself, so an unmapped name is
                                    // passed on unchanged; "userA;userB" is handled as two
                                    // entries.
                                    string changeCreatedBy = string.Empty;
                                    string loginName = string.Empty;

                                    StringBuilder _strBuilder = new StringBuilder();

                                    // Not reset per entry. When the user template is missing or
                                    // empty it keeps this initial value, so the domain step runs
                                    // for every entry; otherwise it holds the last lookup result.
                                    string userIdResult = _n168158aaed90791b9ba99986.__nc9cd6d8b6dfbb2e70a840762();

                                    foreach (string _userName in splitColumnValue)
                                    {
                                        changeCreatedBy = _userName;

                                        // The user template is loaded again for every entry of
                                        // every column.
                                        _permissionsMappingSettings = PermissionsMappingSettings.GetTemplateSettings(_updateSettings.Lookup.UserTemplateName, true, false);
                                        if (_permissionsMappingSettings != null && _permissionsMappingSettings.PermissionsMapping.UsersList.Count > 0)
                                        {
                                            List<MappingUsers> allUserTemplateUserList = _permissionsMappingSettings.PermissionsMapping.UsersList;
                                            foreach (MappingUsers mappingUsers in allUserTemplateUserList)
                                            {
                                                if (string.Equals(mappingUsers.Source.Trim(), _userName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    changeCreatedBy = mappingUsers.Destination;
                                                    break;
                                                }
                                            }
                                            // The lookup runs whenever the template has entries,
                                            // using the mapped name or, when no Source matched,
                                            // the entry itself. loginName is filled but not read
                                            // afterwards.
                                            userIdResult = _siteConnection.GetService().GetUserId(changeCreatedBy, UserIDQueryType.AuthenticationName, ref loginName);
                                        }

                                        // Either of the two results from
                                        // __nc9cd6d8b6dfbb2e70a840762 and
                                        // __nebc5ac21ea585b376837361d sends the entry to the
                                        // domain template.
                                        if (string.Equals(userIdResult, _n168158aaed90791b9ba99986.__nc9cd6d8b6dfbb2e70a840762()) || string.Equals(userIdResult, _n168158aaed90791b9ba99986.__nebc5ac21ea585b376837361d()))
                                        {

                                            //Domain Management when User Management Result is Blank for the Specific User

                                            _permissionsMappingSettings = PermissionsMappingSettings.GetTemplateSettings(_updateSettings.Lookup.DomainTemplateName, false, true);
                                            if (_permissionsMappingSettings != null && !string.IsNullOrEmpty(_columnvalue))
                                            {
                                                List<MappingDomains> allDomainTemplateSourceDomainList = _permissionsMappingSettings.PermissionsMapping.DomainsList;

                                                FileReferenceUrlProcess fileReferenceUrlProcess = new FileReferenceUrlProcess();
                                                string replaceFolderCreatedBy = fileReferenceUrlProcess.GetDomainName(_userName);
                                                string getDomainNameFromUserName = fileReferenceUrlProcess.GetUserNameWithoutDomain(_userName);

                                                // Resetting to the original entry means a
                                                // user-template name that failed to resolve is not
                                                // kept when the domain step runs.
                                                changeCreatedBy = _userName;
                                                foreach (MappingDomains source in allDomainTemplateSourceDomainList)
                                                {
                                                    string[] splitSource = source.Source.Split(new char[] { ',' });
                                                    foreach (string s in splitSource)
                                                    {
                                                        if (string.Equals(s.Trim(), replaceFolderCreatedBy.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            if (source.Destination.Contains(_n168158aaed90791b9ba99986.__necc69f16583b27321049b1dc()))
                                                            {
                                                                //Certain domain mapping MAY NOT replace the original domain name, in which case i need to get the domain name from that
                                                                //destination and replace with prexisting domain name
                                                                changeCreatedBy = (getDomainNameFromUserName + _n168158aaed90791b9ba99986.__nb51634d9092712f3a28fcc38() + source.Destination);
                                                            }
                                                            else
                                                            {
                                                                //Domain Name mapping is available, So grab the domain name and replace with mapped domains with destination
                                                                changeCreatedBy = source.Destination + _n168158aaed90791b9ba99986.__n5b325b8a89edaf3ebc57d6c2() + getDomainNameFromUserName;
                                                            }

                                                            // Only the inner loop ends here, so a later matching
                                                            // DomainsList entry overrides this one. The combined
                                                            // name is not checked with GetUserId before it is
                                                            // appended.
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                        }

                                        // Every entry is appended with the separator from
                                        // __n1a4bead46c05b61cc66c9de5, whether or not it was
                                        // mapped.
                                        _strBuilder.Append(changeCreatedBy + _n168158aaed90791b9ba99986.__n1a4bead46c05b61cc66c9de5());
                                    }

                                    // The rebuilt list, with trailing ';' characters removed, is
                                    // validated again, and its status and errorText replace the
                                    // earlier ones. _columnvalue keeps the original text for
                                    // AppendFieldResult.
                                    destinationStatus = ValidateFieldValue(e, _lookupField, _strBuilder.ToString().TrimEnd(';'), out errorText);
                                }
                            }
                        }

                        // Reached for every column not skipped, whatever the validation outcome.
                        // AppendFieldResult receives the final status, the error text and the
                        // shared builder.
                        AppendFieldResult(_lookupField, _columnvalue, errorText, destinationStatus, _sbFinalErrorResult, ref validityCheck);
                    }
                    catch (System.Exception exfilter)
                    {
                        // A failure in one column is logged and the loop moves on; that column
                        // adds nothing to the result.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(_n168158aaed90791b9ba99986.__n76d0705ef6820cccbb22a145(), _n168158aaed90791b9ba99986.__nc466dd54b65acec94dcc73f8(), exfilter.Message);
                    }
                }

                // Empty when no column appended anything to the builder.
                string returnErrorMessage = (_sbFinalErrorResult.Length == 0) ? string.Empty : _sbFinalErrorResult.ToString();
                return returnErrorMessage;
            }
            catch (System.Exception ex)
            {
                // An error outside the per-column handling is logged. The method then returns an
                // empty string, so any text already collected is not returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(_n168158aaed90791b9ba99986.__n76d0705ef6820cccbb22a145(), _n168158aaed90791b9ba99986.__nc466dd54b65acec94dcc73f8(), ex.Message);
            }
            finally
            {
                _siteConnection.SetDateTimeKind(DateTimeKind.Utc);
            }
            // Reached only after the outer catch, because the try block returns on its own.
            return string.Empty;
        }
    }
}
