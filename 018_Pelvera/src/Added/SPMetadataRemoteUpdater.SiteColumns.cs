// The site-column calls of the server-service client that WebDetailsCache makes (missing from the first commit): it hands
// the schemas of the source site columns the destination lacks to the service's CreateSiteColumn (part 036), and reads
// the external content types as the 2010 edition of the service (part 037) describes them.
using XPlicaListManagement12 = Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace Pelvera.XPlica.Exporting.SOM
{
    public partial class SPMetadataRemoteUpdater
    {
        /// <summary>Creates the site columns on the service's site; answers the errors of the columns that failed.</summary>
        public string[] CreateSiteColumn(XPlicaListManagement12.ColumnDetails[] columns)
        {
            return Updater().CreateSiteColumn(columns);
        }
    }
}

namespace Pelvera.XPlica.Exporting.XPlicaListManagement14
{
    /// <summary>An external content type as the service describes it (entity, its namespace, the system instance and the
    /// secondary fields), which WebDetailsCache copies into 032's ExternalDetails.</summary>
    [System.Serializable]
    public class ExternalContentTypeDetails
    {
        public string EntityName;
        public string EntityNameSpace;
        public string SystemInstance;
        public string[] SecondaryFields;
    }
}
