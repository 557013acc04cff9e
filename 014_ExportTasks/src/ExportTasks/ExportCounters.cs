/*
 * Holds export totals: each internal field has a public property that reads and writes that same
 * field, so code can use either name and sees the same value.
 */
namespace ExportTasks
{
    public class ExportCounters
    {
        internal long ExportedFieldCount;
        internal long StartedAtTicks;
        internal long ExportedItemCount;
        internal long SkippedItemCount;
        internal long FailedItemCount;
        internal long BytesTotal;
        /// <summary>
        /// Exposed as ElapsedMs; the property stores and returns the raw field value with no unit
        /// conversion.
        /// </summary>
        internal long ElapsedTime;
        internal long ExportedViews;
        internal long ExportedFolderCount;
        internal long ExportedColumnCount;
        /// <summary>
        /// Exposed as IsCompleted; it stays false until something sets it.
        /// </summary>
        internal bool CompletedFlag;

        public long ItemsExported { get => ExportedItemCount; set => ExportedItemCount = value; }
        public long ItemsSkipped { get => SkippedItemCount; set => SkippedItemCount = value; }
        public long ItemsFailed { get => FailedItemCount; set => FailedItemCount = value; }
        public long BytesWritten { get => BytesTotal; set => BytesTotal = value; }
        public long ElapsedMs { get => ElapsedTime; set => ElapsedTime = value; }
        public long ViewsExported { get => ExportedViews; set => ExportedViews = value; }

        /// <summary>
        /// This second group of wrappers maps one to one onto its fields, like the first.
        /// </summary>
        public long FieldsExported { get => ExportedFieldCount; set => ExportedFieldCount = value; }
        public long StartedAt { get => StartedAtTicks; set => StartedAtTicks = value; }
        public long FoldersExported { get => ExportedFolderCount; set => ExportedFolderCount = value; }
        public long ColumnsExported { get => ExportedColumnCount; set => ExportedColumnCount = value; }
        public bool IsCompleted { get => CompletedFlag; set => CompletedFlag = value; }
    }

}
