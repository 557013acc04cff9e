namespace Pelvera.Dockit
{
	public enum GrantPermissionsOption
	{
		Always,
		OnlyIfavailable,
		// The names of 027's permission pages (Wizard/Pages/PermissionOptionsPage, MappingPage).
		GrantPermissionsToSourceUsers = Always,
		DonotGrantPermissions = OnlyIfavailable,
		// The names of 027's App/Scheduling PermissionsPage (the other version's twin of PermissionOptionsPage).
		Yes_GrantsDestinationuserloggedInivefullrightstotheDocumentLibrariesrootanditscontent = GrantPermissionsToSourceUsers,
		No_PermissionsToTheDocumentLibraryRoothasToBeGrantedOrTakenaway = DonotGrantPermissions,
		// The names of 027's App/Credentials PermissionsPage (its twin is PermissionOptionsPage too).
		Document_Folder_Level_Permission = GrantPermissionsToSourceUsers,
		Existing_Document_Lib_Permission = DonotGrantPermissions
	}
}
