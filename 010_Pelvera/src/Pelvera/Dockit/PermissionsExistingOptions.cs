namespace Pelvera.Dockit
{
	public enum PermissionsExistingOptions
	{
		Skip,
		Merge,
		Replace,
		// The names of 027's permission pages (Wizard/Pages/PermissionOptionsPage, MappingPage).
		SkipExistingPermissions = Skip,
		MergeWithExistingPermissions = Merge,
		ReplaceExistingPermissionsWithSource = Replace,
		// The names of 027's App/Scheduling PermissionsPage (the other version's twin of PermissionOptionsPage).
		Skip_LeaveExistingPermissions = SkipExistingPermissions,
		Merge_MergeSourceAndDestinationPermissions = MergeWithExistingPermissions,
		Replace_ReplaceSourcePermissionsOnExistingDocuments = ReplaceExistingPermissionsWithSource,
		// The names of 027's App/Credentials PermissionsPage (its twin is PermissionOptionsPage too).
		Skip_existing_permssions = SkipExistingPermissions,
		Merge_only_extra_Permissions = MergeWithExistingPermissions
	}
}
