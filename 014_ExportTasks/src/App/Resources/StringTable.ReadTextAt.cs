/*
 * Decodes fixed byte ranges of the shared static array StringTable.Blob into strings through
 * StringTable.TextEncoding, with one parameterless static accessor per range. Each accessor
 * hard-codes its start offset and byte count, and its name repeats the same two numbers. The
 * accessors share only those two static members, so both must be set before any accessor is
 * called. None of them caches its result, so each call decodes the bytes again. Many ranges start
 * at the same offset as another, sit inside another, or end exactly where another begins, so one
 * stretch of Blob can feed several accessors.
 */
using System.Runtime.CompilerServices;
using System.Runtime.Versioning;
using System.Security.Cryptography;
using System.Text;

namespace App.Resources
{
	internal sealed partial class StringTable
	{
		/// <summary>
		/// Reads the bytes from 694 up to 702 (694 + 8, end exclusive). Like every accessor here,
		/// it succeeds only when the whole range lies inside Blob. The count is in encoded bytes,
		/// not characters, so the length of the returned string depends on how TextEncoding maps
		/// those bytes. Every offset and every count in this set is even, and a new accessor would
		/// follow that pattern.
		/// </summary>
		internal static string ReadTextAt694Length8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 694, 8);
		}

		/// <summary>
		/// Covers bytes 1174 up to 1202 (1174 + 28). None of the other accessors starts inside that
		/// range, so changing those bytes changes only this result.
		/// </summary>
		internal static string ReadTextAt1174Length28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 1174, 28);
		}

		/// <summary>
		/// Covers bytes 25736 up to 25748. That end is exactly where ReadTextAt25748Length22
		/// begins, so the two ranges touch without overlapping. Moving the boundary between them
		/// means changing both offsets together.
		/// </summary>
		internal static string ReadTextAt25736Length12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 25736, 12);
		}

		/// <summary>
		/// Covers bytes 5658 up to 5674 (5658 + 16). The method name must keep matching the
		/// literals in the call, because the name is the only place where the range can be seen.
		/// </summary>
		internal static string ReadTextAt5658Length16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 5658, 16);
		}

		/// <summary>
		/// Covers bytes 4806 up to 4824, which ends exactly where ReadTextAt4824Length54 starts.
		/// Together the two cover 4806 up to 4878 without a gap.
		/// </summary>
		internal static string ReadTextAt4806Length18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 4806, 18);
		}

		/// <summary>
		/// Covers bytes 4472 up to 4504. ReadTextAt4400Length32 ends at 4432, and
		/// ReadTextAt4432Length40 runs from 4432 to 4472. The three ranges therefore form one
		/// unbroken run from 4400 to 4504.
		/// </summary>
		internal static string ReadTextAt4472Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 4472, 32);
		}

		/// <summary>
		/// Covers bytes 10352 up to 10366. ReadTextAt10332Length34 also ends at 10366 (10332 + 34),
		/// so these 14 bytes are the last 14 of that longer range. Editing them changes both
		/// results.
		/// </summary>
		internal static string ReadTextAt10352Length14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 10352, 14);
		}

		/// <summary>
		/// Covers bytes 3742 up to 3786 (3742 + 44). The literals in the call decide the result;
		/// the name only repeats them.
		/// </summary>
		internal static string ReadTextAt3742Length44()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 3742, 44);
		}

		/// <summary>
		/// Covers bytes 24192 up to 24230 (24192 + 38).
		/// </summary>
		internal static string ReadTextAt24192Length38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 24192, 38);
		}

		internal static string ReadTextAt22922Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 22922, 36);
		}

		/// <summary>
		/// Covers bytes 29554 up to 29604. It has the same 50-byte count as
		/// ReadTextAt28390Length50, but the two ranges are far apart and share no bytes.
		/// </summary>
		internal static string ReadTextAt29554Length50()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 29554, 50);
		}

		internal static string ReadTextAt28390Length50()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 28390, 50);
		}

		/// <summary>
		/// Covers bytes 10788 up to 10818. ReadTextAt10788Length40 starts at the same offset and
		/// runs to 10828, so these 30 bytes are the first 30 of that range. At the byte level, this
		/// result's input is a prefix of that one's.
		/// </summary>
		internal static string ReadTextAt10788Length30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 10788, 30);
		}

		/// <summary>
		/// Covers bytes 9684 up to 9718. That range lies wholly inside ReadTextAt9674Length46,
		/// which spans 9674 to 9720, so both results depend on these bytes.
		/// </summary>
		internal static string ReadTextAt9684Length34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 9684, 34);
		}

		internal static string ReadTextAt28896Length38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 28896, 38);
		}

		internal static string ReadTextAt28146Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 28146, 36);
		}

		internal static string ReadTextAt16066Length40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 16066, 40);
		}

		internal static string ReadTextAt26768Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 26768, 24);
		}

		internal static string ReadTextAt20190Length26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 20190, 26);
		}

		/// <summary>
		/// Shares its start offset 10788 with ReadTextAt10788Length30 and reads 10 more bytes,
		/// ending at 10828.
		/// </summary>
		internal static string ReadTextAt10788Length40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 10788, 40);
		}

		internal static string ReadTextAt21362Length22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 21362, 22);
		}

		/// <summary>
		/// Starts at offset 20, the lowest start offset among these accessors, and covers bytes 20
		/// up to 32.
		/// </summary>
		internal static string ReadTextAt20Length12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 20, 12);
		}

		internal static string ReadTextAt20064Length22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 20064, 22);
		}

		internal static string ReadTextAt24660Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 24660, 36);
		}

		/// <summary>
		/// Covers bytes 208 up to 232. ReadTextAt224Length8 reads 224 to 232, which is exactly the
		/// last 8 bytes of this range.
		/// </summary>
		internal static string ReadTextAt208Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 208, 24);
		}

		internal static string ReadTextAt23042Length30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 23042, 30);
		}

		internal static string ReadTextAt17132Length18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 17132, 18);
		}

		internal static string ReadTextAt12572Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 12572, 24);
		}

		internal static string ReadTextAt4158Length20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 4158, 20);
		}

		internal static string ReadTextAt21118Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 21118, 36);
		}

		internal static string ReadTextAt20618Length26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 20618, 26);
		}

		internal static string ReadTextAt20288Length38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 20288, 38);
		}

		internal static string ReadTextAt19806Length34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 19806, 34);
		}

		internal static string ReadTextAt13032Length40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 13032, 40);
		}

		internal static string ReadTextAt18616Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 18616, 24);
		}

		internal static string ReadTextAt34794Length28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 34794, 28);
		}

		internal static string ReadTextAt5132Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 5132, 32);
		}

		internal static string ReadTextAt16926Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 16926, 24);
		}

		internal static string ReadTextAt16682Length22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 16682, 22);
		}

		internal static string ReadTextAt11200Length26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 11200, 26);
		}

		internal static string ReadTextAt9550Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 9550, 24);
		}

		internal static string ReadTextAt15832Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 15832, 32);
		}

		/// <summary>
		/// Covers bytes 14458 up to 14524 (14458 + 66). This is one of the longer ranges, so its
		/// result is built from 66 encoded bytes.
		/// </summary>
		internal static string ReadTextAt14458Length66()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 14458, 66);
		}

		internal static string ReadTextAt31824Length22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 31824, 22);
		}

		internal static string ReadTextAt12224Length28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 12224, 28);
		}

		internal static string ReadTextAt10436Length16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 10436, 16);
		}

		internal static string ReadTextAt6348Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 6348, 36);
		}

		/// <summary>
		/// Shares start offset 10436 with ReadTextAt10436Length16 and reads 12 more bytes, up to
		/// 10464. The first 16 bytes feed both accessors.
		/// </summary>
		internal static string ReadTextAt10436Length28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 10436, 28);
		}

		internal static string ReadTextAt20728Length12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 20728, 12);
		}

		internal static string ReadTextAt10016Length22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 10016, 22);
		}

		internal static string ReadTextAt25786Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 25786, 24);
		}

		internal static string ReadTextAt1440Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 1440, 24);
		}

		internal static string ReadTextAt13850Length6()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 13850, 6);
		}

		internal static string ReadTextAt10290Length20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 10290, 20);
		}

		/// <summary>
		/// Covers bytes 1042 up to 1108. ReadTextAt1042Length52 starts at the same offset and stops
		/// at 1094, so those 52 bytes are shared.
		/// </summary>
		internal static string ReadTextAt1042Length66()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 1042, 66);
		}

		internal static string ReadTextAt17956Length30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 17956, 30);
		}

		internal static string ReadTextAt7204Length20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 7204, 20);
		}

		internal static string ReadTextAt18640Length20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 18640, 20);
		}

		internal static string ReadTextAt33254Length64()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 33254, 64);
		}

		internal static string ReadTextAt4432Length40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 4432, 40);
		}

		internal static string ReadTextAt6746Length16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 6746, 16);
		}

		/// <summary>
		/// Covers bytes 6480 up to 6500. ReadTextAt6482Length16 reads 6482 to 6498, which starts 2
		/// bytes later and ends 2 bytes earlier, inside this range.
		/// </summary>
		internal static string ReadTextAt6480Length20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 6480, 20);
		}

		internal static string ReadTextAt16792Length20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 16792, 20);
		}

		internal static string ReadTextAt35610Length62()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 35610, 62);
		}

		internal static string ReadTextAt4400Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 4400, 32);
		}

		internal static string ReadTextAt33490Length46()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 33490, 46);
		}

		internal static string ReadTextAt2336Length18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 2336, 18);
		}

		internal static string ReadTextAt1986Length14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 1986, 14);
		}

		/// <summary>
		/// Reads the first 52 of the 66 bytes that ReadTextAt1042Length66 reads, so the two inputs
		/// agree up to byte 1094.
		/// </summary>
		internal static string ReadTextAt1042Length52()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 1042, 52);
		}

		internal static string ReadTextAt20414Length26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 20414, 26);
		}

		internal static string ReadTextAt20260Length28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 20260, 28);
		}

		internal static string ReadTextAt15174Length22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 15174, 22);
		}

		internal static string ReadTextAt19418Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 19418, 24);
		}

		internal static string ReadTextAt18992Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 18992, 24);
		}

		internal static string ReadTextAt18152Length14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 18152, 14);
		}

		internal static string ReadTextAt16276Length14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 16276, 14);
		}

		internal static string ReadTextAt13704Length60()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 13704, 60);
		}

		internal static string ReadTextAt9048Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 9048, 36);
		}

		internal static string ReadTextAt10836Length20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 10836, 20);
		}

		internal static string ReadTextAt23372Length18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 23372, 18);
		}

		internal static string ReadTextAt24792Length54()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 24792, 54);
		}

		internal static string ReadTextAt26650Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 26650, 36);
		}

		internal static string ReadTextAt28236Length42()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 28236, 42);
		}

		internal static string ReadTextAt28848Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 28848, 32);
		}

		/// <summary>
		/// Covers bytes 32220 up to 32320. This 100-byte count is one of the larger ones here.
		/// </summary>
		internal static string ReadTextAt32220Length100()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 32220, 100);
		}

		/// <summary>
		/// Covers bytes 18902 up to 18992. That end is the start of ReadTextAt18992Length24, so
		/// together they form a run up to 19016.
		/// </summary>
		internal static string ReadTextAt18902Length90()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 18902, 90);
		}

		internal static string ReadTextAt30110Length74()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 30110, 74);
		}

		internal static string ReadTextAt33792Length84()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 33792, 84);
		}

		internal static string ReadTextAt34188Length38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 34188, 38);
		}

		internal static string ReadTextAt574Length14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 574, 14);
		}

		internal static string ReadTextAt25420Length18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 25420, 18);
		}

		internal static string ReadTextAt5012Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 5012, 36);
		}

		/// <summary>
		/// Covers bytes 1314 up to 1348. ReadTextAt1324Length8 reads 1324 to 1332, which lies
		/// inside this range.
		/// </summary>
		internal static string ReadTextAt1314Length34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 1314, 34);
		}

		internal static string ReadTextAt3138Length46()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 3138, 46);
		}

		/// <summary>
		/// Covers bytes 1324 up to 1332, ten bytes into the range of ReadTextAt1314Length34.
		/// Changing these bytes changes both results.
		/// </summary>
		internal static string ReadTextAt1324Length8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 1324, 8);
		}

		internal static string ReadTextAt35400Length40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 35400, 40);
		}

		internal static string ReadTextAt13072Length58()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 13072, 58);
		}

		internal static string ReadTextAt9674Length46()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 9674, 46);
		}

		/// <summary>
		/// Covers bytes 12034 up to 12084. It is followed with no gap by ReadTextAt12084Length16
		/// (to 12100) and ReadTextAt12100Length10 (to 12110).
		/// </summary>
		internal static string ReadTextAt12034Length50()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 12034, 50);
		}

		internal static string ReadTextAt17488Length88()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 17488, 88);
		}

		/// <summary>
		/// Reads 2 bytes at 44 and 45, the smallest count in this set, tied with
		/// ReadTextAt392Length2 and ReadTextAt1462Length2.
		/// </summary>
		internal static string ReadTextAt44Length2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 44, 2);
		}

		internal static string ReadTextAt12438Length50()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 12438, 50);
		}

		internal static string ReadTextAt11270Length4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 11270, 4);
		}

		internal static string ReadTextAt11112Length88()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 11112, 88);
		}

		/// <summary>
		/// Covers bytes 9590 up to 9674. ReadTextAt9674Length46 continues to 9720, and
		/// ReadTextAt9720Length62 continues to 9782, giving one run from 9590 to 9782.
		/// </summary>
		internal static string ReadTextAt9590Length84()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 9590, 84);
		}

		internal static string ReadTextAt2788Length38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 2788, 38);
		}

		internal static string ReadTextAt6420Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 6420, 36);
		}

		internal static string ReadTextAt12656Length48()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 12656, 48);
		}

		/// <summary>
		/// Covers bytes 7778 up to 7890 (7778 + 112). ReadTextAt7754Length24 ends exactly at 7778,
		/// just before this range begins.
		/// </summary>
		internal static string ReadTextAt7778Length112()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 7778, 112);
		}

		/// <summary>
		/// Covers bytes 17774 up to 17932 (17774 + 158). ReadTextAt17932Length24 and
		/// ReadTextAt17956Length30 follow on directly, so the run ends at 17986.
		/// </summary>
		internal static string ReadTextAt17774Length158()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 17774, 158);
		}

		internal static string ReadTextAt36050Length44()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 36050, 44);
		}

		internal static string ReadTextAt17664Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 17664, 36);
		}

		internal static string ReadTextAt22534Length52()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 22534, 52);
		}

		internal static string ReadTextAt20014Length50()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 20014, 50);
		}

		internal static string ReadTextAt26106Length10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 26106, 10);
		}

		internal static string ReadTextAt25832Length8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 25832, 8);
		}

		internal static string ReadTextAt7040Length14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 7040, 14);
		}

		/// <summary>
		/// Covers bytes 21062 up to 21074. ReadTextAt21062Length8 stops 4 bytes earlier, at 21070,
		/// so the first 8 bytes are shared.
		/// </summary>
		internal static string ReadTextAt21062Length12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 21062, 12);
		}

		/// <summary>
		/// Reads the same start as ReadTextAt21062Length12 but only 8 bytes.
		/// </summary>
		internal static string ReadTextAt21062Length8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 21062, 8);
		}

		internal static string ReadTextAt20576Length10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 20576, 10);
		}

		internal static string ReadTextAt24518Length10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 24518, 10);
		}

		internal static string ReadTextAt24366Length22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 24366, 22);
		}

		internal static string ReadTextAt27678Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 27678, 32);
		}

		internal static string ReadTextAt22824Length50()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 22824, 50);
		}

		internal static string ReadTextAt2354Length52()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 2354, 52);
		}

		internal static string ReadTextAt25748Length22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 25748, 22);
		}

		internal static string ReadTextAt18038Length18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 18038, 18);
		}

		internal static string ReadTextAt9316Length40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 9316, 40);
		}

		internal static string ReadTextAt32624Length52()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 32624, 52);
		}

		internal static string ReadTextAt34988Length72()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 34988, 72);
		}

		internal static string ReadTextAt36026Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 36026, 24);
		}

		internal static string ReadTextAt32500Length40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 32500, 40);
		}

		internal static string ReadTextAt1216Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 1216, 36);
		}

		internal static string ReadTextAt2164Length58()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 2164, 58);
		}

		internal static string ReadTextAt2764Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 2764, 24);
		}

		/// <summary>
		/// Covers bytes 36192 up to 36224, the highest end offset of any accessor here. For every
		/// accessor to succeed, Blob must therefore hold at least 36224 bytes.
		/// </summary>
		internal static string ReadTextAt36192Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 36192, 32);
		}

		internal static string ReadTextAt4824Length54()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 4824, 54);
		}

		internal static string ReadTextAt33636Length16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 33636, 16);
		}

		internal static string ReadTextAt9316Length16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 9316, 16);
		}

		internal static string ReadTextAt8666Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 8666, 36);
		}

		internal static string ReadTextAt13802Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 13802, 32);
		}

		internal static string ReadTextAt20116Length38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 20116, 38);
		}

		internal static string ReadTextAt21682Length52()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 21682, 52);
		}

		internal static string ReadTextAt15320Length48()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 15320, 48);
		}

		internal static string ReadTextAt106Length10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 106, 10);
		}

		internal static string ReadTextAt22430Length10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 22430, 10);
		}

		internal static string ReadTextAt1382Length6()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 1382, 6);
		}

		internal static string ReadTextAt25122Length56()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 25122, 56);
		}

		internal static string ReadTextAt17890Length10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 17890, 10);
		}

		internal static string ReadTextAt392Length2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 392, 2);
		}

		/// <summary>
		/// Covers bytes 14044 up to 14216 (14044 + 172), the second-longest range in this set.
		/// </summary>
		internal static string ReadTextAt14044Length172()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 14044, 172);
		}

		internal static string ReadTextAt26606Length44()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 26606, 44);
		}

		internal static string ReadTextAt19308Length38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 19308, 38);
		}

		internal static string ReadTextAt20326Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 20326, 24);
		}

		internal static string ReadTextAt17098Length34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 17098, 34);
		}

		internal static string ReadTextAt19582Length26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 19582, 26);
		}

		/// <summary>
		/// Covers bytes 6482 up to 6498, nested inside the range of ReadTextAt6480Length20 (6480 to
		/// 6500).
		/// </summary>
		internal static string ReadTextAt6482Length16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 6482, 16);
		}

		internal static string ReadTextAt1800Length8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 1800, 8);
		}

		internal static string ReadTextAt17932Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 17932, 24);
		}

		internal static string ReadTextAt526Length12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 526, 12);
		}

		internal static string ReadTextAt26922Length74()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 26922, 74);
		}

		internal static string ReadTextAt28074Length40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 28074, 40);
		}

		internal static string ReadTextAt31680Length48()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 31680, 48);
		}

		internal static string ReadTextAt30064Length28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 30064, 28);
		}

		internal static string ReadTextAt34624Length64()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 34624, 64);
		}

		internal static string ReadTextAt31600Length64()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 31600, 64);
		}

		/// <summary>
		/// Covers bytes 35698 up to 36010 (35698 + 312), the longest range here. It stays clear of
		/// ReadTextAt35610Length62, which ends at 35672, and of ReadTextAt36026Length24.
		/// </summary>
		internal static string ReadTextAt35698Length312()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 35698, 312);
		}

		internal static string ReadTextAt9720Length62()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 9720, 62);
		}

		internal static string ReadTextAt13176Length54()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 13176, 54);
		}

		internal static string ReadTextAt36136Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 36136, 32);
		}

		internal static string ReadTextAt15368Length30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 15368, 30);
		}

		internal static string ReadTextAt14566Length28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 14566, 28);
		}

		internal static string ReadTextAt9100Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 9100, 36);
		}

		internal static string ReadTextAt12562Length34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 12562, 34);
		}

		internal static string ReadTextAt12084Length16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 12084, 16);
		}

		/// <summary>
		/// Covers bytes 9562 up to 9574. These are the last 12 bytes of ReadTextAt9550Length24,
		/// which also ends at 9574.
		/// </summary>
		internal static string ReadTextAt9562Length12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 9562, 12);
		}

		/// <summary>
		/// Shares offset 11200 with ReadTextAt11200Length26 and reads 2 more bytes, to 11228.
		/// ReadTextAt11112Length88 ends exactly at 11200.
		/// </summary>
		internal static string ReadTextAt11200Length28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 11200, 28);
		}

		internal static string ReadTextAt10578Length10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 10578, 10);
		}

		internal static string ReadTextAt4580Length12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 4580, 12);
		}

		/// <summary>
		/// Covers bytes 10332 up to 10366. ReadTextAt10366Length20 (to 10386) and
		/// ReadTextAt10386Length18 (to 10404) follow without a gap.
		/// </summary>
		internal static string ReadTextAt10332Length34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 10332, 34);
		}

		internal static string ReadTextAt5724Length4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 5724, 4);
		}

		internal static string ReadTextAt18374Length28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 18374, 28);
		}

		internal static string ReadTextAt8732Length66()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 8732, 66);
		}

		internal static string ReadTextAt19248Length60()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 19248, 60);
		}

		internal static string ReadTextAt18800Length60()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 18800, 60);
		}

		internal static string ReadTextAt10856Length60()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 10856, 60);
		}

		/// <summary>
		/// Covers bytes 12380 up to 12438, where ReadTextAt12438Length50 begins. The two together
		/// span 12380 to 12488.
		/// </summary>
		internal static string ReadTextAt12380Length58()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 12380, 58);
		}

		internal static string ReadTextAt23612Length30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 23612, 30);
		}

		internal static string ReadTextAt24528Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 24528, 32);
		}

		internal static string ReadTextAt25204Length8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 25204, 8);
		}

		internal static string ReadTextAt19926Length10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 19926, 10);
		}

		internal static string ReadTextAt726Length4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 726, 4);
		}

		/// <summary>
		/// Covers bytes 1462 and 1463, the last two bytes of ReadTextAt1440Length24, which ends at
		/// 1464.
		/// </summary>
		internal static string ReadTextAt1462Length2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 1462, 2);
		}

		internal static string ReadTextAt2026Length4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 2026, 4);
		}

		internal static string ReadTextAt2616Length8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 2616, 8);
		}

		internal static string ReadTextAt16344Length6()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 16344, 6);
		}

		/// <summary>
		/// Covers bytes 24330 up to 24366. It sits between ReadTextAt24304Length26 and
		/// ReadTextAt24366Length22, and the three form a run from 24304 to 24388.
		/// </summary>
		internal static string ReadTextAt24330Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 24330, 36);
		}

		internal static string ReadTextAt32936Length28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 32936, 28);
		}

		internal static string ReadTextAt29016Length54()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 29016, 54);
		}

		internal static string ReadTextAt28044Length30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 28044, 30);
		}

		internal static string ReadTextAt30436Length28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 30436, 28);
		}

		internal static string ReadTextAt29844Length30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 29844, 30);
		}

		internal static string ReadTextAt29156Length18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 29156, 18);
		}

		internal static string ReadTextAt24304Length26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 24304, 26);
		}

		internal static string ReadTextAt28324Length22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 28324, 22);
		}

		internal static string ReadTextAt24846Length22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 24846, 22);
		}

		internal static string ReadTextAt27578Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 27578, 32);
		}

		/// <summary>
		/// Covers bytes 34688 up to 34732, directly after ReadTextAt34624Length64, which ends at
		/// 34688.
		/// </summary>
		internal static string ReadTextAt34688Length44()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 34688, 44);
		}

		/// <summary>
		/// Covers bytes 33652 up to 33658, directly after ReadTextAt33636Length16, which ends at
		/// 33652.
		/// </summary>
		internal static string ReadTextAt33652Length6()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 33652, 6);
		}

		internal static string ReadTextAt34880Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 34880, 24);
		}

		internal static string ReadTextAt30920Length14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 30920, 14);
		}

		internal static string ReadTextAt28934Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 28934, 32);
		}

		internal static string ReadTextAt5380Length14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 5380, 14);
		}

		internal static string ReadTextAt10386Length18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 10386, 18);
		}

		internal static string ReadTextAt12100Length10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 12100, 10);
		}

		internal static string ReadTextAt10562Length14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 10562, 14);
		}

		/// <summary>
		/// Covers bytes 11274 up to 11286, directly after ReadTextAt11270Length4, which ends at
		/// 11274.
		/// </summary>
		internal static string ReadTextAt11274Length12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 11274, 12);
		}

		internal static string ReadTextAt5516Length20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 5516, 20);
		}

		internal static string ReadTextAt9866Length18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 9866, 18);
		}

		internal static string ReadTextAt10366Length20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 10366, 20);
		}

		internal static string ReadTextAt7242Length10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 7242, 10);
		}

		internal static string ReadTextAt9884Length8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 9884, 8);
		}

		internal static string ReadTextAt5846Length18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 5846, 18);
		}

		internal static string ReadTextAt7430Length22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 7430, 22);
		}

		/// <summary>
		/// Covers bytes 7754 up to 7778. The next byte, 7778, is where ReadTextAt7778Length112
		/// starts.
		/// </summary>
		internal static string ReadTextAt7754Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 7754, 24);
		}

		internal static string ReadTextAt5252Length48()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 5252, 48);
		}

		internal static string ReadTextAt6298Length44()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 6298, 44);
		}

		internal static string ReadTextAt14998Length44()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 14998, 44);
		}

		internal static string ReadTextAt22678Length38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 22678, 38);
		}

		internal static string ReadTextAt328Length28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 328, 28);
		}

		internal static string ReadTextAt29206Length34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 29206, 34);
		}

		internal static string ReadTextAt26996Length38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 26996, 38);
		}

		internal static string ReadTextAt28640Length36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 28640, 36);
		}

		internal static string ReadTextAt26350Length30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 26350, 30);
		}

		internal static string ReadTextAt29958Length16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 29958, 16);
		}

		internal static string ReadTextAt29620Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 29620, 24);
		}

		/// <summary>
		/// Covers bytes 29070 up to 29078. ReadTextAt29016Length54 ends exactly at 29070 (29016 +
		/// 54).
		/// </summary>
		internal static string ReadTextAt29070Length8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 29070, 8);
		}

		/// <summary>
		/// Covers bytes 32904 up to 32936. ReadTextAt32936Length28 follows on directly, to 32964.
		/// </summary>
		internal static string ReadTextAt32904Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 32904, 32);
		}

		internal static string ReadTextAt23454Length30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 23454, 30);
		}

		internal static string ReadTextAt24936Length30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 24936, 30);
		}

		/// <summary>
		/// Covers bytes 23484 up to 23516. ReadTextAt23454Length30 ends at 23484, so the two touch.
		/// </summary>
		internal static string ReadTextAt23484Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 23484, 32);
		}

		internal static string ReadTextAt25384Length22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 25384, 22);
		}

		internal static string ReadTextAt8880Length12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 8880, 12);
		}

		internal static string ReadTextAt26168Length16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 26168, 16);
		}

		internal static string ReadTextAt26686Length16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 26686, 16);
		}

		internal static string ReadTextAt29894Length32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 29894, 32);
		}

		internal static string ReadTextAt32582Length26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 32582, 26);
		}

		internal static string ReadTextAt31970Length38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 31970, 38);
		}

		internal static string ReadTextAt33770Length22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 33770, 22);
		}

		internal static string ReadTextAt33976Length20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 33976, 20);
		}

		internal static string ReadTextAt8810Length12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 8810, 12);
		}

		/// <summary>
		/// Covers bytes 224 up to 232, the tail of the range of ReadTextAt208Length24.
		/// </summary>
		internal static string ReadTextAt224Length8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 224, 8);
		}

		internal static string ReadTextAt432Length20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 432, 20);
		}

		/// <summary>
		/// Shares offset 8810 with ReadTextAt8810Length12 and reads twice as many bytes, to 8834.
		/// The first 12 bytes are common to both.
		/// </summary>
		internal static string ReadTextAt8810Length24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 8810, 24);
		}

		/// <summary>
		/// Covers bytes 1464 up to 1510. ReadTextAt1440Length24 ends at 1464 and
		/// ReadTextAt1510Length30 begins at 1510, so there are no gaps on either side.
		/// </summary>
		internal static string ReadTextAt1464Length46()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 1464, 46);
		}

		/// <summary>
		/// Covers bytes 452 up to 470. ReadTextAt432Length20 ends exactly at 452.
		/// </summary>
		internal static string ReadTextAt452Length18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 452, 18);
		}

		/// <summary>
		/// Covers bytes 2324 up to 2336. ReadTextAt2336Length18 (to 2354) and
		/// ReadTextAt2354Length52 (to 2406) follow without gaps.
		/// </summary>
		internal static string ReadTextAt2324Length12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 2324, 12);
		}

		/// <summary>
		/// Covers bytes 1510 up to 1540 and closes the unbroken run that starts at 1440 with
		/// ReadTextAt1440Length24.
		/// </summary>
		internal static string ReadTextAt1510Length30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Blob, 1510, 30);
		}
	}
}
