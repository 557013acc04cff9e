/*
 * Stores a user's chosen column lists as XML. CreateInstance and NewCreateInstance each load a
 * ColumnManagerSettings from the path in StoredColumnSettingsFile when that file exists, and
 * otherwise return an empty instance. Save writes the current instance back to the same path. The
 * nested ColumnManager holds four string lists that are written out as named XML arrays.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.IO;

namespace Pelvera.XPlica.Controls
{
    [XmlType("ColumnManagerSettings", Namespace = "http://schemas.pelvera.com/DocKIX2010/columnmanagersettings/")]
    [Serializable]
    public class ColumnManagerSettings : ColumnManagerBase
    {
        public ColumnManagerSettings()
        {
        }

        /// <summary>
        /// Initialised here so that an instance not loaded from disk exposes empty lists instead of
        /// null.
        /// </summary>
        [XmlElement]
        public ColumnManager ColumnManager = new ColumnManager();

        public static ColumnManagerSettings CreateInstance()
        {
            if (File.Exists(StoredColumnSettingsFile))
            {
                return XmlSerializationManager<ColumnManagerSettings>.Deserialize(StoredColumnSettingsFile);
            }
            else
            {
                return new ColumnManagerSettings();
            }
        }

        /// <summary>
        /// Uses the same logic as CreateInstance but is an instance method: it ignores the current
        /// object's values and returns a separate instance.
        /// </summary>
        public ColumnManagerSettings NewCreateInstance()
        {
            if (File.Exists(StoredColumnSettingsFile))
            {
                return XmlSerializationManager<ColumnManagerSettings>.Deserialize(StoredColumnSettingsFile);
            }
            else
            {
                return new ColumnManagerSettings();
            }
        }

        /// <summary>
        /// Overwrites whatever is stored at the path with this instance, so a later CreateInstance
        /// call reads these values back.
        /// </summary>
        public void Save()
        {
            XmlSerializationManager<ColumnManagerSettings>.Serialize(this, StoredColumnSettingsFile);
        }
    }

    [XmlType("ColumnManager", Namespace = "http://schemas.pelvera.com/DocKIX2010/columnmanager/")]
    public class ColumnManager
    {
        public ColumnManager()
        {
        }
        /// <summary>
        /// The array and item names fix the XML element names, so renaming them would leave these
        /// lists empty when files saved earlier are read.
        /// </summary>
        [XmlArray("StoredColumns"), XmlArrayItem("SharePointColumns")]
        public List<string> Columns = new List<string>();

        [XmlArray("StoredMetadataColumns"), XmlArrayItem("MetadataColumns")]
        public List<string> MetadataColumns = new List<string>();

        [XmlArray("StoredFileProperties"), XmlArrayItem("FileProperty")]
        public List<string> FilePropertyColumns = new List<string>();

        [XmlArray("StoredFunctions"), XmlArrayItem("Functions")]
        public List<string> FunctionColumns = new List<string>();
    }
}
