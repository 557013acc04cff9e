namespace Pelvera.Dockit.Importing.ProcessManagement
{
	public enum TaskActivityType
	{
		DoesMetadataFileExist,
		DoesBatchFileExist,
		PathFieldCheck,
		PathFieldValidate,
		DestinationPathFieldCheck,
		DestinationPathFieldValidate,
		ReadMetadataFields,
		IsNamingRulesAssociated
	}
}
