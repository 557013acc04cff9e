/*
 * Stores a template's column mappings and metadata settings as XML in the column-mapping folder.
 * It follows the same load, save and delete pattern as ListTemplateOptionsManager: CreateInstance
 * loads the file or makes an empty object, and remembers the Office 365 kind so Save can reset the
 * global flag before building the path. ColumnMapping keeps a DataTable keyed by destination
 * column plus a list of MappingColumns, and only the list is serialized. GetCustomMappingValue
 * folds mapping-type labels into a smaller set of categories.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Xml.Serialization;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica
{
    [Serializable]
    [XmlType("MappingSettings", Namespace = "http://schemas.pelvera.example/xplica2010/mappingsettings")]
    public partial class MappingSettings : MappingBase
    {
        /// <summary>
        /// Marked XmlIgnore, so it is not saved; ColumnMapping and MetadataSettings are written as
        /// elements.
        /// </summary>
        [XmlIgnore]
        public MappingColumns MappingColumns = new MappingColumns();
        [XmlElement]
        public ColumnMapping ColumnMapping = new ColumnMapping();
        [XmlElement]
        public MetadataSettings MetadataSettings = new MetadataSettings();

        private bool? loadedIsO365Template;

        public MappingSettings()
            : base("")
        {
        }

        /// <summary>
        /// Internal; code outside the assembly gets instances through CreateInstance or the public
        /// constructor.
        /// </summary>
        internal MappingSettings(string templateName)
            : base(templateName)
        {
        }

        /// <summary>
        /// Static, so one value is shared by every instance. The XML serializer does not write
        /// static members.
        /// </summary>
        [XmlIgnore]
        public static bool IsSavedExistingTemplate { get; set; }

        /// <summary>
        /// An empty name or a missing file yields a new, unsaved object with that name. Each lookup
        /// sets the global flag to isO365Template. If deserialization yields null, null is
        /// returned.
        /// </summary>
        public static MappingSettings CreateInstance(string templateName, bool isO365Template)
        {
            MappingSettings settings = null;
            if (templateName != "" && IsTemplateExists(templateName, isO365Template))
                settings = XmlSerializationManager<MappingSettings>.Deserialize(GetColumnMappingSettingsFile(templateName, isO365Template));
            else
                settings = new MappingSettings(templateName);
            if (settings != null)
                settings.loadedIsO365Template = isO365Template;
            return settings;
        }

        public void Save()
        {
            if (loadedIsO365Template.HasValue)
                TaskManagerBase.IsO365Template = loadedIsO365Template.Value;
            // The path property creates the Templates and column-mapping folders before returning.
            XmlSerializationManager<MappingSettings>.Serialize(this, ColumnMappingSettingsFile);
        }

        /// <summary>
        /// Works from its parameters, not this instance's name. Returns false when the file is
        /// absent or the delete throws; the exception message is logged and not rethrown.
        /// </summary>
        public bool DeleteTemplate(string templateName, bool isO365Template)
        {
            bool isDeleted = false;
            try
            {
                if (IsTemplateExists(templateName, isO365Template))
                {
                    File.Delete(GetColumnMappingSettingsFile(templateName, isO365Template));
                    isDeleted = true;
                }
            }
            catch (Exception ex)
            {
                isDeleted = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MappingSettings", "DeleteTemplateName", new object[] { templateName, ex.Message });
            }
            return isDeleted;
        }

        public static bool IsTemplateExists(string templateName, bool isO365Template)
        {
            return File.Exists(GetColumnMappingSettingsFile(templateName, isO365Template));
        }

        /// <summary>
        /// Matching is case-sensitive. Example: "File System", "Custom Property" and "Custom
        /// Properties" all give "Custom Properties". "Specific Value", any unknown label and null
        /// give "None".
        /// </summary>
        public static string GetCustomMappingValue(string MappingType)
        {
            string mappingValue = "None";
            switch (MappingType)
            {
                case "File Properties":
                    mappingValue = "File Properties";
                    break;
                case "File System":
                case "Custom Property":
                case "Custom Properties":
                    mappingValue = "Custom Properties";
                    break;
                case "Specific Value":
                    mappingValue = "None";
                    break;
                case "Use Function":
                    mappingValue = "Use Function";
                    break;
                case "Metadata File":
                    mappingValue = "Metadata File";
                    break;
                default:
                    mappingValue = "None";
                    break;
            }
            return mappingValue;
        }
    }

    [XmlType("ColumnMapping", Namespace = "http://schemas.pelvera.example/XPlica2010/columnmapping/")]
    public class ColumnMapping
    {
        /// <summary>
        /// The field is private and its property is XmlIgnore, so the serializer never writes the
        /// table. Only columns is persisted.
        /// </summary>
        [XmlAttribute]
        private DataTable m_MappingTable;

        [XmlArray("MappingColumns")]
        [XmlArrayItem("MappingColumn")]
        public List<MappingColumns> columns = new List<MappingColumns>();

        /// <summary>
        /// Builds an empty table with a hidden SNo column and four string columns: Destination,
        /// Type, Source and Default.
        /// </summary>
        public ColumnMapping()
        {
            m_MappingTable = new DataTable("MappingTable");
            m_MappingTable.Columns.Add(new DataColumn("SNo", typeof(double), "", MappingType.Hidden));
            m_MappingTable.Columns.Add(new DataColumn("Destination", typeof(string)));
            m_MappingTable.Columns.Add(new DataColumn("Type", typeof(string)));
            m_MappingTable.Columns.Add(new DataColumn("Source", typeof(string)));
            m_MappingTable.Columns.Add(new DataColumn("Default", typeof(string)));
            // Destination is the primary key. Adding a second row with the same destination, or
            // one with a null destination, throws.
            m_MappingTable.PrimaryKey = new DataColumn[] { m_MappingTable.Columns["Destination"] };
            // SNo numbers rows automatically as they are added.
            m_MappingTable.Columns["SNo"].AutoIncrement = true;
        }

        [XmlIgnore]
        public DataTable MappingTable
        {
            get
            {
                return m_MappingTable;
            }
            set
            {
                m_MappingTable = value;
            }
        }
    }

    /// <summary>
    /// One mapping row. Every field is written as an XML attribute, and the attribute for the type
    /// field is named in lower case.
    /// </summary>
    [XmlType("MappingColumns", Namespace = "http://schemas.pelvera.example/XPlica2010/MappingColumns/")]
    public class MappingColumns
    {
        [XmlAttribute]
        public AlternatevlaueType DefaultType;
        [XmlAttribute]
        public string Destination = "";
        [XmlAttribute]
        public string type = "";
        [XmlAttribute]
        public string Source = "";
        [XmlAttribute]
        public string DefaultValue = "";

        public MappingColumns()
        {
            Destination = "";
            type = "";
            Source = "";
            DefaultValue = "";
        }

        public MappingColumns(string destination, string type, string source, string defaultValue)
        {
            Destination = destination;
            // this.type is needed because the parameter has the same name as the field.
            this.type = type;
            Source = source;
            DefaultValue = defaultValue;
        }
    }
}
