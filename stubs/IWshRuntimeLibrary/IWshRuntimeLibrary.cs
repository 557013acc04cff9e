// Stand-in for the Windows Script Host object model (the IWshRuntimeLibrary COM types): the members 027's
// SelectItemsDialog calls to read the target of a favourite's shortcut, as declarations. Their implementation is
// Windows Script Host, which is not rebuilt; the dialog creates the shell object from a class id, which has no class
// here, so the call fails where it would on a machine without Windows Script Host.
namespace IWshRuntimeLibrary
{
    /// <summary>The script host's shell object.</summary>
    public interface WshShell
    {
        /// <summary>Opens (or creates) the shortcut file at the given path.</summary>
        object CreateShortcut(string PathLink);
    }

    /// <summary>A shortcut (.lnk) file.</summary>
    public interface IWshShortcut
    {
        string TargetPath { get; set; }
    }
}
