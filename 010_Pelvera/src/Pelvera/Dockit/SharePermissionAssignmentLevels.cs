namespace Pelvera.Dockit
{
	public enum SharePermissionAssignmentLevels
	{
		Folder,
		List
	}
}
