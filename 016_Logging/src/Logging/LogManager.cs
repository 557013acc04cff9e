using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Pelvera.Windows.Application.Logging;

namespace Logging
{
	/// <summary>
	/// Diagnostic helpers.
	/// </summary>
	public sealed class LogManager
	{
		private sealed class FileLogWriter : ILogWriter
		{
			private readonly string path;

			private readonly string prefix;

			private readonly IReadOnlyDictionary<string, string> headers;

			private string timestamp;

			private string logFilePath;

			private FileStream fileStream;

			private StreamWriter streamWriter;

			private object syncRoot = new object();

			private long maxFileSize = 26214400L;

			private long bytesWritten;

			private StringBuilder lineBuilder;

			/// <summary>
			/// Returns the path of the log file being written.
			/// </summary>
			public string LogFilePath2
			{
				get
				{
					return logFilePath;
				}
			}

			string ILogWriter.LogFilePath => LogFilePath2;

			/// <summary>
			/// Initializes a new instance of the <see cref="LogManager.FileLogWriter" /> class.
			/// </summary>
			/// <param name="path">
			/// The path to write the log file into.
			/// </param>
			/// <param name="prefix">
			/// The file name prefix.
			/// </param>
			/// <param name="headers">
			/// The dictionary of headers to include at top of the log file.
			/// </param>
			internal FileLogWriter(string path, string prefix, IReadOnlyDictionary<string, string> headers)
			{
				this.path = path;
				this.prefix = prefix;
				this.headers = headers;
				lineBuilder = new StringBuilder(1024);
				Open();
			}

			/// <summary>
			/// Releases the object.
			/// </summary>
			public void Dispose()
			{
				lock (syncRoot)
				{
					Close();
				}
			}

			/// <summary>
			/// Opens a FileStream to write the logs.
			/// </summary>
			private void Open()
			{
				timestamp = DateTime.Now.ToString("yyyyMMdd-HHmmss");
				logFilePath = string.Format("{0}\\{1}_{2}.txt", path, prefix, timestamp);
				if (fileStream == null && !File.Exists(logFilePath))
				{
					fileStream = new FileStream(logFilePath, FileMode.CreateNew, FileAccess.Write, FileShare.Read);
					streamWriter = new StreamWriter(fileStream, Encoding.Unicode);
					bytesWritten = 0L;
					WriteHeaders();
				}
				else
				{
					Close();
					throw new ApplicationException("Unable to proceed with log file opening");
				}
			}

			/// <summary>
			/// Writes headers into open log file.
			/// </summary>
			private void WriteHeaders()
			{
				if (streamWriter != null)
				{
					foreach (KeyValuePair<string, string> header in headers)
					{
						streamWriter.WriteLine($"#{header.Key}:\t{header.Value}");
					}
					streamWriter.WriteLine("");
					streamWriter.Flush();
				}
			}

			/// <summary>
			/// Closes and releases all resources.
			/// </summary>
			private void Close()
			{
				if (streamWriter != null)
				{
					streamWriter.Close();
					streamWriter.Dispose();
					streamWriter = null;
				}
				if (fileStream != null)
				{
					fileStream.Close();
					fileStream.Dispose();
					fileStream = null;
				}
			}

			private void Write(Guid correlationId, string level, string moduleName, string methodName, string message)
			{
				lineBuilder.AppendFormat("{0:yyyy-MM-dd HH:mm:ss}\t{1}\t{2}\t{3}\t{4}\t{5}", DateTime.Now, correlationId.ToString(), level, moduleName, methodName, message);
				int num = lineBuilder.Length;
				bytesWritten += num;
				streamWriter.WriteLine(lineBuilder.ToString());
				streamWriter.Flush();
				lineBuilder.Remove(0, num);
				RollIfNeeded();
			}

			/// <summary>
			/// Rolls the log file on file size exceeding 25MB.
			/// </summary>
			private void RollIfNeeded()
			{
				if (bytesWritten >= maxFileSize)
				{
					Close();
					Open();
				}
			}

			/// <summary>
			/// Logs a diagnostic message.
			/// </summary>
			/// <param name="correlationId"></param>
			/// <param name="moduleName"></param>
			/// <param name="methodName"></param>
			/// <param name="messages"></param>
			public void WriteLine(Guid correlationId, string moduleName, string methodName, params string[] messages)
			{
				lock (syncRoot)
				{
					if (streamWriter != null)
					{
						Write(correlationId, "INF", moduleName, methodName, string.Join("\t", messages));
					}
				}
			}

			/// <summary>
			/// Logs a diagnostic message.
			/// </summary>
			/// <param name="correlationId"></param>
			/// <param name="moduleName"></param>
			/// <param name="methodName"></param>
			/// <param name="messages"></param>
			public void WriteError(Guid correlationId, string moduleName, string methodName, params string[] messages)
			{
				lock (syncRoot)
				{
					if (streamWriter != null)
					{
						Write(correlationId, "ERR", moduleName, methodName, string.Join("\t", messages));
					}
				}
			}

			/// <summary>
			/// Logs a diagnostic message.
			/// </summary>
			/// <param name="correlationId"></param>
			/// <param name="moduleName"></param>
			/// <param name="methodName"></param>
			/// <param name="messages"></param>
			public void WriteWarning(Guid correlationId, string moduleName, string methodName, params string[] messages)
			{
				lock (syncRoot)
				{
					if (streamWriter != null)
					{
						Write(correlationId, "WRN", moduleName, methodName, string.Join("\t", messages));
					}
				}
			}
		}

		/// <summary>
		/// Trace provider that does nothing.
		/// </summary>
		private sealed class NoOpTracer : ITracer
		{
			public void Trace(Action action)
			{
			}
		}

		/// <summary>
		/// Trace provider that runs the action.
		/// </summary>
		private sealed class InvokingTracer : ITracer
		{
			public void Trace(Action action)
			{
				action?.Invoke();
			}
		}

		private static ITracer tracer = new NoOpTracer();

		private static ILogWriter writer = null;

		/// <summary>
		/// Gets the diag writer instance.
		/// </summary>
		public static ILogWriter Current => writer;

		/// <summary>
		/// Gets the application's error log writer.
		/// </summary>
		public static IErrorLogWriter GetLogger()
		{
			return ErrorLog.ActiveErrorLogWriter;
		}

		/// <summary>
		/// Gets the application's error log writer.
		/// </summary>
		public static IErrorLogWriter GetLogWriter()
		{
			return ErrorLog.ActiveErrorLogWriter;
		}

		/// <summary>
		/// Creates the application's error log writer of the given file type (part 039's ExportProgressForm).
		/// </summary>
		public static IErrorLogWriter CreateLogger(LogFileType fileType)
		{
			return Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(fileType);
		}

		/// <summary>
		/// Gets the application's error log writer.
		/// </summary>
		public static IErrorLogWriter Instance()
		{
			return ErrorLog.ActiveErrorLogWriter;
		}

		/// <summary>
		/// Traces the inner action.
		/// </summary>
		/// <param name="action"></param>
		public static void Trace2(Action action)
		{
			tracer.Trace(action);
		}

		/// <summary>
		/// Gets and sets trace is enabled or disabled.
		/// </summary>
		public static bool TracingEnabled
		{
			get
			{
				return tracer is InvokingTracer;
			}
			set
			{
				if (value)
				{
					tracer = new InvokingTracer();
				}
				else
				{
					tracer = new NoOpTracer();
				}
			}
		}

		/// <summary>
		/// Creates a diag writer.
		/// </summary>
		/// <param name="path">
		/// The path to write the log file into.
		/// </param>
		/// <param name="prefix">
		/// The file name prefix.
		/// </param>
		/// <param name="headers">
		/// The dictionary of headers to include at top of the log file.
		/// </param>
		public static void Initialize(string path, string prefix, IReadOnlyDictionary<string, string> headers)
		{
			if (writer != null)
			{
				throw new ApplicationException("Log writer has been created already");
			}
			writer = new FileLogWriter(path, prefix, headers);
			TracingEnabled = false;
		}

		/// <summary>
		/// Closes diag logging.
		/// </summary>
		public static void Shutdown()
		{
			if (writer != null)
			{
				writer.Dispose();
				writer = null;
			}
			tracer = new NoOpTracer();
		}
	}
}
