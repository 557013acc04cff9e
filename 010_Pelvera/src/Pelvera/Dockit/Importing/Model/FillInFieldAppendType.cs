namespace Pelvera.Dockit.Importing.Model
{
	public enum FillInFieldAppendType
	{
		DoNotAddNewValues,
		AlwaysAddNewValues,
		UseSharePointDefault,
		// 027's mapping-load page resets it to [Nothing], the enum's zero (Visual Basic's Nothing for an enum).
		Nothing = DoNotAddNewValues,
		// 027's task page (App/Credentials/FillInFieldPage) names its three append radios' values so, in their order
		// (039's and 022's lookup pages pair their "none" choice with Overwrite).
		Overwrite = DoNotAddNewValues,
		Append = AlwaysAddNewValues,
		Pivot = UseSharePointDefault,
		// 027's App/Scheduling MetadataFillInPage names the three choices so (its new-values-for-choice options).
		NotAddNewValues = DoNotAddNewValues,
		AddNewValuesRegardlessOfSomeSettings = AlwaysAddNewValues,
		AddNewValuesOnlyIfFillInChoiceEnabled = UseSharePointDefault
	}
}
