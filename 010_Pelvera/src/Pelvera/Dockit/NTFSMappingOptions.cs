namespace Pelvera.Dockit
{
	public enum NTFSMappingOptions
	{
		DoNotAssignNTFSPermissions,
		AssignFromMetadataFile,
		AssignFromMapping
	}
}
