// Stand-in for the Windows shell's automation library (the Shell32 COM types): the members 010's FileHelper.GetShellProperties
// and 027's SelectItemsDialog (its desktop items) call, as declarations. Their implementation is the Windows shell, which is not rebuilt; FileHelper creates the shell
// object from its class id, which has no class here, so the call fails where it would on a machine without the shell.
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Shell32
{
    /// <summary>The shell application object (created through its coclass, ShellClass).</summary>
    [ComImport, Guid("D8F015C0-C278-11CE-A49E-444553540000"), CoClass(typeof(ShellClass))]
    public interface Shell
    {
        /// <summary>The shell folder of a path.</summary>
        Folder NameSpace(object vDir);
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

    /// <summary>The shell's class: a COM class of Windows, so creating it fails where the shell is not registered.</summary>
    [ComImport, Guid("13709620-C279-11CE-A49E-444553540000")]
    public class ShellClass : Shell
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern Folder NameSpace(object vDir);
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
