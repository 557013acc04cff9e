namespace Pelvera.Dockit
{
	public enum PermissionsExistingOptions
	{
		Skip,
		Merge,
		Replace
	}
}
