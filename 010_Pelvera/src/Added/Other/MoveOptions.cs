// What happens to the source files after an import, as the other version's move-rule tables name it (nested in
// Export.Data.MoveRuleTable, MetadataImport.MoveRuleTable and App.Models.MoveSettings); missing from the first
// commit. The members are those of the model's MigrationOptions.MoveOptions and SourceMoveItem.MoveOptions.
namespace Export.Data
{
    public partial class MoveRuleTable
    {
        public enum MoveOptions { DoNotMove = 0, ExcludeErrorsAndWarning = 1, IncludeWarningsOnly = 2, IncludeErrorsAndWarnings = 3 }
    }
}

namespace MetadataImport
{
    public partial class MoveRuleTable
    {
        public enum MoveOptions { DoNotMove = 0, ExcludeErrorsAndWarning = 1, IncludeWarningsOnly = 2, IncludeErrorsAndWarnings = 3 }
    }
}

namespace App.Models
{
    public partial class MoveSettings
    {
        public enum MoveOptions
        {
            None,
            MoveAllFiles,
            MoveFilesWithoutWarnings,
            MoveFilesWithWarnings,
            Move,
            Delete,
            ExcludeErrorsAndWarning,
            IncludeWarningsOnly,
            // The value App.Models' MoveSettings reads back from an unset cell (it stores zero as DBNull).
            DoNotMove = None
        }
    }
}
