// Three forms in which the runner's partial files (TaskRunner.ValidName, InventoryProcess, FileAndUpdateProcess) call the error log and that the error-log
// writer of 017 does not take: the caller itself, the calling method or a result code in place of the module or function name. They
// write through the writer's own (module, function, messages) form with the names of those.
using System.Reflection;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    internal static class ErrorLogWriterExtensions
    {
        /// <summary>The caller stands for the module: its type name is written.</summary>
        internal static bool WriteToLog(this IErrorLogWriter writer, object caller, string functionName, params object[] errorMessages)
        {
            return writer.WriteToLog(caller.GetType().Name, functionName, errorMessages);
        }

        /// <summary>The calling method stands for the function: its name is written.</summary>
        internal static bool WriteToLog(this IErrorLogWriter writer, string moduleName, MethodBase method, params object[] errorMessages)
        {
            return writer.WriteToLog(moduleName, method.Name, errorMessages);
        }

        /// <summary>A result code stands for the function (TaskRunner.FileAndUpdateProcess): its name is written.</summary>
        internal static bool WriteToLog(this IErrorLogWriter writer, string moduleName, ErrorID errorID, params object[] errorMessages)
        {
            return writer.WriteToLog(moduleName, errorID.ToString(), errorMessages);
        }
    }
}
