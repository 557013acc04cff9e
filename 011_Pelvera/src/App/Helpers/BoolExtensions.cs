/*
 * Maps a boolean to one of two resource strings, true to the first.
 */
namespace App.Helpers
{
	public static class BoolExtensions
	{
		public static string ToYesNo(this bool value)
		{
			return value ? ResourceStrings.esz() : ResourceStrings.esy();
		}
	}
}
