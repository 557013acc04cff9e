// Types that the other version's import settings (App.Models, App.Importing, Export.Data) use and the first commit
// does not hold: the child tables of App.Models' settings tables, the interfaces App.Importing's DocumentExporter and
// App.Models' ImportJob declare, and Export.Data's table loader (MetadataWriter; App.Models names it
// global::ImportJob). Members are those their callers use; the child tables carry the key column their relations
// (MetadataImportSet.GenerateStructure) join on, as App.Models' EntryTable does.
using System.Data;

namespace App.Models
{
    /// <summary>The metadata source that App.Models' ImportJob is; its callers use no member of it.</summary>
    public interface IMetadataSource
    {
    }

    /// <summary>A child table of a settings table: its rows refer to the parent's row through the key column.</summary>
    public abstract class ChildTable
    {
        private readonly DataTable table;

        protected ChildTable(string tableName)
        {
            table = new DataTable(tableName);
            table.Columns.Add(new DataColumn(Resources.Messages.cxk(), typeof(int), string.Empty, MappingType.Hidden));
        }

        /// <summary>The live table.</summary>
        public DataTable Table
        {
            get { return table; }
        }

        /// <summary>The live table, under the name ImportJob.GenerateStructure reads it by.</summary>
        public DataTable InnerTable
        {
            get { return table; }
        }
    }

    /// <summary>The column lookups of a content type mapping (ContentTypeMapping.Lookup, MetadataImportSettings.Mappings).</summary>
    public class ColumnLookup : ChildTable
    {
        internal ColumnLookup() : base(nameof(ColumnLookup))
        {
        }
    }

    /// <summary>The view options of a content type mapping (ContentTypeMapping.Options).</summary>
    public class ViewSettings : ChildTable
    {
        internal ViewSettings() : base(nameof(ViewSettings))
        {
        }
    }

    /// <summary>The rows of the options table (OptionsRow.Rows).</summary>
    public class RowCollection : ChildTable
    {
        internal RowCollection() : base(nameof(RowCollection))
        {
        }
    }

    /// <summary>The extra values of the configuration options (ConfigOptions.Extras).</summary>
    public class ExtraData : ChildTable
    {
        internal ExtraData() : base(nameof(ExtraData))
        {
        }
    }
}

namespace App.Importing
{
    /// <summary>The document source that DocumentExporter is; its callers use no member of it.</summary>
    public interface IDocumentSource
    {
    }

    /// <summary>The folder importer that DocumentExporter is; its callers use no member of it.</summary>
    public interface IFolderImporter
    {
    }
}

namespace Export.Data
{
    /// <summary>An import project's table loader (Export.Data's ImportJob.TableLoader and MetadataDataSet.Writer;
    /// App.Models' ImportJob.Loader): the project it serves, its source and the project's identification.</summary>
    public partial class MetadataWriter
    {
        private readonly string projectType;

        public MetadataWriter(string projectType)
        {
            this.projectType = projectType;
            SourcePath = string.Empty;
            SourceTitle = string.Empty;
        }

        /// <summary>The project type it was created for.</summary>
        public string ProjectType
        {
            get { return projectType; }
        }

        /// <summary>The path of the source the rows come from.</summary>
        public string SourcePath { get; set; }

        /// <summary>The title of that source (a library's title).</summary>
        public string SourceTitle { get; set; }

        /// <summary>The identification of the project's task.</summary>
        public string Credentials { get; set; }

        /// <summary>The project that holds the loader.</summary>
        public object Owner { get; set; }
    }
}
