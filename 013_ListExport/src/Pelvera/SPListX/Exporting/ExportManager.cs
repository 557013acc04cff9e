/*
 * Part of ExportManager that chooses which list views to export, turns role assignments into
 * delimited text, and writes SharePoint and Active Directory group membership as XML. View
 * selection checks the requested names against the list's non-hidden views and reports any that
 * are missing through the log and progress callbacks. The role formatters work over an already
 * loaded RoleAssignmentCollection and build strings from format constants. Group writing is
 * layered: writeRoleInformation loads a SharePoint group and passes each user to
 * WriteUserChildGroupTag. WriteADGroupInformation resolves an AD group through a matching stored
 * credential and recurses through nested groups, sharing ADCheckedMembersTestScript for visited
 * SIDs and ADCheckedMembers for names that could not be resolved. Most methods log exceptions and
 * return partial results rather than throwing.
 */
namespace Pelvera.SPListX.Exporting {
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Text;
    using System.Xml;
    using System.DirectoryServices.AccountManagement;
    using Microsoft.SharePoint.Client;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.SPListX;
    using Pelvera.SPListX.Exporting;
    using Pelvera.SPListX.Exporting.Model;
    using Pelvera.Windows.Application;
    using Principal = System.DirectoryServices.AccountManagement.Principal;
    public partial class ExportManager : ServiceManager, IExportService, IExportProgress {        
             
        /// <summary>
        /// Builds the list of views to export for the chosen option. The result follows the order
        /// that CurrentList.GetViews returns, not the order of the requested names. If anything
        /// throws, the error is logged and whatever was collected so far is returned, so a caller
        /// may get an empty or partial list.
        /// </summary>
        private List<CloudNine.ExportViewInformation> GetViews(ViewOptions.ExportViewOption option) {
            List<CloudNine.ExportViewInformation> viewList = new List<CloudNine.ExportViewInformation>();
            try {
               switch (option) {
                case ViewOptions.ExportViewOption.ExportDefaultView:
                    // Only the default view is taken here, and its hidden state is not checked,
                    // unlike the other two cases.
                    viewList.Add(CurrentList.GetViews().GetDefaultView());
                    break;
                case ViewOptions.ExportViewOption.ExportAllViews:
                    foreach (CloudNine.ExportViewInformation view in CurrentList.GetViews()) {
                        // Hidden views are skipped in both the all-views and selected-views cases.
                        if (!view.IsHidden()) {
                            viewList.Add(view);
                        }
                    }
                    break;
                case ViewOptions.ExportViewOption.ExportSelectedViews:
                        string message = string.Empty;
                        // The names of every non-hidden view are collected so that requested names
                        // absent from the list can be reported afterwards.
                        List<string> listofNamesInWeb = new List<string>();                        
                        foreach (CloudNine.ExportViewInformation view in CurrentList.GetViews()) {
                            if (!view.IsHidden()) {
                                 listofNamesInWeb.Add(view.GetName());                                
                                // Matching is case-insensitive, so a requested "sales" picks up a
                                // view named "Sales".
                                foreach (string viewName in ExportOptions.ViewOptions.ViewNames) {
                                    if (string.Equals(view.GetName(), viewName, StringComparison.InvariantCultureIgnoreCase)) {
                                        viewList.Add(view);
                                    }
                                }
                            }
                        }
				
                        // Example: with non-hidden views "All Items" and "Sales" and requested
                        // names "Sales" and "Archive", only "Archive" comes back as missing.
                        List<string> notexistinglist = CompareViewItems(listofNamesInWeb, ExportOptions.ViewOptions.ViewNames);
                        if (notexistinglist.Count>0)
                        {
                            message=DISPLAYNount;
                            StringBuilder sb = new StringBuilder();
                            // The foreach has no braces, so only the Append belongs to it. The
                            // line after it runs once, wrapping all the joined names in
                            // STATICListViewName after trailing commas are trimmed.
                            foreach (string listview in notexistinglist)
                                sb.Append( listview + SeperatorCamma);                          
                                
                                message = message + STATICListViewName +  sb.ToString().TrimEnd(',') + STATICListViewName;                            
                            
                            message += NOTExistAlert;
                            ParametersValue = message;
                        }
                        // This also fires when ParametersValue already held text before this call,
                        // even if no names are missing.
                        if (!string.IsNullOrEmpty(ParametersValue))
                        {
                            // The Log* members are shared state that WriteLogEntry reads, so all
                            // of them must be set before it is called.
                            LogListName = CurrentList.GetName();
                            LogStatusCode = 1;
                            LogSourceUrl = CurrentList.GetTitle();
                            LogItemTitle = CurrentList.GetTitle();
                            LogEventType = 1;
                            LogMessage = ParametersValue;
                            LogDetails = ListLabel + CurrentList.GetTitle() + STATICListViewName;
                            WriteLogEntry();
                            LogMessage = ParametersValue;
                            UpdateProgress(LogItemTitle, ProgressStatus, 0d, 0d, 0d, 0d);
                            // Cleared after logging so that the message is not reported again for
                            // a later list.
                            ParametersValue = string.Empty;
                        }
                        break;
                }
            } catch (Exception ex) {
                CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ThmbetDataExceptionfromMessage, ex.Message);
            }
            return viewList;
        }

        /// <summary>
        /// Exposes ParametersValue, which GetViews fills with the missing-views message and empties
        /// again once it has been logged.
        /// </summary>
        public string _Parameters {
            get { return ParametersValue; }
            set { ParametersValue = value; }
        }
        /// <summary>
        /// Returns each requested name that has no match among the list's view names, comparing
        /// trimmed text case-insensitively. Names keep their own spelling and order in the result,
        /// and a missing name requested twice appears twice. On an exception, the names found so
        /// far are returned.
        /// </summary>
        private List<string> CompareViewItems(List<string> webviewlist, List<string> lsitviewnames)
        {
            List<string> misingViewNames = new List<string>();
            try
            {
                bool contains;
                foreach (string listviewname in lsitviewnames)
                {
                    contains = false;
                    foreach (string webview in webviewlist)
                    {
                        if (string.Equals(webview.Trim(), listviewname.Trim(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            contains = true;                            
                        }
                    }
                    if (!contains)
                        misingViewNames.Add(listviewname);
                }
            } catch (Exception ex)
            {
                CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ThmbetCompareViewNames, ex.Message);
            }            
            return misingViewNames;
        }
        /// <summary>
        /// Strips every character that Path.GetInvalidFileNameChars reports, so on Windows "Q1/Q2:
        /// report" becomes "Q1Q2 report". A null name gives an empty string because StringBuilder
        /// accepts null. On failure the empty default is returned.
        /// </summary>
        public static string ModifyFileName(string filename)
        {
            string defaultfilename = string.Empty;
            try
            {
                StringBuilder sb = new StringBuilder(filename);
                foreach (char c in Path.GetInvalidFileNameChars())
                {
                    sb.Replace(c.ToString(), "");
                }                
                defaultfilename = sb.ToString();
            } catch (Exception ex)
            {
                CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ThmbetInvalidFileNameexceptionMessage, ex.Message);
            }
            return defaultfilename;
        }
        /// <summary>
        /// Groups the assignments by permission level. The first loop records each member login's
        /// bound role names and collects the distinct role names in first-seen order; the second
        /// loop emits one entry per role listing every member that holds it. Example: A with Read
        /// and Edit and B with Read gives Read with A and B, then Edit with A. A login seen twice
        /// makes Dictionary.Add throw, which is logged, and an empty string is returned because
        /// exportString is only built in the second loop.
        /// </summary>
        private string GetRoleCollectionFormat(Microsoft.SharePoint.Client.RoleAssignmentCollection roleCollection)
        {
            Dictionary<string, List<string>> memberAdDictionary = new Dictionary<string, List<string>>();
            List<string> roleDefinitons = new List<string>();
            string memberList = string.Empty;
            string exportString = string.Empty;
            try
            {
                foreach (RoleAssignment item in roleCollection)
                {
                    var roles = new List<string>();
                    foreach (var roleAssignment in item.RoleDefinitionBindings)
                    {
                        if (!roleDefinitons.Contains(roleAssignment.Name))
                            roleDefinitons.Add(roleAssignment.Name);
                        roles.Add(roleAssignment.Name);
                    }
                    memberAdDictionary.Add(item.Member.LoginName, roles);
                }
                foreach (string role in roleDefinitons)
                {
                    foreach (KeyValuePair<string, List<string>> keyPair in memberAdDictionary)
                    {
                        // ContextRead appends one login to the running list. The leading comma
                        // left by the first append is trimmed when the entry is formatted below.
                        if (keyPair.Value.Contains(role))
                            memberList = string.Format(ContextRead, memberList, keyPair.Key);
                    }
                    exportString = string.Format(TxtContentCount, exportString, role, memberList.TrimStart(','));
                    // Reset so that the next role starts its own member list.
                    memberList = string.Empty;
                }
            }
            catch (Exception ex) {
                CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, RoleexportMessage, ex.Message);
            }
            finally { memberAdDictionary.Clear(); roleDefinitons.Clear(); }
            return exportString.TrimEnd(';');
        }
        /// <summary>
        /// Produces one entry per assignment rather than per role. Each entry holds the member
        /// login, with any text up to and including the first HashTag removed, and its role names
        /// joined through ContentView with trailing commas trimmed. Entries are joined through
        /// StringWrite, and trailing semicolons are removed from the whole string. On an exception,
        /// the entries built so far are returned.
        /// </summary>
        private string GetRoleCollectionFormatSeperate(Microsoft.SharePoint.Client.RoleAssignmentCollection roleCollection)
        {
            StringBuilder roleCollectionBuilder = new StringBuilder();
            try
            {
                string member;
                string roleDefinitions;
                foreach (RoleAssignment item in roleCollection)
                {
                    member = string.Format(CursorControl, item.Member.LoginName);
                    if(member.Contains(HashTag))
						{
							member=member.Substring(member.IndexOf(HashTag)+1);
						}
                    roleDefinitions = string.Empty;
                    foreach (var roleDefinition in item.RoleDefinitionBindings)
                    {
                        roleDefinitions = string.Format(ContentView, roleDefinitions, roleDefinition.Name);
                    }
                    roleCollectionBuilder.AppendFormat(StringWrite, member, roleDefinitions.TrimEnd(','));
                }
            }
            catch (Exception ex) {
                CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, RoleexportMessage, ex.Message);
            }
            return roleCollectionBuilder.ToString().TrimEnd(';');
        }

        /// <summary>
        /// Writes one SharePoint group as an element with its login, id and owner, plus a child
        /// element that holds each of its users via WriteUserChildGroupTag. The group is fetched by
        /// the member id, with a separate ExecuteQuery round trip on every call. If the fetch
        /// fails, the login is added to IgnoreInvalid and nothing is written. The nested finally
        /// blocks close each element that was opened, so the XML stays balanced even when writing
        /// the users fails.
        /// </summary>
        private void writeRoleInformation(XmlTextWriter xmlWriter, RoleAssignment item, ClientContext clientContext, GroupCollection groupCollection)
        {
            try
            {
                Group group = groupCollection.GetById(item.Member.Id);
                // Only the listed properties are requested, and they must be loaded by
                // ExecuteQuery before they are read below.
                clientContext.Load(group, g => g.LoginName, g => g.Id, g => g.OwnerTitle, g => g.Users);
                clientContext.ExecuteQuery();
                try
                {
                    xmlWriter.WriteStartElement(MemberIDCondition);
                    xmlWriter.WriteAttributeString(AccountW, group.LoginName);
                    // The AD group writer sets this same attribute to RecordFlag instead, so the
                    // two kinds of group element carry different values here.
                    xmlWriter.WriteAttributeString(FileConditionCount, XmlnsField);
                    xmlWriter.WriteAttributeString(HintDiv, group.Id.ToString());
                    xmlWriter.WriteAttributeString(PCOManager, group.OwnerTitle);
                    try
                    {
                        xmlWriter.WriteStartElement(TreeSelector);
                        foreach (var user in group.Users)
                        {
                            WriteUserChildGroupTag(xmlWriter, user.LoginName, user.Id.ToString());
                        }
                    }
                    catch (Exception ex) {
                        CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, UserexportMessage, string.Concat(ex.Message, RuntimeNum, item.Member.LoginName));
                    }
                    finally { xmlWriter.WriteEndElement(); }
                }
                catch (Exception ex) {
                    CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ActiveexportMessage, string.Concat(ex.Message, RuntimeNum, item.Member.LoginName));
                }
                finally { xmlWriter.WriteEndElement(); }
            }
            catch (Exception ex)
            {
                IgnoreInvalid.Add(item.Member.LoginName);
                CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ConstantView, string.Concat(ex.Message, RuntimeNum, item.Member.LoginName));
            }
        }

        /// <summary>
        /// Resolves an Active Directory group from its SharePoint login and writes it with its
        /// nested members. The host part of the login picks the stored credentials: "CORP\Sales"
        /// gives "CORP", a login split at '@' gives the text after it, and any other login is used
        /// whole. Logins that cannot be resolved go into ADCheckedMembers instead of the XML, as do
        /// all logins when ConnectionOptions is null.
        /// </summary>
        private void WriteADGroupInformation(XmlTextWriter xmlWriter, string groupLoginName)
        {
            string hostserver; PrincipalContext adGroup = null;
            try
            {
                string[] serverDetails; string[] userAccount;
                List<ADCredentialsInformaitons> crdForSearch;
                System.Net.NetworkCredential originalAdCredentials; string[] account1;
                GroupPrincipal groupPrincipal, groupPrincipal1;
                hostserver = string.Empty;
                if (groupLoginName.Contains(BackslashDelimter))
                {
                    serverDetails = groupLoginName.Split('\\');
                    hostserver = serverDetails[0];
                }
                else if (groupLoginName.Contains(DomainClaim))
                {
                    userAccount = groupLoginName.Split('@');
                    hostserver = userAccount[1];
                }
                else
                {
                    hostserver = groupLoginName;
                }
                if (ConnectionOptions != null)
                {
                    // Credentials are matched when ServerName is exactly equal to the derived
                    // host, with a case-sensitive comparison.
                    crdForSearch = ConnectionOptions.ActiveDirectoryCredential.Cast<ADCredentialsInformaitons>().Where(x => x.ServerName == hostserver).ToList();
                    if (crdForSearch.Count > 0)
                    {
                        // Every matching credential is tried in turn, and the loop does not stop
                        // after a successful lookup.
                        foreach (var crd in crdForSearch)
                        {
                            try
                            {
                                originalAdCredentials = (System.Net.NetworkCredential)ProfileDetail.GetProfileInformation(crd.ProfileName);
                                // hostserver is reused here as the user name for the bind. It
                                // takes the part of ProfileName after the backslash, or the whole
                                // ProfileName if there is none.
                                if (crd.ProfileName.Contains(BackslashDelimter))
                                {
                                    account1 = crd.ProfileName.Split('\\');
                                    hostserver = account1[1];
                                }
                                else
                                {
                                    hostserver = crd.ProfileName;
                                }
                                if (crd.SSLValue)
                                {
                                    adGroup = new PrincipalContext(ContextType.Domain, crd.ServerName, null, ContextOptions.SecureSocketLayer, hostserver, originalAdCredentials.Password);
                                }
                                else
                                {
                                    adGroup = new PrincipalContext(ContextType.Domain, crd.ServerName, hostserver, originalAdCredentials.Password);
                                }
                                // The lookup passes the full login as the SamAccountName,
                                // including any domain prefix.
                                groupPrincipal = GroupPrincipal.FindByIdentity(adGroup, IdentityType.SamAccountName, groupLoginName);
                                if (groupPrincipal != null)
                                {
                                    // A fresh SID record for each top-level group means the
                                    // recursive writer skips only the groups already visited under
                                    // this root.
                                    ADCheckedMembersTestScript = new StringBuilder();
                                    WriteADGroupInformation(xmlWriter, groupPrincipal, groupLoginName);
                                }
                                else
                                {
                                    ADCheckedMembers.Add(groupLoginName);
                                }
                            }
                            catch (Exception ex) { CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ThmbetCredentialsNotAvailable, ex.Message); }
                        }
                    }
                    else
                    {
                        // With no stored credential for the host, the default domain is used with
                        // the credentials of the current security context.
                        try
                        {
                            using (adGroup = new PrincipalContext(ContextType.Domain))
                            {
                                groupPrincipal1 = GroupPrincipal.FindByIdentity(adGroup, IdentityType.SamAccountName, groupLoginName);
                                if (groupPrincipal1 != null)
                                {
                                    // Local-scope groups are skipped here, and the writer overload
                                    // also checks the scope itself.
                                    if (groupPrincipal1.GroupScope != GroupScope.Local)
                                    {
                                        ADCheckedMembersTestScript = new StringBuilder();
                                        WriteADGroupInformation(xmlWriter, groupPrincipal1, groupLoginName);
                                    }
                                }
                                else
                                { ADCheckedMembers.Add(groupLoginName); }
                            }
                        }
                        catch (Exception ex) { ADCheckedMembers.Add(groupLoginName); CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ThmbetCredentialsNotAvailable, ex.Message); }
                    }
                }
                else
                {
                    ADCheckedMembers.Add(groupLoginName);
                }
            }
            catch (Exception ex) { CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ThmbetCredentialsNotAvailable, ex.Message); } finally { if (adGroup != null) { adGroup.Dispose(); } }
        }
        /// <summary>
        /// Writes a child container for the members of one AD group. Members are sorted by
        /// StructuralObjectClass in descending order, so among the standard classes "user" entries
        /// come before "group" entries. Members whose class matches PrincipCount are treated as
        /// groups and recursed into through WriteADGroupInformation, which calls back here, so the
        /// two methods are mutually recursive. Every other member becomes a leaf element with its
        /// name, SID, display name, SAM name and UPN. A failure on one member is logged and the
        /// loop moves on, and the finally block closes the container.
        /// </summary>
        private void WriteADGroupInformationChildInformation(XmlTextWriter xmlWriter, PrincipalSearchResult<Principal> groupPrincipal)
        {
            try
            {
                xmlWriter.WriteStartElement(TreeSelector);
                foreach (Principal principal in groupPrincipal.OrderBy(x => x.StructuralObjectClass).Reverse())
                {
                    try
                    {
                        if (string.Equals(principal.StructuralObjectClass, PrincipCount, StringComparison.InvariantCultureIgnoreCase))
                        {
                            GroupPrincipal gPrincipal = (GroupPrincipal)principal;
                            // A group whose SID is already recorded is skipped. The remaining
                            // members are still written.
                            if (ADCheckedMembersTestScript.ToString().Contains(gPrincipal.Sid.ToString()))
                            { CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ThmbetAlreadyCheckedgroup, principal.Name); continue; }
                            // The SID is recorded before recursing, so a group reached again
                            // through a membership cycle is written once and then skipped.
                            // Contains is a substring test on the joined SIDs.
                            ADCheckedMembersTestScript.Append(gPrincipal.Sid.ToString() + Delimitter);
                            WriteADGroupInformation(xmlWriter, principal, principal.Name);
                        }
                        else
                        {
                            xmlWriter.WriteStartElement(AnonymousGroup);
                            xmlWriter.WriteAttributeString(AccountW, principal.Name);
                            xmlWriter.WriteAttributeString(AccountSIDAttribute, principal.Sid.ToString());
                            xmlWriter.WriteAttributeString(AccountDisplayNameAttribute, principal.DisplayName);
                            xmlWriter.WriteAttributeString(AccountNameAttribute, principal.SamAccountName);
                            xmlWriter.WriteAttributeString(UPAttribute, principal.UserPrincipalName);
                            xmlWriter.WriteEndElement();
                        }
                    }
                    catch (Exception ex) { CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ThmbetADGroupInformationChildInformation, ex.Message); }
                }
            }
            catch (Exception ex) { CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ThmbetADGroupInformationChildInformation, ex.Message); } finally { xmlWriter.WriteEndElement(); }
        }
        /// <summary>
        /// Writes one AD group element with its identity attributes and its member tree. The cast
        /// sits outside the try, so a principal that is not a group throws to the caller, whose
        /// handler logs it. A Local-scope group produces no element at all.
        /// </summary>
        private void WriteADGroupInformation(XmlTextWriter xmlWriter, Principal principal, string rootLoginName)
        {
            GroupPrincipal gPrincipal = (GroupPrincipal)principal;
            if (gPrincipal.GroupScope != GroupScope.Local)
            {
                try
                {
                    xmlWriter.WriteStartElement(MemberIDCondition);
                    xmlWriter.WriteAttributeString(AccountW, rootLoginName);
                    xmlWriter.WriteAttributeString(AccountSIDAttribute, gPrincipal.Sid.ToString());
                    xmlWriter.WriteAttributeString(AccountDisplayNameAttribute, gPrincipal.DisplayName);
                    xmlWriter.WriteAttributeString(AccountNameAttribute, gPrincipal.SamAccountName);
                    xmlWriter.WriteAttributeString(UPAttribute, gPrincipal.UserPrincipalName);
                    xmlWriter.WriteAttributeString(FileConditionCount, RecordFlag);
                    PrincipalSearchResult<Principal> groupInformaion = gPrincipal.GetMembers();
                    WriteADGroupInformationChildInformation(xmlWriter, groupInformaion);
                }
                catch (Exception ex) { CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ThmbetADGroupInformation, ex.Message); } finally { xmlWriter.WriteEndElement(); }
            }
        }
        /// <summary>
        /// Writes one user element for a SharePoint group member. When the account is found in
        /// Active Directory, its SID, display name, SAM name and UPN are added as attributes. The
        /// host is derived as in WriteADGroupInformation, then any text up to and including the
        /// first HashTag is dropped from both the host and the name. Unresolved names are added to
        /// ADCheckedMembers but still get an element carrying only the name and id.
        /// </summary>
        private void WriteUserChildGroupTag(XmlTextWriter xmlWriter, string principalName, string id)
        {
            string hostserver; PrincipalContext adGroup = null;
            try
            {
                string[] serverDetails; string[] userAccount;
                List<ADCredentialsInformaitons> crdForSearch;
                System.Net.NetworkCredential originalAdCredentials; string[] account1;
                Principal result, result1;
                hostserver = string.Empty;
                if (principalName.Contains(BackslashDelimter))
                {
                    serverDetails = principalName.Split('\\');
                    hostserver = serverDetails[0];
                }
                else if (principalName.Contains(DomainClaim))
                {
                    userAccount = principalName.Split('@');
                    hostserver = userAccount[1];
                }
                else
                {
                    hostserver = principalName;
                }
                // The host was split from the full login, so it can still carry the HashTag
                // prefix. It is cut here in the same way as the name below.
                if (hostserver.Contains(HashTag))
                {
                    hostserver = hostserver.Substring(hostserver.IndexOf(HashTag) + 1);
                }
                if (principalName.Contains(HashTag))
                {
                    principalName = principalName.Substring(principalName.IndexOf(HashTag) + 1);
                }
                // The element is opened before the lookups because the attributes found below are
                // added to it. It is closed only after all the lookups have run.
                xmlWriter.WriteStartElement(AnonymousGroup);
                xmlWriter.WriteAttributeString(AccountW, principalName);
                xmlWriter.WriteAttributeString(HintDiv, id);
                if (ConnectionOptions != null)
                {
                    crdForSearch = ConnectionOptions.ActiveDirectoryCredential.Cast<ADCredentialsInformaitons>().Where(x => x.ServerName == hostserver).ToList();
                    if (crdForSearch.Count > 0)
                    {
                        foreach (var crd in crdForSearch)
                        {
                            try
                            {
                                originalAdCredentials = (System.Net.NetworkCredential)ProfileDetail.GetProfileInformation(crd.ProfileName);
                                if (crd.ProfileName.Contains(BackslashDelimter))
                                {
                                    account1 = crd.ProfileName.Split('\\');
                                    hostserver = account1[1];
                                }
                                else
                                {
                                    hostserver = crd.ProfileName;
                                }
                                if (crd.SSLValue)
                                {
                                    adGroup = new PrincipalContext(ContextType.Domain, crd.ServerName, null, ContextOptions.SecureSocketLayer, hostserver, originalAdCredentials.Password);
                                }
                                else
                                {
                                    adGroup = new PrincipalContext(ContextType.Domain, crd.ServerName, hostserver, originalAdCredentials.Password);
                                }
                                result = Principal.FindByIdentity(adGroup, IdentityType.SamAccountName, principalName);
                                if (result != null)
                                {
                                    xmlWriter.WriteAttributeString(AccountSIDAttribute, result.Sid.ToString());
                                    xmlWriter.WriteAttributeString(AccountDisplayNameAttribute, result.DisplayName);
                                    xmlWriter.WriteAttributeString(AccountNameAttribute, result.SamAccountName);
                                    xmlWriter.WriteAttributeString(UPAttribute, result.UserPrincipalName);
                                }
                                else
                                {
                                    ADCheckedMembers.Add(principalName);
                                }
                            }
                            catch (Exception ex) { CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ThmbetCredentialsNotAvailable, ex.Message); }
                        }
                    }
                    else
                    {
                        try
                        {
                            using (adGroup = new PrincipalContext(ContextType.Domain))
                            {
                                result1 = Principal.FindByIdentity(adGroup, IdentityType.SamAccountName, principalName);
                                if (result1 != null)
                                {
                                    xmlWriter.WriteAttributeString(AccountSIDAttribute, result1.Sid.ToString());
                                    xmlWriter.WriteAttributeString(AccountDisplayNameAttribute, result1.DisplayName);
                                    xmlWriter.WriteAttributeString(AccountNameAttribute, result1.SamAccountName);
                                    xmlWriter.WriteAttributeString(UPAttribute, result1.UserPrincipalName);
                                }
                                else
                                    ADCheckedMembers.Add(principalName);
                            }
                        }
                        catch (Exception ex) { ADCheckedMembers.Add(principalName); CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ThmbetCredentialsNotAvailable, ex.Message); }
                    }
                }
                else { ADCheckedMembers.Add(principalName); }
                xmlWriter.WriteEndElement();
            }
            catch (Exception ex) { CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(GENENTPad, ThmbetCredentialsNotAvailable, ex.Message); } finally { if (adGroup != null) { adGroup.Dispose(); } }
        }
        /// <summary>
        /// Sets isUnique and isPromoted from the operation result. Both start true and stay true
        /// when the version is unknown or older than SharePoint 2010, except on a SharePoint 2007
        /// discussion board, which clears isPromoted. For 2010 and later, the ProgDisp and EditName
        /// entries of the decoded table are parsed as integers, and each flag is true only when its
        /// value is above zero; "0" or non-numeric text gives false.
        /// </summary>
        private void WritePermissionResult(CloudNine.SPListOperation sr, ref bool isUnique, ref bool isPromoted)
        {
            try
            {
                isUnique = true; isPromoted = true;
                if (CurrentInstanceVersion != null && CurrentInstanceVersion.GetVersionInfo().GetSPVersion() >= SPVersionFamily.SharePoint2010)
                {
                    if (sr != null && sr.DecodeResult() != null)
                    {
                        // DecodeResult is called again here after the null check above.
                        Hashtable exchange = sr.DecodeResult();
                        int uniqueByIndex = 0; int permissionLevelByIndex = 0;
                        // A missing key makes ToString throw, and the catch below then resets both
                        // flags to true.
                        if (!int.TryParse(exchange[ProgDisp].ToString(), out uniqueByIndex))
                            uniqueByIndex = 0;
                        if (!int.TryParse(exchange[EditName].ToString(), out permissionLevelByIndex))
                            permissionLevelByIndex = 0;
                        isPromoted = permissionLevelByIndex > 0;
                        isUnique = uniqueByIndex > 0;
                        CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(groupWriterTest, NoHeading, new object[] { sr.GetTitle(), LastLogged, isPromoted, RepeaterParam, isUnique });
                        exchange = null;
                    }
                }
                else if (CurrentInstanceVersion != null && CurrentInstanceVersion.GetVersionInfo().GetSPVersion() == SPVersionFamily.SharePoint2007 && CurrentList.GetBaseTemplate() == (int)ListTemplateType.DiscussionBoard)
                {
                    isPromoted = false;
                }
            }
            catch (Exception ex)
            {
                // On any failure both flags fall back to true, the same as their starting values.
                isUnique = true; isPromoted = true;
                CloudNine.AppCore.Core.AppCore.GetLogger().WriteToLog(groupWriterTest, NestedBorder, ex.Message);
            }
        }
    }
}
