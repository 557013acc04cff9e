namespace Pelvera.Dockit.Importing.Model
{
	public enum FillInFieldAppendType
	{
		DoNotAddNewValues,
		AlwaysAddNewValues,
		UseSharePointDefault
	}
}
