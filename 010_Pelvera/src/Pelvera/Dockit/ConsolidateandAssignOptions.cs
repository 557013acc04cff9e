namespace Pelvera.Dockit
{
	public enum ConsolidateandAssignOptions
	{
		List,
		Folder
	}
}
