// What App.Models' MetadataImportSet and ImportJob and MetadataImport's ExportJob and ImportDocument call and the first
// commit does not hold: the source loader's title and save (Export.Data.MetadataWriter, which MetadataImportSet
// creates for a working mode as Export.Data's FileSystemFolderImport.InitializeWriter does), the project's data writer
// (MetadataImport.DataWriter) and the stored text of a column mapping's type (DocKIT's MappingSettings.GetOptionText).
using System.Collections.Generic;
using System.IO;
using Pelvera.DocKIT.Controls;
using Pelvera.Dockit.Importing.ProcessManagement;

namespace Export.Data
{
    public partial class MetadataWriter
    {
    }
}

namespace MetadataImport
{
    /// <summary>
    /// The project's data file of a working mode (ExportJob.Archive, ImportDocument.TableHandler): its lines are read
    /// from the file at its path (LoadConfiguredDetails) and written back there on the project's save (SetDescription).
    /// </summary>
    public partial class DataWriter
    {
        private readonly List<string> lines = new List<string>();

        /// <summary>The file the data is kept in.</summary>
        public string SourceSitePhysicalPath { get; set; }

        /// <summary>The data's lines.</summary>
        public List<string> Lines
        {
            get { return lines; }
        }

        /// <summary>Reads the file when it exists; false when there is none.</summary>
        public bool LoadConfiguredDetails()
        {
            if (string.IsNullOrEmpty(SourceSitePhysicalPath) || !File.Exists(SourceSitePhysicalPath))
            {
                return false;
            }
            lines.Clear();
            lines.AddRange(File.ReadAllLines(SourceSitePhysicalPath));
            return true;
        }

        public bool LoadFromFile()
        {
            return LoadConfiguredDetails();
        }

        /// <summary>Writes the lines to the file (its folder is created when missing).</summary>
        public void SetDescription()
        {
            if (string.IsNullOrEmpty(SourceSitePhysicalPath))
            {
                return;
            }
            string folder = Path.GetDirectoryName(SourceSitePhysicalPath);
            if (!string.IsNullOrEmpty(folder) && !Directory.Exists(folder))
            {
                Directory.CreateDirectory(folder);
            }
            File.WriteAllLines(SourceSitePhysicalPath, lines);
        }
    }
}

namespace App.Models
{
    /// <summary>The stored text of a column mapping's type (App.Models' ImportJob writes the field mappings back with it).</summary>
    internal static class MappingSettingsTypeText
    {
        extension(MappingSettings)
        {
            /// <summary>
            /// A type the runner names (a metadata column, a specified value, a function) becomes the option text of the
            /// same meaning that ImportJob.ConvertMetadataOption reads back (source column, default value, custom); a type
            /// already stored as option text (ImportJob.BuildColumnMapping keeps it as it is) stays as it is.
            /// </summary>
            public static string GetOptionText(string type)
            {
                if (type == TaskConstants.METADATA)
                {
                    return Resources.Messages.byg();
                }
                if (type == TaskConstants.SPECIFIC)
                {
                    return Resources.Messages.bef();
                }
                if (type == TaskConstants.FUNCTIONAL)
                {
                    return Resources.Messages.bee();
                }
                return type;
            }
        }
    }
}
