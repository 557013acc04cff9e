/*
 * Provides 412 parameterless static string accessors on br, and each one returns
 * br.e.GetString(br.h, offset, count) for its own fixed offset and count. None of them takes
 * arguments, keeps its result or calls another accessor here, so callers can use them in any order
 * and every call runs the lookup again. A caller picks a string by choosing a method, and only the
 * two integers in its body select the result. Several accessors pass the same offset with
 * different counts. In some pairs, one method's offset plus its count equals another method's
 * offset. In both cases, editing one accessor's numbers can change how it relates to its
 * neighbours.
 */
using System.Text;

namespace Pelvera.XPlica.Exporting.XPlicaListManagement15
{
	internal sealed partial class br
	{
        /// <summary>
        /// Every accessor in br has this shape: br.h and two integer literals go to br.e.GetString,
        /// and its return value comes back untouched. Here the offset is 97548 and the count is 32.
        /// No method checks its pair before the call, so any exception or unexpected text from an
        /// out-of-range pair reaches the caller directly from br.e.GetString.
        /// </summary>
        internal static string bot()
		{
			return br.e.GetString(br.h, 97548, 32);
		}
		internal static string bou()
		{
			return br.e.GetString(br.h, 50300, 28);
		}
		internal static string bov()
		{
			return br.e.GetString(br.h, 62014, 64);
		}
		internal static string bow()
		{
			return br.e.GetString(br.h, 47420, 54);
		}
		internal static string box()
		{
			return br.e.GetString(br.h, 37902, 16);
		}
		internal static string boy()
		{
			return br.e.GetString(br.h, 71348, 126);
		}
		internal static string boz()
		{
			return br.e.GetString(br.h, 53916, 34);
		}
		/// <summary>
		/// bpa, bpl and bpr all pass offset 2574, with counts 34, 32 and 22. They differ only in
		/// the count, and bpa's 34 is the largest of the three. If you move this offset, check
		/// whether bpl and bpr should move with it, because right now the three start from the same
		/// value.
		/// </summary>
		internal static string bpa()
		{
			return br.e.GetString(br.h, 2574, 34);
		}
		/// <summary>
		/// Count 4 is one of the smallest in this class. Only ªΣ passes less, with a count of 2.
		/// </summary>
		internal static string bpb()
		{
			return br.e.GetString(br.h, 32334, 4);
		}
		internal static string bpc()
		{
			return br.e.GetString(br.h, 64552, 34);
		}
		internal static string bpd()
		{
			return br.e.GetString(br.h, 74504, 24);
		}
		internal static string bpe()
		{
			return br.e.GetString(br.h, 107838, 26);
		}
		internal static string bpf()
		{
			return br.e.GetString(br.h, 57674, 16);
		}
		internal static string bpg()
		{
			return br.e.GetString(br.h, 35756, 38);
		}
		internal static string bph()
		{
			return br.e.GetString(br.h, 85436, 16);
		}
		internal static string bpi()
		{
			return br.e.GetString(br.h, 106930, 54);
		}
		internal static string bpj()
		{
			return br.e.GetString(br.h, 56770, 48);
		}
		internal static string bpk()
		{
			return br.e.GetString(br.h, 1472, 22);
		}
		/// <summary>
		/// This uses the same offset as bpa but count 32, two less than bpa's 34. A caller that
		/// needs bpa's result can't get it by calling this method, because the counts differ.
		/// </summary>
		internal static string bpl()
		{
			return br.e.GetString(br.h, 2574, 32);
		}
		internal static string bpm()
		{
			return br.e.GetString(br.h, 19468, 70);
		}
		internal static string bpn()
		{
			return br.e.GetString(br.h, 62518, 14);
		}
		internal static string bpo()
		{
			return br.e.GetString(br.h, 62200, 48);
		}
		internal static string bpp()
		{
			return br.e.GetString(br.h, 60668, 44);
		}
		internal static string bpq()
		{
			return br.e.GetString(br.h, 59118, 40);
		}
		/// <summary>
		/// This is the third accessor on offset 2574. Its count of 22 is the shortest of the three:
		/// 12 less than bpa and 10 less than bpl.
		/// </summary>
		internal static string bpr()
		{
			return br.e.GetString(br.h, 2574, 22);
		}
		internal static string bps()
		{
			return br.e.GetString(br.h, 79484, 20);
		}
		internal static string bpt()
		{
			return br.e.GetString(br.h, 4472, 14);
		}
		internal static string bpu()
		{
			return br.e.GetString(br.h, 78940, 22);
		}
		internal static string bpv()
		{
			return br.e.GetString(br.h, 27518, 16);
		}
		/// <summary>
		/// bpw and bpy both pass offset 75878, with counts 54 and 36. Here the count is 18 larger
		/// than in bpy.
		/// </summary>
		internal static string bpw()
		{
			return br.e.GetString(br.h, 75878, 54);
		}
		/// <summary>
		/// bpx and bpz share offset 74552. This method passes count 52 and bpz passes 34, so only
		/// the count tells them apart.
		/// </summary>
		internal static string bpx()
		{
			return br.e.GetString(br.h, 74552, 52);
		}
		/// <summary>
		/// Same offset as bpw, 75878, but with count 36 instead of 54.
		/// </summary>
		internal static string bpy()
		{
			return br.e.GetString(br.h, 75878, 36);
		}
		/// <summary>
		/// This is the count-34 partner of bpx on offset 74552. Changing either offset alone ends
		/// the shared start between the two methods.
		/// </summary>
		internal static string bpz()
		{
			return br.e.GetString(br.h, 74552, 34);
		}
		internal static string bqa()
		{
			return br.e.GetString(br.h, 10558, 24);
		}
		internal static string bqb()
		{
			return br.e.GetString(br.h, 39832, 44);
		}
		internal static string bqc()
		{
			return br.e.GetString(br.h, 3286, 90);
		}
		internal static string bqd()
		{
			return br.e.GetString(br.h, 90052, 64);
		}
		internal static string bqe()
		{
			return br.e.GetString(br.h, 101938, 98);
		}
		internal static string bqf()
		{
			return br.e.GetString(br.h, 99300, 32);
		}
		internal static string bqg()
		{
			return br.e.GetString(br.h, 107514, 144);
		}
		internal static string bqh()
		{
			return br.e.GetString(br.h, 17072, 42);
		}
		internal static string bqi()
		{
			return br.e.GetString(br.h, 9618, 52);
		}
		internal static string bqj()
		{
			return br.e.GetString(br.h, 53042, 50);
		}
		/// <summary>
		/// Offset 96062 plus count 74 is 96136, which is exactly the offset ªЎ passes.
		/// </summary>
		internal static string bqk()
		{
			return br.e.GetString(br.h, 96062, 74);
		}
		internal static string bql()
		{
			return br.e.GetString(br.h, 14942, 58);
		}
		internal static string bqm()
		{
			return br.e.GetString(br.h, 65694, 48);
		}
		internal static string bqn()
		{
			return br.e.GetString(br.h, 6268, 68);
		}
		internal static string bqo()
		{
			return br.e.GetString(br.h, 102336, 48);
		}
		internal static string bqp()
		{
			return br.e.GetString(br.h, 88730, 48);
		}
		internal static string bqq()
		{
			return br.e.GetString(br.h, 99636, 34);
		}
		internal static string bqr()
		{
			return br.e.GetString(br.h, 55212, 58);
		}
		internal static string bqs()
		{
			return br.e.GetString(br.h, 49254, 60);
		}
		internal static string bqt()
		{
			return br.e.GetString(br.h, 75526, 38);
		}
		/// <summary>
		/// bqu passes offset 1812 with count 26, and brd passes the same offset with count 44.
		/// </summary>
		internal static string bqu()
		{
			return br.e.GetString(br.h, 1812, 26);
		}
		internal static string bqv()
		{
			return br.e.GetString(br.h, 65176, 40);
		}
		internal static string bqw()
		{
			return br.e.GetString(br.h, 106760, 40);
		}
		/// <summary>
		/// bqx and bqy pass offset 63274 with counts 40 and 36, only four apart.
		/// </summary>
		internal static string bqx()
		{
			return br.e.GetString(br.h, 63274, 40);
		}
		internal static string bqy()
		{
			return br.e.GetString(br.h, 63274, 36);
		}
		internal static string bqz()
		{
			return br.e.GetString(br.h, 3790, 42);
		}
		internal static string bra()
		{
			return br.e.GetString(br.h, 101098, 60);
		}
		/// <summary>
		/// brb and bvu share offset 39876. This one passes count 36, against 120 in bvu.
		/// </summary>
		internal static string brb()
		{
			return br.e.GetString(br.h, 39876, 36);
		}
		internal static string brc()
		{
			return br.e.GetString(br.h, 63496, 42);
		}
		/// <summary>
		/// This is the larger of the two counts used with offset 1812: 44 here against 26 in bqu.
		/// </summary>
		internal static string brd()
		{
			return br.e.GetString(br.h, 1812, 44);
		}
		internal static string bre()
		{
			return br.e.GetString(br.h, 9136, 28);
		}
		/// <summary>
		/// Offset 8054 plus count 28 is 8082, which is the offset ªж uses.
		/// </summary>
		internal static string brf()
		{
			return br.e.GetString(br.h, 8054, 28);
		}
		internal static string brg()
		{
			return br.e.GetString(br.h, 7050, 28);
		}
		internal static string brh()
		{
			return br.e.GetString(br.h, 23368, 28);
		}
		internal static string bri()
		{
			return br.e.GetString(br.h, 4582, 24);
		}
		internal static string brj()
		{
			return br.e.GetString(br.h, 85856, 42);
		}
		internal static string brk()
		{
			return br.e.GetString(br.h, 10836, 48);
		}
		internal static string brl()
		{
			return br.e.GetString(br.h, 15988, 10);
		}
		internal static string brm()
		{
			return br.e.GetString(br.h, 56372, 14);
		}
		internal static string brn()
		{
			return br.e.GetString(br.h, 15908, 106);
		}
		internal static string bro()
		{
			return br.e.GetString(br.h, 91546, 32);
		}
		internal static string brp()
		{
			return br.e.GetString(br.h, 91284, 32);
		}
		internal static string brq()
		{
			return br.e.GetString(br.h, 75820, 58);
		}
		/// <summary>
		/// This accessor's offset, 64784, equals ªч's offset 64736 plus its count 48.
		/// </summary>
		internal static string brr()
		{
			return br.e.GetString(br.h, 64784, 40);
		}
		/// <summary>
		/// brs passes offset 20880 with count 42, and brz passes the same offset with count 56.
		/// </summary>
		internal static string brs()
		{
			return br.e.GetString(br.h, 20880, 42);
		}
		internal static string brt()
		{
			return br.e.GetString(br.h, 79062, 30);
		}
		internal static string bru()
		{
			return br.e.GetString(br.h, 60290, 58);
		}
		internal static string brv()
		{
			return br.e.GetString(br.h, 77326, 50);
		}
		internal static string brw()
		{
			return br.e.GetString(br.h, 56316, 78);
		}
		internal static string brx()
		{
			return br.e.GetString(br.h, 89932, 56);
		}
		internal static string bry()
		{
			return br.e.GetString(br.h, 85592, 6);
		}
		/// <summary>
		/// Offset 20880 with count 56 adds up to 20936, which is ªΟ's offset. The same offset is
		/// paired with count 42 in brs.
		/// </summary>
		internal static string brz()
		{
			return br.e.GetString(br.h, 20880, 56);
		}
		internal static string bsa()
		{
			return br.e.GetString(br.h, 72478, 92);
		}
		internal static string bsb()
		{
			return br.e.GetString(br.h, 82012, 56);
		}
		internal static string bsc()
		{
			return br.e.GetString(br.h, 17514, 48);
		}
		internal static string bsd()
		{
			return br.e.GetString(br.h, 62442, 20);
		}
		internal static string bse()
		{
			return br.e.GetString(br.h, 33614, 40);
		}
		internal static string bsf()
		{
			return br.e.GetString(br.h, 22550, 48);
		}
		internal static string bsg()
		{
			return br.e.GetString(br.h, 31318, 44);
		}
		internal static string bsh()
		{
			return br.e.GetString(br.h, 3476, 8);
		}
		internal static string bsi()
		{
			return br.e.GetString(br.h, 27946, 56);
		}
		internal static string bsj()
		{
			return br.e.GetString(br.h, 15000, 90);
		}
		internal static string bsk()
		{
			return br.e.GetString(br.h, 26362, 56);
		}
		internal static string bsl()
		{
			return br.e.GetString(br.h, 24116, 52);
		}
		internal static string bsm()
		{
			return br.e.GetString(br.h, 40458, 24);
		}
		internal static string bsn()
		{
			return br.e.GetString(br.h, 100178, 56);
		}
		internal static string bso()
		{
			return br.e.GetString(br.h, 38528, 56);
		}
		/// <summary>
		/// Offset 37130 closes a chain of three methods: ªС passes 37094 with count 14, and the
		/// sum, 37108, is ªΫ's offset. ªΫ passes count 22, and 37108 + 22 gives this method's
		/// 37130.
		/// </summary>
		internal static string bsp()
		{
			return br.e.GetString(br.h, 37130, 58);
		}
		internal static string bsq()
		{
			return br.e.GetString(br.h, 35808, 58);
		}
		internal static string bsr()
		{
			return br.e.GetString(br.h, 23314, 54);
		}
		internal static string bss()
		{
			return br.e.GetString(br.h, 92858, 58);
		}
		internal static string bst()
		{
			return br.e.GetString(br.h, 51648, 60);
		}
		internal static string bsu()
		{
			return br.e.GetString(br.h, 49804, 64);
		}
		/// <summary>
		/// bsv and bth share offset 56938 with counts 32 and 22.
		/// </summary>
		internal static string bsv()
		{
			return br.e.GetString(br.h, 56938, 32);
		}
		internal static string bsw()
		{
			return br.e.GetString(br.h, 48038, 84);
		}
		internal static string bsx()
		{
			return br.e.GetString(br.h, 82798, 46);
		}
		internal static string bsy()
		{
			return br.e.GetString(br.h, 81744, 52);
		}
		internal static string bsz()
		{
			return br.e.GetString(br.h, 43236, 56);
		}
		internal static string bta()
		{
			return br.e.GetString(br.h, 102562, 22);
		}
		/// <summary>
		/// Offset 58104 plus count 54 is 58158, which is bxw's offset.
		/// </summary>
		internal static string btb()
		{
			return br.e.GetString(br.h, 58104, 54);
		}
		/// <summary>
		/// Offset 56126 plus count 48 is 56174, the offset that ªЯ passes.
		/// </summary>
		internal static string btc()
		{
			return br.e.GetString(br.h, 56126, 48);
		}
		internal static string btd()
		{
			return br.e.GetString(br.h, 54324, 46);
		}
		internal static string bte()
		{
			return br.e.GetString(br.h, 72104, 22);
		}
		internal static string btf()
		{
			return br.e.GetString(br.h, 64326, 58);
		}
		internal static string btg()
		{
			return br.e.GetString(br.h, 62664, 38);
		}
		/// <summary>
		/// This is the count-22 call on offset 56938. bsv passes count 32 on the same offset.
		/// </summary>
		internal static string bth()
		{
			return br.e.GetString(br.h, 56938, 22);
		}
		internal static string bti()
		{
			return br.e.GetString(br.h, 61154, 36);
		}
		internal static string btj()
		{
			return br.e.GetString(br.h, 60224, 56);
		}
		/// <summary>
		/// btk and btl both pass offset 64936, with counts 24 and 36. That offset equals bxx's
		/// 64894 plus its count 42.
		/// </summary>
		internal static string btk()
		{
			return br.e.GetString(br.h, 64936, 24);
		}
		/// <summary>
		/// Same offset as btk, with a count 12 larger.
		/// </summary>
		internal static string btl()
		{
			return br.e.GetString(br.h, 64936, 36);
		}
		internal static string btm()
		{
			return br.e.GetString(br.h, 33402, 42);
		}
		/// <summary>
		/// btn and bts share offset 31680, passing counts 48 and 32.
		/// </summary>
		internal static string btn()
		{
			return br.e.GetString(br.h, 31680, 48);
		}
		/// <summary>
		/// bto and btr share offset 49080. Count 112 here is more than three times btr's 34.
		/// </summary>
		internal static string bto()
		{
			return br.e.GetString(br.h, 49080, 112);
		}
		internal static string btp()
		{
			return br.e.GetString(br.h, 70888, 110);
		}
		internal static string btq()
		{
			return br.e.GetString(br.h, 67804, 32);
		}
		/// <summary>
		/// This is the count-34 call on offset 49080. bto passes 112 on the same offset.
		/// </summary>
		internal static string btr()
		{
			return br.e.GetString(br.h, 49080, 34);
		}
		/// <summary>
		/// This is the count-32 call on offset 31680, 16 less than btn's.
		/// </summary>
		internal static string bts()
		{
			return br.e.GetString(br.h, 31680, 32);
		}
		internal static string btt()
		{
			return br.e.GetString(br.h, 87340, 42);
		}
		internal static string btu()
		{
			return br.e.GetString(br.h, 65792, 34);
		}
		/// <summary>
		/// The offset here, 90, equals ªΣ's offset 88 plus its count 2.
		/// </summary>
		internal static string btv()
		{
			return br.e.GetString(br.h, 90, 8);
		}
		internal static string btw()
		{
			return br.e.GetString(br.h, 41584, 30);
		}
		internal static string btx()
		{
			return br.e.GetString(br.h, 40902, 44);
		}
		internal static string bty()
		{
			return br.e.GetString(br.h, 82436, 82);
		}
		internal static string btz()
		{
			return br.e.GetString(br.h, 80796, 26);
		}
		internal static string bua()
		{
			return br.e.GetString(br.h, 79874, 98);
		}
		internal static string bub()
		{
			return br.e.GetString(br.h, 88172, 34);
		}
		internal static string cns()
		{
			return br.e.GetString(br.h, 94518, 98);
		}
		internal static string buc()
		{
			return br.e.GetString(br.h, 49702, 30);
		}
		internal static string bud()
		{
			return br.e.GetString(br.h, 89550, 44);
		}
		internal static string bue()
		{
			return br.e.GetString(br.h, 3146, 36);
		}
		internal static string buf()
		{
			return br.e.GetString(br.h, 103430, 34);
		}
		/// <summary>
		/// bug, bum and buq all pass offset 578, with counts 28, 44 and 30.
		/// </summary>
		internal static string bug()
		{
			return br.e.GetString(br.h, 578, 28);
		}
		internal static string buh()
		{
			return br.e.GetString(br.h, 97636, 30);
		}
		internal static string bui()
		{
			return br.e.GetString(br.h, 96712, 24);
		}
		/// <summary>
		/// Offset 96292 plus count 50 is 96342, which is bwm's offset.
		/// </summary>
		internal static string buj()
		{
			return br.e.GetString(br.h, 96292, 50);
		}
		internal static string buk()
		{
			return br.e.GetString(br.h, 99502, 38);
		}
		internal static string bul()
		{
			return br.e.GetString(br.h, 98458, 30);
		}
		/// <summary>
		/// This has the largest of the three counts on offset 578: 44, against 28 in bug and 30 in
		/// buq.
		/// </summary>
		internal static string bum()
		{
			return br.e.GetString(br.h, 578, 44);
		}
		internal static string bun()
		{
			return br.e.GetString(br.h, 21522, 50);
		}
		internal static string buo()
		{
			return br.e.GetString(br.h, 102072, 32);
		}
		internal static string bup()
		{
			return br.e.GetString(br.h, 101220, 32);
		}
		/// <summary>
		/// This is the count-30 call on offset 578, sitting between bug's 28 and bum's 44.
		/// </summary>
		internal static string buq()
		{
			return br.e.GetString(br.h, 578, 30);
		}
		/// <summary>
		/// Offset 2800 plus count 50 is 2850, which is exactly what bws passes as its offset.
		/// </summary>
		internal static string bur()
		{
			return br.e.GetString(br.h, 2800, 50);
		}
		internal static string bus()
		{
			return br.e.GetString(br.h, 25970, 30);
		}
		internal static string but()
		{
			return br.e.GetString(br.h, 107030, 42);
		}
		internal static string buu()
		{
			return br.e.GetString(br.h, 11422, 84);
		}
		internal static string buv()
		{
			return br.e.GetString(br.h, 8348, 100);
		}
		/// <summary>
		/// Count 224 is shared with buz. Among all accessors here, only bvm's 250 and ªΐ's 248 are
		/// larger.
		/// </summary>
		internal static string buw()
		{
			return br.e.GetString(br.h, 9778, 224);
		}
		internal static string bux()
		{
			return br.e.GetString(br.h, 17906, 142);
		}
		internal static string buy()
		{
			return br.e.GetString(br.h, 18488, 142);
		}
		/// <summary>
		/// This passes the same count, 224, as buw, but from offset 24548 instead of 9778.
		/// </summary>
		internal static string buz()
		{
			return br.e.GetString(br.h, 24548, 224);
		}
		internal static string bva()
		{
			return br.e.GetString(br.h, 33294, 62);
		}
		internal static string bvb()
		{
			return br.e.GetString(br.h, 31930, 36);
		}
		internal static string bvc()
		{
			return br.e.GetString(br.h, 100998, 68);
		}
		/// <summary>
		/// The offset, 40062, equals ªЭ's offset 40058 plus its count 4.
		/// </summary>
		internal static string bvd()
		{
			return br.e.GetString(br.h, 40062, 60);
		}
		internal static string bve()
		{
			return br.e.GetString(br.h, 41478, 56);
		}
		internal static string bvf()
		{
			return br.e.GetString(br.h, 8598, 4);
		}
		internal static string bvg()
		{
			return br.e.GetString(br.h, 42666, 56);
		}
		/// <summary>
		/// cnt and bvh pass different offsets and counts with the same sum: 3874 + 68 and 3894 + 48
		/// both give 3942.
		/// </summary>
		internal static string cnt()
		{
			return br.e.GetString(br.h, 3874, 68);
		}
		/// <summary>
		/// Offset 3894 is 20 above cnt's 3874, and the count is 20 below cnt's 68, which keeps the
		/// two sums equal at 3942.
		/// </summary>
		internal static string bvh()
		{
			return br.e.GetString(br.h, 3894, 48);
		}
		internal static string bvi()
		{
			return br.e.GetString(br.h, 99042, 60);
		}
		internal static string bvj()
		{
			return br.e.GetString(br.h, 9330, 50);
		}
		internal static string bvk()
		{
			return br.e.GetString(br.h, 48700, 36);
		}
		internal static string bvl()
		{
			return br.e.GetString(br.h, 62816, 128);
		}
		/// <summary>
		/// Count 250 is the largest passed by any accessor in this class.
		/// </summary>
		internal static string bvm()
		{
			return br.e.GetString(br.h, 16386, 250);
		}
		/// <summary>
		/// Offset 76724 is what bwt's offset 76664 plus its count 60 adds up to.
		/// </summary>
		internal static string bvn()
		{
			return br.e.GetString(br.h, 76724, 20);
		}
		internal static string bvo()
		{
			return br.e.GetString(br.h, 48902, 10);
		}
		internal static string bvp()
		{
			return br.e.GetString(br.h, 86684, 24);
		}
		/// <summary>
		/// bvq and bvv share offset 76870. This method passes count 48, and bvv passes 132.
		/// </summary>
		internal static string bvq()
		{
			return br.e.GetString(br.h, 76870, 48);
		}
		internal static string bvr()
		{
			return br.e.GetString(br.h, 45240, 54);
		}
		/// <summary>
		/// bvs and bvx share offset 29216, with counts 42 and 118.
		/// </summary>
		internal static string bvs()
		{
			return br.e.GetString(br.h, 29216, 42);
		}
		internal static string bvt()
		{
			return br.e.GetString(br.h, 71338, 6);
		}
		/// <summary>
		/// This is the larger-count call on offset 39876: 120 here against 36 in brb.
		/// </summary>
		internal static string bvu()
		{
			return br.e.GetString(br.h, 39876, 120);
		}
		/// <summary>
		/// This is the count-132 call on offset 76870, 84 more than bvq.
		/// </summary>
		internal static string bvv()
		{
			return br.e.GetString(br.h, 76870, 132);
		}
		internal static string bvw()
		{
			return br.e.GetString(br.h, 73562, 138);
		}
		/// <summary>
		/// This is the count-118 call on offset 29216. bvs passes 42 on the same offset.
		/// </summary>
		internal static string bvx()
		{
			return br.e.GetString(br.h, 29216, 118);
		}
		internal static string bvy()
		{
			return br.e.GetString(br.h, 66656, 66);
		}
		internal static string bvz()
		{
			return br.e.GetString(br.h, 94764, 30);
		}
		internal static string bwa()
		{
			return br.e.GetString(br.h, 67234, 50);
		}
		internal static string bwb()
		{
			return br.e.GetString(br.h, 79458, 26);
		}
		internal static string bwc()
		{
			return br.e.GetString(br.h, 88996, 32);
		}
		internal static string bwd()
		{
			return br.e.GetString(br.h, 34658, 20);
		}
		internal static string bwe()
		{
			return br.e.GetString(br.h, 58744, 48);
		}
		internal static string bwf()
		{
			return br.e.GetString(br.h, 96814, 48);
		}
		internal static string bwg()
		{
			return br.e.GetString(br.h, 21174, 44);
		}
		internal static string bwh()
		{
			return br.e.GetString(br.h, 91722, 104);
		}
		internal static string bwi()
		{
			return br.e.GetString(br.h, 29914, 156);
		}
		internal static string bwj()
		{
			return br.e.GetString(br.h, 1552, 134);
		}
		/// <summary>
		/// bwk and ªΔ share offset 27228, passing counts 68 and 50. Adding this method's 68 gives
		/// 27296, which is the offset ªН passes.
		/// </summary>
		internal static string bwk()
		{
			return br.e.GetString(br.h, 27228, 68);
		}
		internal static string bwl()
		{
			return br.e.GetString(br.h, 71208, 86);
		}
		/// <summary>
		/// Offset 96342 equals buj's 96292 plus its count 50.
		/// </summary>
		internal static string bwm()
		{
			return br.e.GetString(br.h, 96342, 34);
		}
		internal static string bwn()
		{
			return br.e.GetString(br.h, 105058, 68);
		}
		internal static string bwo()
		{
			return br.e.GetString(br.h, 71980, 28);
		}
		internal static string bwp()
		{
			return br.e.GetString(br.h, 71158, 50);
		}
		/// <summary>
		/// bwq and ªΘ both pass offset 13672, with counts 34 and 84.
		/// </summary>
		internal static string bwq()
		{
			return br.e.GetString(br.h, 13672, 34);
		}
		internal static string bwr()
		{
			return br.e.GetString(br.h, 34118, 46);
		}
		/// <summary>
		/// The offset, 2850, equals bur's offset 2800 plus its count 50.
		/// </summary>
		internal static string bws()
		{
			return br.e.GetString(br.h, 2850, 32);
		}
		/// <summary>
		/// Offset 76664 plus count 60 gives 76724, which is bvn's offset.
		/// </summary>
		internal static string bwt()
		{
			return br.e.GetString(br.h, 76664, 60);
		}
		internal static string bwu()
		{
			return br.e.GetString(br.h, 3588, 28);
		}
		internal static string bwv()
		{
			return br.e.GetString(br.h, 6934, 42);
		}
		internal static string bww()
		{
			return br.e.GetString(br.h, 20620, 72);
		}
		internal static string bwx()
		{
			return br.e.GetString(br.h, 18652, 214);
		}
		internal static string bwy()
		{
			return br.e.GetString(br.h, 2280, 180);
		}
		internal static string bwz()
		{
			return br.e.GetString(br.h, 72948, 140);
		}
		internal static string bxa()
		{
			return br.e.GetString(br.h, 7384, 10);
		}
		/// <summary>
		/// bxb passes offset 24058 with count 10. The sum, 24068, is the offset that bxc passes.
		/// </summary>
		internal static string bxb()
		{
			return br.e.GetString(br.h, 24058, 10);
		}
		/// <summary>
		/// Offset 24068 is bxb's offset 24058 plus bxb's count 10.
		/// </summary>
		internal static string bxc()
		{
			return br.e.GetString(br.h, 24068, 12);
		}
		internal static string bxd()
		{
			return br.e.GetString(br.h, 76224, 28);
		}
		internal static string bxe()
		{
			return br.e.GetString(br.h, 31456, 34);
		}
		internal static string bxf()
		{
			return br.e.GetString(br.h, 77198, 32);
		}
		internal static string bxg()
		{
			return br.e.GetString(br.h, 30142, 56);
		}
		internal static string bxh()
		{
			return br.e.GetString(br.h, 95008, 56);
		}
		internal static string bxi()
		{
			return br.e.GetString(br.h, 40990, 12);
		}
		internal static string bxj()
		{
			return br.e.GetString(br.h, 26702, 56);
		}
		internal static string bxk()
		{
			return br.e.GetString(br.h, 39396, 10);
		}
		internal static string bxl()
		{
			return br.e.GetString(br.h, 65742, 50);
		}
		internal static string ªª()
		{
			return br.e.GetString(br.h, 70568, 148);
		}
		internal static string bxm()
		{
			return br.e.GetString(br.h, 24462, 56);
		}
		internal static string bxn()
		{
			return br.e.GetString(br.h, 35518, 84);
		}
		internal static string bxo()
		{
			return br.e.GetString(br.h, 22790, 66);
		}
		internal static string bxp()
		{
			return br.e.GetString(br.h, 46258, 52);
		}
		/// <summary>
		/// Offset 76446 plus count 58 gives 76504, which is the offset ªσ passes.
		/// </summary>
		internal static string bxq()
		{
			return br.e.GetString(br.h, 76446, 58);
		}
		internal static string bxr()
		{
			return br.e.GetString(br.h, 42250, 60);
		}
		internal static string bxs()
		{
			return br.e.GetString(br.h, 40684, 60);
		}
		internal static string ªµ()
		{
			return br.e.GetString(br.h, 33052, 68);
		}
		internal static string bxt()
		{
			return br.e.GetString(br.h, 83968, 50);
		}
		internal static string bxu()
		{
			return br.e.GetString(br.h, 56270, 46);
		}
		internal static string bxv()
		{
			return br.e.GetString(br.h, 15534, 64);
		}
		/// <summary>
		/// This method's offset, 58158, equals btb's offset 58104 plus its count 54.
		/// </summary>
		internal static string bxw()
		{
			return br.e.GetString(br.h, 58158, 32);
		}
		internal static string ªº()
		{
			return br.e.GetString(br.h, 67284, 76);
		}
		/// <summary>
		/// Offset 64894 plus count 42 gives 64936, the offset shared by btk and btl.
		/// </summary>
		internal static string bxx()
		{
			return br.e.GetString(br.h, 64894, 42);
		}
		internal static string bxy()
		{
			return br.e.GetString(br.h, 26418, 50);
		}
		internal static string bxz()
		{
			return br.e.GetString(br.h, 42982, 38);
		}
		internal static string bya()
		{
			return br.e.GetString(br.h, 24308, 38);
		}
		internal static string byb()
		{
			return br.e.GetString(br.h, 61878, 58);
		}
		internal static string ªΈ()
		{
			return br.e.GetString(br.h, 21096, 32);
		}
		internal static string ªΉ()
		{
			return br.e.GetString(br.h, 14208, 48);
		}
		internal static string ªΊ()
		{
			return br.e.GetString(br.h, 58888, 48);
		}
		internal static string ªΌ()
		{
			return br.e.GetString(br.h, 57800, 56);
		}
		internal static string ªΎ()
		{
			return br.e.GetString(br.h, 93438, 74);
		}
		internal static string ªΏ()
		{
			return br.e.GetString(br.h, 22188, 124);
		}
		/// <summary>
		/// Count 248 is second only to bvm's 250 among the accessors here.
		/// </summary>
		internal static string ªΐ()
		{
			return br.e.GetString(br.h, 90462, 248);
		}
		internal static string ªΑ()
		{
			return br.e.GetString(br.h, 84210, 164);
		}
		internal static string ªΒ()
		{
			return br.e.GetString(br.h, 80646, 150);
		}
		internal static string ªΓ()
		{
			return br.e.GetString(br.h, 68636, 100);
		}
		/// <summary>
		/// This is the count-50 call on offset 27228, 18 less than bwk's.
		/// </summary>
		internal static string ªΔ()
		{
			return br.e.GetString(br.h, 27228, 50);
		}
		internal static string ªΕ()
		{
			return br.e.GetString(br.h, 81928, 42);
		}
		internal static string ªΖ()
		{
			return br.e.GetString(br.h, 44180, 34);
		}
		internal static string ªΗ()
		{
			return br.e.GetString(br.h, 81436, 30);
		}
		/// <summary>
		/// This is the count-84 call on offset 13672. bwq passes 34 on the same offset.
		/// </summary>
		internal static string ªΘ()
		{
			return br.e.GetString(br.h, 13672, 84);
		}
		internal static string ªΙ()
		{
			return br.e.GetString(br.h, 9220, 42);
		}
		internal static string ªΚ()
		{
			return br.e.GetString(br.h, 14310, 58);
		}
		internal static string ªΛ()
		{
			return br.e.GetString(br.h, 88340, 72);
		}
		internal static string ªΜ()
		{
			return br.e.GetString(br.h, 18048, 54);
		}
		internal static string ªΞ()
		{
			return br.e.GetString(br.h, 19852, 64);
		}
		/// <summary>
		/// The offset, 20936, equals brz's offset 20880 plus its count 56.
		/// </summary>
		internal static string ªΟ()
		{
			return br.e.GetString(br.h, 20936, 34);
		}
		internal static string ªΠ()
		{
			return br.e.GetString(br.h, 26000, 28);
		}
		internal static string ªΡ()
		{
			return br.e.GetString(br.h, 11788, 32);
		}
		/// <summary>
		/// Count 2 is the smallest any accessor here passes. The offset, 88, plus that count gives
		/// 90, which is btv's offset.
		/// </summary>
		internal static string ªΣ()
		{
			return br.e.GetString(br.h, 88, 2);
		}
		/// <summary>
		/// ªΤ, ªΥ, ªΦ, ªЛ, ªО, ªЭ, bpb and bvf each pass count 4. Only ªΣ passes a smaller count.
		/// </summary>
		internal static string ªΤ()
		{
			return br.e.GetString(br.h, 35620, 4);
		}
		internal static string ªΥ()
		{
			return br.e.GetString(br.h, 32988, 4);
		}
		internal static string ªΦ()
		{
			return br.e.GetString(br.h, 76656, 4);
		}
		internal static string ªΧ()
		{
			return br.e.GetString(br.h, 30436, 54);
		}
		internal static string ªΨ()
		{
			return br.e.GetString(br.h, 29464, 56);
		}
		internal static string ªΩ()
		{
			return br.e.GetString(br.h, 41274, 22);
		}
		internal static string ªΪ()
		{
			return br.e.GetString(br.h, 37726, 24);
		}
		/// <summary>
		/// Offset 37108 is ªС's 37094 plus its count 14, and 37108 plus this method's count 22 is
		/// bsp's offset 37130.
		/// </summary>
		internal static string ªΫ()
		{
			return br.e.GetString(br.h, 37108, 22);
		}
		internal static string ªά()
		{
			return br.e.GetString(br.h, 36354, 24);
		}
		internal static string ªέ()
		{
			return br.e.GetString(br.h, 35958, 26);
		}
		internal static string ªή()
		{
			return br.e.GetString(br.h, 104550, 28);
		}
		internal static string ªί()
		{
			return br.e.GetString(br.h, 103556, 48);
		}
		internal static string ªΰ()
		{
			return br.e.GetString(br.h, 21884, 14);
		}
		/// <summary>
		/// Offset 15184 plus count 16 gives 15200, which is ªЁ's offset.
		/// </summary>
		internal static string ªα()
		{
			return br.e.GetString(br.h, 15184, 16);
		}
		internal static string ªβ()
		{
			return br.e.GetString(br.h, 1994, 36);
		}
		internal static string ªγ()
		{
			return br.e.GetString(br.h, 10328, 14);
		}
		internal static string ªδ()
		{
			return br.e.GetString(br.h, 9464, 22);
		}
		internal static string ªε()
		{
			return br.e.GetString(br.h, 8886, 56);
		}
		internal static string ªζ()
		{
			return br.e.GetString(br.h, 6872, 62);
		}
		internal static string ªη()
		{
			return br.e.GetString(br.h, 4674, 52);
		}
		internal static string ªθ()
		{
			return br.e.GetString(br.h, 78426, 40);
		}
		internal static string ªι()
		{
			return br.e.GetString(br.h, 61384, 170);
		}
		internal static string ªκ()
		{
			return br.e.GetString(br.h, 97750, 170);
		}
		internal static string ªλ()
		{
			return br.e.GetString(br.h, 14570, 6);
		}
		internal static string ªμ()
		{
			return br.e.GetString(br.h, 16276, 16);
		}
		internal static string ªν()
		{
			return br.e.GetString(br.h, 47938, 6);
		}
		internal static string ªξ()
		{
			return br.e.GetString(br.h, 85922, 30);
		}
		internal static string ªο()
		{
			return br.e.GetString(br.h, 65932, 40);
		}
		internal static string ªπ()
		{
			return br.e.GetString(br.h, 36428, 14);
		}
		internal static string ªρ()
		{
			return br.e.GetString(br.h, 105196, 22);
		}
		internal static string ªς()
		{
			return br.e.GetString(br.h, 37918, 60);
		}
		/// <summary>
		/// Offset 76504 equals bxq's 76446 plus its count 58.
		/// </summary>
		internal static string ªσ()
		{
			return br.e.GetString(br.h, 76504, 44);
		}
		internal static string ªτ()
		{
			return br.e.GetString(br.h, 73202, 60);
		}
		internal static string ªυ()
		{
			return br.e.GetString(br.h, 93348, 36);
		}
		internal static string ªφ()
		{
			return br.e.GetString(br.h, 83654, 70);
		}
		internal static string ªχ()
		{
			return br.e.GetString(br.h, 90710, 80);
		}
		internal static string ªψ()
		{
			return br.e.GetString(br.h, 68412, 116);
		}
		internal static string ªω()
		{
			return br.e.GetString(br.h, 54676, 38);
		}
		internal static string ªϊ()
		{
			return br.e.GetString(br.h, 8448, 12);
		}
		internal static string ªϋ()
		{
			return br.e.GetString(br.h, 81466, 58);
		}
		internal static string ªό()
		{
			return br.e.GetString(br.h, 54094, 96);
		}
		internal static string ªύ()
		{
			return br.e.GetString(br.h, 77440, 92);
		}
		internal static string ªώ()
		{
			return br.e.GetString(br.h, 5504, 74);
		}
		/// <summary>
		/// The offset, 15200, is ªα's offset 15184 plus its count 16.
		/// </summary>
		internal static string ªЁ()
		{
			return br.e.GetString(br.h, 15200, 178);
		}
		internal static string ªЂ()
		{
			return br.e.GetString(br.h, 95924, 52);
		}
		internal static string ªЃ()
		{
			return br.e.GetString(br.h, 8528, 92);
		}
		internal static string ªЄ()
		{
			return br.e.GetString(br.h, 82308, 22);
		}
		internal static string ªЅ()
		{
			return br.e.GetString(br.h, 4486, 96);
		}
		internal static string ªІ()
		{
			return br.e.GetString(br.h, 79092, 154);
		}
		internal static string ªЇ()
		{
			return br.e.GetString(br.h, 103694, 28);
		}
		internal static string ªЈ()
		{
			return br.e.GetString(br.h, 102854, 78);
		}
		/// <summary>
		/// ªЉ and ªЕ share offset 58252, passing counts 54 and 72.
		/// </summary>
		internal static string ªЉ()
		{
			return br.e.GetString(br.h, 58252, 54);
		}
		internal static string ªЊ()
		{
			return br.e.GetString(br.h, 80112, 22);
		}
		internal static string ªЋ()
		{
			return br.e.GetString(br.h, 99670, 68);
		}
		internal static string ªЌ()
		{
			return br.e.GetString(br.h, 67968, 74);
		}
		/// <summary>
		/// The offset, 96136, equals bqk's 96062 plus its count 74.
		/// </summary>
		internal static string ªЎ()
		{
			return br.e.GetString(br.h, 96136, 20);
		}
		internal static string ªЏ()
		{
			return br.e.GetString(br.h, 95400, 20);
		}
		internal static string ªА()
		{
			return br.e.GetString(br.h, 64610, 30);
		}
		internal static string ªБ()
		{
			return br.e.GetString(br.h, 94316, 26);
		}
		internal static string ªВ()
		{
			return br.e.GetString(br.h, 63088, 134);
		}
		internal static string ªГ()
		{
			return br.e.GetString(br.h, 90116, 144);
		}
		internal static string ªД()
		{
			return br.e.GetString(br.h, 54936, 158);
		}
		/// <summary>
		/// This is the count-72 call on offset 58252, 18 more than ªЉ's.
		/// </summary>
		internal static string ªЕ()
		{
			return br.e.GetString(br.h, 58252, 72);
		}
		internal static string ªЖ()
		{
			return br.e.GetString(br.h, 94342, 64);
		}
		/// <summary>
		/// ªЗ and ªП share offset 22052. This method passes count 80, twice ªП's 40.
		/// </summary>
		internal static string ªЗ()
		{
			return br.e.GetString(br.h, 22052, 80);
		}
		internal static string ªИ()
		{
			return br.e.GetString(br.h, 33788, 52);
		}
		internal static string ªЙ()
		{
			return br.e.GetString(br.h, 105668, 64);
		}
		internal static string ªК()
		{
			return br.e.GetString(br.h, 103330, 84);
		}
		internal static string ªЛ()
		{
			return br.e.GetString(br.h, 106492, 4);
		}
		internal static string ªМ()
		{
			return br.e.GetString(br.h, 28340, 30);
		}
		/// <summary>
		/// Offset 27296 is bwk's offset 27228 plus bwk's count 68.
		/// </summary>
		internal static string ªН()
		{
			return br.e.GetString(br.h, 27296, 116);
		}
		internal static string ªО()
		{
			return br.e.GetString(br.h, 23728, 4);
		}
		/// <summary>
		/// This is the count-40 call on offset 22052. ªЗ passes 80 on the same offset.
		/// </summary>
		internal static string ªП()
		{
			return br.e.GetString(br.h, 22052, 40);
		}
		internal static string ªР()
		{
			return br.e.GetString(br.h, 37478, 14);
		}
		/// <summary>
		/// Offset 37094 plus count 14 is 37108, the offset that ªΫ passes.
		/// </summary>
		internal static string ªС()
		{
			return br.e.GetString(br.h, 37094, 14);
		}
		internal static string ªТ()
		{
			return br.e.GetString(br.h, 36112, 50);
		}
		internal static string ªУ()
		{
			return br.e.GetString(br.h, 35148, 16);
		}
		internal static string ªФ()
		{
			return br.e.GetString(br.h, 34224, 12);
		}
		internal static string ªЧ()
		{
			return br.e.GetString(br.h, 6022, 44);
		}
		internal static string ªЦ()
		{
			return br.e.GetString(br.h, 4114, 42);
		}
		internal static string cnu()
		{
			return br.e.GetString(br.h, 48348, 48);
		}
		internal static string ªШ()
		{
			return br.e.GetString(br.h, 47114, 88);
		}
		internal static string ªЩ()
		{
			return br.e.GetString(br.h, 44392, 50);
		}
		internal static string ªЪ()
		{
			return br.e.GetString(br.h, 87920, 60);
		}
		internal static string ªЫ()
		{
			return br.e.GetString(br.h, 41830, 14);
		}
		internal static string ªЬ()
		{
			return br.e.GetString(br.h, 86068, 72);
		}
		/// <summary>
		/// Offset 40058 plus count 4 is 40062, which is bvd's offset.
		/// </summary>
		internal static string ªЭ()
		{
			return br.e.GetString(br.h, 40058, 4);
		}
		internal static string ªЮ()
		{
			return br.e.GetString(br.h, 50406, 64);
		}
		/// <summary>
		/// The offset, 56174, equals btc's offset 56126 plus its count 48.
		/// </summary>
		internal static string ªЯ()
		{
			return br.e.GetString(br.h, 56174, 32);
		}
		internal static string ªа()
		{
			return br.e.GetString(br.h, 61980, 34);
		}
		internal static string ªб()
		{
			return br.e.GetString(br.h, 104578, 50);
		}
		internal static string ªв()
		{
			return br.e.GetString(br.h, 15598, 110);
		}
		internal static string ªг()
		{
			return br.e.GetString(br.h, 13524, 38);
		}
		internal static string ªд()
		{
			return br.e.GetString(br.h, 91124, 92);
		}
		internal static string ªе()
		{
			return br.e.GetString(br.h, 9726, 52);
		}
		/// <summary>
		/// Offset 8082 is brf's offset 8054 plus its count 28.
		/// </summary>
		internal static string ªж()
		{
			return br.e.GetString(br.h, 8082, 90);
		}
		internal static string ªз()
		{
			return br.e.GetString(br.h, 85338, 74);
		}
		internal static string ªи()
		{
			return br.e.GetString(br.h, 2972, 54);
		}
		internal static string ªй()
		{
			return br.e.GetString(br.h, 53210, 40);
		}
		internal static string ªк()
		{
			return br.e.GetString(br.h, 107470, 44);
		}
		/// <summary>
		/// ªл and ªм share offset 48168, with counts 42 and 44, only two apart.
		/// </summary>
		internal static string ªл()
		{
			return br.e.GetString(br.h, 48168, 42);
		}
		/// <summary>
		/// This is the count-44 call on offset 48168, two more than ªл.
		/// </summary>
		internal static string ªм()
		{
			return br.e.GetString(br.h, 48168, 44);
		}
		internal static string ªн()
		{
			return br.e.GetString(br.h, 103130, 62);
		}
		internal static string ªо()
		{
			return br.e.GetString(br.h, 101720, 146);
		}
		internal static string ªп()
		{
			return br.e.GetString(br.h, 53016, 26);
		}
		internal static string ªр()
		{
			return br.e.GetString(br.h, 52238, 32);
		}
		internal static string ªс()
		{
			return br.e.GetString(br.h, 98128, 68);
		}
		internal static string ªт()
		{
			return br.e.GetString(br.h, 15850, 8);
		}
		internal static string ªу()
		{
			return br.e.GetString(br.h, 69550, 48);
		}
		/// <summary>
		/// ªф, cnv and ªш all pass offset 31614, with counts 44, 60 and 66.
		/// </summary>
		internal static string ªф()
		{
			return br.e.GetString(br.h, 31614, 44);
		}
		/// <summary>
		/// Offset 64736 plus count 48 is 64784, which is brr's offset.
		/// </summary>
		internal static string ªч()
		{
			return br.e.GetString(br.h, 64736, 48);
		}
		internal static string ªц()
		{
			return br.e.GetString(br.h, 63538, 28);
		}
		/// <summary>
		/// This is the middle count, 60, of the three calls on offset 31614.
		/// </summary>
		internal static string cnv()
		{
			return br.e.GetString(br.h, 31614, 60);
		}
		/// <summary>
		/// This passes count 66, the largest of the three counts on offset 31614.
		/// </summary>
		internal static string ªш()
		{
			return br.e.GetString(br.h, 31614, 66);
		}
		internal static string ªщ()
		{
			return br.e.GetString(br.h, 59036, 32);
		}
		internal static string ªъ()
		{
			return br.e.GetString(br.h, 86570, 28);
		}
		internal static string ªы()
		{
			return br.e.GetString(br.h, 57498, 12);
		}
		internal static string ªь()
		{
			return br.e.GetString(br.h, 85672, 58);
		}
		internal static string ªэ()
		{
			return br.e.GetString(br.h, 55158, 54);
		}
		internal static string ªю()
		{
			return br.e.GetString(br.h, 82614, 46);
		}
		internal static string ªя()
		{
			return br.e.GetString(br.h, 51366, 130);
		}
		/// <summary>
		/// ªё and ªѓ share offset 43336, passing counts 26 and 36.
		/// </summary>
		internal static string ªё()
		{
			return br.e.GetString(br.h, 43336, 26);
		}
		internal static string ªђ()
		{
			return br.e.GetString(br.h, 46864, 134);
		}
		/// <summary>
		/// This is the count-36 call on offset 43336, ten more than ªё.
		/// </summary>
		internal static string ªѓ()
		{
			return br.e.GetString(br.h, 43336, 36);
		}
		internal static string ªє()
		{
			return br.e.GetString(br.h, 73508, 54);
		}
		internal static string ªѕ()
		{
			return br.e.GetString(br.h, 72008, 52);
		}
		internal static string ªі()
		{
			return br.e.GetString(br.h, 70758, 130);
		}
		internal static string ªї()
		{
			return br.e.GetString(br.h, 67202, 32);
		}
		internal static string ªј()
		{
			return br.e.GetString(br.h, 66288, 38);
		}
		internal static string ªљ()
		{
			return br.e.GetString(br.h, 622, 134);
		}
		internal static string ªњ()
		{
			return br.e.GetString(br.h, 76806, 42);
		}
		internal static string ªћ()
		{
			return br.e.GetString(br.h, 51018, 80);
		}
		internal static string ªќ()
		{
			return br.e.GetString(br.h, 98380, 78);
		}
		internal static string ªў()
		{
			return br.e.GetString(br.h, 45868, 72);
		}
		internal static string ªџ()
		{
			return br.e.GetString(br.h, 43810, 64);
		}
		internal static string ªҐ()
		{
			return br.e.GetString(br.h, 42374, 88);
		}
		internal static string ªґ()
		{
			return br.e.GetString(br.h, 7000, 50);
		}
		internal static string ªҒ()
		{
			return br.e.GetString(br.h, 2044, 16);
		}
		internal static string ªғ()
		{
			return br.e.GetString(br.h, 86250, 50);
		}
		/// <summary>
		/// This is the last accessor in br and has the same shape as the rest: offset 69452, count
		/// 68, with no caching and no checks around the call.
		/// </summary>
		internal static string ªҖ()
		{
			return br.e.GetString(br.h, 69452, 68);
		}
	}
}
