/*
 * Seven static string-to-integer dictionaries are shared program-wide; they have no initializers,
 * so each stays null until some code assigns it.
 */
using System.Collections.Generic;

internal class LookupTables
{
	internal static Dictionary<string, int> PrimaryIndexMap;
	internal static Dictionary<string, int> SecondaryIndexMap;
	internal static Dictionary<string, int> TertiaryIndexMap;
	internal static Dictionary<string, int> QuaternaryIndexMap;
	internal static Dictionary<string, int> QuinaryIndexMap;
	internal static Dictionary<string, int> SenaryIndexMap;
	internal static Dictionary<string, int> SeptenaryIndexMap;
}
