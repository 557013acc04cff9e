using System.Runtime.CompilerServices;

// 027 uses two internals of 010: App2.FileSettingsTypes is 010's FileOptions under the other version's name (its nested option enums), a subclass
// of it (FileOptions' constructor is internal); its credential views open a site with the request parity 010's runner uses.
[assembly: InternalsVisibleTo("Pelvera.Dockit.UI")]

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner
    {
        /// <summary>The request parity a site connection is opened with, for 027's credential views (CompanyInfo.EditionType).</summary>
        internal static string RequestParity
        {
            get { return GetRequestParity(); }
        }
    }
}
