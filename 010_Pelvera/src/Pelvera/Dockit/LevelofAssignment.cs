namespace Pelvera.Dockit
{
	public enum LevelofAssignment
	{
		None,
		SiteCollection,
		Site,
		List,
		Folder,
		Item
	}
}
