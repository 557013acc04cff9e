using System;
using System.Runtime.Serialization.Formatters.Soap;
using System.Xml.Serialization;
using System.Web;
using System.IO;

namespace App.Serialization
{
    ///<summary>Class that is used to serialize objects to Xml files.</summary>
    public class XmlFile<T>
    {
        ///<summary>This method is used to serialize the object.</summary>
        ///<param name="FilePath">Xml file path where the serialized object should be saved.</param>
        ///<param name="Object">Object that is going to be serialized</param>
        public static void SaveXml(T Object, string FilePath)
        {
            FileStream fs = null;
            XmlSerializer s = null;
            try
            {
                // The document is written to a temporary file first and then swapped in, so a
                // failed save leaves the existing file intact.
                fs = new FileStream(FilePath + ".tmp", FileMode.Create);
                s = new XmlSerializer(typeof(T));
                s.Serialize(fs, Object);
                fs.Flush();
                fs.Close();
                if (File.Exists(FilePath))
                    File.Replace(FilePath + ".tmp", FilePath, null);
                else
                    File.Move(FilePath + ".tmp", FilePath);
            }
            catch (Exception ex)
            {
                // Failures are logged and rethrown, so callers learn that the file was
                // not written.
                LogManager.GetInstance().WriteToLog("XmlSerializationManager", "Serialize", FilePath, ex.Message);
                throw;
            }
            finally
            {
                // Runs on both success and failure, so the stream is released even when
                // serialization throws.
                if (fs != null)
                {
                    fs.Dispose();
                    fs = null;
                }
                s = null;
            }
        }

        ///<summary>This method is used to deserialize the object.</summary>
        ///<param name="FilePath">Xml file path where the serialized object is saved.</param>
        public static T Load(string FilePath)
        {
            // Stays default(T) when the file is missing or cannot be read, so callers must check
            // for null or default.
            T XPlicaBatch = default(T);
            FileStream fs = null;
            XmlSerializer s = null;
            if (File.Exists(FilePath))
            {
                try
                {
                    fs = new FileStream(FilePath, FileMode.Open, FileAccess.Read);
                    s = new XmlSerializer(typeof(T));
                    XPlicaBatch = (T)s.Deserialize(fs);
                    fs.Close();
                }
                catch (Exception ex)
                {
                    // The inner exception message is preferred because XmlSerializer wraps the
                    // real parse error.
                    LogManager.GetInstance().WriteToLog("XmlSerializationManager", "Deserialize", FilePath, (ex.InnerException ?? ex).Message.ToString());
                }
                finally
                {
                    if (fs != null)
                    {
                        fs.Dispose();
                        fs = null;
                    }
                    s = null;
                }
            }
            return XPlicaBatch;
        }
    }
}
