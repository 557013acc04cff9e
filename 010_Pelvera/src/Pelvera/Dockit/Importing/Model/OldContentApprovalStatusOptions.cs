namespace Pelvera.Dockit.Importing.Model
{
	public enum OldContentApprovalStatusOptions
	{
		Approved,
		Denied,
		Pending,
		Draft,
		Scheduled,
		None,
		MetadataFileColumn,
		FromCustomProperty
	}
}
