namespace App.Resources;

internal sealed partial class StringTable
{
	/// <summary>
	/// Each method returns one fixed text from the shared table Blob. The method name repeats the
	/// byte offset and the byte length passed to GetString, so the name and the arguments must be
	/// changed together. Every offset and length in this class is even, so new entries should keep
	/// the same alignment as their neighbours. Each call decodes the bytes again, and nothing in
	/// this class caches the result. Offset plus length must stay inside Blob. For example, 132 + 4
	/// reads bytes 132 through 135.
	/// </summary>
	internal static string DecodeAt132Len4()
	{
		return TextEncoding.GetString(Blob, 132, 4);
	}
	internal static string DecodeAt20102Len6()
	{
		return TextEncoding.GetString(Blob, 20102, 6);
	}
	internal static string DecodeAt1734Len6()
	{
		return TextEncoding.GetString(Blob, 1734, 6);
	}
	internal static string DecodeAt6658Len8()
	{
		return TextEncoding.GetString(Blob, 6658, 8);
	}
	internal static string DecodeAt25212Len22()
	{
		return TextEncoding.GetString(Blob, 25212, 22);
	}
	internal static string DecodeAt4136Len22()
	{
		return TextEncoding.GetString(Blob, 4136, 22);
	}
	internal static string DecodeAt3074Len22()
	{
		return TextEncoding.GetString(Blob, 3074, 22);
	}
	internal static string DecodeAt2494Len10()
	{
		return TextEncoding.GetString(Blob, 2494, 10);
	}
	internal static string DecodeAt12962Len46()
	{
		return TextEncoding.GetString(Blob, 12962, 46);
	}
	/// <summary>
	/// This slice starts at the same offset as DecodeAt12962Len46 but reads 24 more bytes. The
	/// shorter text is therefore a prefix of this one, and changing bytes 12962 to 13007 changes
	/// both.
	/// </summary>
	internal static string DecodeAt12962Len70()
	{
		return TextEncoding.GetString(Blob, 12962, 70);
	}
	/// <summary>
	/// Bytes 11862 to 11903 end exactly where DecodeAt11904Len22 begins. Growing this slice would
	/// make it overlap that neighbour.
	/// </summary>
	internal static string DecodeAt11862Len42()
	{
		return TextEncoding.GetString(Blob, 11862, 42);
	}
	/// <summary>
	/// This slice shares its first 18 bytes with DecodeAt10708Len18. Editing bytes 10708 to 10725
	/// changes both texts.
	/// </summary>
	internal static string DecodeAt10708Len44()
	{
		return TextEncoding.GetString(Blob, 10708, 44);
	}
	internal static string DecodeAt2406Len16()
	{
		return TextEncoding.GetString(Blob, 2406, 16);
	}
	internal static string DecodeAt5230Len22()
	{
		return TextEncoding.GetString(Blob, 5230, 22);
	}
	internal static string DecodeAt34522Len14()
	{
		return TextEncoding.GetString(Blob, 34522, 14);
	}
	internal static string DecodeAt10052Len88()
	{
		return TextEncoding.GetString(Blob, 10052, 88);
	}
	internal static string DecodeAt5732Len24()
	{
		return TextEncoding.GetString(Blob, 5732, 24);
	}
	internal static string DecodeAt14252Len60()
	{
		return TextEncoding.GetString(Blob, 14252, 60);
	}
	internal static string DecodeAt35566Len44()
	{
		return TextEncoding.GetString(Blob, 35566, 44);
	}
	internal static string DecodeAt6578Len28()
	{
		return TextEncoding.GetString(Blob, 6578, 28);
	}
	internal static string DecodeAt8298Len10()
	{
		return TextEncoding.GetString(Blob, 8298, 10);
	}
	internal static string DecodeAt27610Len22()
	{
		return TextEncoding.GetString(Blob, 27610, 22);
	}
	internal static string DecodeAt27358Len38()
	{
		return TextEncoding.GetString(Blob, 27358, 38);
	}
	internal static string DecodeAt17742Len6()
	{
		return TextEncoding.GetString(Blob, 17742, 6);
	}
	/// <summary>
	/// At 254 bytes, this is the longest single slice in the class.
	/// </summary>
	internal static string DecodeAt14594Len254()
	{
		return TextEncoding.GetString(Blob, 14594, 254);
	}
	internal static string DecodeAt16540Len28()
	{
		return TextEncoding.GetString(Blob, 16540, 28);
	}
	internal static string DecodeAt16002Len64()
	{
		return TextEncoding.GetString(Blob, 16002, 64);
	}
	internal static string DecodeAt9992Len24()
	{
		return TextEncoding.GetString(Blob, 9992, 24);
	}
	internal static string DecodeAt8100Len24()
	{
		return TextEncoding.GetString(Blob, 8100, 24);
	}
	internal static string DecodeAt7644Len18()
	{
		return TextEncoding.GetString(Blob, 7644, 18);
	}
	internal static string DecodeAt31048Len128()
	{
		return TextEncoding.GetString(Blob, 31048, 128);
	}
	internal static string DecodeAt28770Len78()
	{
		return TextEncoding.GetString(Blob, 28770, 78);
	}
	internal static string DecodeAt27476Len44()
	{
		return TextEncoding.GetString(Blob, 27476, 44);
	}
	internal static string DecodeAt402Len50()
	{
		return TextEncoding.GetString(Blob, 402, 50);
	}
	internal static string DecodeAt988Len54()
	{
		return TextEncoding.GetString(Blob, 988, 54);
	}
	internal static string DecodeAt10148Len70()
	{
		return TextEncoding.GetString(Blob, 10148, 70);
	}
	internal static string DecodeAt8372Len42()
	{
		return TextEncoding.GetString(Blob, 8372, 42);
	}
	/// <summary>
	/// This slice covers bytes 7644 to 7663. It is two bytes longer than DecodeAt7644Len18, and it
	/// ends where DecodeAt7664Len40 starts.
	/// </summary>
	internal static string DecodeAt7644Len20()
	{
		return TextEncoding.GetString(Blob, 7644, 20);
	}
	internal static string DecodeAt774Len10()
	{
		return TextEncoding.GetString(Blob, 774, 10);
	}
	internal static string DecodeAt6414Len6()
	{
		return TextEncoding.GetString(Blob, 6414, 6);
	}
	internal static string DecodeAt6252Len46()
	{
		return TextEncoding.GetString(Blob, 6252, 46);
	}
	internal static string DecodeAt30846Len38()
	{
		return TextEncoding.GetString(Blob, 30846, 38);
	}
	internal static string DecodeAt30184Len78()
	{
		return TextEncoding.GetString(Blob, 30184, 78);
	}
	internal static string DecodeAt28552Len88()
	{
		return TextEncoding.GetString(Blob, 28552, 88);
	}
	internal static string DecodeAt33536Len100()
	{
		return TextEncoding.GetString(Blob, 33536, 100);
	}
	internal static string DecodeAt23516Len36()
	{
		return TextEncoding.GetString(Blob, 23516, 36);
	}
	internal static string DecodeAt27106Len60()
	{
		return TextEncoding.GetString(Blob, 27106, 60);
	}
	internal static string DecodeAt1896Len76()
	{
		return TextEncoding.GetString(Blob, 1896, 76);
	}
	internal static string DecodeAt31514Len60()
	{
		return TextEncoding.GetString(Blob, 31514, 60);
	}
	internal static string DecodeAt34344Len36()
	{
		return TextEncoding.GetString(Blob, 34344, 36);
	}
	internal static string DecodeAt20972Len12()
	{
		return TextEncoding.GetString(Blob, 20972, 12);
	}
	internal static string DecodeAt19894Len32()
	{
		return TextEncoding.GetString(Blob, 19894, 32);
	}
	internal static string DecodeAt18120Len32()
	{
		return TextEncoding.GetString(Blob, 18120, 32);
	}
	internal static string DecodeAt16644Len26()
	{
		return TextEncoding.GetString(Blob, 16644, 26);
	}
	internal static string DecodeAt1414Len26()
	{
		return TextEncoding.GetString(Blob, 1414, 26);
	}
	internal static string DecodeAt34838Len24()
	{
		return TextEncoding.GetString(Blob, 34838, 24);
	}
	internal static string DecodeAt6500Len64()
	{
		return TextEncoding.GetString(Blob, 6500, 64);
	}
	internal static string DecodeAt2422Len46()
	{
		return TextEncoding.GetString(Blob, 2422, 46);
	}
	internal static string DecodeAt8974Len74()
	{
		return TextEncoding.GetString(Blob, 8974, 74);
	}
	internal static string DecodeAt8308Len50()
	{
		return TextEncoding.GetString(Blob, 8308, 50);
	}
	internal static string DecodeAt30326Len20()
	{
		return TextEncoding.GetString(Blob, 30326, 20);
	}
	/// <summary>
	/// DecodeAt12160Len38 reads the first 38 of these 64 bytes. A change inside bytes 12160 to
	/// 12197 affects both texts.
	/// </summary>
	internal static string DecodeAt12160Len64()
	{
		return TextEncoding.GetString(Blob, 12160, 64);
	}
	internal static string DecodeAt12160Len38()
	{
		return TextEncoding.GetString(Blob, 12160, 38);
	}
	internal static string DecodeAt34244Len54()
	{
		return TextEncoding.GetString(Blob, 34244, 54);
	}
	internal static string DecodeAt18402Len48()
	{
		return TextEncoding.GetString(Blob, 18402, 48);
	}
	internal static string DecodeAt25438Len32()
	{
		return TextEncoding.GetString(Blob, 25438, 32);
	}
	internal static string DecodeAt15304Len16()
	{
		return TextEncoding.GetString(Blob, 15304, 16);
	}
	internal static string DecodeAt29280Len106()
	{
		return TextEncoding.GetString(Blob, 29280, 106);
	}
	internal static string DecodeAt27034Len72()
	{
		return TextEncoding.GetString(Blob, 27034, 72);
	}
	/// <summary>
	/// These two bytes, 1810 to 1811, lie inside the range of DecodeAt1808Len16 (bytes 1808 to
	/// 1823). That method returns them as part of a longer text.
	/// </summary>
	internal static string DecodeAt1810Len2()
	{
		return TextEncoding.GetString(Blob, 1810, 2);
	}
	/// <summary>
	/// Bytes 1822 to 1823 are the last two bytes of DecodeAt1808Len16 and sit just before
	/// DecodeAt1824Len32. Both neighbours read at least one of these bytes or start right after
	/// them.
	/// </summary>
	internal static string DecodeAt1822Len2()
	{
		return TextEncoding.GetString(Blob, 1822, 2);
	}
	/// <summary>
	/// This is the 18-byte prefix of DecodeAt10708Len44.
	/// </summary>
	internal static string DecodeAt10708Len18()
	{
		return TextEncoding.GetString(Blob, 10708, 18);
	}
	internal static string DecodeAt12118Len14()
	{
		return TextEncoding.GetString(Blob, 12118, 14);
	}
	internal static string DecodeAt11904Len22()
	{
		return TextEncoding.GetString(Blob, 11904, 22);
	}
	/// <summary>
	/// Bytes 1440 to 1441 begin where DecodeAt1414Len26 ends (1414 + 26 = 1440).
	/// </summary>
	internal static string DecodeAt1440Len2()
	{
		return TextEncoding.GetString(Blob, 1440, 2);
	}
	internal static string DecodeAt5376Len4()
	{
		return TextEncoding.GetString(Blob, 5376, 4);
	}
	internal static string DecodeAt11046Len22()
	{
		return TextEncoding.GetString(Blob, 11046, 22);
	}
	internal static string DecodeAt10548Len14()
	{
		return TextEncoding.GetString(Blob, 10548, 14);
	}
	internal static string DecodeAt10404Len18()
	{
		return TextEncoding.GetString(Blob, 10404, 18);
	}
	internal static string DecodeAt10140Len8()
	{
		return TextEncoding.GetString(Blob, 10140, 8);
	}
	internal static string DecodeAt9974Len18()
	{
		return TextEncoding.GetString(Blob, 9974, 18);
	}
	internal static string DecodeAt88Len18()
	{
		return TextEncoding.GetString(Blob, 88, 18);
	}
	internal static string DecodeAt3482Len8()
	{
		return TextEncoding.GetString(Blob, 3482, 8);
	}
	internal static string DecodeAt9230Len16()
	{
		return TextEncoding.GetString(Blob, 9230, 16);
	}
	internal static string DecodeAt8902Len4()
	{
		return TextEncoding.GetString(Blob, 8902, 4);
	}
	internal static string DecodeAt8858Len6()
	{
		return TextEncoding.GetString(Blob, 8858, 6);
	}
	internal static string DecodeAt8702Len6()
	{
		return TextEncoding.GetString(Blob, 8702, 6);
	}
	internal static string DecodeAt8368Len4()
	{
		return TextEncoding.GetString(Blob, 8368, 4);
	}
	internal static string DecodeAt8222Len2()
	{
		return TextEncoding.GetString(Blob, 8222, 2);
	}
	internal static string DecodeAt6920Len38()
	{
		return TextEncoding.GetString(Blob, 6920, 38);
	}
	/// <summary>
	/// DecodeAt574Len90 reads the first 90 of these 100 bytes, so both texts share bytes 574 to
	/// 663.
	/// </summary>
	internal static string DecodeAt574Len100()
	{
		return TextEncoding.GetString(Blob, 574, 100);
	}
	internal static string DecodeAt2452Len14()
	{
		return TextEncoding.GetString(Blob, 2452, 14);
	}
	internal static string DecodeAt1368Len8()
	{
		return TextEncoding.GetString(Blob, 1368, 8);
	}
	internal static string DecodeAt6248Len4()
	{
		return TextEncoding.GetString(Blob, 6248, 4);
	}
	internal static string DecodeAt5978Len90()
	{
		return TextEncoding.GetString(Blob, 5978, 90);
	}
	internal static string DecodeAt4306Len46()
	{
		return TextEncoding.GetString(Blob, 4306, 46);
	}
	internal static string DecodeAt21154Len24()
	{
		return TextEncoding.GetString(Blob, 21154, 24);
	}
	internal static string DecodeAt2222Len78()
	{
		return TextEncoding.GetString(Blob, 2222, 78);
	}
	internal static string DecodeAt788Len4()
	{
		return TextEncoding.GetString(Blob, 788, 4);
	}
	internal static string DecodeAt3044Len30()
	{
		return TextEncoding.GetString(Blob, 3044, 30);
	}
	internal static string DecodeAt34114Len74()
	{
		return TextEncoding.GetString(Blob, 34114, 74);
	}
	/// <summary>
	/// This is the 90-byte prefix of DecodeAt574Len100.
	/// </summary>
	internal static string DecodeAt574Len90()
	{
		return TextEncoding.GetString(Blob, 574, 90);
	}
	internal static string DecodeAt7606Len6()
	{
		return TextEncoding.GetString(Blob, 7606, 6);
	}
	internal static string DecodeAt8614Len8()
	{
		return TextEncoding.GetString(Blob, 8614, 8);
	}
	internal static string DecodeAt8538Len6()
	{
		return TextEncoding.GetString(Blob, 8538, 6);
	}
	internal static string DecodeAt7452Len20()
	{
		return TextEncoding.GetString(Blob, 7452, 20);
	}
	internal static string DecodeAt7890Len96()
	{
		return TextEncoding.GetString(Blob, 7890, 96);
	}
	internal static string DecodeAt15426Len74()
	{
		return TextEncoding.GetString(Blob, 15426, 74);
	}
	internal static string DecodeAt12Len8()
	{
		return TextEncoding.GetString(Blob, 12, 8);
	}
	internal static string DecodeAt27166Len32()
	{
		return TextEncoding.GetString(Blob, 27166, 32);
	}
	internal static string DecodeAt28278Len46()
	{
		return TextEncoding.GetString(Blob, 28278, 46);
	}
	internal static string DecodeAt566Len8()
	{
		return TextEncoding.GetString(Blob, 566, 8);
	}
	internal static string DecodeAt1296Len18()
	{
		return TextEncoding.GetString(Blob, 1296, 18);
	}
	internal static string DecodeAt18514Len10()
	{
		return TextEncoding.GetString(Blob, 18514, 10);
	}
	internal static string DecodeAt6724Len22()
	{
		return TextEncoding.GetString(Blob, 6724, 22);
	}
	internal static string DecodeAt17748Len26()
	{
		return TextEncoding.GetString(Blob, 17748, 26);
	}
	/// <summary>
	/// DecodeAt488Len16 reads the same start and 6 more bytes.
	/// </summary>
	internal static string DecodeAt488Len10()
	{
		return TextEncoding.GetString(Blob, 488, 10);
	}
	internal static string DecodeAt17150Len30()
	{
		return TextEncoding.GetString(Blob, 17150, 30);
	}
	internal static string DecodeAt27860Len40()
	{
		return TextEncoding.GetString(Blob, 27860, 40);
	}
	internal static string DecodeAt22120Len8()
	{
		return TextEncoding.GetString(Blob, 22120, 8);
	}
	internal static string DecodeAt21384Len16()
	{
		return TextEncoding.GetString(Blob, 21384, 16);
	}
	internal static string DecodeAt21074Len18()
	{
		return TextEncoding.GetString(Blob, 21074, 18);
	}
	internal static string DecodeAt20860Len66()
	{
		return TextEncoding.GetString(Blob, 20860, 66);
	}
	internal static string DecodeAt25406Len14()
	{
		return TextEncoding.GetString(Blob, 25406, 14);
	}
	internal static string DecodeAt25178Len26()
	{
		return TextEncoding.GetString(Blob, 25178, 26);
	}
	internal static string DecodeAt23262Len66()
	{
		return TextEncoding.GetString(Blob, 23262, 66);
	}
	internal static string DecodeAt20086Len16()
	{
		return TextEncoding.GetString(Blob, 20086, 16);
	}
	internal static string DecodeAt8250Len48()
	{
		return TextEncoding.GetString(Blob, 8250, 48);
	}
	internal static string DecodeAt10536Len12()
	{
		return TextEncoding.GetString(Blob, 10536, 12);
	}
	internal static string DecodeAt25770Len16()
	{
		return TextEncoding.GetString(Blob, 25770, 16);
	}
	/// <summary>
	/// This is the 10-byte prefix of DecodeAt10536Len12. That longer slice ends at byte 10547, just
	/// before DecodeAt10548Len14.
	/// </summary>
	internal static string DecodeAt10536Len10()
	{
		return TextEncoding.GetString(Blob, 10536, 10);
	}
	internal static string DecodeAt12318Len38()
	{
		return TextEncoding.GetString(Blob, 12318, 38);
	}
	internal static string DecodeAt15794Len38()
	{
		return TextEncoding.GetString(Blob, 15794, 38);
	}
	internal static string DecodeAt29926Len32()
	{
		return TextEncoding.GetString(Blob, 29926, 32);
	}
	internal static string DecodeAt29240Len40()
	{
		return TextEncoding.GetString(Blob, 29240, 40);
	}
	internal static string DecodeAt2916Len22()
	{
		return TextEncoding.GetString(Blob, 2916, 22);
	}
	internal static string DecodeAt30698Len22()
	{
		return TextEncoding.GetString(Blob, 30698, 22);
	}
	internal static string DecodeAt30312Len14()
	{
		return TextEncoding.GetString(Blob, 30312, 14);
	}
	/// <summary>
	/// DecodeAt208Len64 covers this range and more. DecodeAt232Len10 (bytes 232 to 241) also lies
	/// inside it, so one byte change here can alter three texts.
	/// </summary>
	internal static string DecodeAt208Len36()
	{
		return TextEncoding.GetString(Blob, 208, 36);
	}
	internal static string DecodeAt22302Len70()
	{
		return TextEncoding.GetString(Blob, 22302, 70);
	}
	internal static string DecodeAt33144Len44()
	{
		return TextEncoding.GetString(Blob, 33144, 44);
	}
	internal static string DecodeAt32150Len60()
	{
		return TextEncoding.GetString(Blob, 32150, 60);
	}
	internal static string DecodeAt24868Len14()
	{
		return TextEncoding.GetString(Blob, 24868, 14);
	}
	/// <summary>
	/// This slice shares its first 10 bytes with DecodeAt488Len10.
	/// </summary>
	internal static string DecodeAt488Len16()
	{
		return TextEncoding.GetString(Blob, 488, 16);
	}
	internal static string DecodeAt272Len6()
	{
		return TextEncoding.GetString(Blob, 272, 6);
	}
	internal static string DecodeAt1824Len32()
	{
		return TextEncoding.GetString(Blob, 1824, 32);
	}
	internal static string DecodeAt82Len34()
	{
		return TextEncoding.GetString(Blob, 82, 34);
	}
	internal static string DecodeAt356Len46()
	{
		return TextEncoding.GetString(Blob, 356, 46);
	}
	internal static string DecodeAt1042Len22()
	{
		return TextEncoding.GetString(Blob, 1042, 22);
	}
	internal static string DecodeAt5336Len22()
	{
		return TextEncoding.GetString(Blob, 5336, 22);
	}
	internal static string DecodeAt4256Len50()
	{
		return TextEncoding.GetString(Blob, 4256, 50);
	}
	internal static string DecodeAt2864Len52()
	{
		return TextEncoding.GetString(Blob, 2864, 52);
	}
	internal static string DecodeAt8610Len2()
	{
		return TextEncoding.GetString(Blob, 8610, 2);
	}
	internal static string DecodeAt6564Len14()
	{
		return TextEncoding.GetString(Blob, 6564, 14);
	}
	internal static string DecodeAt6384Len20()
	{
		return TextEncoding.GetString(Blob, 6384, 20);
	}
	internal static string DecodeAt5864Len36()
	{
		return TextEncoding.GetString(Blob, 5864, 36);
	}
	internal static string DecodeAt31880Len40()
	{
		return TextEncoding.GetString(Blob, 31880, 40);
	}
	/// <summary>
	/// DecodeAt5048Len32 reads the first 32 of these 44 bytes. This slice ends at 5091, just before
	/// DecodeAt5092Len24.
	/// </summary>
	internal static string DecodeAt5048Len44()
	{
		return TextEncoding.GetString(Blob, 5048, 44);
	}
	internal static string DecodeAt5048Len32()
	{
		return TextEncoding.GetString(Blob, 5048, 32);
	}
	internal static string DecodeAt9574Len16()
	{
		return TextEncoding.GetString(Blob, 9574, 16);
	}
	internal static string DecodeAt8864Len16()
	{
		return TextEncoding.GetString(Blob, 8864, 16);
	}
	internal static string DecodeAt2338Len14()
	{
		return TextEncoding.GetString(Blob, 2338, 14);
	}
	internal static string DecodeAt10916Len50()
	{
		return TextEncoding.GetString(Blob, 10916, 50);
	}
	internal static string DecodeAt10218Len28()
	{
		return TextEncoding.GetString(Blob, 10218, 28);
	}
	internal static string DecodeAt12110Len8()
	{
		return TextEncoding.GetString(Blob, 12110, 8);
	}
	/// <summary>
	/// This is the 2-byte prefix of DecodeAt132Len4.
	/// </summary>
	internal static string DecodeAt132Len2()
	{
		return TextEncoding.GetString(Blob, 132, 2);
	}
	internal static string DecodeAt11974Len36()
	{
		return TextEncoding.GetString(Blob, 11974, 36);
	}
	internal static string DecodeAt15704Len32()
	{
		return TextEncoding.GetString(Blob, 15704, 32);
	}
	internal static string DecodeAt1692Len36()
	{
		return TextEncoding.GetString(Blob, 1692, 36);
	}
	internal static string DecodeAt15092Len42()
	{
		return TextEncoding.GetString(Blob, 15092, 42);
	}
	internal static string DecodeAt13934Len48()
	{
		return TextEncoding.GetString(Blob, 13934, 48);
	}
	internal static string DecodeAt1972Len14()
	{
		return TextEncoding.GetString(Blob, 1972, 14);
	}
	internal static string DecodeAt16730Len42()
	{
		return TextEncoding.GetString(Blob, 16730, 42);
	}
	internal static string DecodeAt18166Len46()
	{
		return TextEncoding.GetString(Blob, 18166, 46);
	}
	internal static string DecodeAt17244Len36()
	{
		return TextEncoding.GetString(Blob, 17244, 36);
	}
	/// <summary>
	/// This is the 4-byte prefix of DecodeAt8702Len6.
	/// </summary>
	internal static string DecodeAt8702Len4()
	{
		return TextEncoding.GetString(Blob, 8702, 4);
	}
	internal static string DecodeAt19234Len8()
	{
		return TextEncoding.GetString(Blob, 19234, 8);
	}
	internal static string DecodeAt24388Len40()
	{
		return TextEncoding.GetString(Blob, 24388, 40);
	}
	internal static string DecodeAt19068Len50()
	{
		return TextEncoding.GetString(Blob, 19068, 50);
	}
	internal static string DecodeAt22670Len8()
	{
		return TextEncoding.GetString(Blob, 22670, 8);
	}
	internal static string DecodeAt10920Len26()
	{
		return TextEncoding.GetString(Blob, 10920, 26);
	}
	internal static string DecodeAt718Len34()
	{
		return TextEncoding.GetString(Blob, 718, 34);
	}
	internal static string DecodeAt25692Len44()
	{
		return TextEncoding.GetString(Blob, 25692, 44);
	}
	internal static string DecodeAt19694Len24()
	{
		return TextEncoding.GetString(Blob, 19694, 24);
	}
	internal static string DecodeAt19840Len30()
	{
		return TextEncoding.GetString(Blob, 19840, 30);
	}
	internal static string DecodeAt33358Len38()
	{
		return TextEncoding.GetString(Blob, 33358, 38);
	}
	internal static string DecodeAt32464Len36()
	{
		return TextEncoding.GetString(Blob, 32464, 36);
	}
	internal static string DecodeAt23328Len28()
	{
		return TextEncoding.GetString(Blob, 23328, 28);
	}
	internal static string DecodeAt27632Len46()
	{
		return TextEncoding.GetString(Blob, 27632, 46);
	}
	internal static string DecodeAt26808Len56()
	{
		return TextEncoding.GetString(Blob, 26808, 56);
	}
	internal static string DecodeAt29730Len36()
	{
		return TextEncoding.GetString(Blob, 29730, 36);
	}
	internal static string DecodeAt28346Len44()
	{
		return TextEncoding.GetString(Blob, 28346, 44);
	}
	internal static string DecodeAt28966Len28()
	{
		return TextEncoding.GetString(Blob, 28966, 28);
	}
	internal static string DecodeAt30648Len50()
	{
		return TextEncoding.GetString(Blob, 30648, 50);
	}
	internal static string DecodeAt32424Len40()
	{
		return TextEncoding.GetString(Blob, 32424, 40);
	}
	internal static string DecodeAt20586Len32()
	{
		return TextEncoding.GetString(Blob, 20586, 32);
	}
	internal static string DecodeAt33318Len40()
	{
		return TextEncoding.GetString(Blob, 33318, 40);
	}
	internal static string DecodeAt35440Len36()
	{
		return TextEncoding.GetString(Blob, 35440, 36);
	}
	internal static string DecodeAt33876Len28()
	{
		return TextEncoding.GetString(Blob, 33876, 28);
	}
	internal static string DecodeAt1252Len44()
	{
		return TextEncoding.GetString(Blob, 1252, 44);
	}
	internal static string DecodeAt5726Len6()
	{
		return TextEncoding.GetString(Blob, 5726, 6);
	}
	internal static string DecodeAt5092Len24()
	{
		return TextEncoding.GetString(Blob, 5092, 24);
	}
	internal static string DecodeAt4592Len40()
	{
		return TextEncoding.GetString(Blob, 4592, 40);
	}
	internal static string DecodeAt3786Len8()
	{
		return TextEncoding.GetString(Blob, 3786, 8);
	}
	internal static string DecodeAt3700Len10()
	{
		return TextEncoding.GetString(Blob, 3700, 10);
	}
	internal static string DecodeAt3122Len16()
	{
		return TextEncoding.GetString(Blob, 3122, 16);
	}
	internal static string DecodeAt2662Len14()
	{
		return TextEncoding.GetString(Blob, 2662, 14);
	}
	internal static string DecodeAt2300Len8()
	{
		return TextEncoding.GetString(Blob, 2300, 8);
	}
	internal static string DecodeAt2080Len20()
	{
		return TextEncoding.GetString(Blob, 2080, 20);
	}
	internal static string DecodeAt7054Len38()
	{
		return TextEncoding.GetString(Blob, 7054, 38);
	}
	internal static string DecodeAt1728Len30()
	{
		return TextEncoding.GetString(Blob, 1728, 30);
	}
	internal static string DecodeAt1790Len34()
	{
		return TextEncoding.GetString(Blob, 1790, 34);
	}
	internal static string DecodeAt22734Len64()
	{
		return TextEncoding.GetString(Blob, 22734, 64);
	}
	internal static string DecodeAt34748Len46()
	{
		return TextEncoding.GetString(Blob, 34748, 46);
	}
	internal static string DecodeAt30262Len34()
	{
		return TextEncoding.GetString(Blob, 30262, 34);
	}
	internal static string DecodeAt3860Len32()
	{
		return TextEncoding.GetString(Blob, 3860, 32);
	}
	internal static string DecodeAt13790Len12()
	{
		return TextEncoding.GetString(Blob, 13790, 12);
	}
	internal static string DecodeAt30602Len36()
	{
		return TextEncoding.GetString(Blob, 30602, 36);
	}
	internal static string DecodeAt9290Len26()
	{
		return TextEncoding.GetString(Blob, 9290, 26);
	}
	internal static string DecodeAt8798Len36()
	{
		return TextEncoding.GetString(Blob, 8798, 36);
	}
	internal static string DecodeAt4228Len28()
	{
		return TextEncoding.GetString(Blob, 4228, 28);
	}
	internal static string DecodeAt25584Len16()
	{
		return TextEncoding.GetString(Blob, 25584, 16);
	}
	/// <summary>
	/// Bytes 36168 to 36191 are the highest range read in this class. Blob must hold at least 36192
	/// bytes.
	/// </summary>
	internal static string DecodeAt36168Len24()
	{
		return TextEncoding.GetString(Blob, 36168, 24);
	}
	internal static string DecodeAt6404Len10()
	{
		return TextEncoding.GetString(Blob, 6404, 10);
	}
	internal static string DecodeAt21734Len4()
	{
		return TextEncoding.GetString(Blob, 21734, 4);
	}
	internal static string DecodeAt21412Len118()
	{
		return TextEncoding.GetString(Blob, 21412, 118);
	}
	internal static string DecodeAt11744Len118()
	{
		return TextEncoding.GetString(Blob, 11744, 118);
	}
	internal static string DecodeAt17986Len14()
	{
		return TextEncoding.GetString(Blob, 17986, 14);
	}
	internal static string DecodeAt17730Len12()
	{
		return TextEncoding.GetString(Blob, 17730, 12);
	}
	internal static string DecodeAt17576Len16()
	{
		return TextEncoding.GetString(Blob, 17576, 16);
	}
	internal static string DecodeAt17180Len12()
	{
		return TextEncoding.GetString(Blob, 17180, 12);
	}
	internal static string DecodeAt16828Len12()
	{
		return TextEncoding.GetString(Blob, 16828, 12);
	}
	internal static string DecodeAt16710Len20()
	{
		return TextEncoding.GetString(Blob, 16710, 20);
	}
	internal static string DecodeAt16470Len16()
	{
		return TextEncoding.GetString(Blob, 16470, 16);
	}
	internal static string DecodeAt16196Len8()
	{
		return TextEncoding.GetString(Blob, 16196, 8);
	}
	internal static string DecodeAt7320Len16()
	{
		return TextEncoding.GetString(Blob, 7320, 16);
	}
	internal static string DecodeAt15686Len18()
	{
		return TextEncoding.GetString(Blob, 15686, 18);
	}
	internal static string DecodeAt15288Len16()
	{
		return TextEncoding.GetString(Blob, 15288, 16);
	}
	internal static string DecodeAt14982Len16()
	{
		return TextEncoding.GetString(Blob, 14982, 16);
	}
	internal static string DecodeAt14442Len16()
	{
		return TextEncoding.GetString(Blob, 14442, 16);
	}
	internal static string DecodeAt32140Len10()
	{
		return TextEncoding.GetString(Blob, 32140, 10);
	}
	internal static string DecodeAt31808Len16()
	{
		return TextEncoding.GetString(Blob, 31808, 16);
	}
	internal static string DecodeAt13312Len24()
	{
		return TextEncoding.GetString(Blob, 13312, 24);
	}
	internal static string DecodeAt12842Len16()
	{
		return TextEncoding.GetString(Blob, 12842, 16);
	}
	internal static string DecodeAt12488Len28()
	{
		return TextEncoding.GetString(Blob, 12488, 28);
	}
	internal static string DecodeAt20644Len16()
	{
		return TextEncoding.GetString(Blob, 20644, 16);
	}
	internal static string DecodeAt2938Len20()
	{
		return TextEncoding.GetString(Blob, 2938, 20);
	}
	internal static string DecodeAt11096Len16()
	{
		return TextEncoding.GetString(Blob, 11096, 16);
	}
	internal static string DecodeAt10752Len14()
	{
		return TextEncoding.GetString(Blob, 10752, 14);
	}
	internal static string DecodeAt10490Len16()
	{
		return TextEncoding.GetString(Blob, 10490, 16);
	}
	internal static string DecodeAt10310Len22()
	{
		return TextEncoding.GetString(Blob, 10310, 22);
	}
	internal static string DecodeAt18886Len16()
	{
		return TextEncoding.GetString(Blob, 18886, 16);
	}
	internal static string DecodeAt9356Len16()
	{
		return TextEncoding.GetString(Blob, 9356, 16);
	}
	internal static string DecodeAt9084Len16()
	{
		return TextEncoding.GetString(Blob, 9084, 16);
	}
	internal static string DecodeAt8834Len24()
	{
		return TextEncoding.GetString(Blob, 8834, 24);
	}
	internal static string DecodeAt8522Len16()
	{
		return TextEncoding.GetString(Blob, 8522, 16);
	}
	internal static string DecodeAt8240Len10()
	{
		return TextEncoding.GetString(Blob, 8240, 10);
	}
	internal static string DecodeAt34732Len16()
	{
		return TextEncoding.GetString(Blob, 34732, 16);
	}
	internal static string DecodeAt7664Len40()
	{
		return TextEncoding.GetString(Blob, 7664, 40);
	}
	internal static string DecodeAt33452Len16()
	{
		return TextEncoding.GetString(Blob, 33452, 16);
	}
	internal static string DecodeAt6820Len22()
	{
		return TextEncoding.GetString(Blob, 6820, 22);
	}
	internal static string DecodeAt6464Len16()
	{
		return TextEncoding.GetString(Blob, 6464, 16);
	}
	internal static string DecodeAt32210Len10()
	{
		return TextEncoding.GetString(Blob, 32210, 10);
	}
	internal static string DecodeAt5900Len16()
	{
		return TextEncoding.GetString(Blob, 5900, 16);
	}
	internal static string DecodeAt5536Len18()
	{
		return TextEncoding.GetString(Blob, 5536, 18);
	}
	internal static string DecodeAt30950Len16()
	{
		return TextEncoding.GetString(Blob, 30950, 16);
	}
	internal static string DecodeAt30638Len10()
	{
		return TextEncoding.GetString(Blob, 30638, 10);
	}
	internal static string DecodeAt4564Len16()
	{
		return TextEncoding.GetString(Blob, 4564, 16);
	}
	internal static string DecodeAt30092Len18()
	{
		return TextEncoding.GetString(Blob, 30092, 18);
	}
	internal static string DecodeAt3794Len16()
	{
		return TextEncoding.GetString(Blob, 3794, 16);
	}
	internal static string DecodeAt3184Len18()
	{
		return TextEncoding.GetString(Blob, 3184, 18);
	}
	internal static string DecodeAt1376Len16()
	{
		return TextEncoding.GetString(Blob, 1376, 16);
	}
	internal static string DecodeAt2308Len16()
	{
		return TextEncoding.GetString(Blob, 2308, 16);
	}
	internal static string DecodeAt2000Len20()
	{
		return TextEncoding.GetString(Blob, 2000, 20);
	}
	internal static string DecodeAt27950Len16()
	{
		return TextEncoding.GetString(Blob, 27950, 16);
	}
	/// <summary>
	/// This is a 26-byte slice from the same start as DecodeAt1376Len16. The first 16 bytes are
	/// shared.
	/// </summary>
	internal static string DecodeAt1376Len26()
	{
		return TextEncoding.GetString(Blob, 1376, 26);
	}
	internal static string DecodeAt702Len16()
	{
		return TextEncoding.GetString(Blob, 702, 16);
	}
	internal static string DecodeAt470Len18()
	{
		return TextEncoding.GetString(Blob, 470, 18);
	}
	internal static string DecodeAt116Len16()
	{
		return TextEncoding.GetString(Blob, 116, 16);
	}
	internal static string DecodeAt36094Len18()
	{
		return TextEncoding.GetString(Blob, 36094, 18);
	}
	internal static string DecodeAt16812Len16()
	{
		return TextEncoding.GetString(Blob, 16812, 16);
	}
	internal static string DecodeAt34862Len18()
	{
		return TextEncoding.GetString(Blob, 34862, 18);
	}
	internal static string DecodeAt24882Len16()
	{
		return TextEncoding.GetString(Blob, 24882, 16);
	}
	internal static string DecodeAt24506Len12()
	{
		return TextEncoding.GetString(Blob, 24506, 12);
	}
	internal static string DecodeAt24260Len16()
	{
		return TextEncoding.GetString(Blob, 24260, 16);
	}
	internal static string DecodeAt33468Len22()
	{
		return TextEncoding.GetString(Blob, 33468, 22);
	}
	internal static string DecodeAt14956Len16()
	{
		return TextEncoding.GetString(Blob, 14956, 16);
	}
	internal static string DecodeAt32608Len16()
	{
		return TextEncoding.GetString(Blob, 32608, 16);
	}
	internal static string DecodeAt13834Len16()
	{
		return TextEncoding.GetString(Blob, 13834, 16);
	}
	internal static string DecodeAt31846Len10()
	{
		return TextEncoding.GetString(Blob, 31846, 10);
	}
	internal static string DecodeAt31664Len16()
	{
		return TextEncoding.GetString(Blob, 31664, 16);
	}
	internal static string DecodeAt14318Len8()
	{
		return TextEncoding.GetString(Blob, 14318, 8);
	}
	internal static string DecodeAt30934Len16()
	{
		return TextEncoding.GetString(Blob, 30934, 16);
	}
	internal static string DecodeAt20926Len18()
	{
		return TextEncoding.GetString(Blob, 20926, 18);
	}
	internal static string DecodeAt30296Len16()
	{
		return TextEncoding.GetString(Blob, 30296, 16);
	}
	internal static string DecodeAt20350Len12()
	{
		return TextEncoding.GetString(Blob, 20350, 12);
	}
	internal static string DecodeAt29604Len16()
	{
		return TextEncoding.GetString(Blob, 29604, 16);
	}
	internal static string DecodeAt10766Len20()
	{
		return TextEncoding.GetString(Blob, 10766, 20);
	}
	internal static string DecodeAt28880Len16()
	{
		return TextEncoding.GetString(Blob, 28880, 16);
	}
	internal static string DecodeAt26904Len18()
	{
		return TextEncoding.GetString(Blob, 26904, 18);
	}
	internal static string DecodeAt28182Len16()
	{
		return TextEncoding.GetString(Blob, 28182, 16);
	}
	internal static string DecodeAt18774Len20()
	{
		return TextEncoding.GetString(Blob, 18774, 20);
	}
	internal static string DecodeAt27562Len16()
	{
		return TextEncoding.GetString(Blob, 27562, 16);
	}
	internal static string DecodeAt18056Len20()
	{
		return TextEncoding.GetString(Blob, 18056, 20);
	}
	internal static string DecodeAt26792Len16()
	{
		return TextEncoding.GetString(Blob, 26792, 16);
	}
	internal static string DecodeAt26286Len18()
	{
		return TextEncoding.GetString(Blob, 26286, 18);
	}
	internal static string DecodeAt5756Len16()
	{
		return TextEncoding.GetString(Blob, 5756, 16);
	}
	internal static string DecodeAt16300Len14()
	{
		return TextEncoding.GetString(Blob, 16300, 14);
	}
	internal static string DecodeAt7226Len16()
	{
		return TextEncoding.GetString(Blob, 7226, 16);
	}
	/// <summary>
	/// This slice covers bytes 16290 to 16313. DecodeAt16300Len14 (bytes 16300 to 16313) lies
	/// wholly inside it, so both end on the same byte.
	/// </summary>
	internal static string DecodeAt16290Len24()
	{
		return TextEncoding.GetString(Blob, 16290, 24);
	}
	internal static string DecodeAt24560Len16()
	{
		return TextEncoding.GetString(Blob, 24560, 16);
	}
	internal static string DecodeAt24276Len28()
	{
		return TextEncoding.GetString(Blob, 24276, 28);
	}
	internal static string DecodeAt23356Len16()
	{
		return TextEncoding.GetString(Blob, 23356, 16);
	}
	/// <summary>
	/// This slice covers bytes 14312 to 14325. DecodeAt14318Len8 covers bytes 14318 to 14325, so
	/// the two share their last 8 bytes.
	/// </summary>
	internal static string DecodeAt14312Len14()
	{
		return TextEncoding.GetString(Blob, 14312, 14);
	}
	internal static string DecodeAt22654Len16()
	{
		return TextEncoding.GetString(Blob, 22654, 16);
	}
	internal static string DecodeAt13586Len18()
	{
		return TextEncoding.GetString(Blob, 13586, 18);
	}
	internal static string DecodeAt13160Len16()
	{
		return TextEncoding.GetString(Blob, 13160, 16);
	}
	internal static string DecodeAt21400Len12()
	{
		return TextEncoding.GetString(Blob, 21400, 12);
	}
	internal static string DecodeAt21244Len16()
	{
		return TextEncoding.GetString(Blob, 21244, 16);
	}
	internal static string DecodeAt20952Len20()
	{
		return TextEncoding.GetString(Blob, 20952, 20);
	}
	internal static string DecodeAt18660Len16()
	{
		return TextEncoding.GetString(Blob, 18660, 16);
	}
	internal static string DecodeAt20386Len28()
	{
		return TextEncoding.GetString(Blob, 20386, 28);
	}
	internal static string DecodeAt17714Len16()
	{
		return TextEncoding.GetString(Blob, 17714, 16);
	}
	internal static string DecodeAt19576Len6()
	{
		return TextEncoding.GetString(Blob, 19576, 6);
	}
	internal static string DecodeAt19790Len16()
	{
		return TextEncoding.GetString(Blob, 19790, 16);
	}
	internal static string DecodeAt19564Len18()
	{
		return TextEncoding.GetString(Blob, 19564, 18);
	}
	internal static string DecodeAt19198Len12()
	{
		return TextEncoding.GetString(Blob, 19198, 12);
	}
	internal static string DecodeAt36010Len16()
	{
		return TextEncoding.GetString(Blob, 36010, 16);
	}
	internal static string DecodeAt18738Len22()
	{
		return TextEncoding.GetString(Blob, 18738, 22);
	}
	internal static string DecodeAt18358Len16()
	{
		return TextEncoding.GetString(Blob, 18358, 16);
	}
	internal static string DecodeAt3194Len8()
	{
		return TextEncoding.GetString(Blob, 3194, 8);
	}
	internal static string DecodeAt8224Len16()
	{
		return TextEncoding.GetString(Blob, 8224, 16);
	}
	internal static string DecodeAt17592Len18()
	{
		return TextEncoding.GetString(Blob, 17592, 18);
	}
	internal static string DecodeAt7590Len16()
	{
		return TextEncoding.GetString(Blob, 7590, 16);
	}
	/// <summary>
	/// This slice covers bytes 7336 to 7361. DecodeAt7352Len10 (bytes 7352 to 7361) is its tail.
	/// </summary>
	internal static string DecodeAt7336Len26()
	{
		return TextEncoding.GetString(Blob, 7336, 26);
	}
	internal static string DecodeAt16524Len16()
	{
		return TextEncoding.GetString(Blob, 16524, 16);
	}
	internal static string DecodeAt16266Len10()
	{
		return TextEncoding.GetString(Blob, 16266, 10);
	}
	internal static string DecodeAt15986Len16()
	{
		return TextEncoding.GetString(Blob, 15986, 16);
	}
	internal static string DecodeAt7352Len10()
	{
		return TextEncoding.GetString(Blob, 7352, 10);
	}
	internal static string DecodeAt15500Len16()
	{
		return TextEncoding.GetString(Blob, 15500, 16);
	}
	internal static string DecodeAt15134Len10()
	{
		return TextEncoding.GetString(Blob, 15134, 10);
	}
	internal static string DecodeAt5116Len16()
	{
		return TextEncoding.GetString(Blob, 5116, 16);
	}
	internal static string DecodeAt4790Len16()
	{
		return TextEncoding.GetString(Blob, 4790, 16);
	}
	internal static string DecodeAt13882Len16()
	{
		return TextEncoding.GetString(Blob, 13882, 16);
	}
	internal static string DecodeAt13604Len16()
	{
		return TextEncoding.GetString(Blob, 13604, 16);
	}
	internal static string DecodeAt13254Len12()
	{
		return TextEncoding.GetString(Blob, 13254, 12);
	}
	/// <summary>
	/// This slice covers bytes 12928 to 12961 and ends just before the 12962 slices. Lengthening it
	/// would overlap DecodeAt12962Len46.
	/// </summary>
	internal static string DecodeAt12928Len34()
	{
		return TextEncoding.GetString(Blob, 12928, 34);
	}
	internal static string DecodeAt12252Len34()
	{
		return TextEncoding.GetString(Blob, 12252, 34);
	}
	internal static string DecodeAt11668Len76()
	{
		return TextEncoding.GetString(Blob, 11668, 76);
	}
	internal static string DecodeAt29526Len28()
	{
		return TextEncoding.GetString(Blob, 29526, 28);
	}
	internal static string DecodeAt22620Len34()
	{
		return TextEncoding.GetString(Blob, 22620, 34);
	}
	internal static string DecodeAt15864Len28()
	{
		return TextEncoding.GetString(Blob, 15864, 28);
	}
	internal static string DecodeAt28198Len38()
	{
		return TextEncoding.GetString(Blob, 28198, 38);
	}
	internal static string DecodeAt6740Len6()
	{
		return TextEncoding.GetString(Blob, 6740, 6);
	}
	internal static string DecodeAt19242Len6()
	{
		return TextEncoding.GetString(Blob, 19242, 6);
	}
	internal static string DecodeAt3570Len2()
	{
		return TextEncoding.GetString(Blob, 3570, 2);
	}
	internal static string DecodeAt27302Len10()
	{
		return TextEncoding.GetString(Blob, 27302, 10);
	}
	internal static string DecodeAt10464Len4()
	{
		return TextEncoding.GetString(Blob, 10464, 4);
	}
	internal static string DecodeAt10422Len14()
	{
		return TextEncoding.GetString(Blob, 10422, 14);
	}
	internal static string DecodeAt33188Len66()
	{
		return TextEncoding.GetString(Blob, 33188, 66);
	}
	internal static string DecodeAt24734Len58()
	{
		return TextEncoding.GetString(Blob, 24734, 58);
	}
	internal static string DecodeAt9218Len12()
	{
		return TextEncoding.GetString(Blob, 9218, 12);
	}
	internal static string DecodeAt538Len36()
	{
		return TextEncoding.GetString(Blob, 538, 36);
	}
	internal static string DecodeAt18524Len42()
	{
		return TextEncoding.GetString(Blob, 18524, 42);
	}
	internal static string DecodeAt12740Len38()
	{
		return TextEncoding.GetString(Blob, 12740, 38);
	}
	internal static string DecodeAt30884Len36()
	{
		return TextEncoding.GetString(Blob, 30884, 36);
	}
	/// <summary>
	/// This slice contains DecodeAt1810Len2 and DecodeAt1822Len2, and it ends where
	/// DecodeAt1824Len32 begins.
	/// </summary>
	internal static string DecodeAt1808Len16()
	{
		return TextEncoding.GetString(Blob, 1808, 16);
	}
	internal static string DecodeAt1164Len52()
	{
		return TextEncoding.GetString(Blob, 1164, 52);
	}
	internal static string DecodeAt5916Len10()
	{
		return TextEncoding.GetString(Blob, 5916, 10);
	}
	/// <summary>
	/// Bytes 208 to 271 end just before DecodeAt272Len6. This slice contains both DecodeAt208Len36
	/// and DecodeAt232Len10.
	/// </summary>
	internal static string DecodeAt208Len64()
	{
		return TextEncoding.GetString(Blob, 208, 64);
	}
	internal static string DecodeAt5452Len64()
	{
		return TextEncoding.GetString(Blob, 5452, 64);
	}
	internal static string DecodeAt5674Len8()
	{
		return TextEncoding.GetString(Blob, 5674, 8);
	}
	internal static string DecodeAt3320Len20()
	{
		return TextEncoding.GetString(Blob, 3320, 20);
	}
	internal static string DecodeAt3342Len14()
	{
		return TextEncoding.GetString(Blob, 3342, 14);
	}
	internal static string DecodeAt34226Len18()
	{
		return TextEncoding.GetString(Blob, 34226, 18);
	}
	internal static string DecodeAt18000Len38()
	{
		return TextEncoding.GetString(Blob, 18000, 38);
	}
	internal static string DecodeAt7472Len20()
	{
		return TextEncoding.GetString(Blob, 7472, 20);
	}
	internal static string DecodeAt3358Len18()
	{
		return TextEncoding.GetString(Blob, 3358, 18);
	}
	internal static string DecodeAt8062Len38()
	{
		return TextEncoding.GetString(Blob, 8062, 38);
	}
	internal static string DecodeAt8544Len32()
	{
		return TextEncoding.GetString(Blob, 8544, 32);
	}
	internal static string DecodeAt8880Len22()
	{
		return TextEncoding.GetString(Blob, 8880, 22);
	}
	internal static string DecodeAt9892Len10()
	{
		return TextEncoding.GetString(Blob, 9892, 10);
	}
	internal static string DecodeAt1758Len32()
	{
		return TextEncoding.GetString(Blob, 1758, 32);
	}
	internal static string DecodeAt12010Len24()
	{
		return TextEncoding.GetString(Blob, 12010, 24);
	}
	internal static string DecodeAt11228Len42()
	{
		return TextEncoding.GetString(Blob, 11228, 42);
	}
	internal static string DecodeAt30516Len36()
	{
		return TextEncoding.GetString(Blob, 30516, 36);
	}
	internal static string DecodeAt3474Len6()
	{
		return TextEncoding.GetString(Blob, 3474, 6);
	}
	internal static string DecodeAt12834Len8()
	{
		return TextEncoding.GetString(Blob, 12834, 8);
	}
	internal static string DecodeAt13286Len26()
	{
		return TextEncoding.GetString(Blob, 13286, 26);
	}
	internal static string DecodeAt6762Len58()
	{
		return TextEncoding.GetString(Blob, 6762, 58);
	}
	internal static string DecodeAt14972Len10()
	{
		return TextEncoding.GetString(Blob, 14972, 10);
	}
	internal static string DecodeAt14524Len18()
	{
		return TextEncoding.GetString(Blob, 14524, 18);
	}
	/// <summary>
	/// Bytes 2128 to 2163 are read only by this method in this class.
	/// </summary>
	internal static string DecodeAt2128Len36()
	{
		return TextEncoding.GetString(Blob, 2128, 36);
	}
	internal static string DecodeAt2634Len2()
	{
		return TextEncoding.GetString(Blob, 2634, 2);
	}
	internal static string DecodeAt15652Len34()
	{
		return TextEncoding.GetString(Blob, 15652, 34);
	}
	internal static string DecodeAt19016Len52()
	{
		return TextEncoding.GetString(Blob, 19016, 52);
	}
	internal static string DecodeAt18076Len44()
	{
		return TextEncoding.GetString(Blob, 18076, 44);
	}
	internal static string DecodeAt8622Len44()
	{
		return TextEncoding.GetString(Blob, 8622, 44);
	}
	internal static string DecodeAt12516Len46()
	{
		return TextEncoding.GetString(Blob, 12516, 46);
	}
	internal static string DecodeAt20440Len36()
	{
		return TextEncoding.GetString(Blob, 20440, 36);
	}
	internal static string DecodeAt8934Len28()
	{
		return TextEncoding.GetString(Blob, 8934, 28);
	}
	/// <summary>
	/// This slice lies inside DecodeAt208Len36 and DecodeAt208Len64, offset 24 bytes from their
	/// start.
	/// </summary>
	internal static string DecodeAt232Len10()
	{
		return TextEncoding.GetString(Blob, 232, 10);
	}
	internal static string DecodeAt10786Len50()
	{
		return TextEncoding.GetString(Blob, 10786, 50);
	}
	internal static string DecodeAt31920Len50()
	{
		return TextEncoding.GetString(Blob, 31920, 50);
	}
	internal static string DecodeAt32722Len36()
	{
		return TextEncoding.GetString(Blob, 32722, 36);
	}
	internal static string DecodeAt22874Len4()
	{
		return TextEncoding.GetString(Blob, 22874, 4);
	}
	internal static string DecodeAt23390Len54()
	{
		return TextEncoding.GetString(Blob, 23390, 54);
	}
	internal static string DecodeAt36112Len24()
	{
		return TextEncoding.GetString(Blob, 36112, 24);
	}
	/// <summary>
	/// This slice reads bytes 34904 to 34987.
	/// </summary>
	internal static string DecodeAt34904Len84()
	{
		return TextEncoding.GetString(Blob, 34904, 84);
	}
	internal static string DecodeAt33396Len24()
	{
		return TextEncoding.GetString(Blob, 33396, 24);
	}
	internal static string DecodeAt13130Len30()
	{
		return TextEncoding.GetString(Blob, 13130, 30);
	}
	internal static string DecodeAt12286Len32()
	{
		return TextEncoding.GetString(Blob, 12286, 32);
	}
	internal static string DecodeAt34298Len46()
	{
		return TextEncoding.GetString(Blob, 34298, 46);
	}
	internal static string DecodeAt26184Len32()
	{
		return TextEncoding.GetString(Blob, 26184, 32);
	}
	internal static string DecodeAt32540Len42()
	{
		return TextEncoding.GetString(Blob, 32540, 42);
	}
	internal static string DecodeAt9246Len44()
	{
		return TextEncoding.GetString(Blob, 9246, 44);
	}
	internal static string DecodeAt30464Len52()
	{
		return TextEncoding.GetString(Blob, 30464, 52);
	}
	internal static string DecodeAt686Len16()
	{
		return TextEncoding.GetString(Blob, 686, 16);
	}
	internal static string DecodeAt7544Len34()
	{
		return TextEncoding.GetString(Blob, 7544, 34);
	}
	internal static string DecodeAt7018Len22()
	{
		return TextEncoding.GetString(Blob, 7018, 22);
	}
	internal static string DecodeAt7206Len16()
	{
		return TextEncoding.GetString(Blob, 7206, 16);
	}
}
