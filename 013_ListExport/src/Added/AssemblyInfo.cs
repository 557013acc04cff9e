using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("Pelvera.SPListX.ExportTasks")]
[assembly: InternalsVisibleTo("ListExporter.Tests")]
