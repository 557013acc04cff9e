/*
 * Static methods that take no arguments, each returning i.e.GetString(i.h, offset, count) for one
 * fixed offset and count, so callers name a method instead of repeating the two numbers. This
 * class holds no state and caches nothing, so every call makes a fresh GetString call and the
 * methods can be called in any order and any number of times. Many of the ranges share a start,
 * share an end, sit inside another method's range, or begin exactly where another ends. Editing
 * one method's numbers never moves the ranges of the methods that overlap or adjoin it, so
 * shifting a run means changing each of those methods by hand.
 */
namespace Pelvera.Dockit.AllList.Updating.ListManagement
{
    internal sealed partial class i
    {
        internal static string ku()
        {
            return i.e.GetString(i.h, 11334, 24);
        }

        internal static string kv()
        {
            return i.e.GetString(i.h, 22090, 4);
        }

        /// <summary>
        /// 21974 + 34 = 22008, which is where rk's range starts, and this range begins where mn's
        /// ends (21970 + 4 = 21974). So mn, kw and rk form one contiguous run.
        /// </summary>
        internal static string kw()
        {
            return i.e.GetString(i.h, 21974, 34);
        }

        internal static string kx()
        {
            return i.e.GetString(i.h, 18460, 26);
        }

        /// <summary>
        /// 17214 + 22 = 17236 is the end of this range and the start of tu's. re ends at 17214
        /// (17178 + 36), so re, ky and tu sit back to back.
        /// </summary>
        internal static string ky()
        {
            return i.e.GetString(i.h, 17214, 22);
        }

        /// <summary>
        /// Starts at 16608, where zx's range ends (16586 + 22). zx in turn starts where tq's ends
        /// (16514 + 72), so tq, zx and kz form one unbroken run.
        /// </summary>
        internal static string kz()
        {
            return i.e.GetString(i.h, 16608, 22);
        }

        internal static string la()
        {
            return i.e.GetString(i.h, 33590, 34);
        }

        internal static string lb()
        {
            return i.e.GetString(i.h, 16112, 48);
        }

        /// <summary>
        /// 30732 + 206 = 30938, the same end as li (30766 + 172), so li's range is the tail of this
        /// one. tk ends at 30732, where this range starts, and ws starts at 30938, where it ends.
        /// </summary>
        internal static string lc()
        {
            return i.e.GetString(i.h, 30732, 206);
        }

        /// <summary>
        /// Starts at 26626, the end of oi (26578 + 48), and oi starts where ou ends (26444 + 134).
        /// The three ranges run ou, oi, ld with no gaps, and ld ends at 26822.
        /// </summary>
        internal static string ld()
        {
            return i.e.GetString(i.h, 26626, 196);
        }

        /// <summary>
        /// Begins at 22148, where xr's range ends (22100 + 48).
        /// </summary>
        internal static string le()
        {
            return i.e.GetString(i.h, 22148, 72);
        }

        internal static string lf()
        {
            return i.e.GetString(i.h, 20966, 76);
        }

        /// <summary>
        /// 1374 + 24 = 1398 is also the end of nc (1330 + 68), so this range is the last 24
        /// positions of nc's range.
        /// </summary>
        internal static string lg()
        {
            return i.e.GetString(i.h, 1374, 24);
        }

        /// <summary>
        /// Lies wholly inside nm's range: nm covers 15848 to 15930, and this method covers 15890 to
        /// 15916.
        /// </summary>
        internal static string lh()
        {
            return i.e.GetString(i.h, 15890, 26);
        }

        /// <summary>
        /// Shares its end, 30938, with lc. Its offset is 34 past lc's and its count is 34 smaller
        /// (206 − 34 = 172), which is what keeps the two ends equal.
        /// </summary>
        internal static string li()
        {
            return i.e.GetString(i.h, 30766, 172);
        }

        /// <summary>
        /// Ends at 32342 + 62 = 32404, the start of ut. ut's end, 32426, is in turn the start of
        /// wr.
        /// </summary>
        internal static string lj()
        {
            return i.e.GetString(i.h, 32342, 62);
        }

        internal static string lk()
        {
            return i.e.GetString(i.h, 232, 28);
        }

        /// <summary>
        /// Ends at 11242, the same end as nx (11168 + 74), so this range is the last 30 positions
        /// of nx's range. rr then starts at 11242.
        /// </summary>
        internal static string ll()
        {
            return i.e.GetString(i.h, 11212, 30);
        }

        /// <summary>
        /// 3744 + 164 = 3908, the offset that aap passes.
        /// </summary>
        internal static string lm()
        {
            return i.e.GetString(i.h, 3744, 164);
        }

        /// <summary>
        /// Ends at 34544, the offset that ul passes.
        /// </summary>
        internal static string ln()
        {
            return i.e.GetString(i.h, 34494, 50);
        }

        /// <summary>
        /// 820 + 30 = 850, the offset that sq uses.
        /// </summary>
        internal static string lo()
        {
            return i.e.GetString(i.h, 820, 30);
        }

        /// <summary>
        /// Starts at 7070, where qf ends (6998 + 72). qf in turn starts where vo ends (6924 + 74).
        /// </summary>
        internal static string lp()
        {
            return i.e.GetString(i.h, 7070, 16);
        }

        internal static string lq()
        {
            return i.e.GetString(i.h, 6770, 16);
        }

        /// <summary>
        /// Covers 2314 to 2328, which lies between nb (2276 + 38 = 2314) and qp (starting at 2328).
        /// qr's range, 2276 + 116 = 2392, spans all three.
        /// </summary>
        internal static string lr()
        {
            return i.e.GetString(i.h, 2314, 14);
        }

        /// <summary>
        /// Sits inside qq's range, which covers 5154 to 5266; this method covers 5192 to 5202.
        /// </summary>
        internal static string ls()
        {
            return i.e.GetString(i.h, 5192, 10);
        }

        /// <summary>
        /// Starts at 5380, where abg ends (5358 + 22).
        /// </summary>
        internal static string lt()
        {
            return i.e.GetString(i.h, 5380, 18);
        }

        /// <summary>
        /// Runs from 4846 to 4920. yc (4820 + 26) ends where this range starts, and mz starts where
        /// it ends. The chain continues through vp, qg and vt to qq, each range starting at the
        /// previous one's end.
        /// </summary>
        internal static string lu()
        {
            return i.e.GetString(i.h, 4846, 74);
        }

        /// <summary>
        /// Starts at 13572, the end of ql (13540 + 32).
        /// </summary>
        internal static string lv()
        {
            return i.e.GetString(i.h, 13572, 48);
        }

        /// <summary>
        /// Shares offset 7174 with mo, which passes count 2, so mo's range is the first half of
        /// this one. ta (7126 + 48) ends at 7174, and pg starts at 7178, directly after this range.
        /// </summary>
        internal static string lw()
        {
            return i.e.GetString(i.h, 7174, 4);
        }

        /// <summary>
        /// 37544 + 216 = 37760, the start of aan, which ends at 37804, where tb starts.
        /// </summary>
        internal static string lx()
        {
            return i.e.GetString(i.h, 37544, 216);
        }

        internal static string ly()
        {
            return i.e.GetString(i.h, 8294, 56);
        }

        /// <summary>
        /// Ends at 12362 + 42 = 12404, where xx begins.
        /// </summary>
        internal static string lz()
        {
            return i.e.GetString(i.h, 12362, 42);
        }

        /// <summary>
        /// Same offset as rv, taking 22 of rv's 32 positions. rv's end, 1480, is where zo starts.
        /// </summary>
        internal static string ma()
        {
            return i.e.GetString(i.h, 1448, 22);
        }

        /// <summary>
        /// Part of a run in which each range starts where the previous one ends. It goes from nw at
        /// 39210 through qa, sb, oe, abb, ys, ti and aav to this one (39550 + 64 = 39614), then on
        /// through pf, sa and qk up to 39734.
        /// </summary>
        internal static string mb()
        {
            return i.e.GetString(i.h, 39550, 64);
        }

        /// <summary>
        /// 30038 + 12 = 30050 is where oj starts, and oj's end, 30120, is where wf starts.
        /// </summary>
        internal static string mc()
        {
            return i.e.GetString(i.h, 30038, 12);
        }

        /// <summary>
        /// Covers 4134 to 4298. tj's 4-position range at 4212 lies inside it, and rc starts at
        /// 4298, where this range ends.
        /// </summary>
        internal static string md()
        {
            return i.e.GetString(i.h, 4134, 164);
        }

        internal static string me()
        {
            return i.e.GetString(i.h, 19446, 104);
        }

        internal static string mf()
        {
            return i.e.GetString(i.h, 16994, 46);
        }

        /// <summary>
        /// mg, ol and aah run back to back from 25226 to 25516: 25226 + 30 = 25256, then + 100 =
        /// 25356, then + 160 = 25516.
        /// </summary>
        internal static string mg()
        {
            return i.e.GetString(i.h, 25226, 30);
        }

        /// <summary>
        /// Starts where xd ends (21132 + 30 = 21162) and ends at 21204, the offset ms passes.
        /// </summary>
        internal static string mh()
        {
            return i.e.GetString(i.h, 21162, 42);
        }

        /// <summary>
        /// Starts at 5830, the end of ru (5676 + 154).
        /// </summary>
        internal static string mi()
        {
            return i.e.GetString(i.h, 5830, 4);
        }

        internal static string mj()
        {
            return i.e.GetString(i.h, 3158, 2);
        }

        internal static string mk()
        {
            return i.e.GetString(i.h, 672, 2);
        }

        internal static string ml()
        {
            return i.e.GetString(i.h, 24364, 52);
        }

        internal static string mm()
        {
            return i.e.GetString(i.h, 3034, 18);
        }

        /// <summary>
        /// Ends at 21974, the start of kw's range.
        /// </summary>
        internal static string mn()
        {
            return i.e.GetString(i.h, 21970, 4);
        }

        /// <summary>
        /// The first 2 positions of lw's range at 7174.
        /// </summary>
        internal static string mo()
        {
            return i.e.GetString(i.h, 7174, 2);
        }

        internal static string mp()
        {
            return i.e.GetString(i.h, 28644, 56);
        }

        /// <summary>
        /// Starts at 27308, the end of wv (27276 + 32).
        /// </summary>
        internal static string mq()
        {
            return i.e.GetString(i.h, 27308, 12);
        }

        /// <summary>
        /// Starts where aab ends (21864 + 34 = 21898).
        /// </summary>
        internal static string mr()
        {
            return i.e.GetString(i.h, 21898, 36);
        }

        internal static string ms()
        {
            return i.e.GetString(i.h, 21204, 64);
        }

        /// <summary>
        /// Begins at 26992, the end of xz's 4-position range at 26988, and ends at 27038, where ok
        /// begins.
        /// </summary>
        internal static string mt()
        {
            return i.e.GetString(i.h, 26992, 46);
        }

        /// <summary>
        /// Opens a run of back-to-back ranges: 8826 + 78 = 8904 (zj), 8904 + 146 = 9050 (ny), 9050
        /// + 42 = 9092 (vq), 9092 + 40 = 9132 (qd).
        /// </summary>
        internal static string mu()
        {
            return i.e.GetString(i.h, 8826, 78);
        }

        /// <summary>
        /// Covers 2096 to 2136 and contains vg's range, 2122 to 2132.
        /// </summary>
        internal static string mv()
        {
            return i.e.GetString(i.h, 2096, 40);
        }

        /// <summary>
        /// Begins at 25160, where uk ends (25152 + 8).
        /// </summary>
        internal static string mw()
        {
            return i.e.GetString(i.h, 25160, 52);
        }

        /// <summary>
        /// Last of a chain that starts at aal: 7794 + 74 = 7868 (tl), 7868 + 36 = 7904 (xn), 7904 +
        /// 68 = 7972 (this one), ending at 8038.
        /// </summary>
        internal static string mx()
        {
            return i.e.GetString(i.h, 7972, 66);
        }

        /// <summary>
        /// Starts at 18768, where oo ends, and ends at 18814, where tr starts.
        /// </summary>
        internal static string my()
        {
            return i.e.GetString(i.h, 18768, 46);
        }

        internal static string mz()
        {
            return i.e.GetString(i.h, 4920, 72);
        }

        /// <summary>
        /// Ends at 3250, the same end as pr (3186 + 64). Its offset is 2 higher, so this range is
        /// pr's range without its first 2 positions.
        /// </summary>
        internal static string na()
        {
            return i.e.GetString(i.h, 3188, 62);
        }

        internal static string nb()
        {
            return i.e.GetString(i.h, 2276, 38);
        }

        internal static string nc()
        {
            return i.e.GetString(i.h, 1330, 68);
        }

        internal static string nd()
        {
            return i.e.GetString(i.h, 42780, 80);
        }

        /// <summary>
        /// Lies between ub (41238 + 12 = 41250) and yi (starting at 41262). th (41166 + 72) ends at
        /// 41238, so th, ub, ne and yi run back to back.
        /// </summary>
        internal static string ne()
        {
            return i.e.GetString(i.h, 41250, 12);
        }

        internal static string nf()
        {
            return i.e.GetString(i.h, 41004, 86);
        }

        /// <summary>
        /// Starts at 12306, where rq ends (12254 + 52).
        /// </summary>
        internal static string ng()
        {
            return i.e.GetString(i.h, 12306, 4);
        }

        internal static string nh()
        {
            return i.e.GetString(i.h, 39068, 36);
        }

        /// <summary>
        /// 38258 + 68 = 38326, the offset pd uses.
        /// </summary>
        internal static string ni()
        {
            return i.e.GetString(i.h, 38258, 68);
        }

        internal static string nj()
        {
            return i.e.GetString(i.h, 36440, 74);
        }

        /// <summary>
        /// nk, wo, sv and yy run back to back: 34886 + 64 = 34950, then + 32 = 34982, then + 50 =
        /// 35032.
        /// </summary>
        internal static string nk()
        {
            return i.e.GetString(i.h, 34886, 64);
        }

        /// <summary>
        /// Starts at 33444, the end of sl. sl starts at 33392, the end of yt (33346 + 46).
        /// </summary>
        internal static string nl()
        {
            return i.e.GetString(i.h, 33444, 70);
        }

        internal static string nm()
        {
            return i.e.GetString(i.h, 15848, 82);
        }

        /// <summary>
        /// Last of a run: zd (29814 + 60 = 29874), then xq (+ 36 = 29910), then uy (+ 16 = 29926),
        /// then this range.
        /// </summary>
        internal static string nn()
        {
            return i.e.GetString(i.h, 29926, 94);
        }

        /// <summary>
        /// Part of a run: sp (28252 + 116 = 28368), ro (+ 40 = 28408), no (+ 38 = 28446), tt (+ 24
        /// = 28470), vf (+ 24 = 28494), then wu.
        /// </summary>
        internal static string no()
        {
            return i.e.GetString(i.h, 28408, 38);
        }

        internal static string np()
        {
            return i.e.GetString(i.h, 20186, 28);
        }

        /// <summary>
        /// The last 4 positions of rx's range, which runs from 154 to 232.
        /// </summary>
        internal static string nq()
        {
            return i.e.GetString(i.h, 228, 4);
        }

        /// <summary>
        /// 19370 + 36 = 19406, the offset shared by va, vb and vc. zz and pq lead up to 19370
        /// without gaps.
        /// </summary>
        internal static string nr()
        {
            return i.e.GetString(i.h, 19370, 36);
        }

        /// <summary>
        /// Ends at 17556, where zw begins.
        /// </summary>
        internal static string ns()
        {
            return i.e.GetString(i.h, 17480, 76);
        }

        internal static string nt()
        {
            return i.e.GetString(i.h, 15780, 6);
        }

        internal static string nu()
        {
            return i.e.GetString(i.h, 15488, 72);
        }

        /// <summary>
        /// Lies between qy (13624 + 54 = 13678) and zs (starting at 13718).
        /// </summary>
        internal static string nv()
        {
            return i.e.GetString(i.h, 13678, 40);
        }

        internal static string nw()
        {
            return i.e.GetString(i.h, 39210, 78);
        }

        internal static string nx()
        {
            return i.e.GetString(i.h, 11168, 74);
        }

        internal static string ny()
        {
            return i.e.GetString(i.h, 9050, 42);
        }

        internal static string nz()
        {
            return i.e.GetString(i.h, 36324, 24);
        }

        /// <summary>
        /// Shares offset 17736 with ob, taking 34 of ob's 44 positions.
        /// </summary>
        internal static string oa()
        {
            return i.e.GetString(i.h, 17736, 34);
        }

        /// <summary>
        /// Ends at 17780, where oq starts. oq, so and wa follow back to back: 17780 + 118 = 17898,
        /// then + 30 = 17928.
        /// </summary>
        internal static string ob()
        {
            return i.e.GetString(i.h, 17736, 44);
        }

        /// <summary>
        /// Starts where xi ends (21310 + 36 = 21346).
        /// </summary>
        internal static string oc()
        {
            return i.e.GetString(i.h, 21346, 16);
        }

        /// <summary>
        /// 35676 + 120 = 35796, where aaw starts.
        /// </summary>
        internal static string od()
        {
            return i.e.GetString(i.h, 35676, 120);
        }

        internal static string oe()
        {
            return i.e.GetString(i.h, 39364, 6);
        }

        /// <summary>
        /// Ends at 18606, the start of xl's range.
        /// </summary>
        internal static string of()
        {
            return i.e.GetString(i.h, 18534, 72);
        }

        /// <summary>
        /// Starts at 31402, the end of xp (31366 + 36).
        /// </summary>
        internal static string og()
        {
            return i.e.GetString(i.h, 31402, 68);
        }

        /// <summary>
        /// Ends at 7436, the same end as zi (7314 + 122), so this range is the last 6 positions of
        /// zi's range.
        /// </summary>
        internal static string oh()
        {
            return i.e.GetString(i.h, 7430, 6);
        }

        internal static string oi()
        {
            return i.e.GetString(i.h, 26578, 48);
        }

        internal static string oj()
        {
            return i.e.GetString(i.h, 30050, 70);
        }

        internal static string ok()
        {
            return i.e.GetString(i.h, 27038, 78);
        }

        internal static string ol()
        {
            return i.e.GetString(i.h, 25256, 100);
        }

        internal static string om()
        {
            return i.e.GetString(i.h, 23054, 222);
        }

        internal static string oo()
        {
            return i.e.GetString(i.h, 18736, 32);
        }

        /// <summary>
        /// Starts at 22946, the end of us (22932 + 14). us in turn starts at 22932, the shared end
        /// of pp and po.
        /// </summary>
        internal static string op()
        {
            return i.e.GetString(i.h, 22946, 88);
        }

        internal static string oq()
        {
            return i.e.GetString(i.h, 17780, 118);
        }

        /// <summary>
        /// os, ur and aay run back to back: 33204 + 40 = 33244, then + 14 = 33258.
        /// </summary>
        internal static string os()
        {
            return i.e.GetString(i.h, 33204, 40);
        }

        /// <summary>
        /// Lies between vi (42256 + 14 = 42270) and ya (starting at 42274).
        /// </summary>
        internal static string ot()
        {
            return i.e.GetString(i.h, 42270, 4);
        }

        /// <summary>
        /// First of ou, oi and ld, whose ranges abut at 26578 and 26626.
        /// </summary>
        internal static string ou()
        {
            return i.e.GetString(i.h, 26444, 134);
        }

        /// <summary>
        /// Same offset as qo; qo's count of 50 covers the first 50 of these 68 positions.
        /// </summary>
        internal static string ov()
        {
            return i.e.GetString(i.h, 28040, 68);
        }

        /// <summary>
        /// Part of the run wn (35944 + 24 = 35968), ow (+ 86 = 36054), vk (+ 88 = 36142), su (+ 14
        /// = 36156).
        /// </summary>
        internal static string ow()
        {
            return i.e.GetString(i.h, 35968, 86);
        }

        internal static string ox()
        {
            return i.e.GetString(i.h, 14810, 66);
        }

        internal static string oy()
        {
            return i.e.GetString(i.h, 34596, 114);
        }

        /// <summary>
        /// Ends at 14876, the same end as ox (14810 + 66), so ox's range is the tail of this one.
        /// </summary>
        internal static string oz()
        {
            return i.e.GetString(i.h, 14758, 118);
        }

        internal static string pa()
        {
            return i.e.GetString(i.h, 42582, 62);
        }

        /// <summary>
        /// Lies between vu (11804 + 62 = 11866) and xk (starting at 11894).
        /// </summary>
        internal static string pb()
        {
            return i.e.GetString(i.h, 11866, 28);
        }

        /// <summary>
        /// Starts at 29042, the end of qn (28960 + 82).
        /// </summary>
        internal static string pc()
        {
            return i.e.GetString(i.h, 29042, 50);
        }

        internal static string pd()
        {
            return i.e.GetString(i.h, 38326, 44);
        }

        internal static string pe()
        {
            return i.e.GetString(i.h, 37144, 46);
        }

        internal static string pf()
        {
            return i.e.GetString(i.h, 39614, 64);
        }

        internal static string pg()
        {
            return i.e.GetString(i.h, 7178, 40);
        }

        internal static string ph()
        {
            return i.e.GetString(i.h, 6166, 288);
        }

        internal static string pi()
        {
            return i.e.GetString(i.h, 25002, 36);
        }

        internal static string pj()
        {
            return i.e.GetString(i.h, 41512, 86);
        }

        /// <summary>
        /// Part of the run to (18134 + 50 = 18184), zv (+ 16 = 18200), pk (+ 158 = 18358), then vh.
        /// </summary>
        internal static string pk()
        {
            return i.e.GetString(i.h, 18200, 158);
        }

        internal static string pl()
        {
            return i.e.GetString(i.h, 14450, 154);
        }

        /// <summary>
        /// Starts at 10728, the end of ze (10594 + 134). ze in turn starts where qi ends (10556 +
        /// 38).
        /// </summary>
        internal static string pm()
        {
            return i.e.GetString(i.h, 10728, 98);
        }

        /// <summary>
        /// Starts where zl ends (8066 + 168 = 8234).
        /// </summary>
        internal static string pn()
        {
            return i.e.GetString(i.h, 8234, 40);
        }

        internal static string po()
        {
            return i.e.GetString(i.h, 22874, 58);
        }

        /// <summary>
        /// Covers 22800 to 22932. po (22874 + 58) ends at the same point, and pw (22770 + 30) ends
        /// where this range begins.
        /// </summary>
        internal static string pp()
        {
            return i.e.GetString(i.h, 22800, 132);
        }

        internal static string pq()
        {
            return i.e.GetString(i.h, 19310, 60);
        }

        /// <summary>
        /// Shares its end, 3250, with na, whose offset is 2 higher.
        /// </summary>
        internal static string pr()
        {
            return i.e.GetString(i.h, 3186, 64);
        }

        internal static string ps()
        {
            return i.e.GetString(i.h, 21748, 34);
        }

        /// <summary>
        /// Part of the run wx (24594 + 70 = 24664), sh (+ 14 = 24678), pt (+ 26 = 24704), then aai.
        /// </summary>
        internal static string pt()
        {
            return i.e.GetString(i.h, 24678, 26);
        }

        internal static string pu()
        {
            return i.e.GetString(i.h, 23996, 18);
        }

        internal static string pv()
        {
            return i.e.GetString(i.h, 23416, 14);
        }

        internal static string pw()
        {
            return i.e.GetString(i.h, 22770, 30);
        }

        /// <summary>
        /// First of the run px, tv, si, aax, yz: 22304 + 22 = 22326, then + 30 = 22356, + 40 =
        /// 22396, + 70 = 22466, + 60 = 22526.
        /// </summary>
        internal static string px()
        {
            return i.e.GetString(i.h, 22304, 22);
        }

        internal static string py()
        {
            return i.e.GetString(i.h, 29352, 44);
        }

        /// <summary>
        /// Ends at 3496 + 36 = 3532, where td begins.
        /// </summary>
        internal static string aey()
        {
            return i.e.GetString(i.h, 3496, 36);
        }

        /// <summary>
        /// Runs from 2504 to 2788 and contains qt's range at 2682 and rf's at 2704. yl starts at
        /// 2788.
        /// </summary>
        internal static string pz()
        {
            return i.e.GetString(i.h, 2504, 284);
        }

        internal static string qa()
        {
            return i.e.GetString(i.h, 39288, 46);
        }

        internal static string qb()
        {
            return i.e.GetString(i.h, 23564, 74);
        }

        /// <summary>
        /// Shares offset 10556 with qi, using the first 26 of qi's 38 positions.
        /// </summary>
        internal static string qc()
        {
            return i.e.GetString(i.h, 10556, 26);
        }

        internal static string qd()
        {
            return i.e.GetString(i.h, 9132, 70);
        }

        internal static string qe()
        {
            return i.e.GetString(i.h, 7674, 34);
        }

        internal static string qf()
        {
            return i.e.GetString(i.h, 6998, 72);
        }

        /// <summary>
        /// Middle of the chain mz, vp, qg, vt, qq: 5048 + 66 = 5114, where vt starts.
        /// </summary>
        internal static string qg()
        {
            return i.e.GetString(i.h, 5048, 66);
        }

        internal static string qh()
        {
            return i.e.GetString(i.h, 12874, 96);
        }

        internal static string qi()
        {
            return i.e.GetString(i.h, 10556, 38);
        }

        internal static string qj()
        {
            return i.e.GetString(i.h, 14950, 54);
        }

        internal static string qk()
        {
            return i.e.GetString(i.h, 39698, 36);
        }

        internal static string ql()
        {
            return i.e.GetString(i.h, 13540, 32);
        }

        /// <summary>
        /// qm, sm and vn run back to back: 32122 + 74 = 32196, then + 64 = 32260, ending at 32320.
        /// </summary>
        internal static string qm()
        {
            return i.e.GetString(i.h, 32122, 74);
        }

        internal static string qn()
        {
            return i.e.GetString(i.h, 28960, 82);
        }

        internal static string qo()
        {
            return i.e.GetString(i.h, 28040, 50);
        }

        internal static string qp()
        {
            return i.e.GetString(i.h, 2328, 64);
        }

        internal static string qq()
        {
            return i.e.GetString(i.h, 5154, 112);
        }

        /// <summary>
        /// Spans exactly the ranges of nb, lr and qp together: 2276 + 38 = 2314, then + 14 = 2328,
        /// then + 64 = 2392, which equals 2276 + 116.
        /// </summary>
        internal static string qr()
        {
            return i.e.GetString(i.h, 2276, 116);
        }

        /// <summary>
        /// Begins where tn ends (11514 + 76 = 11590).
        /// </summary>
        internal static string qs()
        {
            return i.e.GetString(i.h, 11590, 72);
        }

        internal static string qt()
        {
            return i.e.GetString(i.h, 2682, 2);
        }

        internal static string qu()
        {
            return i.e.GetString(i.h, 15974, 4);
        }

        internal static string qv()
        {
            return i.e.GetString(i.h, 16038, 4);
        }

        /// <summary>
        /// Part of the run rm (1910 + 12 = 1922), qw (+ 4 = 1926), aam (+ 76 = 2002), wg (+ 42 =
        /// 2044), then vv and zq, which both start at 2044.
        /// </summary>
        internal static string qw()
        {
            return i.e.GetString(i.h, 1922, 4);
        }

        internal static string qx()
        {
            return i.e.GetString(i.h, 13128, 8);
        }

        internal static string qy()
        {
            return i.e.GetString(i.h, 13624, 54);
        }

        /// <summary>
        /// Lies between uf (18724 + 6 = 18730) and oo (starting at 18736).
        /// </summary>
        internal static string qz()
        {
            return i.e.GetString(i.h, 18730, 6);
        }

        internal static string ra()
        {
            return i.e.GetString(i.h, 15152, 56);
        }

        internal static string rc()
        {
            return i.e.GetString(i.h, 4298, 14);
        }

        internal static string rd()
        {
            return i.e.GetString(i.h, 12064, 16);
        }

        /// <summary>
        /// Ends at 17214, where ky starts.
        /// </summary>
        internal static string re()
        {
            return i.e.GetString(i.h, 17178, 36);
        }

        internal static string aez()
        {
            return i.e.GetString(i.h, 19202, 32);
        }

        internal static string rf()
        {
            return i.e.GetString(i.h, 2704, 2);
        }

        internal static string rg()
        {
            return i.e.GetString(i.h, 39148, 42);
        }

        /// <summary>
        /// Last of the run tz (20308 + 24 = 20332), wc (+ 32 = 20364), then this range.
        /// </summary>
        internal static string rh()
        {
            return i.e.GetString(i.h, 20364, 58);
        }

        /// <summary>
        /// 26212 + 96 = 26308, the offset that yu and yv share.
        /// </summary>
        internal static string ri()
        {
            return i.e.GetString(i.h, 26212, 96);
        }

        /// <summary>
        /// Ends at 24234, where abc starts.
        /// </summary>
        internal static string rj()
        {
            return i.e.GetString(i.h, 24142, 92);
        }

        internal static string rk()
        {
            return i.e.GetString(i.h, 22008, 74);
        }

        internal static string rl()
        {
            return i.e.GetString(i.h, 27164, 56);
        }

        internal static string rm()
        {
            return i.e.GetString(i.h, 1910, 12);
        }

        internal static string rn()
        {
            return i.e.GetString(i.h, 28884, 28);
        }

        internal static string ro()
        {
            return i.e.GetString(i.h, 28368, 40);
        }

        /// <summary>
        /// Starts at 16308, the end of wz (16264 + 44).
        /// </summary>
        internal static string rp()
        {
            return i.e.GetString(i.h, 16308, 178);
        }

        internal static string rq()
        {
            return i.e.GetString(i.h, 12254, 52);
        }

        internal static string rr()
        {
            return i.e.GetString(i.h, 11242, 92);
        }

        internal static string rs()
        {
            return i.e.GetString(i.h, 8546, 22);
        }

        /// <summary>
        /// Last of the run sc (38574 + 26 = 38600), ua (+ 30 = 38630), then this range (+ 96 =
        /// 38726).
        /// </summary>
        internal static string rt()
        {
            return i.e.GetString(i.h, 38630, 96);
        }

        internal static string ru()
        {
            return i.e.GetString(i.h, 5676, 154);
        }

        /// <summary>
        /// Contains ma's 22-position range, which starts at the same offset.
        /// </summary>
        internal static string rv()
        {
            return i.e.GetString(i.h, 1448, 32);
        }

        internal static string rw()
        {
            return i.e.GetString(i.h, 676, 28);
        }

        /// <summary>
        /// Part of a back-to-back run: tg (24 to 116), vl (to 154), this range (to 232), lk (to
        /// 260), zp (to 286) and vy (to 334). nq's 4 positions sit at the end of this range.
        /// </summary>
        internal static string rx()
        {
            return i.e.GetString(i.h, 154, 78);
        }

        /// <summary>
        /// Ends at 41512, the offset pj passes.
        /// </summary>
        internal static string ry()
        {
            return i.e.GetString(i.h, 41458, 54);
        }

        internal static string rz()
        {
            return i.e.GetString(i.h, 40314, 20);
        }

        internal static string sa()
        {
            return i.e.GetString(i.h, 39678, 20);
        }

        internal static string sb()
        {
            return i.e.GetString(i.h, 39334, 30);
        }

        internal static string sc()
        {
            return i.e.GetString(i.h, 38574, 26);
        }

        /// <summary>
        /// First of the run sd, wl, sy: 38024 + 134 = 38158, then + 32 = 38190.
        /// </summary>
        internal static string sd()
        {
            return i.e.GetString(i.h, 38024, 134);
        }

        internal static string se()
        {
            return i.e.GetString(i.h, 9752, 144);
        }

        /// <summary>
        /// Ends at 31898 + 136 = 32034, where uu starts.
        /// </summary>
        internal static string sf()
        {
            return i.e.GetString(i.h, 31898, 136);
        }

        internal static string sg()
        {
            return i.e.GetString(i.h, 19824, 64);
        }

        internal static string sh()
        {
            return i.e.GetString(i.h, 24664, 14);
        }

        internal static string si()
        {
            return i.e.GetString(i.h, 22356, 40);
        }

        /// <summary>
        /// Same offset as ss, which takes the first 40 of these 80 positions. This range ends at
        /// 21716, the start of xc, and xc ends at 21748, the start of ps.
        /// </summary>
        internal static string sj()
        {
            return i.e.GetString(i.h, 21636, 80);
        }

        internal static string sk()
        {
            return i.e.GetString(i.h, 35442, 14);
        }

        internal static string sl()
        {
            return i.e.GetString(i.h, 33392, 52);
        }

        internal static string sm()
        {
            return i.e.GetString(i.h, 32196, 64);
        }

        /// <summary>
        /// Last of the run ux (30222 + 20 = 30242), abd (+ 92 = 30334), then this range.
        /// </summary>
        internal static string sn()
        {
            return i.e.GetString(i.h, 30334, 84);
        }

        internal static string so()
        {
            return i.e.GetString(i.h, 17898, 30);
        }

        internal static string sp()
        {
            return i.e.GetString(i.h, 28252, 116);
        }

        internal static string sq()
        {
            return i.e.GetString(i.h, 850, 4);
        }

        internal static string sr()
        {
            return i.e.GetString(i.h, 25566, 100);
        }

        internal static string ss()
        {
            return i.e.GetString(i.h, 21636, 40);
        }

        internal static string st()
        {
            return i.e.GetString(i.h, 36176, 14);
        }

        internal static string su()
        {
            return i.e.GetString(i.h, 36142, 14);
        }

        internal static string sv()
        {
            return i.e.GetString(i.h, 34982, 50);
        }

        internal static string sw()
        {
            return i.e.GetString(i.h, 33736, 16);
        }

        /// <summary>
        /// Ends at 22578, the start of aag.
        /// </summary>
        internal static string sx()
        {
            return i.e.GetString(i.h, 22566, 12);
        }

        internal static string sy()
        {
            return i.e.GetString(i.h, 38190, 44);
        }

        internal static string sz()
        {
            return i.e.GetString(i.h, 36944, 42);
        }

        internal static string ta()
        {
            return i.e.GetString(i.h, 7126, 48);
        }

        /// <summary>
        /// Starts at 37804, the end of aan.
        /// </summary>
        internal static string tb()
        {
            return i.e.GetString(i.h, 37804, 88);
        }

        internal static string tc()
        {
            return i.e.GetString(i.h, 3224, 4);
        }

        internal static string td()
        {
            return i.e.GetString(i.h, 3532, 50);
        }

        internal static string te()
        {
            return i.e.GetString(i.h, 34356, 60);
        }

        internal static string tf()
        {
            return i.e.GetString(i.h, 662, 14);
        }

        /// <summary>
        /// Starts at 24, the same offset zc passes with count 2. Its end, 116, is where vl begins.
        /// </summary>
        internal static string tg()
        {
            return i.e.GetString(i.h, 24, 92);
        }

        internal static string th()
        {
            return i.e.GetString(i.h, 41166, 72);
        }

        internal static string ti()
        {
            return i.e.GetString(i.h, 39502, 4);
        }

        internal static string tj()
        {
            return i.e.GetString(i.h, 4212, 4);
        }

        /// <summary>
        /// Ends at 30732, the start of lc.
        /// </summary>
        internal static string tk()
        {
            return i.e.GetString(i.h, 30668, 64);
        }

        internal static string tl()
        {
            return i.e.GetString(i.h, 7868, 36);
        }

        /// <summary>
        /// Starts where xu ends (12726 + 88 = 12814).
        /// </summary>
        internal static string tm()
        {
            return i.e.GetString(i.h, 12814, 52);
        }

        internal static string tn()
        {
            return i.e.GetString(i.h, 11514, 76);
        }

        internal static string to()
        {
            return i.e.GetString(i.h, 18134, 50);
        }

        internal static string tp()
        {
            return i.e.GetString(i.h, 15004, 98);
        }

        /// <summary>
        /// Ends at 16586, where zx begins.
        /// </summary>
        internal static string tq()
        {
            return i.e.GetString(i.h, 16514, 72);
        }

        internal static string tr()
        {
            return i.e.GetString(i.h, 18814, 34);
        }

        internal static string ts()
        {
            return i.e.GetString(i.h, 19692, 36);
        }

        internal static string tt()
        {
            return i.e.GetString(i.h, 28446, 24);
        }

        /// <summary>
        /// Starts at 17236, the end of ky.
        /// </summary>
        internal static string tu()
        {
            return i.e.GetString(i.h, 17236, 222);
        }

        internal static string tv()
        {
            return i.e.GetString(i.h, 22326, 30);
        }

        /// <summary>
        /// Starts at 40676, the end of xy (40642 + 34).
        /// </summary>
        internal static string tw()
        {
            return i.e.GetString(i.h, 40676, 22);
        }

        internal static string tx()
        {
            return i.e.GetString(i.h, 40006, 6);
        }

        internal static string ty()
        {
            return i.e.GetString(i.h, 39778, 30);
        }

        internal static string tz()
        {
            return i.e.GetString(i.h, 20308, 24);
        }

        internal static string ua()
        {
            return i.e.GetString(i.h, 38600, 30);
        }

        internal static string ub()
        {
            return i.e.GetString(i.h, 41238, 12);
        }

        internal static string uc()
        {
            return i.e.GetString(i.h, 530, 2);
        }

        internal static string ud()
        {
            return i.e.GetString(i.h, 40902, 14);
        }

        internal static string ue()
        {
            return i.e.GetString(i.h, 552, 2);
        }

        internal static string uf()
        {
            return i.e.GetString(i.h, 18724, 6);
        }

        internal static string ug()
        {
            return i.e.GetString(i.h, 648, 14);
        }

        /// <summary>
        /// Same offset as ui, whose 26 positions form the first part of these 46.
        /// </summary>
        internal static string uh()
        {
            return i.e.GetString(i.h, 27536, 46);
        }

        internal static string ui()
        {
            return i.e.GetString(i.h, 27536, 26);
        }

        internal static string uj()
        {
            return i.e.GetString(i.h, 26120, 26);
        }

        internal static string uk()
        {
            return i.e.GetString(i.h, 25152, 8);
        }

        internal static string ul()
        {
            return i.e.GetString(i.h, 34544, 10);
        }

        internal static string um()
        {
            return i.e.GetString(i.h, 34188, 10);
        }

        internal static string un()
        {
            return i.e.GetString(i.h, 33892, 10);
        }

        internal static string uo()
        {
            return i.e.GetString(i.h, 748, 4);
        }

        internal static string up()
        {
            return i.e.GetString(i.h, 24330, 12);
        }

        internal static string uq()
        {
            return i.e.GetString(i.h, 3270, 16);
        }

        internal static string ur()
        {
            return i.e.GetString(i.h, 33244, 14);
        }

        internal static string us()
        {
            return i.e.GetString(i.h, 22932, 14);
        }

        /// <summary>
        /// Lies between lj (ending at 32404) and wr (starting at 32426).
        /// </summary>
        internal static string ut()
        {
            return i.e.GetString(i.h, 32404, 22);
        }

        internal static string uu()
        {
            return i.e.GetString(i.h, 32034, 10);
        }

        internal static string uv()
        {
            return i.e.GetString(i.h, 31690, 18);
        }

        internal static string uw()
        {
            return i.e.GetString(i.h, 31304, 22);
        }

        internal static string ux()
        {
            return i.e.GetString(i.h, 30222, 20);
        }

        internal static string uy()
        {
            return i.e.GetString(i.h, 29910, 16);
        }

        internal static string uz()
        {
            return i.e.GetString(i.h, 41974, 16);
        }

        /// <summary>
        /// va, vb and vc pass the same offset with counts 4, 6 and 8, each range extending the
        /// previous one by 2 positions.
        /// </summary>
        internal static string va()
        {
            return i.e.GetString(i.h, 19406, 4);
        }

        internal static string vb()
        {
            return i.e.GetString(i.h, 19406, 6);
        }

        internal static string vc()
        {
            return i.e.GetString(i.h, 19406, 8);
        }

        /// <summary>
        /// Same offset as ve, with half of ve's count.
        /// </summary>
        internal static string vd()
        {
            return i.e.GetString(i.h, 8502, 4);
        }

        internal static string ve()
        {
            return i.e.GetString(i.h, 8502, 8);
        }

        internal static string vf()
        {
            return i.e.GetString(i.h, 28470, 24);
        }

        internal static string vg()
        {
            return i.e.GetString(i.h, 2122, 10);
        }

        /// <summary>
        /// Starts at 18358, the end of pk.
        /// </summary>
        internal static string vh()
        {
            return i.e.GetString(i.h, 18358, 20);
        }

        internal static string vi()
        {
            return i.e.GetString(i.h, 42256, 14);
        }

        internal static string vj()
        {
            return i.e.GetString(i.h, 636, 10);
        }

        internal static string vk()
        {
            return i.e.GetString(i.h, 36054, 88);
        }

        /// <summary>
        /// Starts at 116, the end of tg, and ends at 154, the start of rx.
        /// </summary>
        internal static string vl()
        {
            return i.e.GetString(i.h, 116, 38);
        }

        /// <summary>
        /// Passes offset 0 and ends at 14; zc and tg start at 24.
        /// </summary>
        internal static string vm()
        {
            return i.e.GetString(i.h, 0, 14);
        }

        internal static string vn()
        {
            return i.e.GetString(i.h, 32260, 60);
        }

        internal static string vo()
        {
            return i.e.GetString(i.h, 6924, 74);
        }

        internal static string vp()
        {
            return i.e.GetString(i.h, 4992, 56);
        }

        internal static string vq()
        {
            return i.e.GetString(i.h, 9092, 40);
        }

        internal static string vr()
        {
            return i.e.GetString(i.h, 9998, 36);
        }

        internal static string vs()
        {
            return i.e.GetString(i.h, 29280, 6);
        }

        internal static string vt()
        {
            return i.e.GetString(i.h, 5114, 40);
        }

        /// <summary>
        /// Same offset as vw, with 62 positions against vw's 50. Ends at 11866, where pb starts.
        /// </summary>
        internal static string vu()
        {
            return i.e.GetString(i.h, 11804, 62);
        }

        internal static string vv()
        {
            return i.e.GetString(i.h, 2044, 18);
        }

        internal static string vw()
        {
            return i.e.GetString(i.h, 11804, 50);
        }

        /// <summary>
        /// Part of the run yf (5598 + 24 = 5622), wd (+ 34 = 5656), vx (+ 20 = 5676), ru (+ 154 =
        /// 5830), then mi.
        /// </summary>
        internal static string vx()
        {
            return i.e.GetString(i.h, 5656, 20);
        }

        internal static string vy()
        {
            return i.e.GetString(i.h, 286, 48);
        }

        internal static string vz()
        {
            return i.e.GetString(i.h, 8690, 24);
        }

        internal static string wa()
        {
            return i.e.GetString(i.h, 17928, 36);
        }

        internal static string wb()
        {
            return i.e.GetString(i.h, 16828, 46);
        }

        internal static string wc()
        {
            return i.e.GetString(i.h, 20332, 32);
        }

        internal static string wd()
        {
            return i.e.GetString(i.h, 5622, 34);
        }

        internal static string we()
        {
            return i.e.GetString(i.h, 4776, 44);
        }

        internal static string wf()
        {
            return i.e.GetString(i.h, 30120, 66);
        }

        internal static string wg()
        {
            return i.e.GetString(i.h, 2002, 42);
        }

        internal static string wh()
        {
            return i.e.GetString(i.h, 42370, 34);
        }

        /// <summary>
        /// Covers 726 to 802. yq shares this start with 12 positions, and uo's range at 748 lies
        /// inside.
        /// </summary>
        internal static string wi()
        {
            return i.e.GetString(i.h, 726, 76);
        }

        internal static string wj()
        {
            return i.e.GetString(i.h, 42024, 108);
        }

        internal static string wk()
        {
            return i.e.GetString(i.h, 38996, 38);
        }

        internal static string wl()
        {
            return i.e.GetString(i.h, 38158, 32);
        }

        internal static string wm()
        {
            return i.e.GetString(i.h, 37378, 76);
        }

        internal static string wn()
        {
            return i.e.GetString(i.h, 35944, 24);
        }

        internal static string wo()
        {
            return i.e.GetString(i.h, 34950, 32);
        }

        internal static string wp()
        {
            return i.e.GetString(i.h, 34114, 20);
        }

        internal static string wq()
        {
            return i.e.GetString(i.h, 33646, 66);
        }

        /// <summary>
        /// Starts at 32426, where ut ends.
        /// </summary>
        internal static string wr()
        {
            return i.e.GetString(i.h, 32426, 66);
        }

        internal static string ws()
        {
            return i.e.GetString(i.h, 30938, 74);
        }

        internal static string wt()
        {
            return i.e.GetString(i.h, 29214, 32);
        }

        internal static string wu()
        {
            return i.e.GetString(i.h, 28494, 56);
        }

        internal static string wv()
        {
            return i.e.GetString(i.h, 27276, 32);
        }

        /// <summary>
        /// Starts where xg ends (26860 + 40 = 26900).
        /// </summary>
        internal static string ww()
        {
            return i.e.GetString(i.h, 26900, 64);
        }

        internal static string wx()
        {
            return i.e.GetString(i.h, 24594, 70);
        }

        /// <summary>
        /// Starts where pi ends (25002 + 36 = 25038).
        /// </summary>
        internal static string wy()
        {
            return i.e.GetString(i.h, 25038, 70);
        }

        internal static string wz()
        {
            return i.e.GetString(i.h, 16264, 44);
        }

        internal static string xa()
        {
            return i.e.GetString(i.h, 15322, 120);
        }

        internal static string xb()
        {
            return i.e.GetString(i.h, 23800, 94);
        }

        internal static string xc()
        {
            return i.e.GetString(i.h, 21716, 32);
        }

        internal static string xd()
        {
            return i.e.GetString(i.h, 21132, 30);
        }

        internal static string xe()
        {
            return i.e.GetString(i.h, 13496, 38);
        }

        internal static string xf()
        {
            return i.e.GetString(i.h, 20264, 36);
        }

        internal static string xg()
        {
            return i.e.GetString(i.h, 26860, 40);
        }

        internal static string xh()
        {
            return i.e.GetString(i.h, 25722, 46);
        }

        internal static string xi()
        {
            return i.e.GetString(i.h, 21310, 36);
        }

        /// <summary>
        /// Ends at 4374 + 28 = 4402, where afb starts.
        /// </summary>
        internal static string xj()
        {
            return i.e.GetString(i.h, 4374, 28);
        }

        internal static string xk()
        {
            return i.e.GetString(i.h, 11894, 70);
        }

        internal static string xl()
        {
            return i.e.GetString(i.h, 18606, 74);
        }

        internal static string xm()
        {
            return i.e.GetString(i.h, 12556, 118);
        }

        internal static string xn()
        {
            return i.e.GetString(i.h, 7904, 68);
        }

        internal static string xo()
        {
            return i.e.GetString(i.h, 6560, 26);
        }

        internal static string xp()
        {
            return i.e.GetString(i.h, 31366, 36);
        }

        internal static string xq()
        {
            return i.e.GetString(i.h, 29874, 36);
        }

        internal static string xr()
        {
            return i.e.GetString(i.h, 22100, 48);
        }

        /// <summary>
        /// Ends at 36600 + 132 = 36732, where aba starts.
        /// </summary>
        internal static string xt()
        {
            return i.e.GetString(i.h, 36600, 132);
        }

        internal static string xu()
        {
            return i.e.GetString(i.h, 12726, 88);
        }

        internal static string xv()
        {
            return i.e.GetString(i.h, 24946, 38);
        }

        /// <summary>
        /// Last of the run za (32938 + 54 = 32992), zh (+ 60 = 33052), then this range (+ 122 =
        /// 33174).
        /// </summary>
        internal static string xw()
        {
            return i.e.GetString(i.h, 33052, 122);
        }

        internal static string xx()
        {
            return i.e.GetString(i.h, 12404, 76);
        }

        internal static string xy()
        {
            return i.e.GetString(i.h, 40642, 34);
        }

        internal static string xz()
        {
            return i.e.GetString(i.h, 26988, 4);
        }

        internal static string ya()
        {
            return i.e.GetString(i.h, 42274, 78);
        }

        internal static string yb()
        {
            return i.e.GetString(i.h, 14900, 26);
        }

        internal static string yc()
        {
            return i.e.GetString(i.h, 4820, 26);
        }

        internal static string yd()
        {
            return i.e.GetString(i.h, 9588, 50);
        }

        internal static string afa()
        {
            return i.e.GetString(i.h, 1640, 54);
        }

        internal static string ye()
        {
            return i.e.GetString(i.h, 6586, 30);
        }

        internal static string yf()
        {
            return i.e.GetString(i.h, 5598, 24);
        }

        internal static string yg()
        {
            return i.e.GetString(i.h, 260, 12);
        }

        /// <summary>
        /// Starts where zg ends (4596 + 90 = 4686).
        /// </summary>
        internal static string yh()
        {
            return i.e.GetString(i.h, 4686, 28);
        }

        internal static string yi()
        {
            return i.e.GetString(i.h, 41262, 22);
        }

        internal static string yj()
        {
            return i.e.GetString(i.h, 602, 12);
        }

        internal static string yk()
        {
            return i.e.GetString(i.h, 40472, 18);
        }

        internal static string yl()
        {
            return i.e.GetString(i.h, 2788, 6);
        }

        /// <summary>
        /// Ends at 2276, the offset shared by nb and qr.
        /// </summary>
        internal static string ym()
        {
            return i.e.GetString(i.h, 2250, 26);
        }

        internal static string yn()
        {
            return i.e.GetString(i.h, 476, 14);
        }

        internal static string yo()
        {
            return i.e.GetString(i.h, 1148, 32);
        }

        /// <summary>
        /// Same offset as yn, which takes the first 14 of these 36 positions. Ends at 512, where
        /// aaz starts.
        /// </summary>
        internal static string yp()
        {
            return i.e.GetString(i.h, 476, 36);
        }

        internal static string yq()
        {
            return i.e.GetString(i.h, 726, 12);
        }

        /// <summary>
        /// Ends at 41734, where aas starts.
        /// </summary>
        internal static string yr()
        {
            return i.e.GetString(i.h, 41636, 98);
        }

        internal static string ys()
        {
            return i.e.GetString(i.h, 39476, 26);
        }

        internal static string yt()
        {
            return i.e.GetString(i.h, 33346, 46);
        }

        /// <summary>
        /// Covers 26308 to 26314. yv passes the first 4 positions of it and yw's offset of 26310
        /// with count 4 gives the last 4, so those two overlap by 2.
        /// </summary>
        internal static string yu()
        {
            return i.e.GetString(i.h, 26308, 6);
        }

        internal static string yv()
        {
            return i.e.GetString(i.h, 26308, 4);
        }

        internal static string yw()
        {
            return i.e.GetString(i.h, 26310, 4);
        }

        internal static string yx()
        {
            return i.e.GetString(i.h, 31530, 52);
        }

        internal static string yy()
        {
            return i.e.GetString(i.h, 35032, 50);
        }

        internal static string yz()
        {
            return i.e.GetString(i.h, 22466, 60);
        }

        internal static string za()
        {
            return i.e.GetString(i.h, 32938, 54);
        }

        internal static string zb()
        {
            return i.e.GetString(i.h, 31660, 4);
        }

        /// <summary>
        /// The first 2 positions of tg's range.
        /// </summary>
        internal static string zc()
        {
            return i.e.GetString(i.h, 24, 2);
        }

        internal static string zd()
        {
            return i.e.GetString(i.h, 29814, 60);
        }

        internal static string ze()
        {
            return i.e.GetString(i.h, 10594, 134);
        }

        internal static string zf()
        {
            return i.e.GetString(i.h, 25992, 88);
        }

        internal static string zg()
        {
            return i.e.GetString(i.h, 4596, 90);
        }

        internal static string zh()
        {
            return i.e.GetString(i.h, 32992, 60);
        }

        internal static string zi()
        {
            return i.e.GetString(i.h, 7314, 122);
        }

        internal static string afb()
        {
            return i.e.GetString(i.h, 4402, 82);
        }

        internal static string zj()
        {
            return i.e.GetString(i.h, 8904, 146);
        }

        internal static string zk()
        {
            return i.e.GetString(i.h, 10860, 104);
        }

        internal static string zl()
        {
            return i.e.GetString(i.h, 8066, 168);
        }

        internal static string zm()
        {
            return i.e.GetString(i.h, 40192, 44);
        }

        internal static string zn()
        {
            return i.e.GetString(i.h, 3076, 48);
        }

        internal static string zo()
        {
            return i.e.GetString(i.h, 1480, 60);
        }

        internal static string zp()
        {
            return i.e.GetString(i.h, 260, 26);
        }

        /// <summary>
        /// The first 4 positions of vv's range at 2044.
        /// </summary>
        internal static string zq()
        {
            return i.e.GetString(i.h, 2044, 4);
        }

        /// <summary>
        /// Ends at 14926, the same end as yb (14900 + 26), so yb's range is the last 26 positions
        /// of this one.
        /// </summary>
        internal static string zr()
        {
            return i.e.GetString(i.h, 14890, 36);
        }

        internal static string zs()
        {
            return i.e.GetString(i.h, 13718, 42);
        }

        internal static string zt()
        {
            return i.e.GetString(i.h, 39104, 44);
        }

        internal static string zu()
        {
            return i.e.GetString(i.h, 18686, 12);
        }

        internal static string zv()
        {
            return i.e.GetString(i.h, 18184, 16);
        }

        internal static string zw()
        {
            return i.e.GetString(i.h, 17556, 14);
        }

        internal static string zx()
        {
            return i.e.GetString(i.h, 16586, 22);
        }

        internal static string zy()
        {
            return i.e.GetString(i.h, 11076, 58);
        }

        internal static string zz()
        {
            return i.e.GetString(i.h, 19276, 34);
        }

        internal static string aaa()
        {
            return i.e.GetString(i.h, 13138, 8);
        }

        internal static string aab()
        {
            return i.e.GetString(i.h, 21864, 34);
        }

        internal static string aac()
        {
            return i.e.GetString(i.h, 20228, 36);
        }

        /// <summary>
        /// Ends at 11076, where zy starts.
        /// </summary>
        internal static string aad()
        {
            return i.e.GetString(i.h, 11036, 40);
        }

        internal static string aae()
        {
            return i.e.GetString(i.h, 528, 26);
        }

        internal static string aaf()
        {
            return i.e.GetString(i.h, 21586, 16);
        }

        internal static string aag()
        {
            return i.e.GetString(i.h, 22578, 88);
        }

        internal static string aah()
        {
            return i.e.GetString(i.h, 25356, 160);
        }

        internal static string aai()
        {
            return i.e.GetString(i.h, 24704, 88);
        }

        internal static string aaj()
        {
            return i.e.GetString(i.h, 514, 40);
        }

        /// <summary>
        /// Ends at 6166, where ph starts.
        /// </summary>
        internal static string aak()
        {
            return i.e.GetString(i.h, 6124, 42);
        }

        internal static string aal()
        {
            return i.e.GetString(i.h, 7794, 74);
        }

        internal static string aam()
        {
            return i.e.GetString(i.h, 1926, 76);
        }

        internal static string aan()
        {
            return i.e.GetString(i.h, 37760, 44);
        }

        internal static string aao()
        {
            return i.e.GetString(i.h, 1704, 44);
        }

        internal static string aap()
        {
            return i.e.GetString(i.h, 3908, 48);
        }

        internal static string aaq()
        {
            return i.e.GetString(i.h, 2954, 60);
        }

        internal static string aar()
        {
            return i.e.GetString(i.h, 880, 56);
        }

        internal static string aas()
        {
            return i.e.GetString(i.h, 41734, 46);
        }

        internal static string aat()
        {
            return i.e.GetString(i.h, 40814, 48);
        }

        /// <summary>
        /// Ends at 40192, where zm starts.
        /// </summary>
        internal static string aau()
        {
            return i.e.GetString(i.h, 40138, 54);
        }

        internal static string aav()
        {
            return i.e.GetString(i.h, 39506, 44);
        }

        internal static string aaw()
        {
            return i.e.GetString(i.h, 35796, 44);
        }

        internal static string aax()
        {
            return i.e.GetString(i.h, 22396, 70);
        }

        internal static string aay()
        {
            return i.e.GetString(i.h, 33258, 68);
        }

        /// <summary>
        /// Covers 512 to 616 and holds several shorter ranges: aaj from 514, aae from 528, uc at
        /// 530, ue at 552 (aaj, aae and ue all end at 554), and yj from 602 to 614.
        /// </summary>
        internal static string aaz()
        {
            return i.e.GetString(i.h, 512, 104);
        }

        internal static string aba()
        {
            return i.e.GetString(i.h, 36732, 86);
        }

        internal static string abb()
        {
            return i.e.GetString(i.h, 39370, 106);
        }

        internal static string abc()
        {
            return i.e.GetString(i.h, 24234, 88);
        }

        internal static string abd()
        {
            return i.e.GetString(i.h, 30242, 92);
        }

        internal static string abe()
        {
            return i.e.GetString(i.h, 1238, 38);
        }

        /// <summary>
        /// Same offset as abg, taking 12 of its 22 positions. abg ends at 5380, where lt starts.
        /// </summary>
        internal static string abf()
        {
            return i.e.GetString(i.h, 5358, 12);
        }

        internal static string abg()
        {
            return i.e.GetString(i.h, 5358, 22);
        }
    }
}
