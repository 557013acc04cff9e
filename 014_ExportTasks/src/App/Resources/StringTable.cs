/*
 * Supplies fixed pieces of text by decoding slices of one shared byte array, Blob, with one shared
 * encoding, TextEncoding. Each accessor passes a hard-coded start index and byte count to
 * Encoding.GetString and returns the resulting string. The accessors therefore depend only on
 * those two static readonly fields, and both must be assigned before the first call. Many slices
 * abut or overlap, and some accessors read a leading or trailing part of another accessor's range,
 * so changing bytes in Blob can alter several results at once. Nothing is cached: every call
 * decodes again and produces a fresh string.
 */
namespace App.Resources
{
    using System.Text;

    internal sealed partial class StringTable
    {
        /// <summary>
        /// Source bytes for every accessor. Because the field is static readonly, the reference can
        /// be set only during this type's static initialization. The array's contents stay
        /// writable, though, and any write would change what later calls decode. The highest end
        /// index any accessor reaches is 36352, so the array must hold at least that many bytes, or
        /// the accessors that read near the end throw.
        /// </summary>
        internal static readonly byte[] Blob;
        /// <summary>
        /// Decoder shared by all accessors. Swapping it reinterprets every offset and count at
        /// once. The second number in each call is a byte count, not a character count. A null
        /// value makes every accessor throw NullReferenceException, because GetString is called on
        /// it.
        /// </summary>
        internal static readonly Encoding TextEncoding;

        /// <summary>
        /// Decodes indexes 20764 through 20787 (24 bytes). GetString throws ArgumentNullException
        /// for a null Blob, and ArgumentOutOfRangeException when index plus count passes
        /// Blob.Length, which here means Blob holds fewer than 20788 bytes. Malformed bytes are
        /// handled by the encoding's decoder fallback. ReadText103 covers 20740 to 20763, so it
        /// ends right where this slice begins.
        /// </summary>
        internal static string ReadText001()
        {
            return StringTable.TextEncoding.GetString(Blob, 20764, 24);
        }

        /// <summary>
        /// Covers 6252 to 6275. ReadText144 ends at 6247 (6136 + 112 = 6248), so bytes 6248 to 6251
        /// are read by none of these accessors and can change without affecting any result.
        /// </summary>
        internal static string ReadText002()
        {
            return StringTable.TextEncoding.GetString(Blob, 6252, 24);
        }

        /// <summary>
        /// Covers 2360 to 2375. No other accessor here touches that span: the nearest ranges end at
        /// 2127 (ReadText065) and start at 2468 (ReadText363). Its bytes are therefore independent
        /// of every other result.
        /// </summary>
        internal static string ReadText003()
        {
            return StringTable.TextEncoding.GetString(Blob, 2360, 16);
        }

        /// <summary>
        /// Part of an unbroken run: ReadText114 (21738–21765), ReadText155 (21766–21769),
        /// ReadText273 (21770–22019), this slice (22020–22049) and ReadText370 (22050–22119). Each
        /// starts exactly where the previous one ends. Moving one boundary means adjusting its
        /// neighbour, or bytes will be shared or skipped.
        /// </summary>
        internal static string ReadText004()
        {
            return StringTable.TextEncoding.GetString(Blob, 22020, 30);
        }

        /// <summary>
        /// Covers 21178 to 21207 (21178 + 30 = 21208). ReadText333 starts at 21208, so the two
        /// slices abut with no shared byte.
        /// </summary>
        internal static string ReadText005()
        {
            return StringTable.TextEncoding.GetString(Blob, 21178, 30);
        }

        /// <summary>
        /// Covers 7362 to 7393. ReadText374 begins at 7394 and runs through 7429, directly
        /// continuing this range.
        /// </summary>
        internal static string ReadText006()
        {
            return StringTable.TextEncoding.GetString(Blob, 7362, 32);
        }

        /// <summary>
        /// ReadText007 (1540–1575), ReadText200 (1576–1617) and ReadText062 (1618–1691) abut in
        /// that order. ReadText021 (1624, 30) lies wholly inside ReadText062's range, so editing
        /// bytes 1624 to 1653 changes both of those results.
        /// </summary>
        internal static string ReadText007()
        {
            return StringTable.TextEncoding.GetString(Blob, 1540, 36);
        }

        /// <summary>
        /// Covers 22234 to 22301 and closes a run of adjacent slices: ReadText108 (22128–22157),
        /// ReadText084 (22158–22211), ReadText128 (22212–22233), then this one. After it, bytes
        /// 22302 to 22371 are unused until ReadText167 starts at 22372.
        /// </summary>
        internal static string ReadText008()
        {
            return StringTable.TextEncoding.GetString(Blob, 22234, 68);
        }

        /// <summary>
        /// Covers 5164 to 5229. It shares no byte with another accessor: ReadText198 ends at 5011
        /// and ReadText210 starts at 5300.
        /// </summary>
        internal static string ReadText009()
        {
            return StringTable.TextEncoding.GetString(Blob, 5164, 66);
        }

        /// <summary>
        /// Second link of a chain: ReadText134 (3810–3839), this slice (3840–3891), ReadText388
        /// (3892–4135) and ReadText110 (4136–4147). These four read 338 consecutive bytes with no
        /// gap.
        /// </summary>
        internal static string ReadText010()
        {
            return StringTable.TextEncoding.GetString(Blob, 3840, 52);
        }

        /// <summary>
        /// Covers 15964 to 15975, which sits inside ReadText359's range of 15948 to 15985 (15964 +
        /// 12 = 15976, not past 15986). Editing these bytes alters both results.
        /// </summary>
        internal static string ReadText011()
        {
            return StringTable.TextEncoding.GetString(Blob, 15964, 12);
        }

        /// <summary>
        /// Starts a run of three: this slice (22958–22977), ReadText236 (22978–23007) and
        /// ReadText301 (23008–23041), each beginning at the previous end.
        /// </summary>
        internal static string ReadText012()
        {
            return StringTable.TextEncoding.GetString(Blob, 22958, 20);
        }

        internal static string ReadText013()
        {
            return StringTable.TextEncoding.GetString(Blob, 1348, 20);
        }

        /// <summary>
        /// Last of three abutting slices: ReadText106 (20476–20507), ReadText162 (20508–20543) and
        /// this one (20544–20575).
        /// </summary>
        internal static string ReadText014()
        {
            return StringTable.TextEncoding.GetString(Blob, 20544, 32);
        }

        /// <summary>
        /// Covers 30368 to 30435. ReadText352 (30346, 22) ends at 30367, immediately before it.
        /// </summary>
        internal static string ReadText015()
        {
            return StringTable.TextEncoding.GetString(Blob, 30368, 68);
        }

        /// <summary>
        /// Covers 1856 to 1883. ReadText096 reads only 1862 and 1863, inside this range.
        /// ReadText112 begins at 1884, where this one ends.
        /// </summary>
        internal static string ReadText016()
        {
            return StringTable.TextEncoding.GetString(Blob, 1856, 28);
        }

        /// <summary>
        /// Covers 14434 to 14441, the last 8 bytes of ReadText039 (14404 + 38 = 14442 = 14434 + 8).
        /// Changes there affect both.
        /// </summary>
        internal static string ReadText017()
        {
            return StringTable.TextEncoding.GetString(Blob, 14434, 8);
        }

        /// <summary>
        /// Covers 5712 to 5725, the trailing 14 bytes of ReadText037, which spans 5682 to 5725
        /// (5682 + 44 = 5726).
        /// </summary>
        internal static string ReadText018()
        {
            return StringTable.TextEncoding.GetString(Blob, 5712, 14);
        }

        /// <summary>
        /// Covers 6636 to 6657, the tail of ReadText036 (6606 + 52 = 6658 = 6636 + 22), so both
        /// read the same final 22 bytes.
        /// </summary>
        internal static string ReadText019()
        {
            return StringTable.TextEncoding.GetString(Blob, 6636, 22);
        }

        /// <summary>
        /// Reads just 7224 and 7225. Two bytes is the smallest count any accessor in this class
        /// uses.
        /// </summary>
        internal static string ReadText020()
        {
            return StringTable.TextEncoding.GetString(Blob, 7224, 2);
        }

        internal static string ReadText021()
        {
            return StringTable.TextEncoding.GetString(Blob, 1624, 30);
        }

        /// <summary>
        /// Covers 24966 to 25039. ReadText340 starts at 25040, and ReadText342 and ReadText343
        /// start inside ReadText340's range, so this slice borders an overlapping group.
        /// </summary>
        internal static string ReadText022()
        {
            return StringTable.TextEncoding.GetString(Blob, 24966, 74);
        }

        /// <summary>
        /// Covers 28012 to 28043. ReadText346 (27966, 46) ends at 28011, so the two are contiguous.
        /// </summary>
        internal static string ReadText023()
        {
            return StringTable.TextEncoding.GetString(Blob, 28012, 32);
        }

        /// <summary>
        /// Reaches the highest index used by any accessor: 36280 + 72 = 36352, which sets the
        /// minimum length of Blob. ReadText150 (36224, 56) ends exactly at 36279.
        /// </summary>
        internal static string ReadText024()
        {
            return StringTable.TextEncoding.GetString(Blob, 36280, 72);
        }

        /// <summary>
        /// Covers 10966 to 11021. ReadText241 (11022, 24) follows directly, through 11045.
        /// </summary>
        internal static string ReadText025()
        {
            return StringTable.TextEncoding.GetString(Blob, 10966, 56);
        }

        internal static string ReadText026()
        {
            return StringTable.TextEncoding.GetString(Blob, 31856, 24);
        }

        internal static string ReadText027()
        {
            return StringTable.TextEncoding.GetString(Blob, 5766, 2);
        }

        /// <summary>
        /// Covers 16612 to 16643. ReadText223 (16568, 44) ends at 16611, right before this range.
        /// </summary>
        internal static string ReadText028()
        {
            return StringTable.TextEncoding.GetString(Blob, 16612, 32);
        }

        internal static string ReadText029()
        {
            return StringTable.TextEncoding.GetString(Blob, 6408, 2);
        }

        /// <summary>
        /// Middle of a run: ReadText252 (15892–15923), this slice (15924–15947) and ReadText359
        /// (15948–15985). ReadText011 is nested inside ReadText359.
        /// </summary>
        internal static string ReadText030()
        {
            return StringTable.TextEncoding.GetString(Blob, 15924, 24);
        }

        /// <summary>
        /// Covers 26216 to 26285. ReadText074 starts at the same index but takes only 42 bytes
        /// (26216–26257), so it reads the first 42 bytes of this same range.
        /// </summary>
        internal static string ReadText031()
        {
            return StringTable.TextEncoding.GetString(Blob, 26216, 70);
        }

        /// <summary>
        /// Middle of three abutting slices: ReadText335 (23072–23089), this one (23090–23147) and
        /// ReadText353 (23148–23261).
        /// </summary>
        internal static string ReadText032()
        {
            return StringTable.TextEncoding.GetString(Blob, 23090, 58);
        }

        /// <summary>
        /// Covers 278 to 327. ReadText211 reads only 278 and 279, the first two bytes of this
        /// range.
        /// </summary>
        internal static string ReadText033()
        {
            return StringTable.TextEncoding.GetString(Blob, 278, 50);
        }

        internal static string ReadText034()
        {
            return StringTable.TextEncoding.GetString(Blob, 22798, 26);
        }

        /// <summary>
        /// Last of four contiguous slices: ReadText263 (35060–35125), ReadText133 (35126–35243),
        /// ReadText285 (35244–35285) and this one (35286–35399).
        /// </summary>
        internal static string ReadText035()
        {
            return StringTable.TextEncoding.GetString(Blob, 35286, 114);
        }

        /// <summary>
        /// Covers 6606 to 6657. ReadText019 reads the last 22 of these bytes, from 6636.
        /// </summary>
        internal static string ReadText036()
        {
            return StringTable.TextEncoding.GetString(Blob, 6606, 52);
        }

        /// <summary>
        /// Covers 5682 to 5725. ReadText018 takes the final 14 bytes of this range, starting at
        /// 5712.
        /// </summary>
        internal static string ReadText037()
        {
            return StringTable.TextEncoding.GetString(Blob, 5682, 44);
        }

        /// <summary>
        /// Ends a run of ReadText312 (4632–4663), ReadText361 (4664–4729) and this slice
        /// (4730–4789). ReadText075 (4722–4729) is the tail of ReadText361, directly before this
        /// start.
        /// </summary>
        internal static string ReadText038()
        {
            return StringTable.TextEncoding.GetString(Blob, 4730, 60);
        }

        /// <summary>
        /// Covers 14404 to 14441. ReadText329 (14326, 78) ends at 14403, and ReadText017 overlaps
        /// the last 8 bytes of this range.
        /// </summary>
        internal static string ReadText039()
        {
            return StringTable.TextEncoding.GetString(Blob, 14404, 38);
        }

        /// <summary>
        /// Reads 3544 and 3545, which lie inside ReadText091's range of 3502 to 3699.
        /// </summary>
        internal static string ReadText040()
        {
            return StringTable.TextEncoding.GetString(Blob, 3544, 2);
        }

        /// <summary>
        /// At 146 bytes (32758–32903), this slice overlaps nothing: ReadText137 ends at 32721 and
        /// ReadText262 starts at 32964.
        /// </summary>
        internal static string ReadText041()
        {
            return StringTable.TextEncoding.GetString(Blob, 32758, 146);
        }

        /// <summary>
        /// Covers 35554 to 35565, directly after ReadText275 (35476 + 78 = 35554).
        /// </summary>
        internal static string ReadText042()
        {
            return StringTable.TextEncoding.GetString(Blob, 35554, 12);
        }

        /// <summary>
        /// Reads 788 and 789, after ReadText201 (752–787). ReadText142 starts at 792, so bytes 790
        /// and 791 are read by no accessor.
        /// </summary>
        internal static string ReadText043()
        {
            return StringTable.TextEncoding.GetString(Blob, 788, 2);
        }

        /// <summary>
        /// Covers 29782 to 29843. ReadText124 (29766, 16) ends at 29781, so the two abut.
        /// </summary>
        internal static string ReadText044()
        {
            return StringTable.TextEncoding.GetString(Blob, 29782, 62);
        }

        /// <summary>
        /// Covers 8576 to 8609. ReadText047 (8610, 4) follows immediately.
        /// </summary>
        internal static string ReadText045()
        {
            return StringTable.TextEncoding.GetString(Blob, 8576, 34);
        }

        /// <summary>
        /// Covers 18880 to 18885, right after ReadText231 (18860 + 20 = 18880).
        /// </summary>
        internal static string ReadText046()
        {
            return StringTable.TextEncoding.GetString(Blob, 18880, 6);
        }

        internal static string ReadText047()
        {
            return StringTable.TextEncoding.GetString(Blob, 8610, 4);
        }

        /// <summary>
        /// Covers 28440 to 28513. ReadText130 (28514, 38) continues from the next byte.
        /// </summary>
        internal static string ReadText048()
        {
            return StringTable.TextEncoding.GetString(Blob, 28440, 74);
        }

        /// <summary>
        /// First of three contiguous slices: this one (27396–27437), ReadText240 (27438–27475) and
        /// ReadText261 (27476–27509).
        /// </summary>
        internal static string ReadText049()
        {
            return StringTable.TextEncoding.GetString(Blob, 27396, 42);
        }

        internal static string ReadText050()
        {
            return StringTable.TextEncoding.GetString(Blob, 29874, 20);
        }

        /// <summary>
        /// Links a chain of adjacent ranges: ReadText142 (792–837), ReadText416 (838–853),
        /// ReadText292 (854–865), ReadText409 (866–925) and this one (926–947). ReadText266 and
        /// ReadText274 both start at 948, immediately after this slice.
        /// </summary>
        internal static string ReadText051()
        {
            return StringTable.TextEncoding.GetString(Blob, 926, 22);
        }

        /// <summary>
        /// Ends a run of ReadText126 (29386–29403), ReadText188 (29404–29493) and this slice
        /// (29494–29525).
        /// </summary>
        internal static string ReadText052()
        {
            return StringTable.TextEncoding.GetString(Blob, 29494, 32);
        }

        /// <summary>
        /// The only accessor starting at index 0. With 20 bytes it covers 0 to 19, and ReadText143
        /// picks up at 20.
        /// </summary>
        internal static string ReadText053()
        {
            return StringTable.TextEncoding.GetString(Blob, 0, 20);
        }

        internal static string ReadText054()
        {
            return StringTable.TextEncoding.GetString(Blob, 13764, 26);
        }

        internal static string ReadText055()
        {
            return StringTable.TextEncoding.GetString(Blob, 12704, 36);
        }

        /// <summary>
        /// Middle of ReadText271 (9894–9901), this slice (9902–9907) and ReadText272 (9908–9973),
        /// which abut in that order.
        /// </summary>
        internal static string ReadText056()
        {
            return StringTable.TextEncoding.GetString(Blob, 9902, 6);
        }

        /// <summary>
        /// Reads 38 and 39. These are the last two bytes of ReadText154 (32–39) and also lie inside
        /// ReadText143 (20–55), so three accessors read them.
        /// </summary>
        internal static string ReadText057()
        {
            return StringTable.TextEncoding.GetString(Blob, 38, 2);
        }

        /// <summary>
        /// Reads 404 and 405, which fall inside ReadText315's range of 402 to 425.
        /// </summary>
        internal static string ReadText058()
        {
            return StringTable.TextEncoding.GetString(Blob, 404, 2);
        }

        /// <summary>
        /// Covers 13982 to 14033. ReadText094 starts at the same index with 62 bytes, so it reads
        /// these 52 bytes plus the 10 that follow.
        /// </summary>
        internal static string ReadText059()
        {
            return StringTable.TextEncoding.GetString(Blob, 13982, 52);
        }

        /// <summary>
        /// Covers 15516 to 15565. ReadText095 reads the same start plus 10 more bytes, through
        /// 15575. ReadText221 begins at 15576.
        /// </summary>
        internal static string ReadText060()
        {
            return StringTable.TextEncoding.GetString(Blob, 15516, 50);
        }

        internal static string ReadText061()
        {
            return StringTable.TextEncoding.GetString(Blob, 466, 2);
        }

        internal static string ReadText062()
        {
            return StringTable.TextEncoding.GetString(Blob, 1618, 74);
        }

        internal static string ReadText063()
        {
            return StringTable.TextEncoding.GetString(Blob, 4352, 48);
        }

        /// <summary>
        /// Covers 2106 to 2115, nested within ReadText065 (2100–2127), which reads 6 bytes before
        /// and 12 after it.
        /// </summary>
        internal static string ReadText064()
        {
            return StringTable.TextEncoding.GetString(Blob, 2106, 10);
        }

        internal static string ReadText065()
        {
            return StringTable.TextEncoding.GetString(Blob, 2100, 28);
        }

        internal static string ReadText066()
        {
            return StringTable.TextEncoding.GetString(Blob, 88, 8);
        }

        internal static string ReadText067()
        {
            return StringTable.TextEncoding.GetString(Blob, 3096, 26);
        }

        internal static string ReadText068()
        {
            return StringTable.TextEncoding.GetString(Blob, 5772, 74);
        }

        internal static string ReadText069()
        {
            return StringTable.TextEncoding.GetString(Blob, 7492, 34);
        }

        internal static string ReadText070()
        {
            return StringTable.TextEncoding.GetString(Blob, 6958, 60);
        }

        internal static string ReadText071()
        {
            return StringTable.TextEncoding.GetString(Blob, 21560, 54);
        }

        /// <summary>
        /// Covers 6842 to 6885. ReadText073 reads only the first 34 of these bytes. ReadText279
        /// (6886, 34) begins where this range ends.
        /// </summary>
        internal static string ReadText072()
        {
            return StringTable.TextEncoding.GetString(Blob, 6842, 44);
        }

        /// <summary>
        /// Shares its start with ReadText072 but stops after 34 bytes at 6875, so it reads a
        /// leading part of that range.
        /// </summary>
        internal static string ReadText073()
        {
            return StringTable.TextEncoding.GetString(Blob, 6842, 34);
        }

        /// <summary>
        /// Reads the leading 42 bytes of ReadText031's range (26216–26257 out of 26216–26285).
        /// </summary>
        internal static string ReadText074()
        {
            return StringTable.TextEncoding.GetString(Blob, 26216, 42);
        }

        /// <summary>
        /// Covers 4722 to 4729, the last 8 bytes of ReadText361 (4664 + 66 = 4730). ReadText038
        /// starts at 4730.
        /// </summary>
        internal static string ReadText075()
        {
            return StringTable.TextEncoding.GetString(Blob, 4722, 8);
        }

        /// <summary>
        /// Covers 13406 to 13495. ReadText078 starts at the same index with twice the count (180),
        /// so it reads this range plus the next 90 bytes. ReadText160 (13336, 70) ends at 13405.
        /// </summary>
        internal static string ReadText076()
        {
            return StringTable.TextEncoding.GetString(Blob, 13406, 90);
        }

        /// <summary>
        /// A 148-byte slice (16950–17097) that no other accessor overlaps: ReadText220 ends at
        /// 16925 and ReadText227 starts at 17192.
        /// </summary>
        internal static string ReadText077()
        {
            return StringTable.TextEncoding.GetString(Blob, 16950, 148);
        }

        internal static string ReadText078()
        {
            return StringTable.TextEncoding.GetString(Blob, 13406, 180);
        }

        internal static string ReadText079()
        {
            return StringTable.TextEncoding.GetString(Blob, 24428, 46);
        }

        internal static string ReadText080()
        {
            return StringTable.TextEncoding.GetString(Blob, 34566, 58);
        }

        internal static string ReadText081()
        {
            return StringTable.TextEncoding.GetString(Blob, 8906, 28);
        }

        internal static string ReadText082()
        {
            return StringTable.TextEncoding.GetString(Blob, 18794, 6);
        }

        internal static string ReadText083()
        {
            return StringTable.TextEncoding.GetString(Blob, 8026, 36);
        }

        internal static string ReadText084()
        {
            return StringTable.TextEncoding.GetString(Blob, 22158, 54);
        }

        internal static string ReadText085()
        {
            return StringTable.TextEncoding.GetString(Blob, 24606, 54);
        }

        internal static string ReadText086()
        {
            return StringTable.TextEncoding.GetString(Blob, 26702, 66);
        }

        internal static string ReadText087()
        {
            return StringTable.TextEncoding.GetString(Blob, 25334, 50);
        }

        internal static string ReadText088()
        {
            return StringTable.TextEncoding.GetString(Blob, 12318, 62);
        }

        /// <summary>
        /// Covers 9372 to 9487. ReadText090 reads the same start with 178 bytes, so it includes
        /// these 116 bytes and 62 more.
        /// </summary>
        internal static string ReadText089()
        {
            return StringTable.TextEncoding.GetString(Blob, 9372, 116);
        }

        internal static string ReadText090()
        {
            return StringTable.TextEncoding.GetString(Blob, 9372, 178);
        }

        /// <summary>
        /// Ends a run: ReadText199 (3202–3279), ReadText165 (3280–3305), ReadText413 (3306–3501)
        /// and this slice (3502–3699). ReadText040 reads two bytes inside this range, and
        /// ReadText098 reads two inside ReadText413.
        /// </summary>
        internal static string ReadText091()
        {
            return StringTable.TextEncoding.GetString(Blob, 3502, 198);
        }

        internal static string ReadText092()
        {
            return StringTable.TextEncoding.GetString(Blob, 17610, 54);
        }

        internal static string ReadText093()
        {
            return StringTable.TextEncoding.GetString(Blob, 18676, 62);
        }

        internal static string ReadText094()
        {
            return StringTable.TextEncoding.GetString(Blob, 13982, 62);
        }

        internal static string ReadText095()
        {
            return StringTable.TextEncoding.GetString(Blob, 15516, 60);
        }

        internal static string ReadText096()
        {
            return StringTable.TextEncoding.GetString(Blob, 1862, 2);
        }

        /// <summary>
        /// Reads 4102 and 4103, inside ReadText388 (3892–4135). ReadText399 starts right after, at
        /// 4104.
        /// </summary>
        internal static string ReadText097()
        {
            return StringTable.TextEncoding.GetString(Blob, 4102, 2);
        }

        internal static string ReadText098()
        {
            return StringTable.TextEncoding.GetString(Blob, 3478, 2);
        }

        /// <summary>
        /// Middle of three contiguous slices: ReadText262 (32964–33049), this one (33050–33097) and
        /// ReadText360 (33098–33143).
        /// </summary>
        internal static string ReadText099()
        {
            return StringTable.TextEncoding.GetString(Blob, 33050, 48);
        }

        /// <summary>
        /// Middle of ReadText151 (19608–19687), this slice (19688–19727) and ReadText269
        /// (19728–19789).
        /// </summary>
        internal static string ReadText100()
        {
            return StringTable.TextEncoding.GetString(Blob, 19688, 40);
        }

        /// <summary>
        /// Covers 20216 to 20237. ReadText105 (20238, 22) follows directly.
        /// </summary>
        internal static string ReadText101()
        {
            return StringTable.TextEncoding.GetString(Blob, 20216, 22);
        }

        internal static string ReadText102()
        {
            return StringTable.TextEncoding.GetString(Blob, 20362, 24);
        }

        internal static string ReadText103()
        {
            return StringTable.TextEncoding.GetString(Blob, 20740, 24);
        }

        internal static string ReadText104()
        {
            return StringTable.TextEncoding.GetString(Blob, 21092, 26);
        }

        internal static string ReadText105()
        {
            return StringTable.TextEncoding.GetString(Blob, 20238, 22);
        }

        internal static string ReadText106()
        {
            return StringTable.TextEncoding.GetString(Blob, 20476, 32);
        }

        internal static string ReadText107()
        {
            return StringTable.TextEncoding.GetString(Blob, 21260, 24);
        }

        internal static string ReadText108()
        {
            return StringTable.TextEncoding.GetString(Blob, 22128, 30);
        }

        /// <summary>
        /// Covers 5966 to 5977, right after ReadText410 (5926 + 40 = 5966).
        /// </summary>
        internal static string ReadText109()
        {
            return StringTable.TextEncoding.GetString(Blob, 5966, 12);
        }

        internal static string ReadText110()
        {
            return StringTable.TextEncoding.GetString(Blob, 4136, 12);
        }

        internal static string ReadText111()
        {
            return StringTable.TextEncoding.GetString(Blob, 22508, 26);
        }

        internal static string ReadText112()
        {
            return StringTable.TextEncoding.GetString(Blob, 1884, 12);
        }

        internal static string ReadText113()
        {
            return StringTable.TextEncoding.GetString(Blob, 15708, 8);
        }

        internal static string ReadText114()
        {
            return StringTable.TextEncoding.GetString(Blob, 21738, 28);
        }

        /// <summary>
        /// Ends a chain: ReadText401 (23642–23705), ReadText300 (23706–23735), ReadText255
        /// (23736–24163) and this slice (24164–24191).
        /// </summary>
        internal static string ReadText115()
        {
            return StringTable.TextEncoding.GetString(Blob, 24164, 28);
        }

        internal static string ReadText116()
        {
            return StringTable.TextEncoding.GetString(Blob, 27900, 50);
        }

        /// <summary>
        /// Last of ReadText251 (16314–16333), ReadText156 (16334–16393) and this slice
        /// (16394–16469), which abut in order.
        /// </summary>
        internal static string ReadText117()
        {
            return StringTable.TextEncoding.GetString(Blob, 16394, 76);
        }

        internal static string ReadText118()
        {
            return StringTable.TextEncoding.GetString(Blob, 24230, 30);
        }

        internal static string ReadText119()
        {
            return StringTable.TextEncoding.GetString(Blob, 7778, 32);
        }

        internal static string ReadText120()
        {
            return StringTable.TextEncoding.GetString(Blob, 4178, 50);
        }

        /// <summary>
        /// Covers 15260 to 15287. ReadText196 reads its first 20 bytes. ReadText339 (15196–15219)
        /// and ReadText157 (15220–15259) lead up to this start without a gap.
        /// </summary>
        internal static string ReadText121()
        {
            return StringTable.TextEncoding.GetString(Blob, 15260, 28);
        }

        internal static string ReadText122()
        {
            return StringTable.TextEncoding.GetString(Blob, 25984, 46);
        }

        /// <summary>
        /// Covers 6068 to 6111. ReadText277 (6090, 22) is its tail. From 6112, ReadText184
        /// (6112–6115), ReadText125 (6116–6135) and ReadText144 (6136–6247) continue the run, and
        /// ReadText191 reads 6114 and 6115.
        /// </summary>
        internal static string ReadText123()
        {
            return StringTable.TextEncoding.GetString(Blob, 6068, 44);
        }

        internal static string ReadText124()
        {
            return StringTable.TextEncoding.GetString(Blob, 29766, 16);
        }

        internal static string ReadText125()
        {
            return StringTable.TextEncoding.GetString(Blob, 6116, 20);
        }

        internal static string ReadText126()
        {
            return StringTable.TextEncoding.GetString(Blob, 29386, 18);
        }

        internal static string ReadText127()
        {
            return StringTable.TextEncoding.GetString(Blob, 28994, 22);
        }

        internal static string ReadText128()
        {
            return StringTable.TextEncoding.GetString(Blob, 22212, 22);
        }

        internal static string ReadText129()
        {
            return StringTable.TextEncoding.GetString(Blob, 21530, 30);
        }

        internal static string ReadText130()
        {
            return StringTable.TextEncoding.GetString(Blob, 28514, 38);
        }

        /// <summary>
        /// Covers 30558 to 30601, right after ReadText153 (30552 + 6 = 30558).
        /// </summary>
        internal static string ReadText131()
        {
            return StringTable.TextEncoding.GetString(Blob, 30558, 44);
        }

        /// <summary>
        /// Covers 31760 to 31807. ReadText358 (31728, 32) ends at 31759.
        /// </summary>
        internal static string ReadText132()
        {
            return StringTable.TextEncoding.GetString(Blob, 31760, 48);
        }

        internal static string ReadText133()
        {
            return StringTable.TextEncoding.GetString(Blob, 35126, 118);
        }

        internal static string ReadText134()
        {
            return StringTable.TextEncoding.GetString(Blob, 3810, 30);
        }

        internal static string ReadText135()
        {
            return StringTable.TextEncoding.GetString(Blob, 16704, 6);
        }

        internal static string ReadText136()
        {
            return StringTable.TextEncoding.GetString(Blob, 23854, 20);
        }

        internal static string ReadText137()
        {
            return StringTable.TextEncoding.GetString(Blob, 32676, 46);
        }

        internal static string ReadText138()
        {
            return StringTable.TextEncoding.GetString(Blob, 1402, 12);
        }

        /// <summary>
        /// Middle of ReadText258 (1108–1139), this slice (1140–1149) and ReadText421 (1150–1163).
        /// </summary>
        internal static string ReadText139()
        {
            return StringTable.TextEncoding.GetString(Blob, 1140, 10);
        }

        internal static string ReadText140()
        {
            return StringTable.TextEncoding.GetString(Blob, 12132, 28);
        }

        internal static string ReadText141()
        {
            return StringTable.TextEncoding.GetString(Blob, 40, 2);
        }

        internal static string ReadText142()
        {
            return StringTable.TextEncoding.GetString(Blob, 792, 46);
        }

        /// <summary>
        /// Covers 20 to 55. ReadText154 (32–39), ReadText057 (38–39) and ReadText141 (40–41) all
        /// lie inside it, so bytes in 32 to 41 feed several results.
        /// </summary>
        internal static string ReadText143()
        {
            return StringTable.TextEncoding.GetString(Blob, 20, 36);
        }

        internal static string ReadText144()
        {
            return StringTable.TextEncoding.GetString(Blob, 6136, 112);
        }

        /// <summary>
        /// Covers 2962 to 3043. ReadText164 reads its first 16 bytes, and ReadText406 (2958–2961)
        /// ends just before it.
        /// </summary>
        internal static string ReadText145()
        {
            return StringTable.TextEncoding.GetString(Blob, 2962, 82);
        }

        internal static string ReadText146()
        {
            return StringTable.TextEncoding.GetString(Blob, 10296, 2);
        }

        internal static string ReadText147()
        {
            return StringTable.TextEncoding.GetString(Blob, 13856, 26);
        }

        /// <summary>
        /// Begins a contiguous run: this slice (11286–11543), ReadText212 (11544–11583) and
        /// ReadText317 (11584–11667).
        /// </summary>
        internal static string ReadText148()
        {
            return StringTable.TextEncoding.GetString(Blob, 11286, 258);
        }

        internal static string ReadText149()
        {
            return StringTable.TextEncoding.GetString(Blob, 3394, 42);
        }

        internal static string ReadText150()
        {
            return StringTable.TextEncoding.GetString(Blob, 36224, 56);
        }

        internal static string ReadText151()
        {
            return StringTable.TextEncoding.GetString(Blob, 19608, 80);
        }

        internal static string ReadText152()
        {
            return StringTable.TextEncoding.GetString(Blob, 18212, 110);
        }

        internal static string ReadText153()
        {
            return StringTable.TextEncoding.GetString(Blob, 30552, 6);
        }

        /// <summary>
        /// Covers 32 to 39. Its last two bytes are also read by ReadText057.
        /// </summary>
        internal static string ReadText154()
        {
            return StringTable.TextEncoding.GetString(Blob, 32, 8);
        }

        internal static string ReadText155()
        {
            return StringTable.TextEncoding.GetString(Blob, 21766, 4);
        }

        internal static string ReadText156()
        {
            return StringTable.TextEncoding.GetString(Blob, 16334, 60);
        }

        internal static string ReadText157()
        {
            return StringTable.TextEncoding.GetString(Blob, 15220, 40);
        }

        internal static string ReadText158()
        {
            return StringTable.TextEncoding.GetString(Blob, 7526, 18);
        }

        internal static string ReadText159()
        {
            return StringTable.TextEncoding.GetString(Blob, 14216, 36);
        }

        internal static string ReadText160()
        {
            return StringTable.TextEncoding.GetString(Blob, 13336, 70);
        }

        internal static string ReadText161()
        {
            return StringTable.TextEncoding.GetString(Blob, 21614, 68);
        }

        internal static string ReadText162()
        {
            return StringTable.TextEncoding.GetString(Blob, 20508, 36);
        }

        internal static string ReadText163()
        {
            return StringTable.TextEncoding.GetString(Blob, 20154, 36);
        }

        internal static string ReadText164()
        {
            return StringTable.TextEncoding.GetString(Blob, 2962, 16);
        }

        internal static string ReadText165()
        {
            return StringTable.TextEncoding.GetString(Blob, 3280, 26);
        }

        internal static string ReadText166()
        {
            return StringTable.TextEncoding.GetString(Blob, 22606, 14);
        }

        internal static string ReadText167()
        {
            return StringTable.TextEncoding.GetString(Blob, 22372, 30);
        }

        internal static string ReadText168()
        {
            return StringTable.TextEncoding.GetString(Blob, 24474, 32);
        }

        internal static string ReadText169()
        {
            return StringTable.TextEncoding.GetString(Blob, 20108, 8);
        }

        internal static string ReadText170()
        {
            return StringTable.TextEncoding.GetString(Blob, 10576, 2);
        }

        internal static string ReadText171()
        {
            return StringTable.TextEncoding.GetString(Blob, 26030, 76);
        }

        internal static string ReadText172()
        {
            return StringTable.TextEncoding.GetString(Blob, 9136, 82);
        }

        internal static string ReadText173()
        {
            return StringTable.TextEncoding.GetString(Blob, 336, 8);
        }

        internal static string ReadText174()
        {
            return StringTable.TextEncoding.GetString(Blob, 7704, 8);
        }

        internal static string ReadText175()
        {
            return StringTable.TextEncoding.GetString(Blob, 7612, 32);
        }

        internal static string ReadText176()
        {
            return StringTable.TextEncoding.GetString(Blob, 7184, 20);
        }

        internal static string ReadText177()
        {
            return StringTable.TextEncoding.GetString(Blob, 1988, 10);
        }

        internal static string ReadText178()
        {
            return StringTable.TextEncoding.GetString(Blob, 11862, 18);
        }

        internal static string ReadText179()
        {
            return StringTable.TextEncoding.GetString(Blob, 72, 4);
        }

        internal static string ReadText180()
        {
            return StringTable.TextEncoding.GetString(Blob, 20944, 8);
        }

        /// <summary>
        /// Covers 6342 to 6345. ReadText183 starts at the same index but reads 6 bytes, and
        /// ReadText189 overlaps this range at 6344 and 6345.
        /// </summary>
        internal static string ReadText181()
        {
            return StringTable.TextEncoding.GetString(Blob, 6342, 4);
        }

        /// <summary>
        /// Covers 6456 to 6463. ReadText187 reads the final 6 bytes of it, from 6458.
        /// </summary>
        internal static string ReadText182()
        {
            return StringTable.TextEncoding.GetString(Blob, 6456, 8);
        }

        /// <summary>
        /// Covers 6342 to 6347. ReadText181 reads its first 4 bytes and ReadText189 its last 4.
        /// </summary>
        internal static string ReadText183()
        {
            return StringTable.TextEncoding.GetString(Blob, 6342, 6);
        }

        internal static string ReadText184()
        {
            return StringTable.TextEncoding.GetString(Blob, 6112, 4);
        }

        internal static string ReadText185()
        {
            return StringTable.TextEncoding.GetString(Blob, 244, 2);
        }

        internal static string ReadText186()
        {
            return StringTable.TextEncoding.GetString(Blob, 25600, 92);
        }

        internal static string ReadText187()
        {
            return StringTable.TextEncoding.GetString(Blob, 6458, 6);
        }

        internal static string ReadText188()
        {
            return StringTable.TextEncoding.GetString(Blob, 29404, 90);
        }

        internal static string ReadText189()
        {
            return StringTable.TextEncoding.GetString(Blob, 6344, 4);
        }

        internal static string ReadText190()
        {
            return StringTable.TextEncoding.GetString(Blob, 27794, 66);
        }

        internal static string ReadText191()
        {
            return StringTable.TextEncoding.GetString(Blob, 6114, 2);
        }

        internal static string ReadText192()
        {
            return StringTable.TextEncoding.GetString(Blob, 26304, 46);
        }

        internal static string ReadText193()
        {
            return StringTable.TextEncoding.GetString(Blob, 16106, 52);
        }

        internal static string ReadText194()
        {
            return StringTable.TextEncoding.GetString(Blob, 23552, 60);
        }

        internal static string ReadText195()
        {
            return StringTable.TextEncoding.GetString(Blob, 15042, 50);
        }

        internal static string ReadText196()
        {
            return StringTable.TextEncoding.GetString(Blob, 15260, 20);
        }

        internal static string ReadText197()
        {
            return StringTable.TextEncoding.GetString(Blob, 12526, 36);
        }

        internal static string ReadText198()
        {
            return StringTable.TextEncoding.GetString(Blob, 4940, 72);
        }

        internal static string ReadText199()
        {
            return StringTable.TextEncoding.GetString(Blob, 3202, 78);
        }

        internal static string ReadText200()
        {
            return StringTable.TextEncoding.GetString(Blob, 1576, 42);
        }

        internal static string ReadText201()
        {
            return StringTable.TextEncoding.GetString(Blob, 752, 36);
        }

        internal static string ReadText202()
        {
            return StringTable.TextEncoding.GetString(Blob, 132, 76);
        }

        internal static string ReadText203()
        {
            return StringTable.TextEncoding.GetString(Blob, 34536, 30);
        }

        internal static string ReadText204()
        {
            return StringTable.TextEncoding.GetString(Blob, 33904, 72);
        }

        internal static string ReadText205()
        {
            return StringTable.TextEncoding.GetString(Blob, 32358, 66);
        }

        internal static string ReadText206()
        {
            return StringTable.TextEncoding.GetString(Blob, 30760, 86);
        }

        internal static string ReadText207()
        {
            return StringTable.TextEncoding.GetString(Blob, 29078, 78);
        }

        internal static string ReadText208()
        {
            return StringTable.TextEncoding.GetString(Blob, 27710, 62);
        }

        internal static string ReadText209()
        {
            return StringTable.TextEncoding.GetString(Blob, 26380, 72);
        }

        internal static string ReadText210()
        {
            return StringTable.TextEncoding.GetString(Blob, 5300, 36);
        }

        internal static string ReadText211()
        {
            return StringTable.TextEncoding.GetString(Blob, 278, 2);
        }

        internal static string ReadText212()
        {
            return StringTable.TextEncoding.GetString(Blob, 11544, 40);
        }

        internal static string ReadText213()
        {
            return StringTable.TextEncoding.GetString(Blob, 14542, 24);
        }

        internal static string ReadText214()
        {
            return StringTable.TextEncoding.GetString(Blob, 13898, 36);
        }

        internal static string ReadText215()
        {
            return StringTable.TextEncoding.GetString(Blob, 13230, 24);
        }

        internal static string ReadText216()
        {
            return StringTable.TextEncoding.GetString(Blob, 12596, 60);
        }

        internal static string ReadText217()
        {
            return StringTable.TextEncoding.GetString(Blob, 1790, 18);
        }

        internal static string ReadText218()
        {
            return StringTable.TextEncoding.GetString(Blob, 500, 4);
        }

        internal static string ReadText219()
        {
            return StringTable.TextEncoding.GetString(Blob, 15736, 10);
        }

        /// <summary>
        /// Covers 16896 to 16925, the last of ReadText325 (16840–16873), ReadText350 (16874–16895)
        /// and this one.
        /// </summary>
        internal static string ReadText220()
        {
            return StringTable.TextEncoding.GetString(Blob, 16896, 30);
        }

        internal static string ReadText221()
        {
            return StringTable.TextEncoding.GetString(Blob, 15576, 42);
        }

        internal static string ReadText222()
        {
            return StringTable.TextEncoding.GetString(Blob, 15618, 34);
        }

        internal static string ReadText223()
        {
            return StringTable.TextEncoding.GetString(Blob, 16568, 44);
        }

        internal static string ReadText224()
        {
            return StringTable.TextEncoding.GetString(Blob, 27520, 42);
        }

        internal static string ReadText225()
        {
            return StringTable.TextEncoding.GetString(Blob, 16772, 20);
        }

        /// <summary>
        /// Middle of ReadText208 (27710–27771), this slice (27772–27793) and ReadText190
        /// (27794–27859).
        /// </summary>
        internal static string ReadText226()
        {
            return StringTable.TextEncoding.GetString(Blob, 27772, 22);
        }

        internal static string ReadText227()
        {
            return StringTable.TextEncoding.GetString(Blob, 17192, 30);
        }

        internal static string ReadText228()
        {
            return StringTable.TextEncoding.GetString(Blob, 19506, 36);
        }

        internal static string ReadText229()
        {
            return StringTable.TextEncoding.GetString(Blob, 17700, 14);
        }

        internal static string ReadText230()
        {
            return StringTable.TextEncoding.GetString(Blob, 18566, 50);
        }

        internal static string ReadText231()
        {
            return StringTable.TextEncoding.GetString(Blob, 18860, 20);
        }

        /// <summary>
        /// Covers 2516 to 2643. ReadText233 reads the final 10 bytes, from 2634. ReadText363 ends
        /// at 2515 and ReadText362 starts at 2644, so this range is bounded on both sides.
        /// </summary>
        internal static string ReadText232()
        {
            return StringTable.TextEncoding.GetString(Blob, 2516, 128);
        }

        internal static string ReadText233()
        {
            return StringTable.TextEncoding.GetString(Blob, 2634, 10);
        }

        internal static string ReadText234()
        {
            return StringTable.TextEncoding.GetString(Blob, 22878, 44);
        }

        internal static string ReadText235()
        {
            return StringTable.TextEncoding.GetString(Blob, 22460, 48);
        }

        internal static string ReadText236()
        {
            return StringTable.TextEncoding.GetString(Blob, 22978, 30);
        }

        internal static string ReadText237()
        {
            return StringTable.TextEncoding.GetString(Blob, 11166, 10);
        }

        internal static string ReadText238()
        {
            return StringTable.TextEncoding.GetString(Blob, 25840, 60);
        }

        internal static string ReadText239()
        {
            return StringTable.TextEncoding.GetString(Blob, 26452, 154);
        }

        internal static string ReadText240()
        {
            return StringTable.TextEncoding.GetString(Blob, 27438, 38);
        }

        internal static string ReadText241()
        {
            return StringTable.TextEncoding.GetString(Blob, 11022, 24);
        }

        internal static string ReadText242()
        {
            return StringTable.TextEncoding.GetString(Blob, 29682, 48);
        }

        internal static string ReadText243()
        {
            return StringTable.TextEncoding.GetString(Blob, 28716, 54);
        }

        internal static string ReadText244()
        {
            return StringTable.TextEncoding.GetString(Blob, 24576, 30);
        }

        /// <summary>
        /// Covers 32320 to 32357. ReadText205 (32358, 66) continues directly after it.
        /// </summary>
        internal static string ReadText245()
        {
            return StringTable.TextEncoding.GetString(Blob, 32320, 38);
        }

        internal static string ReadText246()
        {
            return StringTable.TextEncoding.GetString(Blob, 24898, 38);
        }

        internal static string ReadText247()
        {
            return StringTable.TextEncoding.GetString(Blob, 34380, 142);
        }

        internal static string ReadText248()
        {
            return StringTable.TextEncoding.GetString(Blob, 2028, 2);
        }

        internal static string ReadText249()
        {
            return StringTable.TextEncoding.GetString(Blob, 12116, 2);
        }

        /// <summary>
        /// At 338 bytes (31176–31513), the second-largest count in this class.
        /// </summary>
        internal static string ReadText250()
        {
            return StringTable.TextEncoding.GetString(Blob, 31176, 338);
        }

        internal static string ReadText251()
        {
            return StringTable.TextEncoding.GetString(Blob, 16314, 20);
        }

        internal static string ReadText252()
        {
            return StringTable.TextEncoding.GetString(Blob, 15892, 32);
        }

        internal static string ReadText253()
        {
            return StringTable.TextEncoding.GetString(Blob, 24036, 22);
        }

        internal static string ReadText254()
        {
            return StringTable.TextEncoding.GetString(Blob, 14894, 16);
        }

        /// <summary>
        /// Reads 428 bytes, from 23736 through 24163, the largest count used by any accessor here.
        /// </summary>
        internal static string ReadText255()
        {
            return StringTable.TextEncoding.GetString(Blob, 23736, 428);
        }

        internal static string ReadText256()
        {
            return StringTable.TextEncoding.GetString(Blob, 31010, 38);
        }

        /// <summary>
        /// Covers 30966 to 31009. ReadText256 (31010, 38) starts at the next byte.
        /// </summary>
        internal static string ReadText257()
        {
            return StringTable.TextEncoding.GetString(Blob, 30966, 44);
        }

        internal static string ReadText258()
        {
            return StringTable.TextEncoding.GetString(Blob, 1108, 32);
        }

        internal static string ReadText259()
        {
            return StringTable.TextEncoding.GetString(Blob, 33658, 112);
        }

        internal static string ReadText260()
        {
            return StringTable.TextEncoding.GetString(Blob, 2676, 88);
        }

        internal static string ReadText261()
        {
            return StringTable.TextEncoding.GetString(Blob, 27476, 34);
        }

        internal static string ReadText262()
        {
            return StringTable.TextEncoding.GetString(Blob, 32964, 86);
        }

        internal static string ReadText263()
        {
            return StringTable.TextEncoding.GetString(Blob, 35060, 66);
        }

        /// <summary>
        /// Covers 25470 to 25545, with ReadText418 (25546, 38) right after.
        /// </summary>
        internal static string ReadText264()
        {
            return StringTable.TextEncoding.GetString(Blob, 25470, 76);
        }

        internal static string ReadText265()
        {
            return StringTable.TextEncoding.GetString(Blob, 3710, 32);
        }

        internal static string ReadText266()
        {
            return StringTable.TextEncoding.GetString(Blob, 948, 34);
        }

        internal static string ReadText267()
        {
            return StringTable.TextEncoding.GetString(Blob, 25810, 22);
        }

        /// <summary>
        /// Covers 25234 to 25333. ReadText087 (25334, 50) follows without a gap.
        /// </summary>
        internal static string ReadText268()
        {
            return StringTable.TextEncoding.GetString(Blob, 25234, 100);
        }

        internal static string ReadText269()
        {
            return StringTable.TextEncoding.GetString(Blob, 19728, 62);
        }

        internal static string ReadText270()
        {
            return StringTable.TextEncoding.GetString(Blob, 2020, 60);
        }

        internal static string ReadText271()
        {
            return StringTable.TextEncoding.GetString(Blob, 9894, 8);
        }

        internal static string ReadText272()
        {
            return StringTable.TextEncoding.GetString(Blob, 9908, 66);
        }

        internal static string ReadText273()
        {
            return StringTable.TextEncoding.GetString(Blob, 21770, 250);
        }

        internal static string ReadText274()
        {
            return StringTable.TextEncoding.GetString(Blob, 948, 94);
        }

        internal static string ReadText275()
        {
            return StringTable.TextEncoding.GetString(Blob, 35476, 78);
        }

        internal static string ReadText276()
        {
            return StringTable.TextEncoding.GetString(Blob, 4504, 36);
        }

        internal static string ReadText277()
        {
            return StringTable.TextEncoding.GetString(Blob, 6090, 22);
        }

        internal static string ReadText278()
        {
            return StringTable.TextEncoding.GetString(Blob, 21284, 78);
        }

        internal static string ReadText279()
        {
            return StringTable.TextEncoding.GetString(Blob, 6886, 34);
        }

        internal static string ReadText280()
        {
            return StringTable.TextEncoding.GetString(Blob, 5598, 24);
        }

        internal static string ReadText281()
        {
            return StringTable.TextEncoding.GetString(Blob, 19118, 80);
        }

        internal static string ReadText282()
        {
            return StringTable.TextEncoding.GetString(Blob, 8708, 24);
        }

        /// <summary>
        /// Covers 6666 to 6693. ReadText284 reads the same start with 10 more bytes, through 6703.
        /// </summary>
        internal static string ReadText283()
        {
            return StringTable.TextEncoding.GetString(Blob, 6666, 28);
        }

        internal static string ReadText284()
        {
            return StringTable.TextEncoding.GetString(Blob, 6666, 38);
        }

        internal static string ReadText285()
        {
            return StringTable.TextEncoding.GetString(Blob, 35244, 42);
        }

        internal static string ReadText286()
        {
            return StringTable.TextEncoding.GetString(Blob, 30720, 40);
        }

        internal static string ReadText287()
        {
            return StringTable.TextEncoding.GetString(Blob, 8934, 40);
        }

        internal static string ReadText288()
        {
            return StringTable.TextEncoding.GetString(Blob, 7712, 42);
        }

        internal static string ReadText289()
        {
            return StringTable.TextEncoding.GetString(Blob, 10038, 14);
        }

        internal static string ReadText290()
        {
            return StringTable.TextEncoding.GetString(Blob, 1256, 20);
        }

        internal static string ReadText291()
        {
            return StringTable.TextEncoding.GetString(Blob, 674, 12);
        }

        internal static string ReadText292()
        {
            return StringTable.TextEncoding.GetString(Blob, 854, 12);
        }

        /// <summary>
        /// Covers 6704 to 6717. ReadText303 reads the same start through 6723, 6 bytes further.
        /// </summary>
        internal static string ReadText293()
        {
            return StringTable.TextEncoding.GetString(Blob, 6704, 14);
        }

        internal static string ReadText294()
        {
            return StringTable.TextEncoding.GetString(Blob, 504, 34);
        }

        /// <summary>
        /// Covers 56 to 81, right after ReadText143 ends at 55. ReadText296 reads its first 20
        /// bytes, and ReadText179 (72–75) lies inside both.
        /// </summary>
        internal static string ReadText295()
        {
            return StringTable.TextEncoding.GetString(Blob, 56, 26);
        }
        
        internal static string ReadText296()
        {
            return StringTable.TextEncoding.GetString(Blob, 56, 20);
        }

        internal static string ReadText297()
        {
            return StringTable.TextEncoding.GetString(Blob, 26138, 30);
        }

        internal static string ReadText298()
        {
            return StringTable.TextEncoding.GetString(Blob, 8414, 36);
        }

        internal static string ReadText299()
        {
            return StringTable.TextEncoding.GetString(Blob, 35672, 26);
        }

        internal static string ReadText300()
        {
            return StringTable.TextEncoding.GetString(Blob, 23706, 30);
        }

        internal static string ReadText301()
        {
            return StringTable.TextEncoding.GetString(Blob, 23008, 34);
        }

        internal static string ReadText302()
        {
            return StringTable.TextEncoding.GetString(Blob, 9592, 72);
        }

        internal static string ReadText303()
        {
            return StringTable.TextEncoding.GetString(Blob, 6704, 20);
        }

        internal static string ReadText304()
        {
            return StringTable.TextEncoding.GetString(Blob, 4402, 28);
        }

        /// <summary>
        /// Covers 25900 to 25953, after ReadText238 (25840–25899). ReadText395 and ReadText397 both
        /// start at 25954. ReadText122 begins at 25984, exactly where ReadText397 ends.
        /// </summary>
        internal static string ReadText305()
        {
            return StringTable.TextEncoding.GetString(Blob, 25900, 54);
        }

        internal static string ReadText306()
        {
            return StringTable.TextEncoding.GetString(Blob, 33492, 18);
        }

        internal static string ReadText307()
        {
            return StringTable.TextEncoding.GetString(Blob, 10246, 44);
        }

        internal static string ReadText308()
        {
            return StringTable.TextEncoding.GetString(Blob, 17492, 74);
        }

        internal static string ReadText309()
        {
            return StringTable.TextEncoding.GetString(Blob, 19542, 22);
        }

        internal static string ReadText310()
        {
            return StringTable.TextEncoding.GetString(Blob, 13672, 32);
        }

        internal static string ReadText311()
        {
            return StringTable.TextEncoding.GetString(Blob, 2788, 76);
        }

        internal static string ReadText312()
        {
            return StringTable.TextEncoding.GetString(Blob, 4632, 32);
        }

        internal static string ReadText313()
        {
            return StringTable.TextEncoding.GetString(Blob, 9782, 84);
        }

        internal static string ReadText314()
        {
            return StringTable.TextEncoding.GetString(Blob, 20660, 68);
        }

        internal static string ReadText315()
        {
            return StringTable.TextEncoding.GetString(Blob, 402, 24);
        }

        internal static string ReadText316()
        {
            return StringTable.TextEncoding.GetString(Blob, 12858, 70);
        }

        internal static string ReadText317()
        {
            return StringTable.TextEncoding.GetString(Blob, 11584, 84);
        }

        internal static string ReadText318()
        {
            return StringTable.TextEncoding.GetString(Blob, 13620, 34);
        }

        internal static string ReadText319()
        {
            return StringTable.TextEncoding.GetString(Blob, 15398, 28);
        }

        /// <summary>
        /// Starts a run: this slice (19442–19505), ReadText228 (19506–19541) and ReadText309
        /// (19542–19563).
        /// </summary>
        internal static string ReadText320()
        {
            return StringTable.TextEncoding.GetString(Blob, 19442, 64);
        }

        /// <summary>
        /// First of ReadText321 (14848–14893), ReadText254 (14894–14909) and ReadText380
        /// (14910–14955), which abut in order.
        /// </summary>
        internal static string ReadText321()
        {
            return StringTable.TextEncoding.GetString(Blob, 14848, 46);
        }

        internal static string ReadText322()
        {
            return StringTable.TextEncoding.GetString(Blob, 4452, 20);
        }

        internal static string ReadText323()
        {
            return StringTable.TextEncoding.GetString(Blob, 16158, 38);
        }

        internal static string ReadText324()
        {
            return StringTable.TextEncoding.GetString(Blob, 9008, 16);
        }

        internal static string ReadText325()
        {
            return StringTable.TextEncoding.GetString(Blob, 16840, 34);
        }

        internal static string ReadText326()
        {
            return StringTable.TextEncoding.GetString(Blob, 19870, 24);
        }

        internal static string ReadText327()
        {
            return StringTable.TextEncoding.GetString(Blob, 18450, 64);
        }

        internal static string ReadText328()
        {
            return StringTable.TextEncoding.GetString(Blob, 10506, 30);
        }

        internal static string ReadText329()
        {
            return StringTable.TextEncoding.GetString(Blob, 14326, 78);
        }

        internal static string ReadText330()
        {
            return StringTable.TextEncoding.GetString(Blob, 34036, 78);
        }

        internal static string ReadText331()
        {
            return StringTable.TextEncoding.GetString(Blob, 11068, 28);
        }

        internal static string ReadText332()
        {
            return StringTable.TextEncoding.GetString(Blob, 15144, 30);
        }

        internal static string ReadText333()
        {
            return StringTable.TextEncoding.GetString(Blob, 21208, 36);
        }

        internal static string ReadText334()
        {
            return StringTable.TextEncoding.GetString(Blob, 22716, 18);
        }

        internal static string ReadText335()
        {
            return StringTable.TextEncoding.GetString(Blob, 23072, 18);
        }

        internal static string ReadText336()
        {
            return StringTable.TextEncoding.GetString(Blob, 31826, 18);
        }

        internal static string ReadText337()
        {
            return StringTable.TextEncoding.GetString(Blob, 29644, 38);
        }

        internal static string ReadText338()
        {
            return StringTable.TextEncoding.GetString(Blob, 22440, 20);
        }

        internal static string ReadText339()
        {
            return StringTable.TextEncoding.GetString(Blob, 15196, 24);
        }

        /// <summary>
        /// Covers 25040 to 25121. ReadText342 reads its last 38 bytes (25084–25121), and
        /// ReadText343 reads the first 24 of those.
        /// </summary>
        internal static string ReadText340()
        {
            return StringTable.TextEncoding.GetString(Blob, 25040, 82);
        }

        internal static string ReadText341()
        {
            return StringTable.TextEncoding.GetString(Blob, 7252, 52);
        }

        internal static string ReadText342()
        {
            return StringTable.TextEncoding.GetString(Blob, 25084, 38);
        }

        /// <summary>
        /// Covers 25084 to 25107, a leading part of ReadText342's range, which in turn is the tail
        /// of ReadText340.
        /// </summary>
        internal static string ReadText343()
        {
            return StringTable.TextEncoding.GetString(Blob, 25084, 24);
        }

        internal static string ReadText344()
        {
            return StringTable.TextEncoding.GetString(Blob, 29174, 32);
        }

        internal static string ReadText345()
        {
            return StringTable.TextEncoding.GetString(Blob, 27198, 104);
        }

        internal static string ReadText346()
        {
            return StringTable.TextEncoding.GetString(Blob, 27966, 46);
        }

        internal static string ReadText347()
        {
            return StringTable.TextEncoding.GetString(Blob, 32008, 132);
        }

        internal static string ReadText348()
        {
            return StringTable.TextEncoding.GetString(Blob, 28676, 40);
        }

        internal static string ReadText349()
        {
            return StringTable.TextEncoding.GetString(Blob, 19210, 24);
        }

        internal static string ReadText350()
        {
            return StringTable.TextEncoding.GetString(Blob, 16874, 22);
        }

        /// <summary>
        /// Covers 33996 to 34035. ReadText330 (34036, 78) starts immediately after.
        /// </summary>
        internal static string ReadText351()
        {
            return StringTable.TextEncoding.GetString(Blob, 33996, 40);
        }

        internal static string ReadText352()
        {
            return StringTable.TextEncoding.GetString(Blob, 30346, 22);
        }

        internal static string ReadText353()
        {
            return StringTable.TextEncoding.GetString(Blob, 23148, 114);
        }

        internal static string ReadText354()
        {
            return StringTable.TextEncoding.GetString(Blob, 20788, 72);
        }

        internal static string ReadText355()
        {
            return StringTable.TextEncoding.GetString(Blob, 19346, 72);
        }

        /// <summary>
        /// Covers 4878 to 4939. ReadText198 (4940, 72) begins at the next index.
        /// </summary>
        internal static string ReadText356()
        {
            return StringTable.TextEncoding.GetString(Blob, 4878, 62);
        }

        internal static string ReadText357()
        {
            return StringTable.TextEncoding.GetString(Blob, 16204, 62);
        }

        internal static string ReadText358()
        {
            return StringTable.TextEncoding.GetString(Blob, 31728, 32);
        }

        internal static string ReadText359()
        {
            return StringTable.TextEncoding.GetString(Blob, 15948, 38);
        }

        internal static string ReadText360()
        {
            return StringTable.TextEncoding.GetString(Blob, 33098, 46);
        }

        internal static string ReadText361()
        {
            return StringTable.TextEncoding.GetString(Blob, 4664, 66);
        }

        internal static string ReadText362()
        {
            return StringTable.TextEncoding.GetString(Blob, 2644, 18);
        }
        
        internal static string ReadText363()
        {
            return StringTable.TextEncoding.GetString(Blob, 2468, 48);
        }

        /// <summary>
        /// First of ReadText364 (5554–5597), ReadText280 (5598–5621) and ReadText403 (5622–5657),
        /// with no gaps between them.
        /// </summary>
        internal static string ReadText364()
        {
            return StringTable.TextEncoding.GetString(Blob, 5554, 44);
        }

        internal static string ReadText365()
        {
            return StringTable.TextEncoding.GetString(Blob, 116, 2);
        }

        internal static string ReadText366()
        {
            return StringTable.TextEncoding.GetString(Blob, 686, 8);
        }

        internal static string ReadText367()
        {
            return StringTable.TextEncoding.GetString(Blob, 23390, 64);
        }

        internal static string ReadText368()
        {
            return StringTable.TextEncoding.GetString(Blob, 8124, 98);
        }

        internal static string ReadText369()
        {
            return StringTable.TextEncoding.GetString(Blob, 27312, 46);
        }

        internal static string ReadText370()
        {
            return StringTable.TextEncoding.GetString(Blob, 22050, 70);
        }

        internal static string ReadText371()
        {
            return StringTable.TextEncoding.GetString(Blob, 10588, 120);
        }

        internal static string ReadText372()
        {
            return StringTable.TextEncoding.GetString(Blob, 26116, 22);
        }

        internal static string ReadText373()
        {
            return StringTable.TextEncoding.GetString(Blob, 8308, 60);
        }

        internal static string ReadText374()
        {
            return StringTable.TextEncoding.GetString(Blob, 7394, 36);
        }

        internal static string ReadText375()
        {
            return StringTable.TextEncoding.GetString(Blob, 13266, 20);
        }

        internal static string ReadText376()
        {
            return StringTable.TextEncoding.GetString(Blob, 12778, 56);
        }

        internal static string ReadText377()
        {
            return StringTable.TextEncoding.GetString(Blob, 11926, 48);
        }

        internal static string ReadText378()
        {
            return StringTable.TextEncoding.GetString(Blob, 18322, 36);
        }

        /// <summary>
        /// Middle of ReadText318 (13620–13653), this slice (13654–13671) and ReadText310
        /// (13672–13703).
        /// </summary>
        internal static string ReadText379()
        {
            return StringTable.TextEncoding.GetString(Blob, 13654, 18);
        }

        internal static string ReadText380()
        {
            return StringTable.TextEncoding.GetString(Blob, 14910, 46);
        }

        internal static string ReadText381()
        {
            return StringTable.TextEncoding.GetString(Blob, 15746, 48);
        }

        internal static string ReadText382()
        {
            return StringTable.TextEncoding.GetString(Blob, 16670, 12);
        }

        internal static string ReadText383()
        {
            return StringTable.TextEncoding.GetString(Blob, 16486, 38);
        }

        internal static string ReadText384()
        {
            return StringTable.TextEncoding.GetString(Blob, 17222, 22);
        }

        /// <summary>
        /// Covers 4540 to 4549. ReadText387 reads from the same start for 24 bytes. ReadText276
        /// (4504, 36) ends at 4539.
        /// </summary>
        internal static string ReadText385()
        {
            return StringTable.TextEncoding.GetString(Blob, 4540, 10);
        }

        internal static string ReadText386()
        {
            return StringTable.TextEncoding.GetString(Blob, 22586, 20);
        }

        internal static string ReadText387()
        {
            return StringTable.TextEncoding.GetString(Blob, 4540, 24);
        }

        /// <summary>
        /// Covers 3892 to 4135. ReadText398 (4090–4099), ReadText097 (4102–4103) and ReadText399
        /// (4104–4127) all sit inside it, so edits in 4090 to 4127 change up to two results.
        /// </summary>
        internal static string ReadText388()
        {
            return StringTable.TextEncoding.GetString(Blob, 3892, 244);
        }

        internal static string ReadText389()
        {
            return StringTable.TextEncoding.GetString(Blob, 34822, 16);
        }

        internal static string ReadText390()
        {
            return StringTable.TextEncoding.GetString(Blob, 17280, 208);
        }

        internal static string ReadText391()
        {
            return StringTable.TextEncoding.GetString(Blob, 29974, 90);
        }

        /// <summary>
        /// Covers 10468 to 10477. ReadText394 reads the same start through 10489.
        /// </summary>
        internal static string ReadText392()
        {
            return StringTable.TextEncoding.GetString(Blob, 10468, 10);
        }

        internal static string ReadText393()
        {
            return StringTable.TextEncoding.GetString(Blob, 28114, 32);
        }

        internal static string ReadText394()
        {
            return StringTable.TextEncoding.GetString(Blob, 10468, 22);
        }

        internal static string ReadText395()
        {
            return StringTable.TextEncoding.GetString(Blob, 25954, 14);
        }

        internal static string ReadText396()
        {
            return StringTable.TextEncoding.GetString(Blob, 26864, 40);
        }

        /// <summary>
        /// Covers 25954 to 25983. ReadText395 reads its first 14 bytes, and ReadText122 starts at
        /// 25984.
        /// </summary>
        internal static string ReadText397()
        {
            return StringTable.TextEncoding.GetString(Blob, 25954, 30);
        }

        internal static string ReadText398()
        {
            return StringTable.TextEncoding.GetString(Blob, 4090, 10);
        }

        internal static string ReadText399()
        {
            return StringTable.TextEncoding.GetString(Blob, 4104, 24);
        }

        internal static string ReadText400()
        {
            return StringTable.TextEncoding.GetString(Blob, 24696, 38);
        }

        internal static string ReadText401()
        {
            return StringTable.TextEncoding.GetString(Blob, 23642, 64);
        }

        /// <summary>
        /// Covers 22402 to 22429, directly after ReadText167 (22372 + 30 = 22402). ReadText338,
        /// ReadText235 and ReadText111 then run contiguously from 22440 to 22533.
        /// </summary>
        internal static string ReadText402()
        {
            return StringTable.TextEncoding.GetString(Blob, 22402, 28);
        }

        internal static string ReadText403()
        {
            return StringTable.TextEncoding.GetString(Blob, 5622, 36);
        }

        /// <summary>
        /// Covers 7986 to 8025. ReadText083 (8026, 36) follows immediately.
        /// </summary>
        internal static string ReadText404()
        {
            return StringTable.TextEncoding.GetString(Blob, 7986, 40);
        }

        internal static string ReadText405()
        {
            return StringTable.TextEncoding.GetString(Blob, 20984, 78);
        }

        internal static string ReadText406()
        {
            return StringTable.TextEncoding.GetString(Blob, 2958, 4);
        }

        internal static string ReadText407()
        {
            return StringTable.TextEncoding.GetString(Blob, 19936, 78);
        }

        internal static string ReadText408()
        {
            return StringTable.TextEncoding.GetString(Blob, 18760, 14);
        }

        internal static string ReadText409()
        {
            return StringTable.TextEncoding.GetString(Blob, 866, 60);
        }

        internal static string ReadText410()
        {
            return StringTable.TextEncoding.GetString(Blob, 5926, 40);
        }

        internal static string ReadText411()
        {
            return StringTable.TextEncoding.GetString(Blob, 7092, 92);
        }

        internal static string ReadText412()
        {
            return StringTable.TextEncoding.GetString(Blob, 5358, 94);
        }

        internal static string ReadText413()
        {
            return StringTable.TextEncoding.GetString(Blob, 3306, 196);
        }

        internal static string ReadText414()
        {
            return StringTable.TextEncoding.GetString(Blob, 33420, 32);
        }

        internal static string ReadText415()
        {
            return StringTable.TextEncoding.GetString(Blob, 31574, 26);
        }

        internal static string ReadText416()
        {
            return StringTable.TextEncoding.GetString(Blob, 838, 16);
        }

        internal static string ReadText417()
        {
            return StringTable.TextEncoding.GetString(Blob, 8450, 72);
        }

        internal static string ReadText418()
        {
            return StringTable.TextEncoding.GetString(Blob, 25546, 38);
        }

        internal static string ReadText419()
        {
            return StringTable.TextEncoding.GetString(Blob, 7578, 12);
        }

        /// <summary>
        /// Covers 7304 to 7319, right after ReadText341 (7252 + 52 = 7304).
        /// </summary>
        internal static string ReadText420()
        {
            return StringTable.TextEncoding.GetString(Blob, 7304, 16);
        }

        /// <summary>
        /// Covers 1150 to 1163 and closes the run begun by ReadText258 and ReadText139. The next
        /// range read by any accessor starts at 1256 (ReadText290).
        /// </summary>
        internal static string ReadText421()
        {
            return StringTable.TextEncoding.GetString(Blob, 1150, 14);
        }
    }
}
