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
		// The names of 027's App/Credentials PermissionsPage (its twin is PermissionOptionsPage too): its "No" radio stands
		// for Document_Folder_Level_Permission, "Yes" for Existing_Document_Lib_Permission (PermissionsPage.vb Update).
		Document_Folder_Level_Permission = DonotGrantPermissions,
		Existing_Document_Lib_Permission = GrantPermissionsToSourceUsers,
		// The names of 027's SharePointConnection PermissionsForm (the share-permission options of a task).
		AddPermissions = Always,
		DoNotAddPermissions = OnlyIfavailable
	}
}
