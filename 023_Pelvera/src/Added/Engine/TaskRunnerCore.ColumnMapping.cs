// The metadata columns of a task that 022's column mapping page saved (ColumnMapping.vb Save:
// Lookup.MetadataOption = ColumnMapping, a choice the engine's ReadExternalMetadataTable(AsPage) in
// TaskRunnerCore.RunTask has no case for): the sheet columns its rows map, and the function-mapped destinations
// as ImportSelected adds them. Missing from the first commit.
using System;
using System.Data;
using Pelvera.DMS.Controls;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        private void AddColumnMappingColumns()
        {
            foreach (MappingColumns mapping in _mappingSettings.ColumnMapping.Columns)
            {
                if (string.Equals(mapping.type, Constants.Function, StringComparison.InvariantCultureIgnoreCase))
                {
                    _metadataColumns.Add(new DataColumn(mapping.Destination));
                }
                else if (!string.IsNullOrEmpty(mapping.Source) && _metadataTable.Columns.Contains(mapping.Source) && !_metadataColumns.Contains(_metadataTable.Columns[mapping.Source]))
                {
                    _metadataColumns.Add(_metadataTable.Columns[mapping.Source]);
                }
            }
        }
    }
}
