namespace Pelvera.Dockit.Importing.ProcessManagement
{
	public enum TaskLibraryActivityType
	{
		LibraryAccessbility,
		LibrarySettingsRead,
		LibraryColumnsRead,
		LibraryContentTypeRead,
		LibraryMetadataSystemDate,
		LibraryMetadataSystemUser,
		LibraryColumnUnMatch,
		LibraryColumnUnMatchStatus,
		LibraryFailedLocation,
		LibraryFailedLocationStatus
	}
}
