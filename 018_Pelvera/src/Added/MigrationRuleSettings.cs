// The common type of the four rule settings (web, list, folder, item) under which TaskRunnerCore.ImportedItemsAndRuleTables holds them.
namespace Pelvera.XPlica.Exporting.Model
{
    public abstract class MigrationRuleSettings
    {
    }
}
