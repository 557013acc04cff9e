// Missing log entry point of the list exporter (Diagnostics.LogProvider): hands on to the product's error log (017).
using Pelvera.Windows.Application.Logging;

namespace Diagnostics
{
    public sealed class LogProvider
    {
        private static readonly LogProvider instance = new LogProvider();

        public static LogProvider GetInstance() { return instance; }
        public static LogProvider GetErrorLogWriter() { return instance; }
        public static LogProvider GetManager() { return instance; }
        public static LogProvider GetLogger() { return instance; }
        public static LogProvider Instance() { return instance; }

        public bool WriteToLog(string moduleName, string functionName, params object[] messages)
        {
            var writer = ErrorLog.ActiveErrorLogWriter;
            return writer != null && writer.WriteToLog(moduleName, functionName, messages);
        }
    }
}
