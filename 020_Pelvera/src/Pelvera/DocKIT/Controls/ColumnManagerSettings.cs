/*
 * Persists column choices to the XML file at ColumnManagerBase.StoredColumnSettingsFile.
 * LoadOrCreate and Reload each deserialize that file when it exists and otherwise return a fresh
 * object with empty lists. Save writes the current instance back, and ColumnManager holds the two
 * stored string lists.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.IO;
using DocumentTools;


namespace Pelvera.DocKIT.Controls
{
    [Serializable, XmlType("ColumnManagerSettings", Namespace = "http://schemas.dockit.example/DocKIT2010/columnmanagersettings/")]
    public partial class ColumnManagerSettings:ColumnManagerBase
    {
        [XmlElement]
        public ColumnManager ColumnManager = new ColumnManager();

        #region Comsruction

        /// <summary>
        /// XmlSerializer needs this public parameterless constructor to build instances.
        /// </summary>
        public ColumnManagerSettings()
        {
        }


        public static ColumnManagerSettings LoadOrCreate()
        {
            if (File.Exists(StoredColumnSettingsFile))
                return Pelvera.Windows.Application.Data.XmlSerializationManager<ColumnManagerSettings>.Deserialize(ColumnManagerBase.StoredColumnSettingsFile);
            else
                return new ColumnManagerSettings();
        }

        /// <summary>
        /// Reload leaves this instance unchanged, so callers must use the object it returns.
        /// </summary>
        public ColumnManagerSettings Reload()
        {
            if (File.Exists(StoredColumnSettingsFile))
                return Pelvera.Windows.Application.Data.XmlSerializationManager<ColumnManagerSettings>.Deserialize(ColumnManagerBase.StoredColumnSettingsFile);
            else
                return new ColumnManagerSettings();
        }

        public void Save()
        {
            Pelvera.Windows.Application.Data.XmlSerializationManager<ColumnManagerSettings>.Serialize(this, ColumnManagerBase.StoredColumnSettingsFile);
        }
    
    #endregion
    }

    [XmlType("ColumnManager", Namespace = "http://schemas.dockit.example/DocKIT2010/columnmanager/")]
    public partial class ColumnManager
    {
        /// <summary>
        /// These XML array and item names fix the file format; if they are renamed, lists in files
        /// saved earlier would read back as empty.
        /// </summary>
        [XmlArray("StoredColumns"), XmlArrayItem("SharePointColumns")]
        public List<string> Columns = new List<string>();
        [XmlArray("StoredMetadataColumns"), XmlArrayItem("MetadataColumns")]
        public List<string> MetadataColumns = new List<string>();
    }
}
