/*
 * Returns fixed pieces of text, one static reader per piece, each decoding a hard-coded byte range
 * of the class's Bytes buffer through TextEncoding. A reader passes its own literal start offset
 * and byte count to GetString, so its result depends only on the contents of Bytes and on
 * TextEncoding. Nothing here caches a result or writes to Bytes, so each call decodes again and
 * the readers can be called in any order. Many ranges meet end to end or overlap, so editing bytes
 * inside one range can change the text returned by every reader whose range covers them. Every
 * offset and count here is even, and the highest range end is 46790, so Bytes must hold at least
 * 46790 bytes for all readers to stay in range.
 */
namespace ListExport
{
    internal sealed partial class StringTable
    {
        /// <summary>
        /// Decodes bytes 8364 through 8373: start 8364 plus count 10 gives an exclusive end of
        /// 8374, and every reader below reads its range the same way.
        /// </summary>
        internal static string ReadText0012() { return TextEncoding.GetString(Bytes, 8364, 10); }
        /// <summary>
        /// Reads 20452 to 20462, which begins where ReadText2232 ends (20406 + 46 = 20452) and ends
        /// where ReadText1232 starts, so these three readers cover one unbroken run from 20406 to
        /// 20468.
        /// </summary>
        internal static string ReadText0022() { return TextEncoding.GetString(Bytes, 20452, 10); }
        internal static string ReadText0032() { return TextEncoding.GetString(Bytes, 20230, 12); }
        /// <summary>
        /// Begins at 19810, the end of ReadText0712 (19614 + 196), which itself begins at the end
        /// of ReadText3672 (19588 + 26); changing one count without the next start makes these
        /// ranges overlap or leave a gap.
        /// </summary>
        internal static string ReadText0042() { return TextEncoding.GetString(Bytes, 19810, 34); }
        /// <summary>
        /// Covers 34962 to 35012, the first of four back-to-back ranges: ReadText0652 starts at
        /// 35012, ReadText1482 at 35078 and ReadText3732 at 35142, running on to 35338.
        /// </summary>
        internal static string ReadText0052() { return TextEncoding.GetString(Bytes, 34962, 50); }
        /// <summary>
        /// Starts at 2308, where ReadText2902 (2290 + 18) ends, and runs to 2366.
        /// </summary>
        internal static string ReadText0062() { return TextEncoding.GetString(Bytes, 2308, 58); }
        internal static string ReadText0072() { return TextEncoding.GetString(Bytes, 32958, 20); }
        internal static string ReadText0082() { return TextEncoding.GetString(Bytes, 28124, 30); }
        /// <summary>
        /// Reads 650 to 686, between ReadText0412 (568 to 650) and ReadText0522 (686 to 708), so
        /// the three readers cover 568 to 708 without a gap.
        /// </summary>
        internal static string ReadText0092() { return TextEncoding.GetString(Bytes, 650, 36); }
        /// <summary>
        /// Ends at 9238 (9142 + 96), the start of ReadText0322, so the two ranges meet without
        /// sharing a byte.
        /// </summary>
        internal static string ReadText0102() { return TextEncoding.GetString(Bytes, 9142, 96); }
        /// <summary>
        /// Spans 952 to 1042, which contains ReadText1982 (1012 to 1016) and ReadText2322 (1028 to
        /// 1040); bytes those readers decode also sit inside this result.
        /// </summary>
        internal static string ReadText0112() { return TextEncoding.GetString(Bytes, 952, 90); }
        /// <summary>
        /// Follows ReadText2482 directly: 4148 + 26 = 4174 is this reader's start.
        /// </summary>
        internal static string ReadText0122() { return TextEncoding.GetString(Bytes, 4174, 60); }
        /// <summary>
        /// Starts at 12292, the end of ReadText0492 (12270 + 22).
        /// </summary>
        internal static string ReadText0132() { return TextEncoding.GetString(Bytes, 12292, 48); }
        /// <summary>
        /// Closes a chain from ReadText2032 (12792 to 12870) through ReadText1732 (12870 to 12930)
        /// to this range, 12930 to 12952.
        /// </summary>
        internal static string ReadText0142() { return TextEncoding.GetString(Bytes, 12930, 22); }
        /// <summary>
        /// Begins where ReadText2822 ends: 25684 + 36 = 25720.
        /// </summary>
        internal static string ReadText0152() { return TextEncoding.GetString(Bytes, 25720, 42); }
        /// <summary>
        /// Covers 20946 to 20978, and ReadText2792 picks up at 20978.
        /// </summary>
        internal static string ReadText0162() { return TextEncoding.GetString(Bytes, 20946, 32); }
        /// <summary>
        /// Third link after ReadText0402 (14746 to 14754) and ReadText3062 (14754 to 14778); this
        /// one runs 14778 to 14816.
        /// </summary>
        internal static string ReadText0172() { return TextEncoding.GetString(Bytes, 14778, 38); }
        internal static string ReadText0182() { return TextEncoding.GetString(Bytes, 15980, 40); }
        internal static string ReadText0192() { return TextEncoding.GetString(Bytes, 17008, 40); }
        /// <summary>
        /// Ends at 17688, where ReadText1042 begins.
        /// </summary>
        internal static string ReadText0202() { return TextEncoding.GetString(Bytes, 17656, 32); }
        /// <summary>
        /// Sits in a run of five adjacent ranges: ReadText2352 from 18416, ReadText0832 from 18434,
        /// ReadText1332 from 18470, this one from 18516, and ReadText1562 from 18566 to 18606.
        /// </summary>
        internal static string ReadText0212() { return TextEncoding.GetString(Bytes, 18516, 50); }
        /// <summary>
        /// Runs 28472 to 28542, followed at once by ReadText3162 (to 28696) and ReadText3712 (to
        /// 28790).
        /// </summary>
        internal static string ReadText0222() { return TextEncoding.GetString(Bytes, 28472, 70); }
        /// <summary>
        /// Starts at 44200, the end of ReadText3602 (44166 + 34).
        /// </summary>
        internal static string ReadText0232() { return TextEncoding.GetString(Bytes, 44200, 48); }
        internal static string ReadText0242() { return TextEncoding.GetString(Bytes, 5550, 22); }
        internal static string ReadText0252() { return TextEncoding.GetString(Bytes, 24072, 36); }
        internal static string ReadText0262() { return TextEncoding.GetString(Bytes, 1160, 18); }
        internal static string ReadText0272() { return TextEncoding.GetString(Bytes, 3640, 14); }
        internal static string ReadText0282() { return TextEncoding.GetString(Bytes, 35672, 40); }
        /// <summary>
        /// Completes a run from ReadText3372 (34738 to 34824) and ReadText2332 (34824 to 34860) to
        /// this range's end at 34932.
        /// </summary>
        internal static string ReadText0292() { return TextEncoding.GetString(Bytes, 34860, 72); }
        internal static string ReadText0302() { return TextEncoding.GetString(Bytes, 39162, 46); }
        /// <summary>
        /// Reads 56 bytes from 10934 while ReadText0342 reads 28 from the same start, so bytes
        /// 10934 to 10962 feed both readers.
        /// </summary>
        internal static string ReadText0312() { return TextEncoding.GetString(Bytes, 10934, 56); }
        internal static string ReadText0322() { return TextEncoding.GetString(Bytes, 9238, 76); }
        /// <summary>
        /// Ends at 40890, the start of ReadText2992.
        /// </summary>
        internal static string ReadText0332() { return TextEncoding.GetString(Bytes, 40830, 60); }
        /// <summary>
        /// The shorter of the two readers at offset 10934; its range, 10934 to 10962, lies wholly
        /// inside ReadText0312's.
        /// </summary>
        internal static string ReadText0342() { return TextEncoding.GetString(Bytes, 10934, 28); }
        internal static string ReadText0352() { return TextEncoding.GetString(Bytes, 18900, 32); }
        /// <summary>
        /// Runs 37972 to 38004, and ReadText1662 continues from 38004.
        /// </summary>
        internal static string ReadText0362() { return TextEncoding.GetString(Bytes, 37972, 32); }
        /// <summary>
        /// Begins at 2736, where ReadText2302 (2710 + 26) stops.
        /// </summary>
        internal static string ReadText0372() { return TextEncoding.GetString(Bytes, 2736, 28); }
        /// <summary>
        /// First of three back-to-back ranges: 29800 to 29816 here, then ReadText1002 to 29892 and
        /// ReadText3152 to 29946.
        /// </summary>
        internal static string ReadText0382() { return TextEncoding.GetString(Bytes, 29800, 16); }
        /// <summary>
        /// An 8-byte range, 32950 to 32958, that ends where ReadText0072 begins.
        /// </summary>
        internal static string ReadText0392() { return TextEncoding.GetString(Bytes, 32950, 8); }
        internal static string ReadText0402() { return TextEncoding.GetString(Bytes, 14746, 8); }
        /// <summary>
        /// Range 568 to 650 contains the six bytes ReadText2202 reads at 600 to 606.
        /// </summary>
        internal static string ReadText0412() { return TextEncoding.GetString(Bytes, 568, 82); }
        /// <summary>
        /// Last of four touching ranges: ReadText3542 from 42754, ReadText0992 from 42762,
        /// ReadText3472 from 42808, and this one from 42856 to 42876.
        /// </summary>
        internal static string ReadText0422() { return TextEncoding.GetString(Bytes, 42856, 20); }
        /// <summary>
        /// Takes the first 26 of the 30 bytes that ReadText0442 reads from 10036.
        /// </summary>
        internal static string ReadText0432() { return TextEncoding.GetString(Bytes, 10036, 26); }
        /// <summary>
        /// Reads 10036 to 10066; bytes 10036 to 10062 are shared with ReadText0432.
        /// </summary>
        internal static string ReadText0442() { return TextEncoding.GetString(Bytes, 10036, 30); }
        /// <summary>
        /// Starts at 39814, the end of ReadText2542 (39784 + 30).
        /// </summary>
        internal static string ReadText0452() { return TextEncoding.GetString(Bytes, 39814, 40); }
        /// <summary>
        /// Spans 7498 to 7538 and contains three short readers: ReadText1262 (7512 to 7520),
        /// ReadText1272 (7522 to 7526) and ReadText1292 (7528 to 7532).
        /// </summary>
        internal static string ReadText0462() { return TextEncoding.GetString(Bytes, 7498, 40); }
        internal static string ReadText0472() { return TextEncoding.GetString(Bytes, 36038, 40); }
        internal static string ReadText0482() { return TextEncoding.GetString(Bytes, 27980, 24); }
        internal static string ReadText0492() { return TextEncoding.GetString(Bytes, 12270, 22); }
        /// <summary>
        /// Shares its start, 5822, with ReadText0542; this reader stops after 32 bytes, the other
        /// after 58.
        /// </summary>
        internal static string ReadText0502() { return TextEncoding.GetString(Bytes, 5822, 32); }
        internal static string ReadText0512() { return TextEncoding.GetString(Bytes, 4936, 14); }
        internal static string ReadText0522() { return TextEncoding.GetString(Bytes, 686, 22); }
        /// <summary>
        /// Only two bytes, 230 and 231, which are also the first two of ReadText2612's 44-byte
        /// range.
        /// </summary>
        internal static string ReadText0532() { return TextEncoding.GetString(Bytes, 230, 2); }
        /// <summary>
        /// Runs 5822 to 5880, so it covers all of ReadText0502's bytes plus 26 more.
        /// </summary>
        internal static string ReadText0542() { return TextEncoding.GetString(Bytes, 5822, 58); }
        internal static string ReadText0552() { return TextEncoding.GetString(Bytes, 1238, 16); }
        internal static string ReadText0562() { return TextEncoding.GetString(Bytes, 27060, 50); }
        internal static string ReadText0572() { return TextEncoding.GetString(Bytes, 9812, 28); }
        internal static string ReadText0582() { return TextEncoding.GetString(Bytes, 21716, 40); }
        /// <summary>
        /// Begins at 30668, where ReadText1902 (30650 + 18) ends.
        /// </summary>
        internal static string ReadText0592() { return TextEncoding.GetString(Bytes, 30668, 60); }
        /// <summary>
        /// Starts at 44274, right after ReadText3802's four bytes at 44270.
        /// </summary>
        internal static string ReadText0602() { return TextEncoding.GetString(Bytes, 44274, 100); }
        internal static string ReadText0612() { return TextEncoding.GetString(Bytes, 12502, 20); }
        internal static string ReadText0622() { return TextEncoding.GetString(Bytes, 26528, 24); }
        /// <summary>
        /// Ends at 38942, which is where ReadText2552 starts.
        /// </summary>
        internal static string ReadText0632() { return TextEncoding.GetString(Bytes, 38904, 38); }
        /// <summary>
        /// Picks up at 23594, the end of ReadText2762 (23550 + 44), and reads 128 bytes to 23722.
        /// </summary>
        internal static string ReadText0642() { return TextEncoding.GetString(Bytes, 23594, 128); }
        internal static string ReadText0652() { return TextEncoding.GetString(Bytes, 35012, 66); }
        internal static string ReadText0662() { return TextEncoding.GetString(Bytes, 33324, 128); }
        /// <summary>
        /// Ends at 30224 (30128 + 96), the start of ReadText3362.
        /// </summary>
        internal static string ReadText0672() { return TextEncoding.GetString(Bytes, 30128, 96); }
        internal static string ReadText0682() { return TextEncoding.GetString(Bytes, 27184, 118); }
        internal static string ReadText0692() { return TextEncoding.GetString(Bytes, 9934, 18); }
        internal static string ReadText0702() { return TextEncoding.GetString(Bytes, 9432, 166); }
        /// <summary>
        /// Middle of a chain: ReadText3672 ends at 19614, this range runs to 19810, and
        /// ReadText0042 starts there.
        /// </summary>
        internal static string ReadText0712() { return TextEncoding.GetString(Bytes, 19614, 196); }
        /// <summary>
        /// A 250-byte range, 18014 to 18264, followed directly by ReadText2432 (to 18288) and
        /// ReadText0912 (to 18366).
        /// </summary>
        internal static string ReadText0722() { return TextEncoding.GetString(Bytes, 18014, 250); }
        /// <summary>
        /// Sits between ReadText0962, which ends at 41024, and ReadText2142, which starts at 41320
        /// = 41024 + 296.
        /// </summary>
        internal static string ReadText0732() { return TextEncoding.GetString(Bytes, 41024, 296); }
        internal static string ReadText0742() { return TextEncoding.GetString(Bytes, 1552, 76); }
        /// <summary>
        /// Runs 1688 to 1800, after which ReadText0842 covers 1800 to 1816 and ReadText2962 covers
        /// 1816 to 1854.
        /// </summary>
        internal static string ReadText0752() { return TextEncoding.GetString(Bytes, 1688, 112); }
        /// <summary>
        /// Reads 84 bytes from 41996; ReadText0772 reads 108 from the same start, so 41996 to 42080
        /// is common to both.
        /// </summary>
        internal static string ReadText0762() { return TextEncoding.GetString(Bytes, 41996, 84); }
        /// <summary>
        /// The longer of the two readers at 41996, ending at 42104.
        /// </summary>
        internal static string ReadText0772() { return TextEncoding.GetString(Bytes, 41996, 108); }
        internal static string ReadText0782() { return TextEncoding.GetString(Bytes, 39372, 44); }
        internal static string ReadText0792() { return TextEncoding.GetString(Bytes, 8260, 66); }
        /// <summary>
        /// Third of a run that starts with ReadText2122 (34394 to 34404) and ReadText2082 (34404 to
        /// 34474); this range goes on to 34574.
        /// </summary>
        internal static string ReadText0802() { return TextEncoding.GetString(Bytes, 34474, 100); }
        internal static string ReadText0812() { return TextEncoding.GetString(Bytes, 32488, 56); }
        /// <summary>
        /// Begins at 45274, the end of ReadText1512 (45236 + 38).
        /// </summary>
        internal static string ReadText0822() { return TextEncoding.GetString(Bytes, 45274, 40); }
        internal static string ReadText0832() { return TextEncoding.GetString(Bytes, 18434, 36); }
        internal static string ReadText0842() { return TextEncoding.GetString(Bytes, 1800, 16); }
        internal static string ReadText0852() { return TextEncoding.GetString(Bytes, 20534, 20); }
        internal static string ReadText0862() { return TextEncoding.GetString(Bytes, 326, 46); }
        internal static string ReadText0872() { return TextEncoding.GetString(Bytes, 2828, 32); }
        /// <summary>
        /// Ends at 42444, where ReadText3012 starts.
        /// </summary>
        internal static string ReadText0882() { return TextEncoding.GetString(Bytes, 42412, 32); }
        /// <summary>
        /// Reads 124 bytes to 22418, the start of ReadText3072.
        /// </summary>
        internal static string ReadText0892() { return TextEncoding.GetString(Bytes, 22294, 124); }
        internal static string ReadText0902() { return TextEncoding.GetString(Bytes, 40548, 34); }
        internal static string ReadText0912() { return TextEncoding.GetString(Bytes, 18288, 78); }
        /// <summary>
        /// Opens a chain of three: 22992 to 23056 here, ReadText1722 to 23106, ReadText1572 to
        /// 23114.
        /// </summary>
        internal static string ReadText0922() { return TextEncoding.GetString(Bytes, 22992, 64); }
        internal static string ReadText0932() { return TextEncoding.GetString(Bytes, 21104, 42); }
        /// <summary>
        /// Four bytes, 3746 to 3750, between ReadText3622 (ends at 3746) and ReadText1962 (starts
        /// at 3750).
        /// </summary>
        internal static string ReadText0942() { return TextEncoding.GetString(Bytes, 3746, 4); }
        internal static string ReadText0952() { return TextEncoding.GetString(Bytes, 20296, 48); }
        internal static string ReadText0962() { return TextEncoding.GetString(Bytes, 40982, 42); }
        internal static string ReadText0972() { return TextEncoding.GetString(Bytes, 14520, 12); }
        internal static string ReadText0982() { return TextEncoding.GetString(Bytes, 30832, 28); }
        internal static string ReadText0992() { return TextEncoding.GetString(Bytes, 42762, 46); }
        internal static string ReadText1002() { return TextEncoding.GetString(Bytes, 29816, 76); }
        internal static string ReadText1012() { return TextEncoding.GetString(Bytes, 14128, 28); }
        internal static string ReadText1022() { return TextEncoding.GetString(Bytes, 27320, 130); }
        /// <summary>
        /// Ends at 25944; ReadText1882 runs from there to 25966 and ReadText3702 from 25966 to
        /// 26000.
        /// </summary>
        internal static string ReadText1032() { return TextEncoding.GetString(Bytes, 25814, 130); }
        internal static string ReadText1042() { return TextEncoding.GetString(Bytes, 17688, 22); }
        internal static string ReadText1052() { return TextEncoding.GetString(Bytes, 4888, 34); }
        internal static string ReadText1062() { return TextEncoding.GetString(Bytes, 4670, 22); }
        internal static string ReadText1072() { return TextEncoding.GetString(Bytes, 3598, 8); }
        /// <summary>
        /// The longest range here, 302 bytes from 1966 to 2268; ReadText1282 (2134 to 2136) and
        /// ReadText2662 (2142 to 2158) fall inside it.
        /// </summary>
        internal static string ReadText1082() { return TextEncoding.GetString(Bytes, 1966, 302); }
        /// <summary>
        /// Shares start 4766 with ReadText1112; this one reads 42 bytes to 4808, the other 20 bytes
        /// to 4786.
        /// </summary>
        internal static string ReadText1092() { return TextEncoding.GetString(Bytes, 4766, 42); }
        internal static string ReadText1102() { return TextEncoding.GetString(Bytes, 23938, 54); }
        internal static string ReadText1112() { return TextEncoding.GetString(Bytes, 4766, 20); }
        internal static string ReadText1122() { return TextEncoding.GetString(Bytes, 40672, 38); }
        /// <summary>
        /// Reads from the very start of Bytes, offsets 0 to 6.
        /// </summary>
        internal static string ReadText1132() { return TextEncoding.GetString(Bytes, 0, 6); }
        /// <summary>
        /// Reaches 46790, the highest end of any range in this file, and begins exactly where
        /// ReadText1522 (46750 + 34) ends.
        /// </summary>
        internal static string ReadText1142() { return TextEncoding.GetString(Bytes, 46784, 6); }
        /// <summary>
        /// Begins at 10294, the end of ReadText2622 (10242 + 52).
        /// </summary>
        internal static string ReadText1152() { return TextEncoding.GetString(Bytes, 10294, 6); }
        internal static string ReadText1162() { return TextEncoding.GetString(Bytes, 21694, 6); }
        internal static string ReadText1172() { return TextEncoding.GetString(Bytes, 21562, 6); }
        internal static string ReadText1182() { return TextEncoding.GetString(Bytes, 46008, 6); }
        internal static string ReadText1192() { return TextEncoding.GetString(Bytes, 45888, 6); }
        /// <summary>
        /// Six bytes, 20680 to 20686, at the head of a run through ReadText1642 (to 20764),
        /// ReadText1552 (to 20838) and ReadText2882 (to 20874).
        /// </summary>
        internal static string ReadText1202() { return TextEncoding.GetString(Bytes, 20680, 6); }
        internal static string ReadText1212() { return TextEncoding.GetString(Bytes, 20628, 6); }
        /// <summary>
        /// Starts at 20554, where ReadText0852 (20534 + 20) stops.
        /// </summary>
        internal static string ReadText1222() { return TextEncoding.GetString(Bytes, 20554, 6); }
        internal static string ReadText1232() { return TextEncoding.GetString(Bytes, 20462, 6); }
        /// <summary>
        /// Begins at 20344, the end of ReadText0952 (20296 + 48).
        /// </summary>
        internal static string ReadText1242() { return TextEncoding.GetString(Bytes, 20344, 6); }
        internal static string ReadText1252() { return TextEncoding.GetString(Bytes, 3572, 4); }
        /// <summary>
        /// Lies inside ReadText0462's range 7498 to 7538, so its 8 bytes are part of that longer
        /// result too.
        /// </summary>
        internal static string ReadText1262() { return TextEncoding.GetString(Bytes, 7512, 8); }
        internal static string ReadText1272() { return TextEncoding.GetString(Bytes, 7522, 4); }
        internal static string ReadText1282() { return TextEncoding.GetString(Bytes, 2134, 2); }
        internal static string ReadText1292() { return TextEncoding.GetString(Bytes, 7528, 4); }
        internal static string ReadText1302() { return TextEncoding.GetString(Bytes, 824, 4); }
        internal static string ReadText1312() { return TextEncoding.GetString(Bytes, 7464, 10); }
        internal static string ReadText1322() { return TextEncoding.GetString(Bytes, 2876, 40); }
        internal static string ReadText1332() { return TextEncoding.GetString(Bytes, 18470, 46); }
        internal static string ReadText1342() { return TextEncoding.GetString(Bytes, 17938, 16); }
        internal static string ReadText1352() { return TextEncoding.GetString(Bytes, 29196, 38); }
        /// <summary>
        /// Ends at 28338, the start of ReadText3722.
        /// </summary>
        internal static string ReadText1362() { return TextEncoding.GetString(Bytes, 28330, 8); }
        internal static string ReadText1372() { return TextEncoding.GetString(Bytes, 19344, 2); }
        internal static string ReadText1382() { return TextEncoding.GetString(Bytes, 16560, 42); }
        /// <summary>
        /// Four bytes at 544 to 548, all inside ReadText3892's range 532 to 550.
        /// </summary>
        internal static string ReadText1392() { return TextEncoding.GetString(Bytes, 544, 4); }
        /// <summary>
        /// Ends at 6728, where ReadText2672 begins.
        /// </summary>
        internal static string ReadText1402() { return TextEncoding.GetString(Bytes, 6718, 10); }
        /// <summary>
        /// First of three adjacent ranges: 26300 to 26316, then ReadText1672 to 26340, then
        /// ReadText2272 to 26376.
        /// </summary>
        internal static string ReadText1412() { return TextEncoding.GetString(Bytes, 26300, 16); }
        internal static string ReadText1422() { return TextEncoding.GetString(Bytes, 24016, 12); }
        /// <summary>
        /// Four bytes, 13108 to 13112, within ReadText3182's 13088 to 13124.
        /// </summary>
        internal static string ReadText1432() { return TextEncoding.GetString(Bytes, 13108, 4); }
        /// <summary>
        /// Begins at 24990, where ReadText3382 (24904 + 86) ends.
        /// </summary>
        internal static string ReadText1442() { return TextEncoding.GetString(Bytes, 24990, 16); }
        internal static string ReadText1452() { return TextEncoding.GetString(Bytes, 23798, 64); }
        internal static string ReadText1462() { return TextEncoding.GetString(Bytes, 8668, 74); }
        internal static string ReadText1472() { return TextEncoding.GetString(Bytes, 33502, 72); }
        internal static string ReadText1482() { return TextEncoding.GetString(Bytes, 35078, 64); }
        /// <summary>
        /// Follows ReadText3482, whose range ends at 37468 + 30 = 37498.
        /// </summary>
        internal static string ReadText1492() { return TextEncoding.GetString(Bytes, 37498, 42); }
        /// <summary>
        /// Starts at 36280, the end of ReadText1632 (36210 + 70).
        /// </summary>
        internal static string ReadText1502() { return TextEncoding.GetString(Bytes, 36280, 64); }
        internal static string ReadText1512() { return TextEncoding.GetString(Bytes, 45236, 38); }
        internal static string ReadText1522() { return TextEncoding.GetString(Bytes, 46750, 34); }
        /// <summary>
        /// Begins at 37130, the end of ReadText1822 (37086 + 44).
        /// </summary>
        internal static string ReadText1532() { return TextEncoding.GetString(Bytes, 37130, 40); }
        /// <summary>
        /// Ends at 38156, the start of ReadText2212.
        /// </summary>
        internal static string ReadText1542() { return TextEncoding.GetString(Bytes, 38116, 40); }
        internal static string ReadText1552() { return TextEncoding.GetString(Bytes, 20764, 74); }
        internal static string ReadText1562() { return TextEncoding.GetString(Bytes, 18566, 40); }
        internal static string ReadText1572() { return TextEncoding.GetString(Bytes, 23106, 8); }
        internal static string ReadText1582() { return TextEncoding.GetString(Bytes, 7172, 84); }
        internal static string ReadText1592() { return TextEncoding.GetString(Bytes, 7930, 72); }
        /// <summary>
        /// Starts right after ReadText1912 (13240 to 13258).
        /// </summary>
        internal static string ReadText1602() { return TextEncoding.GetString(Bytes, 13258, 74); }
        internal static string ReadText1612() { return TextEncoding.GetString(Bytes, 26792, 10); }
        internal static string ReadText1622() { return TextEncoding.GetString(Bytes, 2436, 34); }
        internal static string ReadText1632() { return TextEncoding.GetString(Bytes, 36210, 70); }
        internal static string ReadText1642() { return TextEncoding.GetString(Bytes, 20686, 78); }
        internal static string ReadText1652() { return TextEncoding.GetString(Bytes, 18776, 86); }
        internal static string ReadText1662() { return TextEncoding.GetString(Bytes, 38004, 90); }
        internal static string ReadText1672() { return TextEncoding.GetString(Bytes, 26316, 24); }
        /// <summary>
        /// Begins at 11964, the end of ReadText3202 (11894 + 70).
        /// </summary>
        internal static string ReadText1682() { return TextEncoding.GetString(Bytes, 11964, 76); }
        internal static string ReadText1692() { return TextEncoding.GetString(Bytes, 17116, 84); }
        internal static string ReadText1702() { return TextEncoding.GetString(Bytes, 14886, 88); }
        internal static string ReadText1712() { return TextEncoding.GetString(Bytes, 37876, 56); }
        internal static string ReadText1722() { return TextEncoding.GetString(Bytes, 23056, 50); }
        internal static string ReadText1732() { return TextEncoding.GetString(Bytes, 12870, 60); }
        internal static string ReadText1742() { return TextEncoding.GetString(Bytes, 33728, 88); }
        internal static string ReadText1752() { return TextEncoding.GetString(Bytes, 40422, 96); }
        internal static string ReadText1762() { return TextEncoding.GetString(Bytes, 44058, 88); }
        internal static string ReadText1772() { return TextEncoding.GetString(Bytes, 21650, 4); }
        /// <summary>
        /// Ends at 29628, the start of ReadText2002.
        /// </summary>
        internal static string ReadText1782() { return TextEncoding.GetString(Bytes, 29542, 86); }
        internal static string ReadText1792() { return TextEncoding.GetString(Bytes, 17368, 98); }
        /// <summary>
        /// Lies between ReadText2442 (24552 to 24580) and ReadText3652 (24674 to 24856) and touches
        /// both.
        /// </summary>
        internal static string ReadText1802() { return TextEncoding.GetString(Bytes, 24580, 94); }
        internal static string ReadText1812() { return TextEncoding.GetString(Bytes, 12638, 52); }
        internal static string ReadText1822() { return TextEncoding.GetString(Bytes, 37086, 44); }
        internal static string ReadText1832() { return TextEncoding.GetString(Bytes, 35358, 14); }
        internal static string ReadText1842() { return TextEncoding.GetString(Bytes, 15854, 32); }
        internal static string ReadText1852() { return TextEncoding.GetString(Bytes, 39090, 8); }
        internal static string ReadText1862() { return TextEncoding.GetString(Bytes, 38502, 10); }
        internal static string ReadText1872() { return TextEncoding.GetString(Bytes, 114, 4); }
        internal static string ReadText1882() { return TextEncoding.GetString(Bytes, 25944, 22); }
        internal static string ReadText1892() { return TextEncoding.GetString(Bytes, 25344, 14); }
        internal static string ReadText1902() { return TextEncoding.GetString(Bytes, 30650, 18); }
        internal static string ReadText1912() { return TextEncoding.GetString(Bytes, 13240, 18); }
        internal static string ReadText1922() { return TextEncoding.GetString(Bytes, 1652, 4); }
        internal static string ReadText1932() { return TextEncoding.GetString(Bytes, 11638, 6); }
        internal static string ReadText1942() { return TextEncoding.GetString(Bytes, 19902, 6); }
        internal static string ReadText1952() { return TextEncoding.GetString(Bytes, 3854, 8); }
        internal static string ReadText1962() { return TextEncoding.GetString(Bytes, 3750, 6); }
        /// <summary>
        /// The last four bytes of ReadText1692's range: both end at 17116 + 84 = 17200.
        /// </summary>
        internal static string ReadText1972() { return TextEncoding.GetString(Bytes, 17196, 4); }
        internal static string ReadText1982() { return TextEncoding.GetString(Bytes, 1012, 4); }
        internal static string ReadText1992() { return TextEncoding.GetString(Bytes, 10118, 90); }
        internal static string ReadText2002() { return TextEncoding.GetString(Bytes, 29628, 46); }
        internal static string ReadText2012() { return TextEncoding.GetString(Bytes, 32850, 86); }
        internal static string ReadText2022() { return TextEncoding.GetString(Bytes, 44526, 30); }
        internal static string ReadText2032() { return TextEncoding.GetString(Bytes, 12792, 78); }
        internal static string ReadText2042() { return TextEncoding.GetString(Bytes, 10354, 180); }
        internal static string ReadText2052() { return TextEncoding.GetString(Bytes, 15680, 90); }
        internal static string ReadText2062() { return TextEncoding.GetString(Bytes, 13594, 24); }
        internal static string ReadText2072() { return TextEncoding.GetString(Bytes, 5726, 74); }
        internal static string ReadText2082() { return TextEncoding.GetString(Bytes, 34404, 70); }
        internal static string ReadText2092() { return TextEncoding.GetString(Bytes, 33036, 42); }
        internal static string ReadText2102() { return TextEncoding.GetString(Bytes, 31676, 44); }
        internal static string ReadText2112() { return TextEncoding.GetString(Bytes, 29350, 78); }
        internal static string ReadText2122() { return TextEncoding.GetString(Bytes, 34394, 10); }
        internal static string ReadText2132() { return TextEncoding.GetString(Bytes, 41650, 14); }
        internal static string ReadText2142() { return TextEncoding.GetString(Bytes, 41320, 12); }
        internal static string ReadText2152() { return TextEncoding.GetString(Bytes, 31418, 8); }
        internal static string ReadText2162() { return TextEncoding.GetString(Bytes, 29098, 48); }
        internal static string ReadText2172() { return TextEncoding.GetString(Bytes, 45824, 30); }
        internal static string ReadText2182() { return TextEncoding.GetString(Bytes, 36876, 66); }
        internal static string ReadText2192() { return TextEncoding.GetString(Bytes, 2478, 10); }
        internal static string ReadText2202() { return TextEncoding.GetString(Bytes, 600, 6); }
        internal static string ReadText2212() { return TextEncoding.GetString(Bytes, 38156, 50); }
        /// <summary>
        /// Covers 17850 to 17900, which contains ReadText2242 (17860 to 17890) and ReadText2312
        /// (17860 to 17900); this reader and ReadText2312 end on the same byte.
        /// </summary>
        internal static string ReadText2222() { return TextEncoding.GetString(Bytes, 17850, 50); }
        /// <summary>
        /// Runs 20406 to 20452 and wholly contains ReadText2252 (20416 to 20450).
        /// </summary>
        internal static string ReadText2232() { return TextEncoding.GetString(Bytes, 20406, 46); }
        /// <summary>
        /// Shares start 17860 with ReadText2312 but stops 10 bytes sooner, at 17890.
        /// </summary>
        internal static string ReadText2242() { return TextEncoding.GetString(Bytes, 17860, 30); }
        internal static string ReadText2252() { return TextEncoding.GetString(Bytes, 20416, 34); }
        internal static string ReadText2262() { return TextEncoding.GetString(Bytes, 34164, 38); }
        internal static string ReadText2272() { return TextEncoding.GetString(Bytes, 26340, 36); }
        /// <summary>
        /// Ends at 38316, where ReadText3562 begins.
        /// </summary>
        internal static string ReadText2282() { return TextEncoding.GetString(Bytes, 38276, 40); }
        internal static string ReadText2292() { return TextEncoding.GetString(Bytes, 17552, 24); }
        internal static string ReadText2302() { return TextEncoding.GetString(Bytes, 2710, 26); }
        internal static string ReadText2312() { return TextEncoding.GetString(Bytes, 17860, 40); }
        internal static string ReadText2322() { return TextEncoding.GetString(Bytes, 1028, 12); }
        internal static string ReadText2332() { return TextEncoding.GetString(Bytes, 34824, 36); }
        internal static string ReadText2342() { return TextEncoding.GetString(Bytes, 19384, 30); }
        internal static string ReadText2352() { return TextEncoding.GetString(Bytes, 18416, 18); }
        internal static string ReadText2362() { return TextEncoding.GetString(Bytes, 5290, 24); }
        /// <summary>
        /// Followed at once by ReadText2292, which starts at 17552 = 17532 + 20.
        /// </summary>
        internal static string ReadText2372() { return TextEncoding.GetString(Bytes, 17532, 20); }
        internal static string ReadText2382() { return TextEncoding.GetString(Bytes, 23424, 36); }
        internal static string ReadText2392() { return TextEncoding.GetString(Bytes, 22760, 26); }
        internal static string ReadText2402() { return TextEncoding.GetString(Bytes, 7726, 38); }
        internal static string ReadText2412() { return TextEncoding.GetString(Bytes, 27124, 34); }
        internal static string ReadText2422() { return TextEncoding.GetString(Bytes, 6138, 40); }
        internal static string ReadText2432() { return TextEncoding.GetString(Bytes, 18264, 24); }
        internal static string ReadText2442() { return TextEncoding.GetString(Bytes, 24552, 28); }
        internal static string ReadText2452() { return TextEncoding.GetString(Bytes, 17200, 32); }
        internal static string ReadText2462() { return TextEncoding.GetString(Bytes, 16380, 24); }
        internal static string ReadText2472() { return TextEncoding.GetString(Bytes, 41814, 22); }
        internal static string ReadText2482() { return TextEncoding.GetString(Bytes, 4148, 26); }
        internal static string ReadText2492() { return TextEncoding.GetString(Bytes, 1074, 24); }
        internal static string ReadText2502() { return TextEncoding.GetString(Bytes, 32232, 40); }
        /// <summary>
        /// Ends at 25058, the start of ReadText3452.
        /// </summary>
        internal static string ReadText2512() { return TextEncoding.GetString(Bytes, 25026, 32); }
        internal static string ReadText2522() { return TextEncoding.GetString(Bytes, 36748, 48); }
        /// <summary>
        /// Ends at 46530, the start of ReadText2922.
        /// </summary>
        internal static string ReadText2532() { return TextEncoding.GetString(Bytes, 46516, 14); }
        internal static string ReadText2542() { return TextEncoding.GetString(Bytes, 39784, 30); }
        internal static string ReadText2552() { return TextEncoding.GetString(Bytes, 38942, 42); }
        internal static string ReadText2562() { return TextEncoding.GetString(Bytes, 11028, 30); }
        internal static string ReadText2572() { return TextEncoding.GetString(Bytes, 4612, 32); }
        internal static string ReadText2582() { return TextEncoding.GetString(Bytes, 8606, 46); }
        internal static string ReadText2592() { return TextEncoding.GetString(Bytes, 13916, 32); }
        internal static string ReadText2602() { return TextEncoding.GetString(Bytes, 1118, 42); }
        /// <summary>
        /// A 44-byte range from 230 whose first two bytes are all that ReadText0532 reads.
        /// </summary>
        internal static string ReadText2612() { return TextEncoding.GetString(Bytes, 230, 44); }
        internal static string ReadText2622() { return TextEncoding.GetString(Bytes, 10242, 52); }
        internal static string ReadText2632() { return TextEncoding.GetString(Bytes, 3808, 16); }
        internal static string ReadText2642() { return TextEncoding.GetString(Bytes, 8424, 34); }
        internal static string ReadText2652() { return TextEncoding.GetString(Bytes, 2372, 22); }
        internal static string ReadText2662() { return TextEncoding.GetString(Bytes, 2142, 16); }
        internal static string ReadText2672() { return TextEncoding.GetString(Bytes, 6728, 28); }
        /// <summary>
        /// Starts at 70, where ReadText3532 (34 + 36) ends.
        /// </summary>
        internal static string ReadText2682() { return TextEncoding.GetString(Bytes, 70, 16); }
        internal static string ReadText2692() { return TextEncoding.GetString(Bytes, 5150, 18); }
        internal static string ReadText2702() { return TextEncoding.GetString(Bytes, 4706, 32); }
        internal static string ReadText2712() { return TextEncoding.GetString(Bytes, 44654, 44); }
        /// <summary>
        /// Begins at 43534, the end of ReadText3272 (43498 + 36).
        /// </summary>
        internal static string ReadText2722() { return TextEncoding.GetString(Bytes, 43534, 38); }
        internal static string ReadText2732() { return TextEncoding.GetString(Bytes, 1384, 36); }
        /// <summary>
        /// Ends at 41562, where ReadText3762 starts.
        /// </summary>
        internal static string ReadText2742() { return TextEncoding.GetString(Bytes, 41512, 50); }
        internal static string ReadText2752() { return TextEncoding.GetString(Bytes, 6482, 42); }
        internal static string ReadText2762() { return TextEncoding.GetString(Bytes, 23550, 44); }
        internal static string ReadText2772() { return TextEncoding.GetString(Bytes, 16480, 44); }
        internal static string ReadText2782() { return TextEncoding.GetString(Bytes, 4486, 52); }
        internal static string ReadText2792() { return TextEncoding.GetString(Bytes, 20978, 42); }
        internal static string ReadText2802() { return TextEncoding.GetString(Bytes, 19182, 60); }
        internal static string ReadText2812() { return TextEncoding.GetString(Bytes, 27688, 66); }
        internal static string ReadText2822() { return TextEncoding.GetString(Bytes, 25684, 36); }
        /// <summary>
        /// Follows ReadText1322 directly: 2876 + 40 = 2916.
        /// </summary>
        internal static string ReadText2832() { return TextEncoding.GetString(Bytes, 2916, 58); }
        /// <summary>
        /// Reads 144 bytes to 34164, the start of ReadText2262.
        /// </summary>
        internal static string ReadText2842() { return TextEncoding.GetString(Bytes, 34020, 144); }
        internal static string ReadText2852() { return TextEncoding.GetString(Bytes, 14260, 42); }
        /// <summary>
        /// Ends at 40422, the start of ReadText1752.
        /// </summary>
        internal static string ReadText2862() { return TextEncoding.GetString(Bytes, 40264, 158); }
        internal static string ReadText2872() { return TextEncoding.GetString(Bytes, 30948, 36); }
        internal static string ReadText2882() { return TextEncoding.GetString(Bytes, 20838, 36); }
        internal static string ReadText2892() { return TextEncoding.GetString(Bytes, 10710, 10); }
        internal static string ReadText2902() { return TextEncoding.GetString(Bytes, 2290, 18); }
        internal static string ReadText2912() { return TextEncoding.GetString(Bytes, 6086, 32); }
        internal static string ReadText2922() { return TextEncoding.GetString(Bytes, 46530, 34); }
        internal static string ReadText2932() { return TextEncoding.GetString(Bytes, 7004, 26); }
        internal static string ReadText2942() { return TextEncoding.GetString(Bytes, 2280, 8); }
        internal static string ReadText2952() { return TextEncoding.GetString(Bytes, 3048, 38); }
        internal static string ReadText2962() { return TextEncoding.GetString(Bytes, 1816, 38); }
        internal static string ReadText2972() { return TextEncoding.GetString(Bytes, 28888, 36); }
        internal static string ReadText2982() { return TextEncoding.GetString(Bytes, 37336, 32); }
        internal static string ReadText2992() { return TextEncoding.GetString(Bytes, 40890, 26); }
        internal static string ReadText3002() { return TextEncoding.GetString(Bytes, 43184, 40); }
        internal static string ReadText3012() { return TextEncoding.GetString(Bytes, 42444, 58); }
        internal static string ReadText3022() { return TextEncoding.GetString(Bytes, 12726, 30); }
        /// <summary>
        /// Ends at 11894, the start shared by ReadText3202 and ReadText3322.
        /// </summary>
        internal static string ReadText3032() { return TextEncoding.GetString(Bytes, 11860, 34); }
        internal static string ReadText3042() { return TextEncoding.GetString(Bytes, 12230, 28); }
        /// <summary>
        /// Middle of a run from ReadText2052 (15680 to 15770) through this range to ReadText3342
        /// (15800 to 15826).
        /// </summary>
        internal static string ReadText3052() { return TextEncoding.GetString(Bytes, 15770, 30); }
        internal static string ReadText3062() { return TextEncoding.GetString(Bytes, 14754, 24); }
        internal static string ReadText3072() { return TextEncoding.GetString(Bytes, 22418, 26); }
        internal static string ReadText3082() { return TextEncoding.GetString(Bytes, 5198, 30); }
        internal static string ReadText3092() { return TextEncoding.GetString(Bytes, 25472, 62); }
        /// <summary>
        /// A 234-byte range starting where ReadText3112 (11300 + 68) ends.
        /// </summary>
        internal static string ReadText3102() { return TextEncoding.GetString(Bytes, 11368, 234); }
        internal static string ReadText3112() { return TextEncoding.GetString(Bytes, 11300, 68); }
        internal static string ReadText3122() { return TextEncoding.GetString(Bytes, 32676, 14); }
        internal static string ReadText3132() { return TextEncoding.GetString(Bytes, 42892, 106); }
        internal static string ReadText3142() { return TextEncoding.GetString(Bytes, 32272, 72); }
        internal static string ReadText3152() { return TextEncoding.GetString(Bytes, 29892, 54); }
        internal static string ReadText3162() { return TextEncoding.GetString(Bytes, 28542, 154); }
        internal static string ReadText3172() { return TextEncoding.GetString(Bytes, 24116, 136); }
        internal static string ReadText3182() { return TextEncoding.GetString(Bytes, 13088, 36); }
        internal static string ReadText3192() { return TextEncoding.GetString(Bytes, 14638, 42); }
        /// <summary>
        /// Reads 11894 to 11964; ReadText3322 reads only the first 36 of these bytes.
        /// </summary>
        internal static string ReadText3202() { return TextEncoding.GetString(Bytes, 11894, 70); }
        /// <summary>
        /// The last 10 bytes of ReadText3222's range; both end at 46696.
        /// </summary>
        internal static string ReadText3212() { return TextEncoding.GetString(Bytes, 46686, 10); }
        internal static string ReadText3222() { return TextEncoding.GetString(Bytes, 46676, 20); }
        internal static string ReadText3232() { return TextEncoding.GetString(Bytes, 4248, 174); }
        /// <summary>
        /// 184 bytes from 13386, whose first 12 are also ReadText3572's whole range.
        /// </summary>
        internal static string ReadText3242() { return TextEncoding.GetString(Bytes, 13386, 184); }
        internal static string ReadText3252() { return TextEncoding.GetString(Bytes, 46060, 12); }
        internal static string ReadText3262() { return TextEncoding.GetString(Bytes, 35822, 116); }
        internal static string ReadText3272() { return TextEncoding.GetString(Bytes, 43498, 36); }
        internal static string ReadText3282() { return TextEncoding.GetString(Bytes, 42674, 26); }
        /// <summary>
        /// Ends at 41814, where ReadText2472 starts.
        /// </summary>
        internal static string ReadText3292() { return TextEncoding.GetString(Bytes, 41696, 118); }
        internal static string ReadText3302() { return TextEncoding.GetString(Bytes, 38756, 108); }
        /// <summary>
        /// Last of three ranges, from ReadText3582 (35812 to 35822) through ReadText3262 (to 35938)
        /// to this one, which ends at 35998.
        /// </summary>
        internal static string ReadText3312() { return TextEncoding.GetString(Bytes, 35938, 60); }
        internal static string ReadText3322() { return TextEncoding.GetString(Bytes, 11894, 36); }
        internal static string ReadText3332() { return TextEncoding.GetString(Bytes, 7684, 42); }
        internal static string ReadText3342() { return TextEncoding.GetString(Bytes, 15800, 26); }
        internal static string ReadText3352() { return TextEncoding.GetString(Bytes, 38570, 34); }
        internal static string ReadText3362() { return TextEncoding.GetString(Bytes, 30224, 50); }
        internal static string ReadText3372() { return TextEncoding.GetString(Bytes, 34738, 86); }
        internal static string ReadText3382() { return TextEncoding.GetString(Bytes, 24904, 86); }
        /// <summary>
        /// Ends at 37660, the start of ReadText3742.
        /// </summary>
        internal static string ReadText3392() { return TextEncoding.GetString(Bytes, 37620, 40); }
        internal static string ReadText3402() { return TextEncoding.GetString(Bytes, 276, 8); }
        internal static string ReadText3412() { return TextEncoding.GetString(Bytes, 36108, 24); }
        internal static string ReadText3422() { return TextEncoding.GetString(Bytes, 4332, 6); }
        internal static string ReadText3432() { return TextEncoding.GetString(Bytes, 35524, 22); }
        internal static string ReadText3442() { return TextEncoding.GetString(Bytes, 3180, 30); }
        internal static string ReadText3452() { return TextEncoding.GetString(Bytes, 25058, 78); }
        internal static string ReadText3462() { return TextEncoding.GetString(Bytes, 43460, 22); }
        internal static string ReadText3472() { return TextEncoding.GetString(Bytes, 42808, 48); }
        internal static string ReadText3482() { return TextEncoding.GetString(Bytes, 37468, 30); }
        internal static string ReadText3492() { return TextEncoding.GetString(Bytes, 766, 10); }
        internal static string ReadText3502() { return TextEncoding.GetString(Bytes, 3984, 54); }
        /// <summary>
        /// Bytes 40 to 58 lie inside ReadText3532's 34 to 70.
        /// </summary>
        internal static string ReadText3512() { return TextEncoding.GetString(Bytes, 40, 18); }
        internal static string ReadText3522() { return TextEncoding.GetString(Bytes, 1932, 10); }
        internal static string ReadText3532() { return TextEncoding.GetString(Bytes, 34, 36); }
        internal static string ReadText3542() { return TextEncoding.GetString(Bytes, 42754, 8); }
        /// <summary>
        /// Ends at 42546, the start of ReadText3872.
        /// </summary>
        internal static string ReadText3552() { return TextEncoding.GetString(Bytes, 42538, 8); }
        internal static string ReadText3562() { return TextEncoding.GetString(Bytes, 38316, 64); }
        internal static string ReadText3572() { return TextEncoding.GetString(Bytes, 13386, 12); }
        internal static string ReadText3582() { return TextEncoding.GetString(Bytes, 35812, 10); }
        internal static string ReadText3592() { return TextEncoding.GetString(Bytes, 23412, 6); }
        internal static string ReadText3602() { return TextEncoding.GetString(Bytes, 44166, 34); }
        internal static string ReadText3612() { return TextEncoding.GetString(Bytes, 5654, 50); }
        internal static string ReadText3622() { return TextEncoding.GetString(Bytes, 3710, 36); }
        internal static string ReadText3632() { return TextEncoding.GetString(Bytes, 12442, 46); }
        internal static string ReadText3642() { return TextEncoding.GetString(Bytes, 13720, 192); }
        internal static string ReadText3652() { return TextEncoding.GetString(Bytes, 24674, 182); }
        internal static string ReadText3662() { return TextEncoding.GetString(Bytes, 18758, 18); }
        internal static string ReadText3672() { return TextEncoding.GetString(Bytes, 19588, 26); }
        internal static string ReadText3682() { return TextEncoding.GetString(Bytes, 14338, 32); }
        /// <summary>
        /// Four bytes at 1886 to 1890, inside ReadText3922's 1884 to 1902.
        /// </summary>
        internal static string ReadText3692() { return TextEncoding.GetString(Bytes, 1886, 4); }
        internal static string ReadText3702() { return TextEncoding.GetString(Bytes, 25966, 34); }
        internal static string ReadText3712() { return TextEncoding.GetString(Bytes, 28696, 94); }
        internal static string ReadText3722() { return TextEncoding.GetString(Bytes, 28338, 88); }
        internal static string ReadText3732() { return TextEncoding.GetString(Bytes, 35142, 196); }
        /// <summary>
        /// Runs 37660 to 37750 and contains ReadText3752's 37672 to 37688.
        /// </summary>
        internal static string ReadText3742() { return TextEncoding.GetString(Bytes, 37660, 90); }
        internal static string ReadText3752() { return TextEncoding.GetString(Bytes, 37672, 16); }
        internal static string ReadText3762() { return TextEncoding.GetString(Bytes, 41562, 34); }
        /// <summary>
        /// Covers 39996 to 40110; ReadText3792 (40014 to 40020) and ReadText3842 (40024 to 40036)
        /// read bytes inside it.
        /// </summary>
        internal static string ReadText3772() { return TextEncoding.GetString(Bytes, 39996, 114); }
        internal static string ReadText3782() { return TextEncoding.GetString(Bytes, 16694, 4); }
        internal static string ReadText3792() { return TextEncoding.GetString(Bytes, 40014, 6); }
        /// <summary>
        /// Ends at 44274, where ReadText0602 starts.
        /// </summary>
        internal static string ReadText3802() { return TextEncoding.GetString(Bytes, 44270, 4); }
        /// <summary>
        /// Starts at 44556, the end of ReadText2022 (44526 + 30).
        /// </summary>
        internal static string ReadText3812() { return TextEncoding.GetString(Bytes, 44556, 6); }
        internal static string ReadText3822() { return TextEncoding.GetString(Bytes, 44788, 4); }
        internal static string ReadText3832() { return TextEncoding.GetString(Bytes, 43850, 6); }
        internal static string ReadText3842() { return TextEncoding.GetString(Bytes, 40024, 12); }
        internal static string ReadText3852() { return TextEncoding.GetString(Bytes, 2504, 18); }
        internal static string ReadText3862() { return TextEncoding.GetString(Bytes, 43916, 20); }
        internal static string ReadText3872() { return TextEncoding.GetString(Bytes, 42546, 34); }
        internal static string ReadText3882() { return TextEncoding.GetString(Bytes, 45954, 20); }
        internal static string ReadText3892() { return TextEncoding.GetString(Bytes, 532, 18); }
        internal static string ReadText3902() { return TextEncoding.GetString(Bytes, 46092, 46); }
        /// <summary>
        /// Ends at 45824, the start of ReadText2172.
        /// </summary>
        internal static string ReadText3912() { return TextEncoding.GetString(Bytes, 45804, 20); }
        internal static string ReadText3922() { return TextEncoding.GetString(Bytes, 1884, 18); }
        internal static string ReadText3932() { return TextEncoding.GetString(Bytes, 22934, 20); }
        /// <summary>
        /// Offsets are literals, so changing this count alone moves only this reader's end, 3404 +
        /// 78 = 3482, and never where any other reader starts.
        /// </summary>
        internal static string ReadText3942() { return TextEncoding.GetString(Bytes, 3404, 78); }
    }
}
