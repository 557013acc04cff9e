using Pelvera.DocKIT.AllList.Updating;
using Pelvera.DocKIT.AllList.Updating.Model;
using Xunit;

namespace ListUpdater.Tests
{
    /// <summary>
    /// The task's column mappings are turned into the metadata settings that the run applies to each
    /// item (jobs 1, 4 and 6 rest on them).
    /// </summary>
    public class MappingTests
    {
        [Fact]
        public void ImportedNameWithDefaultBecomesFixedValueAndOtherColumnsPassThrough()
        {
            using (new DataRoot())
            {
                TaskSettings task = TaskSettings.CreateInstance("", ListManagement.AllListUpdatingTask);
                task.Metadata.columnMapping.Add(new ColumnMapping(ListManagement.Import, "", ListManagement.Name, "Report"));
                task.Metadata.columnMapping.Add(new ColumnMapping(ListManagement.Import, "CustomerName", "Customer", "Unknown"));
                task.Metadata.columnMapping.Add(new ColumnMapping(ListManagement.SpecificColumn, "Region", "Area", ""));

                Pelvera.DMS.Controls.MetadataSettings metadata = task.GetTaskMetadataSettings();
                Assert.Equal(Pelvera.DMS.Controls.MetadataNameOptions.Default, metadata.FileNameOption);
                Assert.Equal("Report", metadata.FileName);
                Assert.Equal("Report", metadata.FolderName);

                // Plain columns: an imported column with a default is passed on as a specific value.
                Pelvera.DMS.Controls.ColumnMapping columns = task.GetTaskColumnMappingSettings();
                Assert.Equal(2, columns.Columns.Count);
                Assert.Equal(ListManagement.Specific, columns.Columns[0].type);
                Assert.Equal("Unknown", columns.Columns[0].Source);
                Assert.Equal(ListManagement.SpecificColumn, columns.Columns[1].type);
                Assert.Equal("Region", columns.Columns[1].Source);
            }
        }
    }
}
