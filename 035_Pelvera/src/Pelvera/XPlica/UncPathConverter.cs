/*
 * Maps a local folder path to a UNC path by asking WMI for a Win32_Share whose path matches it; if
 * none matches, it resolves the parent folder the same way and re-appends the trimmed folder
 * names. The same file also wraps generic XML serialization to and from files. The path converter
 * signals failure by throwing, and its wrapper method returns the message instead. The serializer
 * logs failures and returns normally, or returns default(T) when reading.
 */
using System;
using System.Drawing;
using System.IO;
using System.Management;
using System.Net;
using System.Windows.Forms;
using Pelvera.Windows.Application.Text;

namespace Pelvera.XPlica
{
    public class UncPathConverter
    {
        #region Methods : Public

        /// <summary>
        /// Returns the exception's message text in place of a path on failure, so a caller receives
        /// either a UNC path or a message string; for example, an unshared C:\ yields "No share
        /// found".
        /// </summary>
        public static string ConvertLocalFilePathsToUNCPath(string sharedFolderpath)
        {
            try
            {
              return ConvertLocalFolderPathToIPBasedUNCPath(sharedFolderpath);
            }
            catch (Exception p_exception)
            {
                return p_exception.Message;
            }
        }

        public static string ConvertLocalFolderPathToIPBasedUNCPath(string localFolderName)
        {
            try
            {
                var foundUNCPath = string.Empty;

                // Backslashes are doubled because WQL string literals treat backslash as an escape
                // character, so C:\Data becomes C:\\Data before it is quoted into the query.
                var searcher = new ManagementObjectSearcher(string.Format("SELECT Name FROM Win32_share WHERE path = {0}", Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(localFolderName.Replace("\\", "\\\\"))));

                // Find the correct ManagementObject using the supplied LocalpathName.
                var queryCollection = searcher.Get();

                if (queryCollection.Count != 0)
                {

                    // Only the first returned share is used; if several shares point at the same
                    // folder, which one wins depends on the order WMI enumerates them.
                    foreach (ManagementObject currentObj in queryCollection)
                    {
                        var shareName = currentObj["Name"] as string;

                        //Return the complete UNC name parth only if the shared name in found

                        foundUNCPath = @"\\" + Dns.GetHostName() + @"\" + shareName;

                        return foundUNCPath;

                    }
                }
                else if (new DirectoryInfo(localFolderName).Parent != null)
                {
                    var lastPath = new DirectoryInfo(localFolderName).Name;
                    var parentDirInfo = new DirectoryInfo(localFolderName).Parent;

                    var fullPath = parentDirInfo.FullName;

                    // The recursive result is used as-is; a failure in a deeper call propagates as
                    // an exception.
                    foundUNCPath = string.Format(@"{0}\{1}", ConvertLocalFolderPathToIPBasedUNCPath(fullPath), lastPath);

                    return foundUNCPath;
                }
            }
            catch (Exception)
            {
                throw;
            }

            // Reached when a root such as C:\ has no share, because its Parent is null; this ends
            // the upward recursion.
            throw new ApplicationException("No share found");
        }
        #endregion Methods : Public
    }

    public class XmlSerializationManager<T>
    {
        #region Methods : Public

        public static void Serialize(T serializableObject, string absoluteFilePath)
        {
            FileStream serializationStream = null;
            try
            {

                // The document is written to a temporary file first and then swapped in, so a
                // failed save leaves the existing file intact.
                var tempFilePath = absoluteFilePath + ".tmp";
                // FileMode.Create truncates any .tmp file left behind by an earlier failed run.
                serializationStream = new FileStream(tempFilePath, FileMode.Create);
                System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(T));
                serializer.Serialize(serializationStream, serializableObject);

                serializationStream.Flush();
                serializationStream.Close();
                // File.Replace needs an existing destination file, so the first save uses
                // File.Move instead.
                if (File.Exists(absoluteFilePath))
                    File.Replace(tempFilePath, absoluteFilePath, null);
                else
                    File.Move(tempFilePath, absoluteFilePath);
            }
            catch (Exception p_exception)
            {
                // Errors are logged and not rethrown, so the caller gets no signal that the file
                // was not written.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("XmlSerializationManager", "Serialize", new object[] { absoluteFilePath, p_exception.Message });

            }
            finally
            {
                if (serializationStream != null)
                {
                    serializationStream.Dispose();
                    serializationStream = null;
                }

            }
        }

        public static T Deserialize(string absoluteFilePath)
        {

            // Stays default(T), which is null for reference types, when the file is missing or
            // cannot be opened or parsed.
            T deserializedObject;

            deserializedObject = default(T);

            if (File.Exists(absoluteFilePath))
            {

                FileStream deserializationStream = null;
                try
                {
                    deserializationStream = new FileStream(absoluteFilePath, FileMode.Open, FileAccess.Read);
                    System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(T));
                    deserializedObject = (T)serializer.Deserialize(deserializationStream);
                    deserializationStream.Close();

                }
                catch (Exception p_exception)
                {
                    // XmlSerializer wraps parse failures in an InvalidOperationException, so the
                    // inner exception's more specific message is logged when there is one.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("XmlSerializationManager", "Deserialize", new object[] { absoluteFilePath, (p_exception.InnerException ?? p_exception).Message.ToString() });

                }
                finally
                {
                    if (deserializationStream != null)
                    {
                        deserializationStream.Dispose();
                        deserializationStream = null;
                    }
                }

            }

            return deserializedObject;
        }
        #endregion Methods : Public
    }
}
