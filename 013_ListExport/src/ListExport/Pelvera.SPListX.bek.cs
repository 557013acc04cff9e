/*
 * Turns fixed slices of one shared byte array into strings. Each parameterless static method
 * passes a hard-coded start offset and byte count, together with Bytes, to TextEncoding.GetString
 * and returns whatever that decodes. No method stores anything, so every call decodes its bytes
 * again. Many slices share bytes: some start at the same offset with different counts, some lie
 * inside longer ones, and many end exactly where another begins. Moving, growing or shrinking any
 * run of bytes in Bytes therefore means rechecking every method whose range touches it. Every
 * offset and count in the class is even, and the furthest read ends at byte 47082.
 */
namespace ListExport {
    
    
    internal sealed partial class StringTable {
        
        /// <summary>
        /// The numeric suffixes follow no order in Bytes. This slice spans 9892 up to 9898 (9892 +
        /// 6), which is exactly where ReadText211 begins. So shifting this boundary by even one
        /// position changes both strings.
        /// </summary>
        internal static string ReadText001() {
            // The offset and count here are both even, as they are in every method of the class.
            // If TextEncoding uses two bytes per character, an odd offset or count would split a
            // character and misread all text after it.
            return TextEncoding.GetString(Bytes, 9892, 6);
        }
        
        /// <summary>
        /// This slice runs from 43944 to 43964 (43944 + 20), far from ReadText001 at 9892. Adjacent
        /// method names give no hint of where their slices lie in Bytes.
        /// </summary>
        internal static string ReadText002() {
            return TextEncoding.GetString(Bytes, 43944, 20);
        }
        
        internal static string ReadText003() {
            return TextEncoding.GetString(Bytes, 28238, 66);
        }
        
        internal static string ReadText004() {
            return TextEncoding.GetString(Bytes, 17090, 26);
        }
        
        internal static string ReadText005() {
            return TextEncoding.GetString(Bytes, 33480, 22);
        }
        
        /// <summary>
        /// ReadText006 and ReadText007 both start at 32432. This one takes 32 bytes (up to 32464),
        /// and ReadText007 takes 48 (up to 32480). This slice is therefore the leading part of the
        /// longer one, and changing the bytes at the start changes both results.
        /// </summary>
        internal static string ReadText006() {
            return TextEncoding.GetString(Bytes, 32432, 32);
        }
        
        /// <summary>
        /// This slice shares its start with ReadText006 but runs 16 bytes further, to 32480.
        /// Editing any of the first 32 bytes also alters ReadText006.
        /// </summary>
        internal static string ReadText007() {
            return TextEncoding.GetString(Bytes, 32432, 48);
        }
        
        internal static string ReadText008() {
            return TextEncoding.GetString(Bytes, 6570, 104);
        }
        
        internal static string ReadText009() {
            return TextEncoding.GetString(Bytes, 4538, 74);
        }
        
        internal static string ReadText010() {
            return TextEncoding.GetString(Bytes, 30860, 88);
        }
        
        /// <summary>
        /// This is the middle of five back-to-back slices: ReadText329 (7030 to 7066), ReadText069
        /// (7066 to 7102), this one (7102 to 7138), ReadText103 (7138 to 7154) and ReadText214
        /// (7154 to 7172). No bytes lie between them, so resizing one means shifting the offsets of
        /// the ones after it.
        /// </summary>
        internal static string ReadText011() {
            return TextEncoding.GetString(Bytes, 7102, 36);
        }
        
        internal static string ReadText012() {
            return TextEncoding.GetString(Bytes, 18662, 96);
        }
        
        internal static string ReadText013() {
            return TextEncoding.GetString(Bytes, 2974, 74);
        }
        
        internal static string ReadText014() {
            return TextEncoding.GetString(Bytes, 39900, 72);
        }
        
        /// <summary>
        /// This slice covers 372 up to 432 (372 + 60). ReadText021 starts 24 bytes in, at 396, and
        /// ends at the same 432, so it is this string's tail. ReadText175 then begins at exactly
        /// 432.
        /// </summary>
        internal static string ReadText015() {
            return TextEncoding.GetString(Bytes, 372, 60);
        }
        
        internal static string ReadText016() {
            return TextEncoding.GetString(Bytes, 45974, 34);
        }
        
        internal static string ReadText017() {
            return TextEncoding.GetString(Bytes, 32736, 40);
        }
        
        internal static string ReadText018() {
            return TextEncoding.GetString(Bytes, 7538, 112);
        }
        
        internal static string ReadText019() {
            return TextEncoding.GetString(Bytes, 43572, 52);
        }
        
        internal static string ReadText020() {
            return TextEncoding.GetString(Bytes, 8752, 90);
        }
        
        /// <summary>
        /// This slice is the last 36 bytes of ReadText015 (396 + 36 = 432, the same end). A change
        /// in this range alters both strings.
        /// </summary>
        internal static string ReadText021() {
            return TextEncoding.GetString(Bytes, 396, 36);
        }
        
        internal static string ReadText022() {
            return TextEncoding.GetString(Bytes, 9606, 82);
        }
        
        internal static string ReadText023() {
            return TextEncoding.GetString(Bytes, 7426, 38);
        }
        
        /// <summary>
        /// This slice spans 2652 to 2736. ReadText036 (2698 + 38 = 2736) is its tail. The next read
        /// after it, ReadText426, starts at 2752, which leaves a 16-byte gap that no method here
        /// reads.
        /// </summary>
        internal static string ReadText024() {
            return TextEncoding.GetString(Bytes, 2652, 84);
        }
        
        /// <summary>
        /// A count of 2 is the smallest in the class. ReadText116, ReadText164, ReadText172 and
        /// ReadText216 also read just 2 bytes.
        /// </summary>
        internal static string ReadText025() {
            return TextEncoding.GetString(Bytes, 13094, 2);
        }
        
        internal static string ReadText026() {
            return TextEncoding.GetString(Bytes, 25358, 4);
        }
        
        internal static string ReadText027() {
            return TextEncoding.GetString(Bytes, 25136, 56);
        }
        
        internal static string ReadText028() {
            return TextEncoding.GetString(Bytes, 23482, 68);
        }
        
        internal static string ReadText029() {
            return TextEncoding.GetString(Bytes, 29674, 78);
        }
        
        internal static string ReadText030() {
            return TextEncoding.GetString(Bytes, 27450, 238);
        }
        
        internal static string ReadText031() {
            return TextEncoding.GetString(Bytes, 14474, 120);
        }
        
        internal static string ReadText032() {
            return TextEncoding.GetString(Bytes, 21342, 58);
        }
        
        internal static string ReadText033() {
            return TextEncoding.GetString(Bytes, 17576, 80);
        }
        
        internal static string ReadText034() {
            return TextEncoding.GetString(Bytes, 21836, 88);
        }
        
        internal static string ReadText035() {
            return TextEncoding.GetString(Bytes, 41664, 32);
        }
        
        /// <summary>
        /// This slice sits wholly inside ReadText024 and shares its end at 2736. It starts 46 bytes
        /// later, at 2698.
        /// </summary>
        internal static string ReadText036() {
            return TextEncoding.GetString(Bytes, 2698, 38);
        }
        
        internal static string ReadText037() {
            return TextEncoding.GetString(Bytes, 2490, 10);
        }
        
        internal static string ReadText038() {
            return TextEncoding.GetString(Bytes, 16364, 16);
        }
        
        internal static string ReadText039() {
            return TextEncoding.GetString(Bytes, 2876, 20);
        }
        
        internal static string ReadText040() {
            return TextEncoding.GetString(Bytes, 21924, 32);
        }
        
        internal static string ReadText041() {
            return TextEncoding.GetString(Bytes, 21034, 54);
        }
        
        internal static string ReadText042() {
            return TextEncoding.GetString(Bytes, 20000, 72);
        }
        
        internal static string ReadText043() {
            return TextEncoding.GetString(Bytes, 16268, 68);
        }
        
        internal static string ReadText044() {
            return TextEncoding.GetString(Bytes, 16602, 76);
        }
        
        internal static string ReadText045() {
            return TextEncoding.GetString(Bytes, 22786, 168);
        }
        
        internal static string ReadText046() {
            return TextEncoding.GetString(Bytes, 44992, 166);
        }
        
        internal static string ReadText047() {
            return TextEncoding.GetString(Bytes, 26632, 160);
        }
        
        /// <summary>
        /// This slice spans 2488 to 2616 and contains three shorter slices: ReadText037 (2490 to
        /// 2500), ReadText107 (2524 to 2554) and ReadText108 (2572 to 2576). Editing inside this
        /// range can change up to four strings at once.
        /// </summary>
        internal static string ReadText048() {
            return TextEncoding.GetString(Bytes, 2488, 128);
        }
        
        internal static string ReadText049() {
            return TextEncoding.GetString(Bytes, 1934, 6);
        }
        
        internal static string ReadText050() {
            return TextEncoding.GetString(Bytes, 31108, 36);
        }
        
        internal static string ReadText051() {
            return TextEncoding.GetString(Bytes, 3404, 14);
        }
        
        internal static string ReadText052() {
            return TextEncoding.GetString(Bytes, 2860, 16);
        }
        
        internal static string ReadText053() {
            return TextEncoding.GetString(Bytes, 16444, 36);
        }
        
        internal static string ReadText054() {
            return TextEncoding.GetString(Bytes, 15564, 44);
        }
        
        internal static string ReadText055() {
            return TextEncoding.GetString(Bytes, 30520, 68);
        }
        
        /// <summary>
        /// ReadText056 and ReadText060 both start at 24432. This one stops at 24460 (24432 + 28),
        /// while ReadText060 runs on to 24530, so this slice is its prefix.
        /// </summary>
        internal static string ReadText056() {
            return TextEncoding.GetString(Bytes, 24432, 28);
        }
        
        internal static string ReadText057() {
            return TextEncoding.GetString(Bytes, 27844, 50);
        }
        
        internal static string ReadText058() {
            return TextEncoding.GetString(Bytes, 26402, 68);
        }
        
        /// <summary>
        /// This slice spans 9696 to 9722. ReadText369 takes only its first 4 bytes. ReadText380
        /// ends at 9696, where this starts, and ReadText272 begins at 9722, where this ends.
        /// </summary>
        internal static string ReadText059() {
            return TextEncoding.GetString(Bytes, 9696, 26);
        }
        
        /// <summary>
        /// This slice has the same start as ReadText056 but a count of 98, ending at 24530. Bytes
        /// 24432 to 24460 are read by both methods.
        /// </summary>
        internal static string ReadText060() {
            return TextEncoding.GetString(Bytes, 24432, 98);
        }
        
        internal static string ReadText061() {
            return TextEncoding.GetString(Bytes, 16678, 160);
        }
        
        internal static string ReadText062() {
            return TextEncoding.GetString(Bytes, 31750, 48);
        }
        
        internal static string ReadText063() {
            return TextEncoding.GetString(Bytes, 2140, 20);
        }
        
        internal static string ReadText064() {
            return TextEncoding.GetString(Bytes, 6064, 22);
        }
        
        internal static string ReadText065() {
            return TextEncoding.GetString(Bytes, 5592, 24);
        }
        
        internal static string ReadText066() {
            return TextEncoding.GetString(Bytes, 4922, 14);
        }
        
        internal static string ReadText067() {
            return TextEncoding.GetString(Bytes, 4422, 36);
        }
        
        internal static string ReadText068() {
            return TextEncoding.GetString(Bytes, 3654, 24);
        }
        
        internal static string ReadText069() {
            return TextEncoding.GetString(Bytes, 7066, 36);
        }
        
        internal static string ReadText070() {
            return TextEncoding.GetString(Bytes, 320, 6);
        }
        
        internal static string ReadText071() {
            return TextEncoding.GetString(Bytes, 28004, 42);
        }
        
        internal static string ReadText072() {
            return TextEncoding.GetString(Bytes, 32822, 28);
        }
        
        internal static string ReadText073() {
            return TextEncoding.GetString(Bytes, 36374, 88);
        }
        
        internal static string ReadText074() {
            return TextEncoding.GetString(Bytes, 39752, 32);
        }
        
        internal static string ReadText075() {
            return TextEncoding.GetString(Bytes, 34676, 58);
        }
        
        internal static string ReadText076() {
            return TextEncoding.GetString(Bytes, 39232, 74);
        }
        
        internal static string ReadText077() {
            return TextEncoding.GetString(Bytes, 1178, 32);
        }
        
        internal static string ReadText078() {
            return TextEncoding.GetString(Bytes, 37382, 60);
        }
        
        internal static string ReadText079() {
            return TextEncoding.GetString(Bytes, 44248, 22);
        }
        
        internal static string ReadText080() {
            return TextEncoding.GetString(Bytes, 37130, 26);
        }
        
        internal static string ReadText081() {
            return TextEncoding.GetString(Bytes, 35436, 14);
        }
        
        /// <summary>
        /// At 108 bytes, this slice spans 41888 to 41996. No other method here reads that range, so
        /// it can be changed without touching another string.
        /// </summary>
        internal static string ReadText082() {
            return TextEncoding.GetString(Bytes, 41888, 108);
        }
        
        internal static string ReadText083() {
            return TextEncoding.GetString(Bytes, 35450, 24);
        }
        
        internal static string ReadText084() {
            return TextEncoding.GetString(Bytes, 43756, 68);
        }
        
        internal static string ReadText085() {
            return TextEncoding.GetString(Bytes, 30310, 28);
        }
        
        internal static string ReadText086() {
            return TextEncoding.GetString(Bytes, 31182, 54);
        }
        
        internal static string ReadText087() {
            return TextEncoding.GetString(Bytes, 13618, 44);
        }
        
        internal static string ReadText088() {
            return TextEncoding.GetString(Bytes, 28790, 64);
        }
        
        /// <summary>
        /// Three methods start at 8842: this one takes 28 bytes, ReadText090 takes 98 and
        /// ReadText106 takes 18. The shorter ones are prefixes of ReadText090. ReadText020 (8752 +
        /// 90) ends exactly at 8842.
        /// </summary>
        internal static string ReadText089() {
            return TextEncoding.GetString(Bytes, 8842, 28);
        }
        
        /// <summary>
        /// This slice spans 8842 to 8940 and is followed without a gap by ReadText212 (8940 to
        /// 8984) and then ReadText124 (8984 to 8998).
        /// </summary>
        internal static string ReadText090() {
            return TextEncoding.GetString(Bytes, 8842, 98);
        }
        
        internal static string ReadText091() {
            return TextEncoding.GetString(Bytes, 18862, 70);
        }
        
        internal static string ReadText092() {
            return TextEncoding.GetString(Bytes, 19368, 16);
        }
        
        internal static string ReadText093() {
            return TextEncoding.GetString(Bytes, 21210, 74);
        }
        
        internal static string ReadText094() {
            return TextEncoding.GetString(Bytes, 25576, 108);
        }
        
        internal static string ReadText095() {
            return TextEncoding.GetString(Bytes, 23106, 34);
        }
        
        /// <summary>
        /// This slice, 9682 to 9694, straddles a boundary. ReadText022 ends at 9688 and ReadText380
        /// runs from 9688 to 9696. So its first 6 bytes are shared with ReadText022 and its last 6
        /// with ReadText380.
        /// </summary>
        internal static string ReadText096() {
            return TextEncoding.GetString(Bytes, 9682, 12);
        }
        
        internal static string ReadText097() {
            return TextEncoding.GetString(Bytes, 39306, 66);
        }
        
        internal static string ReadText098() {
            return TextEncoding.GetString(Bytes, 21700, 16);
        }
        
        internal static string ReadText099() {
            return TextEncoding.GetString(Bytes, 33858, 128);
        }
        
        internal static string ReadText100() {
            return TextEncoding.GetString(Bytes, 30790, 42);
        }
        
        /// <summary>
        /// This slice starts at 29432, right where ReadText183 (29428 + 4) ends, and runs to 29484.
        /// </summary>
        internal static string ReadText101() {
            return TextEncoding.GetString(Bytes, 29432, 52);
        }
        
        internal static string ReadText102() {
            return TextEncoding.GetString(Bytes, 28154, 84);
        }
        
        internal static string ReadText103() {
            return TextEncoding.GetString(Bytes, 7138, 16);
        }
        
        internal static string ReadText104() {
            return TextEncoding.GetString(Bytes, 37170, 140);
        }
        
        internal static string ReadText105() {
            return TextEncoding.GetString(Bytes, 40758, 72);
        }
        
        internal static string ReadText106() {
            return TextEncoding.GetString(Bytes, 8842, 18);
        }
        
        internal static string ReadText107() {
            return TextEncoding.GetString(Bytes, 2524, 30);
        }
        
        internal static string ReadText108() {
            return TextEncoding.GetString(Bytes, 2572, 4);
        }
        
        internal static string ReadText109() {
            return TextEncoding.GetString(Bytes, 17758, 70);
        }
        
        /// <summary>
        /// This slice begins a run of six slices with no gaps: this one (21146 to 21210),
        /// ReadText093 (to 21284), ReadText425 (to 21312), ReadText310 (to 21342), ReadText032 (to
        /// 21400) and ReadText313 (to 21562).
        /// </summary>
        internal static string ReadText110() {
            return TextEncoding.GetString(Bytes, 21146, 64);
        }
        
        internal static string ReadText111() {
            return TextEncoding.GetString(Bytes, 7284, 70);
        }
        
        internal static string ReadText112() {
            return TextEncoding.GetString(Bytes, 35786, 14);
        }
        
        internal static string ReadText113() {
            return TextEncoding.GetString(Bytes, 26872, 48);
        }
        
        /// <summary>
        /// This 4-byte slice ends at 11644, where ReadText230 begins. ReadText230 ends at 11708,
        /// and ReadText255 starts two bytes later at 11710, leaving a 2-byte gap that no method
        /// here reads.
        /// </summary>
        internal static string ReadText114() {
            return TextEncoding.GetString(Bytes, 11640, 4);
        }
        
        internal static string ReadText115() {
            return TextEncoding.GetString(Bytes, 29182, 14);
        }
        
        internal static string ReadText116() {
            return TextEncoding.GetString(Bytes, 950, 2);
        }
        
        internal static string ReadText117() {
            return TextEncoding.GetString(Bytes, 5894, 14);
        }
        
        internal static string ReadText118() {
            return TextEncoding.GetString(Bytes, 5572, 20);
        }
        
        internal static string ReadText119() {
            return TextEncoding.GetString(Bytes, 39606, 58);
        }
        
        internal static string ReadText120() {
            return TextEncoding.GetString(Bytes, 4936, 22);
        }
        
        internal static string ReadText121() {
            return TextEncoding.GetString(Bytes, 12756, 36);
        }
        
        internal static string ReadText122() {
            return TextEncoding.GetString(Bytes, 42502, 36);
        }
        
        internal static string ReadText123() {
            return TextEncoding.GetString(Bytes, 11734, 100);
        }
        
        internal static string ReadText124() {
            return TextEncoding.GetString(Bytes, 8984, 14);
        }
        
        internal static string ReadText125() {
            return TextEncoding.GetString(Bytes, 26552, 80);
        }
        
        internal static string ReadText126() {
            return TextEncoding.GetString(Bytes, 6708, 20);
        }
        
        internal static string ReadText127() {
            return TextEncoding.GetString(Bytes, 6354, 32);
        }
        
        internal static string ReadText128() {
            return TextEncoding.GetString(Bytes, 23460, 22);
        }
        
        internal static string ReadText129() {
            return TextEncoding.GetString(Bytes, 22000, 22);
        }
        
        internal static string ReadText130() {
            return TextEncoding.GetString(Bytes, 20662, 18);
        }
        
        internal static string ReadText131() {
            return TextEncoding.GetString(Bytes, 6948, 26);
        }
        
        /// <summary>
        /// This slice spans 186 to 220. ReadText308 reads its first 16 bytes, and ReadText347 (212
        /// + 8 = 220) reads its last 8. ReadText296 (86 + 100) ends at 186, where this one begins.
        /// </summary>
        internal static string ReadText132() {
            return TextEncoding.GetString(Bytes, 186, 34);
        }
        
        internal static string ReadText133() {
            return TextEncoding.GetString(Bytes, 6386, 44);
        }
        
        internal static string ReadText134() {
            return TextEncoding.GetString(Bytes, 15638, 24);
        }
        
        internal static string ReadText135() {
            return TextEncoding.GetString(Bytes, 14014, 46);
        }
        
        internal static string ReadText136() {
            return TextEncoding.GetString(Bytes, 16922, 16);
        }
        
        internal static string ReadText137() {
            return TextEncoding.GetString(Bytes, 34574, 40);
        }
        
        /// <summary>
        /// ReadText138 and ReadText140 both start at 31616, where ReadText322 (31544 + 72) ends.
        /// This one stops at 31626, while ReadText140 runs on to 31632.
        /// </summary>
        internal static string ReadText138() {
            return TextEncoding.GetString(Bytes, 31616, 10);
        }
        
        internal static string ReadText139() {
            return TextEncoding.GetString(Bytes, 32344, 14);
        }
        
        /// <summary>
        /// This slice is six bytes longer than ReadText138 from the same start, so those first 10
        /// bytes belong to both strings.
        /// </summary>
        internal static string ReadText140() {
            return TextEncoding.GetString(Bytes, 31616, 16);
        }
        
        internal static string ReadText141() {
            return TextEncoding.GetString(Bytes, 2366, 6);
        }
        
        internal static string ReadText142() {
            return TextEncoding.GetString(Bytes, 31006, 30);
        }
        
        internal static string ReadText143() {
            return TextEncoding.GetString(Bytes, 29980, 148);
        }
        
        internal static string ReadText144() {
            return TextEncoding.GetString(Bytes, 26000, 110);
        }
        
        internal static string ReadText145() {
            return TextEncoding.GetString(Bytes, 23290, 20);
        }
        
        internal static string ReadText146() {
            return TextEncoding.GetString(Bytes, 22544, 216);
        }
        
        internal static string ReadText147() {
            return TextEncoding.GetString(Bytes, 17344, 24);
        }
        
        internal static string ReadText148() {
            return TextEncoding.GetString(Bytes, 33632, 32);
        }
        
        internal static string ReadText149() {
            return TextEncoding.GetString(Bytes, 35344, 14);
        }
        
        /// <summary>
        /// This slice is the last of four back-to-back slices: ReadText137 (34574 to 34614),
        /// ReadText185 (to 34676), ReadText075 (to 34734) and this one (34734 to 34738).
        /// </summary>
        internal static string ReadText150() {
            return TextEncoding.GetString(Bytes, 34734, 4);
        }
        
        internal static string ReadText151() {
            return TextEncoding.GetString(Bytes, 5938, 44);
        }
        
        internal static string ReadText152() {
            return TextEncoding.GetString(Bytes, 40128, 6);
        }
        
        internal static string ReadText153() {
            return TextEncoding.GetString(Bytes, 39972, 20);
        }
        
        internal static string ReadText154() {
            return TextEncoding.GetString(Bytes, 39582, 24);
        }
        
        internal static string ReadText155() {
            return TextEncoding.GetString(Bytes, 38864, 40);
        }
        
        internal static string ReadText156() {
            return TextEncoding.GetString(Bytes, 37368, 14);
        }
        
        /// <summary>
        /// This slice spans 4958 to 4966 and is the prefix of ReadText265, which starts at the same
        /// offset.
        /// </summary>
        internal static string ReadText157() {
            return TextEncoding.GetString(Bytes, 4958, 8);
        }
        
        internal static string ReadText158() {
            return TextEncoding.GetString(Bytes, 36650, 16);
        }
        
        internal static string ReadText159() {
            return TextEncoding.GetString(Bytes, 36018, 20);
        }
        
        internal static string ReadText160() {
            return TextEncoding.GetString(Bytes, 35712, 30);
        }
        
        internal static string ReadText161() {
            return TextEncoding.GetString(Bytes, 46072, 20);
        }
        
        /// <summary>
        /// This slice ends at 45868 (45854 + 14), where ReadText192 starts. ReadText192 ends at
        /// 45888, and ReadText227 starts 6 bytes later at 45894.
        /// </summary>
        internal static string ReadText162() {
            return TextEncoding.GetString(Bytes, 45854, 14);
        }
        
        /// <summary>
        /// This slice runs from 44934 to 44992. ReadText193 ends exactly at its start, and
        /// ReadText046 begins exactly at its end, so the three together span 44908 to 45158 without
        /// a gap.
        /// </summary>
        internal static string ReadText163() {
            return TextEncoding.GetString(Bytes, 44934, 58);
        }
        
        internal static string ReadText164() {
            return TextEncoding.GetString(Bytes, 56, 2);
        }
        
        internal static string ReadText165() {
            return TextEncoding.GetString(Bytes, 43856, 60);
        }
        
        internal static string ReadText166() {
            return TextEncoding.GetString(Bytes, 40944, 38);
        }
        
        internal static string ReadText167() {
            return TextEncoding.GetString(Bytes, 8496, 36);
        }
        
        internal static string ReadText168() {
            return TextEncoding.GetString(Bytes, 1160, 8);
        }
        
        internal static string ReadText169() {
            return TextEncoding.GetString(Bytes, 35648, 24);
        }
        
        internal static string ReadText170() {
            return TextEncoding.GetString(Bytes, 5102, 48);
        }
        
        internal static string ReadText171() {
            return TextEncoding.GetString(Bytes, 22106, 42);
        }
        
        internal static string ReadText172() {
            return TextEncoding.GetString(Bytes, 564, 2);
        }
        
        internal static string ReadText173() {
            return TextEncoding.GetString(Bytes, 21020, 14);
        }
        
        internal static string ReadText174() {
            return TextEncoding.GetString(Bytes, 2422, 14);
        }
        
        internal static string ReadText175() {
            return TextEncoding.GetString(Bytes, 432, 54);
        }
        
        internal static string ReadText176() {
            return TextEncoding.GetString(Bytes, 9952, 36);
        }
        
        internal static string ReadText177() {
            return TextEncoding.GetString(Bytes, 29234, 86);
        }
        
        internal static string ReadText178() {
            return TextEncoding.GetString(Bytes, 26920, 140);
        }
        
        internal static string ReadText179() {
            return TextEncoding.GetString(Bytes, 43224, 166);
        }
        
        internal static string ReadText180() {
            return TextEncoding.GetString(Bytes, 19016, 166);
        }
        
        internal static string ReadText181() {
            return TextEncoding.GetString(Bytes, 15274, 170);
        }
        
        internal static string ReadText182() {
            return TextEncoding.GetString(Bytes, 30620, 30);
        }
        
        /// <summary>
        /// This 4-byte slice, 29428 to 29432, ends where ReadText101 starts. Growing it would
        /// overlap that string.
        /// </summary>
        internal static string ReadText183() {
            return TextEncoding.GetString(Bytes, 29428, 4);
        }
        
        internal static string ReadText184() {
            return TextEncoding.GetString(Bytes, 14320, 18);
        }
        
        internal static string ReadText185() {
            return TextEncoding.GetString(Bytes, 34614, 62);
        }
        
        internal static string ReadText186() {
            return TextEncoding.GetString(Bytes, 33184, 140);
        }
        
        internal static string ReadText187() {
            return TextEncoding.GetString(Bytes, 33696, 32);
        }
        
        internal static string ReadText188() {
            return TextEncoding.GetString(Bytes, 33128, 22);
        }
        
        /// <summary>
        /// This slice begins a gapless run: this one (32690 to 32736), ReadText017 (to 32776),
        /// ReadText273 (to 32822) and ReadText072 (to 32850).
        /// </summary>
        internal static string ReadText189() {
            return TextEncoding.GetString(Bytes, 32690, 46);
        }
        
        internal static string ReadText190() {
            return TextEncoding.GetString(Bytes, 38984, 106);
        }
        
        internal static string ReadText191() {
            return TextEncoding.GetString(Bytes, 36132, 78);
        }
        
        internal static string ReadText192() {
            return TextEncoding.GetString(Bytes, 45868, 20);
        }
        
        internal static string ReadText193() {
            return TextEncoding.GetString(Bytes, 44908, 26);
        }
        
        internal static string ReadText194() {
            return TextEncoding.GetString(Bytes, 40206, 58);
        }
        
        internal static string ReadText195() {
            return TextEncoding.GetString(Bytes, 34, 6);
        }
        
        internal static string ReadText196() {
            return TextEncoding.GetString(Bytes, 40710, 18);
        }
        
        internal static string ReadText197() {
            return TextEncoding.GetString(Bytes, 1254, 16);
        }
        
        internal static string ReadText198() {
            return TextEncoding.GetString(Bytes, 14370, 34);
        }
        
        /// <summary>
        /// This slice spans 776 to 900, and ReadText242 reads only its first 8 bytes. Editing those
        /// 8 bytes changes both results.
        /// </summary>
        internal static string ReadText199() {
            return TextEncoding.GetString(Bytes, 776, 124);
        }
        
        internal static string ReadText200() {
            return TextEncoding.GetString(Bytes, 44774, 14);
        }
        
        internal static string ReadText201() {
            return TextEncoding.GetString(Bytes, 37750, 126);
        }
        
        internal static string ReadText202() {
            return TextEncoding.GetString(Bytes, 9022, 72);
        }
        
        internal static string ReadText203() {
            return TextEncoding.GetString(Bytes, 25006, 20);
        }
        
        internal static string ReadText204() {
            return TextEncoding.GetString(Bytes, 4644, 26);
        }
        
        internal static string ReadText205() {
            return TextEncoding.GetString(Bytes, 14974, 16);
        }
        
        internal static string ReadText206() {
            return TextEncoding.GetString(Bytes, 3862, 34);
        }
        
        internal static string ReadText207() {
            return TextEncoding.GetString(Bytes, 3086, 24);
        }
        
        internal static string ReadText208() {
            return TextEncoding.GetString(Bytes, 6756, 56);
        }
        
        internal static string ReadText209() {
            return TextEncoding.GetString(Bytes, 5908, 30);
        }
        
        internal static string ReadText210() {
            return TextEncoding.GetString(Bytes, 32978, 58);
        }
        
        internal static string ReadText211() {
            return TextEncoding.GetString(Bytes, 9898, 36);
        }
        
        internal static string ReadText212() {
            return TextEncoding.GetString(Bytes, 8940, 44);
        }
        
        internal static string ReadText213() {
            return TextEncoding.GetString(Bytes, 7836, 26);
        }
        
        internal static string ReadText214() {
            return TextEncoding.GetString(Bytes, 7154, 18);
        }
        
        internal static string ReadText215() {
            return TextEncoding.GetString(Bytes, 17246, 36);
        }
        
        internal static string ReadText216() {
            return TextEncoding.GetString(Bytes, 11276, 2);
        }
        
        internal static string ReadText217() {
            return TextEncoding.GetString(Bytes, 12604, 34);
        }
        
        internal static string ReadText218() {
            return TextEncoding.GetString(Bytes, 15444, 48);
        }
        
        internal static string ReadText219() {
            return TextEncoding.GetString(Bytes, 14186, 24);
        }
        
        internal static string ReadText220() {
            return TextEncoding.GetString(Bytes, 13684, 36);
        }
        
        internal static string ReadText221() {
            return TextEncoding.GetString(Bytes, 24028, 14);
        }
        
        internal static string ReadText222() {
            return TextEncoding.GetString(Bytes, 20110, 14);
        }
        
        internal static string ReadText223() {
            return TextEncoding.GetString(Bytes, 19454, 94);
        }
        
        internal static string ReadText224() {
            return TextEncoding.GetString(Bytes, 17312, 32);
        }
        
        internal static string ReadText225() {
            return TextEncoding.GetString(Bytes, 16838, 52);
        }
        
        internal static string ReadText226() {
            return TextEncoding.GetString(Bytes, 46696, 32);
        }
        
        internal static string ReadText227() {
            return TextEncoding.GetString(Bytes, 45894, 40);
        }
        
        internal static string ReadText228() {
            return TextEncoding.GetString(Bytes, 31284, 58);
        }
        
        internal static string ReadText229() {
            return TextEncoding.GetString(Bytes, 44576, 78);
        }
        
        internal static string ReadText230() {
            return TextEncoding.GetString(Bytes, 11644, 64);
        }
        
        internal static string ReadText231() {
            return TextEncoding.GetString(Bytes, 44698, 32);
        }
        
        internal static string ReadText232() {
            return TextEncoding.GetString(Bytes, 352, 12);
        }
        
        internal static string ReadText233() {
            return TextEncoding.GetString(Bytes, 43678, 78);
        }
        
        internal static string ReadText234() {
            return TextEncoding.GetString(Bytes, 26470, 26);
        }
        
        internal static string ReadText235() {
            return TextEncoding.GetString(Bytes, 4080, 38);
        }
        
        internal static string ReadText236() {
            return TextEncoding.GetString(Bytes, 3482, 88);
        }
        
        internal static string ReadText237() {
            return TextEncoding.GetString(Bytes, 708, 50);
        }
        
        internal static string ReadText238() {
            return TextEncoding.GetString(Bytes, 27302, 18);
        }
        
        internal static string ReadText239() {
            return TextEncoding.GetString(Bytes, 23362, 20);
        }
        
        internal static string ReadText240() {
            return TextEncoding.GetString(Bytes, 7798, 18);
        }
        
        internal static string ReadText241() {
            return TextEncoding.GetString(Bytes, 29752, 24);
        }
        
        /// <summary>
        /// This slice is the 8-byte prefix of ReadText199, which starts at the same offset 776.
        /// </summary>
        internal static string ReadText242() {
            return TextEncoding.GetString(Bytes, 776, 8);
        }
        
        internal static string ReadText243() {
            return TextEncoding.GetString(Bytes, 6524, 46);
        }
        
        internal static string ReadText244() {
            return TextEncoding.GetString(Bytes, 38604, 58);
        }
        
        internal static string ReadText245() {
            return TextEncoding.GetString(Bytes, 1454, 98);
        }
        
        internal static string ReadText246() {
            return TextEncoding.GetString(Bytes, 9840, 26);
        }
        
        internal static string ReadText247() {
            return TextEncoding.GetString(Bytes, 31856, 52);
        }
        
        internal static string ReadText248() {
            return TextEncoding.GetString(Bytes, 15232, 42);
        }
        
        internal static string ReadText249() {
            return TextEncoding.GetString(Bytes, 14060, 28);
        }
        
        internal static string ReadText250() {
            return TextEncoding.GetString(Bytes, 36618, 32);
        }
        
        internal static string ReadText251() {
            return TextEncoding.GetString(Bytes, 39682, 30);
        }
        
        internal static string ReadText252() {
            return TextEncoding.GetString(Bytes, 2164, 20);
        }
        
        internal static string ReadText253() {
            return TextEncoding.GetString(Bytes, 34302, 26);
        }
        
        internal static string ReadText254() {
            return TextEncoding.GetString(Bytes, 10990, 38);
        }
        
        internal static string ReadText255() {
            return TextEncoding.GetString(Bytes, 11710, 22);
        }
        
        internal static string ReadText256() {
            return TextEncoding.GetString(Bytes, 8, 24);
        }
        
        internal static string ReadText257() {
            return TextEncoding.GetString(Bytes, 13332, 54);
        }
        
        /// <summary>
        /// This slice spans 17318 to 17344 and is the tail of ReadText224 (17312 + 32 = 17344).
        /// ReadText147 then begins at 17344.
        /// </summary>
        internal static string ReadText258() {
            return TextEncoding.GetString(Bytes, 17318, 26);
        }
        
        internal static string ReadText259() {
            return TextEncoding.GetString(Bytes, 15214, 6);
        }
        
        internal static string ReadText260() {
            return TextEncoding.GetString(Bytes, 13976, 4);
        }
        
        internal static string ReadText261() {
            return TextEncoding.GetString(Bytes, 12182, 48);
        }
        
        internal static string ReadText262() {
            return TextEncoding.GetString(Bytes, 10618, 60);
        }
        
        internal static string ReadText263() {
            return TextEncoding.GetString(Bytes, 40582, 70);
        }
        
        /// <summary>
        /// This slice runs from 31426 to 31544. ReadText322 continues from 31544 to 31616, and
        /// ReadText138 and ReadText140 start there, so these four reads cover one unbroken stretch.
        /// </summary>
        internal static string ReadText264() {
            return TextEncoding.GetString(Bytes, 31426, 118);
        }
        
        /// <summary>
        /// This slice spans 4958 to 5030 and contains ReadText157 (4958 to 4966) and ReadText419
        /// (4974 to 4996). It is preceded without a gap by ReadText066 (4922 to 4936) and
        /// ReadText120 (4936 to 4958), and followed by ReadText353 (5030 to 5048).
        /// </summary>
        internal static string ReadText265() {
            return TextEncoding.GetString(Bytes, 4958, 72);
        }
        
        internal static string ReadText266() {
            return TextEncoding.GetString(Bytes, 26110, 144);
        }
        
        internal static string ReadText267() {
            return TextEncoding.GetString(Bytes, 46564, 112);
        }
        
        internal static string ReadText268() {
            return TextEncoding.GetString(Bytes, 43014, 66);
        }
        
        internal static string ReadText269() {
            return TextEncoding.GetString(Bytes, 42274, 138);
        }
        
        internal static string ReadText270() {
            return TextEncoding.GetString(Bytes, 38512, 58);
        }
        
        internal static string ReadText271() {
            return TextEncoding.GetString(Bytes, 36462, 88);
        }
        
        internal static string ReadText272() {
            return TextEncoding.GetString(Bytes, 9722, 90);
        }
        
        internal static string ReadText273() {
            return TextEncoding.GetString(Bytes, 32776, 46);
        }
        
        internal static string ReadText274() {
            return TextEncoding.GetString(Bytes, 31252, 32);
        }
        
        /// <summary>
        /// This slice reads 268 bytes, from 3110 to 3378. It begins exactly where ReadText207 (3086
        /// + 24) ends.
        /// </summary>
        internal static string ReadText275() {
            return TextEncoding.GetString(Bytes, 3110, 268);
        }
        
        internal static string ReadText276() {
            return TextEncoding.GetString(Bytes, 30338, 182);
        }
        
        internal static string ReadText277() {
            return TextEncoding.GetString(Bytes, 11134, 122);
        }
        
        internal static string ReadText278() {
            return TextEncoding.GetString(Bytes, 8056, 78);
        }
        
        internal static string ReadText279() {
            return TextEncoding.GetString(Bytes, 19908, 92);
        }
        
        internal static string ReadText280() {
            return TextEncoding.GetString(Bytes, 15886, 56);
        }
        
        internal static string ReadText281() {
            return TextEncoding.GetString(Bytes, 36590, 28);
        }
        
        /// <summary>
        /// This slice spans 25542 to 25576 and is the tail of ReadText283, which starts 8 bytes
        /// earlier at 25534.
        /// </summary>
        internal static string ReadText282() {
            return TextEncoding.GetString(Bytes, 25542, 34);
        }
        
        /// <summary>
        /// This slice spans 25534 to 25576 and fully contains ReadText282. ReadText094 begins at
        /// 25576, where this one ends.
        /// </summary>
        internal static string ReadText283() {
            return TextEncoding.GetString(Bytes, 25534, 42);
        }
        
        /// <summary>
        /// This slice covers 23390 to 23424 and is the tail of ReadText285 (23382 + 42 = 23424).
        /// </summary>
        internal static string ReadText284() {
            return TextEncoding.GetString(Bytes, 23390, 34);
        }
        
        /// <summary>
        /// This slice spans 23382 to 23424. It contains ReadText284 and starts exactly where
        /// ReadText239 (23362 + 20) ends.
        /// </summary>
        internal static string ReadText285() {
            return TextEncoding.GetString(Bytes, 23382, 42);
        }
        
        internal static string ReadText286() {
            return TextEncoding.GetString(Bytes, 20124, 106);
        }
        
        internal static string ReadText287() {
            return TextEncoding.GetString(Bytes, 22444, 100);
        }
        
        /// <summary>
        /// This slice begins a gapless run of four: this one (30274 to 30310), ReadText085 (to
        /// 30338), ReadText276 (to 30520) and ReadText055 (to 30588).
        /// </summary>
        internal static string ReadText288() {
            return TextEncoding.GetString(Bytes, 30274, 36);
        }
        
        internal static string ReadText289() {
            return TextEncoding.GetString(Bytes, 29056, 42);
        }
        
        internal static string ReadText290() {
            return TextEncoding.GetString(Bytes, 28046, 46);
        }
        
        /// <summary>
        /// ReadText291 and ReadText292 both start at 31798, where ReadText062 (31750 + 48) ends.
        /// This one stops at 31816.
        /// </summary>
        internal static string ReadText291() {
            return TextEncoding.GetString(Bytes, 31798, 18);
        }
        
        /// <summary>
        /// This slice has the same start as ReadText291 but runs to 31856, where ReadText247
        /// begins. Its first 18 bytes are shared with ReadText291.
        /// </summary>
        internal static string ReadText292() {
            return TextEncoding.GetString(Bytes, 31798, 58);
        }
        
        internal static string ReadText293() {
            return TextEncoding.GetString(Bytes, 8418, 6);
        }
        
        internal static string ReadText294() {
            return TextEncoding.GetString(Bytes, 33150, 34);
        }
        
        internal static string ReadText295() {
            return TextEncoding.GetString(Bytes, 33816, 30);
        }
        
        /// <summary>
        /// This slice spans 86 to 186 and ends exactly where ReadText132 and ReadText308 begin.
        /// </summary>
        internal static string ReadText296() {
            return TextEncoding.GetString(Bytes, 86, 100);
        }
        
        internal static string ReadText297() {
            return TextEncoding.GetString(Bytes, 34328, 20);
        }
        
        internal static string ReadText298() {
            return TextEncoding.GetString(Bytes, 22954, 22);
        }
        
        internal static string ReadText299() {
            return TextEncoding.GetString(Bytes, 1380, 4);
        }
        
        internal static string ReadText300() {
            return TextEncoding.GetString(Bytes, 278, 8);
        }
        
        internal static string ReadText301() {
            return TextEncoding.GetString(Bytes, 35396, 40);
        }
        
        internal static string ReadText302() {
            return TextEncoding.GetString(Bytes, 2268, 22);
        }
        
        internal static string ReadText303() {
            return TextEncoding.GetString(Bytes, 1270, 42);
        }
        
        internal static string ReadText304() {
            return TextEncoding.GetString(Bytes, 24856, 48);
        }
        
        internal static string ReadText305() {
            return TextEncoding.GetString(Bytes, 46138, 170);
        }
        
        /// <summary>
        /// This slice runs from 42104 to 42274, and ReadText269 continues from 42274 to 42412
        /// without a gap.
        /// </summary>
        internal static string ReadText306() {
            return TextEncoding.GetString(Bytes, 42104, 170);
        }
        
        internal static string ReadText307() {
            return TextEncoding.GetString(Bytes, 17240, 6);
        }
        
        internal static string ReadText308() {
            return TextEncoding.GetString(Bytes, 186, 16);
        }
        
        internal static string ReadText309() {
            return TextEncoding.GetString(Bytes, 36078, 30);
        }
        
        internal static string ReadText310() {
            return TextEncoding.GetString(Bytes, 21312, 30);
        }
        
        internal static string ReadText311() {
            return TextEncoding.GetString(Bytes, 20468, 36);
        }
        
        internal static string ReadText312() {
            return TextEncoding.GetString(Bytes, 19414, 40);
        }
        
        internal static string ReadText313() {
            return TextEncoding.GetString(Bytes, 21400, 162);
        }
        
        internal static string ReadText314() {
            return TextEncoding.GetString(Bytes, 39536, 46);
        }
        
        internal static string ReadText315() {
            return TextEncoding.GetString(Bytes, 38206, 48);
        }
        
        internal static string ReadText316() {
            return TextEncoding.GetString(Bytes, 36942, 144);
        }
        
        internal static string ReadText317() {
            return TextEncoding.GetString(Bytes, 8002, 14);
        }
        
        internal static string ReadText318() {
            return TextEncoding.GetString(Bytes, 45934, 20);
        }
        
        internal static string ReadText319() {
            return TextEncoding.GetString(Bytes, 13980, 34);
        }
        
        /// <summary>
        /// ReadText320 and ReadText321 both start at 5474. This one ends at 5498, so it is a prefix
        /// of the other.
        /// </summary>
        internal static string ReadText320() {
            return TextEncoding.GetString(Bytes, 5474, 24);
        }
        
        /// <summary>
        /// This slice spans 5474 to 5528 and starts a gapless run: ReadText387 (to 5572),
        /// ReadText118 (to 5592), ReadText065 (to 5616) and ReadText395 (to 5654).
        /// </summary>
        internal static string ReadText321() {
            return TextEncoding.GetString(Bytes, 5474, 54);
        }
        
        internal static string ReadText322() {
            return TextEncoding.GetString(Bytes, 31544, 72);
        }
        
        internal static string ReadText323() {
            return TextEncoding.GetString(Bytes, 38706, 32);
        }
        
        internal static string ReadText324() {
            return TextEncoding.GetString(Bytes, 23898, 40);
        }
        
        internal static string ReadText325() {
            return TextEncoding.GetString(Bytes, 12534, 54);
        }
        
        /// <summary>
        /// This slice begins a gapless run of four: this one (33096 to 33128), ReadText188 (to
        /// 33150), ReadText294 (to 33184) and ReadText186 (to 33324).
        /// </summary>
        internal static string ReadText326() {
            return TextEncoding.GetString(Bytes, 33096, 32);
        }
        
        internal static string ReadText327() {
            return TextEncoding.GetString(Bytes, 32358, 40);
        }
        
        internal static string ReadText328() {
            return TextEncoding.GetString(Bytes, 31036, 72);
        }
        
        internal static string ReadText329() {
            return TextEncoding.GetString(Bytes, 7030, 36);
        }
        
        internal static string ReadText330() {
            return TextEncoding.GetString(Bytes, 10066, 52);
        }
        
        internal static string ReadText331() {
            return TextEncoding.GetString(Bytes, 22218, 76);
        }
        
        internal static string ReadText332() {
            return TextEncoding.GetString(Bytes, 39098, 12);
        }
        
        internal static string ReadText333() {
            return TextEncoding.GetString(Bytes, 20560, 46);
        }
        
        internal static string ReadText334() {
            return TextEncoding.GetString(Bytes, 36702, 46);
        }
        
        internal static string ReadText335() {
            return TextEncoding.GetString(Bytes, 8542, 64);
        }
        
        internal static string ReadText336() {
            return TextEncoding.GetString(Bytes, 5314, 140);
        }
        
        internal static string ReadText337() {
            return TextEncoding.GetString(Bytes, 46400, 116);
        }
        
        internal static string ReadText338() {
            return TextEncoding.GetString(Bytes, 21956, 24);
        }
        
        internal static string ReadText339() {
            return TextEncoding.GetString(Bytes, 13020, 68);
        }
        
        internal static string ReadText340() {
            return TextEncoding.GetString(Bytes, 11092, 42);
        }
        
        internal static string ReadText341() {
            return TextEncoding.GetString(Bytes, 17954, 28);
        }
        
        internal static string ReadText342() {
            return TextEncoding.GetString(Bytes, 17500, 32);
        }
        
        internal static string ReadText343() {
            return TextEncoding.GetString(Bytes, 16336, 22);
        }
        
        internal static string ReadText344() {
            return TextEncoding.GetString(Bytes, 15662, 18);
        }
        
        internal static string ReadText345() {
            return TextEncoding.GetString(Bytes, 15166, 48);
        }
        
        internal static string ReadText346() {
            return TextEncoding.GetString(Bytes, 534, 10);
        }
        
        internal static string ReadText347() {
            return TextEncoding.GetString(Bytes, 212, 8);
        }
        
        /// <summary>
        /// This slice, 15120 to 15144, lies wholly inside ReadText379, which spans 15004 to 15166.
        /// </summary>
        internal static string ReadText348() {
            return TextEncoding.GetString(Bytes, 15120, 24);
        }
        
        /// <summary>
        /// Three methods start at 4038: ReadText350 with 12 bytes, this one with 14 and ReadText373
        /// with 42. The two shorter ones are prefixes of ReadText373. Note that the higher-numbered
        /// ReadText350 is the shorter of those two.
        /// </summary>
        internal static string ReadText349() {
            return TextEncoding.GetString(Bytes, 4038, 14);
        }
        
        /// <summary>
        /// This slice is two bytes shorter than ReadText349 from the same start, so it ends at 4050
        /// rather than 4052.
        /// </summary>
        internal static string ReadText350() {
            return TextEncoding.GetString(Bytes, 4038, 12);
        }
        
        internal static string ReadText351() {
            return TextEncoding.GetString(Bytes, 17048, 42);
        }
        
        internal static string ReadText352() {
            return TextEncoding.GetString(Bytes, 19242, 46);
        }
        
        internal static string ReadText353() {
            return TextEncoding.GetString(Bytes, 5030, 18);
        }
        
        internal static string ReadText354() {
            return TextEncoding.GetString(Bytes, 24042, 30);
        }
        
        internal static string ReadText355() {
            return TextEncoding.GetString(Bytes, 3678, 32);
        }
        
        internal static string ReadText356() {
            return TextEncoding.GetString(Bytes, 21568, 54);
        }
        
        internal static string ReadText357() {
            return TextEncoding.GetString(Bytes, 20350, 8);
        }
        
        internal static string ReadText358() {
            return TextEncoding.GetString(Bytes, 10558, 60);
        }
        
        internal static string ReadText359() {
            return TextEncoding.GetString(Bytes, 40916, 28);
        }
        
        /// <summary>
        /// This slice spans 220 to 230. ReadText388 (222 + 8 = 230) is its tail, and ReadText132
        /// ends at 220, where this begins.
        /// </summary>
        internal static string ReadText360() {
            return TextEncoding.GetString(Bytes, 220, 10);
        }
        
        /// <summary>
        /// This slice, 10560 to 10568, lies inside ReadText358 (10558 to 10618), two bytes after
        /// that slice's start.
        /// </summary>
        internal static string ReadText361() {
            return TextEncoding.GetString(Bytes, 10560, 8);
        }
        
        internal static string ReadText362() {
            return TextEncoding.GetString(Bytes, 9552, 6);
        }
        
        /// <summary>
        /// This slice spans 1378 to 1382, and ReadText299 spans 1380 to 1384. They overlap only on
        /// bytes 1380 and 1381, so neither is a prefix or tail of the other.
        /// </summary>
        internal static string ReadText363() {
            return TextEncoding.GetString(Bytes, 1378, 4);
        }
        
        internal static string ReadText364() {
            return TextEncoding.GetString(Bytes, 29320, 30);
        }
        
        internal static string ReadText365() {
            return TextEncoding.GetString(Bytes, 15538, 26);
        }
        
        internal static string ReadText366() {
            return TextEncoding.GetString(Bytes, 27928, 30);
        }
        
        internal static string ReadText367() {
            return TextEncoding.GetString(Bytes, 6680, 28);
        }
        
        internal static string ReadText368() {
            return TextEncoding.GetString(Bytes, 26254, 46);
        }
        
        internal static string ReadText369() {
            return TextEncoding.GetString(Bytes, 9696, 4);
        }
        
        /// <summary>
        /// This slice runs from 46846 to 46912. It sits between ReadText407 (46790 to 46846) and
        /// ReadText378 (46912 to 47082), with no gap on either side.
        /// </summary>
        internal static string ReadText370() {
            return TextEncoding.GetString(Bytes, 46846, 66);
        }
        
        internal static string ReadText371() {
            return TextEncoding.GetString(Bytes, 25362, 30);
        }
        
        internal static string ReadText372() {
            return TextEncoding.GetString(Bytes, 44474, 52);
        }
        
        /// <summary>
        /// This slice spans 4038 to 4080 and contains both ReadText349 and ReadText350. ReadText235
        /// begins at 4080, where it ends.
        /// </summary>
        internal static string ReadText373() {
            return TextEncoding.GetString(Bytes, 4038, 42);
        }
        
        internal static string ReadText374() {
            return TextEncoding.GetString(Bytes, 21980, 20);
        }
        
        internal static string ReadText375() {
            return TextEncoding.GetString(Bytes, 41496, 16);
        }
        
        internal static string ReadText376() {
            return TextEncoding.GetString(Bytes, 40728, 30);
        }
        
        internal static string ReadText377() {
            return TextEncoding.GetString(Bytes, 20364, 42);
        }
        
        /// <summary>
        /// At 46912 + 170 = 47082, this slice ends later than any other in the class. Bytes must
        /// therefore hold at least 47082 bytes. If TextEncoding is a System.Text.Encoding, a
        /// shorter array makes this call throw ArgumentOutOfRangeException rather than return
        /// partial text.
        /// </summary>
        internal static string ReadText378() {
            return TextEncoding.GetString(Bytes, 46912, 170);
        }
        
        /// <summary>
        /// This slice spans 15004 to 15166 and contains ReadText348. ReadText345 (to 15214) and
        /// then ReadText259 (to 15220) follow with no gaps.
        /// </summary>
        internal static string ReadText379() {
            return TextEncoding.GetString(Bytes, 15004, 162);
        }
        
        internal static string ReadText380() {
            return TextEncoding.GetString(Bytes, 9688, 8);
        }
        
        internal static string ReadText381() {
            return TextEncoding.GetString(Bytes, 8652, 16);
        }
        
        internal static string ReadText382() {
            return TextEncoding.GetString(Bytes, 550, 18);
        }
        
        internal static string ReadText383() {
            return TextEncoding.GetString(Bytes, 39110, 52);
        }
        
        internal static string ReadText384() {
            return TextEncoding.GetString(Bytes, 4234, 14);
        }
        
        internal static string ReadText385() {
            return TextEncoding.GetString(Bytes, 3896, 26);
        }
        
        /// <summary>
        /// This slice begins a gapless run of four: this one (5880 to 5894), ReadText117 (to 5908),
        /// ReadText209 (to 5938) and ReadText151 (to 5982).
        /// </summary>
        internal static string ReadText386() {
            return TextEncoding.GetString(Bytes, 5880, 14);
        }
        
        internal static string ReadText387() {
            return TextEncoding.GetString(Bytes, 5528, 44);
        }
        
        internal static string ReadText388() {
            return TextEncoding.GetString(Bytes, 222, 8);
        }
        
        internal static string ReadText389() {
            return TextEncoding.GetString(Bytes, 1420, 34);
        }
        
        internal static string ReadText390() {
            return TextEncoding.GetString(Bytes, 10300, 54);
        }
        
        internal static string ReadText391() {
            return TextEncoding.GetString(Bytes, 17904, 34);
        }
        
        internal static string ReadText392() {
            return TextEncoding.GetString(Bytes, 8184, 54);
        }
        
        internal static string ReadText393() {
            return TextEncoding.GetString(Bytes, 6882, 66);
        }
        
        internal static string ReadText394() {
            return TextEncoding.GetString(Bytes, 14210, 42);
        }
        
        internal static string ReadText395() {
            return TextEncoding.GetString(Bytes, 5616, 38);
        }
        
        internal static string ReadText396() {
            return TextEncoding.GetString(Bytes, 24252, 52);
        }
        
        internal static string ReadText397() {
            return TextEncoding.GetString(Bytes, 23174, 116);
        }
        
        internal static string ReadText398() {
            return TextEncoding.GetString(Bytes, 10798, 136);
        }
        
        internal static string ReadText399() {
            return TextEncoding.GetString(Bytes, 16020, 32);
        }
        
        internal static string ReadText400() {
            return TextEncoding.GetString(Bytes, 25796, 18);
        }
        
        internal static string ReadText401() {
            return TextEncoding.GetString(Bytes, 7862, 68);
        }
        
        internal static string ReadText402() {
            return TextEncoding.GetString(Bytes, 43080, 26);
        }
        
        internal static string ReadText403() {
            return TextEncoding.GetString(Bytes, 28500, 32);
        }
        
        internal static string ReadText404() {
            return TextEncoding.GetString(Bytes, 31236, 16);
        }
        
        internal static string ReadText405() {
            return TextEncoding.GetString(Bytes, 28924, 80);
        }
        
        internal static string ReadText406() {
            return TextEncoding.GetString(Bytes, 30728, 62);
        }
        
        internal static string ReadText407() {
            return TextEncoding.GetString(Bytes, 46790, 56);
        }
        
        /// <summary>
        /// At 432 bytes, this is the longest slice in the class, covering 45314 to 45746. Its
        /// neighbours ReadText046 (ending at 45158) and ReadText162 (starting at 45854) do not
        /// touch it.
        /// </summary>
        internal static string ReadText408() {
            return TextEncoding.GetString(Bytes, 45314, 432);
        }
        
        internal static string ReadText409() {
            return TextEncoding.GetString(Bytes, 5266, 24);
        }
        
        internal static string ReadText410() {
            return TextEncoding.GetString(Bytes, 8394, 22);
        }
        
        internal static string ReadText411() {
            return TextEncoding.GetString(Bytes, 26316, 18);
        }
        
        internal static string ReadText412() {
            return TextEncoding.GetString(Bytes, 12276, 16);
        }
        
        internal static string ReadText413() {
            return TextEncoding.GetString(Bytes, 26496, 32);
        }
        
        internal static string ReadText414() {
            return TextEncoding.GetString(Bytes, 25442, 30);
        }
        
        internal static string ReadText415() {
            return TextEncoding.GetString(Bytes, 14788, 28);
        }
        
        /// <summary>
        /// This slice begins a gapless run of six: this one (21810 to 21836), ReadText034 (to
        /// 21924), ReadText040 (to 21956), ReadText338 (to 21980), ReadText374 (to 22000) and
        /// ReadText129 (to 22022).
        /// </summary>
        internal static string ReadText416() {
            return TextEncoding.GetString(Bytes, 21810, 26);
        }
        
        internal static string ReadText417() {
            return TextEncoding.GetString(Bytes, 23862, 36);
        }
        
        internal static string ReadText418() {
            return TextEncoding.GetString(Bytes, 23140, 34);
        }
        
        internal static string ReadText419() {
            return TextEncoding.GetString(Bytes, 4974, 22);
        }
        
        internal static string ReadText420() {
            return TextEncoding.GetString(Bytes, 1140, 14);
        }
        
        /// <summary>
        /// This slice spans 508 to 532, and ReadText423 (520 + 12 = 532) is its tail. ReadText346
        /// starts at 534, after a 2-byte gap.
        /// </summary>
        internal static string ReadText421() {
            return TextEncoding.GetString(Bytes, 508, 24);
        }
        
        internal static string ReadText422() {
            return TextEncoding.GetString(Bytes, 17282, 16);
        }
        
        /// <summary>
        /// This slice is the last 12 bytes of ReadText421 and shares its end at 532.
        /// </summary>
        internal static string ReadText423() {
            return TextEncoding.GetString(Bytes, 520, 12);
        }
        
        internal static string ReadText424() {
            return TextEncoding.GetString(Bytes, 4692, 14);
        }
        
        internal static string ReadText425() {
            return TextEncoding.GetString(Bytes, 21284, 28);
        }
        
        /// <summary>
        /// This slice spans 2752 to 2764 and sits 16 bytes after the end of ReadText024 and
        /// ReadText036 at 2736.
        /// </summary>
        internal static string ReadText426() {
            return TextEncoding.GetString(Bytes, 2752, 12);
        }
    }
}
