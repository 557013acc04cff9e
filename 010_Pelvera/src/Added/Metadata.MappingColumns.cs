// What 027's metadata column-mapping page (Wizard/Pages/ColumnMappingPage, the blank / metadata-file / metadata-update
// wizards' page) reads and writes on a task, missing from the first commit and written from that caller:
// - Metadata.MappingColumns: the task's own column mapping, one row a mapped SharePoint column (the page clears it and
//   adds group, source name, target and alternate value; it reads the rows back by the column names of its string table
//   mappedcolumns: metadatadest, mappedsource, metadatadefaultvalue, mometadatasource). Saved with the task.
// - TaskSettings.SaveTemplateMappingToTaskMapping: a chosen mapping template's columns become the task's rows.
using System.Data;
using Pelvera.DocKIT.Controls;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>The task's mapped columns (table "MappingColumns" of the task's settings).</summary>
    public class MetadataMappingColumns : DataTable
    {
        public const string DestinationColumn = "metadatadest";
        public const string SourceColumn = "mappedsource";
        public const string DefaultValueColumn = "metadatadefaultvalue";
        public const string SourceTypeColumn = "mometadatasource";

        public MetadataMappingColumns()
            : base("MappingColumns")
        {
            Columns.Add(new DataColumn(DestinationColumn, typeof(string), "", MappingType.Attribute));
            Columns.Add(new DataColumn(SourceColumn, typeof(string), "", MappingType.Attribute));
            Columns.Add(new DataColumn(DefaultValueColumn, typeof(string), "", MappingType.Attribute));
            Columns.Add(new DataColumn(SourceTypeColumn, typeof(string), "", MappingType.Attribute));
        }

        /// <summary>Adds a mapping: where the value comes from (its group), the source column, the target and the alternate value.</summary>
        public void Add(string sourceType, string source, string destination, string defaultValue)
        {
            DataRow row = NewRow();
            row[SourceTypeColumn] = sourceType;
            row[SourceColumn] = source;
            row[DestinationColumn] = destination;
            row[DefaultValueColumn] = defaultValue;
            Rows.Add(row);
        }
    }

    public partial class Metadata
    {
        private readonly MetadataMappingColumns _mappingColumns = new MetadataMappingColumns();

        public MetadataMappingColumns MappingColumns
        {
            get { return _mappingColumns; }
        }
    }

    public partial class TaskSettings
    {
        /// <summary>Replaces the task's mapped columns with the template's (its name stays the task's template).</summary>
        public void SaveTemplateMappingToTaskMapping(MappingSettings template)
        {
            MetadataMappingColumns rows = MappingMetadata.MappingColumns;
            rows.Clear();
            foreach (MappingColumns column in template.ColumnMapping.Columns)
            {
                rows.Add(column.type, column.Source, column.Destination, column.DefaultValue);
            }
            MappingMetadata.TemplateName = template.TemplateName;
        }
    }
}
