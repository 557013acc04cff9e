/*
 * Tracks how many evaluation uses remain by storing a four-byte integer in the file at
 * CounterFilePath, guarded by a named system semaphore so separate processes do not read and write
 * the count at once. TryCreateSemaphore must succeed and CounterFilePath must be set before the
 * other methods are called, since each waits on counterSemaphore. GetRemainingCount seeds an empty
 * file with maxCount, DecrementCount lowers the stored value by one down to zero, and
 * DeleteCounterFile removes the file so the next read starts again from maxCount. Outside the Eval
 * type the file is not touched.
 */
namespace EvalCounter
{
    using Pelvera.SPListX;
    using System;
    using System.IO;
    using System.Security.AccessControl;
    using System.Security.Principal;
    using System.Threading;
    using c;
    using LogAccess;

    /// <summary>
    /// Evaluation components.
    /// </summary>
    public static class UsageCounter
    {
        /// <summary>
        /// Assigned only by TryCreateSemaphore; each counter method waits on it and releases it in
        /// a finally block.
        /// </summary>
        private static Semaphore counterSemaphore = null;
        /// <summary>
        /// Seed value for a new file and the cap applied when DecrementCount reads a larger stored
        /// value.
        /// </summary>
        private static int maxCount = 2000;
        public static int MaxCount
        {
            get
            {
                return UsageCounter.maxCount;
            }
            set
            {
                UsageCounter.maxCount = value;
            }
        }
        public static bool HasRemainingUses
        {
            get
            {
                // Non-Eval types get 1 from GetRemainingCount, so they always count as having uses
                // left.
                return UsageCounter.GetRemainingCount() > 0;
            }
        }
        public static int GetRemainingCount()
        {
            int num = 0;
            if (ProductInfo.EvalType == EvalTypeEnum.Eval)
            {
                try
                {
                    UsageCounter.counterSemaphore.WaitOne();
                    // FileShare.Read lets others read the file while this handle is open but
                    // blocks writers.
                    using (FileStream stream = File.Open(UsageCounter.CounterFilePath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Read))
                    {
                        // Only a file of exactly four bytes is read as a count; a fresh handle
                        // starts at position 0, so the position check holds whenever the length is
                        // 4.
                        if ((stream.Length == 4L) && (stream.Length != stream.Position))
                        {
                            using (BinaryReader reader = new BinaryReader(stream))
                            {
                                num = reader.ReadInt32();
                                reader.Close();
                            }
                        }
                        else
                        {
                            // An empty file is treated as first use: it is seeded with maxCount,
                            // e.g. 2000, and that value is returned. Any other length, say 3 or 8
                            // bytes, yields 0 remaining without rewriting the file.
                            if ((stream.Length == 0L) && (stream.Length == stream.Position))
                            {
                                num = UsageCounter.maxCount;
                                using (BinaryWriter writer = new BinaryWriter(stream))
                                {
                                    stream.Position = 0L;
                                    writer.Write(UsageCounter.maxCount);
                                    writer.Flush();
                                    writer.Close();
                                }
                                // Returning here still runs the finally block, so the semaphore is
                                // released.
                                return num;
                            }
                            num = 0;
                        }
                        stream.Close();
                    }
                }
                catch (Exception ex)
                {
                    // On failure the error is logged and num keeps the value reached so far, 0 if
                    // nothing was read.
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(am.ю(), am.ђ(), ex.Message);
                }
                finally
                {
                    UsageCounter.counterSemaphore.Release();
                }
                return num;
            }
            // Non-Eval types skip the file and the semaphore entirely.
            return 1;
        }
        public static void DecrementCount()
        {
            if (ProductInfo.EvalType == EvalTypeEnum.Eval)
            {
                int num = 0;
                try
                {
                    UsageCounter.counterSemaphore.WaitOne();
                    using (FileStream stream = File.Open(UsageCounter.CounterFilePath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Read))
                    {
                        if ((stream.Length == 4L) && (stream.Length != stream.Position))
                        {
                            using (BinaryReader reader = new BinaryReader(stream))
                            {
                                num = reader.ReadInt32();
                                reader.Close();
                            }
                            // A stored value above the cap is clamped, e.g. 2500 with maxCount
                            // 2000 becomes 2000 before the decrement.
                            if (num > UsageCounter.maxCount)
                            {
                                num = UsageCounter.maxCount;
                            }
                        }
                        else
                        {
                            // A missing, empty or wrongly sized file counts as full, so the first
                            // decrement writes maxCount - 1, e.g. 1999.
                            num = UsageCounter.maxCount;
                        }
                        // The count stops at zero: a stored 0 is written back as 0.
                        if (num > 0)
                        {
                            num--;
                        }
                        else
                        {
                            num = 0;
                        }
                    }
                    // The read handle was disposed at the end of its using block, so the file can
                    // be reopened here with FileShare.None for the write, still under the
                    // semaphore.
                    using (FileStream stream2 = File.Open(UsageCounter.CounterFilePath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None))
                    {
                        using (BinaryWriter writer = new BinaryWriter(stream2))
                        {
                            writer.Write(num);
                            writer.Flush();
                            writer.Close();
                        }
                    }
                }
                catch (Exception exception)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(am.ю(), am.ё(), exception.Message);
                }
                finally
                {
                    UsageCounter.counterSemaphore.Release();
                }
            }
        }
        /// <summary>
        /// Returns false and logs when File.Delete throws; deleting a file that does not exist does
        /// not throw, so that case still returns true.
        /// </summary>
        public static bool DeleteCounterFile()
        {
            bool flag = true;
            try
            {
                UsageCounter.counterSemaphore.WaitOne();
                File.Delete(UsageCounter.CounterFilePath);
            }
            catch (Exception exception)
            {
                flag = false;
                ErrorLogAccess.GetErrorLogWriter().WriteToLog(am.ю(), am.я(), exception.Message);
            }
            finally
            {
                UsageCounter.counterSemaphore.Release();
            }
            return flag;
        }
        /// <summary>
        /// Add Semaphore
        /// </summary>
        public static bool TryCreateSemaphore()
        {
            bool flag = false;
            bool flag2 = false;
            SemaphoreSecurity semaphoreSecurity = null;
            SemaphoreAccessRule semaphoreAccessRule = null;
            try
            {
                semaphoreSecurity = new SemaphoreSecurity();
                // Grants full control to the Everyone SID so processes under other accounts can
                // open the same named semaphore.
                semaphoreAccessRule = new SemaphoreAccessRule(new SecurityIdentifier(WellKnownSidType.WorldSid, null), SemaphoreRights.FullControl, AccessControlType.Allow);
                semaphoreSecurity.SetAccessRule(semaphoreAccessRule);
                // An initial and maximum count of 1 make it a cross-process lock; if a semaphore
                // with this name already exists, it is opened instead and flag2 is set to false.
                UsageCounter.counterSemaphore = new Semaphore(1, 1, am.э(), out flag2, semaphoreSecurity);
                flag = true;
            }
            catch
            {
                // Any failure, such as missing rights, returns false and leaves counterSemaphore
                // as it was.
                flag = false;
            }
            return flag;
        }
        /// <summary>
        /// Semaphore File
        /// </summary>
        private static string counterFilePath = "";
        /// <summary>
        /// Empty by default; File.Open rejects an empty path, so the counter methods would only log
        /// an error until this is set.
        /// </summary>
        public static string CounterFilePath
        {
            get
            {
                return UsageCounter.counterFilePath;
            }
            set
            {
                UsageCounter.counterFilePath = value;
            }
        }
    }
}
