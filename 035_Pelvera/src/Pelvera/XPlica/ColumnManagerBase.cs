using System;
using System.Collections.Generic;
using System.IO;
using Pelvera.Windows.Application.Logging;
using System.Xml;
using System.Xml.Serialization;

namespace Pelvera.XPlica
{
    /// <summary>
    /// Both base classes resolve the same StoredColumns.XML, so either path reads and writes one
    /// shared file.
    /// </summary>
    [Serializable]
    [XmlType("ColumnManagerBase")]
    public class ColumnManagerBase
    {

        public ColumnManagerBase()
        {
        }

        /// <summary>
        /// Creates the config folder on first read so a later save cannot fail for a missing
        /// directory.
        /// </summary>
        [XmlIgnore]
        public static string StoredColumnSettingsFile
        {
            get
            {
                if (!Directory.Exists(TaskManagerBase.ConfigFolderPath))
                {
                    Directory.CreateDirectory(TaskManagerBase.ConfigFolderPath);
                }

                return TaskManagerBase.ConfigFolderPath + @"\" + "StoredColumns.XML";
            }
        }

    }

    [Serializable]
    [XmlType("ColumnStoreManagerBase")]
    public class ColumnStoreManagerBase
    {

        public ColumnStoreManagerBase()
        {
        }

        [XmlIgnore]
        public static string StoredColumnSettingsFile
        {
            get
            {
                if (!Directory.Exists(TaskManagerBase.ConfigFolderPath))
                {
                    Directory.CreateDirectory(TaskManagerBase.ConfigFolderPath);
                }

                return TaskManagerBase.ConfigFolderPath + @"\" + "StoredColumns.XML";
            }
        }

    }

    /// <summary>
    /// Root object for StoredColumns.XML, holding the remembered source and metadata column names.
    /// </summary>
    [Serializable]
    [XmlType("ColumnStoreManager", Namespace = @"http://schemas.pelvera.com/XPlica2010/ColumnStoreManager/")]
    public partial class ColumnStoreManager : ColumnStoreManagerBase  
    {

        [XmlElement]
        public ColumnManager ColumnManager = new ColumnManager();
        public ColumnStoreManager()
        {
        }


        /// <summary>
        /// Returns an empty store when the file is absent; a corrupt file is not caught here.
        /// </summary>
        public static ColumnStoreManager CreateInstance()
        {
            ColumnStoreManager settings = null;

            if (File.Exists(ColumnStoreManagerBase.StoredColumnSettingsFile))
            { 
                settings = XmlSerializationManager<ColumnStoreManager>.Deserialize(ColumnStoreManagerBase.StoredColumnSettingsFile);
            }
            else
            {
                settings = new ColumnStoreManager();
            }
            return settings;
        }

        public void Save()
        {
            XmlSerializationManager<ColumnStoreManager>.Serialize(this, ColumnStoreManagerBase.StoredColumnSettingsFile);
        }

    }

    /// <summary>
    /// Two independent name lists; duplicates are not filtered on add.
    /// </summary>
    [XmlType("ColumnManager", Namespace = @"http://schemas.pelvera.com/XPlica2010/ColumnManager/")]
    public class ColumnManager
    {
        [XmlArray("StoredSharePointColumns")]
        [XmlArrayItem("SourceSharePointColumns")]
        public List<string> SourceSharePointColumns = new List<string>();

        [XmlArray("StoredMetadataColumns")]
        [XmlArrayItem("MetadataColumns")]
        public List<string> MetadataColumns = new List<string>();

    }
}
