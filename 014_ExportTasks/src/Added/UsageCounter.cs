// The export engine's usage counter (Metrics.UsageCounter, missing from the first commit; the file tasks also call it
// UsageTracker): the data and files an export moves go into the product's statistics file through the program's own
// ProductStatisticsManager (017), which the usage dialog reads.
using Pelvera.Windows.Application.Usage;

namespace Metrics
{
    internal static class UsageCounter
    {
        /// <summary>Opens the statistics file.</summary>
        internal static void Begin() => ProductStatisticsManager.CreateInstance();

        /// <summary>Counts exported files and their bytes for the task (by name; the list is its kind).</summary>
        internal static void Record(string siteUrl, string listName, double size, double fileCount, string taskName)
        {
            ProductStatisticsManager.IncrementFileCount(taskName, listName, size, fileCount, string.Empty);
        }

        /// <summary>Counts an exported folder for the task.</summary>
        internal static void Record(string siteUrl, string listName, string taskName)
        {
            ProductStatisticsManager.IncrementFolderCount(taskName, listName, string.Empty);
        }

        /// <summary>Writes the counters back to the statistics file.</summary>
        internal static void End() => ProductStatisticsManager.Save();

        internal static void Commit() => End();
    }
}
