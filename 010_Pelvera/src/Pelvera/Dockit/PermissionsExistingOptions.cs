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
		ReplaceExistingPermissionsWithSource = Replace
	}
}
