using System.Xml.Serialization;



namespace Pelvera.SPListX.Exporting.Model

{
    /// <summary>

    /// Compression setting details

    /// </summary>

    [XmlTypeAttribute("CompressionSettings", Namespace = "http://schemas.pelvera.com/SPListX/compressionSettings/")]

    public class CompressionSettings

    {

        /// <summary>

        /// Export File Enable Zip Packaging

        /// </summary>

        [XmlAttributeAttribute]

        public bool EnablePackaging = false;

        /// <summary>

        /// Export File Enable Zip File Packaging that has multiple file versions

        /// </summary>

        [XmlAttributeAttribute]

        public bool EnableFileVersionPackaging = false;

        /// <summary>

        /// Enable Packaging Based On File Size

        /// </summary>

        [XmlAttributeAttribute]

        public bool EnablePackagingBasedOnFileSize = false;

        /// <summary>

        /// Enable Packaging Based On File Format

        /// </summary>

        [XmlAttributeAttribute]

        public bool EnablePackagingBasedOnFileFormat = false;

        /// <summary>

        /// Enable Packaging Based On Document Sets

        /// </summary>

        [XmlAttributeAttribute]

        public bool EnableDocumentSetPackaging = true;

        /// <summary>

        /// Enable Packaging of list item attachments

        /// </summary>

        [XmlAttributeAttribute]

        public bool EnableAttachmentPackaging = false;

    }

}
