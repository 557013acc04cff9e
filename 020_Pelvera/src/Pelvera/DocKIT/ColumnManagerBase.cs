/*
 * XML-serializable column manager base whose static property builds the StoredColumns.XML path
 * inside the application data folder. Reading the property creates that folder first if it is
 * missing, and the property is excluded from XML serialization.
 */
using System;
using System.IO;


namespace Pelvera.DocKIT
{
    [System.Xml.Serialization.XmlType("ColumnManagerBase")]
    [Serializable]
    public class ColumnManagerBase
    {
        public ColumnManagerBase()
        { 

        }

        [System.Xml.Serialization.XmlIgnoreAttribute]
        public static string StoredColumnSettingsFile {
            get {
                if (!Directory.Exists(DocumentTools.AppStorage.DataFolder)) {
                    Directory.CreateDirectory(DocumentTools.AppStorage.DataFolder);
                }

                return DocumentTools.AppStorage.DataFolder + "\\" +"StoredColumns"+ ".XML";
            }
        }
    }
}
