/*
 * Plain holder for the outcome of a principal query: a status value plus the matched principal's
 * numeric id, user name, display name, email and principal type, all as auto-properties with no
 * logic.
 */
using System.Web.Services.Protocols;
using Pelvera.SharePoint.Core.UserManagement;

namespace Pelvera.SharePoint.Core
{
    public class SPUserQueryResult
    {
        public SPUserQueryResultStatus Status
        {
            get;
            set;
        }

        public int UserId
        {
            get;
            set;
        }

        public string UserName
        {
            get;
            set;
        }

        public string Name
        {
            get;
            set;
        }

        public string Email
        {
            get;
            set;
        }

        public SPPrincipalType PrincipalType
        {
            get;
            set;
        }
    }
}
