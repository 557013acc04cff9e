/*
 * Keeps the shared Settings object in a fixed XML file under AppPaths.pa and reads it back with
 * XmlSerializer. LoadConfiguration resets Settings to a fresh Configuration before it reads, so a
 * missing or unreadable file leaves defaults in place, not the previous values. SaveConfiguration
 * writes only when Settings is non-null and overwrites the existing file in place. Both methods
 * send failures to the error log and do not throw, so callers get no sign that a save or load
 * failed.
 */
using System;
using System.IO;
using System.Xml.Serialization;
using System.Security.Permissions;
using Pelvera.XPlica;
namespace  App.Serialization
{
    public static class ConfigurationStore
    {
        /// <summary>
        /// Starts as defaults, so code that reads it before LoadConfiguration still gets a non-null
        /// object.
        /// </summary>
        public static Configuration Settings = new Configuration();
        public static void SaveConfiguration()
        {
            string filepath = string.Empty;
            try
            {
                if (Settings != null)
                {
                    filepath = Path.Combine(AppPaths.pa, "XPlicaConfiguration.xml");
                    // Truncate empties an existing file before writing, so a shorter XML document
                    // leaves no stale trailing content. CreateNew is used only when no file exists
                    // yet.
                    using (FileStream _fileStream = new FileStream(filepath, (File.Exists(filepath)) ? FileMode.Truncate : FileMode.CreateNew))
                    {
                        XmlSerializer _serializer = new XmlSerializer(typeof(Pelvera.XPlica.Configuration));
                        _serializer.Serialize(_fileStream, Settings);
                        _fileStream.Close();
                    }
                }
            }
            catch (Exception ex) { Diagnostics.LogManager.GetErrorLogWriter().WriteToLog("ConfigurationManager", "Serialize", "Serializing configuration", filepath, ex.Message); }
        }
        //Deserializes the configuration information from the XML file
        public static void LoadConfiguration()
        {
            string filepath = string.Empty;
            try
            {
                // The reset comes before the existence check, so the old in-memory settings are
                // dropped even when no file is found.
                Settings = new Configuration();
                filepath = Path.Combine(AppPaths.pa, "XPlicaConfiguration.xml");
                if (File.Exists(filepath))
                {
                    using (FileStream _fileStream = new FileStream(filepath, FileMode.Open, FileAccess.Read))
                    {
                        XmlSerializer _serializer = null;
                        try
                        {
                            //Deserializing XML file contents into configuration object
                            _serializer = new XmlSerializer(typeof(Pelvera.XPlica.Configuration));
                            // If deserialization throws, Settings keeps the fresh defaults
                            // assigned above.
                            Settings = (Pelvera.XPlica.Configuration)_serializer.Deserialize(_fileStream);
                            _fileStream.Close();
                        }
                        catch (Exception ex) { Diagnostics.LogManager.GetErrorLogWriter().WriteToLog("ConfigurationManager", "Deserialize", filepath, ex.Message); }
                    }
                }
            }
            catch (Exception ex) { Diagnostics.LogManager.GetErrorLogWriter().WriteToLog("ConfigurationManager", "Deserialize", filepath, ex.Message); }
        }
    }
}
