// What 027's item-selection dialog (SelectItemsDialog) calls on the importer's model and no file holds: the task's
// favourite locations, the files of a folder with their size, the physical folder of a substituted (DOS) drive, and
// the user columns of a site's OneDrive users.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace Pelvera.Dockit.Importing.Model
{
    public partial class TaskSettings
    {
        private DockitFavorites m_DockitFavorites;

        /// <summary>The locations the user marked as favourites in the item selection.</summary>
        public DockitFavorites DockitFavorites
        {
            get { return m_DockitFavorites ?? (m_DockitFavorites = new DockitFavorites()); }
        }
    }

    public partial class OneDriveUsers
    {
        private readonly List<string> m_Columns = new List<string>();

        /// <summary>The user properties the destination tree shows as columns of the users.</summary>
        public List<string> Columns
        {
            get { return m_Columns; }
        }
    }
}

namespace Pelvera.Dockit.Importing.Model.IO
{
    public static partial class File
    {
        /// <summary>The files directly in a folder, with their total size in bytes.</summary>
        public static List<string> GetFiles(string path, out long contentSize)
        {
            return GetFiles(path, SearchOption.TopDirectoryOnly, out contentSize);
        }
    }

    public static partial class Directory
    {
        [DllImport("kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern uint QueryDosDevice(string lpDeviceName, StringBuilder lpTargetPath, int ucchMax);

        /// <summary>
        /// The physical folder of a path on a substituted drive (subst X: C:\folder); any other path as it is.
        /// </summary>
        public static string ConvertDosFolderToPhysicalFolder(string path)
        {
            if (string.IsNullOrEmpty(path) || path.Length < 2 || path[1] != ':')
                return path;
            try
            {
                var target = new StringBuilder(1024);
                if (QueryDosDevice(path.Substring(0, 2), target, target.Capacity) == 0)
                    return path;
                string device = target.ToString();
                // A substituted drive maps to "\??\<physical folder>"; a real drive to a device name.
                const string substPrefix = @"\??\";
                if (!device.StartsWith(substPrefix, StringComparison.Ordinal))
                    return path;
                return device.Substring(substPrefix.Length).TrimEnd('\\') + path.Substring(2);
            }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
            {
                // no Windows drive table here: the path is its own physical folder
                return path;
            }
        }
    }
}
