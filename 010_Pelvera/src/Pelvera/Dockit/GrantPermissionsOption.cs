namespace Pelvera.Dockit
{
	public enum GrantPermissionsOption
	{
		Always,
		OnlyIfavailable
	}
}
