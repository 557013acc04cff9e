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
		MapByNameWithDestSharePermissions = AssignFromMapping
	}
}
