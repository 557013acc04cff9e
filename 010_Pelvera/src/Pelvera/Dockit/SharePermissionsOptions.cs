namespace Pelvera.Dockit
{
	public enum SharePermissionsOptions
	{
		AssignNTFS,
		AssignShare,
		// The names of 027's permission pages (Wizard/Pages/PermissionOptionsPage, MappingPage).
		Ntfs = AssignNTFS,
		FromSource = AssignNTFS,
		Share = AssignShare
	}
}
