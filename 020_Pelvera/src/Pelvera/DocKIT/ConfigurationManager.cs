/*
 * Holds the one shared Configuration in the static ProductConfig field and moves it to and from
 * DocKITConfiguration.xml with XmlSerializer. Deserialize first resets ProductConfig to a new
 * default, then replaces it only if the file exists and deserializes without error, so callers
 * always get a usable object. Serialize always writes under TaskManager.CommonAppDataPath. Both
 * methods log failures and do not throw.
 */
using System;
using System.IO;
using System.DirectoryServices;
using System.Xml.Serialization;
using Pelvera.Windows.Application.Logging;
using Pelvera.DocKIT.Properties;

namespace Pelvera.DocKIT
{
    public static class ConfigurationManager
    {
        /// <summary>
        /// Starts as a default instance, so it can be read before Deserialize runs.
        /// </summary>
        public static Configuration ProductConfig = new Configuration();
        public static void Serialize()
        {
            string lTempFile = String.Empty;

            try
            {
                // If the field is null, no file is written.
                if (ProductConfig != null)
                {
                    lTempFile = System.IO.Path.Combine(TaskManager.CommonAppDataPath, "DocKITConfiguration.xml");

                    // Truncate on an existing file clears its old content so a shorter document
                    // leaves no trailing bytes; Create is used when the file is absent.
                    using (FileStream myFileSt =
                        new FileStream(lTempFile, File.Exists(lTempFile) ?
                                            FileMode.Truncate : FileMode.Create))
                    {
                        XmlSerializer mySerializer = new
                                     XmlSerializer(typeof(Configuration));

                        mySerializer.Serialize(myFileSt, ProductConfig);
                        myFileSt.Close();
                    };
                }
            }
            catch (Exception ex)
            {
                // The error is logged and not rethrown, so a failed save goes unnoticed by the
                // caller.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ConfigurationManager",
                    "Serialize", "Serializing configuration", lTempFile, ex.Message);
            }
        }

        public static void Deserialize(string appdataPath)
        {
            string lTempPath = String.Empty;
            try
            {
                // Reset first, so a missing or unreadable file leaves defaults instead of the
                // earlier settings.
                ProductConfig = new Configuration();
                
                // A null or empty path falls back to the same folder Serialize writes to.
                if (String.IsNullOrEmpty(appdataPath))
                {
                    lTempPath = System.IO.Path.Combine(TaskManager.CommonAppDataPath, "DocKITConfiguration.xml");
                }
                else
                {
                    lTempPath = System.IO.Path.Combine(appdataPath, "DocKITConfiguration.xml");
                }

                if (System.IO.File.Exists(lTempPath))
                {
                    using (System.IO.FileStream myFileSt =
                        new System.IO.FileStream(lTempPath, System.IO.FileMode.Open,
                                                        System.IO.FileAccess.Read))
                    {
                        XmlSerializer mySerializer = null;
                        try
                        {
                            mySerializer =
                              new XmlSerializer(typeof(Configuration));

                            // The field is replaced only after a successful deserialization.
                            ProductConfig = (Configuration)mySerializer.Deserialize(myFileSt);
                            myFileSt.Close();
                        }
                        catch (Exception ex)
                        {
                            // This catch handles bad file content; the outer catch handles
                            // failures such as opening the stream.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConfigurationManager",
                                "Deserialize",
                                lTempPath, ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ConfigurationManager",
                               "Deserialize",
                               lTempPath, ex.Message);
            }
        }
    }
}
