using System.Collections.Generic;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// The OneDrive users of a site's settings (SiteDetails.Users), kept beside the site row and not in it.
    /// </summary>
    public partial class OneDriveUsers : List<string>
    {
    }
}
