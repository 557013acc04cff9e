/*
 * Decodes fixed slices of one shared byte array into strings. Each static reader passes its own
 * constant offset and byte count, with the shared encoding, to Encoding.GetString and returns a
 * new string. The two static readonly fields are the only state: they are set during type
 * initialization, and every reader needs both to be non-null and the array to be long enough for
 * its slice. Many slices sit back to back, and some overlap or share a start, so the array's
 * layout and the constants in these readers must change together. No reader takes arguments or
 * caches its result, so the order of calls does not matter.
 */
namespace ListExport
{
	internal sealed partial class StringTable
	{
		/// <summary>
		/// Shared backing store that every reader slices. Being static readonly fixes the reference
		/// once type initialization ends, but the elements stay writable, so changing one byte
		/// changes the result of every reader whose range covers it. The furthest byte any reader
		/// touches is 47105 (47082 plus 24, minus one), so the array needs at least 47106 bytes for
		/// all readers to succeed.
		/// </summary>
		internal static readonly byte[] Bytes;

		/// <summary>
		/// Turns each reader's byte slice into text. The counts passed to it are byte counts, not
		/// character counts, so the number of characters a reader returns depends on this encoding;
		/// a two-byte-per-character encoding turns 26 bytes into 13 characters. If this field were
		/// null, each reader would throw NullReferenceException when it dereferences it.
		/// </summary>
		internal static readonly System.Text.Encoding TextEncoding;

		/// <summary>
		/// Reads bytes 14428 through 14453. It starts where the 24-byte slice at 14404 ends (14404
		/// + 24 = 14428), and the 20-byte slice at 14454 begins right after it, so these three
		/// readers tile bytes 14404 to 14473 with no gap.
		/// </summary>
		internal static string ReadStringAt14428Len26()
		{
			// Encoding.GetString throws ArgumentOutOfRangeException when offset plus count runs
			// past the array's length. If Bytes held fewer than 14454 bytes, this call would throw
			// rather than return a shorter string, and the same check applies in every reader
			// below.
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 14428, 26);
		}

		internal static string ReadStringAt5704Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5704, 22);
		}

		/// <summary>
		/// Covers bytes 33664 to 33695; the count is a byte count, so the 32 bytes may decode to
		/// fewer than 32 characters.
		/// </summary>
		internal static string ReadStringAt33664Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 33664, 32);
		}

		internal static string ReadStringAt7474Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 7474, 24);
		}

		/// <summary>
		/// Covers bytes 36344 to 36373; the 32-byte reader at 36374 picks up at the very next byte.
		/// </summary>
		internal static string ReadStringAt36344Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 36344, 30);
		}

		/// <summary>
		/// Covers bytes 8998 to 9009. The readers at 8998 with lengths 4 and 6 decode the first 4
		/// and 6 of these same bytes, and the 12-byte reader at 9010 starts at the next byte, so
		/// moving data at 8998 affects four readers.
		/// </summary>
		internal static string ReadStringAt8998Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8998, 12);
		}

		/// <summary>
		/// Covers bytes 5944 to 5955. The 12-byte reader at 5960 starts four bytes later, so bytes
		/// 5956 to 5959 belong to neither of these two slices.
		/// </summary>
		internal static string ReadStringAt5944Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5944, 12);
		}

		internal static string ReadStringAt37310Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 37310, 26);
		}

		internal static string ReadStringAt5960Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5960, 12);
		}

		/// <summary>
		/// Covers bytes 43936 to 43943, eight bytes.
		/// </summary>
		internal static string ReadStringAt43936Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 43936, 8);
		}

		internal static string ReadStringAt33078Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 33078, 18);
		}

		internal static string ReadStringAt364Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 364, 8);
		}

		internal static string ReadStringAt1810Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 1810, 4);
		}

		/// <summary>
		/// Covers bytes 41332 to 41387. It is followed with no gap by the 28-byte slice at 41388,
		/// the 36-byte slice at 41416 and the 44-byte slice at 41452, so four readers tile bytes
		/// 41332 to 41495.
		/// </summary>
		internal static string ReadStringAt41332Len56()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 41332, 56);
		}

		/// <summary>
		/// Covers bytes 39892 to 39899 and begins just after the 18-byte slice at 39874
		/// (39874..39891), which itself follows the 20-byte slice at 39854.
		/// </summary>
		internal static string ReadStringAt39892Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 39892, 8);
		}

		internal static string ReadStringAt4558Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 4558, 22);
		}

		internal static string ReadStringAt35338Len6()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 35338, 6);
		}

		/// <summary>
		/// Covers bytes 2820 to 2827. The 8-byte reader at 2812 ends at 2819, just before it, so
		/// these two readers are adjacent.
		/// </summary>
		internal static string ReadStringAt2820Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2820, 8);
		}

		internal static string ReadStringAt2470Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2470, 8);
		}

		/// <summary>
		/// Covers bytes 758 to 765. The two readers starting at 768, with 8 and 6 bytes, begin two
		/// bytes after this slice ends.
		/// </summary>
		internal static string ReadStringAt758Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 758, 8);
		}

		/// <summary>
		/// Covers bytes 22176 to 22199. The 28-byte slice at 22148 ends at 22175 and the 18-byte
		/// slice at 22200 starts at the next byte, so three readers cover 22148 to 22217 in a row.
		/// </summary>
		internal static string ReadStringAt22176Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 22176, 24);
		}

		internal static string ReadStringAt42718Len36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 42718, 36);
		}

		/// <summary>
		/// Covers bytes 5228 to 5257. Two more readers start at 5228, with 28 and 38 bytes
		/// (5228..5255 and 5228..5265), so all three share their leading bytes.
		/// </summary>
		internal static string ReadStringAt5228Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5228, 30);
		}

		/// <summary>
		/// Covers bytes 114 and 115, immediately after the 26-byte slice at 88 (88..113) ends.
		/// </summary>
		internal static string ReadStringAt114Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 114, 2);
		}

		internal static string ReadStringAt33846Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 33846, 12);
		}

		/// <summary>
		/// Covers bytes 2160 and 2161, which are also the first two bytes of the 4-byte reader at
		/// the same offset.
		/// </summary>
		internal static string ReadStringAt2160Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2160, 2);
		}

		/// <summary>
		/// Covers bytes 12488 to 12513; the 20-byte slice at 12514 continues from the next byte.
		/// </summary>
		internal static string ReadStringAt12488Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 12488, 26);
		}

		internal static string ReadStringAt36666Len36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 36666, 36);
		}

		internal static string ReadStringAt32480Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 32480, 8);
		}

		internal static string ReadStringAt7270Len10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 7270, 10);
		}

		internal static string ReadStringAt35800Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 35800, 12);
		}

		/// <summary>
		/// Covers bytes 35546 to 35565; the 82-byte slice at 35566 starts at the next byte.
		/// </summary>
		internal static string ReadStringAt35546Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 35546, 20);
		}

		internal static string ReadStringAt45778Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 45778, 26);
		}

		internal static string ReadStringAt37442Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 37442, 26);
		}

		/// <summary>
		/// Covers bytes 39208 to 39229. The 24-byte reader at the same offset reads these bytes
		/// plus 39230 and 39231.
		/// </summary>
		internal static string ReadStringAt39208Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 39208, 22);
		}

		/// <summary>
		/// Covers bytes 36374 to 36405, directly after the 30-byte slice at 36344.
		/// </summary>
		internal static string ReadStringAt36374Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 36374, 32);
		}

		/// <summary>
		/// Covers bytes 37588 to 37619. It follows the 38-byte slice at 37540 (37540..37577) and
		/// the 10-byte slice at 37578 (37578..37587) with no gaps.
		/// </summary>
		internal static string ReadStringAt37588Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 37588, 32);
		}

		/// <summary>
		/// Covers bytes 4828 to 4853. It sits in a run: 20 bytes at 4808, these 26, 30 at 4854, 4
		/// at 4884 and 28 at 4888 together tile bytes 4808 to 4915.
		/// </summary>
		internal static string ReadStringAt4828Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 4828, 26);
		}

		/// <summary>
		/// Covers bytes 39508 to 39535, the end of a run that starts with 10 bytes at 39416, then
		/// 56 at 39426 and 26 at 39482.
		/// </summary>
		internal static string ReadStringAt39508Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 39508, 28);
		}

		/// <summary>
		/// Covers bytes 19844 to 19901.
		/// </summary>
		internal static string ReadStringAt19844Len58()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 19844, 58);
		}

		internal static string ReadStringAt40110Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 40110, 18);
		}

		/// <summary>
		/// Covers bytes 42580 to 42673, one of the longer slices at 94 bytes.
		/// </summary>
		internal static string ReadStringAt42580Len94()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 42580, 94);
		}

		/// <summary>
		/// Covers bytes 47082 to 47105, the furthest range any reader here touches, which is why
		/// Bytes must hold at least 47106 bytes.
		/// </summary>
		internal static string ReadStringAt47082Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 47082, 24);
		}

		/// <summary>
		/// Covers bytes 900 to 927; the 22-byte slice at 928 (928..949) starts at the next byte.
		/// </summary>
		internal static string ReadStringAt900Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 900, 28);
		}

		/// <summary>
		/// Covers bytes 2616 to 2651, directly after the 16-byte slice at 2600 (2600..2615).
		/// </summary>
		internal static string ReadStringAt2616Len36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2616, 36);
		}

		internal static string ReadStringAt14302Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 14302, 18);
		}

		internal static string ReadStringAt3570Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 3570, 28);
		}

		internal static string ReadStringAt43136Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 43136, 20);
		}

		/// <summary>
		/// Covers bytes 8486 to 8495, directly after the 28-byte slice at 8458 (8458..8485).
		/// </summary>
		internal static string ReadStringAt8486Len10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8486, 10);
		}

		/// <summary>
		/// Covers bytes 8326 to 8347. It starts a run that continues with 14 bytes at 8348, 12 at
		/// 8362 and 20 at 8374, tiling 8326 to 8393.
		/// </summary>
		internal static string ReadStringAt8326Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8326, 22);
		}

		/// <summary>
		/// Covers bytes 5454 to 5465. The 20-byte reader at 5454 reads these plus eight more, and
		/// the 18-byte reader at 5456 starts two bytes in. If the encoding uses more than two bytes
		/// for a character, that shifted start can fall inside a character.
		/// </summary>
		internal static string ReadStringAt5454Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5454, 12);
		}

		/// <summary>
		/// Covers bytes 7422 to 7425. It ends a run of 22 bytes at 7354, 16 at 7376 and 30 at 7392,
		/// so the four readers tile 7354 to 7425.
		/// </summary>
		internal static string ReadStringAt7422Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 7422, 4);
		}

		/// <summary>
		/// Covers bytes 7256 to 7283. The 10-byte reader at 7270 (7270..7279) reads a stretch from
		/// the middle of this range.
		/// </summary>
		internal static string ReadStringAt7256Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 7256, 28);
		}

		internal static string ReadStringAt6674Len6()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6674, 6);
		}

		/// <summary>
		/// Covers bytes 6456 to 6481, after the 18-byte slice at 6430 (6430..6447) and the 8-byte
		/// slice at 6448 (6448..6455).
		/// </summary>
		internal static string ReadStringAt6456Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6456, 26);
		}

		/// <summary>
		/// Covers bytes 5456 to 5473, which end at the same byte as the 20-byte reader at 5454, so
		/// this slice is that slice minus its first two bytes.
		/// </summary>
		internal static string ReadStringAt5456Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5456, 18);
		}

		internal static string ReadStringAt1654Len10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 1654, 10);
		}

		/// <summary>
		/// Covers bytes 4886 and 4887, the last two bytes of the 4-byte reader at 4884.
		/// </summary>
		internal static string ReadStringAt4886Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 4886, 2);
		}

		/// <summary>
		/// Covers bytes 5454 to 5473, which contain both the 12-byte slice at 5454 and the 18-byte
		/// slice at 5456.
		/// </summary>
		internal static string ReadStringAt5454Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5454, 20);
		}

		internal static string ReadStringAt4884Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 4884, 4);
		}

		/// <summary>
		/// Covers bytes 68 and 69, the last two bytes of the 4-byte slice at 66 (66..69).
		/// </summary>
		internal static string ReadStringAt68Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 68, 2);
		}

		internal static string ReadStringAt4738Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 4738, 28);
		}

		/// <summary>
		/// Covers bytes 3922 to 3945; the 22-byte reader at 3922 stops two bytes short, at 3943,
		/// and the 38-byte slice at 3946 follows this one directly.
		/// </summary>
		internal static string ReadStringAt3922Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 3922, 24);
		}

		internal static string ReadStringAt43824Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 43824, 26);
		}

		internal static string ReadStringAt9132Len10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 9132, 10);
		}

		internal static string ReadStringAt46038Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 46038, 22);
		}

		/// <summary>
		/// Covers bytes 6066 to 6079. It starts two bytes after the 82-byte slice at 5982 ends at
		/// 6063.
		/// </summary>
		internal static string ReadStringAt6066Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6066, 14);
		}

		internal static string ReadStringAt9598Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 9598, 8);
		}

		/// <summary>
		/// Covers bytes 44730 to 44773.
		/// </summary>
		internal static string ReadStringAt44730Len44()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 44730, 44);
		}

		internal static string ReadStringAt7556Len38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 7556, 38);
		}

		internal static string ReadStringAt46728Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 46728, 22);
		}

		internal static string ReadStringAt13948Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 13948, 28);
		}

		/// <summary>
		/// Covers bytes 6310 to 6343. It is one link in a run of 18 bytes at 6178, 68 at 6196, 12
		/// at 6264, 12 at 6276, 22 at 6288, these 34 and 10 at 6344, which tiles 6178 to 6353 with
		/// no gaps.
		/// </summary>
		internal static string ReadStringAt6310Len34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6310, 34);
		}

		/// <summary>
		/// Covers bytes 3946 to 3983, directly after the 24-byte slice at 3922.
		/// </summary>
		internal static string ReadStringAt3946Len38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 3946, 38);
		}

		internal static string ReadStringAt12690Len36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 12690, 36);
		}

		internal static string ReadStringAt4854Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 4854, 30);
		}

		internal static string ReadStringAt7376Len16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 7376, 16);
		}

		internal static string ReadStringAt14404Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 14404, 24);
		}

		internal static string ReadStringAt6448Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6448, 8);
		}

		internal static string ReadStringAt6264Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6264, 12);
		}

		/// <summary>
		/// Covers bytes 492 and 493, which lie inside both readers starting at 486 (14 bytes to
		/// 499, 22 bytes to 507).
		/// </summary>
		internal static string ReadStringAt492Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 492, 2);
		}

		internal static string ReadStringAt10678Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 10678, 32);
		}

		/// <summary>
		/// Covers bytes 6974 to 7003. The 12-byte reader at 6992 (6992..7003) ends on the same
		/// byte, so it returns the tail of this range.
		/// </summary>
		internal static string ReadStringAt6974Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6974, 30);
		}

		internal static string ReadStringAt1902Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 1902, 30);
		}

		internal static string ReadStringAt1042Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 1042, 32);
		}

		internal static string ReadStringAt2798Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2798, 22);
		}

		internal static string ReadStringAt6992Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6992, 12);
		}

		internal static string ReadStringAt8152Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8152, 32);
		}

		internal static string ReadStringAt9866Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 9866, 26);
		}

		/// <summary>
		/// Covers bytes 9094 to 9131; the 10-byte slice at 9132 and the 8-byte slice at 9142
		/// follow, so bytes 9094 to 9149 are read in a row.
		/// </summary>
		internal static string ReadStringAt9094Len38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 9094, 38);
		}

		internal static string ReadStringAt11278Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 11278, 22);
		}

		internal static string ReadStringAt12514Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 12514, 20);
		}

		/// <summary>
		/// Covers bytes 11848 to 11859, between the 14-byte slice at 11834 (11834..11847) and the
		/// 8-byte slice at 11860.
		/// </summary>
		internal static string ReadStringAt11848Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 11848, 12);
		}

		internal static string ReadStringAt13124Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 13124, 24);
		}

		internal static string ReadStringAt20270Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 20270, 26);
		}

		/// <summary>
		/// Covers bytes 14706 to 14745, directly after the 26-byte slice at 14680 (14680..14705).
		/// </summary>
		internal static string ReadStringAt14706Len40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 14706, 40);
		}

		internal static string ReadStringAt17232Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 17232, 8);
		}

		internal static string ReadStringAt28426Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 28426, 18);
		}

		/// <summary>
		/// Covers bytes 16938 to 17007, 70 bytes.
		/// </summary>
		internal static string ReadStringAt16938Len70()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 16938, 70);
		}

		internal static string ReadStringAt15220Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 15220, 12);
		}

		/// <summary>
		/// Covers bytes 3922 to 3943, two bytes fewer than the 24-byte reader at the same offset.
		/// </summary>
		internal static string ReadStringAt3922Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 3922, 22);
		}

		internal static string ReadStringAt17710Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 17710, 26);
		}

		internal static string ReadStringAt20606Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 20606, 22);
		}

		/// <summary>
		/// Covers bytes 19296 to 19367, directly after the 8-byte slice at 19288 (19288..19295).
		/// </summary>
		internal static string ReadStringAt19296Len72()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 19296, 72);
		}

		/// <summary>
		/// Covers bytes 2812 to 2819, the same last byte as the 22-byte slice at 2798 (2798..2819),
		/// so this returns that range's final eight bytes.
		/// </summary>
		internal static string ReadStringAt2812Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2812, 8);
		}

		internal static string ReadStringAt27754Len90()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 27754, 90);
		}

		internal static string ReadStringAt25234Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 25234, 32);
		}

		/// <summary>
		/// Covers bytes 25192 to 25305. The 32-byte reader at 25234 (25234..25265) lies inside it,
		/// and the 38-byte slice at 25306 begins at the next byte.
		/// </summary>
		internal static string ReadStringAt25192Len114()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 25192, 114);
		}

		internal static string ReadStringAt21654Len40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 21654, 40);
		}

		internal static string ReadStringAt6344Len10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6344, 10);
		}

		internal static string ReadStringAt7874Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 7874, 24);
		}

		internal static string ReadStringAt29484Len58()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 29484, 58);
		}

		internal static string ReadStringAt13686Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 13686, 26);
		}

		/// <summary>
		/// Covers bytes 4458 to 4465, the shortest of the three readers starting at 4458 (the
		/// others read 16 and 28 bytes).
		/// </summary>
		internal static string ReadStringAt4458Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 4458, 8);
		}

		/// <summary>
		/// Covers bytes 32584 to 32675, directly after the 40-byte slice at 32544 (32544..32583).
		/// </summary>
		internal static string ReadStringAt32584Len92()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 32584, 92);
		}

		internal static string ReadStringAt1168Len10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 1168, 10);
		}

		internal static string ReadStringAt16890Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 16890, 32);
		}

		internal static string ReadStringAt23392Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 23392, 18);
		}

		/// <summary>
		/// Covers bytes 34348 to 34393; the 46-byte slice at 34404 starts ten bytes after this one
		/// ends.
		/// </summary>
		internal static string ReadStringAt34348Len46()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 34348, 46);
		}

		internal static string ReadStringAt16358Len6()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 16358, 6);
		}

		internal static string ReadStringAt11860Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 11860, 8);
		}

		internal static string ReadStringAt262Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 262, 12);
		}

		internal static string ReadStringAt35474Len50()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 35474, 50);
		}

		/// <summary>
		/// Covers bytes 5982 to 6013, the first 32 of the 82 bytes read by the other reader at
		/// 5982.
		/// </summary>
		internal static string ReadStringAt5982Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5982, 32);
		}

		internal static string ReadStringAt9350Len82()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 9350, 82);
		}

		internal static string ReadStringAt46308Len92()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 46308, 92);
		}

		internal static string ReadStringAt4808Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 4808, 20);
		}

		/// <summary>
		/// Covers bytes 43964 to 44057, 94 bytes.
		/// </summary>
		internal static string ReadStringAt43964Len94()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 43964, 94);
		}

		/// <summary>
		/// Covers bytes 500 and 501, inside the 22-byte slice at 486 (486..507) but past the end of
		/// the 14-byte slice there (486..499).
		/// </summary>
		internal static string ReadStringAt500Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 500, 2);
		}

		internal static string ReadStringAt5900Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5900, 2);
		}

		/// <summary>
		/// Covers bytes 2160 to 2163 and includes the two bytes that the 2-byte reader at 2160
		/// returns.
		/// </summary>
		internal static string ReadStringAt2160Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2160, 4);
		}

		internal static string ReadStringAt41596Len54()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 41596, 54);
		}

		/// <summary>
		/// Covers bytes 1312 to 1383.
		/// </summary>
		internal static string ReadStringAt1312Len72()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 1312, 72);
		}

		/// <summary>
		/// Covers bytes 38380 to 38501, 122 bytes.
		/// </summary>
		internal static string ReadStringAt38380Len122()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 38380, 122);
		}

		/// <summary>
		/// Covers bytes 5982 to 6063 and contains the 32-byte slice at the same start.
		/// </summary>
		internal static string ReadStringAt5982Len82()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5982, 82);
		}

		internal static string ReadStringAt12340Len102()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 12340, 102);
		}

		internal static string ReadStringAt8348Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8348, 14);
		}

		internal static string ReadStringAt8016Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8016, 28);
		}

		internal static string ReadStringAt16404Len40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 16404, 40);
		}

		/// <summary>
		/// Covers bytes 25776 to 25785, inside the 34-byte slice at 25762 (25762..25795).
		/// </summary>
		internal static string ReadStringAt25776Len10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 25776, 10);
		}

		internal static string ReadStringAt28304Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 28304, 26);
		}

		internal static string ReadStringAt27110Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 27110, 14);
		}

		internal static string ReadStringAt26802Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 26802, 22);
		}

		/// <summary>
		/// Covers bytes 278 to 283, inside both the 14-byte slice at 274 (274..287) and the 10-byte
		/// slice at 278 (278..287).
		/// </summary>
		internal static string ReadStringAt278Len6()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 278, 6);
		}

		internal static string ReadStringAt768Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 768, 8);
		}

		internal static string ReadStringAt4334Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 4334, 4);
		}

		internal static string ReadStringAt3854Len6()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 3854, 6);
		}

		/// <summary>
		/// Covers bytes 104 and 105, inside the 26-byte slice at 88 (88..113).
		/// </summary>
		internal static string ReadStringAt104Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 104, 2);
		}

		internal static string ReadStringAt25944Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 25944, 12);
		}

		internal static string ReadStringAt30650Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 30650, 8);
		}

		internal static string ReadStringAt66Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 66, 4);
		}

		internal static string ReadStringAt170Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 170, 4);
		}

		/// <summary>
		/// Covers bytes 768 to 773, the first six of the eight bytes read by the other reader at
		/// 768.
		/// </summary>
		internal static string ReadStringAt768Len6()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 768, 6);
		}

		internal static string ReadStringAt17828Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 17828, 22);
		}

		/// <summary>
		/// Covers bytes 24304 to 24431, 128 bytes.
		/// </summary>
		internal static string ReadStringAt24304Len128()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 24304, 128);
		}

		/// <summary>
		/// Covers bytes 86 and 87, immediately before the 26-byte slice at 88.
		/// </summary>
		internal static string ReadStringAt86Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 86, 2);
		}

		internal static string ReadStringAt6430Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6430, 18);
		}

		internal static string ReadStringAt6812Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6812, 18);
		}

		internal static string ReadStringAt6178Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6178, 18);
		}

		/// <summary>
		/// Covers bytes 288 to 325 and ends a run of 12 bytes at 262 (262..273) and 14 at 274
		/// (274..287), so bytes 262 to 325 are read in a row.
		/// </summary>
		internal static string ReadStringAt288Len38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 288, 38);
		}

		internal static string ReadStringAt21088Len16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 21088, 16);
		}

		internal static string ReadStringAt20634Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 20634, 28);
		}

		/// <summary>
		/// Covers bytes 20242 to 20269; the 26-byte slice at 20270 continues from the next byte.
		/// </summary>
		internal static string ReadStringAt20242Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 20242, 28);
		}

		internal static string ReadStringAt19288Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 19288, 8);
		}

		internal static string ReadStringAt18932Len46()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 18932, 46);
		}

		internal static string ReadStringAt17900Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 17900, 4);
		}

		internal static string ReadStringAt17736Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 17736, 22);
		}

		/// <summary>
		/// Covers bytes 15504 to 15537. It ends on the same byte as the 46-byte slice at 15492 and
		/// the 30-byte slice at 15508, so these three readers differ only in where they start.
		/// </summary>
		internal static string ReadStringAt15504Len34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 15504, 34);
		}

		internal static string ReadStringAt25306Len38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 25306, 38);
		}

		internal static string ReadStringAt15492Len46()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 15492, 46);
		}

		internal static string ReadStringAt14252Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 14252, 8);
		}

		internal static string ReadStringAt58Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 58, 2);
		}

		internal static string ReadStringAt43482Len16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 43482, 16);
		}

		internal static string ReadStringAt24108Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 24108, 8);
		}

		internal static string ReadStringAt14088Len40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 14088, 40);
		}

		/// <summary>
		/// Covers bytes 15508 to 15537, the last 30 bytes shared with the readers at 15492 and
		/// 15504.
		/// </summary>
		internal static string ReadStringAt15508Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 15508, 30);
		}

		internal static string ReadStringAt12258Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 12258, 12);
		}

		internal static string ReadStringAt11834Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 11834, 14);
		}

		internal static string ReadStringAt39992Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 39992, 4);
		}

		internal static string ReadStringAt11256Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 11256, 22);
		}

		internal static string ReadStringAt10552Len6()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 10552, 6);
		}

		/// <summary>
		/// Covers bytes 2552 to 2555; the 14-byte slice at 2556 begins at the next byte.
		/// </summary>
		internal static string ReadStringAt2552Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2552, 4);
		}

		internal static string ReadStringAt28444Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 28444, 28);
		}

		internal static string ReadStringAt15854Len16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 15854, 16);
		}

		internal static string ReadStringAt35998Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 35998, 20);
		}

		internal static string ReadStringAt25762Len34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 25762, 34);
		}

		internal static string ReadStringAt7406Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 7406, 2);
		}

		/// <summary>
		/// Covers bytes 8998 to 9001, the first four bytes of the 12-byte reader at 8998.
		/// </summary>
		internal static string ReadStringAt8998Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8998, 4);
		}

		internal static string ReadStringAt8998Len6()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8998, 6);
		}

		internal static string ReadStringAt482Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 482, 4);
		}

		/// <summary>
		/// Covers bytes 20 and 21, inside both the 28-byte slice at 6 (6..33) and the 16-byte slice
		/// at 8 (8..23).
		/// </summary>
		internal static string ReadStringAt20Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 20, 2);
		}

		internal static string ReadStringAt54Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 54, 2);
		}

		internal static string ReadStringAt22824Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 22824, 8);
		}

		internal static string ReadStringAt62Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 62, 2);
		}

		internal static string ReadStringAt280Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 280, 2);
		}

		internal static string ReadStringAt1178Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 1178, 4);
		}

		/// <summary>
		/// Covers bytes 10 and 11, which also lie inside the slices at 6 and 8.
		/// </summary>
		internal static string ReadStringAt10Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 10, 2);
		}

		internal static string ReadStringAt37578Len10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 37578, 10);
		}

		internal static string ReadStringAt36Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 36, 2);
		}

		internal static string ReadStringAt692Len16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 692, 16);
		}

		internal static string ReadStringAt12244Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 12244, 14);
		}

		internal static string ReadStringAt4516Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 4516, 8);
		}

		internal static string ReadStringAt3782Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 3782, 2);
		}

		internal static string ReadStringAt2270Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2270, 18);
		}

		/// <summary>
		/// Covers bytes 2254 to 2265, inside the 30-byte slice at 2238 (2238..2267); the 18-byte
		/// slice at 2270 starts two bytes after that one ends.
		/// </summary>
		internal static string ReadStringAt2254Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2254, 12);
		}

		internal static string ReadStringAt46014Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 46014, 24);
		}

		internal static string ReadStringAt29024Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 29024, 32);
		}

		internal static string ReadStringAt44374Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 44374, 28);
		}

		internal static string ReadStringAt43624Len54()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 43624, 54);
		}

		/// <summary>
		/// Covers bytes 31720 to 31749, directly after the 24-byte slice at 31696 (31696..31719).
		/// </summary>
		internal static string ReadStringAt31720Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 31720, 30);
		}

		internal static string ReadStringAt41388Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 41388, 28);
		}

		internal static string ReadStringAt40518Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 40518, 30);
		}

		internal static string ReadStringAt39874Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 39874, 18);
		}

		internal static string ReadStringAt39482Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 39482, 26);
		}

		internal static string ReadStringAt27958Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 27958, 22);
		}

		internal static string ReadStringAt38094Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 38094, 22);
		}

		internal static string ReadStringAt5048Len54()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5048, 54);
		}

		internal static string ReadStringAt1210Len44()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 1210, 44);
		}

		internal static string ReadStringAt1272Len38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 1272, 38);
		}

		internal static string ReadStringAt968Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 968, 2);
		}

		internal static string ReadStringAt29946Len34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 29946, 34);
		}

		internal static string ReadStringAt31144Len38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 31144, 38);
		}

		internal static string ReadStringAt31696Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 31696, 24);
		}

		/// <summary>
		/// Covers bytes 10534 to 10551; the 6-byte slice at 10552 follows at the next byte.
		/// </summary>
		internal static string ReadStringAt10534Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 10534, 18);
		}

		/// <summary>
		/// Covers bytes 10014 to 10035, ending a run of 12 bytes at 9976 and 26 at 9988, so 9976 to
		/// 10035 is read in a row.
		/// </summary>
		internal static string ReadStringAt10014Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 10014, 22);
		}

		/// <summary>
		/// Covers bytes 2764 to 2797; the 22-byte slice at 2798 begins at the next byte.
		/// </summary>
		internal static string ReadStringAt2764Len34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2764, 34);
		}

		internal static string ReadStringAt17370Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 17370, 24);
		}

		internal static string ReadStringAt8458Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8458, 28);
		}

		/// <summary>
		/// Covers bytes 88 to 113, which contain the 2-byte slice at 104. The 2-byte slice at 114
		/// picks up right after this range.
		/// </summary>
		internal static string ReadStringAt88Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 88, 26);
		}

		internal static string ReadStringAt7816Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 7816, 20);
		}

		internal static string ReadStringAt7354Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 7354, 22);
		}

		internal static string ReadStringAt45206Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 45206, 30);
		}

		internal static string ReadStringAt34404Len46()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 34404, 46);
		}

		internal static string ReadStringAt33986Len34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 33986, 34);
		}

		internal static string ReadStringAt22870Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 22870, 22);
		}

		internal static string ReadStringAt5800Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5800, 22);
		}

		internal static string ReadStringAt2556Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2556, 14);
		}

		/// <summary>
		/// Covers bytes 8 to 23, inside the 28-byte slice at 6 and containing the 2-byte slices at
		/// 10 and 20.
		/// </summary>
		internal static string ReadStringAt8Len16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8, 16);
		}

		internal static string ReadStringAt14874Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 14874, 12);
		}

		internal static string ReadStringAt16220Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 16220, 12);
		}

		internal static string ReadStringAt32936Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 32936, 14);
		}

		internal static string ReadStringAt7650Len34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 7650, 34);
		}

		internal static string ReadStringAt16732Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 16732, 18);
		}

		internal static string ReadStringAt17282Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 17282, 30);
		}

		internal static string ReadStringAt32544Len40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 32544, 40);
		}

		internal static string ReadStringAt42700Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 42700, 18);
		}

		internal static string ReadStringAt40652Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 40652, 20);
		}

		internal static string ReadStringAt40184Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 40184, 18);
		}

		internal static string ReadStringAt39854Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 39854, 20);
		}

		internal static string ReadStringAt38254Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 38254, 22);
		}

		internal static string ReadStringAt29776Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 29776, 24);
		}

		/// <summary>
		/// Covers bytes 45158 to 45205; the 30-byte slice at 45206 starts at the next byte.
		/// </summary>
		internal static string ReadStringAt45158Len48()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 45158, 48);
		}

		/// <summary>
		/// Covers bytes 6 and 7, the first two bytes of the 28-byte reader at 6.
		/// </summary>
		internal static string ReadStringAt6Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6, 2);
		}

		internal static string ReadStringAt32Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 32, 2);
		}

		internal static string ReadStringAt40202Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 40202, 4);
		}

		internal static string ReadStringAt29620Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 29620, 4);
		}

		/// <summary>
		/// Covers bytes 36822 to 36875, directly after the 26-byte slice at 36796 (36796..36821).
		/// </summary>
		internal static string ReadStringAt36822Len54()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 36822, 54);
		}

		internal static string ReadStringAt20358Len6()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 20358, 6);
		}

		internal static string ReadStringAt194Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 194, 4);
		}

		internal static string ReadStringAt4118Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 4118, 30);
		}

		internal static string ReadStringAt37932Len40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 37932, 40);
		}

		internal static string ReadStringAt39426Len56()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 39426, 56);
		}

		internal static string ReadStringAt2488Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2488, 14);
		}

		internal static string ReadStringAt2600Len16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2600, 16);
		}

		internal static string ReadStringAt118Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 118, 14);
		}

		internal static string ReadStringAt39416Len10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 39416, 10);
		}

		internal static string ReadStringAt38738Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 38738, 18);
		}

		internal static string ReadStringAt43390Len70()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 43390, 70);
		}

		internal static string ReadStringAt41416Len36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 41416, 36);
		}

		internal static string ReadStringAt564Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 564, 4);
		}

		/// <summary>
		/// Covers bytes 44434 to 44473 and ends a run of 28 bytes at 44374 and 32 at 44402, tiling
		/// 44374 to 44473.
		/// </summary>
		internal static string ReadStringAt44434Len40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 44434, 40);
		}

		/// <summary>
		/// Covers bytes 274 to 287, which contain both readers starting at 278 and the 2-byte slice
		/// at 280.
		/// </summary>
		internal static string ReadStringAt274Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 274, 14);
		}

		internal static string ReadStringAt9010Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 9010, 12);
		}

		internal static string ReadStringAt278Len10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 278, 10);
		}

		internal static string ReadStringAt8532Len10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8532, 10);
		}

		internal static string ReadStringAt28092Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 28092, 32);
		}

		/// <summary>
		/// Covers bytes 1628 to 1687; the 10-byte reader at 1654 (1654..1663) lies inside it.
		/// </summary>
		internal static string ReadStringAt1628Len60()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 1628, 60);
		}

		/// <summary>
		/// Covers bytes 10720 to 10777; the 20-byte slice at 10778 continues from the next byte.
		/// </summary>
		internal static string ReadStringAt10720Len58()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 10720, 58);
		}

		internal static string ReadStringAt6118Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6118, 20);
		}

		internal static string ReadStringAt5168Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5168, 30);
		}

		/// <summary>
		/// Covers bytes 3756 to 3807; the 2-byte reader at 3782 takes two bytes from its middle.
		/// </summary>
		internal static string ReadStringAt3756Len52()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 3756, 52);
		}

		internal static string ReadStringAt2394Len16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2394, 16);
		}

		internal static string ReadStringAt5228Len38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5228, 38);
		}

		/// <summary>
		/// Covers bytes 4458 to 4485, the longest of the three readers at 4458, containing the 8-
		/// and 16-byte slices.
		/// </summary>
		internal static string ReadStringAt4458Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 4458, 28);
		}

		/// <summary>
		/// Covers bytes 13914 and 13915, the last two bytes of the 4-byte reader at 13912.
		/// </summary>
		internal static string ReadStringAt13914Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 13914, 2);
		}

		internal static string ReadStringAt4458Len16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 4458, 16);
		}

		internal static string ReadStringAt22200Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 22200, 18);
		}

		internal static string ReadStringAt21756Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 21756, 22);
		}

		internal static string ReadStringAt43106Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 43106, 30);
		}

		internal static string ReadStringAt20504Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 20504, 30);
		}

		internal static string ReadStringAt30984Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 30984, 22);
		}

		internal static string ReadStringAt18978Len38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 18978, 38);
		}

		internal static string ReadStringAt19548Len40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 19548, 40);
		}

		internal static string ReadStringAt17982Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 17982, 32);
		}

		internal static string ReadStringAt14454Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 14454, 20);
		}

		internal static string ReadStringAt17466Len34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 17466, 34);
		}

		internal static string ReadStringAt15826Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 15826, 28);
		}

		internal static string ReadStringAt15950Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 15950, 30);
		}

		/// <summary>
		/// Covers bytes 15942 to 15979. The 30-byte reader at 15950 ends on the same byte, so it
		/// returns this range minus its first eight bytes.
		/// </summary>
		internal static string ReadStringAt15942Len38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 15942, 38);
		}

		/// <summary>
		/// Covers bytes 14816 to 14873; the 12-byte slice at 14874 starts at the next byte.
		/// </summary>
		internal static string ReadStringAt14816Len58()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 14816, 58);
		}

		internal static string ReadStringAt13662Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 13662, 22);
		}

		internal static string ReadStringAt1942Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 1942, 24);
		}

		internal static string ReadStringAt12952Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 12952, 30);
		}

		/// <summary>
		/// Covers bytes 22044 to 22105, directly after the 22-byte slice at 22022 (22022..22043).
		/// </summary>
		internal static string ReadStringAt22044Len62()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 22044, 62);
		}

		internal static string ReadStringAt10208Len34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 10208, 34);
		}

		internal static string ReadStringAt9314Len36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 9314, 36);
		}

		internal static string ReadStringAt8362Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8362, 12);
		}

		internal static string ReadStringAt8134Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8134, 18);
		}

		internal static string ReadStringAt23068Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 23068, 32);
		}

		internal static string ReadStringAt3606Len48()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 3606, 48);
		}

		internal static string ReadStringAt27158Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 27158, 26);
		}

		internal static string ReadStringAt22976Len16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 22976, 16);
		}

		internal static string ReadStringAt9142Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 9142, 8);
		}

		/// <summary>
		/// Covers bytes 26824 to 26871, directly after the 22-byte slice at 26802 (26802..26823).
		/// </summary>
		internal static string ReadStringAt26824Len48()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 26824, 48);
		}

		internal static string ReadStringAt23310Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 23310, 14);
		}

		/// <summary>
		/// Covers bytes 16232 to 16267 and closes a run of 168 bytes at 16052 and 12 at 16220, so
		/// 16052 to 16267 is read in a row.
		/// </summary>
		internal static string ReadStringAt16232Len36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 16232, 36);
		}

		internal static string ReadStringAt23992Len36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 23992, 36);
		}

		internal static string ReadStringAt27894Len34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 27894, 34);
		}

		internal static string ReadStringAt25392Len50()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 25392, 50);
		}

		internal static string ReadStringAt24530Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 24530, 22);
		}

		internal static string ReadStringAt28854Len34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 28854, 34);
		}

		internal static string ReadStringAt31632Len44()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 31632, 44);
		}

		internal static string ReadStringAt1392Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 1392, 12);
		}

		internal static string ReadStringAt43156Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 43156, 28);
		}

		internal static string ReadStringAt9988Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 9988, 26);
		}

		internal static string ReadStringAt40134Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 40134, 28);
		}

		internal static string ReadStringAt35566Len82()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 35566, 82);
		}

		internal static string ReadStringAt2380Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2380, 14);
		}

		internal static string ReadStringAt33452Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 33452, 28);
		}

		internal static string ReadStringAt30588Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 30588, 32);
		}

		internal static string ReadStringAt3378Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 3378, 26);
		}

		internal static string ReadStringAt2410Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2410, 12);
		}

		internal static string ReadStringAt36550Len40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 36550, 40);
		}

		internal static string ReadStringAt7392Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 7392, 30);
		}

		internal static string ReadStringAt42876Len16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 42876, 16);
		}

		internal static string ReadStringAt486Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 486, 14);
		}

		internal static string ReadStringAt37540Len38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 37540, 38);
		}

		internal static string ReadStringAt38662Len44()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 38662, 44);
		}

		internal static string ReadStringAt3824Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 3824, 30);
		}

		internal static string ReadStringAt676Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 676, 8);
		}

		internal static string ReadStringAt39712Len40()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 39712, 40);
		}

		internal static string ReadStringAt8374Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8374, 20);
		}

		/// <summary>
		/// Covers bytes 40162 to 40183. The 4-byte reader at 40180 returns its last four bytes, and
		/// the 18-byte slice at 40184 follows at the next byte.
		/// </summary>
		internal static string ReadStringAt40162Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 40162, 22);
		}

		/// <summary>
		/// Covers bytes 40180 to 40183, the tail of the 22-byte slice at 40162.
		/// </summary>
		internal static string ReadStringAt40180Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 40180, 4);
		}

		internal static string ReadStringAt41452Len44()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 41452, 44);
		}

		internal static string ReadStringAt45746Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 45746, 32);
		}

		internal static string ReadStringAt44146Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 44146, 20);
		}

		internal static string ReadStringAt6288Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6288, 22);
		}

		internal static string ReadStringAt6830Len52()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6830, 52);
		}

		internal static string ReadStringAt928Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 928, 22);
		}

		internal static string ReadStringAt486Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 486, 22);
		}

		internal static string ReadStringAt220Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 220, 2);
		}

		internal static string ReadStringAt11058Len34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 11058, 34);
		}

		internal static string ReadStringAt1854Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 1854, 30);
		}

		internal static string ReadStringAt7764Len34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 7764, 34);
		}

		internal static string ReadStringAt8238Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8238, 8);
		}

		internal static string ReadStringAt8044Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8044, 12);
		}

		/// <summary>
		/// Covers bytes 12040 to 12181, 142 bytes.
		/// </summary>
		internal static string ReadStringAt12040Len142()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 12040, 142);
		}

		internal static string ReadStringAt13570Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 13570, 12);
		}

		internal static string ReadStringAt12982Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 12982, 14);
		}

		internal static string ReadStringAt12588Len16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 12588, 16);
		}

		internal static string ReadStringAt21622Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 21622, 28);
		}

		internal static string ReadStringAt14156Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 14156, 30);
		}

		internal static string ReadStringAt23324Len38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 23324, 38);
		}

		internal static string ReadStringAt14680Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 14680, 26);
		}

		internal static string ReadStringAt15608Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 15608, 30);
		}

		internal static string ReadStringAt16524Len36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 16524, 36);
		}

		internal static string ReadStringAt41836Len52()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 41836, 52);
		}

		internal static string ReadStringAt784Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 784, 2);
		}

		/// <summary>
		/// Covers bytes 20074 to 20109. It ends on the same byte as the 38-byte reader at 20072,
		/// which starts two bytes earlier.
		/// </summary>
		internal static string ReadStringAt20074Len36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 20074, 36);
		}

		internal static string ReadStringAt20072Len38()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 20072, 38);
		}

		internal static string ReadStringAt18606Len56()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 18606, 56);
		}

		internal static string ReadStringAt12996Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 12996, 24);
		}

		/// <summary>
		/// Covers bytes 31908 to 32231. At 324 bytes, this is the largest count passed by any
		/// reader here.
		/// </summary>
		internal static string ReadStringAt31908Len324()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 31908, 324);
		}

		internal static string ReadStringAt22148Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 22148, 28);
		}

		internal static string ReadStringAt33574Len58()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 33574, 58);
		}

		internal static string ReadStringAt14350Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 14350, 2);
		}

		internal static string ReadStringAt35372Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 35372, 24);
		}

		/// <summary>
		/// Covers bytes 39208 to 39231, two bytes more than the 22-byte reader at the same offset.
		/// </summary>
		internal static string ReadStringAt39208Len24()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 39208, 24);
		}

		internal static string ReadStringAt36796Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 36796, 26);
		}

		internal static string ReadStringAt5228Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 5228, 28);
		}

		internal static string ReadStringAt786Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 786, 8);
		}

		internal static string ReadStringAt39664Len18()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 39664, 18);
		}

		/// <summary>
		/// Covers bytes 13148 to 13239, directly after the 24-byte slice at 13124 (13124..13147).
		/// </summary>
		internal static string ReadStringAt13148Len92()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 13148, 92);
		}

		/// <summary>
		/// Covers bytes 44818 to 44907, directly after the 26-byte slice at 44792 (44792..44817).
		/// </summary>
		internal static string ReadStringAt44818Len90()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 44818, 90);
		}

		internal static string ReadStringAt42998Len16()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 42998, 16);
		}

		internal static string ReadStringAt8742Len10()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8742, 10);
		}

		internal static string ReadStringAt11602Len36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 11602, 36);
		}

		internal static string ReadStringAt13582Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 13582, 12);
		}

		internal static string ReadStringAt13912Len4()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 13912, 4);
		}

		/// <summary>
		/// Covers bytes 13912 and 13913, the first half of the 4-byte reader at 13912, whose second
		/// half the reader at 13914 returns.
		/// </summary>
		internal static string ReadStringAt13912Len2()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 13912, 2);
		}

		internal static string ReadStringAt29146Len36()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 29146, 36);
		}

		internal static string ReadStringAt14594Len44()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 14594, 44);
		}

		internal static string ReadStringAt8246Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8246, 14);
		}

		internal static string ReadStringAt4888Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 4888, 28);
		}

		internal static string ReadStringAt18366Len50()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 18366, 50);
		}

		internal static string ReadStringAt44792Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 44792, 26);
		}

		internal static string ReadStringAt44402Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 44402, 32);
		}

		internal static string ReadStringAt6196Len68()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6196, 68);
		}

		internal static string ReadStringAt2876Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2876, 28);
		}

		internal static string ReadStringAt31342Len76()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 31342, 76);
		}

		/// <summary>
		/// Covers bytes 16052 to 16219; the 12-byte slice at 16220 starts at the next byte.
		/// </summary>
		internal static string ReadStringAt16052Len168()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 16052, 168);
		}

		internal static string ReadStringAt35742Len44()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 35742, 44);
		}

		internal static string ReadStringAt34932Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 34932, 30);
		}

		/// <summary>
		/// Covers bytes 34228 to 34301, directly after the 26-byte slice at 34202 (34202..34227).
		/// </summary>
		internal static string ReadStringAt34228Len74()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 34228, 74);
		}

		internal static string ReadStringAt34202Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 34202, 26);
		}

		internal static string ReadStringAt21778Len32()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 21778, 32);
		}

		internal static string ReadStringAt32398Len34()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 32398, 34);
		}

		internal static string ReadStringAt20874Len72()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 20874, 72);
		}

		internal static string ReadStringAt26376Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 26376, 26);
		}

		internal static string ReadStringAt22022Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 22022, 22);
		}

		internal static string ReadStringAt29004Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 29004, 20);
		}

		internal static string ReadStringAt9976Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 9976, 12);
		}

		internal static string ReadStringAt23722Len76()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 23722, 76);
		}

		internal static string ReadStringAt2212Len22()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2212, 22);
		}

		internal static string ReadStringAt14974Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 14974, 30);
		}

		internal static string ReadStringAt1098Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 1098, 20);
		}

		internal static string ReadStringAt6276Len12()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6276, 12);
		}

		internal static string ReadStringAt11708Len26()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 11708, 26);
		}

		/// <summary>
		/// Covers bytes 6 to 33, which contain the readers at 6 (2 bytes), 8 (16 bytes), 10, 20 and
		/// 32 (2 bytes each). A change to this region affects all six.
		/// </summary>
		internal static string ReadStringAt6Len28()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 6, 28);
		}

		internal static string ReadStringAt10778Len20()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 10778, 20);
		}

		internal static string ReadStringAt2238Len30()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 2238, 30);
		}

		internal static string ReadStringAt8416Len8()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 8416, 8);
		}

		/// <summary>
		/// Covers bytes 44562 to 44575. Like the others, it decodes again on each call and returns
		/// a new string rather than a stored one.
		/// </summary>
		internal static string ReadStringAt44562Len14()
		{
			return StringTable.TextEncoding.GetString(StringTable.Bytes, 44562, 14);
		}
	}
}
