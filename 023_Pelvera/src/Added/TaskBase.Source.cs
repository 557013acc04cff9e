namespace Pelvera.DocKIT.AllList
{
    /// <summary>
    /// The task's source, as 022's other-version metadata page (AllListUpdatingWizard/MetadataLookupView.LoadFileName)
    /// asks for it: declared in no file. The list updater's model keeps no source apart from the lookup file (which is
    /// also its batch file, as the page's twin Wizards/UpdateViews/LookupFileView saves it), so a task has no source path
    /// and no source type of its own, and the page shows the lookup's metadata file, as the twin does.
    /// </summary>
    public abstract partial class TaskBase
    {
        public string GetSourcePath()
        {
            return string.Empty;
        }

        public string GetSourceType()
        {
            return string.Empty;
        }
    }
}
