using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("Pelvera.SharePoint.Core.Tests")]
[assembly: InternalsVisibleTo("Pelvera.SPListX.ExportTasks")]
