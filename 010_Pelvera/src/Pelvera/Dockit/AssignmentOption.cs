namespace Pelvera.Dockit
{
	public enum AssignmentOption
	{
		RespectiveLevels,
		Consolidate
	}
}
