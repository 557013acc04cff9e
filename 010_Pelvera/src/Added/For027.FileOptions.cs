namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// The file options under the names 027's other-version pages call them (App2.TaskSettings2.FileSettings):
    /// the same row, read and written through the properties above.
    /// </summary>
    public partial class FileOptions
    {
        /// <summary>Update the file without a new version (the version suppressed).</summary>
        public bool RetainVersion
        {
            get { return VersionSuppressRequired; }
        }

        public void SetRetainVersion(bool value)
        {
            VersionSuppressRequired = value;
        }

        public CheckedOutUserOptions CheckedOutUserOption
        {
            get { return UserCheckedOutAction; }
        }

        public void SetCheckedOutUserOption(CheckedOutUserOptions value)
        {
            UserCheckedOutAction = value;
        }

        public void SetExistingFileOption(ExistingFileSettingsOptions value)
        {
            Option = value;
        }

        public bool MigrateWithErrorsOrWarnings
        {
            get { return !DoNotImportWithErrors; }
        }
    }
}

namespace App2
{
    /// <summary>
    /// The other version's name of the file options' enums (App2.FileSettingsTypes.CheckedOutUserOptions, …):
    /// 010's FileOptions, whose nested enums it carries.
    /// </summary>
    public sealed class FileSettingsTypes : Pelvera.Dockit.Importing.Model.FileOptions
    {
        private FileSettingsTypes()
        {
        }
    }
}
