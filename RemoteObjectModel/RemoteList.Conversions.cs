// The remote list and 032's list it wraps are one list under two names: the migrator engine's partials (018
// TaskRunnerCore .2, .3, .11, .13, .18, .25) hand the run's list (this class) where 032's SPList is taken and 032's
// list where this class is taken. Missing from the first commit; a conversion can only stand in the class itself.
using Pelvera.SharePoint.Remoting;

namespace RemoteSiteModel
{
    public partial class SiteList
    {
        /// <summary>The 032 list behind the remote list.</summary>
        public static implicit operator SPList(SiteList list)
        {
            return list != null ? list.List : null;
        }

        /// <summary>The 032 list as the run holds it.</summary>
        public static implicit operator SiteList(SPList list)
        {
            return list != null ? new SiteList(list) : null;
        }
    }
}
