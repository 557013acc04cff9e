namespace Pelvera.Dockit.Importing.Model
{
	public enum OldFillInFieldAppendType
	{
		DoNotAddNewValues,
		AlwaysAddNewValues,
		UseSharePointDefault
	}
}
