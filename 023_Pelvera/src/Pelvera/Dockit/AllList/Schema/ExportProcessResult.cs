using System;
using System.Data;

namespace Pelvera.DocKIT.AllList.Updating.Schema
{
    /// <summary>
    /// The result of an update run, saved as XML beside the activity log and read back by the result
    /// viewers (006 task manager, 022 activity viewer): one TaskProcessDetails row for the run and one
    /// ListProcessStatistics row per list.
    /// </summary>
    [Serializable]
    public class ExportProcessResult : DataSet
    {
        public ExportProcessResult()
        {
            DataSetName = "ExportProcessResult";
            Tables.Add(new TaskProcessDetailsDataTable());
            Tables.Add(new ListProcessStatisticsDataTable());
        }

        public TaskProcessDetailsDataTable TaskProcessDetails
        {
            get { return (TaskProcessDetailsDataTable)Tables["TaskProcessDetails"]; }
        }

        public ListProcessStatisticsDataTable ListProcessStatistics
        {
            get { return (ListProcessStatisticsDataTable)Tables["ListProcessStatistics"]; }
        }

        public class TaskProcessDetailsDataTable : DataTable
        {
            public TaskProcessDetailsDataTable() : base("TaskProcessDetails")
            {
                Columns.Add("TotalTaskErrorCount", typeof(int)).DefaultValue = 0;
                Columns.Add("DoesContainExtractionError", typeof(bool)).DefaultValue = false;
                Columns.Add("DoesMetadataFileExist", typeof(string));
                Columns.Add("DoesBatchFileExist", typeof(string));
                Columns.Add("SourceDomainUserName", typeof(string));
            }

            public TaskProcessDetailsRow NewTaskProcessDetailsRow()
            {
                return (TaskProcessDetailsRow)NewRow();
            }

            public void AddTaskProcessDetailsRow(TaskProcessDetailsRow row)
            {
                Rows.Add(row);
            }

            protected override Type GetRowType()
            {
                return typeof(TaskProcessDetailsRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new TaskProcessDetailsRow(builder);
            }
        }

        public class TaskProcessDetailsRow : DataRow
        {
            internal TaskProcessDetailsRow(DataRowBuilder builder) : base(builder)
            {
            }

            public int TotalTaskErrorCount
            {
                get { return (int)this["TotalTaskErrorCount"]; }
                set { this["TotalTaskErrorCount"] = value; }
            }

            public bool DoesContainExtractionError
            {
                get { return (bool)this["DoesContainExtractionError"]; }
                set { this["DoesContainExtractionError"] = value; }
            }

            public string DoesMetadataFileExist
            {
                get { return (string)this["DoesMetadataFileExist"]; }
                set { this["DoesMetadataFileExist"] = value; }
            }

            public string DoesBatchFileExist
            {
                get { return (string)this["DoesBatchFileExist"]; }
                set { this["DoesBatchFileExist"] = value; }
            }

            public string SourceDomainUserName
            {
                get { return (string)this["SourceDomainUserName"]; }
                set { this["SourceDomainUserName"] = value; }
            }

            public bool IsDoesMetadataFileExistNull()
            {
                return IsNull("DoesMetadataFileExist");
            }

            public bool IsDoesBatchFileExistNull()
            {
                return IsNull("DoesBatchFileExist");
            }

            public bool IsSourceDomainUserNameNull()
            {
                return IsNull("SourceDomainUserName");
            }
        }

        public class ListProcessStatisticsDataTable : DataTable
        {
            private static readonly string[] CountColumns =
            {
                "TotalFolders", "FoldersCreated", "FoldersDeleted", "TotalFiles", "FilesCreated", "FilesDeleted",
                "FilesExported", "FilesIgnored", "TotalFileVersions", "FileVersionsExported", "TotalErrors"
            };

            public ListProcessStatisticsDataTable() : base("ListProcessStatistics")
            {
                Columns.Add("LibraryName", typeof(string));
                foreach (string name in CountColumns)
                {
                    Columns.Add(name, typeof(int)).DefaultValue = 0;
                }
                Columns.Add("TotalSize", typeof(double)).DefaultValue = 0.0;
                Columns.Add("ExportedSize", typeof(double)).DefaultValue = 0.0;
            }

            public ListProcessStatisticsRow NewListProcessStatisticsRow()
            {
                return (ListProcessStatisticsRow)NewRow();
            }

            public void AddListProcessStatisticsRow(ListProcessStatisticsRow row)
            {
                Rows.Add(row);
            }

            protected override Type GetRowType()
            {
                return typeof(ListProcessStatisticsRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new ListProcessStatisticsRow(builder);
            }
        }

        public class ListProcessStatisticsRow : DataRow
        {
            internal ListProcessStatisticsRow(DataRowBuilder builder) : base(builder)
            {
            }

            public string LibraryName { get { return (string)this["LibraryName"]; } set { this["LibraryName"] = value; } }
            public int TotalFolders { get { return (int)this["TotalFolders"]; } set { this["TotalFolders"] = value; } }
            public int FoldersCreated { get { return (int)this["FoldersCreated"]; } set { this["FoldersCreated"] = value; } }
            public int FoldersDeleted { get { return (int)this["FoldersDeleted"]; } set { this["FoldersDeleted"] = value; } }
            public int TotalFiles { get { return (int)this["TotalFiles"]; } set { this["TotalFiles"] = value; } }
            public int FilesCreated { get { return (int)this["FilesCreated"]; } set { this["FilesCreated"] = value; } }
            public int FilesDeleted { get { return (int)this["FilesDeleted"]; } set { this["FilesDeleted"] = value; } }
            public int FilesExported { get { return (int)this["FilesExported"]; } set { this["FilesExported"] = value; } }
            public int FilesIgnored { get { return (int)this["FilesIgnored"]; } set { this["FilesIgnored"] = value; } }
            public int TotalFileVersions { get { return (int)this["TotalFileVersions"]; } set { this["TotalFileVersions"] = value; } }
            public int FileVersionsExported { get { return (int)this["FileVersionsExported"]; } set { this["FileVersionsExported"] = value; } }
            public int TotalErrors { get { return (int)this["TotalErrors"]; } set { this["TotalErrors"] = value; } }
            public double TotalSize { get { return (double)this["TotalSize"]; } set { this["TotalSize"] = value; } }
            public double ExportedSize { get { return (double)this["ExportedSize"]; } set { this["ExportedSize"] = value; } }
        }
    }
}
