namespace Logging
{
    /// <summary>
    /// The application's error log (Pelvera.Windows.Application.Logging.ErrorLog) under the name that part 039's
    /// dialogs use (Logging.ErrorLog) where this library's Logging namespace hides that one.
    /// </summary>
    public static class ErrorLog
    {
        public static Pelvera.Windows.Application.Logging.IErrorLogWriter ActiveErrorLogWriter
        {
            get { return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter; }
        }
    }
}
