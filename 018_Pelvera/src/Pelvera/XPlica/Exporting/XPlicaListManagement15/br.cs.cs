/*
 * Returns strings from parameterless static accessors on the partial class br. Each accessor
 * passes the static member br.h, a fixed start and a fixed count to br.e.GetString and returns
 * that call's result, so br.e must be non-null before any accessor runs, or the call throws a
 * NullReferenceException. Nothing here caches a result or keeps state between calls, so every call
 * repeats the GetString call. Reading each pair of numbers as a start and a count, several
 * accessors share a start, lie inside one another's ranges, or begin exactly where another range
 * ends, so they draw on shared parts of br.h.
 */
using System.Runtime.CompilerServices;
using System.Text;
namespace Pelvera.XPlica.Exporting.XPlicaListManagement15
{
	internal sealed partial class br
	{
		/// <summary>
		/// Reads from start 99102 for 46, which covers positions 99102 through 99147 (start plus
		/// count, less one); the other accessors follow the same rule for their own pairs of
		/// numbers.
		/// </summary>
		internal static string aim()
		{
			return br.e.GetString(br.h, 99102, 46);
		}

		internal static string ain()
		{
			return br.e.GetString(br.h, 97920, 28);
		}

		internal static string aio()
		{
			return br.e.GetString(br.h, 18630, 22);
		}

		/// <summary>
		/// The range 96600–96649 begins exactly where atq's range ends, since 96522 + 78 = 96600,
		/// so lengthening atq's count would run into this accessor's range.
		/// </summary>
		internal static string aip()
		{
			return br.e.GetString(br.h, 96600, 50);
		}

		/// <summary>
		/// Start 14420 is the position just past both asj (14368 + 52) and aug (14398 + 22), so
		/// those two ranges end where this four-position range begins.
		/// </summary>
		internal static string aiq()
		{
			return br.e.GetString(br.h, 14420, 4);
		}

		internal static string air()
		{
			return br.e.GetString(br.h, 93784, 48);
		}

		internal static string ais()
		{
			return br.e.GetString(br.h, 92504, 72);
		}

		internal static string ait()
		{
			return br.e.GetString(br.h, 90862, 36);
		}

		/// <summary>
		/// Covers 89794–89827; amt starts at 89828, the next position, so the two ranges sit back
		/// to back in br.h.
		/// </summary>
		internal static string aiu()
		{
			return br.e.GetString(br.h, 89794, 34);
		}

		internal static string aiv()
		{
			return br.e.GetString(br.h, 87070, 62);
		}

		internal static string aiw()
		{
			return br.e.GetString(br.h, 1736, 4);
		}

		internal static string aix()
		{
			return br.e.GetString(br.h, 85984, 18);
		}

		/// <summary>
		/// Positions 144–145 lie inside awy's range 110–165 and end just before alf starts at 146,
		/// so a change to these positions of br.h also changes what awy returns.
		/// </summary>
		internal static string aiy()
		{
			return br.e.GetString(br.h, 144, 2);
		}

		internal static string aiz()
		{
			return br.e.GetString(br.h, 27924, 2);
		}

		/// <summary>
		/// Covers 46530–46555, and avi starts at 46556 right after it; widening this count would
		/// take in positions that avi reads.
		/// </summary>
		internal static string aja()
		{
			return br.e.GetString(br.h, 46530, 26);
		}

		internal static string ajb()
		{
			return br.e.GetString(br.h, 35756, 20);
		}

		internal static string ajc()
		{
			return br.e.GetString(br.h, 85452, 62);
		}

		internal static string ajd()
		{
			return br.e.GetString(br.h, 83600, 54);
		}

		/// <summary>
		/// Start 82372 follows als directly (82330 + 42 = 82372), so als and this accessor read
		/// back-to-back ranges.
		/// </summary>
		internal static string aje()
		{
			return br.e.GetString(br.h, 82372, 64);
		}

		internal static string ajf()
		{
			return br.e.GetString(br.h, 62532, 8);
		}

		internal static string ajg()
		{
			return br.e.GetString(br.h, 5650, 6);
		}

		internal static string ajh()
		{
			return br.e.GetString(br.h, 96678, 14);
		}

		/// <summary>
		/// Covers 4156–4219, which contains amr's whole range 4194–4207 (4194 + 14 − 1), and avo
		/// starts at 4220 just after it. A change to br.h between 4194 and 4207 therefore alters
		/// the results of both this accessor and amr.
		/// </summary>
		internal static string aji()
		{
			return br.e.GetString(br.h, 4156, 64);
		}

		/// <summary>
		/// First of three back-to-back ranges: this one covers 36028–36049, aol covers 36050–36079
		/// and ala covers 36080–36111, each starting one past the previous end.
		/// </summary>
		internal static string ajj()
		{
			return br.e.GetString(br.h, 36028, 22);
		}

		internal static string ajk()
		{
			return br.e.GetString(br.h, 69248, 72);
		}

		/// <summary>
		/// Covers 38348–38459; aoi begins at 38460, so the two ranges meet with no gap.
		/// </summary>
		internal static string ajl()
		{
			return br.e.GetString(br.h, 38348, 112);
		}

		internal static string ajm()
		{
			return br.e.GetString(br.h, 12592, 70);
		}

		internal static string ajn()
		{
			return br.e.GetString(br.h, 15886, 22);
		}

		internal static string ajo()
		{
			return br.e.GetString(br.h, 15378, 16);
		}

		internal static string ajp()
		{
			return br.e.GetString(br.h, 14488, 20);
		}

		/// <summary>
		/// Start 58980 is one past the end of ayb's range (58936 + 44 = 58980).
		/// </summary>
		internal static string ajq()
		{
			return br.e.GetString(br.h, 58980, 26);
		}

		/// <summary>
		/// Start 47560 follows akn's range 47532–47559 directly.
		/// </summary>
		internal static string ajr()
		{
			return br.e.GetString(br.h, 47560, 82);
		}

		internal static string ajs()
		{
			return br.e.GetString(br.h, 21162, 12);
		}

		internal static string ajt()
		{
			return br.e.GetString(br.h, 20718, 46);
		}

		internal static string aju()
		{
			return br.e.GetString(br.h, 22514, 36);
		}

		internal static string ajv()
		{
			return br.e.GetString(br.h, 27412, 30);
		}

		internal static string ajw()
		{
			return br.e.GetString(br.h, 26638, 30);
		}

		internal static string ajx()
		{
			return br.e.GetString(br.h, 54450, 30);
		}

		internal static string ajy()
		{
			return br.e.GetString(br.h, 24262, 30);
		}

		/// <summary>
		/// Covers 23258–23283, and ana starts at 23284, the next position.
		/// </summary>
		internal static string ajz()
		{
			return br.e.GetString(br.h, 23258, 26);
		}

		internal static string aka()
		{
			return br.e.GetString(br.h, 10086, 4);
		}

		internal static string akb()
		{
			return br.e.GetString(br.h, 32404, 12);
		}

		internal static string akc()
		{
			return br.e.GetString(br.h, 32016, 46);
		}

		/// <summary>
		/// Begins right after alj, whose range 59158–59201 ends at 59202 − 1.
		/// </summary>
		internal static string akd()
		{
			return br.e.GetString(br.h, 59202, 42);
		}

		internal static string ake()
		{
			return br.e.GetString(br.h, 29082, 58);
		}

		internal static string akf()
		{
			return br.e.GetString(br.h, 54918, 18);
		}

		internal static string akg()
		{
			return br.e.GetString(br.h, 54370, 22);
		}

		/// <summary>
		/// Covers 53250–53279; aoz starts at 53280, the next position.
		/// </summary>
		internal static string akh()
		{
			return br.e.GetString(br.h, 53250, 30);
		}

		internal static string aki()
		{
			return br.e.GetString(br.h, 94916, 30);
		}

		internal static string akj()
		{
			return br.e.GetString(br.h, 44370, 22);
		}

		/// <summary>
		/// Start 52336 is one past the end of aox's 40-long read from 52296, while aou's 38-long
		/// read from the same start stops two positions short of it.
		/// </summary>
		internal static string akk()
		{
			return br.e.GetString(br.h, 52336, 38);
		}

		/// <summary>
		/// Covers 51098–51137, and ass begins at 51138 right after it.
		/// </summary>
		internal static string akl()
		{
			return br.e.GetString(br.h, 51098, 40);
		}

		/// <summary>
		/// Covers 49024–49043; aux starts at 49044, directly after.
		/// </summary>
		internal static string akm()
		{
			return br.e.GetString(br.h, 49024, 20);
		}

		internal static string akn()
		{
			return br.e.GetString(br.h, 47532, 28);
		}

		/// <summary>
		/// The range 45838–45867 ends at the same position as akp's 45830–45867, so this accessor
		/// returns a read of the last 30 of akp's 38 positions.
		/// </summary>
		internal static string ako()
		{
			return br.e.GetString(br.h, 45838, 30);
		}

		/// <summary>
		/// Begins just after anz's range 45806–45829 and contains ako's range, so edits to br.h at
		/// 45838–45867 alter both akp and ako.
		/// </summary>
		internal static string akp()
		{
			return br.e.GetString(br.h, 45830, 38);
		}

		internal static string akq()
		{
			return br.e.GetString(br.h, 44442, 58);
		}

		internal static string akr()
		{
			return br.e.GetString(br.h, 72570, 30);
		}

		/// <summary>
		/// Covers 71702–71723; awj starts at 71724, the next position.
		/// </summary>
		internal static string aks()
		{
			return br.e.GetString(br.h, 71702, 22);
		}

		internal static string akt()
		{
			return br.e.GetString(br.h, 41336, 24);
		}

		internal static string aku()
		{
			return br.e.GetString(br.h, 40808, 30);
		}

		internal static string akv()
		{
			return br.e.GetString(br.h, 46998, 38);
		}

		internal static string akw()
		{
			return br.e.GetString(br.h, 39996, 62);
		}

		internal static string akx()
		{
			return br.e.GetString(br.h, 67876, 34);
		}

		internal static string aky()
		{
			return br.e.GetString(br.h, 37586, 36);
		}

		/// <summary>
		/// Start 36588 is one past the end of aqr's 64-long range from 36524.
		/// </summary>
		internal static string akz()
		{
			return br.e.GetString(br.h, 36588, 18);
		}

		internal static string ala()
		{
			return br.e.GetString(br.h, 36080, 32);
		}

		/// <summary>
		/// Covers 35624–35671, and aom starts at 35672 right after it.
		/// </summary>
		internal static string alb()
		{
			return br.e.GetString(br.h, 35624, 48);
		}

		/// <summary>
		/// First of three back-to-back ranges: this one covers 62966–63009, alo covers 63010–63059
		/// and apg starts at 63060.
		/// </summary>
		internal static string alc()
		{
			return br.e.GetString(br.h, 62966, 44);
		}

		internal static string ald()
		{
			return br.e.GetString(br.h, 32992, 20);
		}

		/// <summary>
		/// Shares start 10384 with aqn; this count of 18 covers 10384–10401, which is the first
		/// part of aqn's 10384–10427.
		/// </summary>
		internal static string ale()
		{
			return br.e.GetString(br.h, 10384, 18);
		}

		/// <summary>
		/// The range 146–165 ends at the same position as awy's 110–165 and contains axk's 154–155.
		/// </summary>
		internal static string alf()
		{
			return br.e.GetString(br.h, 146, 20);
		}

		internal static string alg()
		{
			return br.e.GetString(br.h, 100164, 14);
		}

		internal static string alh()
		{
			return br.e.GetString(br.h, 61936, 44);
		}

		internal static string ali()
		{
			return br.e.GetString(br.h, 60504, 36);
		}

		internal static string alj()
		{
			return br.e.GetString(br.h, 59158, 44);
		}

		/// <summary>
		/// Covers 86424–86477; aww starts at 86478, the next position.
		/// </summary>
		internal static string alk()
		{
			return br.e.GetString(br.h, 86424, 54);
		}

		internal static string all()
		{
			return br.e.GetString(br.h, 56648, 52);
		}

		internal static string alm()
		{
			return br.e.GetString(br.h, 64502, 50);
		}

		internal static string aln()
		{
			return br.e.GetString(br.h, 9188, 32);
		}

		internal static string alo()
		{
			return br.e.GetString(br.h, 63010, 50);
		}

		internal static string alp()
		{
			return br.e.GetString(br.h, 93384, 46);
		}

		internal static string alq()
		{
			return br.e.GetString(br.h, 68222, 40);
		}

		/// <summary>
		/// Covers 66890–66937, and asu begins at 66938 directly after it.
		/// </summary>
		internal static string alr()
		{
			return br.e.GetString(br.h, 66890, 48);
		}

		internal static string als()
		{
			return br.e.GetString(br.h, 82330, 42);
		}

		internal static string alt()
		{
			return br.e.GetString(br.h, 81606, 74);
		}

		internal static string alu()
		{
			return br.e.GetString(br.h, 79504, 26);
		}

		internal static string alv()
		{
			return br.e.GetString(br.h, 78792, 148);
		}

		internal static string alw()
		{
			return br.e.GetString(br.h, 10858, 18);
		}

		internal static string alx()
		{
			return br.e.GetString(br.h, 74920, 180);
		}

		internal static string aly()
		{
			return br.e.GetString(br.h, 36378, 22);
		}

		internal static string alz()
		{
			return br.e.GetString(br.h, 81896, 28);
		}

		/// <summary>
		/// Start 35426 is one past the position where arz, asa and aub all end (35425).
		/// </summary>
		internal static string ama()
		{
			return br.e.GetString(br.h, 35426, 32);
		}

		internal static string amb()
		{
			return br.e.GetString(br.h, 70290, 14);
		}

		internal static string amc()
		{
			return br.e.GetString(br.h, 25472, 40);
		}

		/// <summary>
		/// Covers 69922–69983; awg starts at 69984, right after.
		/// </summary>
		internal static string amd()
		{
			return br.e.GetString(br.h, 69922, 62);
		}

		internal static string ame()
		{
			return br.e.GetString(br.h, 87382, 212);
		}

		internal static string amf()
		{
			return br.e.GetString(br.h, 20030, 40);
		}

		internal static string amg()
		{
			return br.e.GetString(br.h, 3364, 12);
		}

		internal static string amh()
		{
			return br.e.GetString(br.h, 94740, 24);
		}

		internal static string ami()
		{
			return br.e.GetString(br.h, 29758, 4);
		}

		internal static string amj()
		{
			return br.e.GetString(br.h, 93848, 14);
		}

		/// <summary>
		/// Positions 108–109 end just before awy's range starts at 110.
		/// </summary>
		internal static string amk()
		{
			return br.e.GetString(br.h, 108, 2);
		}

		internal static string aml()
		{
			return br.e.GetString(br.h, 93512, 18);
		}

		/// <summary>
		/// The range 91360–91371 lies inside amq's 91356–91375, so both read the same part of br.h
		/// for these 12 positions.
		/// </summary>
		internal static string amm()
		{
			return br.e.GetString(br.h, 91360, 12);
		}

		internal static string amn()
		{
			return br.e.GetString(br.h, 92576, 18);
		}

		/// <summary>
		/// Shares start 91948 with amp; this count of 14 stops two positions before amp's 16 does.
		/// </summary>
		internal static string amo()
		{
			return br.e.GetString(br.h, 91948, 14);
		}

		internal static string amp()
		{
			return br.e.GetString(br.h, 91948, 16);
		}

		internal static string amq()
		{
			return br.e.GetString(br.h, 91356, 20);
		}

		internal static string amr()
		{
			return br.e.GetString(br.h, 4194, 14);
		}

		internal static string ams()
		{
			return br.e.GetString(br.h, 90296, 18);
		}

		internal static string amt()
		{
			return br.e.GetString(br.h, 89828, 20);
		}

		internal static string amu()
		{
			return br.e.GetString(br.h, 89418, 16);
		}

		internal static string amv()
		{
			return br.e.GetString(br.h, 88836, 20);
		}

		/// <summary>
		/// Start 88304 is one past the end of arn's range 88206–88303.
		/// </summary>
		internal static string amw()
		{
			return br.e.GetString(br.h, 88304, 36);
		}

		/// <summary>
		/// The range 480–493 ends at the same position as axv's 448–493, so it is the last 14 of
		/// axv's 46 positions.
		/// </summary>
		internal static string amx()
		{
			return br.e.GetString(br.h, 480, 14);
		}

		internal static string amy()
		{
			return br.e.GetString(br.h, 52406, 22);
		}

		/// <summary>
		/// Start 24038 follows cnl's range 23980–24037 directly.
		/// </summary>
		internal static string amz()
		{
			return br.e.GetString(br.h, 24038, 20);
		}

		internal static string ana()
		{
			return br.e.GetString(br.h, 23284, 30);
		}

		/// <summary>
		/// Three accessors start at 14768: ang reads 66, this one 102 and anr 116, so each shorter
		/// range is the first part of the longer ones, and a change near 14768 in br.h alters all
		/// three results.
		/// </summary>
		internal static string anb()
		{
			return br.e.GetString(br.h, 14768, 102);
		}

		internal static string anc()
		{
			return br.e.GetString(br.h, 98306, 74);
		}

		internal static string ane()
		{
			return br.e.GetString(br.h, 4988, 54);
		}

		internal static string anf()
		{
			return br.e.GetString(br.h, 102466, 56);
		}

		internal static string ang()
		{
			return br.e.GetString(br.h, 14768, 66);
		}

		internal static string anh()
		{
			return br.e.GetString(br.h, 103508, 48);
		}

		internal static string ani()
		{
			return br.e.GetString(br.h, 1966, 28);
		}

		internal static string anj()
		{
			return br.e.GetString(br.h, 808, 48);
		}

		internal static string ank()
		{
			return br.e.GetString(br.h, 106020, 4);
		}

		internal static string anl()
		{
			return br.e.GetString(br.h, 3484, 58);
		}

		internal static string anm()
		{
			return br.e.GetString(br.h, 40360, 42);
		}

		internal static string ann()
		{
			return br.e.GetString(br.h, 20260, 186);
		}

		/// <summary>
		/// Covers 60614–60637; atr starts at 60638, the next position.
		/// </summary>
		internal static string ano()
		{
			return br.e.GetString(br.h, 60614, 24);
		}

		internal static string cnk()
		{
			return br.e.GetString(br.h, 59818, 36);
		}

		internal static string anp()
		{
			return br.e.GetString(br.h, 7988, 38);
		}

		internal static string anq()
		{
			return br.e.GetString(br.h, 26028, 172);
		}

		internal static string anr()
		{
			return br.e.GetString(br.h, 14768, 116);
		}

		internal static string ans()
		{
			return br.e.GetString(br.h, 12154, 36);
		}

		internal static string ant()
		{
			return br.e.GetString(br.h, 43216, 20);
		}

		internal static string anu()
		{
			return br.e.GetString(br.h, 10112, 26);
		}

		internal static string anv()
		{
			return br.e.GetString(br.h, 22132, 56);
		}

		internal static string anw()
		{
			return br.e.GetString(br.h, 80842, 10);
		}

		internal static string anx()
		{
			return br.e.GetString(br.h, 47296, 18);
		}

		internal static string any()
		{
			return br.e.GetString(br.h, 46670, 32);
		}

		internal static string anz()
		{
			return br.e.GetString(br.h, 45806, 24);
		}

		internal static string aoa()
		{
			return br.e.GetString(br.h, 44288, 26);
		}

		internal static string aob()
		{
			return br.e.GetString(br.h, 43712, 28);
		}

		internal static string aoc()
		{
			return br.e.GetString(br.h, 71142, 16);
		}

		internal static string aod()
		{
			return br.e.GetString(br.h, 42582, 36);
		}

		internal static string aoe()
		{
			return br.e.GetString(br.h, 41614, 38);
		}

		internal static string aof()
		{
			return br.e.GetString(br.h, 40854, 16);
		}

		internal static string aog()
		{
			return br.e.GetString(br.h, 39368, 28);
		}

		internal static string aoh()
		{
			return br.e.GetString(br.h, 8952, 26);
		}

		internal static string aoi()
		{
			return br.e.GetString(br.h, 38460, 38);
		}

		internal static string aoj()
		{
			return br.e.GetString(br.h, 37554, 20);
		}

		internal static string aok()
		{
			return br.e.GetString(br.h, 37064, 30);
		}

		internal static string aol()
		{
			return br.e.GetString(br.h, 36050, 30);
		}

		internal static string aom()
		{
			return br.e.GetString(br.h, 35672, 18);
		}

		/// <summary>
		/// Start 35070 follows apq's four positions 35066–35069 directly.
		/// </summary>
		internal static string aon()
		{
			return br.e.GetString(br.h, 35070, 18);
		}

		internal static string aoo()
		{
			return br.e.GetString(br.h, 3210, 10);
		}

		/// <summary>
		/// Start 33742 is one past the end of asr's range 33720–33741.
		/// </summary>
		internal static string aop()
		{
			return br.e.GetString(br.h, 33742, 46);
		}

		internal static string aoq()
		{
			return br.e.GetString(br.h, 32106, 38);
		}

		internal static string aor()
		{
			return br.e.GetString(br.h, 31270, 48);
		}

		internal static string aos()
		{
			return br.e.GetString(br.h, 28290, 50);
		}

		internal static string aot()
		{
			return br.e.GetString(br.h, 26796, 38);
		}

		internal static string cnl()
		{
			return br.e.GetString(br.h, 23980, 58);
		}

		/// <summary>
		/// Shares start 52296 with aox; this count of 38 ends at 52333, two positions before aox's
		/// end at 52335.
		/// </summary>
		internal static string aou()
		{
			return br.e.GetString(br.h, 52296, 38);
		}

		internal static string aov()
		{
			return br.e.GetString(br.h, 48834, 42);
		}

		internal static string aow()
		{
			return br.e.GetString(br.h, 49732, 40);
		}

		internal static string aox()
		{
			return br.e.GetString(br.h, 52296, 40);
		}

		internal static string aoy()
		{
			return br.e.GetString(br.h, 50978, 40);
		}

		internal static string aoz()
		{
			return br.e.GetString(br.h, 53280, 32);
		}

		internal static string apa()
		{
			return br.e.GetString(br.h, 54714, 34);
		}

		internal static string apb()
		{
			return br.e.GetString(br.h, 58610, 58);
		}

		internal static string apc()
		{
			return br.e.GetString(br.h, 57380, 40);
		}

		internal static string apd()
		{
			return br.e.GetString(br.h, 66216, 28);
		}

		internal static string ape()
		{
			return br.e.GetString(br.h, 65104, 54);
		}

		internal static string apf()
		{
			return br.e.GetString(br.h, 94794, 30);
		}

		internal static string apg()
		{
			return br.e.GetString(br.h, 63060, 28);
		}

		internal static string aph()
		{
			return br.e.GetString(br.h, 62462, 30);
		}

		internal static string api()
		{
			return br.e.GetString(br.h, 92480, 18);
		}

		internal static string apj()
		{
			return br.e.GetString(br.h, 61128, 26);
		}

		/// <summary>
		/// Covers 60348–60369; avu starts at 60370, right after.
		/// </summary>
		internal static string apk()
		{
			return br.e.GetString(br.h, 60348, 22);
		}

		internal static string apl()
		{
			return br.e.GetString(br.h, 59288, 22);
		}

		internal static string apm()
		{
			return br.e.GetString(br.h, 4088, 26);
		}

		internal static string apn()
		{
			return br.e.GetString(br.h, 72404, 16);
		}

		internal static string apo()
		{
			return br.e.GetString(br.h, 3026, 4);
		}

		internal static string app()
		{
			return br.e.GetString(br.h, 9466, 6);
		}

		internal static string apq()
		{
			return br.e.GetString(br.h, 35066, 4);
		}

		/// <summary>
		/// Shares start 69050 with aps; this 88-long range is the first part of aps's 100-long
		/// range.
		/// </summary>
		internal static string apr()
		{
			return br.e.GetString(br.h, 69050, 88);
		}

		internal static string aps()
		{
			return br.e.GetString(br.h, 69050, 100);
		}

		internal static string apt()
		{
			return br.e.GetString(br.h, 76082, 88);
		}

		internal static string apu()
		{
			return br.e.GetString(br.h, 104268, 100);
		}

		/// <summary>
		/// Shares start 78170 with apw, which reads 96 where this reads 84.
		/// </summary>
		internal static string apv()
		{
			return br.e.GetString(br.h, 78170, 84);
		}

		internal static string apw()
		{
			return br.e.GetString(br.h, 78170, 96);
		}

		/// <summary>
		/// The range 28372–28421 sits inside arj's 28370–28481, offset by two positions from arj's
		/// start.
		/// </summary>
		internal static string apx()
		{
			return br.e.GetString(br.h, 28372, 50);
		}

		internal static string apy()
		{
			return br.e.GetString(br.h, 28002, 88);
		}

		/// <summary>
		/// The range 7158–7209 lies inside asn's 7156–7265, so both accessors depend on those
		/// positions of br.h.
		/// </summary>
		internal static string apz()
		{
			return br.e.GetString(br.h, 7158, 52);
		}

		internal static string aqa()
		{
			return br.e.GetString(br.h, 48214, 90);
		}

		internal static string aqb()
		{
			return br.e.GetString(br.h, 20518, 44);
		}

		internal static string aqc()
		{
			return br.e.GetString(br.h, 19404, 44);
		}

		internal static string aqd()
		{
			return br.e.GetString(br.h, 17734, 48);
		}

		internal static string aqe()
		{
			return br.e.GetString(br.h, 42310, 64);
		}

		internal static string aqf()
		{
			return br.e.GetString(br.h, 107416, 36);
		}

		internal static string aqg()
		{
			return br.e.GetString(br.h, 24518, 10);
		}

		internal static string aqh()
		{
			return br.e.GetString(br.h, 13048, 46);
		}

		internal static string aqi()
		{
			return br.e.GetString(br.h, 12216, 48);
		}

		internal static string aqj()
		{
			return br.e.GetString(br.h, 91578, 54);
		}

		/// <summary>
		/// Covers 4034–4113, which ends at the same position as apm's 4088–4113 (4088 + 26 − 1).
		/// </summary>
		internal static string aqk()
		{
			return br.e.GetString(br.h, 4034, 80);
		}

		internal static string aql()
		{
			return br.e.GetString(br.h, 46046, 56);
		}

		internal static string aqm()
		{
			return br.e.GetString(br.h, 9092, 44);
		}

		internal static string aqn()
		{
			return br.e.GetString(br.h, 10384, 44);
		}

		/// <summary>
		/// Shares start 7498 with aqu, whose count of 18 covers only the first part of this 44;
		/// aui's range 7450–7497 ends just before both.
		/// </summary>
		internal static string aqo()
		{
			return br.e.GetString(br.h, 7498, 44);
		}

		/// <summary>
		/// Shares start 72626 with aqv; aqv's 24 positions are the first part of this 50.
		/// </summary>
		internal static string aqp()
		{
			return br.e.GetString(br.h, 72626, 50);
		}

		internal static string aqq()
		{
			return br.e.GetString(br.h, 100234, 42);
		}

		/// <summary>
		/// Shares start 36524 with aqx (count 38), and akz starts at 36588, right after this range
		/// ends.
		/// </summary>
		internal static string aqr()
		{
			return br.e.GetString(br.h, 36524, 64);
		}

		internal static string aqs()
		{
			return br.e.GetString(br.h, 106568, 60);
		}

		internal static string aqt()
		{
			return br.e.GetString(br.h, 105126, 70);
		}

		internal static string aqu()
		{
			return br.e.GetString(br.h, 7498, 18);
		}

		internal static string aqv()
		{
			return br.e.GetString(br.h, 72626, 24);
		}

		internal static string aqw()
		{
			return br.e.GetString(br.h, 88980, 16);
		}

		internal static string aqx()
		{
			return br.e.GetString(br.h, 36524, 38);
		}

		internal static string aqy()
		{
			return br.e.GetString(br.h, 92916, 34);
		}

		internal static string aqz()
		{
			return br.e.GetString(br.h, 83104, 30);
		}

		/// <summary>
		/// First of three back-to-back ranges: 82172–82241 here, awq at 82242–82257 and aum at
		/// 82258–82307.
		/// </summary>
		internal static string ara()
		{
			return br.e.GetString(br.h, 82172, 70);
		}

		/// <summary>
		/// Covers 84768–84835; auk starts at 84836, the next position.
		/// </summary>
		internal static string arb()
		{
			return br.e.GetString(br.h, 84768, 68);
		}

		internal static string arc()
		{
			return br.e.GetString(br.h, 36870, 114);
		}

		internal static string ard()
		{
			return br.e.GetString(br.h, 103242, 88);
		}

		/// <summary>
		/// The range 48212–48313 contains aqa's 48214–48303 and atl's 48310–48313, so edits to br.h
		/// there alter up to three results.
		/// </summary>
		internal static string are()
		{
			return br.e.GetString(br.h, 48212, 102);
		}

		internal static string arf()
		{
			return br.e.GetString(br.h, 54782, 126);
		}

		/// <summary>
		/// Shares start 45442 with auv, which reads 18 of these 24 positions.
		/// </summary>
		internal static string arh()
		{
			return br.e.GetString(br.h, 45442, 24);
		}

		/// <summary>
		/// Covers 101268–101367; ath begins at 101368, directly after.
		/// </summary>
		internal static string ari()
		{
			return br.e.GetString(br.h, 101268, 100);
		}

		internal static string arj()
		{
			return br.e.GetString(br.h, 28370, 112);
		}

		internal static string ark()
		{
			return br.e.GetString(br.h, 95976, 86);
		}

		internal static string arl()
		{
			return br.e.GetString(br.h, 93862, 100);
		}

		internal static string arm()
		{
			return br.e.GetString(br.h, 91422, 124);
		}

		internal static string arn()
		{
			return br.e.GetString(br.h, 88206, 98);
		}

		internal static string aro()
		{
			return br.e.GetString(br.h, 86140, 56);
		}

		internal static string arp()
		{
			return br.e.GetString(br.h, 44624, 76);
		}

		internal static string arq()
		{
			return br.e.GetString(br.h, 43070, 4);
		}

		internal static string arr()
		{
			return br.e.GetString(br.h, 42876, 106);
		}

		internal static string ars()
		{
			return br.e.GetString(br.h, 76656, 8);
		}

		internal static string art()
		{
			return br.e.GetString(br.h, 77614, 14);
		}

		internal static string aru()
		{
			return br.e.GetString(br.h, 77376, 12);
		}

		internal static string arv()
		{
			return br.e.GetString(br.h, 268, 2);
		}

		/// <summary>
		/// The range 40146–40193 ends at the same position as aty's 40176–40193.
		/// </summary>
		internal static string arw()
		{
			return br.e.GetString(br.h, 40146, 48);
		}

		internal static string arx()
		{
			return br.e.GetString(br.h, 39202, 108);
		}

		/// <summary>
		/// Covers 36226–36275; aua's 36256–36275 is its last 20 positions.
		/// </summary>
		internal static string ary()
		{
			return br.e.GetString(br.h, 36226, 50);
		}

		/// <summary>
		/// Three ranges end at 35425: this one from 35320, asa from 35378 and aub from 35408. Each
		/// later start reads a shorter tail of the same positions.
		/// </summary>
		internal static string arz()
		{
			return br.e.GetString(br.h, 35320, 106);
		}

		internal static string asa()
		{
			return br.e.GetString(br.h, 35378, 48);
		}

		/// <summary>
		/// The range 31106–31213 shares its end with asc (from 31164) and auc (from 31194), so the
		/// three results share their final positions in br.h.
		/// </summary>
		internal static string asb()
		{
			return br.e.GetString(br.h, 31106, 108);
		}

		internal static string asc()
		{
			return br.e.GetString(br.h, 31164, 50);
		}

		internal static string asd()
		{
			return br.e.GetString(br.h, 26224, 90);
		}

		/// <summary>
		/// Covers 23026–23031; ayk starts at 23032, the next position.
		/// </summary>
		internal static string ase()
		{
			return br.e.GetString(br.h, 23026, 6);
		}

		internal static string asf()
		{
			return br.e.GetString(br.h, 22758, 32);
		}

		internal static string asg()
		{
			return br.e.GetString(br.h, 21572, 98);
		}

		internal static string ash()
		{
			return br.e.GetString(br.h, 19038, 40);
		}

		internal static string asi()
		{
			return br.e.GetString(br.h, 17318, 110);
		}

		/// <summary>
		/// The range 14368–14419 contains aug's 14398–14419, and both end just before aiq's start
		/// at 14420.
		/// </summary>
		internal static string asj()
		{
			return br.e.GetString(br.h, 14368, 52);
		}

		internal static string ask()
		{
			return br.e.GetString(br.h, 12916, 112);
		}

		/// <summary>
		/// Shares start 6750 with atx (count 14) and ends at 6803 along with auh's range from 6780.
		/// </summary>
		internal static string asl()
		{
			return br.e.GetString(br.h, 6750, 54);
		}

		internal static string asm()
		{
			return br.e.GetString(br.h, 44162, 18);
		}

		/// <summary>
		/// The range 7156–7265 contains apz's 7158–7209 and ends at the same position as aso's
		/// 7214–7265.
		/// </summary>
		internal static string asn()
		{
			return br.e.GetString(br.h, 7156, 110);
		}

		internal static string aso()
		{
			return br.e.GetString(br.h, 7214, 52);
		}

		internal static string asp()
		{
			return br.e.GetString(br.h, 166, 60);
		}

		internal static string asq()
		{
			return br.e.GetString(br.h, 2200, 52);
		}

		internal static string asr()
		{
			return br.e.GetString(br.h, 33720, 22);
		}

		internal static string ass()
		{
			return br.e.GetString(br.h, 51138, 14);
		}

		internal static string ast()
		{
			return br.e.GetString(br.h, 66446, 18);
		}

		internal static string asu()
		{
			return br.e.GetString(br.h, 66938, 18);
		}

		internal static string asv()
		{
			return br.e.GetString(br.h, 50806, 14);
		}

		internal static string asw()
		{
			return br.e.GetString(br.h, 50328, 32);
		}

		internal static string asx()
		{
			return br.e.GetString(br.h, 32, 2);
		}

		internal static string asy()
		{
			return br.e.GetString(br.h, 50, 2);
		}

		internal static string asz()
		{
			return br.e.GetString(br.h, 70044, 44);
		}

		internal static string ata()
		{
			return br.e.GetString(br.h, 384, 4);
		}

		internal static string atb()
		{
			return br.e.GetString(br.h, 63754, 22);
		}

		internal static string atc()
		{
			return br.e.GetString(br.h, 68828, 14);
		}

		internal static string atd()
		{
			return br.e.GetString(br.h, 13670, 2);
		}

		internal static string ate()
		{
			return br.e.GetString(br.h, 63222, 18);
		}

		internal static string atf()
		{
			return br.e.GetString(br.h, 1624, 8);
		}

		internal static string atg()
		{
			return br.e.GetString(br.h, 22648, 4);
		}

		internal static string ath()
		{
			return br.e.GetString(br.h, 101368, 6);
		}

		internal static string ati()
		{
			return br.e.GetString(br.h, 67490, 6);
		}

		internal static string atj()
		{
			return br.e.GetString(br.h, 35112, 8);
		}

		internal static string atk()
		{
			return br.e.GetString(br.h, 49688, 6);
		}

		internal static string atl()
		{
			return br.e.GetString(br.h, 48310, 4);
		}

		internal static string atm()
		{
			return br.e.GetString(br.h, 4292, 14);
		}

		internal static string atn()
		{
			return br.e.GetString(br.h, 19450, 4);
		}

		internal static string ato()
		{
			return br.e.GetString(br.h, 66326, 90);
		}

		internal static string atp()
		{
			return br.e.GetString(br.h, 63968, 46);
		}

		internal static string atq()
		{
			return br.e.GetString(br.h, 96522, 78);
		}

		internal static string atr()
		{
			return br.e.GetString(br.h, 60638, 30);
		}

		internal static string ats()
		{
			return br.e.GetString(br.h, 59668, 78);
		}

		internal static string att()
		{
			return br.e.GetString(br.h, 2280, 4);
		}

		/// <summary>
		/// Covers 54190–54275; auj starts at 54276, right after.
		/// </summary>
		internal static string atu()
		{
			return br.e.GetString(br.h, 54190, 86);
		}

		internal static string atv()
		{
			return br.e.GetString(br.h, 57584, 90);
		}

		internal static string atw()
		{
			return br.e.GetString(br.h, 71862, 78);
		}

		internal static string atx()
		{
			return br.e.GetString(br.h, 6750, 14);
		}

		internal static string aty()
		{
			return br.e.GetString(br.h, 40176, 18);
		}

		internal static string atz()
		{
			return br.e.GetString(br.h, 77940, 10);
		}

		internal static string aua()
		{
			return br.e.GetString(br.h, 36256, 20);
		}

		internal static string aub()
		{
			return br.e.GetString(br.h, 35408, 18);
		}

		internal static string auc()
		{
			return br.e.GetString(br.h, 31194, 20);
		}

		internal static string aud()
		{
			return br.e.GetString(br.h, 10330, 10);
		}

		internal static string aue()
		{
			return br.e.GetString(br.h, 75300, 8);
		}

		internal static string auf()
		{
			return br.e.GetString(br.h, 9466, 18);
		}

		internal static string aug()
		{
			return br.e.GetString(br.h, 14398, 22);
		}

		internal static string auh()
		{
			return br.e.GetString(br.h, 6780, 24);
		}

		internal static string aui()
		{
			return br.e.GetString(br.h, 7450, 48);
		}

		internal static string auj()
		{
			return br.e.GetString(br.h, 54276, 48);
		}

		internal static string auk()
		{
			return br.e.GetString(br.h, 84836, 40);
		}

		internal static string aul()
		{
			return br.e.GetString(br.h, 83522, 56);
		}

		internal static string aum()
		{
			return br.e.GetString(br.h, 82258, 50);
		}

		/// <summary>
		/// Covers 81362–81421, and aws starts at 81422, the next position.
		/// </summary>
		internal static string aun()
		{
			return br.e.GetString(br.h, 81362, 60);
		}

		internal static string auo()
		{
			return br.e.GetString(br.h, 30490, 32);
		}

		internal static string aup()
		{
			return br.e.GetString(br.h, 16102, 60);
		}

		internal static string auq()
		{
			return br.e.GetString(br.h, 88680, 30);
		}

		internal static string aur()
		{
			return br.e.GetString(br.h, 88048, 66);
		}

		internal static string aus()
		{
			return br.e.GetString(br.h, 41708, 10);
		}

		internal static string aut()
		{
			return br.e.GetString(br.h, 37992, 10);
		}

		internal static string auu()
		{
			return br.e.GetString(br.h, 33164, 58);
		}

		internal static string auv()
		{
			return br.e.GetString(br.h, 45442, 18);
		}

		internal static string auw()
		{
			return br.e.GetString(br.h, 49452, 22);
		}

		internal static string aux()
		{
			return br.e.GetString(br.h, 49044, 30);
		}

		internal static string auy()
		{
			return br.e.GetString(br.h, 31830, 36);
		}

		internal static string auz()
		{
			return br.e.GetString(br.h, 35182, 24);
		}

		internal static string ava()
		{
			return br.e.GetString(br.h, 34026, 40);
		}

		internal static string avb()
		{
			return br.e.GetString(br.h, 35884, 30);
		}

		internal static string avc()
		{
			return br.e.GetString(br.h, 43900, 96);
		}

		internal static string avd()
		{
			return br.e.GetString(br.h, 52102, 90);
		}

		internal static string ave()
		{
			return br.e.GetString(br.h, 8606, 2);
		}

		internal static string avf()
		{
			return br.e.GetString(br.h, 39580, 38);
		}

		internal static string avg()
		{
			return br.e.GetString(br.h, 38838, 30);
		}

		internal static string avh()
		{
			return br.e.GetString(br.h, 37842, 60);
		}

		internal static string avi()
		{
			return br.e.GetString(br.h, 46556, 32);
		}

		internal static string avj()
		{
			return br.e.GetString(br.h, 47790, 48);
		}

		internal static string avk()
		{
			return br.e.GetString(br.h, 6336, 24);
		}

		internal static string avl()
		{
			return br.e.GetString(br.h, 41002, 62);
		}

		/// <summary>
		/// Shares start 2882 with avs, which reads two more positions (26 against 24).
		/// </summary>
		internal static string avm()
		{
			return br.e.GetString(br.h, 2882, 24);
		}

		internal static string avn()
		{
			return br.e.GetString(br.h, 103944, 70);
		}

		internal static string avo()
		{
			return br.e.GetString(br.h, 4220, 24);
		}

		internal static string avp()
		{
			return br.e.GetString(br.h, 64972, 82);
		}

		internal static string avq()
		{
			return br.e.GetString(br.h, 93068, 26);
		}

		internal static string avr()
		{
			return br.e.GetString(br.h, 100068, 46);
		}

		internal static string avs()
		{
			return br.e.GetString(br.h, 2882, 26);
		}

		internal static string cnm()
		{
			return br.e.GetString(br.h, 62118, 54);
		}

		internal static string avt()
		{
			return br.e.GetString(br.h, 2112, 26);
		}

		internal static string avu()
		{
			return br.e.GetString(br.h, 60370, 66);
		}

		/// <summary>
		/// Shares start 1442 with avx; avx's count of 24 is the first part of these 30.
		/// </summary>
		internal static string avv()
		{
			return br.e.GetString(br.h, 1442, 30);
		}

		internal static string avw()
		{
			return br.e.GetString(br.h, 58190, 62);
		}

		internal static string avx()
		{
			return br.e.GetString(br.h, 1442, 24);
		}

		internal static string avy()
		{
			return br.e.GetString(br.h, 107814, 24);
		}

		internal static string avz()
		{
			return br.e.GetString(br.h, 93530, 78);
		}

		internal static string awa()
		{
			return br.e.GetString(br.h, 106984, 28);
		}

		internal static string awb()
		{
			return br.e.GetString(br.h, 53190, 20);
		}

		internal static string awc()
		{
			return br.e.GetString(br.h, 106510, 32);
		}

		internal static string awd()
		{
			return br.e.GetString(br.h, 52428, 26);
		}

		internal static string awe()
		{
			return br.e.GetString(br.h, 51496, 24);
		}

		internal static string awf()
		{
			return br.e.GetString(br.h, 50838, 20);
		}

		internal static string awg()
		{
			return br.e.GetString(br.h, 69984, 34);
		}

		internal static string awh()
		{
			return br.e.GetString(br.h, 107658, 36);
		}

		internal static string awi()
		{
			return br.e.GetString(br.h, 73948, 88);
		}

		internal static string awj()
		{
			return br.e.GetString(br.h, 71724, 38);
		}

		internal static string awk()
		{
			return br.e.GetString(br.h, 16276, 26);
		}

		internal static string awl()
		{
			return br.e.GetString(br.h, 75644, 62);
		}

		internal static string awm()
		{
			return br.e.GetString(br.h, 77532, 50);
		}

		/// <summary>
		/// Shares start 78590 with awo, whose 48 positions include these 36.
		/// </summary>
		internal static string awn()
		{
			return br.e.GetString(br.h, 78590, 36);
		}

		internal static string awo()
		{
			return br.e.GetString(br.h, 78590, 48);
		}

		internal static string awp()
		{
			return br.e.GetString(br.h, 15146, 20);
		}

		internal static string awq()
		{
			return br.e.GetString(br.h, 82242, 16);
		}

		internal static string awr()
		{
			return br.e.GetString(br.h, 81796, 20);
		}

		internal static string aws()
		{
			return br.e.GetString(br.h, 81422, 14);
		}

		/// <summary>
		/// Covers 15134–15145; awp starts at 15146, directly after.
		/// </summary>
		internal static string awt()
		{
			return br.e.GetString(br.h, 15134, 12);
		}

		internal static string awu()
		{
			return br.e.GetString(br.h, 80892, 42);
		}

		internal static string awv()
		{
			return br.e.GetString(br.h, 40240, 28);
		}

		internal static string aww()
		{
			return br.e.GetString(br.h, 86478, 18);
		}

		internal static string awx()
		{
			return br.e.GetString(br.h, 86030, 38);
		}

		internal static string cnn()
		{
			return br.e.GetString(br.h, 85142, 62);
		}

		/// <summary>
		/// The range 110–165 holds aiy's 144–145, axk's 154–155 and alf's 146–165, and starts right
		/// after amk's 108–109, so edits to br.h in this span alter several accessors at once.
		/// </summary>
		internal static string awy()
		{
			return br.e.GetString(br.h, 110, 56);
		}

		internal static string awz()
		{
			return br.e.GetString(br.h, 86854, 30);
		}

		internal static string axa()
		{
			return br.e.GetString(br.h, 90330, 74);
		}

		internal static string axb()
		{
			return br.e.GetString(br.h, 88552, 62);
		}

		internal static string axc()
		{
			return br.e.GetString(br.h, 32888, 58);
		}

		internal static string axd()
		{
			return br.e.GetString(br.h, 92370, 36);
		}

		internal static string axe()
		{
			return br.e.GetString(br.h, 94008, 44);
		}

		internal static string axf()
		{
			return br.e.GetString(br.h, 92956, 72);
		}

		internal static string axg()
		{
			return br.e.GetString(br.h, 91216, 26);
		}

		/// <summary>
		/// Covers 35164–35181; auz starts at 35182, the next position.
		/// </summary>
		internal static string axh()
		{
			return br.e.GetString(br.h, 35164, 18);
		}

		/// <summary>
		/// Shares start 97688 with axj, which reads the first 50 of these 62 positions.
		/// </summary>
		internal static string axi()
		{
			return br.e.GetString(br.h, 97688, 62);
		}

		internal static string axj()
		{
			return br.e.GetString(br.h, 97688, 50);
		}

		internal static string axk()
		{
			return br.e.GetString(br.h, 154, 2);
		}

		internal static string axl()
		{
			return br.e.GetString(br.h, 12836, 40);
		}

		internal static string axm()
		{
			return br.e.GetString(br.h, 11908, 44);
		}

		internal static string axn()
		{
			return br.e.GetString(br.h, 10266, 38);
		}

		/// <summary>
		/// The range 8942–8977 ends at the same position as aoh's 8952–8977.
		/// </summary>
		internal static string axo()
		{
			return br.e.GetString(br.h, 8942, 36);
		}

		internal static string axp()
		{
			return br.e.GetString(br.h, 7704, 24);
		}

		internal static string axq()
		{
			return br.e.GetString(br.h, 49868, 44);
		}

		internal static string axr()
		{
			return br.e.GetString(br.h, 89594, 42);
		}

		internal static string axs()
		{
			return br.e.GetString(br.h, 4010, 8);
		}

		internal static string axt()
		{
			return br.e.GetString(br.h, 3666, 46);
		}

		internal static string axu()
		{
			return br.e.GetString(br.h, 2460, 54);
		}

		/// <summary>
		/// Range 448–493: axz reads its first 18 positions and amx its last 14.
		/// </summary>
		internal static string axv()
		{
			return br.e.GetString(br.h, 448, 46);
		}

		internal static string axw()
		{
			return br.e.GetString(br.h, 106830, 60);
		}

		internal static string axx()
		{
			return br.e.GetString(br.h, 105736, 58);
		}

		/// <summary>
		/// The range 102126–102177 ends at the same position as aya's 102104–102177, so it is aya's
		/// last 52 positions.
		/// </summary>
		internal static string axy()
		{
			return br.e.GetString(br.h, 102126, 52);
		}

		internal static string axz()
		{
			return br.e.GetString(br.h, 448, 18);
		}

		internal static string aya()
		{
			return br.e.GetString(br.h, 102104, 74);
		}

		internal static string ayb()
		{
			return br.e.GetString(br.h, 58936, 44);
		}

		internal static string ayc()
		{
			return br.e.GetString(br.h, 14056, 48);
		}

		internal static string ayd()
		{
			return br.e.GetString(br.h, 16014, 32);
		}

		internal static string aye()
		{
			return br.e.GetString(br.h, 35794, 14);
		}

		internal static string ayf()
		{
			return br.e.GetString(br.h, 35458, 60);
		}

		internal static string ayg()
		{
			return br.e.GetString(br.h, 33444, 128);
		}

		internal static string ayh()
		{
			return br.e.GetString(br.h, 30070, 60);
		}

		internal static string ayi()
		{
			return br.e.GetString(br.h, 28160, 100);
		}

		internal static string ayj()
		{
			return br.e.GetString(br.h, 24772, 56);
		}

		internal static string ayk()
		{
			return br.e.GetString(br.h, 23032, 102);
		}

		/// <summary>
		/// Covers 39540–39579; avf starts at 39580, the next position.
		/// </summary>
		internal static string ayl()
		{
			return br.e.GetString(br.h, 39540, 40);
		}

		internal static string aym()
		{
			return br.e.GetString(br.h, 18912, 72);
		}

		internal static string ayn()
		{
			return br.e.GetString(br.h, 38988, 82);
		}

		internal static string ayo()
		{
			return br.e.GetString(br.h, 36652, 30);
		}

		internal static string ayp()
		{
			return br.e.GetString(br.h, 80092, 42);
		}

		internal static string ayq()
		{
			return br.e.GetString(br.h, 42108, 50);
		}

		internal static string ayr()
		{
			return br.e.GetString(br.h, 83170, 68);
		}

		/// <summary>
		/// Like every accessor here, it calls br.e.GetString again on each use, so a caller that
		/// needs the string often can keep the returned value instead of calling repeatedly.
		/// </summary>
		internal static string ays()
		{
			return br.e.GetString(br.h, 7078, 26);
		}
	}
}
