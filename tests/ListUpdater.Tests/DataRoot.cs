using System;
using System.IO;
using Pelvera.Windows.Application.Logging;

namespace ListUpdater.Tests
{
    /// <summary>Points the task manager's data folders at a fresh temporary folder for one test.</summary>
    internal sealed class DataRoot : IDisposable
    {
        public DataRoot()
        {
            Path = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "allList_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path);
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path);
            // The program opens its error log at start; the code under test writes to it.
            IErrorLogWriter writer = ErrorLog.CreateErrorLogWriter(LogFileType.Text);
            writer.ErrorLogPath = Path;
        }

        /// <summary>The error log's text so far.</summary>
        public string LogText
        {
            get
            {
                string file = System.IO.Path.Combine(Path, ErrorLog.ActiveErrorLogWriter.ErrorLogFile);
                return File.Exists(file) ? File.ReadAllText(file) : string.Empty;
            }
        }

        public string Path { get; }

        public void Dispose()
        {
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter);
            ErrorLog.ActiveErrorLogWriter = null;
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", null);
            try { Directory.Delete(Path, true); } catch { }
        }
    }
}
