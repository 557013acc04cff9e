namespace Pelvera.Dockit
{
	public enum SharePermissionAssignmentLevels
	{
		Folder,
		List,
		// The names of 027's SharePointConnection PermissionsForm (the share-permission options of a task).
		LibraryFolderLevel = Folder,
		ListLevel = List
	}
}
