using Pelvera.Windows.Application.Logging;

namespace LogAccess
{
	/// <summary>
	/// The application's error log writer under the name that the list exporter, updater and evaluation
	/// counter classes call; it is <see cref="Logging.LogManager.GetLogger"/>.
	/// </summary>
	public static class ErrorLogAccess
	{
		public static IErrorLogWriter GetErrorLogWriter()
		{
			return Logging.LogManager.GetLogger();
		}
	}
}
