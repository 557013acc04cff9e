using System;
using System.Data;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// The settings root of an importer task, as the wizard pages, the task activity viewer and the runner
    /// name it. Its tables, reading and saving are those of OldTaskSettings; it adds what the wizard and the
    /// runner use beyond them: the task's description, category and last validation run (kept with the task),
    /// its incremental import settings, and the wizard's run and re-import choices for the current session.
    /// </summary>
    public partial class TaskSettings : OldTaskSettings
    {
        private const string DetailsTableName = "TaskDetails";
        private const string DescriptionColumn = "Description";
        private const string CategoryNameColumn = "CategoryName";
        private const string ValidationLastRunColumn = "ValidationLastRun";

        // Field initializers run before the base constructor, which builds the tables through GenerateStructure.
        private readonly IncrementalMigrationDetails _incrementalMigrationDetails = new IncrementalMigrationDetails();
        private readonly DataTable _details = CreateDetailsTable();

        /// <summary>Run the task when the wizard finishes.</summary>
        public bool IsRunRequires;

        /// <summary>The wizard schedules the task.</summary>
        public bool IsScheduleTask;

        /// <summary>The task is being validated before a re-import.</summary>
        public bool IsTaskReimportPreValidation;

        /// <summary>The re-import's item list and activity files, chosen by the re-import filter.</summary>
        public string ReimportItemsFileName = string.Empty;
        public string ReimportActivityFileName = string.Empty;
        public string ReimportErrorActivityFileName = string.Empty;

        public TaskSettings(string taskname, string type)
            : base(taskname, type)
        {
        }

        public TaskSettings(string taskname, string type, string tasksettingspath)
            : base(taskname, type, tasksettingspath)
        {
        }

        public IncrementalMigrationDetails IncrementalMigrationDetails
        {
            get { return _incrementalMigrationDetails; }
        }

        public string Description
        {
            get { return GetDetail(DescriptionColumn); }
            set { SetDetail(DescriptionColumn, value); }
        }

        public string CategoryName
        {
            get { return GetDetail(CategoryNameColumn); }
            set { SetDetail(CategoryNameColumn, value); }
        }

        public string ValidationLastRun
        {
            get { return GetDetail(ValidationLastRunColumn); }
            set { SetDetail(ValidationLastRunColumn, value); }
        }

        public override void GenerateStructure()
        {
            base.GenerateStructure();
            Dataset.Tables.Add(_incrementalMigrationDetails.Table);
            Dataset.Tables.Add(_details);
            Dataset.Tables.Add(MappingMetadata.MappingColumns);
            AddRunnerTables();
        }

        private static DataTable CreateDetailsTable()
        {
            var table = new DataTable(DetailsTableName);
            table.Columns.Add(new DataColumn(DescriptionColumn, typeof(string), "", MappingType.Attribute));
            table.Columns.Add(new DataColumn(CategoryNameColumn, typeof(string), "", MappingType.Attribute));
            table.Columns.Add(new DataColumn(ValidationLastRunColumn, typeof(string), "", MappingType.Attribute));
            return table;
        }

        private string GetDetail(string column)
        {
            if (_details.Rows.Count == 0 || _details.Rows[0][column] == DBNull.Value) { return string.Empty; }
            return (string)_details.Rows[0][column];
        }

        private void SetDetail(string column, string value)
        {
            if (_details.Rows.Count == 0) { _details.Rows.Add(_details.NewRow()); }
            _details.Rows[0][column] = (object)value ?? DBNull.Value;
        }
    }
}
