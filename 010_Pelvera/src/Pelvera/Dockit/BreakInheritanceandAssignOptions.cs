namespace Pelvera.Dockit
{
	public enum BreakInheritanceandAssignOptions
	{
		List,
		Folder
	}
}
