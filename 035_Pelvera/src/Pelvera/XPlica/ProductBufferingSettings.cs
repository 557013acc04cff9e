/*
 * Holds the buffering choice and size limit as XML attributes of one settings object, which is
 * read from and written to TaskManagerBase.ProductBufferingSettingsFilePath through
 * XmlSerializationManager. CreateInstance reads the file when it exists and otherwise returns
 * defaults. Save writes the object back and creates the config folder first.
 */
using System;
using System.Xml.Serialization;
using System.IO;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica
{
    [Serializable]
    [XmlType("ProductBufferingSettings", Namespace = "http://schemas.pelvera.com/XPlica2010/producbufferingsettings")]
    public class ProductBufferingSettings
    {
        public enum BufferingOptions
        {
            Default,
            Disabled,
            Enabled
        }

        [XmlAttribute]
        public BufferingOptions BufferingOption;

        [XmlAttribute]
        public long BufferingMaxSizeKB=30720;

        public ProductBufferingSettings()
        {
        }

        public static ProductBufferingSettings CreateInstance()
        {
            ProductBufferingSettings returnInstance=null;
            try
            {
                if (File.Exists(TaskManagerBase.ProductBufferingSettingsFilePath))
                {
                    returnInstance=XmlSerializationManager<ProductBufferingSettings>.Deserialize(TaskManagerBase.ProductBufferingSettingsFilePath);
                }
                else
                {
                    returnInstance = new ProductBufferingSettings();
                }
            }
            catch (Exception ex)
            {
                // On any failure the error is logged and null is returned, so callers must check
                // for null before use.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Product", "ProductBufferingSettings-CreateInstance", ex.Message);
            }
            return returnInstance;
           
        }

        public void Save()
        {
            try
            {
                // Created first, because writing the file into a missing directory would fail.
                if (!Directory.Exists(TaskManagerBase.ConfigFolderPath))
                    Directory.CreateDirectory(TaskManagerBase.ConfigFolderPath);

                XmlSerializationManager<ProductBufferingSettings>.Serialize(this, TaskManagerBase.ProductBufferingSettingsFilePath);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Product", "Save-BufferingSettings", ex.Message);
            }
        }
    }
}
