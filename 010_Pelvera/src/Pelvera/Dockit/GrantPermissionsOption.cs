namespace Pelvera.Dockit
{
	public enum GrantPermissionsOption
	{
		Always,
		OnlyIfavailable,
		// The names of 027's permission pages (Wizard/Pages/PermissionOptionsPage, MappingPage).
		GrantPermissionsToSourceUsers = Always,
		DonotGrantPermissions = OnlyIfavailable
	}
}
