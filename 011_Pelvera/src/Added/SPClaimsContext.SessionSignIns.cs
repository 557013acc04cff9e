// The list exporter's site page (015 SiteConnectionPage, through SiteAccess.SessionState.Clear) clears the online
// sign-ins kept for this session before it signs in again.
namespace Pelvera.SharePoint.Core
{
    public partial class SPClaimsContext
    {
        /// <summary>Forgets the sign-in cookies kept per site address.</summary>
        public static void ClearSessions()
        {
            _allCookieHeaders.Clear();
        }
    }
}
