namespace Pelvera.Dockit
{
	public enum SharePermissionsOptions
	{
		AssignNTFS,
		AssignShare
	}
}
