// Pelvera.DMS.ITaskRunner, the runner interface that TaskRunnerCore's partial files of another version implement
// (TaskRunnerCore.ImportedItemsAndRuleTables, .MetadataValues and others): the same interface as ProcessManagement.ITaskRunner under that version's name.
namespace Pelvera.DMS
{
    public interface ITaskRunner : Pelvera.XPlica.Exporting.ProcessManagement.ITaskRunner
    {
    }
}
