/*
 * Maps a local folder path to a UNC path on this machine. It asks WMI which share is rooted at
 * that folder and climbs to parent folders until it finds one. ResolveSharePath throws when no
 * share is found, and GetSharePathOrError wraps it to return the exception message instead.
 */
using System;
using System.Linq;
using System.IO;
using System.Management;
using System.Net;
using CryptoHelpers;

namespace App.Serialization
{
    public class SharePathResolver
    {
        /// <summary>
        /// Both a UNC path and an error text come back in the same string, so callers must tell the
        /// two apart themselves.
        /// </summary>
        public static string GetSharePathOrError(string path)
        {
            try
            {
                string sharePath = ResolveSharePath(path);
                return sharePath;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        public static string ResolveSharePath(string path)
        {
            try
            {
                string sharePath = string.Empty;
                // WQL needs backslashes doubled inside string literals, so C:\Data becomes
                // C:\\Data before SqlLiteralHelper.ToLiteral forms the value compared with the
                // share path.
                string query = string.Format("SELECT Name FROM Win32_share WHERE path = {0}", SqlLiteralHelper.ToLiteral(path.Replace(@"\", @"\\")));
                ManagementObjectSearcher searcher = new ManagementObjectSearcher(query);
                ManagementObjectCollection collection = searcher.Get();
                if (collection.Count > 0)
                {
                    // Only the first matching share is used, and the result has the form \\host
                    // name\share name.
                    foreach (ManagementObject share in collection)
                    {
                        string shareName = share["Name"] as string;
                        sharePath = string.Concat(@"\\", Dns.GetHostName(), @"\", shareName);
                        return sharePath;
                    }
                }
                else
                {
                    // With no share here, the parent is resolved recursively and this folder's
                    // name is appended. For example, C:\Data\Reports with C:\Data shared as Data
                    // on host HOST gives \\HOST\Data\Reports.
                    DirectoryInfo folder = new DirectoryInfo(path);
                    if (folder.Parent != null)
                    {
                        string sharePathName = folder.Name;
                        DirectoryInfo parentFolder = folder.Parent;
                        return string.Format("{0}\\{1}", ResolveSharePath(parentFolder.FullName), sharePathName);
                    }
                }
            }
            catch (Exception)
            {
                throw;
            }
            // Reached when a root folder has no share; the exception passes up through every level
            // of the recursion.
            throw new ApplicationException("No share found");
        }
    }
}
