/*
 * Serializes a T to an XML file with XmlSerializer, opening the file through LongPathFile so long
 * paths use the native open with Create. SaveXmlAsync runs SaveXml on the thread pool. Errors are
 * logged and not rethrown, so the task still completes normally after a failure.
 */
using Pelvera.SPListX.Exporting;
using System;
using System.IO;
using System.Xml.Serialization;
using System.Threading.Tasks;
using App.Resources;
using FileSystem;

namespace PermissionExport
{       
    public class XmlFileStore<T>
    {
        public static Task SaveXmlAsync(T bootUp, string uri)
        {
            return Task.Run(() => SaveXml(bootUp, uri));
        }

        public static void SaveXml(T bootUp, string uri)
        {
            FileStream oStream = null;
            try
            {
                // A null stream from an invalid native handle makes serialization fail; that
                // failure is logged like any other.
                oStream = OpenForWrite(uri);
                XmlSerializer x = new XmlSerializer(typeof(T));
                x.Serialize(oStream, bootUp);
                oStream.Flush();
                oStream.Close();
            }
            catch (Exception ex)
            {
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.ReadTextAt1464Length46(), StringTable.ReadTextAt452Length18(), new string[] { ex.Message });
            }
            finally
            {
                // Runs after the explicit Close too; disposing an already closed FileStream has no
                // further effect.
                if (oStream != null)
                {
                    oStream.Dispose();
                    oStream = null;
                }
            }
        }

        /// <summary>
        /// Create overwrites an existing file, so each save replaces the whole previous content.
        /// </summary>
        public static FileStream OpenForWrite(string uri)
        {
            return LongPathFile.OpenFileStream(uri, FileMode.Create);
        }
    }
}
