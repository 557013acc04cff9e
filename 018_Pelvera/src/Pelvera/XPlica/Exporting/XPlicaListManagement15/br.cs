#pragma warning disable 1591

namespace Pelvera.XPlica.Exporting.XPlicaListManagement15
{
    
    internal sealed partial class br
    {
        internal static string sc() {
            return e.GetString(h, 270, 24);
        }
        internal static string sd() {
            return e.GetString(h, 77412, 28);
        }
        internal static string se() {
            return e.GetString(h, 76774, 32);
        }
        internal static string sf() {
            return e.GetString(h, 91068, 24);
        }
        internal static string sg() {
            return e.GetString(h, 90260, 36);
        }
        internal static string sh() {
            return e.GetString(h, 74484, 20);
        }
        internal static string si() {
            return e.GetString(h, 73814, 24);
        }
        internal static string sj() {
            return e.GetString(h, 72916, 32);
        }
        internal static string sk() {
            return e.GetString(h, 72368, 22);
        }
        internal static string sl() {
            return e.GetString(h, 71650, 24);
        }
        internal static string sm() {
            return e.GetString(h, 64058, 24);
        }
        internal static string sn() {
            return e.GetString(h, 318, 42);
        }
        /// <summary>
        /// 13852 plus 56 gives 13908, the first integer wo passes. 13908 plus wo's 20 gives 13928,
        /// the first integer agi passes. So so, wo and agi chain end to start, and moving any of
        /// these literals breaks that chain.
        /// </summary>
        internal static string so() {
            return e.GetString(h, 13852, 56);
        }
        internal static string sp() {
            return e.GetString(h, 9382, 8);
        }
        internal static string sq() {
            return e.GetString(h, 85776, 22);
        }
        /// <summary>
        /// The first integer 2908 equals zl's first integer 2898 plus zl's second, 10.
        /// </summary>
        internal static string sr() {
            return e.GetString(h, 2908, 6);
        }
        internal static string ss() {
            return e.GetString(h, 32964, 24);
        }
        /// <summary>
        /// 19448 plus 6 gives 19454, the first integer yr passes.
        /// </summary>
        internal static string st() {
            return e.GetString(h, 19448, 6);
        }
        internal static string su() {
            return e.GetString(h, 3026, 120);
        }
        internal static string sv() {
            return e.GetString(h, 90928, 118);
        }
        /// <summary>
        /// 13718 plus 28 gives 13746. abo's pair, 13734 plus 12, reaches the same sum, and abo's
        /// 13734 lies between 13718 and 13746.
        /// </summary>
        internal static string sw() {
            return e.GetString(h, 13718, 28);
        }
        internal static string sx() {
            return e.GetString(h, 36276, 24);
        }
        internal static string sy() {
            return e.GetString(h, 27048, 40);
        }
        /// <summary>
        /// 95064 plus 58 gives 95122, the first integer ahm passes.
        /// </summary>
        internal static string sz() {
            return e.GetString(h, 95064, 58);
        }
        internal static string ta() {
            return e.GetString(h, 39070, 38);
        }
        internal static string tb() {
            return e.GetString(h, 6066, 28);
        }
        internal static string tc() {
            return e.GetString(h, 41710, 8);
        }
        internal static string td() {
            return e.GetString(h, 37994, 8);
        }
        /// <summary>
        /// 37766 plus 22 gives 37788, the first integer vn passes.
        /// </summary>
        internal static string te() {
            return e.GetString(h, 37766, 22);
        }
        internal static string tf() {
            return e.GetString(h, 37188, 38);
        }
        /// <summary>
        /// Shares the first integer 33704 with yi. This method passes 16 as the second argument and
        /// yi passes 8.
        /// </summary>
        internal static string tg() {
            return e.GetString(h, 33704, 16);
        }
        internal static string th() {
            return e.GetString(h, 35866, 18);
        }
        internal static string ti() {
            return e.GetString(h, 7078, 36);
        }
        /// <summary>
        /// The first integer 76010 equals ahg's 75986 plus ahg's 24.
        /// </summary>
        internal static string tj() {
            return e.GetString(h, 76010, 72);
        }
        internal static string tk() {
            return e.GetString(h, 74066, 28);
        }
        /// <summary>
        /// The first integer 73406 equals ahj's 73344 plus 62. 73406 plus 72 gives 73478, the first
        /// integer acs passes, so ahj, tl and acs chain end to start.
        /// </summary>
        internal static string tl() {
            return e.GetString(h, 73406, 72);
        }
        /// <summary>
        /// 71578 plus 72 gives 71650, the first integer sl passes. sl's 71650 plus 24 gives 71674,
        /// the first integer ahl passes, so tm, sl and ahl chain end to start.
        /// </summary>
        internal static string tm() {
            return e.GetString(h, 71578, 72);
        }
        internal static string tn() {
            return e.GetString(h, 69764, 72);
        }
        /// <summary>
        /// Shares the first integer 67696 with tw. This method passes 60 and tw passes 44.
        /// </summary>
        internal static string to() {
            return e.GetString(h, 67696, 60);
        }
        internal static string tp() {
            return e.GetString(h, 65972, 72);
        }
        /// <summary>
        /// Three methods pass 7542 as the first integer: this one with 28, ug with 34 and uv with
        /// 44.
        /// </summary>
        internal static string tq() {
            return e.GetString(h, 7542, 28);
        }
        internal static string tr() {
            return e.GetString(h, 63314, 72);
        }
        /// <summary>
        /// Shares the first integer 45032 with uc, which passes 40 instead of 24. 45032 is also
        /// acm's 45020 plus 12 and agd's 45018 plus 14.
        /// </summary>
        internal static string ts() {
            return e.GetString(h, 45032, 24);
        }
        /// <summary>
        /// 60712 plus 72 gives 60784, the first integer agn passes. zy's first integer 60718 lies
        /// between 60712 and 60784.
        /// </summary>
        internal static string tt() {
            return e.GetString(h, 60712, 72);
        }
        internal static string tu() {
            return e.GetString(h, 58430, 66);
        }
        internal static string tv() {
            return e.GetString(h, 56818, 72);
        }
        internal static string tw() {
            return e.GetString(h, 67696, 44);
        }
        internal static string tx() {
            return e.GetString(h, 54480, 72);
        }
        internal static string ty() {
            return e.GetString(h, 52038, 64);
        }
        internal static string tz() {
            return e.GetString(h, 49912, 72);
        }
        internal static string ua() {
            return e.GetString(h, 48008, 30);
        }
        internal static string ub() {
            return e.GetString(h, 47224, 72);
        }
        internal static string uc() {
            return e.GetString(h, 45032, 40);
        }
        /// <summary>
        /// The first integer 44090 is un's 44018 plus 72. aab's first integer 44146 lies between
        /// 44090 and this method's sum, 44162.
        /// </summary>
        internal static string ud() {
            return e.GetString(h, 44090, 72);
        }
        internal static string ue() {
            return e.GetString(h, 42462, 54);
        }
        internal static string uf() {
            return e.GetString(h, 41186, 72);
        }
        internal static string ug() {
            return e.GetString(h, 7542, 34);
        }
        internal static string uh() {
            return e.GetString(h, 38610, 72);
        }
        internal static string ui() {
            return e.GetString(h, 36768, 102);
        }
        internal static string uj() {
            return e.GetString(h, 33908, 72);
        }
        internal static string uk() {
            return e.GetString(h, 86800, 54);
        }
        /// <summary>
        /// The first integer 30876 equals yl's 30754 plus 122. 30876 plus 72 gives 30948, which aat
        /// passes. aat's 30948 plus 142 gives 31090, which yt passes, so yl, ul, aat and yt chain
        /// end to start.
        /// </summary>
        internal static string ul() {
            return e.GetString(h, 30876, 72);
        }
        internal static string um() {
            return e.GetString(h, 28584, 80);
        }
        internal static string un() {
            return e.GetString(h, 44018, 72);
        }
        /// <summary>
        /// 23732 plus 100 gives 23832, the first integer vv passes.
        /// </summary>
        internal static string uo() {
            return e.GetString(h, 23732, 100);
        }
        /// <summary>
        /// 20446 plus 72 gives 20518, the first integer abn passes.
        /// </summary>
        internal static string up() {
            return e.GetString(h, 20446, 72);
        }
        /// <summary>
        /// 18320 plus 88 gives 18408, the first integer ya passes.
        /// </summary>
        internal static string uq() {
            return e.GetString(h, 18320, 88);
        }
        /// <summary>
        /// 15708 plus 72 gives 15780, the first integer xc passes.
        /// </summary>
        internal static string ur() {
            return e.GetString(h, 15708, 72);
        }
        internal static string us() {
            return e.GetString(h, 13566, 58);
        }
        /// <summary>
        /// 12294 plus 72 gives 12366, the first integer aem passes. aem's sum, 12366 plus 34, is
        /// 12400, the same sum aga reaches with 12384 plus 16.
        /// </summary>
        internal static string ut() {
            return e.GetString(h, 12294, 72);
        }
        internal static string uu() {
            return e.GetString(h, 10040, 72);
        }
        internal static string uv() {
            return e.GetString(h, 7542, 44);
        }
        /// <summary>
        /// 6360 plus 72 gives 6432, the first integer wx passes.
        /// </summary>
        internal static string uw() {
            return e.GetString(h, 6360, 72);
        }
        internal static string ux() {
            return e.GetString(h, 3744, 46);
        }
        /// <summary>
        /// 2532 plus 22 gives 2554, the first integer aht passes.
        /// </summary>
        internal static string uy() {
            return e.GetString(h, 2532, 22);
        }
        internal static string uz() {
            return e.GetString(h, 1740, 72);
        }
        internal static string va() {
            return e.GetString(h, 107012, 18);
        }
        internal static string vb() {
            return e.GetString(h, 106644, 34);
        }
        /// <summary>
        /// 106072 plus 46 gives 106118, the first integer aib passes.
        /// </summary>
        internal static string vc() {
            return e.GetString(h, 106072, 46);
        }
        internal static string vd() {
            return e.GetString(h, 104434, 52);
        }
        internal static string ve() {
            return e.GetString(h, 14528, 42);
        }
        internal static string vf() {
            return e.GetString(h, 102178, 72);
        }
        internal static string vg() {
            return e.GetString(h, 100276, 24);
        }
        internal static string vh() {
            return e.GetString(h, 99540, 72);
        }
        internal static string vi() {
            return e.GetString(h, 8316, 32);
        }
        internal static string vj() {
            return e.GetString(h, 78006, 88);
        }
        /// <summary>
        /// The second integer, 196, is one of the larger counts in this part. 82844 plus 196 gives
        /// 83040, the first integer aas passes.
        /// </summary>
        internal static string vk() {
            return e.GetString(h, 82844, 196);
        }
        internal static string vl() {
            return e.GetString(h, 103604, 90);
        }
        internal static string vm() {
            return e.GetString(h, 86312, 50);
        }
        internal static string vn() {
            return e.GetString(h, 37788, 8);
        }
        internal static string vo() {
            return e.GetString(h, 96286, 6);
        }
        internal static string vp() {
            return e.GetString(h, 87594, 20);
        }
        /// <summary>
        /// 20970 plus 32 gives 21002. vt's 20984 plus 18 also gives 21002, and vt's first integer
        /// lies between 20970 and 21002.
        /// </summary>
        internal static string vq() {
            return e.GetString(h, 20970, 32);
        }
        /// <summary>
        /// Shares the first integer 14104 with acw. This method passes 18 and acw passes 42.
        /// </summary>
        internal static string vr() {
            return e.GetString(h, 14104, 18);
        }
        internal static string vs() {
            return e.GetString(h, 107694, 20);
        }
        internal static string vt() {
            return e.GetString(h, 20984, 18);
        }
        /// <summary>
        /// The first integer 19354 lies between ye's 19350 and ye's sum, 19370. ye's 19350 itself
        /// equals adg's 19336 plus 14.
        /// </summary>
        internal static string vu() {
            return e.GetString(h, 19354, 4);
        }
        internal static string vv() {
            return e.GetString(h, 23832, 6);
        }
        internal static string vw() {
            return e.GetString(h, 89698, 34);
        }
        /// <summary>
        /// The first integer 92240 equals acc's 92196 plus 44.
        /// </summary>
        internal static string vx() {
            return e.GetString(h, 92240, 94);
        }
        internal static string vy() {
            return e.GetString(h, 92950, 6);
        }
        internal static string vz() {
            return e.GetString(h, 92634, 6);
        }
        internal static string wa() {
            return e.GetString(h, 92498, 6);
        }
        /// <summary>
        /// The first integer 92474 equals acl's 92460 plus 14.
        /// </summary>
        internal static string wb() {
            return e.GetString(h, 92474, 6);
        }
        internal static string wc() {
            return e.GetString(h, 100396, 20);
        }
        internal static string wd() {
            return e.GetString(h, 99790, 20);
        }
        internal static string we() {
            return e.GetString(h, 99282, 18);
        }
        internal static string wg() {
            return e.GetString(h, 13216, 26);
        }
        internal static string wh() {
            return e.GetString(h, 98102, 26);
        }
        internal static string wi() {
            return e.GetString(h, 97464, 24);
        }
        internal static string wj() {
            return e.GetString(h, 96656, 22);
        }
        internal static string wk() {
            return e.GetString(h, 96156, 22);
        }
        internal static string wl() {
            return e.GetString(h, 95420, 20);
        }
        internal static string wm() {
            return e.GetString(h, 38330, 18);
        }
        /// <summary>
        /// The first integer 59884 equals zn's 59854 plus 30.
        /// </summary>
        internal static string wn() {
            return e.GetString(h, 59884, 20);
        }
        internal static string wo() {
            return e.GetString(h, 13908, 20);
        }
        internal static string wp() {
            return e.GetString(h, 94988, 20);
        }
        /// <summary>
        /// The first integer 94710 equals yo's 94678 plus 32.
        /// </summary>
        internal static string wq() {
            return e.GetString(h, 94710, 30);
        }
        internal static string wr() {
            return e.GetString(h, 12190, 26);
        }
        /// <summary>
        /// 11206 plus 30 gives 11236, the first integer both aea and agx pass.
        /// </summary>
        internal static string ws() {
            return e.GetString(h, 11206, 30);
        }
        internal static string wt() {
            return e.GetString(h, 10138, 28);
        }
        internal static string wu() {
            return e.GetString(h, 9164, 24);
        }
        /// <summary>
        /// 8280 plus 36 gives 8316, the first integer vi passes.
        /// </summary>
        internal static string wv() {
            return e.GetString(h, 8280, 36);
        }
        internal static string ww() {
            return e.GetString(h, 6976, 24);
        }
        internal static string wx() {
            return e.GetString(h, 6432, 46);
        }
        internal static string wy() {
            return e.GetString(h, 4606, 32);
        }
        internal static string wz() {
            return e.GetString(h, 3542, 46);
        }
        internal static string xa() {
            return e.GetString(h, 93832, 16);
        }
        internal static string xb() {
            return e.GetString(h, 93430, 8);
        }
        internal static string xc() {
            return e.GetString(h, 15780, 22);
        }
        /// <summary>
        /// 13224 plus 18 gives 13242, the same sum wg reaches with 13216 plus 26.
        /// </summary>
        internal static string xd() {
            return e.GetString(h, 13224, 18);
        }
        internal static string xe() {
            return e.GetString(h, 34164, 60);
        }
        internal static string xf() {
            return e.GetString(h, 7998, 18);
        }
        internal static string cng() {
            return e.GetString(h, 26136, 12);
        }
        internal static string xg() {
            return e.GetString(h, 12662, 22);
        }
        internal static string xh() {
            return e.GetString(h, 2030, 30);
        }
        internal static string xi() {
            return e.GetString(h, 37290, 8);
        }
        /// <summary>
        /// The first integer 2280 equals xy's 2272 plus 8.
        /// </summary>
        internal static string xj() {
            return e.GetString(h, 2280, 2);
        }
        /// <summary>
        /// Shares the first integer 856 with zg. This method passes 308 and zg passes 2. At 308,
        /// this is among the largest second integers here.
        /// </summary>
        internal static string xk() {
            return e.GetString(h, 856, 308);
        }
        internal static string xl() {
            return e.GetString(h, 31424, 32);
        }
        internal static string xm() {
            return e.GetString(h, 73700, 30);
        }
        internal static string xn() {
            return e.GetString(h, 19078, 26);
        }
        internal static string xo() {
            return e.GetString(h, 17866, 40);
        }
        internal static string xp() {
            return e.GetString(h, 16360, 26);
        }
        internal static string xq() {
            return e.GetString(h, 65342, 50);
        }
        internal static string xr() {
            return e.GetString(h, 4726, 36);
        }
        internal static string xt() {
            return e.GetString(h, 3616, 50);
        }
        /// <summary>
        /// The only method here whose first integer is 0. abe passes 10 and 2, and their sum 12
        /// equals this method's second integer.
        /// </summary>
        internal static string xu() {
            return e.GetString(h, 0, 12);
        }
        internal static string xv() {
            return e.GetString(h, 6146, 14);
        }
        internal static string xw() {
            return e.GetString(h, 40122, 24);
        }
        internal static string xx() {
            return e.GetString(h, 5860, 12);
        }
        internal static string xy() {
            return e.GetString(h, 2272, 8);
        }
        /// <summary>
        /// 12208 plus 8 gives 12216, the same sum wr reaches with 12190 plus 26.
        /// </summary>
        internal static string xz() {
            return e.GetString(h, 12208, 8);
        }
        internal static string ya() {
            return e.GetString(h, 18408, 18);
        }
        internal static string yb() {
            return e.GetString(h, 40744, 46);
        }
        internal static string yc() {
            return e.GetString(h, 16046, 20);
        }
        internal static string yd() {
            return e.GetString(h, 19654, 18);
        }
        internal static string ye() {
            return e.GetString(h, 19350, 20);
        }
        internal static string yf() {
            return e.GetString(h, 21870, 78);
        }
        internal static string yg() {
            return e.GetString(h, 37622, 104);
        }
        internal static string yh() {
            return e.GetString(h, 25694, 114);
        }
        internal static string yi() {
            return e.GetString(h, 33704, 8);
        }
        internal static string yj() {
            return e.GetString(h, 32062, 44);
        }
        internal static string yk() {
            return e.GetString(h, 29424, 40);
        }
        internal static string yl() {
            return e.GetString(h, 30754, 122);
        }
        internal static string cnh() {
            return e.GetString(h, 35206, 114);
        }
        /// <summary>
        /// Passes 552, the largest second integer in this part. zz's first integer 53616 lies
        /// between 53312 and this method's sum, 53864.
        /// </summary>
        internal static string ym() {
            return e.GetString(h, 53312, 552);
        }
        internal static string yn() {
            return e.GetString(h, 73868, 24);
        }
        internal static string yo() {
            return e.GetString(h, 94678, 32);
        }
        internal static string yp() {
            return e.GetString(h, 71070, 30);
        }
        internal static string yq() {
            return e.GetString(h, 9092, 18);
        }
        internal static string yr() {
            return e.GetString(h, 19454, 14);
        }
        /// <summary>
        /// 62184 plus 16 gives 62200, the same sum zb reaches with 62172 plus 28.
        /// </summary>
        internal static string ys() {
            return e.GetString(h, 62184, 16);
        }
        internal static string yt() {
            return e.GetString(h, 31090, 16);
        }
        internal static string yu() {
            return e.GetString(h, 15862, 24);
        }
        internal static string yv() {
            return e.GetString(h, 15166, 18);
        }
        /// <summary>
        /// 14508 plus 20 gives 14528, the first integer ve passes.
        /// </summary>
        internal static string yw() {
            return e.GetString(h, 14508, 20);
        }
        /// <summary>
        /// The first integer 14036 equals ahc's 14028 plus 8.
        /// </summary>
        internal static string yx() {
            return e.GetString(h, 14036, 20);
        }
        internal static string yy() {
            return e.GetString(h, 7266, 14);
        }
        internal static string yz() {
            return e.GetString(h, 63718, 36);
        }
        internal static string za() {
            return e.GetString(h, 62702, 32);
        }
        internal static string zb() {
            return e.GetString(h, 62172, 28);
        }
        internal static string zc() {
            return e.GetString(h, 12456, 28);
        }
        internal static string zd() {
            return e.GetString(h, 11844, 28);
        }
        internal static string ze() {
            return e.GetString(h, 56206, 34);
        }
        internal static string zf() {
            return e.GetString(h, 54748, 34);
        }
        internal static string zg() {
            return e.GetString(h, 856, 2);
        }
        internal static string zh() {
            return e.GetString(h, 39158, 4);
        }
        internal static string zi() {
            return e.GetString(h, 101566, 10);
        }
        internal static string zj() {
            return e.GetString(h, 57690, 60);
        }
        internal static string zk() {
            return e.GetString(h, 45332, 58);
        }
        internal static string zl() {
            return e.GetString(h, 2898, 10);
        }
        internal static string zm() {
            return e.GetString(h, 75100, 20);
        }
        internal static string zn() {
            return e.GetString(h, 59854, 30);
        }
        internal static string zo() {
            return e.GetString(h, 57934, 16);
        }
        /// <summary>
        /// Shares the first integer 58792 with aae. This method passes 28 and aae passes 16.
        /// </summary>
        internal static string zp() {
            return e.GetString(h, 58792, 28);
        }
        internal static string zq() {
            return e.GetString(h, 61342, 42);
        }
        internal static string zr() {
            return e.GetString(h, 93734, 50);
        }
        internal static string zs() {
            return e.GetString(h, 91632, 32);
        }
        internal static string zt() {
            return e.GetString(h, 69598, 24);
        }
        internal static string zu() {
            return e.GetString(h, 89872, 18);
        }
        internal static string zv() {
            return e.GetString(h, 68262, 28);
        }
        internal static string zw() {
            return e.GetString(h, 88652, 28);
        }
        internal static string zx() {
            return e.GetString(h, 66464, 36);
        }
        internal static string zy() {
            return e.GetString(h, 60718, 4);
        }
        internal static string zz() {
            return e.GetString(h, 53616, 4);
        }
        internal static string aaa() {
            return e.GetString(h, 62606, 6);
        }
        internal static string aab() {
            return e.GetString(h, 44146, 6);
        }
        internal static string aac() {
            return e.GetString(h, 62402, 8);
        }
        /// <summary>
        /// Shares the first integer 1856 with adt. This method passes 2 and adt passes 4.
        /// </summary>
        internal static string aad() {
            return e.GetString(h, 1856, 2);
        }
        internal static string aae() {
            return e.GetString(h, 58792, 16);
        }
        internal static string aaf() {
            return e.GetString(h, 78562, 16);
        }
        /// <summary>
        /// The first integer 78556 equals ahq's 78530 plus 26. aaf's 78562 plus 16 gives 78578, and
        /// both numbers lie between 78556 and this method's sum, 78590.
        /// </summary>
        internal static string aag() {
            return e.GetString(h, 78556, 34);
        }
        /// <summary>
        /// 16162 plus 114 gives 16276, the first integer adq passes. The pairs passed by aai, aaj,
        /// aao and aap all fall between 16162 and 16276. Their first integers are 16172, 16180,
        /// 16190 and 16206, and their sums are 16176, 16186, 16202 and 16224.
        /// </summary>
        internal static string aah() {
            return e.GetString(h, 16162, 114);
        }
        internal static string aai() {
            return e.GetString(h, 16172, 4);
        }
        internal static string aaj() {
            return e.GetString(h, 16180, 6);
        }
        internal static string aak() {
            return e.GetString(h, 82092, 4);
        }
        internal static string aal() {
            return e.GetString(h, 103236, 6);
        }
        internal static string aam() {
            return e.GetString(h, 81924, 4);
        }
        internal static string aan() {
            return e.GetString(h, 81738, 6);
        }
        internal static string aao() {
            return e.GetString(h, 16190, 12);
        }
        internal static string aap() {
            return e.GetString(h, 16206, 18);
        }
        internal static string aaq() {
            return e.GetString(h, 80822, 20);
        }
        internal static string aar() {
            return e.GetString(h, 80018, 34);
        }
        internal static string aas() {
            return e.GetString(h, 83040, 20);
        }
        internal static string aat() {
            return e.GetString(h, 30948, 142);
        }
        internal static string aau() {
            return e.GetString(h, 54658, 16);
        }
        internal static string aav() {
            return e.GetString(h, 85260, 32);
        }
        internal static string aaw() {
            return e.GetString(h, 44890, 8);
        }
        internal static string aax() {
            return e.GetString(h, 83792, 18);
        }
        internal static string aay() {
            return e.GetString(h, 1520, 8);
        }
        internal static string aaz() {
            return e.GetString(h, 740, 6);
        }
        internal static string aba() {
            return e.GetString(h, 83308, 16);
        }
        internal static string abb() {
            return e.GetString(h, 14, 2);
        }
        internal static string abc() {
            return e.GetString(h, 18726, 4);
        }
        internal static string abd() {
            return e.GetString(h, 49074, 6);
        }
        internal static string abe() {
            return e.GetString(h, 10, 2);
        }
        internal static string abf() {
            return e.GetString(h, 16, 2);
        }
        internal static string abg() {
            return e.GetString(h, 118, 4);
        }
        internal static string abh() {
            return e.GetString(h, 86, 2);
        }
        internal static string abi() {
            return e.GetString(h, 388, 4);
        }
        internal static string abj() {
            return e.GetString(h, 48912, 10);
        }
        internal static string abk() {
            return e.GetString(h, 41816, 14);
        }
        internal static string abl() {
            return e.GetString(h, 466, 2);
        }
        /// <summary>
        /// Shares the first integer 1494 with aha. This method passes 8 and aha passes 20.
        /// </summary>
        internal static string abm() {
            return e.GetString(h, 1494, 8);
        }
        internal static string abn() {
            return e.GetString(h, 20518, 18);
        }
        internal static string abo() {
            return e.GetString(h, 13734, 12);
        }
        internal static string abp() {
            return e.GetString(h, 99832, 24);
        }
        internal static string abq() {
            return e.GetString(h, 4962, 26);
        }
        internal static string abr() {
            return e.GetString(h, 1720, 2);
        }
        internal static string abs() {
            return e.GetString(h, 384, 2);
        }
        internal static string abt() {
            return e.GetString(h, 4090, 24);
        }
        internal static string abu() {
            return e.GetString(h, 30492, 30);
        }
        internal static string abv() {
            return e.GetString(h, 4034, 54);
        }
        internal static string abw() {
            return e.GetString(h, 19404, 18);
        }
        internal static string abx() {
            return e.GetString(h, 17734, 22);
        }
        internal static string aby() {
            return e.GetString(h, 16102, 34);
        }
        /// <summary>
        /// Shares the first integer 1942 with acj, which passes 14. 1942 plus 24 gives 1966, the
        /// same sum aer reaches with 1928 plus 38.
        /// </summary>
        internal static string abz() {
            return e.GetString(h, 1942, 24);
        }
        internal static string aca() {
            return e.GetString(h, 91578, 28);
        }
        /// <summary>
        /// Shares the first integer 3182 with ack. This method passes 26 and ack passes 16.
        /// </summary>
        internal static string acb() {
            return e.GetString(h, 3182, 26);
        }
        internal static string acc() {
            return e.GetString(h, 92196, 44);
        }
        internal static string acd() {
            return e.GetString(h, 42310, 38);
        }
        internal static string ace() {
            return e.GetString(h, 95354, 46);
        }
        internal static string acf() {
            return e.GetString(h, 13048, 20);
        }
        internal static string acg() {
            return e.GetString(h, 8860, 22);
        }
        internal static string ach() {
            return e.GetString(h, 44934, 22);
        }
        internal static string aci() {
            return e.GetString(h, 1306, 10);
        }
        internal static string acj() {
            return e.GetString(h, 1942, 14);
        }
        internal static string ack() {
            return e.GetString(h, 3182, 16);
        }
        internal static string acl() {
            return e.GetString(h, 92460, 14);
        }
        internal static string acm() {
            return e.GetString(h, 45020, 12);
        }
        internal static string acn() {
            return e.GetString(h, 30130, 12);
        }
        internal static string aco() {
            return e.GetString(h, 90424, 38);
        }
        internal static string acp() {
            return e.GetString(h, 46002, 30);
        }
        internal static string acq() {
            return e.GetString(h, 93608, 34);
        }
        /// <summary>
        /// 47974 plus 34 gives 48008, the first integer ua passes.
        /// </summary>
        internal static string acr() {
            return e.GetString(h, 47974, 34);
        }
        internal static string acs() {
            return e.GetString(h, 73478, 30);
        }
        /// <summary>
        /// 12822 plus 10 gives 12832, the same sum acu reaches with 12820 plus 12.
        /// </summary>
        internal static string act() {
            return e.GetString(h, 12822, 10);
        }
        internal static string acu() {
            return e.GetString(h, 12820, 12);
        }
        /// <summary>
        /// The first integer 91664 equals zs's 91632 plus 32.
        /// </summary>
        internal static string acv() {
            return e.GetString(h, 91664, 40);
        }
        internal static string acw() {
            return e.GetString(h, 14104, 42);
        }
        internal static string acx() {
            return e.GetString(h, 101426, 14);
        }
        internal static string acy() {
            return e.GetString(h, 31728, 22);
        }
        internal static string acz() {
            return e.GetString(h, 98, 2);
        }
        internal static string ada() {
            return e.GetString(h, 13698, 2);
        }
        /// <summary>
        /// Shares the first integer 32416 with afk. This method passes 12 and afk passes 10.
        /// </summary>
        internal static string adb() {
            return e.GetString(h, 32416, 12);
        }
        internal static string adc() {
            return e.GetString(h, 63222, 8);
        }
        internal static string ade() {
            return e.GetString(h, 94484, 34);
        }
        internal static string adf() {
            return e.GetString(h, 98266, 40);
        }
        internal static string adg() {
            return e.GetString(h, 19336, 14);
        }
        /// <summary>
        /// 18476 plus 12 gives 18488. adi's 18480 plus 4 gives 18484, and both numbers lie between
        /// 18476 and 18488.
        /// </summary>
        internal static string adh() {
            return e.GetString(h, 18476, 12);
        }
        internal static string adi() {
            return e.GetString(h, 18480, 4);
        }
        internal static string adj() {
            return e.GetString(h, 8606, 4);
        }
        internal static string adk() {
            return e.GetString(h, 99176, 32);
        }
        internal static string adl() {
            return e.GetString(h, 44010, 8);
        }
        /// <summary>
        /// Shares the first integer 49984 with adn. This method passes 22 and adn passes 32.
        /// </summary>
        internal static string adm() {
            return e.GetString(h, 49984, 22);
        }
        internal static string adn() {
            return e.GetString(h, 49984, 32);
        }
        internal static string ado() {
            return e.GetString(h, 104150, 30);
        }
        internal static string adp() {
            return e.GetString(h, 49192, 62);
        }
        internal static string adq() {
            return e.GetString(h, 16276, 44);
        }
        internal static string adr() {
            return e.GetString(h, 59006, 30);
        }
        internal static string ads() {
            return e.GetString(h, 58054, 50);
        }
        internal static string adt() {
            return e.GetString(h, 1856, 4);
        }
        internal static string adu() {
            return e.GetString(h, 105794, 48);
        }
        /// <summary>
        /// Shares the first integer 39506 with afo. This method passes 34 and afo passes 30.
        /// </summary>
        internal static string adv() {
            return e.GetString(h, 39506, 34);
        }
        internal static string adw() {
            return e.GetString(h, 38940, 18);
        }
        internal static string adx() {
            return e.GetString(h, 38210, 68);
        }
        /// <summary>
        /// Shares the first integer 24080 with agw. This method passes 8 and agw passes 6.
        /// </summary>
        internal static string ady() {
            return e.GetString(h, 24080, 8);
        }
        internal static string adz() {
            return e.GetString(h, 36162, 64);
        }
        /// <summary>
        /// Shares the first integer 11236 with agx. The two second integers differ by only 2: 118
        /// here and 120 in agx.
        /// </summary>
        internal static string aea() {
            return e.GetString(h, 11236, 118);
        }
        internal static string aeb() {
            return e.GetString(h, 103072, 58);
        }
        internal static string aec() {
            return e.GetString(h, 95216, 62);
        }
        internal static string aed() {
            return e.GetString(h, 101866, 48);
        }
        internal static string aee() {
            return e.GetString(h, 106732, 28);
        }
        internal static string aef() {
            return e.GetString(h, 106312, 22);
        }
        internal static string aeg() {
            return e.GetString(h, 34392, 182);
        }
        internal static string aeh() {
            return e.GetString(h, 1686, 18);
        }
        internal static string aei() {
            return e.GetString(h, 782, 26);
        }
        internal static string aej() {
            return e.GetString(h, 27914, 32);
        }
        internal static string aek() {
            return e.GetString(h, 2994, 24);
        }
        internal static string ael() {
            return e.GetString(h, 12894, 22);
        }
        internal static string aem() {
            return e.GetString(h, 12366, 34);
        }
        internal static string aen() {
            return e.GetString(h, 11392, 30);
        }
        internal static string aeo() {
            return e.GetString(h, 72420, 34);
        }
        internal static string aep() {
            return e.GetString(h, 10304, 24);
        }
        internal static string aeq() {
            return e.GetString(h, 6884, 22);
        }
        internal static string aer() {
            return e.GetString(h, 1928, 38);
        }
        /// <summary>
        /// 102932 plus 40 gives 102972, the first integer aig passes.
        /// </summary>
        internal static string aes() {
            return e.GetString(h, 102932, 40);
        }
        internal static string aet() {
            return e.GetString(h, 22480, 34);
        }
        internal static string aeu() {
            return e.GetString(h, 70254, 36);
        }
        internal static string aev() {
            return e.GetString(h, 26758, 38);
        }
        internal static string aew() {
            return e.GetString(h, 69520, 30);
        }
        internal static string aex() {
            return e.GetString(h, 8714, 44);
        }
        internal static string aey() {
            return e.GetString(h, 77582, 32);
        }
        internal static string aez() {
            return e.GetString(h, 14256, 54);
        }
        internal static string afa() {
            return e.GetString(h, 27146, 16);
        }
        internal static string afb() {
            return e.GetString(h, 26668, 34);
        }
        internal static string afc() {
            return e.GetString(h, 76630, 26);
        }
        internal static string afd() {
            return e.GetString(h, 24292, 16);
        }
        /// <summary>
        /// Shares the first integer 17562 with afh. This method passes 48 and afh passes 76.
        /// </summary>
        internal static string afe() {
            return e.GetString(h, 17562, 48);
        }
        internal static string aff() {
            return e.GetString(h, 22312, 78);
        }
        internal static string afg() {
            return e.GetString(h, 19780, 72);
        }
        internal static string afh() {
            return e.GetString(h, 17562, 76);
        }
        internal static string afi() {
            return e.GetString(h, 15414, 42);
        }
        internal static string afj() {
            return e.GetString(h, 32332, 72);
        }
        internal static string afk() {
            return e.GetString(h, 32416, 10);
        }
        internal static string cni() {
            return e.GetString(h, 6934, 6);
        }
        internal static string afl() {
            return e.GetString(h, 30272, 20);
        }
        internal static string afm() {
            return e.GetString(h, 79796, 78);
        }
        internal static string afn() {
            return e.GetString(h, 33356, 46);
        }
        internal static string afo() {
            return e.GetString(h, 39506, 30);
        }
        internal static string afp() {
            return e.GetString(h, 34658, 42);
        }
        internal static string afq() {
            return e.GetString(h, 79686, 18);
        }
        /// <summary>
        /// 43996 plus 14 gives 44010, the first integer adl passes. 44010 plus adl's 8 gives 44018,
        /// which un passes. 44018 plus un's 72 gives 44090, which ud passes, so afr, adl, un and ud
        /// chain end to start.
        /// </summary>
        internal static string afr() {
            return e.GetString(h, 43996, 14);
        }
        /// <summary>
        /// The first integer 41258 equals uf's 41186 plus 72.
        /// </summary>
        internal static string afs() {
            return e.GetString(h, 41258, 16);
        }
        internal static string aft() {
            return e.GetString(h, 43082, 24);
        }
        internal static string afu() {
            return e.GetString(h, 78266, 72);
        }
        internal static string afv() {
            return e.GetString(h, 64258, 68);
        }
        internal static string afw() {
            return e.GetString(h, 69208, 40);
        }
        internal static string afx() {
            return e.GetString(h, 41296, 40);
        }
        internal static string afy() {
            return e.GetString(h, 47518, 14);
        }
        internal static string afz() {
            return e.GetString(h, 46848, 16);
        }
        internal static string aga() {
            return e.GetString(h, 12384, 16);
        }
        internal static string agb() {
            return e.GetString(h, 46310, 14);
        }
        internal static string agc() {
            return e.GetString(h, 45466, 14);
        }
        internal static string agd() {
            return e.GetString(h, 45018, 14);
        }
        internal static string age() {
            return e.GetString(h, 44500, 18);
        }
        internal static string agf() {
            return e.GetString(h, 44214, 18);
        }
        internal static string agg() {
            return e.GetString(h, 70998, 24);
        }
        internal static string agh() {
            return e.GetString(h, 53092, 74);
        }
        internal static string agi() {
            return e.GetString(h, 13928, 58);
        }
        internal static string agj() {
            return e.GetString(h, 55102, 56);
        }
        internal static string agk() {
            return e.GetString(h, 57180, 58);
        }
        internal static string agl() {
            return e.GetString(h, 59652, 16);
        }
        internal static string agm() {
            return e.GetString(h, 3220, 2);
        }
        internal static string agn() {
            return e.GetString(h, 60784, 34);
        }
        internal static string ago() {
            return e.GetString(h, 14460, 16);
        }
        internal static string agp() {
            return e.GetString(h, 36038, 12);
        }
        /// <summary>
        /// The first integer 66500 equals zx's 66464 plus 36.
        /// </summary>
        internal static string cnj() {
            return e.GetString(h, 66500, 22);
        }
        internal static string agq() {
            return e.GetString(h, 83578, 22);
        }
        internal static string agr() {
            return e.GetString(h, 65856, 16);
        }
        internal static string ags() {
            return e.GetString(h, 54908, 10);
        }
        internal static string agt() {
            return e.GetString(h, 83386, 24);
        }
        /// <summary>
        /// Shares the first integer 65216 with agy. This method passes 100 and agy passes 52.
        /// </summary>
        internal static string agu() {
            return e.GetString(h, 65216, 100);
        }
        internal static string agv() {
            return e.GetString(h, 8460, 68);
        }
        internal static string agw() {
            return e.GetString(h, 24080, 6);
        }
        internal static string agx() {
            return e.GetString(h, 11236, 120);
        }
        internal static string agy() {
            return e.GetString(h, 65216, 52);
        }
        internal static string agz() {
            return e.GetString(h, 68570, 66);
        }
        internal static string aha() {
            return e.GetString(h, 1494, 20);
        }
        internal static string ahb() {
            return e.GetString(h, 48314, 34);
        }
        internal static string ahc() {
            return e.GetString(h, 14028, 8);
        }
        internal static string ahd() {
            return e.GetString(h, 49772, 32);
        }
        internal static string ahe() {
            return e.GetString(h, 15066, 12);
        }
        /// <summary>
        /// 76744 plus 30 gives 76774, the first integer se passes.
        /// </summary>
        internal static string ahf() {
            return e.GetString(h, 76744, 30);
        }
        internal static string ahg() {
            return e.GetString(h, 75986, 24);
        }
        internal static string ahh() {
            return e.GetString(h, 75420, 42);
        }
        /// <summary>
        /// Shares the first integer 73344 with ahj. This method passes 30 and ahj passes 62. Only
        /// ahj's sum, 73406, lines up with tl.
        /// </summary>
        internal static string ahi() {
            return e.GetString(h, 73344, 30);
        }
        internal static string ahj() {
            return e.GetString(h, 73344, 62);
        }
        internal static string ahk() {
            return e.GetString(h, 65534, 30);
        }
        internal static string ahl() {
            return e.GetString(h, 71674, 28);
        }
        internal static string ahm() {
            return e.GetString(h, 95122, 34);
        }
        internal static string ahn() {
            return e.GetString(h, 70210, 30);
        }
        internal static string aho() {
            return e.GetString(h, 80464, 44);
        }
        internal static string ahp() {
            return e.GetString(h, 79040, 22);
        }
        internal static string ahq() {
            return e.GetString(h, 78530, 26);
        }
        internal static string ahr() {
            return e.GetString(h, 102522, 40);
        }
        internal static string ahs() {
            return e.GetString(h, 41564, 20);
        }
        internal static string aht() {
            return e.GetString(h, 2554, 20);
        }
        internal static string ahu() {
            return e.GetString(h, 42158, 24);
        }
        internal static string ahv() {
            return e.GetString(h, 61554, 14);
        }
        internal static string ahw() {
            return e.GetString(h, 32162, 22);
        }
        internal static string ahx() {
            return e.GetString(h, 98932, 36);
        }
        internal static string ahy() {
            return e.GetString(h, 107452, 18);
        }
        internal static string ahz() {
            return e.GetString(h, 106910, 20);
        }
        internal static string aia() {
            return e.GetString(h, 106542, 26);
        }
        internal static string aib() {
            return e.GetString(h, 106118, 22);
        }
        internal static string aic() {
            return e.GetString(h, 105416, 20);
        }
        internal static string aid() {
            return e.GetString(h, 104628, 22);
        }
        internal static string aie() {
            return e.GetString(h, 27214, 14);
        }
        internal static string aif() {
            return e.GetString(h, 103414, 16);
        }
        internal static string aig() {
            return e.GetString(h, 102972, 32);
        }
        internal static string aih() {
            return e.GetString(h, 102384, 22);
        }
        internal static string aii() {
            return e.GetString(h, 101540, 26);
        }
        /// <summary>
        /// Shares the first integer 2994 with aek. This method passes 14 and aek passes 24.
        /// </summary>
        internal static string aij() {
            return e.GetString(h, 2994, 14);
        }
        internal static string aik() {
            return e.GetString(h, 100746, 56);
        }
        /// <summary>
        /// 4958 plus 4 gives 4962, the first integer abq passes.
        /// </summary>
        internal static string ail() {
            return e.GetString(h, 4958, 4);
        }
    }
}
