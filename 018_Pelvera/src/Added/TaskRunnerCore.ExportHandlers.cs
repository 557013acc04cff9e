// The folder export handler's Prepare (missing from the first commit): TaskRunnerCore.cs (and its GenericRequestHandler)
// prepares each export handler through IListItemExport.Prepare with the runner, the source list, the destination folder and whether the run created
// the list, as ItemExportHandler (.ExportControllers) takes them; its Export (.ExportControllers) reads what this sets.
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        public partial class FolderExportHandler
        {
            public void Prepare(TaskRunnerCore runnerCore, IXPlicaList sourceList, SPFolder destinationFolder, bool doesListCreatedbyXPlica)
            {
                _runnerCore = runnerCore;
                _sourceList = sourceList;
                _destinationFolder = destinationFolder;
                _doesListCreatedByXPlica = doesListCreatedbyXPlica;
            }

            /// <summary>GenericRequestHandler's form with a discussion post's id, which only items belong to: the folder handler
            /// is prepared as without it.</summary>
            public void Prepare(TaskRunnerCore runnerCore, IXPlicaList sourceList, SPFolder destinationFolder, bool doesListCreatedbyXPlica, string postId)
            {
                Prepare(runnerCore, sourceList, destinationFolder, doesListCreatedbyXPlica);
            }
        }
    }
}
