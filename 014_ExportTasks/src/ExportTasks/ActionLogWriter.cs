/*
 * Writes a delimited action log. WriteHeader creates the folder, opens a UTF-16 file there
 * (overwriting any earlier one) and writes a header row. WriteAction then appends one escaped row
 * per ActionLogEntry under a lock, and Close releases the file. Rows are dropped while no writer
 * is open.
 */
using App.Resources;
using App.Sharepoint.Export;
using Diagnostics2;
using FormatHelper;
using SessionContext;
using System;
using System.IO;

namespace ExportTasks
{
internal class ActionLogWriter
{
#region Fields
/// <summary>
/// Null until WriteHeader succeeds and again after Close; WriteAction checks it before writing.
/// </summary>
private StreamWriter streamWriter;
/// <summary>
/// Serializes WriteAction so that rows from concurrent callers do not interleave.
/// </summary>
private object _logLock = new object();
private string logPath = string.Empty;
#endregion

#region Constructors
 internal ActionLogWriter(string LogPath)
{
logPath =  LogPath;
}
#endregion

#region Methods - Private/Internal
/// <summary>
/// Initializes the writer and starts writing the file with datatable column headers.
/// </summary>
internal bool WriteHeader()
{
bool _isLoggerRedirected = true;
try
{
if (!Directory.Exists(logPath))
{
  Directory.CreateDirectory(logPath);
}
// The session delimiter wins, and an empty one falls back to the StringTable default; WriteAction
// repeats this lookup for every row.
string delimiter = SessionInfo.GetDelimiter() ;
if (delimiter == string.Empty)
 delimiter = StringTable.ReadDelimiter() ;
// The file name is appended straight onto logPath, so logPath needs a trailing separator for the
// file to land inside the created folder.
streamWriter = new StreamWriter($@"{logPath}{StringTable.ReadTextAt19308Length38()}", false, System.Text.Encoding.Unicode);
// Fourteen escaped column names, matching the fourteen entry fields WriteAction writes per row.
streamWriter.WriteLine(string.Concat(new string[] {
 StringMatcher.Escape(StringTable.ReadTextAt20326Length24()), delimiter,
 StringMatcher.Escape(StringTable.ReadTextAt21362Length22()), delimiter,
 StringMatcher.Escape(StringTable.ReadTextAt17098Length34()), delimiter,
 StringMatcher.Escape(StringTable.ReadTextAt19582Length26()), delimiter,
 StringMatcher.Escape(StringTable.ReadTextAt6482Length16()), delimiter,
 StringMatcher.Escape(StringTable.ReadTextAt20064Length22()), delimiter,
 StringMatcher.Escape(StringTable.DecodeAt3342Len14()), delimiter,
 StringMatcher.Escape(StringTable.ReadTextAt1800Length8()), delimiter,
 StringMatcher.Escape(StringTable.ReadTextAt17932Length24()), delimiter,
 StringMatcher.Escape(StringTable.ReadTextAt10352Length14()), delimiter,
 StringMatcher.Escape(StringTable.ReadTextAt11200Length26()), delimiter,
 StringMatcher.Escape(StringTable.ReadTextAt526Length12()), delimiter,
 StringMatcher.Escape(StringTable.ReadTextAt694Length8()), delimiter,
 StringMatcher.Escape(StringTable.ReadText218()) }));
streamWriter.Flush();
}
catch (Exception _exception)
{
// A failure in creating the folder or opening the file is logged and reported as false instead of
// thrown.
_isLoggerRedirected = false;
DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadTextAt26606Length44(), StringTable.ReadTextAt574Length14(), _exception.Message);
}
return _isLoggerRedirected;
}
/// <summary>
/// Writes item info to the file with proper delimiters.
/// </summary>
internal void WriteAction(ActionLogEntry resultData)
{
try
{
lock (_logLock)
{
string delimiter = SessionInfo.GetDelimiter() ;
if (delimiter == string.Empty)
 delimiter = StringTable.ReadDelimiter() ;
// Mutates the caller's entry: a set version has a StringTable substring removed, and null becomes
// empty.
if (!string.IsNullOrEmpty(resultData.ActionFileVersion))
{
resultData.ActionFileVersion = resultData.ActionFileVersion.Replace(StringTable.ReadTextAt392Length2(), "");
}
else
resultData.ActionFileVersion = string.Empty;
if(streamWriter != null)
{
// The delimiter is passed as the first format argument, ahead of the fourteen escaped fields.
streamWriter.WriteLine(StringTable.ReadTextAt14044Length172(), delimiter,
 StringMatcher.Escape(resultData.ActionTime), StringMatcher.Escape(resultData.SourceIndex), StringMatcher.Escape(resultData.ActionSourceAbsoluteURL), StringMatcher.Escape(resultData.ActionSourceBaseURL), StringMatcher.Escape(resultData.ActionItemName), StringMatcher.Escape(resultData.ActionDestination), StringMatcher.Escape(resultData.ActionFileVersion), StringMatcher.Escape(resultData.ActionFileSize), StringMatcher.Escape(resultData.ActionResult), StringMatcher.Escape(resultData.ActionRemarks), StringMatcher.Escape(resultData.ActionResolutionTip), StringMatcher.Escape(resultData.ActionStatus), StringMatcher.Escape(resultData.ActionItemType), StringMatcher.Escape(resultData.ActionID)) ;
streamWriter.Flush();
}
}
}
catch (Exception _exception)
{
// Write failures are logged rather than rethrown, so the caller carries on with its next entry.
DiagnosticLogger.GetInstance().WriteError(Guid.NewGuid(), StringTable.ReadTextAt26606Length44(), StringTable.DecodeAt13286Len26(), _exception.Message);
}
}
/// <summary>
/// End Logging
/// </summary>
public void Close()
{
if(streamWriter != null)
{
streamWriter.Flush();
streamWriter.Close();
streamWriter.Dispose();
// Nulling the writer makes a second Close do nothing and turns later WriteAction calls into
// no-ops.
streamWriter = null;
}
}
#endregion
}
}
