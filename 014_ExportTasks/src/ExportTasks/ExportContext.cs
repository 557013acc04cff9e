/*
 * Holds a title, a SqliteWriter and an ExportTarget for one export.
 */
using App.Sharepoint.Export;

namespace ExportTasks
{
internal partial class ExportContext
{
internal string title;
internal SqliteWriter info;
internal ExportTarget definition;

public ExportContext()
{
}
}
}
