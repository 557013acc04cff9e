/*
 * Writes a job's action log as a UTF-16 text file. WriteHeader creates the target directory, opens
 * the file and writes one header line. WriteAction then appends one formatted line per
 * ActionLogEntry, and Dispose flushes and releases the file. The calls must come in that order,
 * because WriteAction writes only while the writer opened by WriteHeader is held. Both writing
 * methods read the job id from the session on each call, fall back to a default when it is empty,
 * and flush at once. Failures go to the diagnostic log and are not thrown.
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
    /// Writes the action log
    /// </summary>
    internal class ActionLogWriter3 : IDisposable
    {
        /// <summary>
        /// StreamWriter instance
        /// </summary>
        private StreamWriter streamWriter;
        /// <summary>
        /// Serializes WriteAction calls, because entries may come from several threads and a
        /// StreamWriter must not be written to concurrently.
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
        internal ActionLogWriter3(string filepath)
        {
            // Only stores the directory path; nothing touches the disk until WriteHeader runs.
            m_filepath = filepath;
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
                // Creates the directory if it is absent so the StreamWriter below can open a file
                // in it; a failure here lands in the catch and makes the result false.
                if (!Directory.Exists(m_filepath))
                    Directory.CreateDirectory(m_filepath);

                string JobId = SessionInfo.GetJobIDFromHashTable();

                if (JobId == string.Empty)
                    JobId = StringTable.DefaultJobId();

                // The file path is the plain concatenation of m_filepath and the table text, so
                // the ending of m_filepath shapes the final path. Passing false overwrites any
                // existing file, and Encoding.Unicode writes UTF-16 little-endian with a byte
                // order mark.
                streamWriter = new StreamWriter(m_filepath + StringTable.ReadTextAt24528Length32(), false, System.Text.Encoding.Unicode);
                // One header line: thirteen table texts, each followed by the job id, closed by a
                // last table text.
                streamWriter.WriteLine(StringTable.ReadTextAt20326Length24() + JobId
                    + StringTable.ReadTextAt21362Length22() + JobId
                    + StringTable.ReadTextAt17098Length34() + JobId
                    + StringTable.ReadTextAt19582Length26() + JobId
                    + StringTable.ReadTextAt6482Length16() + JobId
                    + StringTable.ReadTextAt20064Length22() + JobId
                    + StringTable.DecodeAt3342Len14() + JobId
                    + StringTable.ReadTextAt1800Length8() + JobId
                    + StringTable.ReadTextAt17932Length24() + JobId
                    + StringTable.ReadTextAt10352Length14() + JobId
                    + StringTable.ReadTextAt11200Length26() + JobId
                    + StringTable.ReadTextAt526Length12() + JobId
                    + StringTable.ReadTextAt694Length8() + JobId
                    + StringTable.ReadText218()
              );
                // Flushing at once puts the header on disk even if the process ends before
                // Dispose.
                streamWriter.Flush();
            }
            catch (Exception ex)
            {
                // On any failure the method returns false and streamWriter may stay unset, in
                // which case later WriteAction calls write nothing.
                result = false;
                DiagnosticLogger.GetLogService().WriteError(Guid.Empty, StringTable.ReadTextAt23612Length30(), StringTable.ReadTextAt574Length14(), new string[] { ex.Message });
            }
            return result;
        }

        /// <summary>
        /// Writes an action entry
        /// </summary>
        /// <param name="actionResult"></param>
        internal void WriteAction(ActionLogEntry actionResult)
        {
            try
            {
                // The session lookup, the changes to the entry and the write all happen under the
                // lock, so lines from concurrent WriteAction calls don't interleave.
                lock (_lock)
                {
                    string JobId = SessionInfo.GetJobIDFromHashTable();

                    if (JobId == string.Empty)
                        JobId = StringTable.DefaultJobId();

                    // Removes every occurrence of the ReadTextAt392Length2 text from the version
                    // and turns null into empty; the change is stored on the entry object itself.
                    if (!string.IsNullOrEmpty(actionResult.ActionFileVersion))
                        actionResult.ActionFileVersion = actionResult.ActionFileVersion.Replace(StringTable.ReadTextAt392Length2(), "");
                    else
                        actionResult.ActionFileVersion = string.Empty;

                    // Without a successful WriteHeader, streamWriter is null and the entry is
                    // dropped without any log.
                    if (this.streamWriter != null)
                    {
                        actionResult.ActionSourceAbsoluteURL = actionResult.ActionSourceAbsoluteURL ?? string.Empty;
                        actionResult.ActionSourceBaseURL = actionResult.ActionSourceBaseURL ?? string.Empty;

                        // Composite formatting fills placeholders 0 to 14 with the 15 arguments in
                        // order, from JobId to ActionID. A placeholder index above 14 in the
                        // format text throws FormatException, which the catch logs.
                        this.streamWriter.WriteLine(
                            StringTable.ReadTextAt14044Length172(),
                            JobId,
                            actionResult.ActionTime,
                            actionResult.SourceIndex,
                            actionResult.ActionSourceAbsoluteURL ?? string.Empty,
                            actionResult.ActionSourceBaseURL ?? string.Empty,
                            actionResult.ActionItemName ?? string.Empty,
                            actionResult.ActionDestination ?? string.Empty,
                            actionResult.ActionFileVersion ?? string.Empty,
                            actionResult.ActionFileSize ?? string.Empty,
                            actionResult.ActionResult,
                            actionResult.ActionRemarks ?? string.Empty,
                            actionResult.ActionResolutionTip ?? string.Empty,
                            actionResult.ActionStatus ?? string.Empty,
                            actionResult.ActionItemType,
                            actionResult.ActionID ?? string.Empty);

                        this.streamWriter.Flush();
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged and swallowed, so a bad entry does not stop the caller.
                DiagnosticLogger.GetLogService().WriteError(Guid.Empty, StringTable.ReadTextAt23612Length30(), StringTable.DecodeAt13286Len26(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Dispose streamwriter instance
        /// </summary>
        public void Dispose()
        {
            if (this.streamWriter != null)
            {
                this.streamWriter.Flush();
                this.streamWriter.Close();
                this.streamWriter.Dispose();
                // Clearing the field makes a repeated Dispose a no-op and turns later WriteAction
                // calls into no-ops.
                this.streamWriter = null;
            }
        }
    }
}
