namespace ActivityViews
{
    /// <summary>
    /// The activity log whose page was selected (sender of <see cref="PageSelectedHandler"/>).
    /// </summary>
    public interface ITaskActivityLog
    {
    }
}
