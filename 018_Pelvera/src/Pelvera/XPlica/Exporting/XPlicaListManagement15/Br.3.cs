/*
 * Supplies strings through parameterless internal static accessors of the sealed class br. Each
 * accessor returns whatever e.GetString gives for the shared value h and a fixed pair of integer
 * literals. The accessors keep no state of their own and cache nothing, so every call repeats the
 * e.GetString call with the same arguments, and they can be called in any order. Many pairs are
 * tied together by their numbers: some accessors share the same first number with a different
 * second one, and one accessor's first number often equals another's first plus second. For that
 * reason a literal here is best edited with its neighbours in view.
 */
namespace Pelvera.XPlica.Exporting.XPlicaListManagement15
{
    internal sealed partial class br
    { 
        /// <summary>
        /// Takes no input and hands e.GetString the value h followed by 15090 and 56. Both numbers
        /// are compile-time literals, so within this class the result can only change by editing
        /// this pair.
        /// </summary>
        internal static string ªҗ()
        {
            return e.GetString(h, 15090, 56);
        }
        /// <summary>
        /// Uses the first number 21450, the same as ªҰ further down. Only the second number
        /// differs: 48 here against 72 there.
        /// </summary>
        internal static string ªҚ()
        {
            return e.GetString(h, 21450, 48);
        }
        /// <summary>
        /// Nothing is stored between calls. Two calls therefore make two separate e.GetString calls
        /// with identical arguments, 83444 and 42.
        /// </summary>
        internal static string ªқ()
        {
            return e.GetString(h, 83444, 42);
        }
        /// <summary>
        /// Its first number, 32486, equals cdc's 32454 plus 32. An edit to cdc's pair changes that
        /// sum, and it would no longer land on this first number.
        /// </summary>
        internal static string ªҜ()
        {
            return e.GetString(h, 32486, 66);
        }
        internal static string ªҝ()
        {
            return e.GetString(h, 91704, 18);
        }
        /// <summary>
        /// Passes 29520 and 48. Because the method is internal and static, any code in the assembly
        /// can call it as br.ªҢ() without an instance of br.
        /// </summary>
        internal static string ªҢ()
        {
            return e.GetString(h, 29520, 48);
        }
        /// <summary>
        /// The first number 104368 plus the second 60 gives 104428, which is exactly the first
        /// number used by cev.
        /// </summary>
        internal static string ªң()
        {
            return e.GetString(h, 104368, 60);
        }
        internal static string ªҮ()
        {
            return e.GetString(h, 46372, 64);
        }
        /// <summary>
        /// Shares the first number 46372 with ªҮ just above. Here the second number is 76 instead
        /// of 64, so the two calls differ only in that argument.
        /// </summary>
        internal static string ªү()
        {
            return e.GetString(h, 46372, 76);
        }
        /// <summary>
        /// Pairs with ªҚ on the first number 21450. This accessor passes the larger second number,
        /// 72 against 48.
        /// </summary>
        internal static string ªҰ()
        {
            return e.GetString(h, 21450, 72);
        }
        internal static string ªұ()
        {
            return e.GetString(h, 96962, 76);
        }
        internal static string ªҲ()
        {
            return e.GetString(h, 65054, 50);
        }
        /// <summary>
        /// Uses 36442 as its first number, as byp does. This accessor passes 82 as the second
        /// number, while byp passes 24.
        /// </summary>
        internal static string ªҳ()
        {
            return e.GetString(h, 36442, 82);
        }
        internal static string ªҸ()
        {
            return e.GetString(h, 68998, 52);
        }
        /// <summary>
        /// No argument checks happen here. The two literals 39708 and 76 go straight to
        /// e.GetString; 39708 is cnz's 39674 plus 34.
        /// </summary>
        internal static string ªҹ()
        {
            return e.GetString(h, 39708, 76);
        }
        internal static string ªҺ()
        {
            return e.GetString(h, 43770, 40);
        }
        internal static string ªһ()
        {
            return e.GetString(h, 94844, 72);
        }
        /// <summary>
        /// Its first number, 74782, follows from cdy's pair: 74738 + 44 = 74782.
        /// </summary>
        internal static string ªӘ()
        {
            return e.GetString(h, 74782, 42);
        }
        internal static string ªә()
        {
            return e.GetString(h, 45526, 70);
        }
        internal static string ªӨ()
        {
            return e.GetString(h, 4638, 36);
        }
        /// <summary>
        /// Its first number, 58016, equals ckc's 57950 plus 66, so these two accessors' numbers
        /// meet end to start.
        /// </summary>
        internal static string ªө()
        {
            return e.GetString(h, 58016, 38);
        }
        internal static string byc()
        {
            return e.GetString(h, 82592, 22);
        }
        internal static string byd()
        {
            return e.GetString(h, 56598, 50);
        }
        internal static string bye()
        {
            return e.GetString(h, 81072, 42);
        }
        internal static string byf()
        {
            return e.GetString(h, 79754, 42);
        }
        internal static string byg()
        {
            return e.GetString(h, 104220, 42);
        }
        /// <summary>
        /// Part of a tightly linked cluster. car gives 7266 + 70 = 7336, cbx's first number; cbx
        /// gives 7336 + 32 = 7368, cik's first number. cik (7368 + 26), this accessor (7370 + 24)
        /// and cdr (7386 + 8) all sum to 7394, which is cdd's first number.
        /// </summary>
        internal static string byh()
        {
            return e.GetString(h, 7370, 24);
        }
        internal static string byi()
        {
            return e.GetString(h, 52374, 32);
        }
        internal static string byj()
        {
            return e.GetString(h, 10232, 34);
        }
        internal static string byk()
        {
            return e.GetString(h, 20562, 20);
        }
        /// <summary>
        /// Shares the first number 31214 with byn, which passes 40 where this one passes 56.
        /// </summary>
        internal static string byl()
        {
            return e.GetString(h, 31214, 56);
        }
        internal static string bym()
        {
            return e.GetString(h, 39618, 50);
        }
        internal static string byn()
        {
            return e.GetString(h, 31214, 40);
        }
        internal static string byo()
        {
            return e.GetString(h, 77628, 18);
        }
        /// <summary>
        /// Same first number, 36442, as ªҳ, but with the much smaller second number 24.
        /// </summary>
        internal static string byp()
        {
            return e.GetString(h, 36442, 24);
        }
        internal static string byq()
        {
            return e.GetString(h, 80412, 52);
        }
        internal static string byr()
        {
            return e.GetString(h, 76170, 54);
        }
        internal static string bys()
        {
            return e.GetString(h, 87132, 10);
        }
        /// <summary>
        /// Passes 100, the smallest first number in this class, with a second number of 8.
        /// </summary>
        internal static string byt()
        {
            return e.GetString(h, 100, 8);
        }
        internal static string byu()
        {
            return e.GetString(h, 2128, 10);
        }
        internal static string byv()
        {
            return e.GetString(h, 33672, 32);
        }
        internal static string byw()
        {
            return e.GetString(h, 98250, 16);
        }
        internal static string byx()
        {
            return e.GetString(h, 46702, 18);
        }
        internal static string byy()
        {
            return e.GetString(h, 78302, 18);
        }
        internal static string byz()
        {
            return e.GetString(h, 72390, 14);
        }
        internal static string bza()
        {
            return e.GetString(h, 44248, 40);
        }
        internal static string bzb()
        {
            return e.GetString(h, 94098, 48);
        }
        internal static string bzc()
        {
            return e.GetString(h, 93028, 40);
        }
        internal static string bzd()
        {
            return e.GetString(h, 67910, 20);
        }
        /// <summary>
        /// Its first number, 8676, equals cis's 8620 plus 56. bzg uses the same 8676, with 38 in
        /// place of this accessor's 26.
        /// </summary>
        internal static string bze()
        {
            return e.GetString(h, 8676, 26);
        }
        internal static string bzf()
        {
            return e.GetString(h, 88942, 38);
        }
        internal static string bzg()
        {
            return e.GetString(h, 8676, 38);
        }
        internal static string bzh()
        {
            return e.GetString(h, 4578, 4);
        }
        internal static string bzi()
        {
            return e.GetString(h, 78670, 82);
        }
        internal static string bzj()
        {
            return e.GetString(h, 100300, 46);
        }
        internal static string bzk()
        {
            return e.GetString(h, 55620, 56);
        }
        internal static string bzl()
        {
            return e.GetString(h, 74094, 40);
        }
        internal static string bzm()
        {
            return e.GetString(h, 14424, 34);
        }
        internal static string bzn()
        {
            return e.GetString(h, 94946, 42);
        }
        internal static string bzo()
        {
            return e.GetString(h, 12558, 34);
        }
        /// <summary>
        /// Middle link of a three-accessor chain. cca gives 28934 + 40 = 28974, this accessor's
        /// first number. Its own 28974 + 8 = 28982 is caf's first number.
        /// </summary>
        internal static string bzp()
        {
            return e.GetString(h, 28974, 8);
        }
        internal static string bzq()
        {
            return e.GetString(h, 62248, 62);
        }
        internal static string bzr()
        {
            return e.GetString(h, 60436, 68);
        }
        internal static string bzs()
        {
            return e.GetString(h, 93094, 62);
        }
        internal static string bzt()
        {
            return e.GetString(h, 41718, 50);
        }
        internal static string bzu()
        {
            return e.GetString(h, 7728, 88);
        }
        /// <summary>
        /// One of three accessors that pass the first number 494. The second numbers are 26 here,
        /// 84 in bzz and 74 in caa.
        /// </summary>
        internal static string bzv()
        {
            return e.GetString(h, 494, 26);
        }
        internal static string bzw()
        {
            return e.GetString(h, 10166, 66);
        }
        internal static string bzx()
        {
            return e.GetString(h, 2186, 14);
        }
        internal static string bzy()
        {
            return e.GetString(h, 1722, 18);
        }
        internal static string bzz()
        {
            // Shares 494 with bzv and caa, and has the largest second number of the three, 84.
            return e.GetString(h, 494, 84);
        }
        internal static string caa()
        {
            return e.GetString(h, 494, 74);
        }
        internal static string cab()
        {
            return e.GetString(h, 75308, 34);
        }
        internal static string cac()
        {
            return e.GetString(h, 22856, 38);
        }
        internal static string cad()
        {
            return e.GetString(h, 102298, 38);
        }
        internal static string cae()
        {
            return e.GetString(h, 23872, 26);
        }
        internal static string caf()
        {
            return e.GetString(h, 28982, 32);
        }
        internal static string cag()
        {
            return e.GetString(h, 28090, 22);
        }
        internal static string cah()
        {
            return e.GetString(h, 106800, 30);
        }
        internal static string cai()
        {
            return e.GetString(h, 106410, 22);
        }
        internal static string caj()
        {
            return e.GetString(h, 25640, 54);
        }
        internal static string cak()
        {
            return e.GetString(h, 30320, 38);
        }
        internal static string cal()
        {
            return e.GetString(h, 32946, 18);
        }
        internal static string cam()
        {
            return e.GetString(h, 32184, 66);
        }
        internal static string can()
        {
            return e.GetString(h, 38044, 28);
        }
        internal static string cao()
        {
            return e.GetString(h, 37492, 18);
        }
        internal static string cap()
        {
            return e.GetString(h, 862, 4);
        }
        internal static string caq()
        {
            return e.GetString(h, 36682, 86);
        }
        internal static string car()
        {
            return e.GetString(h, 7266, 70);
        }
        internal static string cas()
        {
            return e.GetString(h, 6478, 6);
        }
        /// <summary>
        /// Passes 222, one of the larger second numbers here. Its first number, 51816, equals ceh's
        /// 51708 plus 108.
        /// </summary>
        internal static string cat()
        {
            return e.GetString(h, 51816, 222);
        }
        /// <summary>
        /// Its first number, 37548, and the sum 37548 + 6 = 37554 both lie between cbr's 37510 and
        /// cbr's sum 37510 + 44 = 37554. The two sums are equal.
        /// </summary>
        internal static string cau()
        {
            return e.GetString(h, 37548, 6);
        }
        internal static string cav()
        {
            return e.GetString(h, 45596, 210);
        }
        internal static string caw()
        {
            return e.GetString(h, 13662, 6);
        }
        /// <summary>
        /// Passes 48396 and 304, which sum to 48700. cba's numbers, 48592 and 48592 + 32 = 48624,
        /// both fall between 48396 and 48700.
        /// </summary>
        internal static string cax()
        {
            return e.GetString(h, 48396, 304);
        }
        /// <summary>
        /// caw's 13662 and 13662 + 6 = 13668 both lie between this accessor's 13658 and 13658 + 14
        /// = 13672.
        /// </summary>
        internal static string cay()
        {
            return e.GetString(h, 13658, 14);
        }
        internal static string caz()
        {
            return e.GetString(h, 40790, 18);
        }
        internal static string cba()
        {
            return e.GetString(h, 48592, 32);
        }
        internal static string cbb()
        {
            return e.GetString(h, 30722, 32);
        }
        internal static string cbc()
        {
            return e.GetString(h, 40194, 46);
        }
        internal static string cbd()
        {
            return e.GetString(h, 39330, 38);
        }
        /// <summary>
        /// Passes 320, the largest second number in this class, which is also used by cbh.
        /// </summary>
        internal static string cbe()
        {
            return e.GetString(h, 104650, 320);
        }
        internal static string cbf()
        {
            return e.GetString(h, 52586, 292);
        }
        internal static string cbg()
        {
            return e.GetString(h, 89028, 304);
        }
        internal static string cbh()
        {
            return e.GetString(h, 59904, 320);
        }
        internal static string cbi()
        {
            return e.GetString(h, 74192, 292);
        }
        /// <summary>
        /// Passes the second number 2. Its first number, 1194, lies between clz's 1164 and clz's
        /// sum 1164 + 142 = 1306.
        /// </summary>
        internal static string cbj()
        {
            return e.GetString(h, 1194, 2);
        }
        internal static string cbk()
        {
            return e.GetString(h, 17142, 88);
        }
        internal static string cbl()
        {
            return e.GetString(h, 97488, 14);
        }
        internal static string cbm()
        {
            return e.GetString(h, 63776, 14);
        }
        internal static string cbn()
        {
            return e.GetString(h, 7280, 12);
        }
        internal static string cbo()
        {
            return e.GetString(h, 26468, 22);
        }
        /// <summary>
        /// cbp and cbq both pass 12288 as the first number. They differ only in the second number:
        /// 4 here and 6 in cbq.
        /// </summary>
        internal static string cbp()
        {
            return e.GetString(h, 12288, 4);
        }
        internal static string cbq()
        {
            return e.GetString(h, 12288, 6);
        }
        internal static string cbr()
        {
            return e.GetString(h, 37510, 44);
        }
        internal static string cbs()
        {
            return e.GetString(h, 10342, 42);
        }
        internal static string cbt()
        {
            return e.GetString(h, 146, 8);
        }
        /// <summary>
        /// Shares 33864 with cbw. This accessor passes 44 and cbw passes 36.
        /// </summary>
        internal static string cbu()
        {
            return e.GetString(h, 33864, 44);
        }
        internal static string cbv()
        {
            return e.GetString(h, 90008, 44);
        }
        internal static string cbw()
        {
            return e.GetString(h, 33864, 36);
        }
        internal static string cbx()
        {
            return e.GetString(h, 7336, 32);
        }
        internal static string cby()
        {
            return e.GetString(h, 95648, 60);
        }
        internal static string cbz()
        {
            return e.GetString(h, 9042, 50);
        }
        internal static string cca()
        {
            return e.GetString(h, 28934, 40);
        }
        internal static string ccb()
        {
            return e.GetString(h, 27734, 40);
        }
        /// <summary>
        /// Its first number, 2138, equals byu's 2128 plus 10. The sum 2138 + 48 = 2186 is bzx's
        /// first number. ccm reuses 2138 with 38.
        /// </summary>
        internal static string ccc()
        {
            return e.GetString(h, 2138, 48);
        }
        internal static string ccd()
        {
            return e.GetString(h, 24528, 20);
        }
        internal static string cce()
        {
            return e.GetString(h, 24058, 22);
        }
        internal static string ccf()
        {
            return e.GetString(h, 106140, 40);
        }
        internal static string ccg()
        {
            return e.GetString(h, 22002, 50);
        }
        internal static string cch()
        {
            return e.GetString(h, 84532, 40);
        }
        internal static string cci()
        {
            return e.GetString(h, 103036, 36);
        }
        internal static string ccj()
        {
            return e.GetString(h, 62078, 40);
        }
        internal static string cck()
        {
            return e.GetString(h, 38278, 52);
        }
        internal static string ccl()
        {
            return e.GetString(h, 80052, 40);
        }
        internal static string ccm()
        {
            return e.GetString(h, 2138, 38);
        }
        internal static string ccn()
        {
            return e.GetString(h, 4156, 18);
        }
        internal static string cco()
        {
            return e.GetString(h, 22390, 48);
        }
        internal static string ccp()
        {
            return e.GetString(h, 66266, 22);
        }
        /// <summary>
        /// Passes the second number 2, the smallest in this class, which cbj and cfz also use.
        /// </summary>
        internal static string ccq()
        {
            return e.GetString(h, 598, 2);
        }
        internal static string ccr()
        {
            return e.GetString(h, 85412, 24);
        }
        internal static string ccs()
        {
            return e.GetString(h, 40870, 16);
        }
        internal static string cct()
        {
            return e.GetString(h, 17638, 30);
        }
        internal static string ccu()
        {
            return e.GetString(h, 61362, 22);
        }
        internal static string ccv()
        {
            return e.GetString(h, 39140, 18);
        }
        internal static string ccw()
        {
            return e.GetString(h, 100840, 18);
        }
        internal static string ccx()
        {
            return e.GetString(h, 11078, 4);
        }
        internal static string ccy()
        {
            return e.GetString(h, 37574, 12);
        }
        internal static string ccz()
        {
            return e.GetString(h, 37978, 14);
        }
        internal static string cda()
        {
            return e.GetString(h, 36300, 54);
        }
        internal static string cdb()
        {
            return e.GetString(h, 33152, 12);
        }
        internal static string cdc()
        {
            return e.GetString(h, 32454, 32);
        }
        internal static string cdd()
        {
            return e.GetString(h, 7394, 56);
        }
        internal static string cnw()
        {
            return e.GetString(h, 72600, 26);
        }
        internal static string cde()
        {
            return e.GetString(h, 93156, 34);
        }
        internal static string cdf()
        {
            return e.GetString(h, 52518, 36);
        }
        internal static string cdg()
        {
            return e.GetString(h, 10558, 14);
        }
        internal static string cdh()
        {
            return e.GetString(h, 40728, 16);
        }
        /// <summary>
        /// Shares the first number 23934 with cdw. The second numbers are 18 here and 46 there.
        /// </summary>
        internal static string cdi()
        {
            return e.GetString(h, 23934, 18);
        }
        internal static string cdj()
        {
            return e.GetString(h, 49326, 34);
        }
        internal static string cdk()
        {
            return e.GetString(h, 69716, 48);
        }
        internal static string cdl()
        {
            return e.GetString(h, 68322, 90);
        }
        internal static string cdm()
        {
            return e.GetString(h, 42982, 88);
        }
        internal static string cdn()
        {
            return e.GetString(h, 56240, 30);
        }
        internal static string cdo()
        {
            return e.GetString(h, 55094, 8);
        }
        internal static string cdp()
        {
            return e.GetString(h, 34066, 52);
        }
        internal static string cdq()
        {
            return e.GetString(h, 52878, 60);
        }
        /// <summary>
        /// Its numbers sum to 7394 (7386 + 8), the same sum reached by byh and cik, and the first
        /// number of cdd.
        /// </summary>
        internal static string cdr()
        {
            return e.GetString(h, 7386, 8);
        }
        internal static string cds()
        {
            return e.GetString(h, 50858, 56);
        }
        internal static string cdt()
        {
            return e.GetString(h, 29364, 60);
        }
        internal static string cdu()
        {
            return e.GetString(h, 47744, 46);
        }
        internal static string cdv()
        {
            return e.GetString(h, 70332, 32);
        }
        internal static string cdw()
        {
            return e.GetString(h, 23934, 46);
        }
        internal static string cdx()
        {
            return e.GetString(h, 45442, 22);
        }
        internal static string cdy()
        {
            return e.GetString(h, 74738, 44);
        }
        internal static string cdz()
        {
            return e.GetString(h, 57510, 74);
        }
        internal static string cea()
        {
            return e.GetString(h, 80392, 20);
        }
        internal static string ceb()
        {
            return e.GetString(h, 78466, 64);
        }
        internal static string cec()
        {
            return e.GetString(h, 42182, 20);
        }
        internal static string ced()
        {
            return e.GetString(h, 23396, 34);
        }
        internal static string cee()
        {
            return e.GetString(h, 92164, 32);
        }
        internal static string cef()
        {
            return e.GetString(h, 99810, 22);
        }
        internal static string ceg()
        {
            return e.GetString(h, 90314, 16);
        }
        /// <summary>
        /// Passes 51708 and 108. The sum, 51816, is the first number of cat.
        /// </summary>
        internal static string ceh()
        {
            return e.GetString(h, 51708, 108);
        }
        internal static string cei()
        {
            return e.GetString(h, 294, 4);
        }
        internal static string cnx()
        {
            return e.GetString(h, 86924, 70);
        }
        internal static string cej()
        {
            return e.GetString(h, 37290, 42);
        }
        internal static string cek()
        {
            return e.GetString(h, 95440, 88);
        }
        internal static string cel()
        {
            return e.GetString(h, 20070, 36);
        }
        internal static string cem()
        {
            return e.GetString(h, 2940, 32);
        }
        internal static string cen()
        {
            return e.GetString(h, 11356, 36);
        }
        internal static string ceo()
        {
            return e.GetString(h, 10002, 38);
        }
        internal static string cep()
        {
            return e.GetString(h, 96736, 78);
        }
        /// <summary>
        /// ceq's sum 41712 + 6 = 41718 is bzt's first number.
        /// </summary>
        internal static string ceq()
        {
            return e.GetString(h, 41712, 6);
        }
        /// <summary>
        /// Every accessor from ceq through cfa, eleven in all, passes 6 as the second number. Only
        /// their first numbers differ.
        /// </summary>
        internal static string cer()
        {
            return e.GetString(h, 81680, 6);
        }
        internal static string ces()
        {
            return e.GetString(h, 105248, 6);
        }
        internal static string cet()
        {
            return e.GetString(h, 105052, 6);
        }
        /// <summary>
        /// Starts a chain of sums. 86918 + 6 = 86924 is cnx's first number, and cnx's 86924 + 70 =
        /// 86994 is the first number shared by chc and che.
        /// </summary>
        internal static string ceu()
        {
            return e.GetString(h, 86918, 6);
        }
        internal static string cev()
        {
            return e.GetString(h, 104428, 6);
        }
        internal static string cew()
        {
            return e.GetString(h, 104262, 6);
        }
        internal static string cex()
        {
            return e.GetString(h, 62402, 6);
        }
        internal static string cey()
        {
            return e.GetString(h, 103722, 6);
        }
        internal static string cez()
        {
            return e.GetString(h, 103502, 6);
        }
        internal static string cfa()
        {
            return e.GetString(h, 103192, 6);
        }
        internal static string cfb()
        {
            return e.GetString(h, 103004, 32);
        }
        internal static string cfc()
        {
            return e.GetString(h, 12766, 54);
        }
        internal static string cfd()
        {
            return e.GetString(h, 18984, 54);
        }
        internal static string cfe()
        {
            return e.GetString(h, 106628, 16);
        }
        internal static string cff()
        {
            return e.GetString(h, 11952, 52);
        }
        internal static string cfg()
        {
            return e.GetString(h, 99208, 74);
        }
        internal static string cfh()
        {
            return e.GetString(h, 28722, 88);
        }
        internal static string cfi()
        {
            return e.GetString(h, 26200, 24);
        }
        internal static string cfj()
        {
            return e.GetString(h, 4456, 30);
        }
        internal static string cfk()
        {
            return e.GetString(h, 40240, 42);
        }
        internal static string cfl()
        {
            return e.GetString(h, 75932, 54);
        }
        internal static string cfm()
        {
            return e.GetString(h, 19104, 46);
        }
        internal static string cfn()
        {
            return e.GetString(h, 41360, 104);
        }
        internal static string cfo()
        {
            return e.GetString(h, 39108, 32);
        }
        internal static string cfp()
        {
            return e.GetString(h, 17230, 50);
        }
        /// <summary>
        /// Shares 4244 with cfr. This accessor passes 62 as the second number and cfr passes 28.
        /// </summary>
        internal static string cfq()
        {
            return e.GetString(h, 4244, 62);
        }
        internal static string cfr()
        {
            return e.GetString(h, 4244, 28);
        }
        /// <summary>
        /// Passes 104014 with 136, a large second number compared with most accessors here.
        /// </summary>
        internal static string cfs()
        {
            return e.GetString(h, 104014, 136);
        }
        internal static string cft()
        {
            return e.GetString(h, 92792, 66);
        }
        internal static string cfu()
        {
            return e.GetString(h, 73892, 56);
        }
        internal static string cfv()
        {
            return e.GetString(h, 53864, 52);
        }
        internal static string cfw()
        {
            return e.GetString(h, 51596, 52);
        }
        internal static string cfx()
        {
            return e.GetString(h, 33614, 58);
        }
        internal static string cfy()
        {
            return e.GetString(h, 94406, 78);
        }
        internal static string cfz()
        {
            return e.GetString(h, 956, 2);
        }
        /// <summary>
        /// cga through cgf all pass 4 as the second number. Their first numbers step by 18 (1040,
        /// 1058, 1076, 1094), then jump by 36 to 1130, then step by 18 again to 1148.
        /// </summary>
        internal static string cga()
        {
            return e.GetString(h, 1040, 4);
        }
        internal static string cgb()
        {
            return e.GetString(h, 1058, 4);
        }
        internal static string cgc()
        {
            return e.GetString(h, 1076, 4);
        }
        internal static string cgd()
        {
            return e.GetString(h, 1094, 4);
        }
        internal static string cge()
        {
            return e.GetString(h, 1130, 4);
        }
        internal static string cgf()
        {
            return e.GetString(h, 1148, 4);
        }
        /// <summary>
        /// cgg and cgi both pass 4 as the second number. Their first numbers, 44072 and 44048, are
        /// 24 apart.
        /// </summary>
        internal static string cgg()
        {
            return e.GetString(h, 44072, 4);
        }
        internal static string cgh()
        {
            return e.GetString(h, 570, 4);
        }
        internal static string cgi()
        {
            return e.GetString(h, 44048, 4);
        }
        internal static string cgj()
        {
            return e.GetString(h, 6422, 4);
        }
        internal static string cgk()
        {
            return e.GetString(h, 47242, 4);
        }
        internal static string cgl()
        {
            return e.GetString(h, 15728, 4);
        }
        internal static string cgm()
        {
            return e.GetString(h, 62612, 52);
        }
        internal static string cgn()
        {
            return e.GetString(h, 25562, 78);
        }
        internal static string cgo()
        {
            return e.GetString(h, 69836, 62);
        }
        internal static string cgp()
        {
            return e.GetString(h, 47358, 62);
        }
        internal static string cgq()
        {
            return e.GetString(h, 63790, 60);
        }
        internal static string cgr()
        {
            return e.GetString(h, 26834, 4);
        }
        internal static string cgs()
        {
            return e.GetString(h, 61822, 38);
        }
        internal static string cgt()
        {
            return e.GetString(h, 37360, 40);
        }
        /// <summary>
        /// Shares 29806 with chb, passing 48 where chb passes 60.
        /// </summary>
        internal static string cgu()
        {
            return e.GetString(h, 29806, 48);
        }
        internal static string cgv()
        {
            return e.GetString(h, 98488, 26);
        }
        internal static string cgw()
        {
            return e.GetString(h, 68736, 92);
        }
        internal static string cgx()
        {
            return e.GetString(h, 81172, 20);
        }
        internal static string cgy()
        {
            return e.GetString(h, 33120, 18);
        }
        internal static string cgz()
        {
            return e.GetString(h, 104486, 64);
        }
        internal static string cha()
        {
            return e.GetString(h, 45320, 12);
        }
        /// <summary>
        /// Passes 29806 and 60, whose sum, 29866, is clh's first number.
        /// </summary>
        internal static string chb()
        {
            return e.GetString(h, 29806, 60);
        }
        /// <summary>
        /// chc and che share the first number 86994. The second numbers are 64 here and 76 in che.
        /// </summary>
        internal static string chc()
        {
            return e.GetString(h, 86994, 64);
        }
        internal static string chd()
        {
            return e.GetString(h, 89332, 86);
        }
        internal static string che()
        {
            return e.GetString(h, 86994, 76);
        }
        internal static string chf()
        {
            return e.GetString(h, 106024, 48);
        }
        internal static string chg()
        {
            return e.GetString(h, 388, 18);
        }
        internal static string chh()
        {
            return e.GetString(h, 59746, 28);
        }
        internal static string chi()
        {
            return e.GetString(h, 88498, 54);
        }
        internal static string chj()
        {
            return e.GetString(h, 72844, 34);
        }
        internal static string chk()
        {
            return e.GetString(h, 71940, 40);
        }
        internal static string chl()
        {
            return e.GetString(h, 19916, 40);
        }
        internal static string chm()
        {
            return e.GetString(h, 15842, 20);
        }
        internal static string chn()
        {
            return e.GetString(h, 106334, 76);
        }
        internal static string cho()
        {
            return e.GetString(h, 13028, 20);
        }
        internal static string chp()
        {
            return e.GetString(h, 102632, 26);
        }
        internal static string chq()
        {
            return e.GetString(h, 102036, 36);
        }
        internal static string chr()
        {
            return e.GetString(h, 7816, 16);
        }
        internal static string chs()
        {
            return e.GetString(h, 7114, 42);
        }
        internal static string cht()
        {
            return e.GetString(h, 5882, 40);
        }
        internal static string chu()
        {
            return e.GetString(h, 24892, 94);
        }
        internal static string chv()
        {
            return e.GetString(h, 43106, 32);
        }
        internal static string chw()
        {
            return e.GetString(h, 42516, 50);
        }
        internal static string chx()
        {
            return e.GetString(h, 38002, 42);
        }
        /// <summary>
        /// Shares 21042 with chz. The second numbers differ: 54 here, 20 there.
        /// </summary>
        internal static string chy()
        {
            return e.GetString(h, 21042, 54);
        }
        internal static string chz()
        {
            return e.GetString(h, 21042, 20);
        }
        internal static string cia()
        {
            return e.GetString(h, 31490, 60);
        }
        internal static string cib()
        {
            return e.GetString(h, 55676, 64);
        }
        internal static string cic()
        {
            return e.GetString(h, 106890, 20);
        }
        internal static string cid()
        {
            return e.GetString(h, 6512, 10);
        }
        /// <summary>
        /// Passes 182, one of the few second numbers here above 150, with the first number 50118.
        /// </summary>
        internal static string cie()
        {
            return e.GetString(h, 50118, 182);
        }
        internal static string cif()
        {
            return e.GetString(h, 32144, 18);
        }
        /// <summary>
        /// Its first number, 17824, equals cjb's 17782 plus 42. cin uses the same 17824 with 42
        /// instead of 40.
        /// </summary>
        internal static string cig()
        {
            return e.GetString(h, 17824, 40);
        }
        internal static string cih()
        {
            return e.GetString(h, 23134, 50);
        }
        /// <summary>
        /// Its first number, 31550, equals cia's 31490 plus 60. cio repeats 31550 with 64 instead
        /// of 62.
        /// </summary>
        internal static string cii()
        {
            return e.GetString(h, 31550, 62);
        }
        internal static string cij()
        {
            return e.GetString(h, 7926, 62);
        }
        internal static string cik()
        {
            return e.GetString(h, 7368, 26);
        }
        internal static string cil()
        {
            return e.GetString(h, 75342, 42);
        }
        internal static string cim()
        {
            return e.GetString(h, 74036, 30);
        }
        internal static string cin()
        {
            return e.GetString(h, 17824, 42);
        }
        internal static string cio()
        {
            return e.GetString(h, 31550, 64);
        }
        internal static string cip()
        {
            return e.GetString(h, 29140, 20);
        }
        internal static string ciq()
        {
            return e.GetString(h, 28690, 32);
        }
        internal static string cir()
        {
            return e.GetString(h, 27442, 76);
        }
        internal static string cis()
        {
            return e.GetString(h, 8620, 56);
        }
        internal static string cit()
        {
            return e.GetString(h, 6686, 64);
        }
        internal static string ciu()
        {
            return e.GetString(h, 16824, 16);
        }
        internal static string civ()
        {
            return e.GetString(h, 29598, 48);
        }
        internal static string ciw()
        {
            return e.GetString(h, 28260, 30);
        }
        internal static string cix()
        {
            return e.GetString(h, 72126, 84);
        }
        internal static string ciy()
        {
            return e.GetString(h, 25044, 104);
        }
        internal static string ciz()
        {
            return e.GetString(h, 103890, 54);
        }
        internal static string cja()
        {
            return e.GetString(h, 70088, 96);
        }
        internal static string cjb()
        {
            return e.GetString(h, 17782, 42);
        }
        internal static string cjc()
        {
            return e.GetString(h, 3376, 56);
        }
        internal static string cjd()
        {
            return e.GetString(h, 14884, 40);
        }
        internal static string cje()
        {
            return e.GetString(h, 13790, 62);
        }
        internal static string cjf()
        {
            return e.GetString(h, 106496, 14);
        }
        internal static string cjg()
        {
            return e.GetString(h, 52974, 42);
        }
        internal static string cjh()
        {
            return e.GetString(h, 66244, 22);
        }
        internal static string cji()
        {
            return e.GetString(h, 12122, 32);
        }
        internal static string cjj()
        {
            return e.GetString(h, 10922, 40);
        }
        /// <summary>
        /// This accessor's 9276 + 54 and ckz's 9302 + 28 both give 9330.
        /// </summary>
        internal static string cjk()
        {
            return e.GetString(h, 9276, 54);
        }
        internal static string cjl()
        {
            return e.GetString(h, 65428, 78);
        }
        internal static string cjm()
        {
            return e.GetString(h, 5922, 100);
        }
        internal static string cjn()
        {
            return e.GetString(h, 2702, 56);
        }
        internal static string cjo()
        {
            return e.GetString(h, 63444, 52);
        }
        internal static string cjp()
        {
            return e.GetString(h, 92594, 40);
        }
        internal static string cjq()
        {
            return e.GetString(h, 91242, 42);
        }
        internal static string cjr()
        {
            return e.GetString(h, 88856, 18);
        }
        internal static string cjs()
        {
            return e.GetString(h, 88412, 86);
        }
        internal static string cjt()
        {
            return e.GetString(h, 62386, 16);
        }
        internal static string cju()
        {
            return e.GetString(h, 47036, 78);
        }
        internal static string cjv()
        {
            return e.GetString(h, 32250, 82);
        }
        internal static string cjw()
        {
            return e.GetString(h, 42786, 68);
        }
        internal static string cjx()
        {
            return e.GetString(h, 55986, 68);
        }
        internal static string cjy()
        {
            return e.GetString(h, 39418, 88);
        }
        internal static string cjz()
        {
            return e.GetString(h, 52192, 46);
        }
        internal static string cka()
        {
            return e.GetString(h, 50672, 62);
        }
        internal static string ckb()
        {
            return e.GetString(h, 59244, 44);
        }
        internal static string ckc()
        {
            return e.GetString(h, 57950, 66);
        }
        /// <summary>
        /// Shares 64384 with ckg, which passes 56. ckg's sum, 64384 + 56 = 64440, is cms's first
        /// number.
        /// </summary>
        internal static string ckd()
        {
            return e.GetString(h, 64384, 52);
        }
        internal static string cke()
        {
            return e.GetString(h, 6432, 14);
        }
        internal static string ckf()
        {
            return e.GetString(h, 21984, 18);
        }
        internal static string ckg()
        {
            return e.GetString(h, 64384, 56);
        }
        internal static string ckh()
        {
            return e.GetString(h, 62734, 82);
        }
        internal static string cki()
        {
            return e.GetString(h, 4804, 42);
        }
        internal static string ckj()
        {
            return e.GetString(h, 47684, 60);
        }
        internal static string ckk()
        {
            return e.GetString(h, 13378, 84);
        }
        internal static string ckl()
        {
            return e.GetString(h, 10884, 38);
        }
        internal static string ckm()
        {
            return e.GetString(h, 26314, 48);
        }
        /// <summary>
        /// This accessor's 23152 + 32 and cih's 23134 + 50 both come to 23184.
        /// </summary>
        internal static string ckn()
        {
            return e.GetString(h, 23152, 32);
        }
        internal static string cko()
        {
            return e.GetString(h, 24828, 40);
        }
        internal static string ckp()
        {
            return e.GetString(h, 95562, 86);
        }
        internal static string ckq()
        {
            return e.GetString(h, 14146, 62);
        }
        internal static string ckr()
        {
            return e.GetString(h, 19956, 74);
        }
        internal static string cks()
        {
            return e.GetString(h, 7648, 56);
        }
        internal static string ckt()
        {
            return e.GetString(h, 86002, 12);
        }
        internal static string cku()
        {
            return e.GetString(h, 85730, 46);
        }
        internal static string ckv()
        {
            return e.GetString(h, 84074, 68);
        }
        internal static string ckw()
        {
            return e.GetString(h, 58668, 76);
        }
        internal static string ckx()
        {
            return e.GetString(h, 91826, 38);
        }
        internal static string cky()
        {
            return e.GetString(h, 90790, 36);
        }
        internal static string ckz()
        {
            return e.GetString(h, 9302, 28);
        }
        internal static string cla()
        {
            return e.GetString(h, 100416, 60);
        }
        internal static string clb()
        {
            return e.GetString(h, 98824, 108);
        }
        internal static string clc()
        {
            return e.GetString(h, 73262, 82);
        }
        internal static string cld()
        {
            return e.GetString(h, 82660, 62);
        }
        internal static string cle()
        {
            return e.GetString(h, 89890, 42);
        }
        /// <summary>
        /// Shares the first number 20562 with byk. The second numbers are 58 here and 20 in byk.
        /// </summary>
        internal static string clf()
        {
            return e.GetString(h, 20562, 58);
        }
        internal static string clg()
        {
            return e.GetString(h, 84374, 62);
        }
        internal static string cny()
        {
            return e.GetString(h, 71022, 48);
        }
        internal static string clh()
        {
            return e.GetString(h, 29866, 48);
        }
        internal static string cli()
        {
            return e.GetString(h, 41064, 66);
        }
        internal static string clj()
        {
            return e.GetString(h, 75564, 30);
        }
        internal static string clk()
        {
            return e.GetString(h, 70018, 26);
        }
        internal static string cll()
        {
            return e.GetString(h, 62540, 42);
        }
        internal static string clm()
        {
            return e.GetString(h, 51152, 24);
        }
        /// <summary>
        /// Passes 196 as the second number. Its first number, 84572, equals cch's 84532 plus 40.
        /// </summary>
        internal static string cln()
        {
            return e.GetString(h, 84572, 196);
        }
        internal static string clo()
        {
            return e.GetString(h, 70520, 48);
        }
        internal static string clp()
        {
            return e.GetString(h, 59480, 32);
        }
        internal static string clq()
        {
            return e.GetString(h, 101914, 24);
        }
        internal static string clr()
        {
            return e.GetString(h, 79530, 94);
        }
        internal static string cls()
        {
            return e.GetString(h, 77296, 30);
        }
        internal static string clt()
        {
            return e.GetString(h, 106208, 40);
        }
        internal static string clu()
        {
            return e.GetString(h, 101066, 32);
        }
        /// <summary>
        /// clv and clw have first numbers 8 apart, 748 and 756. clv passes 4 and clw passes 26.
        /// </summary>
        internal static string clv()
        {
            return e.GetString(h, 748, 4);
        }
        internal static string clw()
        {
            return e.GetString(h, 756, 26);
        }
        internal static string clx()
        {
            return e.GetString(h, 99148, 28);
        }
        /// <summary>
        /// cly and clz both pass 142 as the second number. cly's first number, 6522, equals cid's
        /// 6512 plus 10.
        /// </summary>
        internal static string cly()
        {
            return e.GetString(h, 6522, 142);
        }
        internal static string clz()
        {
            return e.GetString(h, 1164, 142);
        }
        /// <summary>
        /// Shares 80934 with cmc, passing 138 where cmc passes 124. The sum 80934 + 138 = 81072 is
        /// bye's first number.
        /// </summary>
        internal static string cma()
        {
            return e.GetString(h, 80934, 138);
        }
        /// <summary>
        /// Passes 107184, the largest first number in this class. Its second number, 124, is also
        /// used by cmc.
        /// </summary>
        internal static string cmb()
        {
            return e.GetString(h, 107184, 124);
        }
        internal static string cmc()
        {
            return e.GetString(h, 80934, 124);
        }
        internal static string cmd()
        {
            return e.GetString(h, 25808, 106);
        }
        internal static string cme()
        {
            return e.GetString(h, 19150, 84);
        }
        internal static string cmf()
        {
            return e.GetString(h, 102766, 88);
        }
        internal static string cmg()
        {
            return e.GetString(h, 25434, 30);
        }
        /// <summary>
        /// cmg's 25434 and 25434 + 30 = 25464 both fall between this accessor's 25360 and 25360 +
        /// 112 = 25472.
        /// </summary>
        internal static string cmh()
        {
            return e.GetString(h, 25360, 112);
        }
        internal static string cmi()
        {
            return e.GetString(h, 35602, 18);
        }
        internal static string cmj()
        {
            return e.GetString(h, 34346, 38);
        }
        /// <summary>
        /// cmj's 34346 and 34346 + 38 = 34384 both lie between this accessor's 34272 and 34272 +
        /// 120 = 34392.
        /// </summary>
        internal static string cmk()
        {
            return e.GetString(h, 34272, 120);
        }
        internal static string cml()
        {
            return e.GetString(h, 53166, 24);
        }
        /// <summary>
        /// Its sum, 39674 + 34 = 39708, is the first number of ªҹ.
        /// </summary>
        internal static string cnz()
        {
            return e.GetString(h, 39674, 34);
        }
        internal static string cmm()
        {
            return e.GetString(h, 56054, 36);
        }
        internal static string cmn()
        {
            return e.GetString(h, 57238, 40);
        }
        internal static string cmo()
        {
            return e.GetString(h, 49392, 32);
        }
        internal static string cmp()
        {
            return e.GetString(h, 51206, 60);
        }
        internal static string cmq()
        {
            return e.GetString(h, 45390, 52);
        }
        internal static string cmr()
        {
            return e.GetString(h, 55504, 60);
        }
        internal static string cms()
        {
            return e.GetString(h, 64440, 62);
        }
        internal static string cmt()
        {
            return e.GetString(h, 65872, 60);
        }
        /// <summary>
        /// Like every accessor before it, this method has no parameters and no side effects of its
        /// own. It simply returns e.GetString for h, 67638 and 58.
        /// </summary>
        internal static string cmu()
        {
            return e.GetString(h, 67638, 58);
        }
    }
}
