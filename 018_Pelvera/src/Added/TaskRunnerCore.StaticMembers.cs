// Static members that the main version's TaskRunnerCore partial files read and that the first commit does not hold (they
// were missing from it): the constants of the file/folder metadata pass (.MetadataValues), the task type names that .FolderImport and .InventoryProcess compare
// the task's type with, and the log module and category codes of .BusinessDataValues. Texts are placeholders holding their own name, as in
// Constants.cs; only the members whose name states their value (EmptyString, ZeroString, ZeroVersion, ValueMinus800) carry it.
namespace Pelvera.XPlica.Exporting
{
    public static partial class Constants
    {
        // .MetadataValues UpdateMetadataValues: the version and size reported for a file whose values could not be set, the empty
        // remarks, and the action result of a failed metadata update.
        public const string EmptyString = "";
        public const string ZeroString = "0";
        public const string ZeroVersion = "0";
        public const int ValueMinus800 = -800;
        public const string MethodSetMetadataValues = nameof(MethodSetMetadataValues);
    }
}

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static partial class ConstantsApp
    {
        // .MetadataValues: the action status texts and the log lines of the metadata pass.
        public const string ActionStatusCompleted = nameof(ActionStatusCompleted);
        public const string ActionStatusError = nameof(ActionStatusError);
        public const string FILECHECKINFAILED = nameof(FILECHECKINFAILED);
        public const string FILECHECKOUTFAILED = nameof(FILECHECKOUTFAILED);
        public const string FILEUNDOCHECKOUTFAILED = nameof(FILEUNDOCHECKOUTFAILED);
        public const string LOGSETMETADATAVALUESINSIDEFORLOOPOFFILE = nameof(LOGSETMETADATAVALUESINSIDEFORLOOPOFFILE);
        public const string LOGSETMETADATAVALUESINSIDEFORLOOPOFFOLDER = nameof(LOGSETMETADATAVALUESINSIDEFORLOOPOFFOLDER);
        public const string LOGSETMETADATAVALUESOFFILE = nameof(LOGSETMETADATAVALUESOFFILE);
        public const string LOGSETMETADATAVALUESOFFOLDER = nameof(LOGSETMETADATAVALUESOFFOLDER);
        public const string LOGSETMETADATAVALUESOFSPOBJECT = nameof(LOGSETMETADATAVALUESOFSPOBJECT);
    }

    /// <summary>
    /// The task type names the runner compares the task's type (a string, TaskSettings.TaskType) with, whole (.FolderImport, .InventoryProcess) or
    /// as its prefix (.InventoryProcess: every list management task type starts with ListManagement). Within the runner's namespace this
    /// name stands before 035's TaskType enum of the export allowance, which no file of this namespace reads.
    /// </summary>
    internal static class TaskType
    {
        public const string Export = nameof(Export);
        public const string ExportUsers = nameof(ExportUsers);
        public const string ListManagement = nameof(ListManagement);
        public const string UserImport = nameof(UserImport);
        public const string XPlicaListManagement = nameof(XPlicaListManagement);
    }

    internal static partial class LogCategory
    {
        // .BusinessDataValues reads these categories by their code and takes the text with GetValue (below).
        public const Pelvera.Windows.Application.Logging.LogCategory C = Pelvera.Windows.Application.Logging.LogCategory.C;
        public const Pelvera.Windows.Application.Logging.LogCategory E = Pelvera.Windows.Application.Logging.LogCategory.E;
        public const Pelvera.Windows.Application.Logging.LogCategory F = Pelvera.Windows.Application.Logging.LogCategory.F;
        public const Pelvera.Windows.Application.Logging.LogCategory G = Pelvera.Windows.Application.Logging.LogCategory.G;
        public const Pelvera.Windows.Application.Logging.LogCategory X = Pelvera.Windows.Application.Logging.LogCategory.X;
        public const Pelvera.Windows.Application.Logging.LogCategory Y = Pelvera.Windows.Application.Logging.LogCategory.Y;
    }
}

namespace Pelvera.Windows.Application.Logging
{
    /// <summary>The log modules .BusinessDataValues writes its error log lines under (by code).</summary>
    internal enum LogModule { HU, MH, PR }

    /// <summary>The log categories .BusinessDataValues writes its error log lines under (by code).</summary>
    internal enum LogCategory { C, E, F, G, HC, X, Y }

    internal static class LogCodeValues
    {
        // The texts behind the codes are not in the first commit: each code gives its own name.
        public static string GetValue(this LogModule module) => module.ToString();

        public static string GetValue(this LogCategory category) => category.ToString();
    }
}

namespace Pelvera.XPlica.Exporting.XPlicaListManagement15
{
    /// <summary>
    /// The kind of a list's root folder, as .MetadataValues compares the destination list's RootFolderType with it: a plain list, a
    /// document library or a form library (XML forms).
    /// </summary>
    public enum FolderType
    {
        List,
        DocLib,
        XMLFormLibrary
    }
}
