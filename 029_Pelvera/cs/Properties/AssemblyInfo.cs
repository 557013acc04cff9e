using System.Runtime.CompilerServices;

// 029's VB part creates the internal TextErrorLogWriter (ErrorLog.CreateErrorLogWriter).
[assembly: InternalsVisibleTo("Pelvera.Office.Application")]
