namespace Pelvera.Dockit
{
	public enum SharePermissionsOptions
	{
		AssignNTFS,
		AssignShare,
		// The names of 027's permission pages (Wizard/Pages/PermissionOptionsPage, MappingPage).
		Ntfs = AssignNTFS,
		FromSource = AssignNTFS,
		Share = AssignShare,
		// The names of 027's App/Credentials PermissionsPage (its twin is PermissionOptionsPage too).
		UseDefaultSharePermission = Ntfs,
		UseExistingSharePermission = Share
	}
}
