// TaskRunnerCore members the main version's partials call and no file of the first commit holds (missing from it),
// census set only (they use the main set's fields and methods). See each member for its callers.
#if MAIN_TASKRUNNERCORE
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        /// <summary>
        /// .15 writes a discussion board folder's parent again after its dates are set, "forced" so the write carries
        /// them. The main form (.40) writes the folder's system data whenever it runs (it skips nothing a flag could
        /// force), so both forms are one.
        /// </summary>
        private bool PersistSystemData(XPlicaFolder targetFolder, bool force)
        {
            return PersistSystemData(targetFolder);
        }
    }
}
#endif
