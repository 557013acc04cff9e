using Pelvera.Windows.Application.Logging;

namespace App.Core
{
    /// <summary>
    /// Gives the application's error log writer (<see cref="ErrorLog.ActiveErrorLogWriter"/>).
    /// </summary>
    internal static class LoggerProvider
    {
        internal static IErrorLogWriter GetErrorLogWriter() => ErrorLog.ActiveErrorLogWriter;

        internal static IErrorLogWriter GetInstance() => ErrorLog.ActiveErrorLogWriter;
    }
}
