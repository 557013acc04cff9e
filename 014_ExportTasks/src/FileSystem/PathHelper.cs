/*
 * Finds a path's parent directory, by cutting at the last backslash for long paths and with
 * Path.GetDirectoryName otherwise.
 */
using System;

namespace FileSystem
{
    internal static class PathHelper
    {
        internal static string GetParentDirectory(string sPath)
        {
            if (sPath.Length > d.NativeFileMethods.SafeLengthForMaxFileNameLength)
            {
                sPath = sPath.Substring(0, sPath.LastIndexOf('\\'));
                return sPath;
            }

            return System.IO.Path.GetDirectoryName(sPath);
        }
    }
}
