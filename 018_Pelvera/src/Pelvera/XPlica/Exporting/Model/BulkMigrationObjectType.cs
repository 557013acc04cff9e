/*
 * Lists the four object levels a bulk migration works on, broadest first.
 */
namespace Pelvera.XPlica.Exporting.Model
{
    public enum BulkMigrationObjectType
    {
        SiteCollection,
        Web,
        List,
        Folder
    }
}
