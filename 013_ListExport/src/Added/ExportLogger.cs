// The list exporter's log access (Logging.ExportLogger, missing from the first commit): hands back the application
// log writer of the logging library (part 016). Internal: 018 fills the same name for its own files.
using Pelvera.Windows.Application.Logging;

namespace Logging
{
    internal static class ExportLogger
    {
        public static IErrorLogWriter GetLogger()
        {
            return LogManager.GetLogger();
        }
    }
}
