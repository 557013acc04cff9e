using System;
using System.IO;
using System.Xml.Serialization;
using Pelvera.Windows.Application;
using Pelvera.SPListX;

namespace App.Core
{
    /// <summary>
    /// 
    /// Class:          ConfigFile
    /// 
    /// Description:    This class contains all the methods that are required to
    ///                 read and write the configuration data in and from its
    ///                 XML file
    /// 
    /// </summary>
    public static class ConfigFile
    {
        /// <summary>
        /// Shared settings object for the whole process. LoadConfiguration replaces it and
        /// SaveConfiguration writes it out.
        /// </summary>
        public static Configuration CurrentConfiguration = new Configuration();

        /// <summary>
        /// PURPOSE:    Converts the XML configuration file of this application
        ///             to an object. The object can then be easily worked with
        /// 
        /// PARAMETERS: NONE
        /// 
        /// RETURNS:    void (NOTHING)
        /// 
        /// </summary>
        public static void LoadConfiguration()
        {
            // Declared outside the try so both catch blocks can log the path, or an empty path if
            // building it failed.
            string strConfigFile = "";
            try
            {
                // Reset first so that a missing or unreadable file leaves default settings, not
                // the values from an earlier load.
                CurrentConfiguration = new Configuration();
                strConfigFile = Path.Combine(AppDirectories.ConfigurationStore, StringTable.ResourceText026());
                // When there is no file yet, the fresh defaults are kept and nothing is logged.
                if (File.Exists(strConfigFile))
                {
                    using (FileStream oFileStream = new FileStream(strConfigFile, FileMode.Open, FileAccess.Read))
                    {
                        XmlSerializer oXMLFormatter = null;

                        // The inner catch logs XML that cannot be read and keeps the defaults. The
                        // outer catch covers failures in building the path or opening the file.
                        try
                        {
                            oXMLFormatter = new XmlSerializer(typeof(Configuration));
                            // CurrentConfiguration is only replaced once deserialization has fully
                            // succeeded.
                            CurrentConfiguration = (Configuration)oXMLFormatter.Deserialize(oFileStream);
                            oFileStream.Close();
                        }
                        catch (Exception oError)
                        {
                            LoggerProvider.GetInstance().WriteToLog(StringTable.ConfigModuleName(),
                                                                    StringTable.ConfigLoadErrorFormat(),
                                                                    new object[] { strConfigFile, oError.Message });
                        }
                    }
                }
            }
            catch (Exception oError)
            {
                LoggerProvider.GetInstance().WriteToLog(StringTable.ConfigModuleName(),
                                                        StringTable.ConfigLoadErrorFormat(),
                                                        new object[] { strConfigFile, oError.Message });
            }
        }

        /// <summary>
        /// PURPOSE:    Converts the object (representation of the XML file) into
        ///             actual XML and writes it to the configuration file
        /// 
        /// PARAMETERS: NONE
        /// 
        /// RETURNS:    void (NOTHING)
        /// 
        /// NOTES:      - This method must be called whenever the data associated
        ///               with this application needs to be stored in the XML file.
        /// 
        /// </summary>
        public static void SaveConfiguration()
        {
            string strConfigFile = "";
            try
            {
                // A null configuration is skipped silently, so nothing is written and any existing
                // file stays as it is.
                if (CurrentConfiguration != null)
                {
                    strConfigFile = Path.Combine(AppDirectories.ConfigurationStore, StringTable.ResourceText026());
                    // Truncate is used for an existing file and CreateNew for a new one, so the
                    // file never holds leftover bytes from a longer earlier save.
                    using (FileStream oFileStream = new FileStream(strConfigFile,
                                                                   File.Exists(strConfigFile) ? System.IO.FileMode.Truncate : System.IO.FileMode.CreateNew))
                    {
                        XmlSerializer oXMLFormatter = new XmlSerializer(typeof(Configuration));

                        oXMLFormatter.Serialize(oFileStream, CurrentConfiguration);
                        oFileStream.Close();
                    }
                }
            }
            catch (Exception oError)
            {
                // Save failures are logged and not thrown. Callers cannot tell from the return
                // whether the write happened.
                LoggerProvider.GetInstance().WriteToLog(StringTable.ConfigModuleName(),
                                                        StringTable.ConfigSaveErrorFormat(),
                                                        new object[] { StringTable.ConfigSaveErrorContext(), strConfigFile, oError.Message });
            }
        }
    }
}
