// Stand-in for the Windows shell's automation library (the Shell32 COM types): the members 010's FileHelper.GetShellProperties
// and 027's SelectItemsDialog (its desktop items) call, as declarations. Their implementation is the Windows shell, which is not rebuilt; FileHelper creates the shell
// object from its class id, which has no class here, and the shell object's calls fail, as on a machine without the shell.
using System.Collections;
using System.Runtime.InteropServices;

namespace Shell32
{
    /// <summary>The shell application object. Its work is the Windows shell, which is not here: every call fails as it
    /// does on a machine without the shell.</summary>
    public class Shell
    {
        /// <summary>The shell folder of a path.</summary>
        public virtual Folder NameSpace(object vDir)
        {
            throw new COMException("The Windows shell is not available.");
        }
    }

    /// <summary>A shell folder: its items and the detail columns the shell shows for them.</summary>
    public interface Folder
    {
        /// <summary>The text of a detail column of an item, or the column's name when vItem is null.</summary>
        string GetDetailsOf(object vItem, int iColumn);

        FolderItems Items();
    }

    /// <summary>The items of a shell folder.</summary>
    public interface FolderItems : IEnumerable
    {
    }

    /// <summary>An item of a shell folder.</summary>
    public interface FolderItem2
    {
        string Name { get; }
    }

    /// <summary>An item of a shell folder, as the desktop's items are enumerated.</summary>
    public interface FolderItem
    {
        string Name { get; }
        string Path { get; }
        bool IsFolder { get; }
        bool IsLink { get; }
        bool IsBrowsable { get; }
        bool IsFileSystem { get; }
    }

    /// <summary>The shell's special folders (the desktop is the root of its namespace).</summary>
    public enum ShellSpecialFolderConstants
    {
        ssfDESKTOP = 0
    }
}
