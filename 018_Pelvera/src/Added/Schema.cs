// Result data sets of a migrator run (missing from the first commit), written as typed DataSets in the form their callers
// use them: TaskRunnerCore fills them (Add*Row, Rows.Find on the primary keys) and writes them as XML; the activity viewers
// of part 039 read them back with ReadXml and read the rows through these typed members.
using System;
using System.Data;

namespace Pelvera.XPlica.Exporting.Schema
{
    /// <summary>Common part of the typed tables below.</summary>
    public abstract class SchemaTable<TRow> : DataTable where TRow : DataRow
    {
        protected SchemaTable(string name) : base(name) { }

        protected override Type GetRowType() { return typeof(TRow); }

        public TRow this[int index] { get { return (TRow)Rows[index]; } }

        public int Count { get { return Rows.Count; } }

        protected DataColumn Add(string name, Type type)
        {
            return Columns.Add(name, type);
        }

        protected TRow AddValues(params object[] values)
        {
            TRow row = (TRow)NewRow();
            for (int i = 0; i < values.Length; i++)
            {
                row[i] = values[i] ?? DBNull.Value;
            }
            Rows.Add(row);
            return row;
        }
    }

    /// <summary>Library settings of a run: list/library pairs, their libraries, content types and columns.</summary>
    public class LibrarySettings : DataSet
    {
        public LibrarySettings()
        {
            DataSetName = "LibrarySettings";
            Tables.Add(ExportLibraryPair = new ExportLibraryPairDataTable());
            Tables.Add(Library = new LibraryDataTable());
            Tables.Add(AssociatedField = new AssociatedFieldDataTable());
            Tables.Add(ContentType = new ContentTypeDataTable());
            Tables.Add(LibraryColumn = new LibraryColumnDataTable());
            Tables.Add(ExternalContentType = new ExternalContentTypeDataTable());
        }

        /// <summary>Where a content type column of an export pair came from.</summary>
        public enum ExternalContentTypeRowType
        {
            Site,
            SourceList,
            DestinationList
        }

        public ExportLibraryPairDataTable ExportLibraryPair { get; }
        public LibraryDataTable Library { get; }
        public AssociatedFieldDataTable AssociatedField { get; }
        public ContentTypeDataTable ContentType { get; }
        public LibraryColumnDataTable LibraryColumn { get; }
        public ExternalContentTypeDataTable ExternalContentType { get; }

        public class ExportLibraryPairDataTable : SchemaTable<ExportLibraryPairRow>
        {
            public ExportLibraryPairDataTable() : base("ExportLibraryPair")
            {
                DataColumn index = Add("ExportIndex", typeof(int));
                index.AutoIncrement = true;
                index.AutoIncrementSeed = 0;
                index.AutoIncrementStep = 1;
                DataColumn source = Add("SourceName", typeof(string));
                DataColumn destination = Add("DestinationName", typeof(string));
                Add("Remarks", typeof(string));
                PrimaryKey = new[] { source, destination };
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new ExportLibraryPairRow(builder); }

            public ExportLibraryPairRow AddExportLibraryPairRow(string sourceName, string destinationName, string remarks)
            {
                ExportLibraryPairRow row = (ExportLibraryPairRow)NewRow();
                row.SourceName = sourceName;
                row.DestinationName = destinationName;
                row.Remarks = remarks;
                Rows.Add(row);
                return row;
            }
        }

        public class ExportLibraryPairRow : DataRow
        {
            internal ExportLibraryPairRow(DataRowBuilder builder) : base(builder) { }
            public int ExportIndex { get { return (int)this["ExportIndex"]; } set { this["ExportIndex"] = value; } }
            public string SourceName { get { return (string)this["SourceName"]; } set { this["SourceName"] = value; } }
            public string DestinationName { get { return (string)this["DestinationName"]; } set { this["DestinationName"] = value; } }
            public string Remarks { get { return this["Remarks"] as string ?? string.Empty; } set { this["Remarks"] = value; } }
        }

        public class LibraryDataTable : SchemaTable<LibraryRow>
        {
            public LibraryDataTable() : base("Library")
            {
                DataColumn name = Add("Name", typeof(string));
                Add("Title", typeof(string));
                Add("ListType", typeof(string));
                Add("BaseType", typeof(string));
                Add("Template", typeof(string));
                Add("Remarks", typeof(string));
                // Versioning settings of the library, read by the activity viewers (not filled by AddLibraryRow).
                Add("EnableVersioning", typeof(bool)).DefaultValue = false;
                Add("EnableMinorVersioning", typeof(bool)).DefaultValue = false;
                Add("RequiresContentApproval", typeof(bool)).DefaultValue = false;
                Add("RequiresCheckOut", typeof(bool)).DefaultValue = false;
                PrimaryKey = new[] { name };
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new LibraryRow(builder); }

            public LibraryRow AddLibraryRow(string name, string title, object listType, object baseType, object template, string remarks)
            {
                return AddValues(name, title, Convert.ToString(listType), Convert.ToString(baseType), Convert.ToString(template), remarks);
            }
        }

        public class LibraryRow : DataRow
        {
            internal LibraryRow(DataRowBuilder builder) : base(builder) { }
            public string Name { get { return (string)this["Name"]; } set { this["Name"] = value; } }
            public string Title { get { return this["Title"] as string ?? string.Empty; } set { this["Title"] = value; } }
            public string ListType { get { return this["ListType"] as string ?? string.Empty; } set { this["ListType"] = value; } }
            public string BaseType { get { return this["BaseType"] as string ?? string.Empty; } set { this["BaseType"] = value; } }
            public string Template { get { return this["Template"] as string ?? string.Empty; } set { this["Template"] = value; } }
            public string Remarks { get { return this["Remarks"] as string ?? string.Empty; } set { this["Remarks"] = value; } }
            public bool EnableVersioning { get { return (bool)this["EnableVersioning"]; } set { this["EnableVersioning"] = value; } }
            public bool EnableMinorVersioning { get { return (bool)this["EnableMinorVersioning"]; } set { this["EnableMinorVersioning"] = value; } }
            public bool RequiresContentApproval { get { return (bool)this["RequiresContentApproval"]; } set { this["RequiresContentApproval"] = value; } }
            public bool RequiresCheckOut { get { return (bool)this["RequiresCheckOut"]; } set { this["RequiresCheckOut"] = value; } }
        }

        public class AssociatedFieldDataTable : SchemaTable<AssociatedFieldRow>
        {
            public AssociatedFieldDataTable() : base("AssociatedField")
            {
                Add("ExportIndex", typeof(int));
                Add("Name", typeof(string));
                Add("Type", typeof(string));
                Add("SourceColumnName", typeof(string));
                Add("SourceColumnType", typeof(string));
                Add("IsMapped", typeof(bool));
                Add("Required", typeof(bool));
                Add("SourceType", typeof(int));
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new AssociatedFieldRow(builder); }

            public AssociatedFieldRow AddAssociatedFieldRow(ExportLibraryPairRow parent, string name, string type, string sourceColumnName, string sourceColumnType, bool isMapped, bool required, int sourceType)
            {
                return AddValues(parent.ExportIndex, name, type, sourceColumnName, sourceColumnType, isMapped, required, sourceType);
            }
        }

        public class AssociatedFieldRow : DataRow
        {
            internal AssociatedFieldRow(DataRowBuilder builder) : base(builder) { }
            public int ExportIndex { get { return (int)this["ExportIndex"]; } set { this["ExportIndex"] = value; } }
            public string Name { get { return this["Name"] as string ?? string.Empty; } set { this["Name"] = value; } }
            public string Type { get { return this["Type"] as string ?? string.Empty; } set { this["Type"] = value; } }
            public string SourceColumnName { get { return this["SourceColumnName"] as string ?? string.Empty; } set { this["SourceColumnName"] = value; } }
            public string SourceColumnType { get { return this["SourceColumnType"] as string ?? string.Empty; } set { this["SourceColumnType"] = value; } }
            public bool IsMapped { get { return (bool)this["IsMapped"]; } set { this["IsMapped"] = value; } }
            public bool Required { get { return (bool)this["Required"]; } set { this["Required"] = value; } }
            public int SourceType { get { return (int)this["SourceType"]; } set { this["SourceType"] = value; } }
        }

        public class ContentTypeDataTable : SchemaTable<ContentTypeRow>
        {
            public ContentTypeDataTable() : base("ContentType")
            {
                Add("Library_ID", typeof(string));
                Add("Name", typeof(string));
                Add("IsDefault", typeof(bool));
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new ContentTypeRow(builder); }

            public ContentTypeRow AddContentTypeRow(LibraryRow parent, string name, bool isDefault)
            {
                return AddValues(parent.Name, name, isDefault);
            }
        }

        public class ContentTypeRow : DataRow
        {
            internal ContentTypeRow(DataRowBuilder builder) : base(builder) { }
            public string Library_ID { get { return (string)this["Library_ID"]; } set { this["Library_ID"] = value; } }
            public string Name { get { return this["Name"] as string ?? string.Empty; } set { this["Name"] = value; } }
            public bool IsDefault { get { return (bool)this["IsDefault"]; } set { this["IsDefault"] = value; } }
        }

        public class LibraryColumnDataTable : SchemaTable<LibraryColumnRow>
        {
            public LibraryColumnDataTable() : base("LibraryColumn")
            {
                Add("Library_ID", typeof(string));
                Add("Name", typeof(string));
                Add("Type", typeof(string));
                Add("IsCustom", typeof(bool));
                Add("Required", typeof(bool));
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new LibraryColumnRow(builder); }

            public LibraryColumnRow AddLibraryColumnRow(LibraryRow parent, string name, string type, bool isCustom, bool required)
            {
                return AddValues(parent.Name, name, type, isCustom, required);
            }
        }

        public class LibraryColumnRow : DataRow
        {
            internal LibraryColumnRow(DataRowBuilder builder) : base(builder) { }
            public string Library_ID { get { return (string)this["Library_ID"]; } set { this["Library_ID"] = value; } }
            public string Name { get { return this["Name"] as string ?? string.Empty; } set { this["Name"] = value; } }
            public string Type { get { return this["Type"] as string ?? string.Empty; } set { this["Type"] = value; } }
            public bool IsCustom { get { return (bool)this["IsCustom"]; } set { this["IsCustom"] = value; } }
            public bool Required { get { return (bool)this["Required"]; } set { this["Required"] = value; } }
        }

        public class ExternalContentTypeDataTable : SchemaTable<ExternalContentTypeRow>
        {
            public ExternalContentTypeDataTable() : base("ExternalContentType")
            {
                Add("ExportIndex", typeof(int));
                Add("Name", typeof(string));
                Add("Type", typeof(int));
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new ExternalContentTypeRow(builder); }

            public ExternalContentTypeRow AddExternalContentTypeRow(ExportLibraryPairRow parent, string name, int type)
            {
                return AddValues(parent.ExportIndex, name, type);
            }
        }

        public class ExternalContentTypeRow : DataRow
        {
            internal ExternalContentTypeRow(DataRowBuilder builder) : base(builder) { }
            public int ExportIndex { get { return (int)this["ExportIndex"]; } set { this["ExportIndex"] = value; } }
            public string Name { get { return this["Name"] as string ?? string.Empty; } set { this["Name"] = value; } }
            public ExternalContentTypeRowType Type { get { return (ExternalContentTypeRowType)(int)this["Type"]; } set { this["Type"] = (int)value; } }
        }
    }

    /// <summary>Process counts of a run: the task's details and one statistics row per source list.</summary>
    public class ExportProcessResult : DataSet
    {
        public ExportProcessResult()
        {
            DataSetName = "ExportProcessResult";
            Tables.Add(TaskProcessDetails = new TaskProcessDetailsDataTable());
            Tables.Add(ListProcessStatistics = new ListProcessStatisticsDataTable());
        }

        public TaskProcessDetailsDataTable TaskProcessDetails { get; }
        public ListProcessStatisticsDataTable ListProcessStatistics { get; }

        public class TaskProcessDetailsDataTable : SchemaTable<TaskProcessDetailsRow>
        {
            public TaskProcessDetailsDataTable() : base("TaskProcessDetails")
            {
                Add("TaskProcessTime", typeof(string));
                Add("TaskProcessMessage", typeof(string));
                Add("ProcessedItemCount", typeof(int));
                Add("TotalTaskErrorCount", typeof(int));
                Add("TaskTargetName", typeof(string));
                Add("TaskStatusMessage", typeof(string));
                Add("DoesContainExtractionError", typeof(bool)).DefaultValue = false;
                Add("DoesMetadataFileExist", typeof(string));
                Add("DoesBatchFileExist", typeof(string));
                Add("SourceDomainUserName", typeof(string));
                Add("DestinationDomainUserName", typeof(string));
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new TaskProcessDetailsRow(builder); }

            public TaskProcessDetailsRow AddTaskProcessDetailsRow(object taskProcessTime, string taskProcessMessage, int processedItemCount, int totalTaskErrorCount, string taskTargetName, string taskStatusMessage)
            {
                return AddValues(Convert.ToString(taskProcessTime), taskProcessMessage, processedItemCount, totalTaskErrorCount, taskTargetName, taskStatusMessage);
            }
        }

        public class TaskProcessDetailsRow : DataRow
        {
            internal TaskProcessDetailsRow(DataRowBuilder builder) : base(builder) { }
            public string TaskProcessTime { get { return this["TaskProcessTime"] as string ?? string.Empty; } set { this["TaskProcessTime"] = value; } }
            public string TaskProcessMessage { get { return this["TaskProcessMessage"] as string ?? string.Empty; } set { this["TaskProcessMessage"] = value; } }
            public int ProcessedItemCount { get { return (int)this["ProcessedItemCount"]; } set { this["ProcessedItemCount"] = value; } }
            public int TotalTaskErrorCount { get { return (int)this["TotalTaskErrorCount"]; } set { this["TotalTaskErrorCount"] = value; } }
            public string TaskTargetName { get { return this["TaskTargetName"] as string ?? string.Empty; } set { this["TaskTargetName"] = value; } }
            public string TaskStatusMessage { get { return this["TaskStatusMessage"] as string ?? string.Empty; } set { this["TaskStatusMessage"] = value; } }
            public bool DoesContainExtractionError { get { return !IsNull("DoesContainExtractionError") && (bool)this["DoesContainExtractionError"]; } set { this["DoesContainExtractionError"] = value; } }
            public string DoesMetadataFileExist { get { return (string)this["DoesMetadataFileExist"]; } set { this["DoesMetadataFileExist"] = value; } }
            public string DoesBatchFileExist { get { return (string)this["DoesBatchFileExist"]; } set { this["DoesBatchFileExist"] = value; } }
            public string SourceDomainUserName { get { return (string)this["SourceDomainUserName"]; } set { this["SourceDomainUserName"] = value; } }
            public string DestinationDomainUserName { get { return (string)this["DestinationDomainUserName"]; } set { this["DestinationDomainUserName"] = value; } }
            public bool IsDoesMetadataFileExistNull() { return IsNull("DoesMetadataFileExist"); }
            public bool IsDoesBatchFileExistNull() { return IsNull("DoesBatchFileExist"); }
            public bool IsSourceDomainUserNameNull() { return IsNull("SourceDomainUserName"); }
            public bool IsDestinationDomainUserNameNull() { return IsNull("DestinationDomainUserName"); }
        }

        public class ListProcessStatisticsDataTable : SchemaTable<ListProcessStatisticsRow>
        {
            private static readonly string[] CountColumns =
            {
                "ListsToBeExportedCount", "ListItemsToBeExportedCount", "ExportedListCount", "ExportedItemCount", "ExportedFolderCount",
                "ExportedFileCount", "SkippedItemCount", "FailedItemCount", "ListInaccessibleCount", "WarningCount", "ExceptionCount",
                "VersionCount", "AttachmentCount", "NoExceptionCount", "ErrorCount"
            };

            public ListProcessStatisticsDataTable() : base("ListProcessStatistics")
            {
                Add("TaskStartTime", typeof(string));
                Add("SourceUrl", typeof(string));
                Add("DestinationUrl", typeof(string));
                Add("SourceList", typeof(string));
                foreach (string name in CountColumns)
                {
                    Add(name, typeof(int));
                }
                Add("ExportStatus", typeof(string));
                Add("Remarks", typeof(string));
                Add("ExportResult", typeof(int));
                // Per-list totals that the activity viewers sum up (the engine's Add fills the columns above).
                foreach (string name in TotalColumns)
                {
                    Add(name, typeof(int)).DefaultValue = 0;
                }
                Add("TotalSize", typeof(double)).DefaultValue = 0d;
                Add("ExportedSize", typeof(double)).DefaultValue = 0d;
            }

            private static readonly string[] TotalColumns =
            {
                "TotalFolders", "TotalFiles", "TotalFileVersions", "TotalErrors", "FoldersCreated", "FilesExported", "FileVersionsExported", "FilesIgnored", "FilesOverwritten", "TotalViews", "ViewsCreated", "ViewsIgnored", "ViewsOverwritten", "AttachmentsCreated"
            };

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new ListProcessStatisticsRow(builder); }

            public ListProcessStatisticsRow AddListProcessStatisticsRow(string taskStartTime, string sourceUrl, string destinationUrl, string sourceList,
                int listsToBeExportedCount, int listItemsToBeExportedCount, int exportedListCount, int exportedItemCount, int exportedFolderCount,
                int exportedFileCount, int skippedItemCount, int failedItemCount, int listInaccessibleCount, int warningCount, int exceptionCount,
                int versionCount, int attachmentCount, int noExceptionCount, int errorCount, string exportStatus, string remarks, int exportResult)
            {
                return AddValues(taskStartTime, sourceUrl, destinationUrl, sourceList, listsToBeExportedCount, listItemsToBeExportedCount,
                    exportedListCount, exportedItemCount, exportedFolderCount, exportedFileCount, skippedItemCount, failedItemCount,
                    listInaccessibleCount, warningCount, exceptionCount, versionCount, attachmentCount, noExceptionCount, errorCount,
                    exportStatus, remarks, exportResult);
            }
        }

        public class ListProcessStatisticsRow : DataRow
        {
            internal ListProcessStatisticsRow(DataRowBuilder builder) : base(builder) { }
            public string TaskStartTime { get { return this["TaskStartTime"] as string ?? string.Empty; } set { this["TaskStartTime"] = value; } }
            public string SourceUrl { get { return this["SourceUrl"] as string ?? string.Empty; } set { this["SourceUrl"] = value; } }
            public string DestinationUrl { get { return this["DestinationUrl"] as string ?? string.Empty; } set { this["DestinationUrl"] = value; } }
            public string SourceList { get { return this["SourceList"] as string ?? string.Empty; } set { this["SourceList"] = value; } }
            public int ListsToBeExportedCount { get { return (int)this["ListsToBeExportedCount"]; } set { this["ListsToBeExportedCount"] = value; } }
            public int ListItemsToBeExportedCount { get { return (int)this["ListItemsToBeExportedCount"]; } set { this["ListItemsToBeExportedCount"] = value; } }
            public int ExportedListCount { get { return (int)this["ExportedListCount"]; } set { this["ExportedListCount"] = value; } }
            public int ExportedItemCount { get { return (int)this["ExportedItemCount"]; } set { this["ExportedItemCount"] = value; } }
            public int ExportedFolderCount { get { return (int)this["ExportedFolderCount"]; } set { this["ExportedFolderCount"] = value; } }
            public int ExportedFileCount { get { return (int)this["ExportedFileCount"]; } set { this["ExportedFileCount"] = value; } }
            public int SkippedItemCount { get { return (int)this["SkippedItemCount"]; } set { this["SkippedItemCount"] = value; } }
            public int FailedItemCount { get { return (int)this["FailedItemCount"]; } set { this["FailedItemCount"] = value; } }
            public int ListInaccessibleCount { get { return (int)this["ListInaccessibleCount"]; } set { this["ListInaccessibleCount"] = value; } }
            public int WarningCount { get { return (int)this["WarningCount"]; } set { this["WarningCount"] = value; } }
            public int ExceptionCount { get { return (int)this["ExceptionCount"]; } set { this["ExceptionCount"] = value; } }
            public int VersionCount { get { return (int)this["VersionCount"]; } set { this["VersionCount"] = value; } }
            public int AttachmentCount { get { return (int)this["AttachmentCount"]; } set { this["AttachmentCount"] = value; } }
            public int NoExceptionCount { get { return (int)this["NoExceptionCount"]; } set { this["NoExceptionCount"] = value; } }
            public int ErrorCount { get { return (int)this["ErrorCount"]; } set { this["ErrorCount"] = value; } }
            public string ExportStatus { get { return this["ExportStatus"] as string ?? string.Empty; } set { this["ExportStatus"] = value; } }
            public string Remarks { get { return this["Remarks"] as string ?? string.Empty; } set { this["Remarks"] = value; } }
            public int ExportResult { get { return (int)this["ExportResult"]; } set { this["ExportResult"] = value; } }
            public int TotalFolders { get { return (int)this["TotalFolders"]; } set { this["TotalFolders"] = value; } }
            public int TotalFiles { get { return (int)this["TotalFiles"]; } set { this["TotalFiles"] = value; } }
            public int TotalFileVersions { get { return (int)this["TotalFileVersions"]; } set { this["TotalFileVersions"] = value; } }
            public int TotalErrors { get { return (int)this["TotalErrors"]; } set { this["TotalErrors"] = value; } }
            public int FoldersCreated { get { return (int)this["FoldersCreated"]; } set { this["FoldersCreated"] = value; } }
            public int FilesExported { get { return (int)this["FilesExported"]; } set { this["FilesExported"] = value; } }
            public int FileVersionsExported { get { return (int)this["FileVersionsExported"]; } set { this["FileVersionsExported"] = value; } }
            public int FilesIgnored { get { return (int)this["FilesIgnored"]; } set { this["FilesIgnored"] = value; } }
            public int FilesOverwritten { get { return (int)this["FilesOverwritten"]; } set { this["FilesOverwritten"] = value; } }
            public int TotalViews { get { return (int)this["TotalViews"]; } set { this["TotalViews"] = value; } }
            public int ViewsCreated { get { return (int)this["ViewsCreated"]; } set { this["ViewsCreated"] = value; } }
            public int ViewsIgnored { get { return (int)this["ViewsIgnored"]; } set { this["ViewsIgnored"] = value; } }
            public int ViewsOverwritten { get { return (int)this["ViewsOverwritten"]; } set { this["ViewsOverwritten"] = value; } }
            public int AttachmentsCreated { get { return (int)this["AttachmentsCreated"]; } set { this["AttachmentsCreated"] = value; } }
            public double TotalSize { get { return (double)this["TotalSize"]; } set { this["TotalSize"] = value; } }
            public double ExportedSize { get { return (double)this["ExportedSize"]; } set { this["ExportedSize"] = value; } }
        }
    }
}
