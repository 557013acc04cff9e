/*
 * Each method returns a fixed piece of text by decoding one slice of a shared byte array. It
 * passes the static buffer h, a hard-coded start index and a hard-coded byte count to e.GetString.
 * No method takes arguments or reads any state other than the two static readonly fields, so both
 * must be assigned before the first call. Many methods read slices that overlap, share a start
 * index, or sit directly next to each other. Editing bytes in one region of h can therefore change
 * several results at once. Nothing is cached, so every call decodes its slice again and returns a
 * new string.
 */
using System.Text;

namespace Pelvera.Dockit.AllList.Updating.ListManagement {
	internal sealed partial class i {
		/// <summary>
		/// Byte store read by every method here. It must be non-null, or GetString throws
		/// ArgumentNullException. It must be at least 42932 bytes long, because the furthest slice
		/// (fv, from 42860 for 72 bytes) ends at index 42931. A shorter array makes only the
		/// methods whose ranges run past its end throw ArgumentOutOfRangeException; methods reading
		/// earlier ranges keep working.
		/// </summary>
		internal static readonly byte[] h;
		/// <summary>
		/// Decoder applied to every slice, so the same bytes give different text under a different
		/// Encoding. If a slice boundary cuts through a multi-byte sequence, that encoding's
		/// fallback rules decide the characters produced at the edge. If the field is null, every
		/// method throws NullReferenceException before any decoding happens.
		/// </summary>
		internal static readonly Encoding e;
		internal static string bo() {
			// Decodes bytes 8350 through 8383 (8350 + 34 − 1). Byte 8384 is where ev starts, and
			// cm starts right after ev ends, so bo, ev and cm together cover the unbroken region
			// 8350–8501. Raising this count would pull ev's leading bytes into this result.
			return e.GetString(h, 8350, 34);
		}
		internal static string bp() {
			return e.GetString(h, 24914, 32);
		}
		internal static string bq() {
			return e.GetString(h, 4862, 46);
		}
		internal static string br() {
			return e.GetString(h, 27668, 38);
		}
		internal static string bs() {
			return e.GetString(h, 2096, 24);
		}
		internal static string bt() {
			return e.GetString(h, 15892, 22);
		}
		internal static string bu() {
			return e.GetString(h, 1376, 20);
		}
		internal static string bv() {
			// Starts at the same index 1926 as et but reads 16 bytes instead of 26, so et decodes
			// these same leading bytes plus ten more.
			return e.GetString(h, 1926, 16);
		}
		internal static string bw() {
			// Shares start index 234 with er; er reads 24 bytes where this reads 14, so both
			// results depend on bytes 234–247.
			return e.GetString(h, 234, 14);
		}
		internal static string ª() {
			// Covers bytes 1714–1721, which are the last 8 of the 18 bytes eo reads from 1704, so
			// changing them alters both results.
			return e.GetString(h, 1714, 8);
		}
		internal static string bx() {
			return e.GetString(h, 12362, 28);
		}
		internal static string bz() {
			return e.GetString(h, 32044, 54);
		}
		internal static string ca() {
			// Reads 15254–15305; dq begins at 15306, immediately after this slice ends.
			return e.GetString(h, 15254, 52);
		}
		internal static string cb() {
			return e.GetString(h, 9434, 70);
		}
		internal static string cc() {
			return e.GetString(h, 5028, 20);
		}
		internal static string cd() {
			return e.GetString(h, 27582, 86);
		}
		internal static string ce() {
			return e.GetString(h, 7086, 40);
		}
		internal static string µ() {
			return e.GetString(h, 6050, 18);
		}
		internal static string cf() {
			return e.GetString(h, 28700, 168);
		}
		internal static string cg() {
			return e.GetString(h, 11964, 116);
		}
		internal static string ch() {
			return e.GetString(h, 34054, 60);
		}
		internal static string ci() {
			return e.GetString(h, 42404, 28);
		}
		internal static string º() {
			return e.GetString(h, 22682, 28);
		}
		internal static string cj() {
			return e.GetString(h, 31664, 26);
		}
		internal static string ck() {
			return e.GetString(h, 31012, 98);
		}
		internal static string cl() {
			// Spans 15618–15779, which wholly contains fb (15672–15689) and jb (15732–15735). gp
			// (15560–15617) ends one byte before this slice begins.
			return e.GetString(h, 15618, 162);
		}
		internal static string cm() {
			// Spans 8422–8501, which wholly contains ρ (8428–8461) and ϋ (8464–8501). ϋ ends on
			// the same final byte as this slice.
			return e.GetString(h, 8422, 80);
		}
		internal static string cn() {
			return e.GetString(h, 27706, 138);
		}
		internal static string Έ() {
			return e.GetString(h, 30476, 138);
		}
		internal static string Ή() {
			return e.GetString(h, 33902, 152);
		}
		internal static string Ί() {
			return e.GetString(h, 9926, 72);
		}
		internal static string Ό() {
			return e.GetString(h, 37236, 142);
		}
		internal static string Ύ() {
			return e.GetString(h, 40334, 138);
		}
		internal static string Ώ() {
			return e.GetString(h, 11662, 134);
		}
		internal static string ΐ() {
			return e.GetString(h, 3366, 130);
		}
		internal static string Α() {
			return e.GetString(h, 6786, 130);
		}
		internal static string Β() {
			return e.GetString(h, 10270, 154);
		}
		internal static string Γ() {
			// Spans 14132–14285, which contains σ (14176–14207). Й ends at 14131, just before this
			// slice, and cz begins at 14286, just after it.
			return e.GetString(h, 14132, 154);
		}
		internal static string Δ() {
			return e.GetString(h, 28108, 144);
		}
		internal static string Ε() {
			return e.GetString(h, 20660, 140);
		}
		internal static string Ζ() {
			// Spans 11466–11513, and ύ (11488–11513) is its tail. Μ (11358–11401), io
			// (11402–11443) and hp (11444–11465) lead up to this start without gaps, giving one
			// continuous run from 11358.
			return e.GetString(h, 11466, 48);
		}
		internal static string Η() {
			return e.GetString(h, 23430, 134);
		}
		internal static string Θ() {
			return e.GetString(h, 26314, 130);
		}
		internal static string Ι() {
			return e.GetString(h, 40012, 126);
		}
		internal static string Κ() {
			return e.GetString(h, 31772, 126);
		}
		internal static string Λ() {
			return e.GetString(h, 34710, 140);
		}
		internal static string Μ() {
			return e.GetString(h, 11358, 44);
		}
		internal static string Ξ() {
			return e.GetString(h, 37892, 132);
		}
		internal static string Ο() {
			return e.GetString(h, 40490, 122);
		}
		internal static string Π() {
			return e.GetString(h, 12988, 136);
		}
		internal static string Ρ() {
			// Spans 3984–4133, which contains δ (4028–4071).
			return e.GetString(h, 3984, 150);
		}
		internal static string Σ() {
			// Spans 7436–7575, which contains γ (7480–7513). kg begins at 7576, directly after
			// this slice.
			return e.GetString(h, 7436, 140);
		}
		internal static string Τ() {
			// Spans 10434–10555, which contains β (10478–10493). kc (10424–10433) ends one byte
			// before this start.
			return e.GetString(h, 10434, 122);
		}
		internal static string Υ() {
			// Spans 13942–14089, which contains α (13986–14027). Together with kr, А, da, Й, Γ and
			// cz it forms the gap-free run 13760–14289. Shifting any boundary in that chain
			// changes what its neighbours decode.
			return e.GetString(h, 13942, 148);
		}
		internal static string Φ() {
			// Spans 17040–17177, which contains ΰ (17084–17115).
			return e.GetString(h, 17040, 138);
		}
		internal static string Χ() {
			// Spans 20814–20965, which contains ί (20858–20903). dt's six bytes from 20808 end at
			// 20813, right before this start.
			return e.GetString(h, 20814, 152);
		}
		internal static string Ψ() {
			// Spans 23656–23793, which contains ή (23700–23731). jj (23638–23655) ends just before
			// this slice, and р starts at 23794 just after it.
			return e.GetString(h, 23656, 138);
		}
		internal static string Ω() {
			return e.GetString(h, 7730, 64);
		}
		internal static string Ϊ() {
			return e.GetString(h, 18378, 82);
		}
		internal static string Ϋ() {
			return e.GetString(h, 42352, 18);
		}
		internal static string ά() {
			return e.GetString(h, 41780, 26);
		}
		internal static string έ() {
			return e.GetString(h, 29486, 32);
		}
		internal static string ή() {
			return e.GetString(h, 23700, 32);
		}
		internal static string ί() {
			return e.GetString(h, 20858, 46);
		}
		internal static string ΰ() {
			return e.GetString(h, 17084, 32);
		}
		internal static string α() {
			return e.GetString(h, 13986, 42);
		}
		internal static string β() {
			return e.GetString(h, 10478, 16);
		}
		internal static string γ() {
			return e.GetString(h, 7480, 34);
		}
		internal static string δ() {
			return e.GetString(h, 4028, 44);
		}
		internal static string ε() {
			return e.GetString(h, 32320, 22);
		}
		internal static string ζ() {
			return e.GetString(h, 2466, 14);
		}
		internal static string η() {
			return e.GetString(h, 14876, 14);
		}
		internal static string θ() {
			return e.GetString(h, 31326, 40);
		}
		internal static string ι() {
			return e.GetString(h, 13032, 22);
		}
		internal static string κ() {
			return e.GetString(h, 30020, 18);
		}
		internal static string λ() {
			return e.GetString(h, 8240, 22);
		}
		internal static string μ() {
			return e.GetString(h, 33782, 52);
		}
		internal static string ν() {
			return e.GetString(h, 7708, 22);
		}
		internal static string ξ() {
			return e.GetString(h, 33174, 30);
		}
		internal static string ο() {
			return e.GetString(h, 16674, 14);
		}
		internal static string π() {
			return e.GetString(h, 31708, 22);
		}
		internal static string ρ() {
			return e.GetString(h, 8428, 34);
		}
		internal static string ς() {
			return e.GetString(h, 36896, 48);
		}
		internal static string σ() {
			return e.GetString(h, 14176, 32);
		}
		internal static string τ() {
			return e.GetString(h, 10314, 32);
		}
		internal static string υ() {
			return e.GetString(h, 2112, 8);
		}
		internal static string φ() {
			return e.GetString(h, 9896, 12);
		}
		internal static string χ() {
			return e.GetString(h, 23474, 16);
		}
		internal static string ψ() {
			return e.GetString(h, 34474, 20);
		}
		internal static string ω() {
			return e.GetString(h, 3442, 30);
		}
		internal static string ϊ() {
			return e.GetString(h, 38940, 56);
		}
		internal static string ϋ() {
			return e.GetString(h, 8464, 38);
		}
		internal static string ό() {
			return e.GetString(h, 41284, 44);
		}
		internal static string ύ() {
			return e.GetString(h, 11488, 26);
		}
		internal static string ώ() {
			// Spans 1748–1909, which contains both б (1792–1819) and в (1844–1885).
			return e.GetString(h, 1748, 162);
		}
		internal static string Ё() {
			return e.GetString(h, 5892, 158);
		}
		internal static string Ђ() {
			return e.GetString(h, 9234, 158);
		}
		internal static string Ѓ() {
			return e.GetString(h, 13294, 158);
		}
		internal static string Є() {
			return e.GetString(h, 16630, 148);
		}
		internal static string Ѕ() {
			return e.GetString(h, 20486, 156);
		}
		internal static string І() {
			return e.GetString(h, 36986, 158);
		}
		internal static string Ї() {
			return e.GetString(h, 27352, 166);
		}
		internal static string Ј() {
			return e.GetString(h, 31110, 162);
		}
		internal static string Љ() {
			return e.GetString(h, 34198, 158);
		}
		internal static string Њ() {
			return e.GetString(h, 38370, 174);
		}
		internal static string Ћ() {
			return e.GetString(h, 41806, 168);
		}
		internal static string Ќ() {
			return e.GetString(h, 2794, 160);
		}
		internal static string Ў() {
			return e.GetString(h, 6616, 154);
		}
		internal static string Џ() {
			return e.GetString(h, 10034, 158);
		}
		internal static string А() {
			return e.GetString(h, 13784, 152);
		}
		internal static string Б() {
			return e.GetString(h, 17964, 170);
		}
		internal static string В() {
			return e.GetString(h, 21362, 156);
		}
		internal static string Г() {
			return e.GetString(h, 24416, 146);
		}
		internal static string Д() {
			return e.GetString(h, 27884, 156);
		}
		internal static string Е() {
			return e.GetString(h, 19888, 166);
		}
		internal static string Ж() {
			return e.GetString(h, 35220, 180);
		}
		internal static string З() {
			return e.GetString(h, 36386, 54);
		}
		internal static string И() {
			return e.GetString(h, 41328, 36);
		}
		internal static string Й() {
			return e.GetString(h, 14090, 42);
		}
		internal static string К() {
			return e.GetString(h, 35264, 52);
		}
		internal static string Л() {
			return e.GetString(h, 19932, 38);
		}
		internal static string М() {
			return e.GetString(h, 37472, 40);
		}
		internal static string Н() {
			return e.GetString(h, 19994, 36);
		}
		internal static string О() {
			return e.GetString(h, 15978, 60);
		}
		internal static string П() {
			return e.GetString(h, 14692, 22);
		}
		internal static string Р() {
			// Same start 10314 as τ but only 12 bytes against τ's 32, so its bytes are τ's first
			// twelve.
			return e.GetString(h, 10314, 12);
		}
		internal static string С() {
			return e.GetString(h, 4418, 22);
		}
		internal static string Т() {
			return e.GetString(h, 18008, 36);
		}
		internal static string У() {
			return e.GetString(h, 12970, 18);
		}
		internal static string Ф() {
			return e.GetString(h, 10078, 24);
		}
		internal static string Ч() {
			return e.GetString(h, 6660, 20);
		}
		internal static string Ц() {
			return e.GetString(h, 2838, 26);
		}
		internal static string aeu() {
			return e.GetString(h, 10826, 34);
		}
		internal static string Ш() {
			return e.GetString(h, 38414, 40);
		}
		internal static string Щ() {
			return e.GetString(h, 24852, 24);
		}
		internal static string Ъ() {
			return e.GetString(h, 8038, 28);
		}
		internal static string Ы() {
			return e.GetString(h, 7282, 32);
		}
		internal static string Ь() {
			return e.GetString(h, 22732, 24);
		}
		internal static string Э() {
			return e.GetString(h, 6068, 22);
		}
		internal static string Ю() {
			return e.GetString(h, 5398, 24);
		}
		internal static string Я() {
			return e.GetString(h, 4752, 24);
		}
		internal static string а() {
			return e.GetString(h, 5936, 24);
		}
		internal static string б() {
			return e.GetString(h, 1792, 28);
		}
		internal static string в() {
			return e.GetString(h, 1844, 42);
		}
		internal static string г() {
			return e.GetString(h, 20422, 64);
		}
		internal static string д() {
			return e.GetString(h, 24562, 32);
		}
		internal static string е() {
			return e.GetString(h, 19118, 32);
		}
		internal static string ж() {
			// Same start 19076 as є. This reads 126 bytes and є reads 124, so this result covers
			// є's bytes plus two more. ir (19044–19075) ends directly before both.
			return e.GetString(h, 19076, 126);
		}
		internal static string з() {
			// Starts at 1276 like щ. This reads 24 bytes and щ reads 54, so щ's slice extends 30
			// bytes past this one.
			return e.GetString(h, 1276, 24);
		}
		internal static string и() {
			return e.GetString(h, 26080, 40);
		}
		internal static string й() {
			return e.GetString(h, 24876, 16);
		}
		internal static string к() {
			return e.GetString(h, 22082, 8);
		}
		internal static string л() {
			return e.GetString(h, 12866, 8);
		}
		internal static string м() {
			return e.GetString(h, 4212, 2);
		}
		internal static string н() {
			return e.GetString(h, 21518, 42);
		}
		internal static string о() {
			return e.GetString(h, 15964, 10);
		}
		internal static string п() {
			// Shares start 7218 with kh. This reads 12 bytes and kh reads 24.
			return e.GetString(h, 7218, 12);
		}
		internal static string р() {
			return e.GetString(h, 23794, 6);
		}
		internal static string с() {
			return e.GetString(h, 20448, 38);
		}
		internal static string т() {
			return e.GetString(h, 21602, 8);
		}
		internal static string у() {
			// Shares start 21518 with н. This reads 26 bytes and н reads 42.
			return e.GetString(h, 21518, 26);
		}
		internal static string ф() {
			return e.GetString(h, 22710, 22);
		}
		internal static string ч() {
			return e.GetString(h, 2674, 2);
		}
		internal static string ц() {
			return e.GetString(h, 25666, 56);
		}
		internal static string aev() {
			// Shares start 3052 with ќ. This reads 8 bytes and ќ reads 24.
			return e.GetString(h, 3052, 8);
		}
		internal static string ш() {
			return e.GetString(h, 24342, 22);
		}
		internal static string щ() {
			return e.GetString(h, 1276, 54);
		}
		internal static string ъ() {
			return e.GetString(h, 38802, 34);
		}
		internal static string ы() {
			return e.GetString(h, 38760, 126);
		}
		internal static string ь() {
			return e.GetString(h, 35840, 104);
		}
		internal static string э() {
			return e.GetString(h, 7242, 34);
		}
		internal static string ю() {
			return e.GetString(h, 32724, 126);
		}
		internal static string я() {
			return e.GetString(h, 29134, 30);
		}
		internal static string ё() {
			return e.GetString(h, 29092, 122);
		}
		internal static string ђ() {
			return e.GetString(h, 2154, 28);
		}
		internal static string ѓ() {
			return e.GetString(h, 26822, 38);
		}
		internal static string є() {
			return e.GetString(h, 19076, 124);
		}
		internal static string ѕ() {
			return e.GetString(h, 29518, 100);
		}
		internal static string і() {
			return e.GetString(h, 8510, 36);
		}
		internal static string ї() {
			return e.GetString(h, 42674, 90);
		}
		internal static string ј() {
			return e.GetString(h, 40940, 64);
		}
		internal static string љ() {
			return e.GetString(h, 6916, 8);
		}
		internal static string њ() {
			return e.GetString(h, 4312, 26);
		}
		internal static string ћ() {
			return e.GetString(h, 3124, 30);
		}
		internal static string ќ() {
			return e.GetString(h, 3052, 24);
		}
		internal static string ў() {
			return e.GetString(h, 2062, 34);
		}
		internal static string џ() {
			return e.GetString(h, 1180, 30);
		}
		internal static string Ґ() {
			return e.GetString(h, 616, 32);
		}
		internal static string ґ() {
			return e.GetString(h, 3614, 28);
		}
		internal static string Ғ() {
			return e.GetString(h, 40916, 24);
		}
		internal static string ғ() {
			return e.GetString(h, 5834, 58);
		}
		internal static string Җ() {
			return e.GetString(h, 4484, 56);
		}
		internal static string җ() {
			return e.GetString(h, 12208, 46);
		}
		internal static string Қ() {
			return e.GetString(h, 33834, 58);
		}
		internal static string қ() {
			return e.GetString(h, 11796, 8);
		}
		internal static string Ҝ() {
			return e.GetString(h, 34850, 36);
		}
		internal static string ҝ() {
			return e.GetString(h, 14604, 88);
		}
		internal static string Ң() {
			// Spans 18848–19043. ir follows at 19044 and ж at 19076, so the three form one
			// unbroken region up to byte 19201.
			return e.GetString(h, 18848, 196);
		}
		internal static string ң() {
			return e.GetString(h, 21042, 90);
		}
		internal static string Ү() {
			return e.GetString(h, 4698, 4);
		}
		internal static string ү() {
			return e.GetString(h, 3970, 6);
		}
		internal static string Ұ() {
			return e.GetString(h, 39034, 34);
		}
		internal static string ұ() {
			return e.GetString(h, 24048, 94);
		}
		internal static string Ҳ() {
			return e.GetString(h, 37454, 18);
		}
		internal static string ҳ() {
			return e.GetString(h, 36554, 46);
		}
		internal static string Ҹ() {
			return e.GetString(h, 36156, 20);
		}
		internal static string ҹ() {
			return e.GetString(h, 38544, 18);
		}
		internal static string Һ() {
			return e.GetString(h, 28848, 20);
		}
		internal static string һ() {
			return e.GetString(h, 40236, 78);
		}
		internal static string Ә() {
			return e.GetString(h, 1694, 10);
		}
		internal static string ә() {
			return e.GetString(h, 41398, 60);
		}
		internal static string Ө() {
			return e.GetString(h, 988, 58);
		}
		internal static string ө() {
			return e.GetString(h, 42530, 52);
		}
		internal static string co() {
			// Same start 1694 as Ә. This reads 8 bytes and Ә reads 10, two more.
			return e.GetString(h, 1694, 8);
		}
		internal static string cp() {
			return e.GetString(h, 5450, 148);
		}
		internal static string cq() {
			return e.GetString(h, 852, 2);
		}
		internal static string cr() {
			return e.GetString(h, 1398, 50);
		}
		internal static string cs() {
			return e.GetString(h, 19804, 20);
		}
		internal static string ct() {
			return e.GetString(h, 42764, 16);
		}
		internal static string cu() {
			return e.GetString(h, 11140, 16);
		}
		internal static string cv() {
			return e.GetString(h, 11134, 34);
		}
		internal static string cw() {
			// Spans 9638–9751, which contains the smaller slices cx (9648–9651), cy (9656–9661),
			// dd (9666–9677) and de (9682–9699).
			return e.GetString(h, 9638, 114);
		}
		internal static string cx() {
			return e.GetString(h, 9648, 4);
		}
		internal static string cy() {
			return e.GetString(h, 9656, 6);
		}
		internal static string cz() {
			return e.GetString(h, 14286, 4);
		}
		internal static string da() {
			return e.GetString(h, 13936, 6);
		}
		internal static string db() {
			return e.GetString(h, 13620, 4);
		}
		internal static string dc() {
			return e.GetString(h, 13534, 6);
		}
		internal static string dd() {
			return e.GetString(h, 9666, 12);
		}
		internal static string de() {
			return e.GetString(h, 9682, 18);
		}
		internal static string df() {
			return e.GetString(h, 12706, 20);
		}
		internal static string dg() {
			return e.GetString(h, 22666, 16);
		}
		internal static string dh() {
			return e.GetString(h, 12174, 34);
		}
		internal static string di() {
			return e.GetString(h, 14930, 20);
		}
		internal static string dj() {
			return e.GetString(h, 19550, 142);
		}
		internal static string dk() {
			return e.GetString(h, 28868, 16);
		}
		internal static string dl() {
			return e.GetString(h, 16042, 32);
		}
		internal static string dm() {
			return e.GetString(h, 24322, 8);
		}
		internal static string dn() {
			return e.GetString(h, 3034, 8);
		}
		internal static string dp() {
			return e.GetString(h, 546, 6);
		}
		internal static string dq() {
			return e.GetString(h, 15306, 16);
		}
		internal static string dr() {
			return e.GetString(h, 92, 2);
		}
		internal static string ds() {
			// Same start 20808 as dt. This reads 4 bytes and dt reads 6.
			return e.GetString(h, 20808, 4);
		}
		internal static string dt() {
			return e.GetString(h, 20808, 6);
		}
		internal static string du() {
			return e.GetString(h, 2, 2);
		}
		internal static string dv() {
			return e.GetString(h, 10, 2);
		}
		internal static string dw() {
			return e.GetString(h, 276, 4);
		}
		internal static string dx() {
			return e.GetString(h, 20300, 8);
		}
		internal static string dy() {
			return e.GetString(h, 1434, 2);
		}
		internal static string dz() {
			return e.GetString(h, 26, 2);
		}
		internal static string ea() {
			return e.GetString(h, 684, 4);
		}
		internal static string eb() {
			return e.GetString(h, 19768, 10);
		}
		internal static string ec() {
			return e.GetString(h, 1042, 2);
		}
		internal static string ed() {
			return e.GetString(h, 29800, 14);
		}
		internal static string ee() {
			// Shares start 3706 with km. This reads 2 bytes and km reads 38.
			return e.GetString(h, 3706, 2);
		}
		internal static string ef() {
			return e.GetString(h, 32492, 18);
		}
		internal static string eg() {
			return e.GetString(h, 2170, 12);
		}
		internal static string eh() {
			return e.GetString(h, 38234, 24);
		}
		internal static string ei() {
			return e.GetString(h, 21560, 26);
		}
		internal static string ej() {
			return e.GetString(h, 230, 2);
		}
		internal static string ek() {
			return e.GetString(h, 258, 2);
		}
		internal static string el() {
			return e.GetString(h, 530, 24);
		}
		internal static string em() {
			return e.GetString(h, 12676, 30);
		}
		internal static string en() {
			return e.GetString(h, 28912, 48);
		}
		internal static string eo() {
			return e.GetString(h, 1704, 18);
		}
		internal static string ep() {
			return e.GetString(h, 3344, 22);
		}
		internal static string eq() {
			return e.GetString(h, 2954, 34);
		}
		internal static string er() {
			return e.GetString(h, 234, 24);
		}
		internal static string es() {
			return e.GetString(h, 25538, 28);
		}
		internal static string et() {
			return e.GetString(h, 1926, 26);
		}
		internal static string eu() {
			return e.GetString(h, 32850, 44);
		}
		internal static string ev() {
			return e.GetString(h, 8384, 38);
		}
		internal static string ew() {
			return e.GetString(h, 33544, 46);
		}
		internal static string ex() {
			// Shares start 34554 with ff. This reads 18 bytes and ff reads 42.
			return e.GetString(h, 34554, 18);
		}
		internal static string ey() {
			return e.GetString(h, 25516, 22);
		}
		internal static string ez() {
			return e.GetString(h, 12026, 14);
		}
		internal static string fa() {
			return e.GetString(h, 22756, 14);
		}
		internal static string fb() {
			return e.GetString(h, 15672, 18);
		}
		internal static string fc() {
			return e.GetString(h, 26200, 12);
		}
		internal static string fd() {
			return e.GetString(h, 25768, 12);
		}
		internal static string fe() {
			return e.GetString(h, 22220, 38);
		}
		internal static string ff() {
			return e.GetString(h, 34554, 42);
		}
		internal static string fg() {
			return e.GetString(h, 25212, 14);
		}
		internal static string fh() {
			return e.GetString(h, 24892, 22);
		}
		internal static string fi() {
			return e.GetString(h, 28, 2);
		}
		internal static string fj() {
			return e.GetString(h, 30614, 54);
		}
		internal static string fk() {
			return e.GetString(h, 1924, 2);
		}
		internal static string fl() {
			return e.GetString(h, 15836, 12);
		}
		internal static string fm() {
			return e.GetString(h, 1210, 8);
		}
		internal static string fn() {
			return e.GetString(h, 6090, 34);
		}
		internal static string fo() {
			return e.GetString(h, 36514, 40);
		}
		internal static string fp() {
			return e.GetString(h, 38926, 14);
		}
		internal static string fq() {
			return e.GetString(h, 38562, 12);
		}
		internal static string fr() {
			return e.GetString(h, 876, 4);
		}
		internal static string fs() {
			return e.GetString(h, 9814, 4);
		}
		internal static string ft() {
			return e.GetString(h, 37512, 32);
		}
		internal static string fu() {
			// Shares start 20054 with gs. This reads 32 bytes and gs reads 114.
			return e.GetString(h, 20054, 32);
		}
		internal static string fv() {
			// Furthest slice in h: 42860 + 72 = 42932, so its last byte is 42931. This fixes the
			// minimum array length every method needs.
			return e.GetString(h, 42860, 72);
		}
		internal static string fw() {
			// Shares start 15836 with fl. This reads 10 bytes and fl reads 12.
			return e.GetString(h, 15836, 10);
		}
		internal static string fx() {
			// Shares start 1210 with fm. This reads 6 bytes and fm reads 8.
			return e.GetString(h, 1210, 6);
		}
		internal static string fy() {
			return e.GetString(h, 41090, 20);
		}
		internal static string fz() {
			return e.GetString(h, 40698, 78);
		}
		internal static string ga() {
			return e.GetString(h, 936, 52);
		}
		internal static string gb() {
			return e.GetString(h, 4540, 8);
		}
		internal static string gc() {
			return e.GetString(h, 704, 22);
		}
		internal static string gd() {
			return e.GetString(h, 3582, 32);
		}
		internal static string ge() {
			return e.GetString(h, 23354, 62);
		}
		internal static string gf() {
			return e.GetString(h, 6454, 74);
		}
		internal static string gg() {
			return e.GetString(h, 3652, 12);
		}
		internal static string gh() {
			return e.GetString(h, 3642, 22);
		}
		internal static string gi() {
			return e.GetString(h, 10964, 72);
		}
		internal static string gj() {
			return e.GetString(h, 8714, 112);
		}
		internal static string gk() {
			return e.GetString(h, 8274, 20);
		}
		internal static string gl() {
			return e.GetString(h, 8568, 16);
		}
		internal static string gm() {
			return e.GetString(h, 12480, 76);
		}
		internal static string gn() {
			return e.GetString(h, 328, 2);
		}
		internal static string go() {
			return e.GetString(h, 2662, 2);
		}
		internal static string gp() {
			return e.GetString(h, 15560, 58);
		}
		internal static string gq() {
			return e.GetString(h, 14322, 70);
		}
		internal static string gr() {
			return e.GetString(h, 36818, 78);
		}
		internal static string gs() {
			return e.GetString(h, 20054, 114);
		}
		internal static string gt() {
			return e.GetString(h, 22278, 26);
		}
		internal static string gu() {
			return e.GetString(h, 21782, 82);
		}
		internal static string gv() {
			return e.GetString(h, 390, 12);
		}
		internal static string gw() {
			return e.GetString(h, 3286, 58);
		}
		internal static string gx() {
			return e.GetString(h, 24792, 42);
		}
		internal static string gy() {
			return e.GetString(h, 24014, 34);
		}
		internal static string gz() {
			return e.GetString(h, 802, 18);
		}
		internal static string ha() {
			return e.GetString(h, 854, 22);
		}
		internal static string hb() {
			return e.GetString(h, 446, 30);
		}
		internal static string hc() {
			return e.GetString(h, 42644, 30);
		}
		internal static string hd() {
			return e.GetString(h, 42132, 22);
		}
		internal static string he() {
			return e.GetString(h, 41598, 38);
		}
		internal static string hf() {
			return e.GetString(h, 40862, 40);
		}
		internal static string hg() {
			return e.GetString(h, 39808, 32);
		}
		internal static string hh() {
			return e.GetString(h, 39190, 20);
		}
		internal static string hi() {
			return e.GetString(h, 38726, 34);
		}
		internal static string hj() {
			return e.GetString(h, 16486, 28);
		}
		internal static string hk() {
			return e.GetString(h, 15944, 30);
		}
		internal static string hl() {
			return e.GetString(h, 36348, 38);
		}
		internal static string hm() {
			return e.GetString(h, 14392, 58);
		}
		internal static string hn() {
			return e.GetString(h, 34134, 30);
		}
		internal static string ho() {
			return e.GetString(h, 33514, 30);
		}
		internal static string hp() {
			return e.GetString(h, 11444, 22);
		}
		internal static string hq() {
			return e.GetString(h, 32098, 24);
		}
		internal static string aew() {
			return e.GetString(h, 31582, 30);
		}
		internal static string hr() {
			return e.GetString(h, 40776, 38);
		}
		internal static string hs() {
			return e.GetString(h, 8584, 62);
		}
		internal static string ht() {
			return e.GetString(h, 29246, 34);
		}
		internal static string hu() {
			return e.GetString(h, 28608, 36);
		}
		internal static string hv() {
			return e.GetString(h, 5346, 12);
		}
		internal static string hw() {
			return e.GetString(h, 27518, 18);
		}
		internal static string hx() {
			return e.GetString(h, 27320, 32);
		}
		internal static string hy() {
			return e.GetString(h, 4548, 48);
		}
		internal static string hz() {
			return e.GetString(h, 41364, 34);
		}
		internal static string ia() {
			return e.GetString(h, 8646, 20);
		}
		internal static string ib() {
			return e.GetString(h, 1540, 8);
		}
		internal static string ic() {
			return e.GetString(h, 2136, 18);
		}
		internal static string id() {
			return e.GetString(h, 9392, 42);
		}
		internal static string ie() {
			return e.GetString(h, 29618, 182);
		}
		internal static string ig() {
			return e.GetString(h, 4356, 18);
		}
		internal static string ih() {
			return e.GetString(h, 3680, 26);
		}
		internal static string ii() {
			return e.GetString(h, 3154, 32);
		}
		internal static string ij() {
			return e.GetString(h, 15930, 14);
		}
		internal static string ik() {
			return e.GetString(h, 14714, 44);
		}
		internal static string il() {
			return e.GetString(h, 13452, 44);
		}
		internal static string im() {
			return e.GetString(h, 12310, 52);
		}
		internal static string io() {
			return e.GetString(h, 11402, 42);
		}
		internal static string ip() {
			return e.GetString(h, 31470, 60);
		}
		internal static string iq() {
			return e.GetString(h, 16778, 50);
		}
		internal static string ir() {
			return e.GetString(h, 19044, 32);
		}
		internal static string it() {
			return e.GetString(h, 15786, 50);
		}
		internal static string iu() {
			return e.GetString(h, 19728, 40);
		}
		internal static string iv() {
			return e.GetString(h, 18486, 48);
		}
		internal static string iw() {
			return e.GetString(h, 20214, 14);
		}
		internal static string ix() {
			return e.GetString(h, 22494, 32);
		}
		internal static string iy() {
			return e.GetString(h, 21268, 42);
		}
		internal static string aex() {
			return e.GetString(h, 27844, 40);
		}
		internal static string iz() {
			return e.GetString(h, 6516, 12);
		}
		internal static string ja() {
			return e.GetString(h, 26964, 24);
		}
		internal static string jb() {
			return e.GetString(h, 15732, 4);
		}
		internal static string jc() {
			return e.GetString(h, 26186, 14);
		}
		internal static string jd() {
			return e.GetString(h, 1922, 2);
		}
		internal static string je() {
			return e.GetString(h, 4338, 18);
		}
		internal static string jf() {
			return e.GetString(h, 3664, 16);
		}
		internal static string jg() {
			return e.GetString(h, 24834, 18);
		}
		internal static string jh() {
			return e.GetString(h, 3014, 20);
		}
		internal static string ji() {
			return e.GetString(h, 622, 14);
		}
		internal static string jj() {
			return e.GetString(h, 23638, 18);
		}
		internal static string jk() {
			return e.GetString(h, 23034, 20);
		}
		internal static string jl() {
			return e.GetString(h, 22550, 16);
		}
		internal static string jm() {
			return e.GetString(h, 22258, 20);
		}
		internal static string jn() {
			return e.GetString(h, 21934, 36);
		}
		internal static string jo() {
			// Shares start 226 with jp. This reads 2 bytes and jp reads 4.
			return e.GetString(h, 226, 2);
		}
		internal static string jp() {
			return e.GetString(h, 226, 4);
		}
		internal static string jq() {
			return e.GetString(h, 30418, 58);
		}
		internal static string jr() {
			return e.GetString(h, 29286, 66);
		}
		internal static string js() {
			return e.GetString(h, 33326, 20);
		}
		internal static string jt() {
			return e.GetString(h, 32894, 44);
		}
		internal static string ju() {
			return e.GetString(h, 26146, 40);
		}
		internal static string jv() {
			return e.GetString(h, 31730, 42);
		}
		internal static string jw() {
			return e.GetString(h, 34416, 58);
		}
		internal static string jx() {
			return e.GetString(h, 42154, 102);
		}
		internal static string jy() {
			return e.GetString(h, 35400, 42);
		}
		internal static string jz() {
			return e.GetString(h, 39840, 166);
		}
		internal static string ka() {
			return e.GetString(h, 36222, 36);
		}
		internal static string kb() {
			return e.GetString(h, 334, 56);
		}
		internal static string kc() {
			return e.GetString(h, 10424, 10);
		}
		internal static string kd() {
			return e.GetString(h, 9908, 18);
		}
		internal static string ke() {
			return e.GetString(h, 9202, 32);
		}
		internal static string kf() {
			return e.GetString(h, 8666, 24);
		}
		internal static string kg() {
			return e.GetString(h, 7576, 16);
		}
		internal static string kh() {
			return e.GetString(h, 7218, 24);
		}
		internal static string ki() {
			return e.GetString(h, 898, 12);
		}
		internal static string kj() {
			return e.GetString(h, 6528, 32);
		}
		internal static string kk() {
			return e.GetString(h, 5422, 28);
		}
		internal static string kl() {
			return e.GetString(h, 4714, 38);
		}
		internal static string km() {
			return e.GetString(h, 3706, 38);
		}
		internal static string kn() {
			return e.GetString(h, 1548, 58);
		}
		internal static string ko() {
			return e.GetString(h, 34, 2);
		}
		internal static string kp() {
			return e.GetString(h, 14926, 4);
		}
		internal static string kq() {
			return e.GetString(h, 15102, 50);
		}
		internal static string kr() {
			return e.GetString(h, 13760, 24);
		}
		internal static string ks() {
			return e.GetString(h, 13172, 94);
		}
		internal static string kt() {
			// Reads 1606–1639. kn (1548–1605) ends one byte earlier, and ib (1540–1547) ends just
			// before kn. The three therefore cover 1540–1639 with no gap, so changing kn's count
			// would overlap or separate this slice.
			return e.GetString(h, 1606, 34);
		}
	}
}
