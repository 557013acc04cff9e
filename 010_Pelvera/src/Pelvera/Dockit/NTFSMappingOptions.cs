namespace Pelvera.Dockit
{
	public enum NTFSMappingOptions
	{
		DoNotAssignNTFSPermissions,
		AssignFromMetadataFile,
		AssignFromMapping,
		// The names of 027's permission pages (Wizard/Pages/PermissionOptionsPage, MappingPage).
		DoNoMigrateNTFSPermission = DoNotAssignNTFSPermissions,
		MigrateNTFSPermissionFromSourceToDestinationRootFolder = AssignFromMapping,
		MapByNameWithDestSharePermissions = AssignFromMapping,
		// The names of 027's App/Scheduling PermissionsPage (the other version's twin of PermissionOptionsPage).
		DonotMigrateNTFSSettings = DoNoMigrateNTFSPermission,
		Migrate_MigrateNTFSPermissionsoftheusernames = MigrateNTFSPermissionFromSourceToDestinationRootFolder,
		// The names of 027's App/Credentials PermissionsPage (its twin is PermissionOptionsPage too).
		NO_PERMISSION = DoNoMigrateNTFSPermission,
		DEFAULT_PERMISSION = MigrateNTFSPermissionFromSourceToDestinationRootFolder,
		// The name of 027's App/Scheduling MappingWizardView (Yes to permission mapping: assign from the mapping template).
		MapPermissions = AssignFromMapping
	}
}
