namespace Pelvera.DocKIT.AllList.Updating
{
    /// <summary>
    /// Base of the list updater's runners (missing from the first commit; UpdateRunner derives from it and
    /// overrides ReleaseResources): a run ends by releasing what it opened, whether or not it finished.
    /// </summary>
    public abstract class UpdateTaskBase
    {
        /// <summary>Saves the run's results and closes the destination; called once when a run ends.</summary>
        internal abstract void ReleaseResources();
    }
}
