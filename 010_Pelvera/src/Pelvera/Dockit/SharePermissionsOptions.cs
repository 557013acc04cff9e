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
		UseExistingSharePermission = Share,
		// The names of 027's SharePointConnection PermissionsForm (the share-permission options of a task).
		AssignNTFSPermissions = AssignNTFS,
		AssignSharePermissions = AssignShare,
		// The name of 027's App/Scheduling MappingWizardView (the source's NTFS permissions remain).
		Remain = AssignNTFS
	}
}
