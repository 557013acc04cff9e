// The migrator engine's log access (missing from the first commit): every form the engine's files call hands back the
// application log writer of the logging library (part 016).
using Pelvera.Windows.Application.Logging;

namespace Logging
{
    public static class ExportLogger
    {
        public static IErrorLogWriter GetInstance()
        {
            return LogManager.GetLogger();
        }

        public static IErrorLogWriter Instance()
        {
            return LogManager.GetLogger();
        }

        public static IErrorLogWriter GetLogger()
        {
            return LogManager.GetLogger();
        }

        public static IErrorLogWriter GetErrorLogWriter()
        {
            return LogManager.GetLogger();
        }
    }
}
