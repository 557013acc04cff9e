/*
 * Holds one process-wide Configuration object and moves it to and from DocKITConfiguration.xml
 * using XmlSerializer. Saving always writes to the application data path, while loading reads from
 * a caller-given directory or falls back to that same path. Failures are caught and written to the
 * error log instead of being passed to the caller. After a failed load the in-memory configuration
 * is a freshly constructed default.
 */
using System;
using System.IO;
using System.Xml.Serialization;
using Pelvera.DocKIT;
using Pelvera.Windows.Application.Logging;

namespace DocumentTools
{
    #region Configuration Class

    /// <summary>
    /// A class for managing DocKIT configuration.
    /// </summary>
    public static class ConfigurationManager
    {
        /// <summary>
        /// Shared mutable state: every reader sees whatever the last LoadConfiguration or direct
        /// assignment put here.
        /// </summary>
        public static Configuration CurrentConfiguration = new Configuration();

        /// <summary>
        /// Serializes configuration to DocKIT's application data folder in the machine.
        /// </summary>
        public static void SaveConfiguration()
        {
            string docKITConfigurationFile = string.Empty;
            try
            {
                // A null configuration writes nothing and leaves any existing file untouched.
                if (CurrentConfiguration != null)
                {
                    docKITConfigurationFile = Path.Combine(AppStorage.ApplicationDataPath, "DocKITConfiguration.xml");

                    // Truncate empties an existing file before writing so no tail of a longer
                    // earlier document survives; CreateNew is used only when the file is absent.
                    using (FileStream stream = new FileStream(docKITConfigurationFile, File.Exists(docKITConfigurationFile) ? FileMode.Truncate : FileMode.CreateNew))
                    {
                        XmlSerializer serializer = new XmlSerializer(typeof(Configuration));
                        serializer.Serialize(stream, CurrentConfiguration);
                        stream.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ConfigurationManager", "Serialize", "Serializing configuration", docKITConfigurationFile, ex.Message);
            }
        }

        /// <summary>
        /// Deserializes DocKIT configuration from DocKIT's application data folder in the machine.
        /// </summary>
        /// <param name="docKITConfigurationDirectory"> The DocKIT configuration directory.</param>
        public static void LoadConfiguration(string docKITConfigurationDirectory)
        {
            string docKITConfigurationFile = string.Empty;
            try
            {
                // Reset before reading, so a missing or unreadable file yields defaults rather
                // than the previous settings.
                CurrentConfiguration = new Configuration();

                // A null or empty directory means the application data folder, the same place
                // SaveConfiguration writes.
                if (string.IsNullOrEmpty(docKITConfigurationDirectory))
                {
                    docKITConfigurationFile = Path.Combine(AppStorage.ApplicationDataPath, "DocKITConfiguration.xml");
                }
                else
                {
                    docKITConfigurationFile = Path.Combine(docKITConfigurationDirectory, "DocKITConfiguration.xml");
                }

                if (File.Exists(docKITConfigurationFile))
                {
                    using (FileStream stream = new FileStream(docKITConfigurationFile, FileMode.Open, FileAccess.Read))
                    {
                        XmlSerializer serializer = null;
                        try
                        {
                            serializer = new XmlSerializer(typeof(Configuration));

                            // Assigned only if deserialization succeeds, so a malformed file keeps
                            // the default set above.
                            CurrentConfiguration = (Configuration)serializer.Deserialize(stream);

                            stream.Close();
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConfigurationManager", "Deserialize", docKITConfigurationFile, ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Catches failures outside deserialization, such as a file that cannot be opened.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ConfigurationManager", "Deserialize", docKITConfigurationFile, ex.Message);
            }
        }
    }
    #endregion
}
