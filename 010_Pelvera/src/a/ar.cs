using System.Text;

namespace a
{
    internal sealed partial class ar
    {
        /// <summary>
        /// Each accessor reads a fixed range of ar.h through ar.e. The range starts at the first
        /// number and runs for the second. Nothing is cached here, so each call produces its result
        /// again from the block. The block and these pairs must be changed together, or an accessor
        /// will return text from a neighbouring range.
        /// </summary>
        internal static string ahy()
        {
            return ar.e.GetString(ar.h, 15634, 50);
        }

        internal static string ahz()
        {
            return ar.e.GetString(ar.h, 14846, 20);
        }

        internal static string aia()
        {
            return ar.e.GetString(ar.h, 44938, 20);
        }

        internal static string aib()
        {
            return ar.e.GetString(ar.h, 13684, 60);
        }

        internal static string aic()
        {
            return ar.e.GetString(ar.h, 67534, 34);
        }

        internal static string aid()
        {
            return ar.e.GetString(ar.h, 43456, 50);
        }

        internal static string aie()
        {
            return ar.e.GetString(ar.h, 74572, 46);
        }

        internal static string aif()
        {
            return ar.e.GetString(ar.h, 42240, 46);
        }

        internal static string aig()
        {
            return ar.e.GetString(ar.h, 41310, 36);
        }

        internal static string aih()
        {
            return ar.e.GetString(ar.h, 9350, 74);
        }

        internal static string aii()
        {
            return ar.e.GetString(ar.h, 69382, 78);
        }

        internal static string aij()
        {
            return ar.e.GetString(ar.h, 39570, 28);
        }

        internal static string aik()
        {
            return ar.e.GetString(ar.h, 39200, 28);
        }

        internal static string ail()
        {
            return ar.e.GetString(ar.h, 6264, 84);
        }

        internal static string aim()
        {
            return ar.e.GetString(ar.h, 36906, 76);
        }

        internal static string ain()
        {
            return ar.e.GetString(ar.h, 54094, 70);
        }

        internal static string aio()
        {
            return ar.e.GetString(ar.h, 25568, 72);
        }

        internal static string aip()
        {
            return ar.e.GetString(ar.h, 35094, 64);
        }

        internal static string aiq()
        {
            return ar.e.GetString(ar.h, 34078, 50);
        }

        /// <summary>
        /// This range and the one in aiu both start at 46. aiu reads the first 48 of these 66, so
        /// rewriting bytes 46 to 93 changes both texts.
        /// </summary>
        internal static string air()
        {
            return ar.e.GetString(ar.h, 46, 66);
        }

        internal static string ais()
        {
            return ar.e.GetString(ar.h, 32034, 14);
        }

        internal static string ait()
        {
            return ar.e.GetString(ar.h, 31164, 72);
        }

        internal static string aiu()
        {
            return ar.e.GetString(ar.h, 46, 48);
        }

        internal static string aiv()
        {
            return ar.e.GetString(ar.h, 29136, 74);
        }

        internal static string aiw()
        {
            return ar.e.GetString(ar.h, 28014, 52);
        }

        internal static string aix()
        {
            return ar.e.GetString(ar.h, 27012, 40);
        }

        internal static string aiy()
        {
            return ar.e.GetString(ar.h, 26560, 72);
        }

        internal static string aiz()
        {
            return ar.e.GetString(ar.h, 24836, 84);
        }

        internal static string aja()
        {
            return ar.e.GetString(ar.h, 22788, 62);
        }

        internal static string ajb()
        {
            return ar.e.GetString(ar.h, 21754, 86);
        }

        internal static string ajc()
        {
            return ar.e.GetString(ar.h, 60590, 28);
        }

        internal static string ajd()
        {
            return ar.e.GetString(ar.h, 59298, 40);
        }

        internal static string aje()
        {
            return ar.e.GetString(ar.h, 53710, 46);
        }

        internal static string ajf()
        {
            return ar.e.GetString(ar.h, 52494, 40);
        }

        internal static string ajg()
        {
            return ar.e.GetString(ar.h, 21468, 50);
        }

        internal static string ajh()
        {
            return ar.e.GetString(ar.h, 66686, 70);
        }

        internal static string aji()
        {
            return ar.e.GetString(ar.h, 55000, 32);
        }

        internal static string ajj()
        {
            return ar.e.GetString(ar.h, 64722, 56);
        }

        internal static string ajk()
        {
            return ar.e.GetString(ar.h, 63728, 44);
        }

        internal static string ajl()
        {
            return ar.e.GetString(ar.h, 33282, 58);
        }

        internal static string ajm()
        {
            return ar.e.GetString(ar.h, 69312, 36);
        }

        internal static string ajn()
        {
            return ar.e.GetString(ar.h, 68532, 42);
        }

        internal static string ajo()
        {
            return ar.e.GetString(ar.h, 68044, 46);
        }

        internal static string ajp()
        {
            return ar.e.GetString(ar.h, 67322, 56);
        }

        internal static string ajq()
        {
            return ar.e.GetString(ar.h, 51110, 22);
        }

        internal static string ajr()
        {
            return ar.e.GetString(ar.h, 10784, 54);
        }

        /// <summary>
        /// This is one of the shortest ranges in the table, only 2 long. Several others (akr, avc,
        /// awc, ayd) have the same length, so an empty or padded value in the block shows up as an
        /// almost blank text rather than as an error.
        /// </summary>
        internal static string ajs()
        {
            return ar.e.GetString(ar.h, 384, 2);
        }

        internal static string ajt()
        {
            return ar.e.GetString(ar.h, 22580, 4);
        }

        internal static string aju()
        {
            return ar.e.GetString(ar.h, 9892, 46);
        }

        internal static string ajv()
        {
            return ar.e.GetString(ar.h, 55032, 44);
        }

        internal static string ajw()
        {
            return ar.e.GetString(ar.h, 8004, 32);
        }

        internal static string ajx()
        {
            return ar.e.GetString(ar.h, 68862, 40);
        }

        /// <summary>
        /// This accessor and ajz share start 6248, and this one takes only the first 4. Moving or
        /// resizing the ajz range shifts this text as well.
        /// </summary>
        internal static string ajy()
        {
            return ar.e.GetString(ar.h, 6248, 4);
        }

        internal static string ajz()
        {
            return ar.e.GetString(ar.h, 6248, 16);
        }

        internal static string aka()
        {
            return ar.e.GetString(ar.h, 5852, 74);
        }

        /// <summary>
        /// This range also shares its start, 2438, with akd, which reads 16 from the same place.
        /// Both must move together.
        /// </summary>
        internal static string akb()
        {
            return ar.e.GetString(ar.h, 2438, 4);
        }

        internal static string akc()
        {
            return ar.e.GetString(ar.h, 3770, 64);
        }

        internal static string akd()
        {
            return ar.e.GetString(ar.h, 2438, 16);
        }

        internal static string ake()
        {
            return ar.e.GetString(ar.h, 48890, 60);
        }

        internal static string akf()
        {
            return ar.e.GetString(ar.h, 856, 94);
        }

        internal static string akg()
        {
            return ar.e.GetString(ar.h, 46206, 96);
        }

        internal static string akh()
        {
            return ar.e.GetString(ar.h, 72632, 12);
        }

        internal static string aki()
        {
            return ar.e.GetString(ar.h, 72264, 82);
        }

        internal static string akj()
        {
            return ar.e.GetString(ar.h, 22850, 72);
        }

        internal static string akk()
        {
            return ar.e.GetString(ar.h, 70836, 116);
        }

        internal static string akl()
        {
            return ar.e.GetString(ar.h, 12092, 40);
        }

        internal static string akm()
        {
            return ar.e.GetString(ar.h, 30144, 44);
        }

        internal static string akn()
        {
            return ar.e.GetString(ar.h, 29210, 50);
        }

        internal static string ako()
        {
            return ar.e.GetString(ar.h, 28470, 58);
        }

        internal static string akp()
        {
            return ar.e.GetString(ar.h, 24262, 76);
        }

        internal static string akq()
        {
            return ar.e.GetString(ar.h, 22430, 130);
        }

        /// <summary>
        /// Start 1220 is shared by three more ranges: ash takes 90, asb takes 352, and this one
        /// takes 2. Any edit inside the first 352 bytes from 1220 can change up to four texts at
        /// once.
        /// </summary>
        internal static string akr()
        {
            return ar.e.GetString(ar.h, 1220, 2);
        }

        internal static string aks()
        {
            return ar.e.GetString(ar.h, 20078, 66);
        }

        internal static string akt()
        {
            return ar.e.GetString(ar.h, 64370, 142);
        }

        internal static string aku()
        {
            return ar.e.GetString(ar.h, 14974, 8);
        }

        internal static string akv()
        {
            return ar.e.GetString(ar.h, 14536, 4);
        }

        internal static string akw()
        {
            return ar.e.GetString(ar.h, 14492, 32);
        }

        internal static string akx()
        {
            return ar.e.GetString(ar.h, 30688, 16);
        }

        internal static string aky()
        {
            return ar.e.GetString(ar.h, 32332, 60);
        }

        /// <summary>
        /// Long ranges such as this one (310) and alb, alc, ams and amt (470 to 480) run through
        /// many shorter ranges. Check overlaps with nearby starts before resizing any of them.
        /// </summary>
        internal static string akz()
        {
            return ar.e.GetString(ar.h, 7052, 310);
        }

        internal static string ala()
        {
            return ar.e.GetString(ar.h, 51464, 46);
        }

        /// <summary>
        /// This range and alc have the same length, 470, at different starts. Likewise ams and amt
        /// both read 480, so equal lengths do not mean the texts are the same.
        /// </summary>
        internal static string alb()
        {
            return ar.e.GetString(ar.h, 50152, 470);
        }

        internal static string alc()
        {
            return ar.e.GetString(ar.h, 13106, 470);
        }

        internal static string ald()
        {
            return ar.e.GetString(ar.h, 33712, 22);
        }

        internal static string ale()
        {
            return ar.e.GetString(ar.h, 39524, 46);
        }

        internal static string alf()
        {
            return ar.e.GetString(ar.h, 33248, 34);
        }

        internal static string alg()
        {
            return ar.e.GetString(ar.h, 58694, 104);
        }

        internal static string alh()
        {
            return ar.e.GetString(ar.h, 40452, 64);
        }

        internal static string ali()
        {
            return ar.e.GetString(ar.h, 61334, 44);
        }

        internal static string alj()
        {
            return ar.e.GetString(ar.h, 22584, 104);
        }

        internal static string alk()
        {
            return ar.e.GetString(ar.h, 20908, 98);
        }

        internal static string all()
        {
            return ar.e.GetString(ar.h, 702, 58);
        }

        internal static string alm()
        {
            return ar.e.GetString(ar.h, 37740, 112);
        }

        internal static string aln()
        {
            return ar.e.GetString(ar.h, 13872, 8);
        }

        internal static string alo()
        {
            return ar.e.GetString(ar.h, 13670, 14);
        }

        internal static string alp()
        {
            return ar.e.GetString(ar.h, 37728, 12);
        }

        /// <summary>
        /// This range starts at 37804, inside the alm range, which starts at 37740 and runs 112.
        /// The last 48 of alm and this whole range therefore hold the same bytes. alr/als and
        /// alt/alu overlap the same way.
        /// </summary>
        internal static string alq()
        {
            return ar.e.GetString(ar.h, 37804, 48);
        }

        internal static string alr()
        {
            return ar.e.GetString(ar.h, 35766, 114);
        }

        internal static string als()
        {
            return ar.e.GetString(ar.h, 35830, 50);
        }

        internal static string alt()
        {
            return ar.e.GetString(ar.h, 33734, 112);
        }

        internal static string alu()
        {
            return ar.e.GetString(ar.h, 33798, 48);
        }

        internal static string alv()
        {
            return ar.e.GetString(ar.h, 31236, 114);
        }

        internal static string alw()
        {
            return ar.e.GetString(ar.h, 10320, 50);
        }

        /// <summary>
        /// This range starts at 700, two bytes before the all range at 702. The alz range at 764
        /// also lies inside it, and aur reads the first 12 of alz. That makes four accessors
        /// overlap.
        /// </summary>
        internal static string alx()
        {
            return ar.e.GetString(ar.h, 700, 96);
        }

        internal static string aly()
        {
            return ar.e.GetString(ar.h, 13874, 6);
        }

        internal static string alz()
        {
            return ar.e.GetString(ar.h, 764, 32);
        }

        internal static string ama()
        {
            return ar.e.GetString(ar.h, 27726, 104);
        }

        internal static string amb()
        {
            return ar.e.GetString(ar.h, 8402, 40);
        }

        /// <summary>
        /// Paired ranges follow here: amc/amd, ame/amf and amg/amh, where the second range sits
        /// inside the tail of the first. For example, amd starts 64 past amc at 26030 and ends at
        /// the same place, 26082.
        /// </summary>
        internal static string amc()
        {
            return ar.e.GetString(ar.h, 25966, 116);
        }

        internal static string amd()
        {
            return ar.e.GetString(ar.h, 26030, 52);
        }

        internal static string ame()
        {
            return ar.e.GetString(ar.h, 23214, 118);
        }

        internal static string amf()
        {
            return ar.e.GetString(ar.h, 23278, 54);
        }

        internal static string amg()
        {
            return ar.e.GetString(ar.h, 20690, 116);
        }

        internal static string amh()
        {
            return ar.e.GetString(ar.h, 18094, 52);
        }

        internal static string ami()
        {
            return ar.e.GetString(ar.h, 17326, 126);
        }

        internal static string amj()
        {
            return ar.e.GetString(ar.h, 13582, 36);
        }

        internal static string amk()
        {
            return ar.e.GetString(ar.h, 12346, 34);
        }

        internal static string aml()
        {
            return ar.e.GetString(ar.h, 11778, 50);
        }

        internal static string amm()
        {
            return ar.e.GetString(ar.h, 10394, 52);
        }

        internal static string amn()
        {
            return ar.e.GetString(ar.h, 9178, 36);
        }

        internal static string amo()
        {
            return ar.e.GetString(ar.h, 8206, 46);
        }

        internal static string amp()
        {
            return ar.e.GetString(ar.h, 46576, 48);
        }

        internal static string amq()
        {
            return ar.e.GetString(ar.h, 45322, 56);
        }

        internal static string amr()
        {
            return ar.e.GetString(ar.h, 608, 58);
        }

        internal static string ams()
        {
            return ar.e.GetString(ar.h, 74050, 480);
        }

        internal static string amt()
        {
            return ar.e.GetString(ar.h, 11268, 480);
        }

        internal static string amu()
        {
            return ar.e.GetString(ar.h, 47704, 38);
        }

        internal static string amv()
        {
            return ar.e.GetString(ar.h, 42902, 94);
        }

        internal static string amw()
        {
            return ar.e.GetString(ar.h, 45568, 38);
        }

        internal static string amx()
        {
            return ar.e.GetString(ar.h, 18880, 24);
        }

        internal static string amy()
        {
            return ar.e.GetString(ar.h, 44578, 68);
        }

        internal static string bpp()
        {
            return ar.e.GetString(ar.h, 42876, 120);
        }

        internal static string amz()
        {
            return ar.e.GetString(ar.h, 40782, 22);
        }

        internal static string ana()
        {
            return ar.e.GetString(ar.h, 24992, 18);
        }

        internal static string anb()
        {
            return ar.e.GetString(ar.h, 49416, 4);
        }

        internal static string anc()
        {
            return ar.e.GetString(ar.h, 49140, 4);
        }

        internal static string ane()
        {
            return ar.e.GetString(ar.h, 49094, 4);
        }

        internal static string anf()
        {
            return ar.e.GetString(ar.h, 49048, 4);
        }

        internal static string ang()
        {
            return ar.e.GetString(ar.h, 48826, 34);
        }

        internal static string anh()
        {
            return ar.e.GetString(ar.h, 23066, 24);
        }

        internal static string ani()
        {
            return ar.e.GetString(ar.h, 56930, 34);
        }

        internal static string anj()
        {
            return ar.e.GetString(ar.h, 52758, 90);
        }

        internal static string ank()
        {
            return ar.e.GetString(ar.h, 54028, 66);
        }

        internal static string anl()
        {
            return ar.e.GetString(ar.h, 52732, 116);
        }

        internal static string anm()
        {
            return ar.e.GetString(ar.h, 50006, 18);
        }

        internal static string ann()
        {
            return ar.e.GetString(ar.h, 57590, 36);
        }

        internal static string ano()
        {
            return ar.e.GetString(ar.h, 59402, 48);
        }

        internal static string anp()
        {
            return ar.e.GetString(ar.h, 58514, 40);
        }

        internal static string anq()
        {
            return ar.e.GetString(ar.h, 156, 32);
        }

        internal static string anr()
        {
            return ar.e.GetString(ar.h, 63924, 64);
        }

        internal static string ans()
        {
            return ar.e.GetString(ar.h, 63120, 20);
        }

        /// <summary>
        /// Here the shorter accessor and the longer one share a start, 63120, reading 20 and 52.
        /// The same pattern runs through the block below, where a short and a long accessor read
        /// from one start. Many of these pairs differ by exactly 32, such as 30 and 62, or 20 and
        /// 52. anu, anw and anx all start at 60950, reading 30, 54 and 86.
        /// </summary>
        internal static string ant()
        {
            return ar.e.GetString(ar.h, 63120, 52);
        }

        internal static string anu()
        {
            return ar.e.GetString(ar.h, 60950, 30);
        }

        internal static string anv()
        {
            return ar.e.GetString(ar.h, 62484, 62);
        }

        internal static string anw()
        {
            return ar.e.GetString(ar.h, 60950, 54);
        }

        internal static string anx()
        {
            return ar.e.GetString(ar.h, 60950, 86);
        }

        internal static string any()
        {
            return ar.e.GetString(ar.h, 72346, 20);
        }

        internal static string anz()
        {
            return ar.e.GetString(ar.h, 72010, 102);
        }

        internal static string aoa()
        {
            return ar.e.GetString(ar.h, 70488, 20);
        }

        internal static string aob()
        {
            return ar.e.GetString(ar.h, 9426, 56);
        }

        internal static string aoc()
        {
            return ar.e.GetString(ar.h, 59450, 30);
        }

        internal static string aod()
        {
            return ar.e.GetString(ar.h, 59450, 62);
        }

        internal static string aoe()
        {
            return ar.e.GetString(ar.h, 58026, 34);
        }

        /// <summary>
        /// bpq reads 66 from 58026 and aoe reads only the first 34. Keep both in mind when the text
        /// at this start is changed.
        /// </summary>
        internal static string bpq()
        {
            return ar.e.GetString(ar.h, 58026, 66);
        }

        internal static string aof()
        {
            return ar.e.GetString(ar.h, 69542, 88);
        }

        internal static string aog()
        {
            return ar.e.GetString(ar.h, 68232, 18);
        }

        internal static string aoh()
        {
            return ar.e.GetString(ar.h, 56862, 36);
        }

        internal static string aoi()
        {
            return ar.e.GetString(ar.h, 56862, 68);
        }

        internal static string aoj()
        {
            return ar.e.GetString(ar.h, 54888, 26);
        }

        internal static string aok()
        {
            return ar.e.GetString(ar.h, 54888, 58);
        }

        internal static string aol()
        {
            return ar.e.GetString(ar.h, 53976, 20);
        }

        internal static string aom()
        {
            return ar.e.GetString(ar.h, 53976, 52);
        }

        internal static string aon()
        {
            return ar.e.GetString(ar.h, 52998, 42);
        }

        internal static string aoo()
        {
            return ar.e.GetString(ar.h, 52998, 74);
        }

        internal static string aop()
        {
            return ar.e.GetString(ar.h, 51714, 20);
        }

        internal static string aoq()
        {
            return ar.e.GetString(ar.h, 51714, 52);
        }

        internal static string aor()
        {
            return ar.e.GetString(ar.h, 50716, 20);
        }

        internal static string aos()
        {
            return ar.e.GetString(ar.h, 50716, 52);
        }

        internal static string aot()
        {
            return ar.e.GetString(ar.h, 49144, 30);
        }

        internal static string aou()
        {
            return ar.e.GetString(ar.h, 49144, 62);
        }

        internal static string aov()
        {
            return ar.e.GetString(ar.h, 47966, 38);
        }

        internal static string aow()
        {
            return ar.e.GetString(ar.h, 47966, 70);
        }

        internal static string aox()
        {
            return ar.e.GetString(ar.h, 39494, 30);
        }

        internal static string aoy()
        {
            return ar.e.GetString(ar.h, 47022, 62);
        }

        internal static string aoz()
        {
            return ar.e.GetString(ar.h, 45752, 30);
        }

        internal static string apa()
        {
            return ar.e.GetString(ar.h, 45752, 62);
        }

        internal static string apb()
        {
            return ar.e.GetString(ar.h, 44842, 22);
        }

        internal static string apc()
        {
            return ar.e.GetString(ar.h, 44842, 54);
        }

        internal static string apd()
        {
            return ar.e.GetString(ar.h, 9592, 16);
        }

        internal static string ape()
        {
            return ar.e.GetString(ar.h, 43844, 48);
        }

        internal static string apf()
        {
            return ar.e.GetString(ar.h, 42552, 18);
        }

        internal static string apg()
        {
            return ar.e.GetString(ar.h, 42552, 50);
        }

        internal static string aph()
        {
            return ar.e.GetString(ar.h, 41688, 30);
        }

        internal static string api()
        {
            return ar.e.GetString(ar.h, 41688, 62);
        }

        internal static string apj()
        {
            return ar.e.GetString(ar.h, 40672, 46);
        }

        internal static string apk()
        {
            return ar.e.GetString(ar.h, 39878, 20);
        }

        internal static string apl()
        {
            return ar.e.GetString(ar.h, 39878, 52);
        }

        internal static string apm()
        {
            return ar.e.GetString(ar.h, 61202, 82);
        }

        internal static string apn()
        {
            return ar.e.GetString(ar.h, 59898, 18);
        }

        internal static string apo()
        {
            return ar.e.GetString(ar.h, 226, 10);
        }

        internal static string app()
        {
            return ar.e.GetString(ar.h, 6348, 42);
        }

        internal static string apq()
        {
            return ar.e.GetString(ar.h, 0, 14);
        }

        internal static string apr()
        {
            return ar.e.GetString(ar.h, 5154, 46);
        }

        internal static string aps()
        {
            return ar.e.GetString(ar.h, 3902, 44);
        }

        internal static string apt()
        {
            return ar.e.GetString(ar.h, 3036, 16);
        }

        internal static string apu()
        {
            return ar.e.GetString(ar.h, 3036, 48);
        }

        internal static string apv()
        {
            return ar.e.GetString(ar.h, 1878, 16);
        }

        internal static string apw()
        {
            return ar.e.GetString(ar.h, 1878, 48);
        }

        internal static string apx()
        {
            return ar.e.GetString(ar.h, 1076, 16);
        }

        internal static string apy()
        {
            return ar.e.GetString(ar.h, 1076, 48);
        }

        internal static string apz()
        {
            return ar.e.GetString(ar.h, 426, 14);
        }

        internal static string aqa()
        {
            return ar.e.GetString(ar.h, 426, 46);
        }

        internal static string aqb()
        {
            return ar.e.GetString(ar.h, 2488, 14);
        }

        internal static string aqc()
        {
            return ar.e.GetString(ar.h, 74004, 46);
        }

        internal static string aqd()
        {
            return ar.e.GetString(ar.h, 2026, 86);
        }

        internal static string aqe()
        {
            return ar.e.GetString(ar.h, 666, 14);
        }

        internal static string aqf()
        {
            return ar.e.GetString(ar.h, 472, 20);
        }

        internal static string aqg()
        {
            return ar.e.GetString(ar.h, 10954, 84);
        }

        internal static string aqh()
        {
            return ar.e.GetString(ar.h, 20910, 86);
        }

        internal static string aqi()
        {
            return ar.e.GetString(ar.h, 68902, 68);
        }

        internal static string aqj()
        {
            return ar.e.GetString(ar.h, 29416, 54);
        }

        internal static string aqk()
        {
            return ar.e.GetString(ar.h, 64950, 50);
        }

        internal static string aql()
        {
            return ar.e.GetString(ar.h, 66064, 60);
        }

        internal static string aqm()
        {
            return ar.e.GetString(ar.h, 67962, 50);
        }

        internal static string aqn()
        {
            return ar.e.GetString(ar.h, 67222, 80);
        }

        internal static string aqo()
        {
            return ar.e.GetString(ar.h, 4802, 70);
        }

        internal static string aqp()
        {
            return ar.e.GetString(ar.h, 6496, 68);
        }

        internal static string aqq()
        {
            return ar.e.GetString(ar.h, 26380, 120);
        }

        internal static string aqr()
        {
            return ar.e.GetString(ar.h, 1676, 38);
        }

        internal static string aqs()
        {
            return ar.e.GetString(ar.h, 18300, 132);
        }

        internal static string aqt()
        {
            return ar.e.GetString(ar.h, 16264, 118);
        }

        internal static string aqu()
        {
            return ar.e.GetString(ar.h, 64156, 102);
        }

        internal static string aqv()
        {
            return ar.e.GetString(ar.h, 10952, 96);
        }

        internal static string aqw()
        {
            return ar.e.GetString(ar.h, 9424, 130);
        }

        internal static string aqx()
        {
            return ar.e.GetString(ar.h, 6990, 32);
        }

        internal static string aqy()
        {
            return ar.e.GetString(ar.h, 442, 30);
        }

        internal static string aqz()
        {
            return ar.e.GetString(ar.h, 29008, 36);
        }

        /// <summary>
        /// This range shares start 1676 with aqr, which reads 38, while this one reads 66.
        /// </summary>
        internal static string ara()
        {
            return ar.e.GetString(ar.h, 1676, 66);
        }

        internal static string arb()
        {
            return ar.e.GetString(ar.h, 4126, 78);
        }

        internal static string arc()
        {
            return ar.e.GetString(ar.h, 12744, 28);
        }

        internal static string ard()
        {
            return ar.e.GetString(ar.h, 12234, 54);
        }

        internal static string are()
        {
            return ar.e.GetString(ar.h, 10750, 30);
        }

        internal static string arf()
        {
            return ar.e.GetString(ar.h, 10138, 28);
        }

        internal static string arh()
        {
            return ar.e.GetString(ar.h, 9776, 30);
        }

        internal static string ari()
        {
            return ar.e.GetString(ar.h, 9214, 18);
        }

        internal static string arj()
        {
            return ar.e.GetString(ar.h, 8494, 26);
        }

        internal static string ark()
        {
            return ar.e.GetString(ar.h, 8090, 22);
        }

        internal static string arl()
        {
            return ar.e.GetString(ar.h, 7510, 22);
        }

        internal static string arm()
        {
            return ar.e.GetString(ar.h, 1848, 16);
        }

        internal static string arn()
        {
            return ar.e.GetString(ar.h, 23380, 12);
        }

        internal static string aro()
        {
            return ar.e.GetString(ar.h, 23056, 10);
        }

        internal static string arp()
        {
            return ar.e.GetString(ar.h, 22746, 42);
        }

        internal static string arq()
        {
            return ar.e.GetString(ar.h, 73374, 42);
        }

        internal static string arr()
        {
            return ar.e.GetString(ar.h, 21162, 72);
        }

        internal static string ars()
        {
            return ar.e.GetString(ar.h, 19364, 76);
        }

        internal static string art()
        {
            return ar.e.GetString(ar.h, 18072, 22);
        }

        internal static string aru()
        {
            return ar.e.GetString(ar.h, 15230, 14);
        }

        internal static string arv()
        {
            return ar.e.GetString(ar.h, 4528, 28);
        }

        internal static string arw()
        {
            return ar.e.GetString(ar.h, 15230, 68);
        }

        internal static string arx()
        {
            return ar.e.GetString(ar.h, 13654, 16);
        }

        internal static string ary()
        {
            return ar.e.GetString(ar.h, 12896, 210);
        }

        internal static string arz()
        {
            return ar.e.GetString(ar.h, 8520, 186);
        }

        internal static string asa()
        {
            return ar.e.GetString(ar.h, 4438, 150);
        }

        internal static string asb()
        {
            return ar.e.GetString(ar.h, 1220, 352);
        }

        internal static string asc()
        {
            return ar.e.GetString(ar.h, 70064, 302);
        }

        internal static string asd()
        {
            return ar.e.GetString(ar.h, 48586, 30);
        }

        internal static string ase()
        {
            return ar.e.GetString(ar.h, 25464, 44);
        }

        internal static string asf()
        {
            return ar.e.GetString(ar.h, 65000, 178);
        }

        internal static string asg()
        {
            return ar.e.GetString(ar.h, 62338, 122);
        }

        internal static string ash()
        {
            return ar.e.GetString(ar.h, 1220, 90);
        }

        internal static string asi()
        {
            return ar.e.GetString(ar.h, 1568, 4);
        }

        internal static string asj()
        {
            return ar.e.GetString(ar.h, 37134, 24);
        }

        internal static string ask()
        {
            return ar.e.GetString(ar.h, 36666, 64);
        }

        internal static string asl()
        {
            return ar.e.GetString(ar.h, 56210, 12);
        }

        internal static string asm()
        {
            return ar.e.GetString(ar.h, 55822, 208);
        }

        internal static string asn()
        {
            return ar.e.GetString(ar.h, 28894, 112);
        }

        internal static string aso()
        {
            return ar.e.GetString(ar.h, 49232, 184);
        }

        internal static string asp()
        {
            return ar.e.GetString(ar.h, 45984, 146);
        }

        internal static string asq()
        {
            return ar.e.GetString(ar.h, 43652, 62);
        }

        internal static string asr()
        {
            return ar.e.GetString(ar.h, 42176, 28);
        }

        internal static string ass()
        {
            return ar.e.GetString(ar.h, 41600, 20);
        }

        internal static string ast()
        {
            return ar.e.GetString(ar.h, 20174, 132);
        }

        internal static string asu()
        {
            return ar.e.GetString(ar.h, 69756, 40);
        }

        internal static string asv()
        {
            return ar.e.GetString(ar.h, 38350, 62);
        }

        internal static string asw()
        {
            return ar.e.GetString(ar.h, 37158, 302);
        }

        internal static string asx()
        {
            return ar.e.GetString(ar.h, 31910, 124);
        }

        internal static string asy()
        {
            return ar.e.GetString(ar.h, 29332, 84);
        }

        internal static string asz()
        {
            return ar.e.GetString(ar.h, 27852, 162);
        }

        internal static string ata()
        {
            return ar.e.GetString(ar.h, 24948, 26);
        }

        internal static string atb()
        {
            return ar.e.GetString(ar.h, 20338, 48);
        }

        internal static string atc()
        {
            return ar.e.GetString(ar.h, 21518, 38);
        }

        internal static string atd()
        {
            return ar.e.GetString(ar.h, 27480, 40);
        }

        /// <summary>
        /// Here the starts are one pair apart (27478 and 27480) and both ranges end at 27520. This
        /// means the ate range is the atd range with 2 more leading bytes. atf and atg at
        /// 26106/26108 follow the same pattern.
        /// </summary>
        internal static string ate()
        {
            return ar.e.GetString(ar.h, 27478, 42);
        }

        internal static string atf()
        {
            return ar.e.GetString(ar.h, 26108, 36);
        }

        internal static string atg()
        {
            return ar.e.GetString(ar.h, 26106, 38);
        }

        internal static string ath()
        {
            return ar.e.GetString(ar.h, 24118, 36);
        }

        internal static string ati()
        {
            return ar.e.GetString(ar.h, 47370, 22);
        }

        internal static string atj()
        {
            return ar.e.GetString(ar.h, 47084, 58);
        }

        internal static string atk()
        {
            return ar.e.GetString(ar.h, 45868, 66);
        }

        internal static string atl()
        {
            return ar.e.GetString(ar.h, 44896, 42);
        }

        internal static string atm()
        {
            return ar.e.GetString(ar.h, 42378, 30);
        }

        internal static string atn()
        {
            return ar.e.GetString(ar.h, 41990, 46);
        }

        internal static string ato()
        {
            return ar.e.GetString(ar.h, 40904, 68);
        }

        internal static string atp()
        {
            return ar.e.GetString(ar.h, 40024, 40);
        }

        internal static string atq()
        {
            return ar.e.GetString(ar.h, 36730, 44);
        }

        internal static string atr()
        {
            return ar.e.GetString(ar.h, 36004, 54);
        }

        internal static string ats()
        {
            return ar.e.GetString(ar.h, 34998, 56);
        }

        internal static string att()
        {
            return ar.e.GetString(ar.h, 33954, 46);
        }

        internal static string atu()
        {
            return ar.e.GetString(ar.h, 32950, 42);
        }

        internal static string atv()
        {
            return ar.e.GetString(ar.h, 32164, 42);
        }

        internal static string atw()
        {
            return ar.e.GetString(ar.h, 30704, 112);
        }

        internal static string atx()
        {
            return ar.e.GetString(ar.h, 48036, 46);
        }

        internal static string aty()
        {
            return ar.e.GetString(ar.h, 52624, 48);
        }

        internal static string atz()
        {
            return ar.e.GetString(ar.h, 46852, 10);
        }

        internal static string aua()
        {
            return ar.e.GetString(ar.h, 33372, 18);
        }

        internal static string aub()
        {
            return ar.e.GetString(ar.h, 32392, 8);
        }

        internal static string auc()
        {
            return ar.e.GetString(ar.h, 50072, 34);
        }

        internal static string aud()
        {
            return ar.e.GetString(ar.h, 55076, 38);
        }

        internal static string aue()
        {
            return ar.e.GetString(ar.h, 54466, 44);
        }

        internal static string auf()
        {
            return ar.e.GetString(ar.h, 35578, 52);
        }

        internal static string aug()
        {
            return ar.e.GetString(ar.h, 56222, 40);
        }

        internal static string auh()
        {
            return ar.e.GetString(ar.h, 58798, 40);
        }

        internal static string aui()
        {
            return ar.e.GetString(ar.h, 39302, 52);
        }

        internal static string auj()
        {
            return ar.e.GetString(ar.h, 56964, 24);
        }

        internal static string auk()
        {
            return ar.e.GetString(ar.h, 60164, 66);
        }

        internal static string aul()
        {
            return ar.e.GetString(ar.h, 25020, 4);
        }

        internal static string aum()
        {
            return ar.e.GetString(ar.h, 60618, 36);
        }

        internal static string aun()
        {
            return ar.e.GetString(ar.h, 61430, 34);
        }

        internal static string auo()
        {
            return ar.e.GetString(ar.h, 62622, 50);
        }

        internal static string aup()
        {
            return ar.e.GetString(ar.h, 73826, 24);
        }

        internal static string auq()
        {
            return ar.e.GetString(ar.h, 73552, 22);
        }

        internal static string aur()
        {
            return ar.e.GetString(ar.h, 764, 12);
        }

        internal static string aus()
        {
            return ar.e.GetString(ar.h, 27592, 56);
        }

        internal static string aut()
        {
            return ar.e.GetString(ar.h, 64818, 40);
        }

        internal static string auu()
        {
            return ar.e.GetString(ar.h, 26732, 30);
        }

        internal static string auv()
        {
            return ar.e.GetString(ar.h, 73318, 56);
        }

        internal static string auw()
        {
            return ar.e.GetString(ar.h, 71940, 70);
        }

        internal static string aux()
        {
            return ar.e.GetString(ar.h, 70804, 32);
        }

        internal static string auy()
        {
            return ar.e.GetString(ar.h, 35900, 86);
        }

        internal static string auz()
        {
            return ar.e.GetString(ar.h, 69104, 82);
        }

        internal static string ava()
        {
            return ar.e.GetString(ar.h, 67760, 134);
        }

        internal static string avb()
        {
            return ar.e.GetString(ar.h, 65908, 54);
        }

        internal static string avc()
        {
            return ar.e.GetString(ar.h, 19722, 2);
        }

        internal static string avd()
        {
            return ar.e.GetString(ar.h, 2662, 46);
        }

        internal static string bpr()
        {
            return ar.e.GetString(ar.h, 42602, 30);
        }

        internal static string ave()
        {
            return ar.e.GetString(ar.h, 57146, 46);
        }

        internal static string avf()
        {
            return ar.e.GetString(ar.h, 1124, 64);
        }

        internal static string avg()
        {
            return ar.e.GetString(ar.h, 236, 64);
        }

        internal static string avh()
        {
            return ar.e.GetString(ar.h, 23688, 200);
        }

        internal static string avi()
        {
            return ar.e.GetString(ar.h, 19820, 206);
        }

        internal static string avj()
        {
            return ar.e.GetString(ar.h, 15950, 190);
        }

        internal static string avk()
        {
            return ar.e.GetString(ar.h, 11880, 196);
        }

        internal static string avl()
        {
            return ar.e.GetString(ar.h, 65976, 72);
        }

        internal static string avm()
        {
            return ar.e.GetString(ar.h, 6178, 70);
        }

        internal static string avn()
        {
            return ar.e.GetString(ar.h, 4316, 76);
        }

        internal static string avo()
        {
            return ar.e.GetString(ar.h, 23032, 24);
        }

        internal static string avp()
        {
            return ar.e.GetString(ar.h, 8376, 26);
        }

        internal static string avq()
        {
            return ar.e.GetString(ar.h, 23722, 166);
        }

        internal static string avr()
        {
            return ar.e.GetString(ar.h, 19854, 172);
        }

        internal static string avs()
        {
            return ar.e.GetString(ar.h, 65308, 62);
        }

        internal static string avt()
        {
            return ar.e.GetString(ar.h, 37700, 28);
        }

        internal static string avu()
        {
            return ar.e.GetString(ar.h, 20144, 30);
        }

        internal static string avv()
        {
            return ar.e.GetString(ar.h, 33524, 164);
        }

        internal static string avw()
        {
            return ar.e.GetString(ar.h, 27254, 50);
        }

        internal static string avx()
        {
            return ar.e.GetString(ar.h, 40140, 70);
        }

        internal static string avy()
        {
            return ar.e.GetString(ar.h, 3498, 80);
        }

        internal static string avz()
        {
            return ar.e.GetString(ar.h, 42204, 36);
        }

        internal static string awa()
        {
            return ar.e.GetString(ar.h, 41550, 36);
        }

        internal static string awb()
        {
            return ar.e.GetString(ar.h, 40804, 36);
        }

        internal static string awc()
        {
            return ar.e.GetString(ar.h, 7334, 2);
        }

        internal static string awd()
        {
            return ar.e.GetString(ar.h, 40138, 72);
        }

        internal static string awe()
        {
            return ar.e.GetString(ar.h, 3496, 82);
        }

        internal static string awf()
        {
            return ar.e.GetString(ar.h, 50790, 48);
        }

        internal static string awg()
        {
            return ar.e.GetString(ar.h, 48972, 48);
        }

        internal static string awh()
        {
            return ar.e.GetString(ar.h, 61284, 50);
        }

        /// <summary>
        /// This range and awt share start 46352, with lengths 50 and 72.
        /// </summary>
        internal static string awi()
        {
            return ar.e.GetString(ar.h, 46352, 50);
        }

        internal static string bps()
        {
            return ar.e.GetString(ar.h, 59512, 50);
        }

        internal static string awj()
        {
            return ar.e.GetString(ar.h, 58554, 50);
        }

        internal static string awk()
        {
            return ar.e.GetString(ar.h, 57444, 48);
        }

        internal static string awl()
        {
            return ar.e.GetString(ar.h, 56296, 48);
        }

        internal static string awm()
        {
            return ar.e.GetString(ar.h, 54946, 48);
        }

        internal static string awn()
        {
            return ar.e.GetString(ar.h, 54204, 48);
        }

        internal static string awo()
        {
            return ar.e.GetString(ar.h, 53468, 70);
        }

        internal static string awp()
        {
            return ar.e.GetString(ar.h, 51946, 70);
        }

        internal static string awq()
        {
            return ar.e.GetString(ar.h, 50768, 70);
        }

        internal static string awr()
        {
            return ar.e.GetString(ar.h, 48950, 70);
        }

        internal static string aws()
        {
            return ar.e.GetString(ar.h, 47604, 72);
        }

        internal static string awt()
        {
            return ar.e.GetString(ar.h, 46352, 72);
        }

        /// <summary>
        /// Ranges of length 4 appear often in this block, for example awu, awv, aul, anb and anc.
        /// Several of them (awu at 3492, axn at 3516, awe at 3496, avy at 3498) sit inside or next
        /// to longer ranges, so short texts can share bytes with long messages.
        /// </summary>
        internal static string awu()
        {
            return ar.e.GetString(ar.h, 3492, 4);
        }

        internal static string awv()
        {
            return ar.e.GetString(ar.h, 5128, 4);
        }

        internal static string aww()
        {
            return ar.e.GetString(ar.h, 34466, 10);
        }

        internal static string awx()
        {
            return ar.e.GetString(ar.h, 68350, 48);
        }

        internal static string awy()
        {
            return ar.e.GetString(ar.h, 67718, 38);
        }

        internal static string awz()
        {
            return ar.e.GetString(ar.h, 51576, 100);
        }

        internal static string axa()
        {
            return ar.e.GetString(ar.h, 34434, 150);
        }

        internal static string axb()
        {
            return ar.e.GetString(ar.h, 70052, 12);
        }

        internal static string axc()
        {
            return ar.e.GetString(ar.h, 69960, 14);
        }

        internal static string axd()
        {
            return ar.e.GetString(ar.h, 69812, 96);
        }

        /// <summary>
        /// This range and ayf share start 188 and read 36 and 38, so ayf is this text plus 2 more
        /// bytes.
        /// </summary>
        internal static string axe()
        {
            return ar.e.GetString(ar.h, 188, 36);
        }

        internal static string axf()
        {
            return ar.e.GetString(ar.h, 21902, 36);
        }

        internal static string axg()
        {
            return ar.e.GetString(ar.h, 21126, 36);
        }

        internal static string axh()
        {
            return ar.e.GetString(ar.h, 20386, 36);
        }

        internal static string axi()
        {
            return ar.e.GetString(ar.h, 19214, 36);
        }

        internal static string axj()
        {
            return ar.e.GetString(ar.h, 18790, 36);
        }

        internal static string axk()
        {
            return ar.e.GetString(ar.h, 18008, 36);
        }

        internal static string axl()
        {
            return ar.e.GetString(ar.h, 17604, 36);
        }

        internal static string axm()
        {
            return ar.e.GetString(ar.h, 16884, 36);
        }

        internal static string axn()
        {
            return ar.e.GetString(ar.h, 3516, 8);
        }

        internal static string axo()
        {
            return ar.e.GetString(ar.h, 15684, 140);
        }

        internal static string axp()
        {
            return ar.e.GetString(ar.h, 12528, 116);
        }

        internal static string axq()
        {
            return ar.e.GetString(ar.h, 7556, 10);
        }

        internal static string axr()
        {
            return ar.e.GetString(ar.h, 132, 8);
        }

        internal static string axs()
        {
            return ar.e.GetString(ar.h, 9860, 14);
        }

        internal static string axt()
        {
            return ar.e.GetString(ar.h, 9638, 20);
        }

        internal static string axu()
        {
            return ar.e.GetString(ar.h, 30210, 38);
        }

        internal static string axv()
        {
            return ar.e.GetString(ar.h, 53938, 38);
        }

        internal static string axw()
        {
            return ar.e.GetString(ar.h, 8168, 38);
        }

        internal static string axx()
        {
            return ar.e.GetString(ar.h, 7394, 38);
        }

        internal static string axy()
        {
            return ar.e.GetString(ar.h, 6458, 38);
        }

        internal static string axz()
        {
            return ar.e.GetString(ar.h, 5620, 38);
        }

        internal static string aya()
        {
            return ar.e.GetString(ar.h, 4588, 64);
        }

        internal static string ayb()
        {
            return ar.e.GetString(ar.h, 3012, 24);
        }

        internal static string ayc()
        {
            return ar.e.GetString(ar.h, 2502, 94);
        }

        internal static string ayd()
        {
            return ar.e.GetString(ar.h, 516, 2);
        }

        internal static string aye()
        {
            return ar.e.GetString(ar.h, 796, 38);
        }

        internal static string ayf()
        {
            return ar.e.GetString(ar.h, 188, 38);
        }

        /// <summary>
        /// This is the last accessor in the table. The highest range in use here ends at 74618
        /// (aie: 74572 plus 46), so ar.h must be at least that long for every accessor to read
        /// within bounds.
        /// </summary>
        internal static string ayg()
        {
            return ar.e.GetString(ar.h, 73866, 38);
        }
    }
}
