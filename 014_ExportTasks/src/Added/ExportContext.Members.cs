// The list of one export (ExportTasks.ExportContext), missing from the first commit: the engine reads it as list,
// the list walker sets it as TargetList, the statistics calculator as options and the view exporter reads it as source.
namespace ExportTasks
{
    internal partial class ExportContext
    {
        internal ExportApi.ExportOptions list;

        internal ExportApi.ExportOptions TargetList
        {
            get { return list; }
            set { list = value; }
        }

        internal ExportApi.ExportOptions source
        {
            get { return list; }
            set { list = value; }
        }

        internal ExportApi.ExportOptions options
        {
            get { return list; }
            set { list = value; }
        }
    }
}
