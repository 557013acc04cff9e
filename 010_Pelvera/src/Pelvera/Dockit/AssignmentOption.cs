namespace Pelvera.Dockit
{
	public enum AssignmentOption
	{
		RespectiveLevels,
		Consolidate,
		// The names of 027's permission pages (Wizard/Pages/PermissionOptionsPage, MappingPage).
		AsSource = RespectiveLevels,
		DirectFromSource = RespectiveLevels,
		Consolidated = Consolidate,
		// The names of 027's App/Scheduling PermissionsPage (the other version's twin of PermissionOptionsPage).
		AsSource__sWith_sourcefolderstructureandpermissions = AsSource,
		Consolidate_FlattenDirectoriesandconsolidatealldocumentsintoonelargedirectory = Consolidated,
		// The names of 027's App/Credentials PermissionsPage (its twin is PermissionOptionsPage too).
		Assigne_PermissionType = AsSource,
		Assigne_Permission_Level = Consolidated,
		// The name of 027's App/Scheduling MappingWizardView (the default: the source's levels).
		Default = RespectiveLevels
	}
}
