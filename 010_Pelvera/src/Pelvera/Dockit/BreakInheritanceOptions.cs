namespace Pelvera.Dockit
{
	public enum BreakInheritanceOptions
	{
		DonotBreak,
		Break
	}
}
