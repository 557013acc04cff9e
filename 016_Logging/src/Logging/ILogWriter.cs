using System;

namespace Logging
{
	/// <summary>
	/// Diagnostics logging for the framework.
	/// </summary>
	public interface ILogWriter : IDisposable
	{
		/// <summary>
		/// Gets the log file path.
		/// </summary>
		string LogFilePath { get; }

		/// <summary>
		/// Logs INFO diagnostic message.
		/// </summary>
		/// <param name="correlationId"></param>
		/// <param name="moduleName"></param>
		/// <param name="methodName"></param>
		/// <param name="messages"></param>
		void WriteLine(Guid correlationId, string moduleName, string methodName, params string[] messages);

		/// <summary>
		/// Logs ERROR diagnostic message.
		/// </summary>
		/// <param name="correlationId"></param>
		/// <param name="moduleName"></param>
		/// <param name="methodName"></param>
		/// <param name="messages"></param>
		void WriteError(Guid correlationId, string moduleName, string methodName, params string[] messages);

		/// <summary>
		/// Logs WARNING diagnostic message.
		/// </summary>
		/// <param name="correlationId"></param>
		/// <param name="moduleName"></param>
		/// <param name="methodName"></param>
		/// <param name="messages"></param>
		void WriteWarning(Guid correlationId, string moduleName, string methodName, params string[] messages);
	}
}
