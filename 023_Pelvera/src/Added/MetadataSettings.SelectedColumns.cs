using System.Collections.Generic;
using System.Xml.Serialization;

// The task under the names 022's third-version column mapping page (App/FieldMapping/ColumnMappingView) reads it by:
// the metadata file's chosen columns (selectedColumns, the Columns the built mapping page reads) and the task taking a
// saved template's rows (CreateTemplate, as SaveTemplateMappingToTaskMapping does for the built page's template store).
namespace Pelvera.DocKIT.AllList.Updating.Model
{
    public partial class MetadataSettings
    {
        [XmlIgnore]
        public List<string> selectedColumns
        {
            get { return Columns; }
        }
    }

    public partial class TaskSettings
    {
        /// <summary>
        /// Replaces the task's column mappings with the template's: the name row first (its option read as the page
        /// stores a name row's source group), then each template column.
        /// </summary>
        public void CreateTemplate(Pelvera.DocKIT.Controls.MappingSettings template)
        {
            Metadata.columnMapping.Clear();
            Pelvera.DocKIT.Controls.MetadataSettings names = template.MetadataSettings;
            Metadata.columnMapping.Add(new ColumnMapping(NameRowType(names.FileNameOption), names.FileName, Pelvera.DocKIT.AllList.Updating.ListManagement.Name, names.AlternateFileName));
            foreach (Pelvera.DocKIT.Controls.MappingColumns column in template.ColumnMapping.Columns)
            {
                Metadata.columnMapping.Add(new ColumnMapping(column.type, column.Source, column.Destination, column.DefaultValue));
            }
        }

        private static string NameRowType(Pelvera.DocKIT.Controls.NameOptions option)
        {
            switch (option)
            {
                case Pelvera.DocKIT.Controls.NameOptions.FromMetadata: return "Metadata File";
                case Pelvera.DocKIT.Controls.NameOptions.FromSummaryProperty: return "File Properties";
                case Pelvera.DocKIT.Controls.NameOptions.Specified:
                case Pelvera.DocKIT.Controls.NameOptions.FromCustomProperty: return "Custom Properties";
                case Pelvera.DocKIT.Controls.NameOptions.Usefunction: return "Use Function";
                default: return "Blank";
            }
        }
    }
}
