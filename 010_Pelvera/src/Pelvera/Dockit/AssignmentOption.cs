namespace Pelvera.Dockit
{
	public enum AssignmentOption
	{
		RespectiveLevels,
		Consolidate,
		// The names of 027's permission pages (Wizard/Pages/PermissionOptionsPage, MappingPage).
		AsSource = RespectiveLevels,
		DirectFromSource = RespectiveLevels,
		Consolidated = Consolidate
	}
}
