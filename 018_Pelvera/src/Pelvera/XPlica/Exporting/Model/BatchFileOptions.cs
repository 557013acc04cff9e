using System.Xml.Serialization;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;


namespace Pelvera.XPlica.Exporting.Model
{
    /// <summary>
    /// Batch File Options
    /// </summary>

    [XmlTypeAttribute(Namespace = "http://schemas.vendor.example/xplica2010/batchfile/", TypeName = "BatchFileOptions")]
    public class BatchFileOptions
    {
        /// <summary>
        /// Members are stored by name in the profile. All five "existing" options default to Merge.
        /// </summary>
        public enum Conflict
        {
            Skip,
            Merge,
            Replace
        }
        public enum StoragePathOption
        {
            UseCommonStorage,
            UseBatchDescriptorStorageEntry
        }
        /// <summary>
        /// This enum and destinationPortOption both declare
        /// UseSeparatePortBatchDescriptorAddresses. Because they are separate enums, the names do
        /// not clash.
        /// </summary>
        public enum sourcePortOption
        {
            UseCommonSourcePort,
            UseSeparatePortBatchDescriptorAddresses

        }


        public enum destinationPortOption
        {
            UseCommonDestinationPort,
            UseSeparatePortBatchDescriptorAddresses
        }

        /// <summary>
        /// These three attributes are saved with the profile like the rest and start empty.
        /// </summary>
        [XmlAttribute]
        public string InternalItemsToRetryFile = "";

        [XmlAttribute]
        public string InternalRetryBatchName = "";

        [XmlAttribute]
        public string InternalObjectsToMigrateBatchName = "";

        /// <summary>
        /// Batch File Name
        /// </summary>
        [XmlAttribute]
        public string BatchFileName = "";

        /// <summary>
        /// Batch Sheet Name
        /// </summary>
        [XmlAttribute]
        public string BatchSheetName = "";

        /// <summary>
        /// Include Only Top Level Items
        /// </summary>
        [XmlAttribute]
        public bool IncludeTopLevelItemsOnly;

        /// <summary>
        /// When Destination Contains Site
        /// </summary>
        [XmlAttribute]
        public Conflict SiteExistingOption = Conflict.Merge;

        /// <summary>
        /// When Destination Contains List
        /// </summary>
        [XmlAttribute]
        public Conflict ListExistingOption = Conflict.Merge;

        /// <summary>
        /// When Destination Contains Folder
        /// </summary>
        [XmlAttribute]
        public Conflict FolderExistingOption = Conflict.Merge;

        /// <summary>
        /// When Destination Contains File
        /// </summary>
        [XmlAttribute]
        public Conflict FileExistingOption = Conflict.Merge;

        /// <summary>
        /// When Destinatio Contains List Item
        /// </summary>
        [XmlAttribute]
        public Conflict ListItemExistingOption = Conflict.Merge;

        /// <summary>
        /// The default is UseBatchDescriptorStorageEntry, not the first member, so a profile
        /// without this attribute still gets UseCommonStorage.
        /// </summary>
        [XmlAttribute]
        public StoragePathOption storageOption = StoragePathOption.UseBatchDescriptorStorageEntry;

        /// <summary>
        /// Storage Path
        /// </summary>
        [XmlAttribute]
        public string StoragePath = "";

        /// <summary>
        /// Both port options default to UseSeparatePortBatchDescriptorAddresses, and the address
        /// strings below start empty.
        /// </summary>
        [XmlAttribute]
        public sourcePortOption sourceOption = sourcePortOption.UseSeparatePortBatchDescriptorAddresses;
        /// <summary>
        /// Source Port Address
        /// </summary>
        [XmlAttribute]
        public string SourcePortAddress = "";

        [XmlAttribute]
        public destinationPortOption destinationOption = destinationPortOption.UseSeparatePortBatchDescriptorAddresses;
        /// <summary>
        /// Destination Port Address
        /// </summary>
        [XmlAttribute]
        public string DestinationPortAddress = "";

        /// <summary>
        /// Size Calculation
        /// </summary>
        [XmlAttribute]
        public string ApproxSizeAndExactSize = "";

        /// <summary>
        /// Temp Storage Column Name
        /// </summary>
        [XmlAttribute]
        public string TempStorageColumnName = CommonStrings.m_sDefaultTempStorageColumnNameHeader;

        /// <summary>
        /// Source Web Address
        /// </summary>
        [XmlAttribute]
        public string SourceServerName = "";

        /// <summary>
        /// Destination Web Address
        /// </summary>
        [XmlAttribute]
        public string DestinationServerName = "";
    }
}
