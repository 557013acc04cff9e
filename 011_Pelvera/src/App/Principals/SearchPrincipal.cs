/*
 * Holds one principal lookup result: its query status, numeric id, account name, display name,
 * email and principal type.
 */
using Pelvera.SharePoint.Core;

namespace App.Principals
{
    public class SearchPrincipal
    {
        public SPUserQueryResultStatus Status { get; set; }

        public int UserId { get; set; }

        public string UserName { get; set; }

        public string Name { get; set; }

        public string Email { get; set; }

        public SPPrincipalType PrincipalType { get; set; }
    }
}
