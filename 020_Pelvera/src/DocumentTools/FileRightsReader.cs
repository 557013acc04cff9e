using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;
using System.DirectoryServices.AccountManagement;
using Pelvera.Windows.Application.Utility;
using System.Net;

namespace DocumentTools
{
    /// <summary>
    /// Works out an account's effective NTFS rights from the explicit and inherited access rules on
    /// a path; deny rules always beat allow rules.
    /// </summary>
    public class FileRightsReader
    {
        Network nw = new Network();

        #region Methods

        /// <summary>
        /// Rules come back keyed by SecurityIdentifier, so each IdentityReference.Value is a SID
        /// string. On failure the error is logged and a plain Exception carrying only the message
        /// is thrown.
        /// </summary>
        public AuthorizationRuleCollection GetAccessRuleCollection(string sPath)
        {
            AuthorizationRuleCollection collection = null;//our return type
            try
            {
                //determine whether we're working with a file or folder
                if (Directory.Exists(sPath))
                {
                    DirectorySecurity accessControl = Directory.GetAccessControl(sPath);
                    // true, true takes both explicit and inherited rules, which effective rights
                    // need.
                    collection = accessControl.GetAccessRules(true, true, typeof(SecurityIdentifier));
                }
                else
                {
                    FileSecurity security = File.GetAccessControl(sPath);
                    // We want to get all access rules
                    collection = security.GetAccessRules(true, true, typeof(SecurityIdentifier));
                }

            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("NTFSAttributeReader", "GetAuthorizationRuleCollection", ex.Message);
                throw new Exception(ex.Message);
            }
            return collection;
        }
        
        // This method returns the effective rights for the given account and path
        public FileSystemRights GetEffectiveRights(string filterName, string filePath, bool includeDomain)
        {
            try
            {
                // A null from a failed lookup makes the loop throw, which lands in the catch, so
                // any failure yields 0.
                FileSystemAccessRule[] allAccessRules = GetAccessRulesArray(filterName, filePath,includeDomain);
                
                FileSystemRights deniedRights = 0;
                FileSystemRights allowedRights = 0;

                for (int i = 0, n = allAccessRules.Length; i < n; i++)
                {
                    FileSystemAccessRule rule = allAccessRules[i];
                    if (rule.AccessControlType == AccessControlType.Deny)
                    {
                        deniedRights |= rule.FileSystemRights;
                    }
                    else
                    {
                        allowedRights |= rule.FileSystemRights;
                    }
                }

                // Same as allowed & ~denied: deny removes bits whatever the rule order. Example:
                // allowed 0111, denied 0010 gives 0111 ^ 0010 = 0101.
                FileSystemRights effectiveRights = (allowedRights | deniedRights) ^ deniedRights;
                return effectiveRights;
            }
            catch (Exception expObj)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("FileRights", "GetEffectiveRights", expObj.Message);
            }
            // 0 means no rights and is also the result of any error, so callers cannot tell the
            // two apart.
            return 0;
        }
        FileSystemAccessRule[] GetAccessRulesArray(string filterName, string filePath, bool includeDomain)
        {
            try
            {
                AuthorizationRuleCollection authorizationRules = GetAccessRuleCollection(filePath);                
                // Match on the identity string alone. Because rules carry SIDs, filterName must be
                // a SID string to match anything.
                if (includeDomain)
                {
                    return (from FileSystemAccessRule rule in authorizationRules
                            where string.Equals(filterName.Trim(), rule.IdentityReference.Value.Trim(), StringComparison.InvariantCultureIgnoreCase)
                            select rule).ToArray();
                }               
                // Otherwise a rule applies if it names the account's own SID or any of its group
                // SIDs. Contains compares case-sensitively.
                string[] identities = GetIdentities(filterName);
                
                return (from FileSystemAccessRule rule in authorizationRules where identities.Contains(rule.IdentityReference.Value) select rule).ToArray();
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("FileRights", "GetAccessRulesArray", ex.Message);
            }
            return null;
        }

        /// <summary>
        /// Tries sAMAccountName, display name, then e-mail for a user, then sAMAccountName and
        /// display name for a group. The first hit wins; if none match, ApplicationException is
        /// thrown.
        /// </summary>
        string[] GetIdentities(string userName)
        {
            PrincipalContext contextObj = new PrincipalContext(System.DirectoryServices.AccountManagement.ContextType.ApplicationDirectory);
            GroupPrincipal groupPrincipalObj = null;
            PrincipalSearcher usersSearcher = null;

            UserPrincipal userPrincipalObj = new UserPrincipal(contextObj) { SamAccountName = userName };
            PrincipalSearcher searcher = new PrincipalSearcher() { QueryFilter = userPrincipalObj };
            userPrincipalObj = searcher.FindOne() as UserPrincipal;
            if (userPrincipalObj == null)
            {
                userPrincipalObj = new UserPrincipal(contextObj) { DisplayName = userName };
                searcher = new PrincipalSearcher() { QueryFilter = userPrincipalObj };
                userPrincipalObj = searcher.FindOne() as UserPrincipal;
                if (userPrincipalObj == null)
                {
                    userPrincipalObj = new UserPrincipal(contextObj) { EmailAddress = userName };
                    searcher = new PrincipalSearcher() { QueryFilter = userPrincipalObj };
                    userPrincipalObj = searcher.FindOne() as UserPrincipal;
                    if (userPrincipalObj == null)
                    {
                        groupPrincipalObj = new GroupPrincipal(contextObj) { SamAccountName = userName };
                        usersSearcher = new PrincipalSearcher() { QueryFilter = groupPrincipalObj };
                        groupPrincipalObj = usersSearcher.FindOne() as GroupPrincipal;
                        if (groupPrincipalObj == null)
                        {
                            groupPrincipalObj = new GroupPrincipal(contextObj) { DisplayName = userName };
                            usersSearcher = new PrincipalSearcher() { QueryFilter = groupPrincipalObj };
                            groupPrincipalObj = usersSearcher.FindOne() as GroupPrincipal;
                            if (groupPrincipalObj == null)
                            {
                                throw new ApplicationException(string.Format("Invalid User Name:  {0}", userName));
                            }
                        }
                    }
                }
            }

            // The identity is built from the user principal name. Its Groups come from a logon
            // token rather than only direct memberships.
            var identity = new WindowsIdentity(userPrincipalObj.UserPrincipalName);
            // Slot 0 is the user's SID and the group SIDs follow, so the length is Groups.Count +
            // 1.
            var userAndGroupIdentities = new string[identity.Groups.Count + 1];
            userAndGroupIdentities[0] = identity.User.Value;
            int nSize = identity.Groups.Count;
            for (int index = 0; index < nSize; index++)
            {
                userAndGroupIdentities[index + 1] = identity.Groups[index].Value;
            }
            return userAndGroupIdentities;
        }

        /// <summary>
        /// Lists the domains and workgroups the WinNT provider can see. Errors are swallowed, so
        /// the list may be empty or partial.
        /// </summary>
        public List<string> GetDomainNames()
        {
            List<string> DomainsList = new List<string>();
            try
            {
                System.DirectoryServices.DirectoryEntry root = new System.DirectoryServices.DirectoryEntry();
                root.Path = "WinNT:";               
                foreach (System.DirectoryServices.DirectoryEntry domain in root.Children)
                {
                    // Case-sensitive compare: false means case is not ignored.
                    if (string.Compare(domain.SchemaClassName, "Domain", false) == 0)
                    {
                        DomainsList.Add(domain.Name);
                    }
                }
            }
            catch (Exception) { }
            return DomainsList;
        }

        public string GetAccountName(string sMachineName, SecurityIdentifier ownerSid)
        {
            string strName = "";
            string strDomain = "";
            // Only the name is returned; the domain filled in here is discarded.
            nw.TranslateAccountSid(ownerSid, sMachineName, ref strName, ref strDomain);
            return strName;
        }
        /// <summary>
        /// This method returns the list of groups and users 
        /// </summary>
        public Dictionary<string, string> GetSharePermissions(string strFolder, string strShare, NetworkCredential credential, out string sOutput)
        {
            Dictionary<string, string> lstPermissions = new Dictionary<string, string>();

            string sreturn = string.Empty;
            // sOutput carries whatever status text the Network call returns.
            sreturn = nw.GetSharePermissions(strFolder, strShare, credential, ref lstPermissions);
            sOutput = sreturn;
            return lstPermissions;
        }

        /// <summary>
        /// Returns false on any exception. sOutput then holds whatever the call had written before
        /// it failed.
        /// </summary>
        public bool IsShared(string strFilePath, string strShare, NetworkCredential credential, out string sOutput)
        {
            string sReturn = string.Empty;
            bool bShare = false;
            try
            {
                bShare = nw.IsShareExists(strShare, strFilePath, credential, ref sReturn);                
            }
            catch (Exception expObj)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("FileRights", "IsShared", expObj.Message);
            }
            sOutput = sReturn;
            return bShare;
        }
        
        public string GetServerName(string sPath)
        {
            // Only UNC paths name a server. Local and drive-letter paths report this machine's
            // name.
            if (sPath.StartsWith(@"\\"))            
            {
                string sTemp =  nw.GetServerName(sPath);
                return sTemp;
            }
            return System.Environment.MachineName;
        }

        public string GetDomainFromAccount(string name)
        {
            string Domain = string.Empty;

            if (name.Contains('\\'))
            {
                string[] words = name.Split('\\');
                if (words.Length > 1)
                {
                    Domain = words[0];
                }
            }
            else if (name.Contains('@'))
            {
                string[] words2 = name.Split('@');
                if (words2.Length > 1)
                {
                    Domain = words2[1];
                }
            }           

            return Domain;
        }

        public string GetSimpleAccountName(string DomainName)
        {
            string UserName = string.Empty;

            if (DomainName.Contains('\\'))
            {
                string[] words = DomainName.Split('\\');
                if (words.Length > 1)
                {
                    UserName = words[1];
                }
                else if (words.Length == 0)
                {
                    UserName = DomainName;
                }
            }
            else if (DomainName.Contains('@'))
            {
                string[] words2 = DomainName.Split('@');
                if (words2.Length > 1)
                {
                    UserName = words2[0];
                }
                else if (words2.Length == 0)
                {
                    UserName = DomainName;
                }
            }
            else
            {
                UserName = DomainName;
            }
            return UserName;
        }
        
        /// <summary>
        /// This method returns the display name for the user
        /// </summary>
        public string GetDisplayName(string strUserName)
        {
            string strDisplayName = "";
            try
            {
                PrincipalContext ctx = new PrincipalContext(System.DirectoryServices.AccountManagement.ContextType.Machine,System.Environment.MachineName);


                UserPrincipal user = new UserPrincipal(ctx);
                // The "*" wildcard makes the filter match every local user.
                user.Name = "*";


                PrincipalSearcher principalSearcherObj = new PrincipalSearcher();
                principalSearcherObj.QueryFilter = user;

                PrincipalSearchResult<Principal> principalMultiple = principalSearcherObj.FindAll();

                foreach (var principal in principalMultiple)
                {
                    // Each principal is disposed as soon as it has been checked.
                    using (UserPrincipal userPrincinpal = (UserPrincipal)principal)
                    {
                        if (string.Equals(strUserName, userPrincinpal.SamAccountName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            strDisplayName = userPrincinpal.DisplayName;
                        }
                    }

                }



            }
            catch (Exception expError)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("File Rights", "GetDisplayName", expError.Message);
            }
            if (strDisplayName == null) return "";
            return strDisplayName;

        }
        /// <summary>
        /// This method returns the email address based on the user
        /// </summary>
        public string GetEmailAddress(string strUserName)
        {
            string strEmail = "";
            try
            {
                PrincipalContext ctx = new PrincipalContext(System.DirectoryServices.AccountManagement.ContextType.Machine, System.Environment.MachineName);


                UserPrincipal user = new UserPrincipal(ctx);
                user.Name = "*";


                PrincipalSearcher principalSearcherObj = new PrincipalSearcher();
                principalSearcherObj.QueryFilter = user;

                PrincipalSearchResult<Principal> principalMultiple = principalSearcherObj.FindAll();

                foreach (var principal in principalMultiple)
                {
                    using (UserPrincipal userPrincinpal = (UserPrincipal)principal)
                    {
                        if (string.Equals(strUserName, userPrincinpal.SamAccountName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            strEmail = userPrincinpal.EmailAddress;
                        }
                    }

                }



            }
            catch (Exception expError)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("File Rights", "Get Email Address", expError.Message);
            }
            if (strEmail == null) return "";
            return strEmail;

        }

        #endregion
    }
}
