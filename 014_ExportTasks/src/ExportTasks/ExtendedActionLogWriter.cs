/*
 * Writes per-item export statistics to a UTF-16 text file. WriteHeader creates the directory,
 * opens the file and writes a header line. WriteAction appends one formatted line per
 * ExportStatistics object, and Close flushes and releases the file. The calls must come in that
 * order, because WriteAction writes only while the writer opened by WriteHeader is held. Each
 * write reads the session job id, falls back to a default when it is empty, and is flushed at
 * once. Errors go to the diagnostic log instead of to the caller.
 */
using System;
using System.IO;
using App.Resources;
using App.Sharepoint.Export;
using Diagnostics2;
using SessionContext;

namespace ExportTasks
{
    /// <summary>
    /// Writes the extended action log
    /// </summary>
    internal partial class ExtendedActionLogWriter
    {
        /// <summary>
        /// StreamWriter instance
        /// </summary>
        private StreamWriter streamWriter;
        /// <summary>
        /// Serializes WriteAction calls from several threads onto the one StreamWriter.
        /// </summary>
        private object _lock = new object();

        /// <summary>
        /// File path
        /// </summary>
        private string m_filepath = string.Empty;

        /// <summary>
        /// Class Constructor
        /// </summary>
        /// <param name="filepath"></param>
        internal ExtendedActionLogWriter(string filepath)
        {
            // Only stores the directory path; the file is opened by WriteHeader.
            this.m_filepath = filepath;
        }

        /// <summary>
        /// Export Action Log
        /// </summary>
        /// <returns></returns>
        internal bool WriteHeader()
        {
            bool result = true;
            try
            {
                // Makes sure the directory exists before the writer opens a file in it; a failure
                // here makes WriteHeader return false.
                if (!Directory.Exists(m_filepath))
                    Directory.CreateDirectory(m_filepath);

                string JobId = SessionInfo.GetJobIDFromHashTable();

                if (JobId == string.Empty)
                    JobId = StringTable.DefaultJobId();

                // The path is m_filepath concatenated with the table text. Passing false
                // overwrites any existing file, and Encoding.Unicode writes UTF-16 little-endian
                // with a byte order mark.
                streamWriter = new StreamWriter(m_filepath + StringTable.ReadTextAt13176Length54(), false, System.Text.Encoding.Unicode);
                // Twenty-three table texts, each followed by the job id, then one closing table
                // text, all written as a single line.
                streamWriter.WriteLine(StringTable.ReadTextAt20326Length24() + JobId
                                        + StringTable.ReadTextAt21362Length22() + JobId
                                        + StringTable.DecodeAt3358Len18() + JobId
                                        + StringTable.ReadTextAt6482Length16() + JobId
                                        + StringTable.ReadTextAt36136Length32() + JobId
                                        + StringTable.ReadTextAt15368Length30() + JobId
                                        + StringTable.ReadTextAt14566Length28() + JobId
                                        + StringTable.ExtendedHeaderColumn() + JobId
                                        + StringTable.ReadTextAt9100Length36() + JobId
                                        + StringTable.ReadTextAt12562Length34() + JobId
                                        + StringTable.ReadTextAt20064Length22() + JobId
                                        + StringTable.DecodeAt3342Len14() + JobId
                                        + StringTable.ReadTextAt17932Length24() + JobId
                                        + StringTable.ReadTextAt12084Length16() + JobId
                                        + StringTable.ReadTextAt9562Length12() + JobId
                                        + StringTable.ReadTextAt10352Length14() + JobId
                                        + StringTable.ReadTextAt11200Length28() + JobId
                                        + StringTable.ReadTextAt526Length12() + JobId
                                        + StringTable.ReadTextAt694Length8() + JobId
                                        + StringTable.DecodeAt2494Len10() + JobId
                                        + StringTable.ReadTextAt10578Length10() + JobId
                                        + StringTable.ReadTextAt4580Length12() + JobId
                                        + StringTable.ReadTextAt10332Length34() + JobId
                                        + StringTable.ReadText218()
                    );
                // Flushing puts the header on disk even if Close is never reached.
                streamWriter.Flush();
            }
            catch (Exception ex)
            {
                // Returns false on any failure; streamWriter may then be null, which silently
                // turns later WriteAction calls into no-ops.
                result = false;
                DiagnosticLogger.GetLogService().WriteError(Guid.Empty, StringTable.ReadTextAt9720Length62(), StringTable.ReadTextAt574Length14(), new string[] { ex.Message });
            }
            return result;
        }

        /// <summary>
        /// Writes an action entry
        /// </summary>
        /// <param name="actionResult"></param>
        internal void WriteAction(ExportStatistics actionResult)
        {
            try
            {
                // The job id lookup, the changes to the object and the write all run under the
                // lock, so lines from concurrent calls stay whole.
                lock (_lock)
                {
                    string JobId = SessionInfo.GetJobIDFromHashTable();

                    if (JobId == string.Empty)
                        JobId = StringTable.DefaultJobId();

                    // A null statistics object is skipped with no write and no log.
                    if (actionResult != null)
                    {
                        // Sets SiteUrl to ParentUrl with every occurrence of the
                        // ReadTextAt392Length2 text removed, or to empty when ParentUrl is null or
                        // empty. SiteUrl is not among the written values, so this changes only the
                        // object.
                        if (!string.IsNullOrEmpty(actionResult.ParentUrl))
                            actionResult.SiteUrl = actionResult.ParentUrl.Replace(StringTable.ReadTextAt392Length2(), "");
                        else
                            actionResult.SiteUrl = string.Empty;

                        // Without a successful WriteHeader the writer is null and the entry is
                        // dropped.
                        if (this.streamWriter != null)
                        {
                            actionResult.ListTitle = actionResult.ListTitle ?? string.Empty;

                            // Placeholders 0 to 24 take the 25 arguments in order, from JobId to
                            // Comments. A placeholder index above 24 in the format text throws
                            // FormatException, which the catch logs.
                            this.streamWriter.WriteLine(
                                StringTable.ReadTextAt35698Length312(),
                                JobId,
                                actionResult.ActionTime,
                                actionResult.SourceIndex,
                                actionResult.SourceAbsoluteUrl ?? string.Empty,
                                actionResult.SourceBaseUrl ?? string.Empty,
                                actionResult.ItemCount,
                                actionResult.FolderCount,
                                actionResult.FileCount,
                                actionResult.VersionCount,
                                actionResult.ExportedCount,
                                actionResult.FailedCount,
                                actionResult.Destination ?? string.Empty,
                                actionResult.ParentUrl ?? string.Empty,
                                actionResult.Result,
                                actionResult.Remarks ?? string.Empty,
                                actionResult.ResolutionTip ?? string.Empty,
                                actionResult.Status ?? string.Empty,
                                actionResult.ItemType ?? string.Empty,
                                actionResult.ActionId ?? string.Empty,
                                actionResult.TotalSize,
                                actionResult.StartTime,
                                actionResult.EndTime ?? string.Empty,
                                actionResult.Duration ?? string.Empty,
                                actionResult.UserName ?? string.Empty,
                                actionResult.Comments ?? string.Empty
                                );

                            // Flushed per entry so the file stays current while the export runs.
                            this.streamWriter.Flush();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The null check lets the log call run even when there was no statistics object to
                // read a URL from.
                DiagnosticLogger.GetLogService().WriteError(Guid.Empty, actionResult == null ? "" : actionResult.SourceAbsoluteUrl, StringTable.ReadTextAt9720Length62(), new string[] { StringTable.DecodeAt23390Len54(), ex.Message });
            }
        }

        /// <summary>
        /// Close streamwriter instance
        /// </summary>
        public void Close()
        {
            // Does nothing when no file was opened or Close already ran.
            if (this.streamWriter != null)
            {
                this.streamWriter.Flush();
                this.streamWriter.Close();
                this.streamWriter.Dispose();
                // Clearing the field makes a second Close harmless and stops later writes.
                this.streamWriter = null;
            }
        }
    }
}
