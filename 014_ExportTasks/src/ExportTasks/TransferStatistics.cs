/*
 * Holds export progress counters as internal long fields, plus one bool flag, each wrapped by a
 * public property that reads or assigns the field directly. The counters are plain fields so other
 * code can pass them by ref to Interlocked.Add or Interlocked.Increment while several downloads
 * run at once. The properties do no locking, so concurrent updates must go through the fields.
 * Most property names differ from their fields; for example, ErrorItems maps to ErrorCount and
 * TotalBytes maps to TotalByteCount.
 */
namespace ExportTasks
{
    /// <summary>
    /// Represents the class that holds Hyper export progress information.
    /// </summary>
    public class TransferStatistics
    {
        /// <summary>
        /// Read and written through ErrorItems.
        /// </summary>
        internal long ErrorCount;

        /// <summary>
        /// Read and written through TotalBytes; as a field it can be passed by ref to
        /// Interlocked.Add when byte counts from parallel downloads are summed.
        /// </summary>
        internal long TotalByteCount;

        internal long ProcessedTally;

        internal long SkippedTally;

        internal long OverwrittenTally;

        internal long RetryTally;

        internal long ElapsedTicksValue;

        internal long PackagedTally;

        internal long CompletedTally;

        /// <summary>
        /// Read and written through AttemptedItems; as a field it can be passed by ref to
        /// Interlocked.Increment.
        /// </summary>
        internal long AttemptTally;

        /// <summary>
        /// A bool field cannot be passed to the Interlocked overloads used for the long counters,
        /// so it is set only through the property.
        /// </summary>
        internal bool packagedFlag;

        internal long DurationMsValue;

        internal long PeakBytesValue;

        internal long QueuedTally;

        /// <summary>
        /// Plain read and assign; a concurrent Interlocked update of the same field is not
        /// synchronized with this setter.
        /// </summary>
        public long ProcessedItems
        {
            get
            {
                return ProcessedTally;
            }

            set
            {
                ProcessedTally = value;
            }
        }

        public long SkippedItems
        {
            get
            {
                return SkippedTally;
            }

            set
            {
                SkippedTally = value;
            }
        }

        public long OverwrittenItems
        {
            get
            {
                return OverwrittenTally;
            }

            set
            {
                OverwrittenTally = value;
            }
        }

        public long RetryCount
        {
            get
            {
                return RetryTally;
            }

            set
            {
                RetryTally = value;
            }
        }

        public long ElapsedTicks
        {
            get
            {
                return ElapsedTicksValue;
            }

            set
            {
                ElapsedTicksValue = value;
            }
        }

        public long PackagedItems
        {
            get
            {
                return PackagedTally;
            }

            set
            {
                PackagedTally = value;
            }
        }

        public long ErrorItems
        {
            get
            {
                return ErrorCount;
            }

            set
            {
                ErrorCount = value;
            }
        }

        public long TotalBytes
        {
            get
            {
                return TotalByteCount;
            }

            set
            {
                TotalByteCount = value;
            }
        }

        public long CompletedItems
        {
            get
            {
                return CompletedTally;
            }

            set
            {
                CompletedTally = value;
            }
        }

        public long AttemptedItems
        {
            get
            {
                return AttemptTally;
            }

            set
            {
                AttemptTally = value;
            }
        }

        public bool IsPackaged
        {
            get
            {
                return packagedFlag;
            }

            set
            {
                packagedFlag = value;
            }
        }

        public long DurationMs
        {
            get
            {
                return DurationMsValue;
            }

            set
            {
                DurationMsValue = value;
            }
        }

        public long PeakBytes
        {
            get
            {
                return PeakBytesValue;
            }

            set
            {
                PeakBytesValue = value;
            }
        }

        public long QueuedItems
        {
            get
            {
                return QueuedTally;
            }

            set
            {
                QueuedTally = value;
            }
        }
    }
}
