/*
 * Holds an enabled flag and a text label for one entry.
 */
using System.Data.SQLite;
namespace ExportTasks
{
    public class EntryInfo
    {
        internal bool IsEnabled;
        /// <summary>
        /// Starts empty rather than null.
        /// </summary>
        internal string Label = string.Empty;
    }
}
