/*
 * Writes an action log as a text file. OpenLog creates the target directory if needed, opens a new
 * UTF-16 file and writes one header line. WriteAction then adds one record per ActionLogEntry, and
 * Close flushes and releases the file. The header and each record both hold fourteen values, each
 * passed through FormatHelper.StringMatcher.EncodeString. Records are separated by the session's
 * newline, or by a string-table terminator when the session returns an empty one. Calls must run
 * in the order OpenLog, WriteAction any number of times, then Close; writes made before OpenLog
 * succeeds, or after Close, are skipped.
 */
using App.Sharepoint.Export;
using App.Resources;
using System;
using System.IO;
using System.Text;

namespace ExportTasks
{
    class ActionLogWriter2
    {
        /// <summary>
        /// Null until OpenLog succeeds and again after Close; WriteAction checks it and writes
        /// nothing while it is null.
        /// </summary>
        StreamWriter writer;
        /// <summary>
        /// Directory that holds the log; the file name is added to it in OpenLog.
        /// </summary>
        string sLogFilePath = string.Empty;
        /// <summary>
        /// Private lock object that serialises WriteAction calls so records from several threads do
        /// not interleave.
        /// </summary>
        object loglock = new object();

        /// <summary>
        /// Only stores the directory; nothing touches the disk until OpenLog.
        /// </summary>
        internal ActionLogWriter2(string path)
        {
            sLogFilePath = path;
        }

        /// <summary>
        /// Returns false instead of throwing when any step fails; the error is sent to the
        /// operation logger and writer may stay null.
        /// </summary>
        internal bool OpenLog()
        {
            bool bOpenedLogFile = true;

            try
            {
                // Creates the whole directory chain when it is missing, so the StreamWriter below
                // does not fail for want of a folder.
                if (!Directory.Exists(sLogFilePath))
                {
                    Directory.CreateDirectory(sLogFilePath);
                }
                // An empty session newline falls back to the string-table terminator; the same
                // rule is applied again in WriteAction.
                string sNewLine = SessionContext.SessionInfo.GetNewLine();
                if (sNewLine == string.Empty)
                {
                    sNewLine = StringTable.LineTerminator();
                }

                // The file name is added by plain string concatenation with no separator inserted.
                // Passing false for append truncates any earlier log at that path, and
                // Encoding.Unicode writes UTF-16 little-endian with a byte-order mark.
                writer = new StreamWriter(sLogFilePath + StringTable.ReadTextAt22678Length38(), false, Encoding.Unicode);
                // The header is fourteen encoded string-table entries joined by the newline. This
                // matches the fourteen entry values that WriteAction writes for each record.
                writer.WriteLine(FormatHelper.StringMatcher.EncodeString(StringTable.ReadTextAt20326Length24())
                                            + sNewLine
                                            + FormatHelper.StringMatcher.EncodeString(StringTable.ReadTextAt21362Length22())
                                            + sNewLine
                                            + FormatHelper.StringMatcher.EncodeString(StringTable.ReadTextAt17098Length34())
                                            + sNewLine
                                            + FormatHelper.StringMatcher.EncodeString(StringTable.ReadTextAt19582Length26())
                                            + sNewLine
                                            + FormatHelper.StringMatcher.EncodeString(StringTable.ReadTextAt6482Length16())
                                            + sNewLine
                                            + FormatHelper.StringMatcher.EncodeString(StringTable.ReadTextAt20064Length22())
                                            + sNewLine
                                            + FormatHelper.StringMatcher.EncodeString(StringTable.DecodeAt3342Len14())
                                            + sNewLine
                                            + FormatHelper.StringMatcher.EncodeString(StringTable.ReadTextAt1800Length8())
                                            + sNewLine
                                            + FormatHelper.StringMatcher.EncodeString(StringTable.ReadTextAt17932Length24())
                                            + sNewLine
                                            + FormatHelper.StringMatcher.EncodeString(StringTable.ReadTextAt10352Length14())
                                            + sNewLine
                                            + FormatHelper.StringMatcher.EncodeString(StringTable.ReadTextAt11200Length26())
                                            + sNewLine
                                            + FormatHelper.StringMatcher.EncodeString(StringTable.ReadTextAt526Length12())
                                            + sNewLine
                                            + FormatHelper.StringMatcher.EncodeString(StringTable.ReadTextAt694Length8())
                                            + sNewLine
                                            + FormatHelper.StringMatcher.EncodeString(StringTable.ReadText218()));
                // Flushing here puts the header on disk even if the process ends before Close is
                // called.
                writer.Flush();
            }
            catch (Exception Exp)
            {
                // If the writer was already created and a later step threw, writer keeps that
                // object even though the method reports failure.
                bOpenedLogFile = false;

                Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.Empty, StringTable.ReadTextAt14998Length44(), StringTable.ReadTextAt574Length14(), new string[] { Exp.Message });
            }

            return bOpenedLogFile;
        }

        /// <summary>
        /// Exceptions are logged and swallowed, so one bad entry does not stop the export. This
        /// method also changes the caller's entry: it sets log.ActionFileVersion before formatting.
        /// </summary>
        internal void WriteAction(ActionLogEntry log)
        {
            try
            {
                lock (loglock)
                {
                    string sNewLine = SessionContext.SessionInfo.GetNewLine();
                    if (sNewLine == string.Empty)
                    {
                        sNewLine = StringTable.LineTerminator();
                    }

                    // A string-table substring is removed from the version, and a null or empty
                    // version becomes string.Empty. The later null fallback on this field
                    // therefore never applies.
                    if (!string.IsNullOrEmpty(log.ActionFileVersion))
                    {
                        log.ActionFileVersion = log.ActionFileVersion.Replace(StringTable.ReadTextAt392Length2(), "");
                    }
                    else
                    {
                        log.ActionFileVersion = string.Empty;
                    }

                    if (writer != null)
                    {
                        // The newline is the first format argument, and fourteen encoded entry
                        // fields follow it. Five of these fields (time, source index, result, item
                        // type and ID) have no null fallback, unlike the others.
                        writer.WriteLine(StringTable.ReadTextAt14044Length172()
                                                    , sNewLine
                                                    , FormatHelper.StringMatcher.EncodeString(log.ActionTime)
                                                    , FormatHelper.StringMatcher.EncodeString(log.SourceIndex)
                                                    , FormatHelper.StringMatcher.EncodeString(log.ActionSourceAbsoluteURL ?? string.Empty)
                                                    , FormatHelper.StringMatcher.EncodeString(log.ActionSourceBaseURL ?? string.Empty)
                                                    , FormatHelper.StringMatcher.EncodeString(log.ActionItemName ?? string.Empty)
                                                    , FormatHelper.StringMatcher.EncodeString(log.ActionDestination ?? string.Empty)
                                                    , FormatHelper.StringMatcher.EncodeString(log.ActionFileVersion ?? string.Empty)
                                                    , FormatHelper.StringMatcher.EncodeString(log.ActionFileSize ?? string.Empty)
                                                    , FormatHelper.StringMatcher.EncodeString(log.ActionResult)
                                                    , FormatHelper.StringMatcher.EncodeString(log.ActionRemarks ?? string.Empty)
                                                    , FormatHelper.StringMatcher.EncodeString(log.ActionResolutionTip ?? string.Empty)
                                                    , FormatHelper.StringMatcher.EncodeString(log.ActionStatus ?? string.Empty)
                                                    , FormatHelper.StringMatcher.EncodeString(log.ActionItemType)
                                                    , FormatHelper.StringMatcher.EncodeString(log.ActionID));
                        // Flushing after each record puts completed entries on disk even if Close
                        // is never reached.
                        writer.Flush();
                    }
                }
            }
            catch (Exception Exp)
            {
                // Only the exception message is logged; the entry that failed is not written.
                Diagnostics2.DiagnosticLogger.GetOperationLogger().WriteError(Guid.Empty, StringTable.ReadTextAt14998Length44(), StringTable.DecodeAt13286Len26(), new string[] { Exp.Message });
            }
        }

        /// <summary>
        /// A second call finds writer null and does nothing. After Close, WriteAction silently
        /// skips writes until OpenLog runs again.
        /// </summary>
        public void Close()
        {
            if (writer != null)
            {
                writer.Flush();
                writer.Close();
                writer.Dispose();
                writer = null;
            }
        }
    }
}
