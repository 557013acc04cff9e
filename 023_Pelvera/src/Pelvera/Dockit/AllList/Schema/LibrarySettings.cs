using System;
using System.Data;

namespace Pelvera.DocKIT.AllList.Updating.Schema
{
    /// <summary>
    /// The lists an update run worked on, saved as XML beside the activity log and read back by the
    /// result viewers: the lists (keyed by name), the source/destination pairs in run order, and per
    /// list its content types, columns, associated fields and external content types.
    /// </summary>
    [Serializable]
    public class LibrarySettings : DataSet
    {
        public LibrarySettings()
        {
            DataSetName = "LibrarySettings";
            Tables.Add(new LibraryDataTable());
            Tables.Add(new ExportLibraryPairDataTable());
            Tables.Add(new ContentTypeDataTable());
            Tables.Add(new LibraryColumnDataTable());
            Tables.Add(new AssociatedFieldDataTable());
            Tables.Add(new ExternalContentTypeDataTable());
        }

        public LibraryDataTable Library { get { return (LibraryDataTable)Tables["Library"]; } }
        public ExportLibraryPairDataTable ExportLibraryPair { get { return (ExportLibraryPairDataTable)Tables["ExportLibraryPair"]; } }
        public ContentTypeDataTable ContentType { get { return (ContentTypeDataTable)Tables["ContentType"]; } }
        public LibraryColumnDataTable LibraryColumn { get { return (LibraryColumnDataTable)Tables["LibraryColumn"]; } }
        public AssociatedFieldDataTable AssociatedField { get { return (AssociatedFieldDataTable)Tables["AssociatedField"]; } }
        public ExternalContentTypeDataTable ExternalContentType { get { return (ExternalContentTypeDataTable)Tables["ExternalContentType"]; } }

        /// <summary>A table whose rows are of type TRow.</summary>
        public abstract class TypedTable<TRow> : DataTable where TRow : DataRow
        {
            protected TypedTable(string name) : base(name)
            {
            }

            protected override Type GetRowType()
            {
                return typeof(TRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return (DataRow)Activator.CreateInstance(typeof(TRow), System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance, null, new object[] { builder }, null);
            }
        }

        public class LibraryDataTable : TypedTable<LibraryRow>
        {
            public LibraryDataTable() : base("Library")
            {
                DataColumn name = Columns.Add("Name", typeof(string));
                Columns.Add("Url", typeof(string));
                Columns.Add("CopyFilesOnly", typeof(bool)).DefaultValue = false;
                Columns.Add("SetRolePermissionsCheck", typeof(bool)).DefaultValue = false;
                Columns.Add("UserAlertsAdded", typeof(bool)).DefaultValue = false;
                PrimaryKey = new[] { name };
            }
        }

        public class LibraryRow : DataRow
        {
            internal LibraryRow(DataRowBuilder builder) : base(builder) { }
            public string Name { get { return (string)this["Name"]; } set { this["Name"] = value; } }
            public string Url { get { return (string)this["Url"]; } set { this["Url"] = value; } }
        }

        public class ExportLibraryPairDataTable : TypedTable<ExportLibraryPairRow>
        {
            public ExportLibraryPairDataTable() : base("ExportLibraryPair")
            {
                Columns.Add("ExportIndex", typeof(int));
                Columns.Add("SourceName", typeof(string));
                Columns.Add("DestinationName", typeof(string));
                Columns.Add("Remarks", typeof(string)).DefaultValue = string.Empty;
            }
        }

        public class ExportLibraryPairRow : DataRow
        {
            internal ExportLibraryPairRow(DataRowBuilder builder) : base(builder) { }
            public int ExportIndex { get { return (int)this["ExportIndex"]; } set { this["ExportIndex"] = value; } }
            public string SourceName { get { return (string)this["SourceName"]; } set { this["SourceName"] = value; } }
            public string DestinationName { get { return (string)this["DestinationName"]; } set { this["DestinationName"] = value; } }
            public string Remarks { get { return (string)this["Remarks"]; } set { this["Remarks"] = value; } }
        }

        public class ContentTypeDataTable : TypedTable<ContentTypeRow>
        {
            public ContentTypeDataTable() : base("ContentType")
            {
                Columns.Add("Library", typeof(string));
                Columns.Add("Name", typeof(string));
            }
        }

        public class ContentTypeRow : DataRow
        {
            internal ContentTypeRow(DataRowBuilder builder) : base(builder) { }
            public string Library { get { return (string)this["Library"]; } set { this["Library"] = value; } }
            public string Name { get { return (string)this["Name"]; } set { this["Name"] = value; } }
        }

        public class LibraryColumnDataTable : TypedTable<LibraryColumnRow>
        {
            public LibraryColumnDataTable() : base("LibraryColumn")
            {
                Columns.Add("Library", typeof(string));
                Columns.Add("Name", typeof(string));
                Columns.Add("Type", typeof(string));
            }
        }

        public class LibraryColumnRow : DataRow
        {
            internal LibraryColumnRow(DataRowBuilder builder) : base(builder) { }
            public string Library { get { return (string)this["Library"]; } set { this["Library"] = value; } }
            public string Name { get { return (string)this["Name"]; } set { this["Name"] = value; } }
            public string Type { get { return (string)this["Type"]; } set { this["Type"] = value; } }
        }

        public class AssociatedFieldDataTable : TypedTable<AssociatedFieldRow>
        {
            public AssociatedFieldDataTable() : base("AssociatedField")
            {
                Columns.Add("ExportIndex", typeof(int));
                Columns.Add("Order", typeof(int)).DefaultValue = 0;
                Columns.Add("Name", typeof(string));
                Columns.Add("Type", typeof(string));
                Columns.Add("Required", typeof(bool)).DefaultValue = false;
                Columns.Add("Exists", typeof(bool)).DefaultValue = false;
                Columns.Add("SourceType", typeof(string));
                Columns.Add("SourceColumnName", typeof(string));
                Columns.Add("SourceColumnType", typeof(string));
            }
        }

        public class AssociatedFieldRow : DataRow
        {
            internal AssociatedFieldRow(DataRowBuilder builder) : base(builder) { }
            public int ExportIndex { get { return (int)this["ExportIndex"]; } set { this["ExportIndex"] = value; } }
            public string Name { get { return (string)this["Name"]; } set { this["Name"] = value; } }
            public string Type { get { return (string)this["Type"]; } set { this["Type"] = value; } }
            public bool Required { get { return (bool)this["Required"]; } set { this["Required"] = value; } }
            public bool Exists { get { return (bool)this["Exists"]; } set { this["Exists"] = value; } }
            public string SourceType { get { return (string)this["SourceType"]; } set { this["SourceType"] = value; } }
            public string SourceColumnName { get { return (string)this["SourceColumnName"]; } set { this["SourceColumnName"] = value; } }
            public string SourceColumnType { get { return (string)this["SourceColumnType"]; } set { this["SourceColumnType"] = value; } }
        }

        public class ExternalContentTypeDataTable : TypedTable<ExternalContentTypeRow>
        {
            public ExternalContentTypeDataTable() : base("ExternalContentType")
            {
                Columns.Add("ExportIndex", typeof(int));
                Columns.Add("Name", typeof(string));
                Columns.Add("Type", typeof(string));
            }
        }

        public class ExternalContentTypeRow : DataRow
        {
            internal ExternalContentTypeRow(DataRowBuilder builder) : base(builder) { }
            public int ExportIndex { get { return (int)this["ExportIndex"]; } set { this["ExportIndex"] = value; } }
            public string Name { get { return (string)this["Name"]; } set { this["Name"] = value; } }
            public string Type { get { return (string)this["Type"]; } set { this["Type"] = value; } }
        }
    }
}
