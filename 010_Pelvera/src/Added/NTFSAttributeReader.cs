// The runner's (TaskRunner.FieldValueAssignment, UserMappingAndNtfsPermissions, ConstructorsAndPhases, FieldsAndBusinessData) reader of a source's NTFS rights, shares and accounts: the shared library's
// FileRightsReader (020) under the names the runner calls its members by.
using System.Collections.Generic;
using System.Net;
using System.Security.AccessControl;
using System.Security.Principal;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public class NTFSAttributeReader : DocumentTools.FileRightsReader
    {
        public string GetserverName(string path) { return GetServerName(path); }

        public bool IsFolderShared(string path, string share, NetworkCredential credential, out string output) { return IsShared(path, share, credential, out output); }

        public Dictionary<string, string> GetSharesUsersList(string folder, string share, NetworkCredential credential, out string output) { return GetSharePermissions(folder, share, credential, out output); }

        public AuthorizationRuleCollection GetAuthorizationRuleCollection(string path) { return GetAccessRuleCollection(path); }

        public string ConvertSIDtoUserAccount(string machineName, SecurityIdentifier sid) { return GetAccountName(machineName, sid); }

        public string GetUserDomain(string account) { return GetDomainFromAccount(account); }

        public string GetUserName(string account) { return GetSimpleAccountName(account); }
    }
}
