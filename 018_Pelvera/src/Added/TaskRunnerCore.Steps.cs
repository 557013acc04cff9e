// Small steps and names of TaskRunnerCore that the main version's partial files call and that the first commit does not
// hold (missing from it): the object type the item import sets on a new item (.ListPermissionsCsom, .CreateNewItem, .UpdateItems), the creation and update of a
// role definition on the destination (.UserGroups, .ListPermissionsCsom), the library settings save
// under the name .PrepareExport/.RunTask call it by (TaskRunnerCore.LibrarySettingsAndLogs's SaveLibrarySettings), the constants .WriteFile, .SystemUserMapping and .ExportWeb read, the
// culture date parser .ColumnValues reads a default date with, the workflow restriction types .WorkflowDefinitions2013 sets, and
// the bulk columns and folder condition that .ActivityTracking and .IncrementalRules write to the activity log and the qualified query.
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        // The item field that tells a folder from a file or list item (the one 032's SPListItem reads it by).
        private const string FSObjTypeField = "FSObjType";

        /// <summary>Sets the file system object type of the item being created (an SPFileSystemObjectType, as a number),
        /// written with the item's other metadata (032's SPListItem.SetMetadataValue).</summary>
        private void SetFSObjType(SPListItem item, int objectType)
        {
            SetFSObjType(item, objectType.ToString(System.Globalization.CultureInfo.InvariantCulture));
        }

        /// <summary>The same with the type as the text .ListPermissionsCsom and .UpdateItems hand in.</summary>
        private void SetFSObjType(SPListItem item, string objectType)
        {
            if (item != null)
            {
                item.SetMetadataValue(FSObjTypeField, objectType);
            }
        }

        /// <summary>Creates the source role definition on the destination site (.UserGroups MigrateRole, .ListPermissionsCsom for a role a mapping
        /// needs): through SOAP before SharePoint 2010, through CSOM from 2010 on, as 032's own requests choose.</summary>
        private void CreateRole(SPRoleDefinition sourceRole)
        {
            string errorMessage = string.Empty;
            SPRoleDefinitionCollection roles = _destinationWeb.RoleDefinitions;
            if (_destinationWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010)
            {
                roles.Add(sourceRole, ref errorMessage);
            }
            else
            {
                roles.AddCSOM(sourceRole, ref errorMessage);
            }
            if (!string.IsNullOrEmpty(errorMessage))
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(TaskRunnerCore), nameof(CreateRole), sourceRole.Name, errorMessage);
            }
        }

        /// <summary>Gives the destination's role definition of the same name the source role's description and
        /// permissions (.UserGroups MigrateRole, unless existing roles are to be ignored).</summary>
        private void UpdateRole(SPRoleDefinition sourceRole, SPRoleDefinition destinationRole)
        {
            string errorMessage = string.Empty;
            SPRoleDefinitionCollection roles = _destinationWeb.RoleDefinitions;
            if (_destinationWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010)
            {
                roles.UpdateRole(destinationRole.Name, sourceRole.Description, sourceRole.BasePermissions, ref errorMessage);
            }
            else
            {
                roles.UpDateRoleCSOM(sourceRole, ref errorMessage);
            }
            if (!string.IsNullOrEmpty(errorMessage))
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(TaskRunnerCore), nameof(UpdateRole), destinationRole.Name, errorMessage);
            }
        }

        /// <summary>Writes the library settings (the list pairs and their columns) to the task's settings folder.</summary>
        private void SerializeLibrarySettings()
        {
            SaveLibrarySettings();
        }

        // The messages .WriteFile logs a file's export eligibility with (placeholders holding their own name, as in Constants.cs).
        private const string ExportFileMessage = nameof(ExportFileMessage);
        private const string ZeroKBExportMessage = nameof(ZeroKBExportMessage);

        // The system columns .SystemUserMapping looks the mapped created-by and modified-by columns up by in the list cache.
        private const string sActualCreatedBy = nameof(sActualCreatedBy);
        private const string sActualModifiedBy = nameof(sActualModifiedBy);

        /// <summary>The names .SystemUserMapping reports a system user it could not set under.</summary>
        internal static class CONSTSystemUserUpdateOptions
        {
            public const string CreatedByOption = nameof(CreatedByOption);
            public const string ModifiedByOption = nameof(ModifiedByOption);
        }

        /// <summary>Reads a date written in the given culture's format (.ColumnValues: a column's default date, in the list's locale).</summary>
        internal static class StringUtility
        {
            public static System.DateTime ParseDateUsingCulture(string value, System.Globalization.CultureInfo culture)
            {
                return System.DateTime.Parse(value, culture);
            }
        }

        /// <summary>The object types .WorkflowDefinitions2013 restricts a workflow definition to (CSOM's WorkflowDefinition.RestrictToType values).</summary>
        internal static class WorkflowRestrictTypes
        {
            public static string SiteType()
            {
                return "Site";
            }

            public static string ListType()
            {
                return "List";
            }
        }

        /// <summary>The file types .ExportWeb treats apart (the extension without its dot, as 032's SPFile.FileType holds it).</summary>
        internal static class SPFileExtensions
        {
            public const string Aspx = "aspx";
        }

        // The bulk migration columns of .ActivityTracking's activity log line; no file of the main version sets them, so they stay empty.
        private string _bulkSourcePort = string.Empty;
        private string _bulkDestinationPort = string.Empty;
        private string _bulkStoragePath = string.Empty;
        private string _bulkExportLog = string.Empty;
        private string _bulkImportLog = string.Empty;

        // The folder condition of the current query (.IncrementalRules keeps it as the last qualified folder query), as _itemConditionQuery
        // is the item one.
        private string _folderConditionQuery = string.Empty;
    }
}
