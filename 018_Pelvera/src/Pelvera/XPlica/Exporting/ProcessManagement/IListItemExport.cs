/*
 * Contract for exporting one kind of list entry. Prepare takes the task runner, the source list,
 * the destination folder and, optionally, a post id. Export takes one item result, and
 * ExportHandlerType tells which kind the handler covers.
 */
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public interface IListItemExport
    {
        string GetQueryString();

        ListItemExportHandlerType ExportHandlerType { get; }

        void Prepare(TaskRunnerCore runnerCore, IXPlicaList sourceList, SPFolder destinationFolder, bool doesListCreatedbyXPlica);

        void Prepare(TaskRunnerCore runnerCore, IXPlicaList sourceList, SPFolder destinationFolder, bool doesListCreatedbyXPlica, string postId);

        void Export(ItemResult itemResult);
    }
}
