using System;

using System.Xml.Serialization;



namespace Pelvera.SPListX.Exporting.Model

{

    /// <summary>

    /// Batch settings details

    /// </summary>

    [XmlTypeAttribute("BatchFileOptions", Namespace = "http://schemas.pelvera.com/SPListX/batchfile/")]

    public class BatchFileOptions

    {

        /// <summary>

        /// Batch file name

        /// </summary>

        [XmlAttributeAttribute]

        public String BatchFileName = "";

        /// <summary>

        /// Batch sheet name

        /// </summary>

        [XmlAttributeAttribute]

        public String BatchSheetName = "";

    }

}
