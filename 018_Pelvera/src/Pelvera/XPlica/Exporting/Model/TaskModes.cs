/*
 * Whether a task runs normally, as a redo or incrementally.
 */
namespace Pelvera.XPlica.Exporting.Model
{
    public enum TaskModes
    {
        Normal,
        Redo,
        Incremental
    }
}
