// Missing logging entry point of this part (Diagnostics2.LogHost) and the other names under which the
// files of this part reach the same log. Every name hands on to the diagnostics log of 016
// (Logging.LogManager); while no log file is open, messages are dropped.
extern alias PelveraLogging;
using System;

namespace Diagnostics2
{
    public static class LogHost
    {
        private sealed class NullLogWriter : PelveraLogging::Logging.ILogWriter
        {
            public string LogFilePath => string.Empty;
            public void Dispose() { }
            public void WriteLine(Guid correlationId, string moduleName, string methodName, params string[] messages) { }
            public void WriteError(Guid correlationId, string moduleName, string methodName, params string[] messages) { }
            public void WriteWarning(Guid correlationId, string moduleName, string methodName, params string[] messages) { }
        }

        private static readonly PelveraLogging::Logging.ILogWriter nullWriter = new NullLogWriter();

        public static PelveraLogging::Logging.ILogWriter GetLogger() => PelveraLogging::Logging.LogManager.Current ?? nullWriter;
        public static PelveraLogging::Logging.ILogWriter GetInstance() => GetLogger();
        public static PelveraLogging::Logging.ILogWriter GetDefaultInstance() => GetLogger();
        public static PelveraLogging::Logging.ILogWriter CurrentInstance() => GetLogger();
        public static PelveraLogging::Logging.ILogWriter GetTraceManager() => GetLogger();
        public static PelveraLogging::Logging.ILogWriter GetActiveLogWriter() => GetLogger();

        /// <summary>Runs the action only while tracing is on.</summary>
        public static void Trace(Action action)
        {
            if (PelveraLogging::Logging.LogManager.TracingEnabled) action();
        }
        public static void Verbose(Action action) => Trace(action);
        public static void WriteVerbose(Action action) => Trace(action);
        public static void Debug(Action action) => Trace(action);
        public static void Execute(Action action) => Trace(action);
        public static void Run(Action action) => Trace(action);

        public static void ExecuteWithoutException(Action action)
        {
            try { Trace(action); } catch (Exception) { }
        }
    }
}

namespace Pelvera.Windows.Logging
{
    public static class LogService
    {
        public static PelveraLogging::Logging.ILogWriter ActiveLogWriter => Diagnostics2.LogHost.GetLogger();
        public static void Trace(Action action) => Diagnostics2.LogHost.Trace(action);
    }
}

namespace Pelvera.SharePoint.Core
{
    internal static class Logger
    {
        public static PelveraLogging::Logging.ILogWriter Current() => Diagnostics2.LogHost.GetLogger();
        public static PelveraLogging::Logging.ILogWriter GetLogger() => Diagnostics2.LogHost.GetLogger();
        public static PelveraLogging::Logging.ILogWriter GetInstance() => Diagnostics2.LogHost.GetLogger();
        public static PelveraLogging::Logging.ILogWriter Instance() => Diagnostics2.LogHost.GetLogger();
        public static void Debug(Action action) => Diagnostics2.LogHost.Trace(action);
        public static void RunVerbose(Action action) => Diagnostics2.LogHost.Trace(action);
        public static void WriteLine(Guid correlationId, string moduleName, string methodName, params string[] messages) => Diagnostics2.LogHost.GetLogger().WriteLine(correlationId, moduleName, methodName, messages);
        public static void WriteWarning(Guid correlationId, string moduleName, string methodName, params string[] messages) => Diagnostics2.LogHost.GetLogger().WriteWarning(correlationId, moduleName, methodName, messages);
        public static void WriteError(Guid correlationId, string moduleName, string methodName, params string[] messages) => Diagnostics2.LogHost.GetLogger().WriteError(correlationId, moduleName, methodName, messages);
    }
    internal static class LogManager
    {
        public static PelveraLogging::Logging.ILogWriter GetLogger() => Diagnostics2.LogHost.GetLogger();
        public static PelveraLogging::Logging.ILogWriter Instance => Diagnostics2.LogHost.GetLogger();
    }
    internal static class SPLogger
    {
        public static PelveraLogging::Logging.ILogWriter GetLogger() => Diagnostics2.LogHost.GetLogger();
    }
    internal static class ObjectFactory
    {
        public static PelveraLogging::Logging.ILogWriter GetLogWriter() => Diagnostics2.LogHost.GetLogger();
    }
    internal static class DebugHelper
    {
        public static PelveraLogging::Logging.ILogWriter GetInstance() => Diagnostics2.LogHost.GetLogger();
        public static void ShowMethodDebugInfo(Action action) => Diagnostics2.LogHost.Trace(action);
    }
}

namespace Pelvera.SharePoint.Core.Diagnostics
{
    public static class Diagnostics
    {
        public static PelveraLogging::Logging.ILogWriter Current => Diagnostics2.LogHost.GetLogger();
    }
    public static class EventLog
    {
        public static PelveraLogging::Logging.ILogWriter GetInstance() => Diagnostics2.LogHost.GetLogger();
    }
    public static class TracerFactory
    {
        public static PelveraLogging::Logging.ILogWriter Logger => Diagnostics2.LogHost.GetLogger();
    }
}

namespace Pelvera.SharePoint.Core.SiteDataManagement
{
    internal static class TraceHelper
    {
        public static PelveraLogging::Logging.ILogWriter GetLogger() => Diagnostics2.LogHost.GetLogger();
    }
}

namespace Pelvera.SharePoint.Core.Logging
{
    public static class Log
    {
        public static PelveraLogging::Logging.ILogWriter Current => Diagnostics2.LogHost.GetLogger();
    }
}

namespace Pelvera.Common.Logging
{
    public static class ExceptionLogger
    {
        public static PelveraLogging::Logging.ILogWriter Instance => Diagnostics2.LogHost.GetLogger();
    }
}

namespace Pelvera.Common.Logger
{
    public static class LogWriter
    {
        public static PelveraLogging::Logging.ILogWriter GetInstance() => Diagnostics2.LogHost.GetLogger();
    }
}

namespace LogFileWriter
{
    public static class LogWriter
    {
        public static PelveraLogging::Logging.ILogWriter GetInstance() => Diagnostics2.LogHost.GetLogger();
    }
}

namespace App.Principals
{
    internal static class LoggingManager
    {
        public static PelveraLogging::Logging.ILogWriter Instance => Diagnostics2.LogHost.GetLogger();
    }
}

namespace Pelvera.SharePoint.Core
{
    internal static class LogFactory
    {
        public static PelveraLogging::Logging.ILogWriter Default() => Diagnostics2.LogHost.GetLogger();
    }
}

namespace Pelvera.SharePoint.Core.EnterpriseLibrary.ExceptionHandling
{
    internal static class ExceptionLogger
    {
        public static void LogInfo(Guid correlationId, string moduleName, string methodName, params string[] messages) => Diagnostics2.LogHost.GetLogger().WriteLine(correlationId, moduleName, methodName, messages);
        public static void LogWarning(Guid correlationId, string moduleName, string methodName, params string[] messages) => Diagnostics2.LogHost.GetLogger().WriteWarning(correlationId, moduleName, methodName, messages);
        public static void LogError(Guid correlationId, string moduleName, string methodName, params string[] messages) => Diagnostics2.LogHost.GetLogger().WriteError(correlationId, moduleName, methodName, messages);
    }
}

namespace Pelvera.SharePoint.Core
{
    internal static class Tracer
    {
        public static void WriteLine(Guid correlationId, string moduleName, string methodName, params string[] messages) => Diagnostics2.LogHost.GetLogger().WriteLine(correlationId, moduleName, methodName, messages);
        public static void WriteWarning(Guid correlationId, string moduleName, string methodName, params string[] messages) => Diagnostics2.LogHost.GetLogger().WriteWarning(correlationId, moduleName, methodName, messages);
        public static void WriteError(Guid correlationId, string moduleName, string methodName, params string[] messages) => Diagnostics2.LogHost.GetLogger().WriteError(correlationId, moduleName, methodName, messages);
    }
}

namespace Pelvera.SharePoint.Core.OneDrive
{
    internal static class Log
    {
        public static void WriteError(Guid correlationId, string moduleName, string methodName, params string[] messages) => Diagnostics2.LogHost.GetLogger().WriteError(correlationId, moduleName, methodName, messages);
    }
}

namespace Pelvera.Common.Logging
{
    public static class LoggingService
    {
        public static PelveraLogging::Logging.ILogWriter Get() => Diagnostics2.LogHost.GetLogger();
    }
}
