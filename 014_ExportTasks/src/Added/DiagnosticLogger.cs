// The export engine's log access (Diagnostics2.DiagnosticLogger, missing from the first commit): every form that
// the files of 014 call hands on to the shared diagnostics log of Pelvera.SharePoint.Core (Diagnostics2.LogHost).
extern alias PelveraLogging;
using System;

namespace Diagnostics2
{
    public static class DiagnosticLogger
    {
        public static PelveraLogging::Logging.ILogWriter GetInstance() => LogHost.GetLogger();
        public static PelveraLogging::Logging.ILogWriter Instance() => LogHost.GetLogger();
        public static PelveraLogging::Logging.ILogWriter GetWriter() => LogHost.GetLogger();
        public static PelveraLogging::Logging.ILogWriter GetOperationLogger() => LogHost.GetLogger();
        public static PelveraLogging::Logging.ILogWriter GetLogService() => LogHost.GetLogger();
        public static PelveraLogging::Logging.ILogWriter GetActiveLogWriter() => LogHost.GetLogger();

        /// <summary>Runs a logging action only while tracing is on.</summary>
        public static void Post(Action action) => LogHost.Trace(action);
        public static void Enqueue(Action action) => LogHost.Trace(action);
        public static void Trace(Action action) => LogHost.Trace(action);
    }
}
