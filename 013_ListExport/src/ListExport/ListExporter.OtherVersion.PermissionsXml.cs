/*
 * Writes the permission principals of a list's site to an XML file and enriches users and groups
 * with Active Directory data. ExportPermissionsToXml picks a source, either the web's role
 * assignments plus its groups or the list's inherited permissions, and asks the web for each
 * principal's info. Based on the returned type it hands the principal to WriteSharePointGroup,
 * WriteAdGroup or WriteUserElement. AD groups are expanded by WriteGroupElement and
 * WriteGroupMembers, which call each other recursively and share LogBuffer so that a group SID is
 * expanded only once per top-level group. Unresolved principals collect in SkippedFiles and failed
 * SharePoint group writes collect in ExportedFiles; ExportPermissionsToXml turns both into a
 * summary and clears them, while ReadSearchOptions separately derives two permission flags from a
 * batch's permission table.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.DirectoryServices.AccountManagement;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml;
using ExportContracts;
using Logging;
using SharePointObjects;
using Pelvera.SharePoint.Remoting;
using Pelvera.SPListX.Exporting.Model;

namespace ListExport
{
    /// <summary>
    ///  SPListX Exporting Class
    /// </summary>
    public partial class ListExporter : ExporterBase, IExportTask, IExportContext
    {
        /// <summary>
        /// Builds one XML file named after contributorsGroup: MetadataFileExportPath, a backslash,
        /// the sanitized group name and ".xml". Every failure is logged and none is rethrown, so
        /// the caller cannot tell from the return whether a complete file was written.
        /// </summary>
        private void ExportPermissionsToXml(DocumentEntry templateListInformation, string contributorsGroup)
        {
            // Only one of these sources is filled, chosen by ExportSitePermissions; the loops
            // below read only the one that matches the same flag, so the other may stay null.
            PermissionCollection inheritedPermissions = default(PermissionCollection);
            List<IRoleAssignment> allRoleAssignment = null;
            List<IGroupInfo> allGroups = null;
            try
            {
                if (ExportSettings.PermissionOptions.ExportSitePermissions)
                {
                    // The same error string is handed by reference to both web calls in turn.
                    string spErrorString = string.Empty;
                    allRoleAssignment = templateListInformation.GetWeb().GetRoleAssignments(ref spErrorString);
                    allGroups = templateListInformation.GetWeb().GetGroups(ref spErrorString);
                }
                else
                {
                    // Without site permissions, only the principals returned as the list's
                    // inherited permissions are exported.
                    inheritedPermissions = templateListInformation.GetInheritedPermissions();
                }

                try
                {
                    // DirectorySettings must be loaded before any principal is written, because
                    // WriteAdGroup and WriteUserElement read it; if loading throws, the catch
                    // below runs and no file is created, but the finally block still runs.
                    DirectorySettings = AdSettingsLoader<ADSettings>.Load(string.Concat(ExportPaths.GetDataFolder(), ExportStrings.bcf()));

                    XmlWriterSettings xmlSettings = new XmlWriterSettings();
                    xmlSettings.Indent = true;

                    string exportMetaDataPath = ExportSettings.Metadata.MetadataFileExportPath + @"\" + SanitizeFileName2(contributorsGroup) + ".xml";
                    // Creating the writer on a path creates the file, replacing any file already
                    // there, so each call rewrites the file for this contributors group.
                    using (XmlTextWriter xmlTextWriter = new XmlTextWriter(exportMetaDataPath, Encoding.UTF8))
                    {
                        xmlTextWriter.Formatting = Formatting.Indented;
                        xmlTextWriter.Indentation = 4;
                        xmlTextWriter.WriteStartDocument();
                        // A single root element wraps every principal element; it is closed after
                        // all three loops.
                        xmlTextWriter.WriteStartElement(ExportStrings.bch());

                        if (ExportSettings.PermissionOptions.ExportSitePermissions)
                        {
                            foreach (var roleAssignment in allRoleAssignment)
                            {
                                Dictionary<string, string> sourceInformation = templateListInformation.GetWeb().GetPrincipalInfo(roleAssignment.GetLoginName());
                                // An empty info dictionary skips the principal with no XML and no
                                // summary entry; if either lookup key is absent, the indexer
                                // throws and the whole write ends in the catch below.
                                if (sourceInformation.Count > 0)
                                {
                                    string fetchType = sourceInformation[ExportStrings.atz()];
                                    string principalId = sourceInformation[ExportStrings.abl()];

                                    // Dispatch on the principal type: the first two matches go to
                                    // the SharePoint group and AD group writers, and every other
                                    // type, matched or not, is written as a user element with its
                                    // id.
                                    if (fetchType == ExportStrings.bci())
                                    {
                                        WriteSharePointGroup(templateListInformation, xmlTextWriter, roleAssignment.GetLoginName());
                                    }
                                    else if (fetchType == ExportStrings.ahy())
                                    {
                                        WriteAdGroup(xmlTextWriter, roleAssignment.GetLoginName());
                                    }
                                    else if (fetchType == ExportStrings.Ь())
                                    {
                                        WriteUserElement(xmlTextWriter, roleAssignment.GetLoginName(), principalId);
                                    }
                                    else
                                    {
                                        WriteUserElement(xmlTextWriter, roleAssignment.GetLoginName(), principalId);
                                    }
                                }
                            }


                            // Site groups are processed after the role assignments, so a group
                            // that also holds a role assignment is looked up and written again as
                            // its own element.
                            foreach (var group in allGroups)
                            {
                                Dictionary<string, string> sourceInformation = templateListInformation.GetWeb().GetPrincipalInfo(group.GetName());
                                if (sourceInformation.Count > 0)
                                {
                                    string fetchType = sourceInformation[ExportStrings.atz()];
                                    string principalId = sourceInformation[ExportStrings.abl()];

                                    if (fetchType == ExportStrings.bci())
                                    {
                                        WriteSharePointGroup(templateListInformation, xmlTextWriter, group.GetName());
                                    }
                                    else if (fetchType == ExportStrings.ahy())
                                    {
                                        WriteAdGroup(xmlTextWriter, group.GetName());
                                    }
                                    else if (fetchType == ExportStrings.Ь())
                                    {
                                        WriteUserElement(xmlTextWriter, group.GetName(), principalId);
                                    }
                                    else
                                    {
                                        WriteUserElement(xmlTextWriter, group.GetName(), principalId);
                                    }
                                }
                            }
                        }
                        else
                        {
                            // The inherited-permission path uses each member's name, not a login
                            // name, as the lookup key and as the name written out.
                            foreach (IGroupMember roleAssignment in inheritedPermissions)
                            {
                                Dictionary<string, string> sourceInformation = templateListInformation.GetWeb().GetPrincipalInfo(roleAssignment.GetName());
                                if (sourceInformation.Count > 0)
                                {
                                    string fetchType = sourceInformation[ExportStrings.atz()];
                                    string principalId = sourceInformation[ExportStrings.abl()];

                                    if (fetchType == ExportStrings.bci())
                                    {
                                        WriteSharePointGroup(templateListInformation, xmlTextWriter, roleAssignment.GetName());
                                    }
                                    else if (fetchType == ExportStrings.ahy())
                                    {
                                        WriteAdGroup(xmlTextWriter, roleAssignment.GetName());
                                    }
                                    else if (fetchType == ExportStrings.Ь())
                                    {
                                        WriteUserElement(xmlTextWriter, roleAssignment.GetName(), principalId);
                                    }
                                    else
                                    {
                                        WriteUserElement(xmlTextWriter, roleAssignment.GetName(), principalId);
                                    }
                                }
                            }
                        }

                        // Closes the root element, then ends the document and flushes before the
                        // using block disposes the writer.
                        xmlTextWriter.WriteEndElement();
                        xmlTextWriter.WriteEndDocument();
                        xmlTextWriter.Flush();
                    }
                }
                catch (Exception ex)
                {
                    // A failure here leaves whatever elements were already written in the file;
                    // only the exception message is logged.
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bcj(), ex.Message);
                }
                finally
                {
                    // Runs whether or not the file was written. The current lastResponse is kept
                    // so it can be restored once the summary has been written, and the summary
                    // status is reset to 0 first.
                    string savedResponse = lastResponse;
                    _summaryStatus = 0;

                    // ExportedFiles holds names of SharePoint groups whose lookup failed in
                    // WriteSharePointGroup; they are joined with a separator, formatted and
                    // appended to the accumulated message.
                    if (ExportedFiles.Count > 0)
                    {
                        lastResponse = ExportStrings.bck();
                        _invalidMetadataException = AppendPathSegment(_invalidMetadataException, String.Format(ExportStrings.bcl(), String.Join(ExportStrings.aee(), ExportedFiles)));
                    }

                    // SkippedFiles holds principals that could not be found in or checked against
                    // Active Directory, and they are appended the same way.
                    if (SkippedFiles.Count > 0)
                    {
                        lastResponse = ExportStrings.bck();
                        _invalidMetadataException = AppendPathSegment(_invalidMetadataException, String.Format(ExportStrings.bcm(), String.Join(ExportStrings.aee(), SkippedFiles)));
                    }

                    // The summary is written whenever the accumulated text is non-empty, including
                    // text left over from earlier calls. Clearing both lists and the text
                    // afterwards means the next call starts empty; when nothing was accumulated,
                    // the lists and lastResponse are left as they were.
                    if (!string.IsNullOrEmpty(_invalidMetadataException))
                    {
                        WriteItemSummary();
                        ExportedFiles.Clear();
                        SkippedFiles.Clear();
                        lastResponse = savedResponse;
                        _invalidMetadataException = string.Empty;
                    }
                }
            }
            catch (Exception ex)
            {
                // Catches failures while reading role assignments, groups or inherited
                // permissions, which happen before any file is opened or the summary block runs.
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bcj(), ex.Message);
            }
        }
        /// <summary>
        /// Client-object-model variant: fetches the group by the role member's id, then writes a
        /// group element carrying the login name, a fixed type value, the id and the owner title,
        /// followed by a members element with one user element per group user. The nested finally
        /// blocks close both elements even when writing the members fails, which keeps the XML
        /// balanced.
        /// </summary>
        private void WriteSharePointGroup(XmlTextWriter xmlTextWriter, Microsoft.SharePoint.Client.RoleAssignment role, Microsoft.SharePoint.Client.ClientContext clientContext, Microsoft.SharePoint.Client.GroupCollection groupsCollection)
        {
            try
            {
                Microsoft.SharePoint.Client.Group group = groupsCollection.GetById(role.Member.Id);
                // Only these four properties are requested, and ExecuteQuery performs the server
                // round trip, so reading any other property of the group would fail.
                clientContext.Load(group, p => p.LoginName, p => p.Id, p => p.OwnerTitle, p => p.Users);
                clientContext.ExecuteQuery();

                try
                {
                    xmlTextWriter.WriteStartElement(ExportStrings.bbc());
                    xmlTextWriter.WriteAttributeString(ExportStrings.ato(), group.LoginName);
                    // The type attribute gets a fixed value that differs from the one written for
                    // AD groups, so a reader of the XML can tell the two apart.
                    xmlTextWriter.WriteAttributeString(ExportStrings.atz(), ExportStrings.bbj());
                    xmlTextWriter.WriteAttributeString(ExportStrings.abl(), group.Id.ToString());
                    xmlTextWriter.WriteAttributeString(ExportStrings.bbk(), group.OwnerTitle);
                    try
                    {
                        xmlTextWriter.WriteStartElement(ExportStrings.bbf());

                        foreach (var groupMember in group.Users)
                        {
                            WriteUserElement(xmlTextWriter, groupMember.LoginName, groupMember.Id.ToString());
                        }
                    }
                    catch (Exception userExp)
                    {
                        // A failure while listing users is logged against the role member's login
                        // name; the group element itself is still closed and kept.
                        ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbr(), userExp.Message + "->" + role.Member.LoginName);
                    }
                    finally
                    {
                        xmlTextWriter.WriteEndElement();
                    }
                }
                catch (Exception permissionExp)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbs(), permissionExp.Message + "->" + role.Member.LoginName);
                }
                finally
                {
                    xmlTextWriter.WriteEndElement();
                }
            }
            catch (Exception ex)
            {
                // When fetching the group fails, no element is started, and the member's login
                // name is recorded in ExportedFiles so that it appears in the summary.
                ExportedFiles.Add(role.Member.LoginName);
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbo(), ex.Message + "->" + role.Member.LoginName);
            }
        }
        /// <summary>
        /// Remoting variant used by ExportPermissionsToXml: it looks the group up by principal name
        /// and writes the same element layout as the client-object-model variant.
        /// </summary>
        private void WriteSharePointGroup(DocumentEntry templateListInformation, XmlTextWriter xmlTextWriter, string _principalName)
        {
            try
            {
                // If GetGroup throws, nothing is written and the outer catch records the name in
                // ExportedFiles.
                var group = templateListInformation.GetWeb().GetGroup(_principalName);
                try
                {
                    xmlTextWriter.WriteStartElement(ExportStrings.bbc());
                    xmlTextWriter.WriteAttributeString(ExportStrings.ato(), group.GetName());
                    xmlTextWriter.WriteAttributeString(ExportStrings.atz(), ExportStrings.bbj());
                    xmlTextWriter.WriteAttributeString(ExportStrings.abl(), group.GetId().ToString());
                    xmlTextWriter.WriteAttributeString(ExportStrings.bbk(), group.GetOwnerTitle());
                    try
                    {
                        // The inner finally closes this members element; the outer finally then
                        // closes the group element, so both close in reverse order of opening.
                        xmlTextWriter.WriteStartElement(ExportStrings.bbf());

                        foreach (var user in group.GetUsers())
                        {
                            WriteUserElement(xmlTextWriter, user.GetLoginName(), user.GetId().ToString());
                        }
                    }
                    catch (Exception userExp)
                    {
                        ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbl(), userExp.Message + "->" + _principalName);
                    }
                    finally
                    {
                        xmlTextWriter.WriteEndElement();
                    }
                }
                catch (Exception permissionExp)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbn(), permissionExp.Message + "->" + _principalName);
                }
                finally
                {
                    xmlTextWriter.WriteEndElement();
                }
            }
            catch (Exception ex)
            {
                ExportedFiles.Add(_principalName);
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbo(), ex.Message + "->" + _principalName);
            }
        }

        private void WriteAdGroup(XmlTextWriter xmlTextWriter, string _principalName)
        {
            string _principalSamAccountName = string.Empty, _username = string.Empty;
            PrincipalContext _principalContext = null;

            try
            {
                if (_principalName.Contains(@"\"))
                {
                    var _split = _principalName.Split('\\');
                    _principalSamAccountName = _split[0];
                }
                else if (_principalName.Contains(@"@"))
                {
                    var _split1 = _principalName.Split('@');
                    _principalSamAccountName = _split1[1];
                }
                else
                {
                    _principalSamAccountName = _principalName;
                }

                // Without loaded directory settings, the group cannot be looked up and is only
                // recorded as skipped.
                if (DirectorySettings != null)
                {
                    // Selects every credential entry whose Username equals the extracted part.
                    // Each match is queried in turn, so a group found through two entries is
                    // written twice.
                    var _So = (from _user in DirectorySettings.ActiveDirectoryCredential.Cast<ADCredentialsInformaitons>()
                               where _user.Username == _principalSamAccountName
                               select _user).ToList();

                    if (_So.Count > 0)
                    {

                        foreach (ADCredentialsInformaitons _credentials in _So)
                        {
                            try
                            {
                                var _networkCredentials = (NetworkCredential)CredentialResolver.GetCredential(_credentials.ProfileName);

                                // Strips a domain prefix from the profile name for the bind user,
                                // so "DOMAIN\svc" binds as "svc"; the password comes from the
                                // resolved credential.
                                if (_credentials.ProfileName.Contains(@"\"))
                                {
                                    _username = _credentials.ProfileName.Split('\\')[1];
                                }
                                else
                                {
                                    _username = _credentials.ProfileName;
                                }

                                // With SSL the overload that takes options is used, with a null
                                // container and the secure socket layer option.
                                if (_credentials.SSLValue)
                                    _principalContext = new PrincipalContext(ContextType.Domain, _credentials.ServerName, null, ContextOptions.SecureSocketLayer, _username, _networkCredentials.Password);
                                else
                                    _principalContext = new PrincipalContext(ContextType.Domain, _credentials.ServerName, _username, _networkCredentials.Password);

                                // The lookup uses the full principal name, not the extracted part
                                // that was used to pick the credentials.
                                var _group = GroupPrincipal.FindByIdentity(_principalContext, IdentityType.SamAccountName, _principalName);

                                if (_group != null)
                                {
                                    // LogBuffer is reset for each top-level group, so SID
                                    // de-duplication covers only the expansion tree of this one
                                    // group.
                                    LogBuffer = new StringBuilder();

                                    WriteGroupElement(xmlTextWriter, _group, _principalName);
                                }
                                else
                                {
                                    SkippedFiles.Add(_principalName);
                                }
                            }
                            catch (Exception _ex)
                            {
                                ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbb(), _ex.Message);
                                // A failure with one credential entry is logged and the next
                                // matching entry is tried.
                                continue;
                            }
                        }
                    }
                    else
                    {
                        // With no matching entry, the lookup binds to the domain of the current
                        // machine using the current process identity.
                        try
                        {
                            using (_principalContext = new PrincipalContext(ContextType.Domain))
                            {
                                var _group = GroupPrincipal.FindByIdentity(_principalContext, IdentityType.SamAccountName, _principalName);

                                if (_group != null)
                                {
                                    // Local-scope groups are neither written nor added to
                                    // SkippedFiles here; WriteGroupElement applies the same check
                                    // again.
                                    if (!_group.GroupScope.HasValue || (int)_group.GroupScope != (int)GroupScope.Local)
                                    {
                                        LogBuffer = new StringBuilder();

                                        WriteGroupElement(xmlTextWriter, _group, _principalName);
                                    }
                                }
                                else
                                {
                                    SkippedFiles.Add(_principalName);
                                }
                            }
                        }
                        catch (Exception _ex)
                        {
                            // Any failure in the default-domain lookup marks the group as skipped
                            // as well as logging the message.
                            SkippedFiles.Add(_principalName);
                            ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbb(), _ex.Message);
                        }
                    }
                }
                else
                {
                    SkippedFiles.Add(_principalName);
                }
            }
            catch (Exception _ex)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbb(), _ex.Message);
            }
            finally
            {
                // Disposes the last context created in the credential loop; in the fallback branch
                // the using block has already disposed it.
                if (_principalContext != null)
                    _principalContext.Dispose();
            }
        }

        /// <summary>
        /// Writes a members element for an AD group. Group members recurse through
        /// WriteGroupElement, and every other member becomes a leaf element with name, SID, display
        /// name, account name and UPN; the finally block always closes the members element.
        /// </summary>
        private void WriteGroupMembers(XmlTextWriter _xmlTextWriter, PrincipalSearchResult<Principal> _ADGroupMembers)
        {
            try
            {
                _xmlTextWriter.WriteStartElement(ExportStrings.bbf());

                // Members are written in descending name order.
                foreach (var member in _ADGroupMembers.OrderBy(o => o.Name).Reverse())
                {
                    try
                    {
                        // Members whose structural object class matches the group class, compared
                        // without regard to case, are treated as groups and cast to
                        // GroupPrincipal.
                        if (String.Equals(member.StructuralObjectClass, ExportStrings.bbg(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            var _group = (GroupPrincipal)member;

                            // If the group was already written, skip it.
                            if (LogBuffer.ToString().Contains(_group.Sid.ToString()))
                            {
                                ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbh(), member.Name);
                                // Only this member is skipped; the remaining members are still
                                // written. LogBuffer holds the SIDs of groups already expanded,
                                // which keeps a group that contains itself from recursing forever.
                                continue;
                            }

                            // The SID is recorded with a separator before recursing, so any nested
                            // reference back to this group is caught by the check above. That
                            // check is a substring search over the whole buffer.
                            LogBuffer.Append(_group.Sid.ToString() + ExportStrings.apa());

                            // Recursion passes the member's own name, so nested group elements are
                            // named after the member rather than the top-level principal.
                            WriteGroupElement(_xmlTextWriter, member, member.Name);
                        }
                        else
                        {
                            // Leaf element for a non-group member; if its SID is null, ToString
                            // throws and the per-member catch logs the error and moves to the next
                            // member.
                            _xmlTextWriter.WriteStartElement(ExportStrings.bav());
                            _xmlTextWriter.WriteAttributeString(ExportStrings.ato(), member.Name);
                            _xmlTextWriter.WriteAttributeString(ExportStrings.baw(), member.Sid.ToString());
                            _xmlTextWriter.WriteAttributeString(ExportStrings.bax(), member.DisplayName);
                            _xmlTextWriter.WriteAttributeString(ExportStrings.bay(), member.SamAccountName);
                            _xmlTextWriter.WriteAttributeString(ExportStrings.baz(), member.UserPrincipalName);


                            _xmlTextWriter.WriteEndElement();
                        }
                    }
                    catch (Exception _ex)
                    {
                        // A per-member failure is logged and the loop continues with the remaining
                        // members.
                        ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbi(), _ex.Message);
                        continue;
                    }
                }
            }
            catch (Exception _ex)
            {
                // Catches failures outside the per-member handling, such as an error while
                // enumerating the search result.
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbi(), _ex.Message);
            }
            finally
            {
                _xmlTextWriter.WriteEndElement();
            }
        }
        /// <summary>
        /// Writes a group element and its members for an AD group. The cast assumes a
        /// GroupPrincipal, which holds for both callers: WriteAdGroup passes a found
        /// GroupPrincipal, and WriteGroupMembers calls it only after the class check. A local-scope
        /// group produces no element at all.
        /// </summary>
        private void WriteGroupElement(XmlTextWriter _xmlTextWriter, Principal _principal, string _name)
        {
            var _group = (GroupPrincipal)_principal;

            //If Groupscope is local no need to export that group. Just the name is enough for the Unique Permission Level access
            //similar to Microsoft Behaviour in SharePoint like Built-in groups.

            if ((!_group.GroupScope.HasValue || (int)_group.GroupScope != (int)GroupScope.Local))
            {
                try
                {
                    _xmlTextWriter.WriteStartElement(ExportStrings.bbc());
                    _xmlTextWriter.WriteAttributeString(ExportStrings.ato(), _name);
                    _xmlTextWriter.WriteAttributeString(ExportStrings.baw(), _group.Sid.ToString());

                    _xmlTextWriter.WriteAttributeString(ExportStrings.bax(), _group.DisplayName);
                    _xmlTextWriter.WriteAttributeString(ExportStrings.bay(), _group.SamAccountName);
                    _xmlTextWriter.WriteAttributeString(ExportStrings.baz(), _group.UserPrincipalName);
                    // The type attribute marks this element as an AD group, unlike the fixed value
                    // used for SharePoint groups.
                    _xmlTextWriter.WriteAttributeString(ExportStrings.atz(), ExportStrings.bbd());

                    // GetMembers without arguments returns direct members only; nested groups are
                    // expanded by the recursion through WriteGroupMembers instead.
                    PrincipalSearchResult<Principal> _ADGroupMembers = _group.GetMembers();

                    WriteGroupMembers(_xmlTextWriter, _ADGroupMembers);
                }
                catch (Exception _ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbe(), _ex.Message);
                }
                finally
                {
                    // Closes the group element after WriteGroupMembers has closed its members
                    // element, even when writing the attributes failed.
                    _xmlTextWriter.WriteEndElement();
                }
            }
        }
        /// <summary>
        /// Writes a user element that always carries the name and SharePoint id, and adds SID,
        /// display name, account name and UPN when the name is found in AD. The text before a "|"
        /// is removed from both the extracted part and the name: "prefix|DOMAIN\jdoe" gives
        /// "prefix|DOMAIN" and then "DOMAIN", and the name becomes "DOMAIN\jdoe".
        /// </summary>
        private void WriteUserElement(XmlTextWriter xmlTextWriter, string _principalName, string principalId)
        {
            string _principalSamAccountName = string.Empty, username = string.Empty;
            PrincipalContext _principalContext = null;
            try
            {
                if (_principalName.Contains(@"\"))
                {
                    var _split = _principalName.Split('\\');
                    _principalSamAccountName = _split[0];
                }
                else if (_principalName.Contains(@"@"))
                {
                    var _split1 = _principalName.Split('@');
                    _principalSamAccountName = _split1[1];
                }
                else
                {
                    _principalSamAccountName = _principalName;
                }

                if (_principalSamAccountName.Contains(@"|"))
                {
                    _principalSamAccountName = _principalSamAccountName.Substring(_principalSamAccountName.IndexOf(@"|") + 1);
                }

                //Extra Fix to split _principalName based on | symbol from SharePoint to AD
                if (_principalName.Contains(@"|"))
                {
                    _principalName = _principalName.Substring(_principalName.IndexOf(@"|") + 1);
                }

                // The element is opened before any lookup, so the AD attributes written later
                // belong to it; the name and id appear whether or not AD resolves the user.
                xmlTextWriter.WriteStartElement(ExportStrings.bav());
                xmlTextWriter.WriteAttributeString(ExportStrings.ato(), _principalName);
                xmlTextWriter.WriteAttributeString(ExportStrings.abl(), principalId);

                if (DirectorySettings != null)
                {
                    var _So = (from _user in DirectorySettings.ActiveDirectoryCredential.Cast<ADCredentialsInformaitons>()
                               where _user.Username == _principalSamAccountName
                               select _user).ToList();

                    // As in WriteAdGroup, every credential entry matching the extracted part is
                    // tried; a miss adds the name to SkippedFiles and a failure is logged.
                    if (_So.Count > 0)
                    {

                        foreach (ADCredentialsInformaitons _credentials in _So)
                        {
                            try
                            {
                                var _networkCredentials = (NetworkCredential)CredentialResolver.GetCredential(_credentials.ProfileName);

                                if (_credentials.ProfileName.Contains(@"\"))
                                {
                                    username = _credentials.ProfileName.Split('\\')[1];
                                }
                                else
                                {
                                    username = _credentials.ProfileName;
                                }

                                if (_credentials.SSLValue)
                                    _principalContext = new PrincipalContext(ContextType.Domain, _credentials.ServerName, null, ContextOptions.SecureSocketLayer, username, _networkCredentials.Password);
                                else
                                    _principalContext = new PrincipalContext(ContextType.Domain, _credentials.ServerName, username, _networkCredentials.Password);

                                // Principal.FindByIdentity is not limited to users, so any
                                // principal type with this account name supplies the attributes.
                                var _principal = Principal.FindByIdentity(_principalContext, IdentityType.SamAccountName, _principalName);

                                if (_principal != null)
                                {
                                    xmlTextWriter.WriteAttributeString(ExportStrings.baw(), _principal.Sid.ToString());
                                    xmlTextWriter.WriteAttributeString(ExportStrings.bax(), _principal.DisplayName);
                                    xmlTextWriter.WriteAttributeString(ExportStrings.bay(), _principal.SamAccountName);
                                    xmlTextWriter.WriteAttributeString(ExportStrings.baz(), _principal.UserPrincipalName);
                                }
                                else
                                {
                                    SkippedFiles.Add(_principalName);
                                }
                            }
                            catch (Exception _ex)
                            {
                                ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbb(), _ex.Message);
                            }
                        }
                    }
                    else
                    {
                        try
                        {
                            // With no matching credential entry, the lookup uses the current
                            // machine's domain and the process identity; the using block disposes
                            // the context.
                            using (_principalContext = new PrincipalContext(ContextType.Domain))
                            {
                                var _principal = Principal.FindByIdentity(_principalContext, IdentityType.SamAccountName, _principalName);

                                if (_principal != null)
                                {
                                    xmlTextWriter.WriteAttributeString(ExportStrings.baw(), _principal.Sid.ToString());
                                    xmlTextWriter.WriteAttributeString(ExportStrings.bax(), _principal.DisplayName);
                                    xmlTextWriter.WriteAttributeString(ExportStrings.bay(), _principal.SamAccountName);
                                    xmlTextWriter.WriteAttributeString(ExportStrings.baz(), _principal.UserPrincipalName);
                                }
                                else
                                {
                                    SkippedFiles.Add(_principalName);
                                }
                            }
                        }
                        catch (Exception _ex)
                        {
                            SkippedFiles.Add(_principalName);
                            ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbb(), _ex.Message);
                        }
                    }
                }
                else
                {
                    // Without directory settings, the element keeps only the name and id, and the
                    // name is recorded as skipped.
                    SkippedFiles.Add(_principalName);
                }

                // Closes the user element after whichever attributes were added.
                xmlTextWriter.WriteEndElement();
            }
            catch (Exception _ex)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bbb(), _ex.Message);
            }
            finally
            {
                if (_principalContext != null)
                    _principalContext.Dispose();
            }
        }
        /// <summary>
        /// Sets two flags for a batch, both defaulting to true. For version families at or above
        /// SharePointOfficeServer2010 they come from two permission-table entries parsed as
        /// integers, where a value above zero means true; for example, entries "3" and "0" give
        /// _hasPermission true and _isUnique false, and non-numeric text counts as 0.
        /// </summary>
        private void ReadSearchOptions(ExportBatch _listPermission, ref bool _hasPermission, ref bool _isUnique)
        {
            try
            {
                _hasPermission = true;
                _isUnique = true;

                if (ExportLicense != null && ExportLicense.GetSiteInfo().GetVersionFamily() >= SPVersionFamily.SharePointOfficeServer2010)
                {
                    if (_listPermission != null && _listPermission.GetPermissionTable() != null)
                    {
                        Hashtable _permissionsTable = _listPermission.GetPermissionTable();

                        int _viewlistitems = 0;
                        int _editlist = 0;
                        // A key missing from the Hashtable yields null, so ToString throws and the
                        // catch below resets both flags to true.
                        if (!int.TryParse(_permissionsTable[ExportStrings.bao()].ToString(), out _viewlistitems))
                        {
                            _viewlistitems = 0;
                        }
                        if (!int.TryParse(_permissionsTable[ExportStrings.bap()].ToString(), out _editlist))
                        {
                            _editlist = 0;
                        }

                        _isUnique = _editlist > 0;
                        _hasPermission = _viewlistitems > 0;

                        // Logs the batch title together with both derived flags.
                        ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.azn(), new object[] { _listPermission.GetTitle(), ExportStrings.baq(), _isUnique, ExportStrings.bar(), _hasPermission });

                    }

                }
                else
                {
                    // For lower version families, only SharePoint2010 with template type 108
                    // changes a flag: _isUnique becomes false and _hasPermission stays true.
                    if (ExportLicense != null && ExportLicense.GetSiteInfo().GetVersionFamily() == SPVersionFamily.SharePoint2010 && ExportConfig.GetTemplateType() == 108)
                    {
                        _isUnique = false;
                    }

                }
            }
            catch (Exception _ex)
            {
                // On any failure both flags go back to true, which matches the defaults set at the
                // start.
                _hasPermission = true;
                _isUnique = true;
                ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.bas(), _ex.Message);
            }
        }
    }
}
