// The list exporter's licence gate and usage counters (ExportSettingsModel.LicenseChecker, ProgressTracker; missing
// from the first commit), under the names the engine ListExporter calls them by. Both are the program's own
// evaluation gate and product statistics in Pelvera.Windows.Application (017): an evaluation edition may export only
// while the data it has transferred stays within its allowance; nothing here passes the check.
using System;
using Pelvera.Windows.Application.Usage;

namespace ExportSettingsModel
{
    public static class LicenseChecker
    {
        /// <summary>Whether the edition may still export files.</summary>
        public static bool xc3OUZ()
        {
            return EvalRestrictor.CanAllowFileImport;
        }

        public static bool IsLicensed()
        {
            return xc3OUZ();
        }

        /// <summary>Counts the bytes of an exported file towards the allowance.</summary>
        public static void AddExportedBytes(double exportedBytes)
        {
            EvalRestrictor.IncrementImportSize(exportedBytes);
        }

        public static void UpdateExportStatistics(double size)
        {
            AddExportedBytes(size);
        }
    }

    /// <summary>The product's usage statistics (ProductStatisticsManager) as the engine updates them per exported object.</summary>
    public static class ProgressTracker
    {
        /// <summary>Loads the statistics file.</summary>
        public static void BeginUpdate()
        {
            ProductStatisticsManager.CreateInstance();
        }

        public static void __n7c6805c69d6f2747d1d935f8()
        {
            BeginUpdate();
        }

        public static void IncrementExportStatistics()
        {
            BeginUpdate();
        }

        /// <summary>Adds an exported file (its size and count) to the task's and the product's counters.</summary>
        public static void UpdateObjectProcessed(object taskName, object taskType, double size, double fileCount, object createdOn)
        {
            ProductStatisticsManager.IncrementFileCount(Convert.ToString(taskName), taskType, size, fileCount, Convert.ToString(createdOn));
        }

        public static void UpdateProgress(object taskName, object taskType, double size, double fileCount, object createdOn)
        {
            UpdateObjectProcessed(taskName, taskType, size, fileCount, createdOn);
        }

        /// <summary>Adds an exported folder to the task's and the product's counters.</summary>
        public static void UpdateFolderProcessed(object taskName, object taskType, object createdOn)
        {
            ProductStatisticsManager.IncrementFolderCount(Convert.ToString(taskName), taskType, Convert.ToString(createdOn));
        }

        /// <summary>Writes the counters back to the statistics file.</summary>
        public static void EndUpdate()
        {
            ProductStatisticsManager.Save();
        }

        public static void NotifyProgress()
        {
            EndUpdate();
        }

        public static void Persist()
        {
            EndUpdate();
        }
    }
}
