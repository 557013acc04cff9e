// Stand-in for the Windows shell's automation library (the Shell32 COM types): the members 010's FileHelper.GetShellProperties
// calls, as declarations. Their implementation is the Windows shell, which is not rebuilt; FileHelper creates the shell
// object from its class id, which has no class here, so the call fails where it would on a machine without the shell.
using System.Collections;

namespace Shell32
{
    /// <summary>The shell application object.</summary>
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
}
