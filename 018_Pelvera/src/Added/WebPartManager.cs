// The other halves of LookupStructure and WebPartManager (TaskRunnerCore.NestedTypes holds their properties): the fields and
// properties that .NestedTypes reads and no file of the first commit declares.
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class LookupStructure
    {
        public SPList SourceList { get; set; }
        public SPField LookupField { get; set; }
    }

    public partial class WebPartManager
    {
        private SPList _targetList;
        private SPList _sourcelist;
        private SPWeb _targetWeb;
        private SPWeb _sourceWeb;
    }
}
