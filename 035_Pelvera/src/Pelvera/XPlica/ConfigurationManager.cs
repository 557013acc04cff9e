/*
 * Keeps one process-wide Configuration object in the static ProductConfig field and moves it to
 * and from an XML file under TaskManagerBase.CommonAppDataPath with XmlSerializer. Deserialize
 * rebuilds ProductConfig from that file and falls back to an empty Configuration. Serialize writes
 * the current ProductConfig back to the same file. Failures in either method are written to the
 * active error log instead of being thrown.
 */
using System;
using System.Xml.Serialization;
using System.IO;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica
{
    [Serializable]
    [XmlRoot]
    public class Configuration
    {
        [XmlElement("CommonUserDataPath")]
        public string CommonUserDataPath;
        
        /// <summary>
        /// XmlSerializer needs a public parameterless constructor to create the object it fills.
        /// </summary>
        public Configuration()
        { 

        }
    }

    public static class ConfigurationManager
    {
        public static Configuration ProductConfig = new Configuration();

        public static void Serialize()
        {
            string configurationFile = string.Empty;
            try
            {
                // ProductConfig is a public field that callers may set to null. In that case
                // nothing is written and an existing file stays as it was.
                if (ProductConfig != null)
                {
                    configurationFile = Path.Combine(TaskManagerBase.CommonAppDataPath, "DockitConfiguration.xml");
                    // An existing file is truncated to zero length first, so shorter XML leaves no
                    // bytes of the older content behind. A missing file is created.
                    using (FileStream stream = new FileStream(configurationFile, File.Exists(configurationFile) ? FileMode.Truncate : FileMode.CreateNew))
                    {
                        XmlSerializer serializer = new XmlSerializer(typeof(Configuration));
                        serializer.Serialize(stream, ProductConfig);
                        stream.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ConfigurationManager", "Serialize", new object[] { "Serializing configuration", configurationFile, ex.Message });
            }
        }

        public static void Deserialize()
        {
            string configurationFile = string.Empty;
            try
            {
                // Reset before reading, so a missing file or a failed parse leaves ProductConfig
                // at defaults rather than at values from earlier in the session.
                ConfigurationManager.ProductConfig = new Configuration();
                configurationFile = Path.Combine(TaskManagerBase.CommonAppDataPath, "DockitConfiguration.xml");
                if (File.Exists(configurationFile))
                {

                    using (FileStream stream = new FileStream(configurationFile, FileMode.Open, FileAccess.Read))
                    {
                        // This inner catch handles bad XML and the outer one handles path and open
                        // errors. Both log the file path and the message.
                        try
                        {
                            XmlSerializer serializer = new XmlSerializer(typeof(Configuration));
                            ConfigurationManager.ProductConfig = (Configuration)serializer.Deserialize(stream);
                            stream.Close();
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConfigurationManager", "Deserialize", new object[] { configurationFile, ex.Message });
                            
                        }

                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ConfigurationManager", "Deserialize", new object[] { configurationFile, ex.Message });
            }
        }

    }
}
