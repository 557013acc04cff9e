/*
 * Supplies fixed strings to the rest of the program through parameterless internal static methods.
 * Each method passes the shared static buffer Data, a fixed start position and a fixed length to
 * TextEncoding.GetString and returns the result. The start and length also appear in the method's
 * name, so DecodeAt3186Len42 reads 42 positions beginning at 3186. These methods only read Data
 * and TextEncoding and keep no state of their own, so they can be called in any order. Many ranges
 * overlap, or begin exactly where another one ends. Because of that, moving or resizing any
 * stretch of Data changes the result of every method whose range touches that stretch.
 */
using System;
using System.Text;

namespace StringResources
{
	sealed partial class StringTable
	{
		/// <summary>
		/// Reads positions 47340 through 47369. Nothing here stores the returned string, so each
		/// call runs GetString again; a caller that needs one shared copy has to keep it itself.
		/// </summary>
		internal static String DecodeAt47340Len30()
		{
			return TextEncoding.GetString(Data, 47340, 30);
		}

		internal static String DecodeAt49020Len28()
		{
			return TextEncoding.GetString(Data, 49020, 28);
		}

		internal static String DecodeAt18958Len24()
		{
			return TextEncoding.GetString(Data, 18958, 24);
		}

		/// <summary>
		/// Covers 10014 through 10033. It begins where DecodeAt9978Len36 ends (9978 + 36 = 10014)
		/// and ends where DecodeAt10034Len52 begins (10014 + 20 = 10034), so these three ranges sit
		/// back to back.
		/// </summary>
		internal static String DecodeAt10014Len20()
		{
			return TextEncoding.GetString(Data, 10014, 20);
		}

		/// <summary>
		/// Starts at 50844, which is where DecodeAt50838Len6 ends (50838 + 6 = 50844). Growing that
		/// shorter range would run into the start of this one.
		/// </summary>
		internal static String DecodeAt50844Len30()
		{
			return TextEncoding.GetString(Data, 50844, 30);
		}

		internal static String DecodeAt56120Len32()
		{
			return TextEncoding.GetString(Data, 56120, 32);
		}

		/// <summary>
		/// First link in a chain of adjoining ranges: 59758 + 28 = 59786 starts DecodeAt59786Len60,
		/// and 59786 + 60 = 59846 starts DecodeAt59846Len52, which ends at 59898.
		/// </summary>
		internal static String DecodeAt59758Len28()
		{
			return TextEncoding.GetString(Data, 59758, 28);
		}

		internal static String DecodeAt17980Len28()
		{
			return TextEncoding.GetString(Data, 17980, 28);
		}

		internal static String DecodeAt17562Len42()
		{
			return TextEncoding.GetString(Data, 17562, 42);
		}

		internal static String DecodeAt16838Len46()
		{
			return TextEncoding.GetString(Data, 16838, 46);
		}

		/// <summary>
		/// Ends at 15594 (15556 + 38), the exact start of DecodeAt15594Len40. The two ranges adjoin
		/// without sharing a position.
		/// </summary>
		internal static String DecodeAt15556Len38()
		{
			return TextEncoding.GetString(Data, 15556, 38);
		}

		internal static String DecodeAt54688Len42()
		{
			return TextEncoding.GetString(Data, 54688, 42);
		}

		internal static String DecodeAt55556Len36()
		{
			return TextEncoding.GetString(Data, 55556, 36);
		}

		internal static String DecodeAt15018Len38()
		{
			return TextEncoding.GetString(Data, 15018, 38);
		}

		internal static String DecodeAt13962Len52()
		{
			return TextEncoding.GetString(Data, 13962, 52);
		}

		internal static String DecodeAt12654Len30()
		{
			return TextEncoding.GetString(Data, 12654, 30);
		}

		internal static String DecodeAt18432Len36()
		{
			return TextEncoding.GetString(Data, 18432, 36);
		}

		/// <summary>
		/// One of the longest reads, covering 58838 through 59019 (58838 + 182 = 59020). All 182
		/// positions must stay in place for this result to stay the same.
		/// </summary>
		internal static String DecodeAt58838Len182()
		{
			return TextEncoding.GetString(Data, 58838, 182);
		}

		internal static String DecodeAt21034Len18()
		{
			return TextEncoding.GetString(Data, 21034, 18);
		}

		/// <summary>
		/// Ends at 20528 (20502 + 26), which is where DecodeAt20528Len36 begins.
		/// </summary>
		internal static String DecodeAt20502Len26()
		{
			return TextEncoding.GetString(Data, 20502, 26);
		}

		/// <summary>
		/// Covers 19718 through 19749. That span fully contains the two-position reads at 19726 and
		/// 19730, so editing either of those stretches also changes this result. The range ends at
		/// 19750, the shared start of DecodeAt19750Len24 and DecodeAt19750Len70.
		/// </summary>
		internal static String DecodeAt19718Len32()
		{
			return TextEncoding.GetString(Data, 19718, 32);
		}

		internal static String DecodeAt27052Len20()
		{
			return TextEncoding.GetString(Data, 27052, 20);
		}

		/// <summary>
		/// Ends at 26914 (26856 + 58), the shared start of DecodeAt26914Len16 and
		/// DecodeAt26914Len14.
		/// </summary>
		internal static String DecodeAt26856Len58()
		{
			return TextEncoding.GetString(Data, 26856, 58);
		}

		/// <summary>
		/// Ends at 25682 (25640 + 42), where the ten-position read DecodeAt25682Len10 begins.
		/// </summary>
		internal static String DecodeAt25640Len42()
		{
			return TextEncoding.GetString(Data, 25640, 42);
		}

		/// <summary>
		/// Shares its start with DecodeAt30266Len114 and reads only 30266 through 30297, which are
		/// the first 32 of that method's 114 positions.
		/// </summary>
		internal static String DecodeAt30266Len32()
		{
			return TextEncoding.GetString(Data, 30266, 32);
		}

		internal static String DecodeAt28392Len78()
		{
			return TextEncoding.GetString(Data, 28392, 78);
		}

		/// <summary>
		/// Covers 30266 through 30379. Its first 32 positions are also read by DecodeAt30266Len32,
		/// so a change there alters both results.
		/// </summary>
		internal static String DecodeAt30266Len114()
		{
			return TextEncoding.GetString(Data, 30266, 114);
		}

		/// <summary>
		/// Covers 30484 through 30495. This is exactly the tail of DecodeAt30474Len22, since both
		/// ranges end before 30496 (30474 + 22 = 30484 + 12 = 30496).
		/// </summary>
		internal static String DecodeAt30484Len12()
		{
			return TextEncoding.GetString(Data, 30484, 12);
		}

		/// <summary>
		/// Its 22 positions end at 30496, where DecodeAt30496Len46 starts. The last 12 of them are
		/// the whole range of DecodeAt30484Len12.
		/// </summary>
		internal static String DecodeAt30474Len22()
		{
			return TextEncoding.GetString(Data, 30474, 22);
		}

		/// <summary>
		/// Ends at 3106 (3084 + 22), where DecodeAt3106Len38 begins.
		/// </summary>
		internal static String DecodeAt3084Len22()
		{
			return TextEncoding.GetString(Data, 3084, 22);
		}

		/// <summary>
		/// Starts at 30542 (30496 + 46) and ends at 30576, where DecodeAt30576Len72 begins. It is
		/// part of the chain that runs from 30420.
		/// </summary>
		internal static String DecodeAt30542Len34()
		{
			return TextEncoding.GetString(Data, 30542, 34);
		}

		internal static String DecodeAt12778Len22()
		{
			return TextEncoding.GetString(Data, 12778, 22);
		}

		internal static String DecodeAt40210Len26()
		{
			return TextEncoding.GetString(Data, 40210, 26);
		}

		internal static String DecodeAt39838Len40()
		{
			return TextEncoding.GetString(Data, 39838, 40);
		}

		internal static String DecodeAt61122Len44()
		{
			return TextEncoding.GetString(Data, 61122, 44);
		}

		internal static String DecodeAt39228Len8()
		{
			return TextEncoding.GetString(Data, 39228, 8);
		}

		internal static String DecodeAt38548Len98()
		{
			return TextEncoding.GetString(Data, 38548, 98);
		}

		internal static String DecodeAt36652Len14()
		{
			return TextEncoding.GetString(Data, 36652, 14);
		}

		/// <summary>
		/// Starts at 36356, where DecodeAt36306Len50 ends (36306 + 50 = 36356).
		/// </summary>
		internal static String DecodeAt36356Len60()
		{
			return TextEncoding.GetString(Data, 36356, 60);
		}

		/// <summary>
		/// Ends at 35282 (35218 + 64), the start of DecodeAt35282Len58.
		/// </summary>
		internal static String DecodeAt35218Len64()
		{
			return TextEncoding.GetString(Data, 35218, 64);
		}

		/// <summary>
		/// Ends at 34380 (34328 + 52). From there DecodeAt34380Len16 runs to 34396, where
		/// DecodeAt34396Len38 starts, so three ranges adjoin here.
		/// </summary>
		internal static String DecodeAt34328Len52()
		{
			return TextEncoding.GetString(Data, 34328, 52);
		}

		internal static String DecodeAt33052Len70()
		{
			return TextEncoding.GetString(Data, 33052, 70);
		}

		/// <summary>
		/// Ends at 60276 (60246 + 30), the start of DecodeAt60276Len50.
		/// </summary>
		internal static String DecodeAt60246Len30()
		{
			return TextEncoding.GetString(Data, 60246, 30);
		}

		/// <summary>
		/// Covers 41584 through 41587. DecodeAt41586Len14 starts at 41586, so positions 41586 and
		/// 41587 are read by both methods.
		/// </summary>
		internal static String DecodeAt41584Len4()
		{
			return TextEncoding.GetString(Data, 41584, 4);
		}

		/// <summary>
		/// Starts two positions before DecodeAt41584Len4 finishes, so the two methods overlap on
		/// 41586 and 41587.
		/// </summary>
		internal static String DecodeAt41586Len14()
		{
			return TextEncoding.GetString(Data, 41586, 14);
		}

		internal static String DecodeAt36582Len16()
		{
			return TextEncoding.GetString(Data, 36582, 16);
		}

		internal static String DecodeAt40840Len20()
		{
			return TextEncoding.GetString(Data, 40840, 20);
		}

		internal static String DecodeAt40612Len20()
		{
			return TextEncoding.GetString(Data, 40612, 20);
		}

		internal static String DecodeAt41620Len4()
		{
			return TextEncoding.GetString(Data, 41620, 4);
		}

		internal static String DecodeAt1478Len2()
		{
			return TextEncoding.GetString(Data, 1478, 2);
		}

		/// <summary>
		/// Reads the first 32 of the 68 positions that DecodeAt42808Len68 reads from the same
		/// start.
		/// </summary>
		internal static String DecodeAt42808Len32()
		{
			return TextEncoding.GetString(Data, 42808, 32);
		}

		/// <summary>
		/// Reads 9232 through 9273. DecodeAt9232Len46 reads the same start plus four more
		/// positions, and those four (9274 through 9277) are exactly what DecodeAt9274Len4 reads.
		/// </summary>
		internal static String DecodeAt9232Len42()
		{
			return TextEncoding.GetString(Data, 9232, 42);
		}

		/// <summary>
		/// Starts at 52150, where DecodeAt52102Len48 ends (52102 + 48). DecodeAt52150Len34 reads
		/// the same start with four more positions.
		/// </summary>
		internal static String DecodeAt52150Len30()
		{
			return TextEncoding.GetString(Data, 52150, 30);
		}

		internal static String DecodeAt14840Len6()
		{
			return TextEncoding.GetString(Data, 14840, 6);
		}

		/// <summary>
		/// Starts at 45452, immediately after DecodeAt45430Len22 (45430 + 22 = 45452).
		/// </summary>
		internal static String DecodeAt45452Len70()
		{
			return TextEncoding.GetString(Data, 45452, 70);
		}

		/// <summary>
		/// Ends at 44160 (44104 + 56), the start of DecodeAt44160Len50.
		/// </summary>
		internal static String DecodeAt44104Len56()
		{
			return TextEncoding.GetString(Data, 44104, 56);
		}

		/// <summary>
		/// Covers 42808 through 42875. Its first 32 positions are shared with DecodeAt42808Len32.
		/// </summary>
		internal static String DecodeAt42808Len68()
		{
			return TextEncoding.GetString(Data, 42808, 68);
		}

		/// <summary>
		/// Starts at 46962, where both DecodeAt46872Len90 and DecodeAt46876Len86 end. It ends at
		/// 47008, the start of DecodeAt47008Len14.
		/// </summary>
		internal static String DecodeAt46962Len46()
		{
			return TextEncoding.GetString(Data, 46962, 46);
		}

		/// <summary>
		/// Starts at 28894, where DecodeAt28884Len10 ends, and covers 114 positions up to 29007.
		/// </summary>
		internal static String DecodeAt28894Len114()
		{
			return TextEncoding.GetString(Data, 28894, 114);
		}

		internal static String DecodeAt48328Len44()
		{
			return TextEncoding.GetString(Data, 48328, 44);
		}

		internal static String DecodeAt53244Len62()
		{
			return TextEncoding.GetString(Data, 53244, 62);
		}

		/// <summary>
		/// Starts at 51880, where both DecodeAt51824Len56 and DecodeAt51846Len34 end.
		/// </summary>
		internal static String DecodeAt51880Len66()
		{
			return TextEncoding.GetString(Data, 51880, 66);
		}

		internal static String DecodeAt49628Len40()
		{
			return TextEncoding.GetString(Data, 49628, 40);
		}

		internal static String DecodeAt53896Len42()
		{
			return TextEncoding.GetString(Data, 53896, 42);
		}

		internal static String DecodeAt15594Len40()
		{
			return TextEncoding.GetString(Data, 15594, 40);
		}

		/// <summary>
		/// Ends at 57550 (57514 + 36), the start of DecodeAt57550Len40.
		/// </summary>
		internal static String DecodeAt57514Len36()
		{
			return TextEncoding.GetString(Data, 57514, 36);
		}

		internal static String DecodeAt18044Len28()
		{
			return TextEncoding.GetString(Data, 18044, 28);
		}

		/// <summary>
		/// Ends at 61516 (61464 + 52), where DecodeAt61516Len36 begins.
		/// </summary>
		internal static String DecodeAt61464Len52()
		{
			return TextEncoding.GetString(Data, 61464, 52);
		}

		internal static String DecodeAt66610Len40()
		{
			return TextEncoding.GetString(Data, 66610, 40);
		}

		internal static String DecodeAt22052Len12()
		{
			return TextEncoding.GetString(Data, 22052, 12);
		}

		internal static String DecodeAt65284Len24()
		{
			return TextEncoding.GetString(Data, 65284, 24);
		}

		internal static String DecodeAt15820Len4()
		{
			return TextEncoding.GetString(Data, 15820, 4);
		}

		/// <summary>
		/// Ends at 64674 (64660 + 14), the start of DecodeAt64674Len48.
		/// </summary>
		internal static String DecodeAt64660Len14()
		{
			return TextEncoding.GetString(Data, 64660, 14);
		}

		internal static String DecodeAt13874Len2()
		{
			return TextEncoding.GetString(Data, 13874, 2);
		}

		internal static String DecodeAt7338Len2()
		{
			return TextEncoding.GetString(Data, 7338, 2);
		}

		internal static String DecodeAt64286Len18()
		{
			return TextEncoding.GetString(Data, 64286, 18);
		}

		internal static String DecodeAt63908Len16()
		{
			return TextEncoding.GetString(Data, 63908, 16);
		}

		internal static String DecodeAt63710Len18()
		{
			return TextEncoding.GetString(Data, 63710, 18);
		}

		internal static String DecodeAt63554Len20()
		{
			return TextEncoding.GetString(Data, 63554, 20);
		}

		internal static String DecodeAt4810Len14()
		{
			return TextEncoding.GetString(Data, 4810, 14);
		}

		internal static String DecodeAt62950Len18()
		{
			return TextEncoding.GetString(Data, 62950, 18);
		}

		/// <summary>
		/// Starts at 62820, where DecodeAt62794Len26 ends (62794 + 26).
		/// </summary>
		internal static String DecodeAt62820Len20()
		{
			return TextEncoding.GetString(Data, 62820, 20);
		}

		internal static String DecodeAt58092Len16()
		{
			return TextEncoding.GetString(Data, 58092, 16);
		}

		/// <summary>
		/// Third range in the adjoining run 22140, 22162, 22186; it covers 22186 through 22205.
		/// </summary>
		internal static String DecodeAt22186Len20()
		{
			return TextEncoding.GetString(Data, 22186, 20);
		}

		internal static String DecodeAt42676Len36()
		{
			return TextEncoding.GetString(Data, 42676, 36);
		}

		internal static String DecodeAt67078Len4()
		{
			return TextEncoding.GetString(Data, 67078, 4);
		}

		internal static String DecodeAt8162Len6()
		{
			return TextEncoding.GetString(Data, 8162, 6);
		}

		internal static String DecodeAt66934Len6()
		{
			return TextEncoding.GetString(Data, 66934, 6);
		}

		/// <summary>
		/// Starts at 66876, directly after DecodeAt66864Len12 (66864 + 12 = 66876).
		/// </summary>
		internal static String DecodeAt66876Len6()
		{
			return TextEncoding.GetString(Data, 66876, 6);
		}

		internal static String DecodeAt66756Len6()
		{
			return TextEncoding.GetString(Data, 66756, 6);
		}

		/// <summary>
		/// Starts at 70982, where DecodeAt70952Len30 ends.
		/// </summary>
		internal static String DecodeAt70982Len28()
		{
			return TextEncoding.GetString(Data, 70982, 28);
		}

		/// <summary>
		/// Starts at 70560, where DecodeAt70524Len36 ends (70524 + 36).
		/// </summary>
		internal static String DecodeAt70560Len48()
		{
			return TextEncoding.GetString(Data, 70560, 48);
		}

		internal static String DecodeAt69660Len56()
		{
			return TextEncoding.GetString(Data, 69660, 56);
		}

		internal static String DecodeAt68776Len4()
		{
			return TextEncoding.GetString(Data, 68776, 4);
		}

		/// <summary>
		/// Head of the longest adjoining chain here. 30420 + 54 = 30474 starts DecodeAt30474Len22,
		/// then the chain continues through 30496 (length 46), 30542 (length 34) and 30576 (length
		/// 72), finishing at 30648.
		/// </summary>
		internal static String DecodeAt30420Len54()
		{
			return TextEncoding.GetString(Data, 30420, 54);
		}

		internal static String DecodeAt67918Len44()
		{
			return TextEncoding.GetString(Data, 67918, 44);
		}

		internal static String DecodeAt67302Len20()
		{
			return TextEncoding.GetString(Data, 67302, 20);
		}

		/// <summary>
		/// Shares its start with four other reads of lengths 42, 66, 116 and 172. Its 130
		/// positions, 3186 through 3315, lie inside the range of DecodeAt3186Len172.
		/// </summary>
		internal static String DecodeAt3186Len130()
		{
			return TextEncoding.GetString(Data, 3186, 130);
		}

		/// <summary>
		/// Reads the first two of the ten positions that DecodeAt1780Len10 reads.
		/// </summary>
		internal static String DecodeAt1780Len2()
		{
			return TextEncoding.GetString(Data, 1780, 2);
		}

		internal static String DecodeAt12380Len32()
		{
			return TextEncoding.GetString(Data, 12380, 32);
		}

		internal static String DecodeAt71694Len42()
		{
			return TextEncoding.GetString(Data, 71694, 42);
		}

		/// <summary>
		/// Reads 3186 through 3251. This is a prefix of every longer read from 3186, so any edit
		/// there reaches up to five methods.
		/// </summary>
		internal static String DecodeAt3186Len66()
		{
			return TextEncoding.GetString(Data, 3186, 66);
		}

		internal static String DecodeAt72232Len32()
		{
			return TextEncoding.GetString(Data, 72232, 32);
		}

		internal static String DecodeAt10780Len4()
		{
			return TextEncoding.GetString(Data, 10780, 4);
		}

		/// <summary>
		/// Starts at 10690, where DecodeAt10468Len222 ends (10468 + 222 = 10690). That gives a run
		/// 10446, 10468, 10690 that finishes at 10732.
		/// </summary>
		internal static String DecodeAt10690Len42()
		{
			return TextEncoding.GetString(Data, 10690, 42);
		}

		/// <summary>
		/// Ends at 10014 (9978 + 36), where DecodeAt10014Len20 starts.
		/// </summary>
		internal static String DecodeAt9978Len36()
		{
			return TextEncoding.GetString(Data, 9978, 36);
		}

		internal static String DecodeAt9304Len46()
		{
			return TextEncoding.GetString(Data, 9304, 46);
		}

		internal static String DecodeAt8252Len58()
		{
			return TextEncoding.GetString(Data, 8252, 58);
		}

		internal static String DecodeAt6910Len42()
		{
			return TextEncoding.GetString(Data, 6910, 42);
		}

		internal static String DecodeAt6036Len62()
		{
			return TextEncoding.GetString(Data, 6036, 62);
		}

		internal static String DecodeAt4392Len46()
		{
			return TextEncoding.GetString(Data, 4392, 46);
		}

		/// <summary>
		/// The widest read from 3186, covering 3186 through 3357. The reads of lengths 42, 66, 116
		/// and 130 from the same start all fall inside it.
		/// </summary>
		internal static String DecodeAt3186Len172()
		{
			return TextEncoding.GetString(Data, 3186, 172);
		}

		internal static String DecodeAt73164Len24()
		{
			return TextEncoding.GetString(Data, 73164, 24);
		}

		/// <summary>
		/// Covers 3186 through 3301, a prefix of the reads of lengths 130 and 172 from the same
		/// start.
		/// </summary>
		internal static String DecodeAt3186Len116()
		{
			return TextEncoding.GetString(Data, 3186, 116);
		}

		/// <summary>
		/// Starts at 11844, where DecodeAt11828Len16 ends (11828 + 16).
		/// </summary>
		internal static String DecodeAt11844Len36()
		{
			return TextEncoding.GetString(Data, 11844, 36);
		}

		internal static String DecodeAt17726Len60()
		{
			return TextEncoding.GetString(Data, 17726, 60);
		}

		/// <summary>
		/// The shortest read from 3186, covering 42 positions that every other read from that start
		/// also covers.
		/// </summary>
		internal static String DecodeAt3186Len42()
		{
			return TextEncoding.GetString(Data, 3186, 42);
		}

		internal static String DecodeAt19306Len58()
		{
			return TextEncoding.GetString(Data, 19306, 58);
		}

		internal static String DecodeAt59562Len36()
		{
			return TextEncoding.GetString(Data, 59562, 36);
		}

		/// <summary>
		/// Ends at 22162 (22140 + 22), the start of DecodeAt22162Len24, which in turn ends at
		/// 22186.
		/// </summary>
		internal static String DecodeAt22140Len22()
		{
			return TextEncoding.GetString(Data, 22140, 22);
		}

		/// <summary>
		/// Starts at 58144, where DecodeAt58120Len24 ends.
		/// </summary>
		internal static String DecodeAt58144Len26()
		{
			return TextEncoding.GetString(Data, 58144, 26);
		}

		internal static String DecodeAt57192Len44()
		{
			return TextEncoding.GetString(Data, 57192, 44);
		}

		/// <summary>
		/// Ends at 25408 (25360 + 48), the start of DecodeAt25408Len44.
		/// </summary>
		internal static String DecodeAt25360Len48()
		{
			return TextEncoding.GetString(Data, 25360, 48);
		}

		/// <summary>
		/// Ends at 28392 (28368 + 24), where DecodeAt28392Len78 starts.
		/// </summary>
		internal static String DecodeAt28368Len24()
		{
			return TextEncoding.GetString(Data, 28368, 24);
		}

		internal static String DecodeAt23888Len60()
		{
			return TextEncoding.GetString(Data, 23888, 60);
		}

		internal static String DecodeAt31504Len40()
		{
			return TextEncoding.GetString(Data, 31504, 40);
		}

		/// <summary>
		/// Starts at 26644, right after DecodeAt26640Len4 (26640 + 4). Its span up to 26709
		/// contains all of DecodeAt26664Len24.
		/// </summary>
		internal static String DecodeAt26644Len66()
		{
			return TextEncoding.GetString(Data, 26644, 66);
		}

		internal static String DecodeAt28884Len10()
		{
			return TextEncoding.GetString(Data, 28884, 10);
		}

		/// <summary>
		/// Ends at 28636 (28618 + 18), the start of DecodeAt28636Len90.
		/// </summary>
		internal static String DecodeAt28618Len18()
		{
			return TextEncoding.GetString(Data, 28618, 18);
		}

		internal static String DecodeAt27234Len20()
		{
			return TextEncoding.GetString(Data, 27234, 20);
		}

		internal static String DecodeAt24920Len28()
		{
			return TextEncoding.GetString(Data, 24920, 28);
		}

		internal static String DecodeAt26964Len22()
		{
			return TextEncoding.GetString(Data, 26964, 22);
		}

		internal static String DecodeAt69054Len50()
		{
			return TextEncoding.GetString(Data, 69054, 50);
		}

		internal static String DecodeAt32400Len60()
		{
			return TextEncoding.GetString(Data, 32400, 60);
		}

		internal static String DecodeAt30816Len90()
		{
			return TextEncoding.GetString(Data, 30816, 90);
		}

		/// <summary>
		/// Ends at 48104 (48082 + 22), the start of DecodeAt48104Len100.
		/// </summary>
		internal static String DecodeAt48082Len22()
		{
			return TextEncoding.GetString(Data, 48082, 22);
		}

		internal static String DecodeAt47742Len38()
		{
			return TextEncoding.GetString(Data, 47742, 38);
		}

		internal static String DecodeAt47212Len38()
		{
			return TextEncoding.GetString(Data, 47212, 38);
		}

		internal static String DecodeAt46540Len36()
		{
			return TextEncoding.GetString(Data, 46540, 36);
		}

		internal static String DecodeAt45814Len44()
		{
			return TextEncoding.GetString(Data, 45814, 44);
		}

		internal static String DecodeAt45272Len50()
		{
			return TextEncoding.GetString(Data, 45272, 50);
		}

		internal static String DecodeAt44160Len50()
		{
			return TextEncoding.GetString(Data, 44160, 50);
		}

		internal static String DecodeAt43400Len56()
		{
			return TextEncoding.GetString(Data, 43400, 56);
		}

		internal static String DecodeAt42036Len54()
		{
			return TextEncoding.GetString(Data, 42036, 54);
		}

		/// <summary>
		/// Starts at 34396, where DecodeAt34380Len16 ends, and is the third range in the run that
		/// begins at 34328.
		/// </summary>
		internal static String DecodeAt34396Len38()
		{
			return TextEncoding.GetString(Data, 34396, 38);
		}

		internal static String DecodeAt29686Len42()
		{
			return TextEncoding.GetString(Data, 29686, 42);
		}

		/// <summary>
		/// Covers 52704 through 52731. It ends at the same position as DecodeAt52682Len50 (52682 +
		/// 50 = 52732), so it is that range's last 28 positions.
		/// </summary>
		internal static String DecodeAt52704Len28()
		{
			return TextEncoding.GetString(Data, 52704, 28);
		}

		/// <summary>
		/// Covers 51846 through 51879. It is the tail of DecodeAt51824Len56, since both ranges end
		/// at 51880.
		/// </summary>
		internal static String DecodeAt51846Len34()
		{
			return TextEncoding.GetString(Data, 51846, 34);
		}

		internal static String DecodeAt52682Len50()
		{
			return TextEncoding.GetString(Data, 52682, 50);
		}

		/// <summary>
		/// Shares its start with DecodeAt51824Len30 and reads 26 more positions, ending at 51880.
		/// </summary>
		internal static String DecodeAt51824Len56()
		{
			return TextEncoding.GetString(Data, 51824, 56);
		}

		internal static String DecodeAt50966Len36()
		{
			return TextEncoding.GetString(Data, 50966, 36);
		}

		internal static String DecodeAt49582Len46()
		{
			return TextEncoding.GetString(Data, 49582, 46);
		}

		internal static String DecodeAt34962Len36()
		{
			return TextEncoding.GetString(Data, 34962, 36);
		}

		internal static String DecodeAt36982Len58()
		{
			return TextEncoding.GetString(Data, 36982, 58);
		}

		/// <summary>
		/// Ends at 36132 (36070 + 62). DecodeAt36088Len44 ends at the same position, so that method
		/// reads this range's last 44 positions.
		/// </summary>
		internal static String DecodeAt36070Len62()
		{
			return TextEncoding.GetString(Data, 36070, 62);
		}

		internal static String DecodeAt36088Len44()
		{
			return TextEncoding.GetString(Data, 36088, 44);
		}

		/// <summary>
		/// Falls entirely inside DecodeAt26644Len66, covering 26664 through 26687 of that method's
		/// 26644 through 26709.
		/// </summary>
		internal static String DecodeAt26664Len24()
		{
			return TextEncoding.GetString(Data, 26664, 24);
		}

		internal static String DecodeAt48700Len30()
		{
			return TextEncoding.GetString(Data, 48700, 30);
		}

		internal static String DecodeAt40860Len44()
		{
			return TextEncoding.GetString(Data, 40860, 44);
		}

		/// <summary>
		/// Ends at 700, where the two-position read DecodeAt700Len2 starts.
		/// </summary>
		internal static String DecodeAt680Len20()
		{
			return TextEncoding.GetString(Data, 680, 20);
		}

		internal static String DecodeAt39930Len52()
		{
			return TextEncoding.GetString(Data, 39930, 52);
		}

		/// <summary>
		/// Reads the first 16 of the 48 positions that DecodeAt38088Len48 reads from the same
		/// start.
		/// </summary>
		internal static String DecodeAt38088Len16()
		{
			return TextEncoding.GetString(Data, 38088, 16);
		}

		internal static String DecodeAt39134Len44()
		{
			return TextEncoding.GetString(Data, 39134, 44);
		}

		internal static String DecodeAt38088Len48()
		{
			return TextEncoding.GetString(Data, 38088, 48);
		}

		internal static String DecodeAt59620Len72()
		{
			return TextEncoding.GetString(Data, 59620, 72);
		}

		internal static String DecodeAt20868Len40()
		{
			return TextEncoding.GetString(Data, 20868, 40);
		}

		/// <summary>
		/// Ends at 52150 (52102 + 48), the shared start of DecodeAt52150Len30 and
		/// DecodeAt52150Len34.
		/// </summary>
		internal static String DecodeAt52102Len48()
		{
			return TextEncoding.GetString(Data, 52102, 48);
		}

		/// <summary>
		/// Reads the first two of the 44 positions that DecodeAt112Len44 reads.
		/// </summary>
		internal static String DecodeAt112Len2()
		{
			return TextEncoding.GetString(Data, 112, 2);
		}

		/// <summary>
		/// Reads the first 14 of the 62 positions that DecodeAt19114Len62 reads.
		/// </summary>
		internal static String DecodeAt19114Len14()
		{
			return TextEncoding.GetString(Data, 19114, 14);
		}

		internal static String DecodeAt36306Len50()
		{
			return TextEncoding.GetString(Data, 36306, 50);
		}

		/// <summary>
		/// Starts at 35282, where DecodeAt35218Len64 ends.
		/// </summary>
		internal static String DecodeAt35282Len58()
		{
			return TextEncoding.GetString(Data, 35282, 58);
		}

		internal static String DecodeAt34584Len44()
		{
			return TextEncoding.GetString(Data, 34584, 44);
		}

		internal static String DecodeAt33390Len58()
		{
			return TextEncoding.GetString(Data, 33390, 58);
		}

		internal static String DecodeAt58684Len10()
		{
			return TextEncoding.GetString(Data, 58684, 10);
		}

		internal static String DecodeAt32268Len64()
		{
			return TextEncoding.GetString(Data, 32268, 64);
		}

		internal static String DecodeAt30576Len72()
		{
			return TextEncoding.GetString(Data, 30576, 72);
		}

		internal static String DecodeAt29744Len72()
		{
			return TextEncoding.GetString(Data, 29744, 72);
		}

		internal static String DecodeAt68430Len60()
		{
			return TextEncoding.GetString(Data, 68430, 60);
		}

		internal static String DecodeAt27404Len74()
		{
			return TextEncoding.GetString(Data, 27404, 74);
		}

		internal static String DecodeAt26240Len78()
		{
			return TextEncoding.GetString(Data, 26240, 78);
		}

		internal static String DecodeAt24172Len62()
		{
			return TextEncoding.GetString(Data, 24172, 62);
		}

		internal static String DecodeAt22922Len66()
		{
			return TextEncoding.GetString(Data, 22922, 66);
		}

		internal static String DecodeAt60138Len26()
		{
			return TextEncoding.GetString(Data, 60138, 26);
		}

		internal static String DecodeAt49418Len2()
		{
			return TextEncoding.GetString(Data, 49418, 2);
		}

		/// <summary>
		/// Covers 2800 through 2857, which includes the two positions read by DecodeAt2806Len2.
		/// </summary>
		internal static String DecodeAt2800Len58()
		{
			return TextEncoding.GetString(Data, 2800, 58);
		}

		/// <summary>
		/// Reads the first 30 of the 56 positions that DecodeAt51824Len56 reads.
		/// </summary>
		internal static String DecodeAt51824Len30()
		{
			return TextEncoding.GetString(Data, 51824, 30);
		}

		internal static String DecodeAt69522Len20()
		{
			return TextEncoding.GetString(Data, 69522, 20);
		}

		internal static String DecodeAt69218Len30()
		{
			return TextEncoding.GetString(Data, 69218, 30);
		}

		internal static String DecodeAt60710Len36()
		{
			return TextEncoding.GetString(Data, 60710, 36);
		}

		internal static String DecodeAt30976Len96()
		{
			return TextEncoding.GetString(Data, 30976, 96);
		}

		internal static String DecodeAt66160Len90()
		{
			return TextEncoding.GetString(Data, 66160, 90);
		}

		internal static String DecodeAt3604Len2()
		{
			return TextEncoding.GetString(Data, 3604, 2);
		}

		internal static String DecodeAt64512Len38()
		{
			return TextEncoding.GetString(Data, 64512, 38);
		}

		/// <summary>
		/// Ends at 63832 (63772 + 60), the start of DecodeAt63832Len50.
		/// </summary>
		internal static String DecodeAt63772Len60()
		{
			return TextEncoding.GetString(Data, 63772, 60);
		}

		internal static String DecodeAt18Len2()
		{
			return TextEncoding.GetString(Data, 18, 2);
		}

		internal static String DecodeAt68012Len32()
		{
			return TextEncoding.GetString(Data, 68012, 32);
		}

		internal static String DecodeAt68594Len48()
		{
			return TextEncoding.GetString(Data, 68594, 48);
		}

		internal static String DecodeAt70524Len36()
		{
			return TextEncoding.GetString(Data, 70524, 36);
		}

		internal static String DecodeAt16382Len24()
		{
			return TextEncoding.GetString(Data, 16382, 24);
		}

		/// <summary>
		/// The longest read in the table, covering 10468 through 10689. It sits between
		/// DecodeAt10446Len22, which ends at 10468, and DecodeAt10490? No: it sits between
		/// DecodeAt10446Len22, which ends at 10468, and DecodeAt10690Len42, which starts at 10690.
		/// </summary>
		internal static String DecodeAt10468Len222()
		{
			return TextEncoding.GetString(Data, 10468, 222);
		}

		internal static String DecodeAt5996Len40()
		{
			return TextEncoding.GetString(Data, 5996, 40);
		}

		internal static String DecodeAt18844Len36()
		{
			return TextEncoding.GetString(Data, 18844, 36);
		}

		internal static String DecodeAt4920Len64()
		{
			return TextEncoding.GetString(Data, 4920, 64);
		}

		internal static String DecodeAt22162Len24()
		{
			return TextEncoding.GetString(Data, 22162, 24);
		}

		/// <summary>
		/// Covers 2430 through 2437. This is the last eight positions of DecodeAt2402Len36, since
		/// 2402 + 36 = 2438.
		/// </summary>
		internal static String DecodeAt2430Len8()
		{
			return TextEncoding.GetString(Data, 2430, 8);
		}

		internal static String DecodeAt3106Len38()
		{
			return TextEncoding.GetString(Data, 3106, 38);
		}

		internal static String DecodeAt2402Len36()
		{
			return TextEncoding.GetString(Data, 2402, 36);
		}

		internal static String DecodeAt1632Len36()
		{
			return TextEncoding.GetString(Data, 1632, 36);
		}

		/// <summary>
		/// Reads the first 14 of the 24 positions that DecodeAt584Len24 reads.
		/// </summary>
		internal static String DecodeAt584Len14()
		{
			return TextEncoding.GetString(Data, 584, 14);
		}

		/// <summary>
		/// Ends at 974 (950 + 24), the start of DecodeAt974Len36.
		/// </summary>
		internal static String DecodeAt950Len24()
		{
			return TextEncoding.GetString(Data, 950, 24);
		}

		internal static String DecodeAt584Len24()
		{
			return TextEncoding.GetString(Data, 584, 24);
		}

		internal static String DecodeAt300Len16()
		{
			return TextEncoding.GetString(Data, 300, 16);
		}

		internal static String DecodeAt74864Len26()
		{
			return TextEncoding.GetString(Data, 74864, 26);
		}

		internal static String DecodeAt22654Len26()
		{
			return TextEncoding.GetString(Data, 22654, 26);
		}

		internal static String DecodeAt73798Len28()
		{
			return TextEncoding.GetString(Data, 73798, 28);
		}

		internal static String DecodeAt15394Len10()
		{
			return TextEncoding.GetString(Data, 15394, 10);
		}

		internal static String DecodeAt61178Len24()
		{
			return TextEncoding.GetString(Data, 61178, 24);
		}

		internal static String DecodeAt66662Len24()
		{
			return TextEncoding.GetString(Data, 66662, 24);
		}

		internal static String DecodeAt59074Len24()
		{
			return TextEncoding.GetString(Data, 59074, 24);
		}

		/// <summary>
		/// Ends at 58144 (58120 + 24), where DecodeAt58144Len26 starts.
		/// </summary>
		internal static String DecodeAt58120Len24()
		{
			return TextEncoding.GetString(Data, 58120, 24);
		}

		internal static String DecodeAt71282Len28()
		{
			return TextEncoding.GetString(Data, 71282, 28);
		}

		/// <summary>
		/// Ends at 70982 (70952 + 30), the start of DecodeAt70982Len28.
		/// </summary>
		internal static String DecodeAt70952Len30()
		{
			return TextEncoding.GetString(Data, 70952, 30);
		}

		internal static String DecodeAt53616Len22()
		{
			return TextEncoding.GetString(Data, 53616, 22);
		}

		internal static String DecodeAt58604Len6()
		{
			return TextEncoding.GetString(Data, 58604, 6);
		}

		internal static String DecodeAt65962Len14()
		{
			return TextEncoding.GetString(Data, 65962, 14);
		}

		internal static String DecodeAt700Len2()
		{
			return TextEncoding.GetString(Data, 700, 2);
		}

		internal static String DecodeAt760Len2()
		{
			return TextEncoding.GetString(Data, 760, 2);
		}

		internal static String DecodeAt53072Len30()
		{
			return TextEncoding.GetString(Data, 53072, 30);
		}

		internal static String DecodeAt52364Len24()
		{
			return TextEncoding.GetString(Data, 52364, 24);
		}

		internal static String DecodeAt51766Len30()
		{
			return TextEncoding.GetString(Data, 51766, 30);
		}

		internal static String DecodeAt54164Len12()
		{
			return TextEncoding.GetString(Data, 54164, 12);
		}

		internal static String DecodeAt442Len2()
		{
			return TextEncoding.GetString(Data, 442, 2);
		}

		internal static String DecodeAt18936Len14()
		{
			return TextEncoding.GetString(Data, 18936, 14);
		}

		internal static String DecodeAt470Len2()
		{
			return TextEncoding.GetString(Data, 470, 2);
		}

		/// <summary>
		/// Ends at 50844 (50838 + 6), the start of DecodeAt50844Len30.
		/// </summary>
		internal static String DecodeAt50838Len6()
		{
			return TextEncoding.GetString(Data, 50838, 6);
		}

		internal static String DecodeAt50106Len46()
		{
			return TextEncoding.GetString(Data, 50106, 46);
		}

		internal static String DecodeAt49206Len26()
		{
			return TextEncoding.GetString(Data, 49206, 26);
		}

		internal static String DecodeAt13880Len26()
		{
			return TextEncoding.GetString(Data, 13880, 26);
		}

		/// <summary>
		/// Starts at 48204, where DecodeAt48104Len100 ends (48104 + 100).
		/// </summary>
		internal static String DecodeAt48204Len8()
		{
			return TextEncoding.GetString(Data, 48204, 8);
		}

		internal static String DecodeAt47956Len10()
		{
			return TextEncoding.GetString(Data, 47956, 10);
		}

		internal static String DecodeAt52672Len10()
		{
			return TextEncoding.GetString(Data, 52672, 10);
		}

		internal static String DecodeAt12336Len10()
		{
			return TextEncoding.GetString(Data, 12336, 10);
		}

		internal static String DecodeAt306Len4()
		{
			return TextEncoding.GetString(Data, 306, 4);
		}

		/// <summary>
		/// Ends at 47476 (47464 + 12), the start of DecodeAt47476Len44.
		/// </summary>
		internal static String DecodeAt47464Len12()
		{
			return TextEncoding.GetString(Data, 47464, 12);
		}

		internal static String DecodeAt11828Len16()
		{
			return TextEncoding.GetString(Data, 11828, 16);
		}

		internal static String DecodeAt47008Len14()
		{
			return TextEncoding.GetString(Data, 47008, 14);
		}

		internal static String DecodeAt46670Len14()
		{
			return TextEncoding.GetString(Data, 46670, 14);
		}

		/// <summary>
		/// Ends at 10468 (10446 + 22), where the 222-position read DecodeAt10468Len222 begins.
		/// </summary>
		internal static String DecodeAt10446Len22()
		{
			return TextEncoding.GetString(Data, 10446, 22);
		}

		internal static String DecodeAt45858Len10()
		{
			return TextEncoding.GetString(Data, 45858, 10);
		}

		internal static String DecodeAt9874Len18()
		{
			return TextEncoding.GetString(Data, 9874, 18);
		}

		internal static String DecodeAt45430Len22()
		{
			return TextEncoding.GetString(Data, 45430, 22);
		}

		internal static String DecodeAt45042Len194()
		{
			return TextEncoding.GetString(Data, 45042, 194);
		}

		internal static String DecodeAt41188Len122()
		{
			return TextEncoding.GetString(Data, 41188, 122);
		}

		internal static String DecodeAt39382Len112()
		{
			return TextEncoding.GetString(Data, 39382, 112);
		}

		internal static String DecodeAt74716Len136()
		{
			return TextEncoding.GetString(Data, 74716, 136);
		}

		internal static String DecodeAt72126Len20()
		{
			return TextEncoding.GetString(Data, 72126, 20);
		}

		internal static String DecodeAt34730Len16()
		{
			return TextEncoding.GetString(Data, 34730, 16);
		}

		internal static String DecodeAt34380Len16()
		{
			return TextEncoding.GetString(Data, 34380, 16);
		}

		internal static String DecodeAt7100Len16()
		{
			return TextEncoding.GetString(Data, 7100, 16);
		}

		internal static String DecodeAt33448Len76()
		{
			return TextEncoding.GetString(Data, 33448, 76);
		}

		/// <summary>
		/// Lies inside DecodeAt31350Len154, covering 31426 through 31429.
		/// </summary>
		internal static String DecodeAt31426Len4()
		{
			return TextEncoding.GetString(Data, 31426, 4);
		}

		/// <summary>
		/// Lies inside DecodeAt31350Len154, covering 31442 through 31447.
		/// </summary>
		internal static String DecodeAt31442Len6()
		{
			return TextEncoding.GetString(Data, 31442, 6);
		}

		/// <summary>
		/// Lies inside DecodeAt31350Len154, covering 31460 through 31467.
		/// </summary>
		internal static String DecodeAt31460Len8()
		{
			return TextEncoding.GetString(Data, 31460, 8);
		}

		/// <summary>
		/// Covers 31350 through 31503, which contains the reads at 31426, 31442 and 31460. It ends
		/// at 31504, where DecodeAt31504Len40 starts.
		/// </summary>
		internal static String DecodeAt31350Len154()
		{
			return TextEncoding.GetString(Data, 31350, 154);
		}

		internal static String DecodeAt28636Len90()
		{
			return TextEncoding.GetString(Data, 28636, 90);
		}

		/// <summary>
		/// Ends at 27142 (27118 + 24), like DecodeAt27128Len14 (27128 + 14), so that method reads
		/// this range's last 14 positions.
		/// </summary>
		internal static String DecodeAt27118Len24()
		{
			return TextEncoding.GetString(Data, 27118, 24);
		}

		internal static String DecodeAt26914Len16()
		{
			return TextEncoding.GetString(Data, 26914, 16);
		}

		internal static String DecodeAt26640Len4()
		{
			return TextEncoding.GetString(Data, 26640, 4);
		}

		internal static String DecodeAt29128Len8()
		{
			return TextEncoding.GetString(Data, 29128, 8);
		}

		internal static String DecodeAt26318Len16()
		{
			return TextEncoding.GetString(Data, 26318, 16);
		}

		internal static String DecodeAt25780Len136()
		{
			return TextEncoding.GetString(Data, 25780, 136);
		}

		/// <summary>
		/// Ends at 61880 (61842 + 38), the start of DecodeAt61880Len116.
		/// </summary>
		internal static String DecodeAt61842Len38()
		{
			return TextEncoding.GetString(Data, 61842, 38);
		}

		internal static String DecodeAt60414Len88()
		{
			return TextEncoding.GetString(Data, 60414, 88);
		}

		internal static String DecodeAt19500Len140()
		{
			return TextEncoding.GetString(Data, 19500, 140);
		}

		internal static String DecodeAt55680Len142()
		{
			return TextEncoding.GetString(Data, 55680, 142);
		}

		internal static String DecodeAt55114Len76()
		{
			return TextEncoding.GetString(Data, 55114, 76);
		}

		internal static String DecodeAt51414Len22()
		{
			return TextEncoding.GetString(Data, 51414, 22);
		}

		internal static String DecodeAt11758Len20()
		{
			return TextEncoding.GetString(Data, 11758, 20);
		}

		internal static String DecodeAt10838Len22()
		{
			return TextEncoding.GetString(Data, 10838, 22);
		}

		internal static String DecodeAt56152Len58()
		{
			return TextEncoding.GetString(Data, 56152, 58);
		}

		internal static String DecodeAt27128Len14()
		{
			return TextEncoding.GetString(Data, 27128, 14);
		}

		/// <summary>
		/// Covers 1780 through 1789 and ends where DecodeAt1790Len24 begins. Its first two
		/// positions are also read by DecodeAt1780Len2.
		/// </summary>
		internal static String DecodeAt1780Len10()
		{
			return TextEncoding.GetString(Data, 1780, 10);
		}

		internal static String DecodeAt58502Len4()
		{
			return TextEncoding.GetString(Data, 58502, 4);
		}

		internal static String DecodeAt7342Len2()
		{
			return TextEncoding.GetString(Data, 7342, 2);
		}

		internal static String DecodeAt62870Len22()
		{
			return TextEncoding.GetString(Data, 62870, 22);
		}

		internal static String DecodeAt2806Len2()
		{
			return TextEncoding.GetString(Data, 2806, 2);
		}

		internal static String DecodeAt19730Len2()
		{
			return TextEncoding.GetString(Data, 19730, 2);
		}

		internal static String DecodeAt19726Len2()
		{
			return TextEncoding.GetString(Data, 19726, 2);
		}

		internal static String DecodeAt61880Len116()
		{
			return TextEncoding.GetString(Data, 61880, 116);
		}

		internal static String DecodeAt25408Len44()
		{
			return TextEncoding.GetString(Data, 25408, 44);
		}

		internal static String DecodeAt59098Len46()
		{
			return TextEncoding.GetString(Data, 59098, 46);
		}

		internal static String DecodeAt57892Len22()
		{
			return TextEncoding.GetString(Data, 57892, 22);
		}

		internal static String DecodeAt22406Len24()
		{
			return TextEncoding.GetString(Data, 22406, 24);
		}

		internal static String DecodeAt57106Len40()
		{
			return TextEncoding.GetString(Data, 57106, 40);
		}

		/// <summary>
		/// Ends at 63472 (63442 + 30), the start of DecodeAt63472Len52.
		/// </summary>
		internal static String DecodeAt63442Len30()
		{
			return TextEncoding.GetString(Data, 63442, 30);
		}

		internal static String DecodeAt6098Len4()
		{
			return TextEncoding.GetString(Data, 6098, 4);
		}

		/// <summary>
		/// Ends at 58502 (58498 + 4), where the other four-position read DecodeAt58502Len4 begins.
		/// </summary>
		internal static String DecodeAt58498Len4()
		{
			return TextEncoding.GetString(Data, 58498, 4);
		}

		internal static String DecodeAt64550Len60()
		{
			return TextEncoding.GetString(Data, 64550, 60);
		}

		internal static String DecodeAt67460Len36()
		{
			return TextEncoding.GetString(Data, 67460, 36);
		}

		internal static String DecodeAt66404Len40()
		{
			return TextEncoding.GetString(Data, 66404, 40);
		}

		internal static String DecodeAt66960Len40()
		{
			return TextEncoding.GetString(Data, 66960, 40);
		}

		internal static String DecodeAt68288Len62()
		{
			return TextEncoding.GetString(Data, 68288, 62);
		}

		internal static String DecodeAt364Len42()
		{
			return TextEncoding.GetString(Data, 364, 42);
		}

		/// <summary>
		/// Starts at 30496, where DecodeAt30474Len22 and DecodeAt30484Len12 both end, and runs to
		/// 30542.
		/// </summary>
		internal static String DecodeAt30496Len46()
		{
			return TextEncoding.GetString(Data, 30496, 46);
		}

		internal static String DecodeAt73938Len66()
		{
			return TextEncoding.GetString(Data, 73938, 66);
		}

		internal static String DecodeAt73416Len40()
		{
			return TextEncoding.GetString(Data, 73416, 40);
		}

		internal static String DecodeAt1802Len12()
		{
			return TextEncoding.GetString(Data, 1802, 12);
		}

		internal static String DecodeAt72430Len130()
		{
			return TextEncoding.GetString(Data, 72430, 130);
		}

		internal static String DecodeAt70366Len88()
		{
			return TextEncoding.GetString(Data, 70366, 88);
		}

		internal static String DecodeAt24338Len72()
		{
			return TextEncoding.GetString(Data, 24338, 72);
		}

		internal static String DecodeAt4350Len42()
		{
			return TextEncoding.GetString(Data, 4350, 42);
		}

		internal static String DecodeAt3608Len84()
		{
			return TextEncoding.GetString(Data, 3608, 84);
		}

		/// <summary>
		/// Covers 1790 through 1813. It ends at the same position as DecodeAt1802Len12 (1802 + 12 =
		/// 1814), so that method reads its last 12 positions.
		/// </summary>
		internal static String DecodeAt1790Len24()
		{
			return TextEncoding.GetString(Data, 1790, 24);
		}

		internal static String DecodeAt1572Len20()
		{
			return TextEncoding.GetString(Data, 1572, 20);
		}

		internal static String DecodeAt974Len36()
		{
			return TextEncoding.GetString(Data, 974, 36);
		}

		internal static String DecodeAt4104Len22()
		{
			return TextEncoding.GetString(Data, 4104, 22);
		}

		internal static String DecodeAt60276Len50()
		{
			return TextEncoding.GetString(Data, 60276, 50);
		}

		internal static String DecodeAt57700Len18()
		{
			return TextEncoding.GetString(Data, 57700, 18);
		}

		internal static String DecodeAt25682Len10()
		{
			return TextEncoding.GetString(Data, 25682, 10);
		}

		internal static String DecodeAt64674Len48()
		{
			return TextEncoding.GetString(Data, 64674, 48);
		}

		internal static String DecodeAt68152Len34()
		{
			return TextEncoding.GetString(Data, 68152, 34);
		}

		internal static String DecodeAt63832Len50()
		{
			return TextEncoding.GetString(Data, 63832, 50);
		}

		/// <summary>
		/// Ends at 63320 (63200 + 120), the start of DecodeAt63320Len66.
		/// </summary>
		internal static String DecodeAt63200Len120()
		{
			return TextEncoding.GetString(Data, 63200, 120);
		}

		internal static String DecodeAt6390Len68()
		{
			return TextEncoding.GetString(Data, 6390, 68);
		}

		internal static String DecodeAt60894Len56()
		{
			return TextEncoding.GetString(Data, 60894, 56);
		}

		/// <summary>
		/// Ends at 60138 (60064 + 74), where DecodeAt60138Len26 starts.
		/// </summary>
		internal static String DecodeAt60064Len74()
		{
			return TextEncoding.GetString(Data, 60064, 74);
		}

		internal static String DecodeAt63320Len66()
		{
			return TextEncoding.GetString(Data, 63320, 66);
		}

		internal static String DecodeAt62276Len62()
		{
			return TextEncoding.GetString(Data, 62276, 62);
		}

		/// <summary>
		/// Reads 9274 through 9277, exactly the four positions by which DecodeAt9232Len46 extends
		/// past DecodeAt9232Len42.
		/// </summary>
		internal static String DecodeAt9274Len4()
		{
			return TextEncoding.GetString(Data, 9274, 4);
		}

		internal static String DecodeAt3902Len12()
		{
			return TextEncoding.GetString(Data, 3902, 12);
		}

		internal static String DecodeAt32128Len12()
		{
			return TextEncoding.GetString(Data, 32128, 12);
		}

		internal static String DecodeAt15872Len58()
		{
			return TextEncoding.GetString(Data, 15872, 58);
		}

		internal static String DecodeAt14896Len78()
		{
			return TextEncoding.GetString(Data, 14896, 78);
		}

		internal static String DecodeAt61638Len36()
		{
			return TextEncoding.GetString(Data, 61638, 36);
		}

		/// <summary>
		/// Shares its start with DecodeAt19690Len12 and reads eight more positions, ending at
		/// 19710.
		/// </summary>
		internal static String DecodeAt19690Len20()
		{
			return TextEncoding.GetString(Data, 19690, 20);
		}

		internal static String DecodeAt12208Len26()
		{
			return TextEncoding.GetString(Data, 12208, 26);
		}

		internal static String DecodeAt11110Len68()
		{
			return TextEncoding.GetString(Data, 11110, 68);
		}

		internal static String DecodeAt19690Len12()
		{
			return TextEncoding.GetString(Data, 19690, 12);
		}

		internal static String DecodeAt10034Len52()
		{
			return TextEncoding.GetString(Data, 10034, 52);
		}

		/// <summary>
		/// Ends at 50676 (50622 + 54), the start of DecodeAt50676Len40.
		/// </summary>
		internal static String DecodeAt50622Len54()
		{
			return TextEncoding.GetString(Data, 50622, 54);
		}

		internal static String DecodeAt7704Len48()
		{
			return TextEncoding.GetString(Data, 7704, 48);
		}

		internal static String DecodeAt6796Len48()
		{
			return TextEncoding.GetString(Data, 6796, 48);
		}

		internal static String DecodeAt5798Len54()
		{
			return TextEncoding.GetString(Data, 5798, 54);
		}

		internal static String DecodeAt16470Len36()
		{
			return TextEncoding.GetString(Data, 16470, 36);
		}

		internal static String DecodeAt20528Len36()
		{
			return TextEncoding.GetString(Data, 20528, 36);
		}

		internal static String DecodeAt19458Len42()
		{
			return TextEncoding.GetString(Data, 19458, 42);
		}

		internal static String DecodeAt49052Len42()
		{
			return TextEncoding.GetString(Data, 49052, 42);
		}

		internal static String DecodeAt48104Len100()
		{
			return TextEncoding.GetString(Data, 48104, 100);
		}

		internal static String DecodeAt43968Len70()
		{
			return TextEncoding.GetString(Data, 43968, 70);
		}

		/// <summary>
		/// Ends at 16974 (16954 + 20), the start of DecodeAt16974Len22.
		/// </summary>
		internal static String DecodeAt16954Len20()
		{
			return TextEncoding.GetString(Data, 16954, 20);
		}

		internal static String DecodeAt54374Len66()
		{
			return TextEncoding.GetString(Data, 54374, 66);
		}

		internal static String DecodeAt52872Len42()
		{
			return TextEncoding.GetString(Data, 52872, 42);
		}

		internal static String DecodeAt51086Len24()
		{
			return TextEncoding.GetString(Data, 51086, 24);
		}

		internal static String DecodeAt50676Len40()
		{
			return TextEncoding.GetString(Data, 50676, 40);
		}

		internal static String DecodeAt48616Len36()
		{
			return TextEncoding.GetString(Data, 48616, 36);
		}

		internal static String DecodeAt47920Len36()
		{
			return TextEncoding.GetString(Data, 47920, 36);
		}

		internal static String DecodeAt47476Len44()
		{
			return TextEncoding.GetString(Data, 47476, 44);
		}

		internal static String DecodeAt46762Len30()
		{
			return TextEncoding.GetString(Data, 46762, 30);
		}

		internal static String DecodeAt46150Len56()
		{
			return TextEncoding.GetString(Data, 46150, 56);
		}

		internal static String DecodeAt45378Len34()
		{
			return TextEncoding.GetString(Data, 45378, 34);
		}

		internal static String DecodeAt44796Len46()
		{
			return TextEncoding.GetString(Data, 44796, 46);
		}

		internal static String DecodeAt43740Len28()
		{
			return TextEncoding.GetString(Data, 43740, 28);
		}

		/// <summary>
		/// Covers 9554 through 9637. Its last 26 positions are the whole range of DecodeAt9612Len26
		/// (9612 + 26 = 9638).
		/// </summary>
		internal static String DecodeAt9554Len84()
		{
			return TextEncoding.GetString(Data, 9554, 84);
		}

		internal static String DecodeAt9612Len26()
		{
			return TextEncoding.GetString(Data, 9612, 26);
		}

		internal static String DecodeAt37032Len8()
		{
			return TextEncoding.GetString(Data, 37032, 8);
		}

		internal static String DecodeAt40754Len28()
		{
			return TextEncoding.GetString(Data, 40754, 28);
		}

		internal static String DecodeAt40236Len80()
		{
			return TextEncoding.GetString(Data, 40236, 80);
		}

		internal static String DecodeAt39178Len22()
		{
			return TextEncoding.GetString(Data, 39178, 22);
		}

		internal static String DecodeAt44958Len24()
		{
			return TextEncoding.GetString(Data, 44958, 24);
		}

		internal static String DecodeAt38774Len92()
		{
			return TextEncoding.GetString(Data, 38774, 92);
		}

		internal static String DecodeAt36872Len34()
		{
			return TextEncoding.GetString(Data, 36872, 34);
		}

		internal static String DecodeAt43932Len36()
		{
			return TextEncoding.GetString(Data, 43932, 36);
		}

		internal static String DecodeAt21688Len66()
		{
			return TextEncoding.GetString(Data, 21688, 66);
		}

		internal static String DecodeAt20422Len44()
		{
			return TextEncoding.GetString(Data, 20422, 44);
		}

		/// <summary>
		/// Ends at 19176 (19114 + 62), where DecodeAt19176Len38 starts.
		/// </summary>
		internal static String DecodeAt19114Len62()
		{
			return TextEncoding.GetString(Data, 19114, 62);
		}

		internal static String DecodeAt59846Len52()
		{
			return TextEncoding.GetString(Data, 59846, 52);
		}

		internal static String DecodeAt25024Len24()
		{
			return TextEncoding.GetString(Data, 25024, 24);
		}

		/// <summary>
		/// Starts at 58610, directly after DecodeAt58604Len6 (58604 + 6).
		/// </summary>
		internal static String DecodeAt58610Len50()
		{
			return TextEncoding.GetString(Data, 58610, 50);
		}

		internal static String DecodeAt57550Len40()
		{
			return TextEncoding.GetString(Data, 57550, 40);
		}

		internal static String DecodeAt56584Len58()
		{
			return TextEncoding.GetString(Data, 56584, 58);
		}

		internal static String DecodeAt54994Len38()
		{
			return TextEncoding.GetString(Data, 54994, 38);
		}

		internal static String DecodeAt65178Len42()
		{
			return TextEncoding.GetString(Data, 65178, 42);
		}

		internal static String DecodeAt64304Len66()
		{
			return TextEncoding.GetString(Data, 64304, 66);
		}

		internal static String DecodeAt63472Len52()
		{
			return TextEncoding.GetString(Data, 63472, 52);
		}

		internal static String DecodeAt62740Len54()
		{
			return TextEncoding.GetString(Data, 62740, 54);
		}

		internal static String DecodeAt61516Len36()
		{
			return TextEncoding.GetString(Data, 61516, 36);
		}

		/// <summary>
		/// Ends at 60710 (60654 + 56), the start of DecodeAt60710Len36.
		/// </summary>
		internal static String DecodeAt60654Len56()
		{
			return TextEncoding.GetString(Data, 60654, 56);
		}

		internal static String DecodeAt59786Len60()
		{
			return TextEncoding.GetString(Data, 59786, 60);
		}

		/// <summary>
		/// Starts at 67082, where DecodeAt67078Len4 ends.
		/// </summary>
		internal static String DecodeAt67082Len26()
		{
			return TextEncoding.GetString(Data, 67082, 26);
		}

		internal static String DecodeAt66864Len12()
		{
			return TextEncoding.GetString(Data, 66864, 12);
		}

		internal static String DecodeAt66560Len16()
		{
			return TextEncoding.GetString(Data, 66560, 16);
		}

		/// <summary>
		/// Reads the first 14 of the 16 positions that DecodeAt26914Len16 reads.
		/// </summary>
		internal static String DecodeAt26914Len14()
		{
			return TextEncoding.GetString(Data, 26914, 14);
		}

		internal static String DecodeAt65710Len22()
		{
			return TextEncoding.GetString(Data, 65710, 22);
		}

		internal static String DecodeAt13618Len32()
		{
			return TextEncoding.GetString(Data, 13618, 32);
		}

		internal static String DecodeAt57814Len24()
		{
			return TextEncoding.GetString(Data, 57814, 24);
		}

		internal static String DecodeAt57344Len100()
		{
			return TextEncoding.GetString(Data, 57344, 100);
		}

		internal static String DecodeAt12464Len64()
		{
			return TextEncoding.GetString(Data, 12464, 64);
		}

		internal static String DecodeAt54794Len70()
		{
			return TextEncoding.GetString(Data, 54794, 70);
		}

		internal static String DecodeAt10860Len58()
		{
			return TextEncoding.GetString(Data, 10860, 58);
		}

		internal static String DecodeAt9938Len40()
		{
			return TextEncoding.GetString(Data, 9938, 40);
		}

		internal static String DecodeAt9232Len46()
		{
			return TextEncoding.GetString(Data, 9232, 46);
		}

		internal static String DecodeAt52150Len34()
		{
			return TextEncoding.GetString(Data, 52150, 34);
		}

		/// <summary>
		/// Ends at 7510 (7432 + 78). DecodeAt7436Len74 ends at the same position, so it reads
		/// everything here except the first four positions.
		/// </summary>
		internal static String DecodeAt7432Len78()
		{
			return TextEncoding.GetString(Data, 7432, 78);
		}

		/// <summary>
		/// Ends at 5798 (5724 + 74), like DecodeAt5728Len70. DecodeAt5798Len54 begins right at that
		/// end.
		/// </summary>
		internal static String DecodeAt5724Len74()
		{
			return TextEncoding.GetString(Data, 5724, 74);
		}

		/// <summary>
		/// Ends at 3770 (3692 + 78), like DecodeAt3696Len74. DecodeAt3696Len50 reads the first 50
		/// positions from 3696.
		/// </summary>
		internal static String DecodeAt3692Len78()
		{
			return TextEncoding.GetString(Data, 3692, 78);
		}

		/// <summary>
		/// Ends at 46962 (46872 + 90), like DecodeAt46876Len86. DecodeAt46962Len46 starts right
		/// after.
		/// </summary>
		internal static String DecodeAt46872Len90()
		{
			return TextEncoding.GetString(Data, 46872, 90);
		}

		internal static String DecodeAt504Len30()
		{
			return TextEncoding.GetString(Data, 504, 30);
		}

		internal static String DecodeAt112Len44()
		{
			return TextEncoding.GetString(Data, 112, 44);
		}

		internal static String DecodeAt73188Len16()
		{
			return TextEncoding.GetString(Data, 73188, 16);
		}

		internal static String DecodeAt7436Len74()
		{
			return TextEncoding.GetString(Data, 7436, 74);
		}

		internal static String DecodeAt5728Len70()
		{
			return TextEncoding.GetString(Data, 5728, 70);
		}

		internal static String DecodeAt3696Len74()
		{
			return TextEncoding.GetString(Data, 3696, 74);
		}

		internal static String DecodeAt46876Len86()
		{
			return TextEncoding.GetString(Data, 46876, 86);
		}

		internal static String DecodeAt3696Len50()
		{
			return TextEncoding.GetString(Data, 3696, 50);
		}

		internal static String DecodeAt20026Len24()
		{
			return TextEncoding.GetString(Data, 20026, 24);
		}

		internal static String DecodeAt19176Len38()
		{
			return TextEncoding.GetString(Data, 19176, 38);
		}

		internal static String DecodeAt62794Len26()
		{
			return TextEncoding.GetString(Data, 62794, 26);
		}

		/// <summary>
		/// Reads the first 34 of the 36 positions that DecodeAt17640Len36 reads.
		/// </summary>
		internal static String DecodeAt17640Len34()
		{
			return TextEncoding.GetString(Data, 17640, 34);
		}

		internal static String DecodeAt17640Len36()
		{
			return TextEncoding.GetString(Data, 17640, 36);
		}

		internal static String DecodeAt16974Len22()
		{
			return TextEncoding.GetString(Data, 16974, 22);
		}

		internal static String DecodeAt40114Len24()
		{
			return TextEncoding.GetString(Data, 40114, 24);
		}

		internal static String DecodeAt15846Len26()
		{
			return TextEncoding.GetString(Data, 15846, 26);
		}

		internal static String DecodeAt542Len26()
		{
			return TextEncoding.GetString(Data, 542, 26);
		}

		/// <summary>
		/// Reads the first 24 of the 70 positions that DecodeAt19750Len70 reads; both start right
		/// after DecodeAt19718Len32.
		/// </summary>
		internal static String DecodeAt19750Len24()
		{
			return TextEncoding.GetString(Data, 19750, 24);
		}

		internal static String DecodeAt19750Len70()
		{
			return TextEncoding.GetString(Data, 19750, 70);
		}

		internal static String DecodeAt9658Len24()
		{
			return TextEncoding.GetString(Data, 9658, 24);
		}

		internal static String DecodeAt48448Len72()
		{
			return TextEncoding.GetString(Data, 48448, 72);
		}

		internal static String DecodeAt47272Len68()
		{
			return TextEncoding.GetString(Data, 47272, 68);
		}

	}
}
