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

        // The names App/Scheduling/FileOptionsView calls (TaskSettings2.ExportSourceUserOptions()).
        public ExistingFileSettingsOptions GetExistingFileSettingsOptions()
        {
            return Option;
        }

        public void SetExistingFileSettingsOptions(ExistingFileSettingsOptions value)
        {
            Option = value;
        }

        public string GetExistingFilePrepand()
        {
            return PrependText;
        }

        public void SetExistingFilePrepand(string value)
        {
            PrependText = value;
        }

        public string GetExistingFileAppend()
        {
            return AppendText;
        }

        public void SetExistingFileAppend(string value)
        {
            AppendText = value;
        }

        public CheckedOutUserOptions GetCheckedOutOptions()
        {
            return UserCheckedOutAction;
        }

        public void SetCheckedOutOptions(CheckedOutUserOptions value)
        {
            UserCheckedOutAction = value;
        }

        public bool GetSupressVersionSettings()
        {
            return VersionSuppressRequired;
        }

        public void SetSupressVerionSettings(bool value)
        {
            VersionSuppressRequired = value;
        }

        /// <summary>
        /// Files with errors or warnings are not imported (DoNotImportWithErrors): the view's
        /// "migrate with errors or warnings" box is its inverse, as the twin FileOptionsPage's is.
        /// </summary>
        public bool MigrateDocuments()
        {
            return DoNotImportWithErrors;
        }

        public void SetMigrateDocuments(bool value)
        {
            DoNotImportWithErrors = value;
        }
    }
}

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// The other version's schedule options (TaskSettings2.GetScheduleOptions()): its "frequent
    /// update" is the incremental migration – where FileOptionsView locks the file options under
    /// PerformFrequentUpdate, its twin FileOptionsPage does so under PerformIncrementalMigration.
    /// </summary>
    public partial class IncrementalMigrationDetails
    {
        public bool PerformFrequentUpdate()
        {
            return PerformIncrementalMigration;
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
