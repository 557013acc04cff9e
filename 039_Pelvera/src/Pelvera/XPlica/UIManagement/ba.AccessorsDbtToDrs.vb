' Every accessor here returns the text that the shared e produces from one fixed slice of the
' shared byte array h, with the slice's start offset and byte count written directly into the
' GetString call. No accessor takes arguments, keeps state or calls another, so all they share is
' e and h, and both must hold values before the first call. The slices are separate in code but
' not in data. Many ranges touch or overlap, so changing bytes in h, or one offset or count, can
' change several returned texts at once. Every offset and every count in this class is even.
Namespace Pelvera.XPlica.UIManagement
Partial Friend NotInheritable Class ba

    ''' <summary>
    ''' Each call decodes again and returns a new String, and nothing is cached, so a caller in a
    ''' loop decodes on every pass. If h is Nothing, GetString throws ArgumentNullException; if e is
    ''' Nothing, the call throws NullReferenceException. dbt starts at 9354, where dcg ends (9326 +
    ''' 28), so the two texts sit back to back.
    ''' </summary>
    Shared Function dbt() As String
        Return e.GetString(h, 9354, 10)
    End Function

    Shared Function dbu() As String
        ' Reads bytes 157056 through 157199 (157056 + 144 − 1). The nearest slice above it, dbz,
        ' starts 344 bytes later at 157544, and dqr ends at 155652, so no other accessor here
        ' shares these bytes.
        Return e.GetString(h, 157056, 144)
    End Function

    Shared Function dbv() As String
        ' Covers 132180 through 132203. ecm starts 388 bytes later at 132592, and no slice in this
        ' class reads the bytes between them.
        Return e.GetString(h, 132180, 24)
    End Function

    Shared Function dbw() As String
        ' dox ends at 131356 (131312 + 44), so this slice begins 44 bytes after it and covers
        ' 131400 through 131413.
        Return e.GetString(h, 131400, 14)
    End Function

    Shared Function dbx() As String
        ' Covers 131158 through 131173. ddw starts 124 bytes after this slice ends, at 131298.
        Return e.GetString(h, 131158, 16)
    End Function

    Shared Function dby() As String
        ' Reads 50 bytes, 158858 through 158907. dqo ends at 158566 and dqn starts at 159112, so
        ' this range touches neither of them.
        Return e.GetString(h, 158858, 50)
    End Function

    ''' <summary>
    ''' This slice ends at 157568 (157544 + 24), the offset where dqp begins.
    ''' </summary>
    Shared Function dbz() As String
        Return e.GetString(h, 157544, 24)
    End Function

    Shared Function dca() As String
        ' Covers 135114 through 135211. ddg ends at 135010 (134976 + 34), so 104 bytes lie between
        ' the two slices.
        Return e.GetString(h, 135114, 98)
    End Function

    Shared Function dcb() As String
        ' Covers 160776 through 160815. dql ends 176 bytes earlier, at 160600.
        Return e.GetString(h, 160776, 40)
    End Function

    Shared Function dcc() As String
        Return e.GetString(h, 18920, 32)
    End Function

    Shared Function dcd() As String
        ' dps ends at 18478 (18422 + 56), the offset where this slice starts, so dps and dcd
        ' together cover 18422 through 18557 with no gap. A longer dps count would overlap this
        ' text.
        Return e.GetString(h, 18478, 80)
    End Function

    Shared Function dce() As String
        ' Covers 15178 through 15205. dep ends at 15138 (15116 + 22), 40 bytes before it.
        Return e.GetString(h, 15178, 28)
    End Function

    Shared Function dcf() As String
        ' Covers 11922 through 11953. dpw starts at 11998, 44 bytes after this slice ends.
        Return e.GetString(h, 11922, 32)
    End Function

    Shared Function dcg() As String
        Return e.GetString(h, 9326, 28)
    End Function

    Shared Function dch() As String
        ' Reads 26 bytes from 7188, ending at 7213. dfr, the next slice up, starts at 7504.
        Return e.GetString(h, 7188, 26)
    End Function

    ''' <summary>
    ''' This slice ends at 4446 (4422 + 24), the offset where dhi begins.
    ''' </summary>
    Shared Function dci() As String
        Return e.GetString(h, 4422, 24)
    End Function

    ''' <summary>
    ''' This slice ends at 26594. dcm reads the last 18 bytes of it, starting at 26576.
    ''' </summary>
    Shared Function dcj() As String
        Return e.GetString(h, 26542, 52)
    End Function

    ''' <summary>
    ''' This range, 25614 to 25761, contains dcn's range, 25660 to 25689. Both texts depend on those
    ''' 30 bytes.
    ''' </summary>
    Shared Function dck() As String
        Return e.GetString(h, 25614, 148)
    End Function

    Shared Function dcl() As String
        ' Covers 28856 through 28899. dqq ends at 28822 and dfn starts at 28938, so this range
        ' overlaps neither.
        Return e.GetString(h, 28856, 44)
    End Function

    Shared Function dcm() As String
        Return e.GetString(h, 26576, 18)
    End Function

    Shared Function dcn() As String
        Return e.GetString(h, 25660, 30)
    End Function

    Shared Function dco() As String
        ' Covers 41136 through 41167 and ends at 41168, where dkf starts, so dco and dkf form one
        ' unbroken run to 41225. A count above 32 would pull dkf's first bytes into dco's text.
        Return e.GetString(h, 41136, 32)
    End Function

    Shared Function dcp() As String
        Return e.GetString(h, 40326, 32)
    End Function

    Shared Function dcq() As String
        ' dkd ends at 39182 (39144 + 38), 20 bytes before this slice starts at 39202.
        Return e.GetString(h, 39202, 32)
    End Function

    Shared Function dcr() As String
        ' Only dro reads more bytes than these 272, which span 38526 through 38797. dfd ends 12
        ' bytes before this start, at 38514.
        Return e.GetString(h, 38526, 272)
    End Function

    Shared Function dcs() As String
        ' djq ends at 65464 (65438 + 26), 60 bytes before this 34-byte slice begins.
        Return e.GetString(h, 65524, 34)
    End Function

    Shared Function dct() As String
        ' Covers 1660 through 1681. dmb ends below it at 1486, and dis starts above it at 2346.
        Return e.GetString(h, 1660, 22)
    End Function

    Shared Function dcu() As String
        ' Covers 32142 through 32171. drp starts 28 bytes after it, at 32200.
        Return e.GetString(h, 32142, 30)
    End Function

    Shared Function dcv() As String
        ' Covers 62176 through 62241 and ends at 62242, the offset where djt begins, so the two
        ' texts sit back to back up to 62261.
        Return e.GetString(h, 62176, 66)
    End Function

    Shared Function dcw() As String
        Return e.GetString(h, 114814, 32)
    End Function

    Shared Function dcx() As String
        Return e.GetString(h, 55024, 30)
    End Function

    Shared Function dcy() As String
        ' drb ends at 107232 (107206 + 26), 62 bytes before this slice starts at 107294.
        Return e.GetString(h, 107294, 32)
    End Function

    ''' <summary>
    ''' ded (85642 + 20) and dcz (85644 + 18) both end at 85662, so dcz's bytes are the tail of
    ''' ded's.
    ''' </summary>
    Shared Function dcz() As String
        Return e.GetString(h, 85644, 18)
    End Function

    Shared Function dda() As String
        Return e.GetString(h, 50320, 54)
    End Function

    Shared Function ddb() As String
        ' dll ends at 114170 (114108 + 62). This slice begins 106 bytes later and covers 114276
        ' through 114297.
        Return e.GetString(h, 114276, 22)
    End Function

    Shared Function ddc() As String
        Return e.GetString(h, 49066, 74)
    End Function

    Shared Function ddd() As String
        ' dor ends at 47016 (46984 + 32), where this 70-byte slice starts, so dor and ddd cover
        ' 46984 through 47085 with no gap.
        Return e.GetString(h, 47016, 70)
    End Function

    Shared Function dde() As String
        ' Covers 45630 through 45699. dmc and dot share the start 45752, 52 bytes after this slice
        ' ends.
        Return e.GetString(h, 45630, 70)
    End Function

    Shared Function ddf() As String
        ' ded and dcz end at 85662. This slice starts 184 bytes later, at 85846, and ends at
        ' 85875.
        Return e.GetString(h, 85846, 30)
    End Function

    Shared Function ddg() As String
        Return e.GetString(h, 134976, 34)
    End Function

    Shared Function ddh() As String
        ' Reads 130 bytes, 103324 through 103453. dlo starts 154 bytes after this range ends.
        Return e.GetString(h, 103324, 130)
    End Function

    Shared Function ddi() As String
        ' Reads 8 bytes from 142, so it covers 142 through 149. dhl's slice is the only lower one,
        ' and it ends at 96.
        Return e.GetString(h, 142, 8)
    End Function

    Shared Function ddj() As String
        ' Ends at 27302 (27282 + 20), four bytes short of ddk at 27306. No slice in this class
        ' reads those four bytes.
        Return e.GetString(h, 27282, 20)
    End Function

    Shared Function ddk() As String
        Return e.GetString(h, 27306, 22)
    End Function

    Shared Function ddl() As String
        Return e.GetString(h, 99244, 26)
    End Function

    Shared Function ddm() As String
        Return e.GetString(h, 98714, 24)
    End Function

    Shared Function ddn() As String
        ' dgd ends at 62724 (62638 + 86), exactly where this slice starts, so dgd and ddn cover
        ' 62638 through 62765 back to back.
        Return e.GetString(h, 62724, 42)
    End Function

    Shared Function ddo() As String
        Return e.GetString(h, 56672, 40)
    End Function

    Shared Function ddp() As String
        ' Covers 60408 through 60437. djy ends 300 bytes earlier, at 60108.
        Return e.GetString(h, 60408, 30)
    End Function

    Shared Function ddq() As String
        ' Covers 59652 through 59729. It starts 24 bytes after dmx ends at 59628 and ends 22 bytes
        ' before dgg starts at 59752.
        Return e.GetString(h, 59652, 78)
    End Function

    Shared Function ddr() As String
        ' doe ends at 58118 (58056 + 62), ten bytes before this slice starts at 58128. dft starts
        ' 38 bytes after this one ends.
        Return e.GetString(h, 58128, 50)
    End Function

    ''' <summary>
    ''' dds (56650 to 56711) and ddo (56672 to 56711) share an end. dds also begins exactly where
    ''' dmh ends (56612 + 38).
    ''' </summary>
    Shared Function dds() As String
        Return e.GetString(h, 56650, 62)
    End Function

    Shared Function ddt() As String
        Return e.GetString(h, 36528, 22)
    End Function

    Shared Function ddu() As String
        Return e.GetString(h, 75704, 10)
    End Function

    Shared Function ddv() As String
        ' Reads only 14 bytes, 33084 through 33097. dpd ends 254 bytes earlier, at 32830.
        Return e.GetString(h, 33084, 14)
    End Function

    ''' <summary>
    ''' This slice ends at 131312 (131298 + 14), the offset where dox begins.
    ''' </summary>
    Shared Function ddw() As String
        Return e.GetString(h, 131298, 14)
    End Function

    Shared Function ddx() As String
        ' djg ends at 44236 (44212 + 24), 76 bytes before this slice begins at 44312.
        Return e.GetString(h, 44312, 44)
    End Function

    Shared Function ddy() As String
        ' The run that starts at dio's 34404 stops where this slice ends, at 34450. dkk and dpa,
        ' the next slices up, both start at 34850.
        Return e.GetString(h, 34424, 26)
    End Function

    Shared Function ddz() As String
        ' deb ends at 88446 (88408 + 38), 26 bytes before this slice starts at 88472.
        Return e.GetString(h, 88472, 22)
    End Function

    Shared Function dea() As String
        Return e.GetString(h, 120998, 26)
    End Function

    Shared Function deb() As String
        ' dku ends at 88362 (88346 + 16), 46 bytes before this start.
        Return e.GetString(h, 88408, 38)
    End Function

    Shared Function dec() As String
        ' Covers 119248 through 119287. dkm starts 32 bytes later, at 119320.
        Return e.GetString(h, 119248, 40)
    End Function

    Shared Function ded() As String
        Return e.GetString(h, 85642, 20)
    End Function

    Shared Function dee() As String
        Return e.GetString(h, 112050, 18)
    End Function

    Shared Function def() As String
        ' Covers 85138 through 85159. dkr starts 150 bytes after it, at 85310.
        Return e.GetString(h, 85138, 22)
    End Function

    Shared Function deg() As String
        ' dkg ends at 116802 (116748 + 54), 88 bytes before this 96-byte slice starts.
        Return e.GetString(h, 116890, 96)
    End Function

    Shared Function deh() As String
        Return e.GetString(h, 137076, 44)
    End Function

    Shared Function dei() As String
        ' Covers 264 through 339. ddi ends at 150 and dpe starts at 1212, so no other accessor
        ' reads this range.
        Return e.GetString(h, 264, 76)
    End Function

    ''' <summary>
    ''' dew starts at the same offset, 4590, and reads 50 bytes. dej's 34 bytes are the first part
    ''' of dew's, so a change to bytes 4590 to 4623 alters both texts.
    ''' </summary>
    Shared Function dej() As String
        Return e.GetString(h, 4590, 34)
    End Function

    Shared Function dek() As String
        ' Covers 169032 through 169049. dhp ends below it at 168558, and dnn starts above it at
        ' 169714.
        Return e.GetString(h, 169032, 18)
    End Function

    Shared Function del() As String
        ' Reads 104 bytes, 56230 through 56333. dof starts 44 bytes after it ends, at 56378.
        Return e.GetString(h, 56230, 104)
    End Function

    Shared Function dem() As String
        ' Covers 16706 through 16729, 22 bytes before die begins at 16752.
        Return e.GetString(h, 16706, 24)
    End Function

    Shared Function den() As String
        Return e.GetString(h, 87592, 18)
    End Function

    Shared Function deo() As String
        ' Covers 15746 through 15767 and ends 62 bytes before dpu starts at 15830.
        Return e.GetString(h, 15746, 22)
    End Function

    Shared Function dep() As String
        Return e.GetString(h, 15116, 22)
    End Function

    Shared Function deq() As String
        Return e.GetString(h, 14506, 30)
    End Function

    Shared Function der() As String
        Return e.GetString(h, 48094, 36)
    End Function

    Shared Function des() As String
        ' dij ends at 12720 (12674 + 46), the offset where this 122-byte slice begins, so dij and
        ' des cover 12674 through 12841 as one run.
        Return e.GetString(h, 12720, 122)
    End Function

    Shared Function det() As String
        Return e.GetString(h, 10550, 34)
    End Function

    Shared Function deu() As String
        ' Reads 192 bytes, 9422 through 9613, starting 58 bytes past dbt's end at 9364. div starts
        ' 208 bytes after this slice ends.
        Return e.GetString(h, 9422, 192)
    End Function

    Shared Function dev() As String
        Return e.GetString(h, 75860, 46)
    End Function

    Shared Function dew() As String
        Return e.GetString(h, 4590, 50)
    End Function

    Shared Function dex() As String
        Return e.GetString(h, 110684, 72)
    End Function

    Shared Function dey() As String
        Return e.GetString(h, 60832, 32)
    End Function

    Shared Function dez() As String
        ' Covers 22232 through 22271. dqy ends below it at 21796, and dqx starts above it at
        ' 22978.
        Return e.GetString(h, 22232, 40)
    End Function

    Shared Function dfa() As String
        ' Reads 128 bytes, 24294 through 24421. dpn starts 424 bytes later, at 24846.
        Return e.GetString(h, 24294, 128)
    End Function

    Shared Function dfb() As String
        ' Covers 41782 through 41871. dhj starts 54 bytes after this slice ends.
        Return e.GetString(h, 41782, 90)
    End Function

    Shared Function dfc() As String
        ' Reads ten bytes, 83634 through 83643. dnd starts 72 bytes later, at 83716.
        Return e.GetString(h, 83634, 10)
    End Function

    Shared Function dfd() As String
        Return e.GetString(h, 38498, 16)
    End Function

    Shared Function dfe() As String
        ' dpm ends at 38230 (38178 + 52), 110 bytes before this ten-byte slice.
        Return e.GetString(h, 38340, 10)
    End Function

    Shared Function dff() As String
        Return e.GetString(h, 81578, 14)
    End Function

    Shared Function dfg() As String
        Return e.GetString(h, 80832, 24)
    End Function

    Shared Function dfh() As String
        Return e.GetString(h, 37046, 22)
    End Function

    Shared Function dfi() As String
        ' Covers 79548 through 79579 and ends at 79580, exactly where dqk begins, so dfi and dqk
        ' read one unbroken range to 79597.
        Return e.GetString(h, 79548, 32)
    End Function

    Shared Function dfj() As String
        Return e.GetString(h, 35942, 20)
    End Function

    Shared Function dfk() As String
        Return e.GetString(h, 35824, 18)
    End Function

    Shared Function dfl() As String
        Return e.GetString(h, 35524, 20)
    End Function

    Shared Function dfm() As String
        ' Covers 75012 through 75061. dnm starts 492 bytes after it, at 75554.
        Return e.GetString(h, 75012, 50)
    End Function

    Shared Function dfn() As String
        ' dcl ends at 28900 (28856 + 44), 38 bytes before this slice starts at 28938.
        Return e.GetString(h, 28938, 48)
    End Function

    Shared Function dfo() As String
        ' Ends at 28050 (28010 + 40). dib starts 56 bytes later, at 28106.
        Return e.GetString(h, 28010, 40)
    End Function

    Shared Function dfp() As String
        ' A six-byte slice, 12460 through 12465. It ends 208 bytes before dij starts at 12674.
        Return e.GetString(h, 12460, 6)
    End Function

    Shared Function dfq() As String
        ' Covers 27460 through 27503. ddk ends 132 bytes earlier, at 27328.
        Return e.GetString(h, 27460, 44)
    End Function

    Shared Function dfr() As String
        Return e.GetString(h, 7504, 10)
    End Function

    ''' <summary>
    ''' dfs (26104 + 42) and dih (26092 + 54) both end at 26146, which is where did begins. Growing
    ''' either one would run into did.
    ''' </summary>
    Shared Function dfs() As String
        Return e.GetString(h, 26104, 42)
    End Function

    Shared Function dft() As String
        ' Covers 58216 through 58251. dgi starts 38 bytes after it, at 58290.
        Return e.GetString(h, 58216, 36)
    End Function

    Shared Function dfu() As String
        Return e.GetString(h, 53208, 36)
    End Function

    Shared Function dfv() As String
        ' Reads 148 bytes, 90832 through 90979. dlt and dlu both end 56 bytes before it, at 90776.
        Return e.GetString(h, 90832, 148)
    End Function

    ''' <summary>
    ''' This slice ends at 49630 (49560 + 70), the offset where don begins.
    ''' </summary>
    Shared Function dfw() As String
        Return e.GetString(h, 49560, 70)
    End Function

    Shared Function dfx() As String
        Return e.GetString(h, 86100, 32)
    End Function

    Shared Function dfy() As String
        ' Reads 154 bytes, 46778 through 46931. dor starts 52 bytes after it, and dor then runs on
        ' into ddd.
        Return e.GetString(h, 46778, 154)
    End Function

    Shared Function dfz() As String
        ' dmv ends at 43742 (43712 + 30), 48 bytes before this slice starts at 43790.
        Return e.GetString(h, 43790, 66)
    End Function

    Shared Function dga() As String
        ' Reads 160 bytes, 67816 through 67975. dic ends 254 bytes earlier, at 67562.
        Return e.GetString(h, 67816, 160)
    End Function

    Shared Function dgb() As String
        Return e.GetString(h, 63954, 22)
    End Function

    Shared Function dgc() As String
        Return e.GetString(h, 102120, 16)
    End Function

    Shared Function dgd() As String
        Return e.GetString(h, 62638, 86)
    End Function

    Shared Function dge() As String
        Return e.GetString(h, 60988, 36)
    End Function

    Shared Function dgf() As String
        Return e.GetString(h, 98864, 28)
    End Function

    Shared Function dgg() As String
        Return e.GetString(h, 59752, 36)
    End Function

    Shared Function dgh() As String
        Return e.GetString(h, 97556, 28)
    End Function

    Shared Function dgi() As String
        ' Reads 150 bytes, 58290 through 58439. djk starts 244 bytes after it, at 58684.
        Return e.GetString(h, 58290, 150)
    End Function

    ''' <summary>
    ''' diq ends at 54404, where this slice begins, and this slice ends at 54430 (54404 + 26), where
    ''' dpy begins. The three ranges form an unbroken run.
    ''' </summary>
    Shared Function dgj() As String
        Return e.GetString(h, 54404, 26)
    End Function

    ''' <summary>
    ''' This slice ends at 54008, where diw begins, and diw ends at 54028, where doi and doj begin.
    ''' A longer count here overlaps the next range.
    ''' </summary>
    Shared Function dgk() As String
        Return e.GetString(h, 53972, 36)
    End Function

    Shared Function dgl() As String
        Return e.GetString(h, 73316, 28)
    End Function

    Shared Function dgm() As String
        ' Reads 84 bytes, 79374 through 79457. dfi starts 90 bytes after it, at 79548.
        Return e.GetString(h, 79374, 84)
    End Function

    ''' <summary>
    ''' dgn (107166 + 40) and dgo (107156 + 50) both end at 107206, which is exactly where drb
    ''' begins. Lengthening either one would run into drb's bytes.
    ''' </summary>
    Shared Function dgn() As String
        Return e.GetString(h, 107166, 40)
    End Function

    Shared Function dgo() As String
        Return e.GetString(h, 107156, 50)
    End Function

    Shared Function dgp() As String
        ' Covers 103952 through 103985 and ends at 103986, where drl begins. The two slices read
        ' 103952 through 104007 back to back.
        Return e.GetString(h, 103952, 34)
    End Function

    Shared Function dgq() As String
        Return e.GetString(h, 95748, 44)
    End Function

    Shared Function dgr() As String
        ' Covers 67390 through 67407. djn starts 36 bytes later and dic 116 bytes later.
        Return e.GetString(h, 67390, 18)
    End Function

    Shared Function dgs() As String
        Return e.GetString(h, 89248, 20)
    End Function

    Shared Function dgt() As String
        Return e.GetString(h, 126216, 36)
    End Function

    ''' <summary>
    ''' dgv starts at the same offset, 86482, and reads 48 bytes. These 38 bytes are the first part
    ''' of dgv's.
    ''' </summary>
    Shared Function dgu() As String
        Return e.GetString(h, 86482, 38)
    End Function

    Shared Function dgv() As String
        Return e.GetString(h, 86482, 48)
    End Function

    Shared Function dgw() As String
        ' Ends at 81898 (81848 + 50), where dnf begins. dnf ends at 81930, where dpb begins, and
        ' dpb ends at 81960, where dkp begins, so these four slices read 81848 through 82021 with
        ' no gap. A larger count in any of the first three would run into its neighbour's bytes.
        Return e.GetString(h, 81848, 50)
    End Function

    Shared Function dgx() As String
        ' Covers 80708 through 80753 and ends at 80754, the offset where dkb begins, so the two
        ' texts lie back to back.
        Return e.GetString(h, 80708, 46)
    End Function

    Shared Function dgy() As String
        ' Reads 150 bytes, 148436 through 148585. dhh starts 632 bytes later.
        Return e.GetString(h, 148436, 150)
    End Function

    Shared Function dgz() As String
        Return e.GetString(h, 127116, 44)
    End Function

    Shared Function dha() As String
        Return e.GetString(h, 126386, 44)
    End Function

    Shared Function dhb() As String
        ' dpn ends at 24910 (24846 + 64), 32 bytes before this 44-byte slice.
        Return e.GetString(h, 24942, 44)
    End Function

    Shared Function dhc() As String
        Return e.GetString(h, 155340, 54)
    End Function

    Shared Function dhd() As String
        ' dpz ends at 8724 (8682 + 42), 22 bytes before this slice starts at 8746.
        Return e.GetString(h, 8746, 52)
    End Function

    Shared Function dhe() As String
        ' This slice starts 34 bytes after dqz ends at 20002 and covers 20036 through 20087.
        Return e.GetString(h, 20036, 52)
    End Function

    Shared Function dhf() As String
        Return e.GetString(h, 151896, 60)
    End Function

    Shared Function dhg() As String
        Return e.GetString(h, 150532, 48)
    End Function

    Shared Function dhh() As String
        Return e.GetString(h, 149218, 56)
    End Function

    Shared Function dhi() As String
        ' Ends at 4538 (4446 + 92), 52 bytes before dej and dew share their start at 4590.
        Return e.GetString(h, 4446, 92)
    End Function

    Shared Function dhj() As String
        Return e.GetString(h, 41926, 24)
    End Function

    Shared Function dhk() As String
        ' Covers 41372 through 41425 and ends at 41426, exactly where diu begins. A longer count
        ' here would take in diu's first bytes.
        Return e.GetString(h, 41372, 54)
    End Function

    ''' <summary>
    ''' At 66, this is the lowest offset in this class. No function here reads the bytes before it.
    ''' </summary>
    Shared Function dhl() As String
        Return e.GetString(h, 66, 30)
    End Function

    ''' <summary>
    ''' This slice ends at 171514, further than any other in this class, so it sets the minimum
    ''' length of h.
    ''' </summary>
    Shared Function dhm() As String
        Return e.GetString(h, 171490, 24)
    End Function

    Shared Function dhn() As String
        Return e.GetString(h, 37750, 16)
    End Function

    Shared Function dho() As String
        Return e.GetString(h, 36852, 26)
    End Function

    Shared Function dhp() As String
        Return e.GetString(h, 168536, 22)
    End Function

    Shared Function dhq() As String
        Return e.GetString(h, 168184, 30)
    End Function

    Shared Function dhr() As String
        ' Covers 35360 through 35407. [dim] ends at 35258, 102 bytes before it.
        Return e.GetString(h, 35360, 48)
    End Function

    Shared Function dhs() As String
        Return e.GetString(h, 166954, 40)
    End Function

    Shared Function dht() As String
        Return e.GetString(h, 165780, 48)
    End Function

    Shared Function dhu() As String
        Return e.GetString(h, 164528, 18)
    End Function

    Shared Function dhv() As String
        Return e.GetString(h, 31448, 32)
    End Function

    Shared Function dhw() As String
        Return e.GetString(h, 163574, 26)
    End Function

    Shared Function dhx() As String
        Return e.GetString(h, 162504, 22)
    End Function

    Shared Function dhy() As String
        Return e.GetString(h, 162274, 22)
    End Function

    Shared Function dhz() As String
        ' drm ends at 29546 (29530 + 16), 40 bytes before this 52-byte slice.
        Return e.GetString(h, 29586, 52)
    End Function

    Shared Function dia() As String
        Return e.GetString(h, 161336, 30)
    End Function

    Shared Function dib() As String
        Return e.GetString(h, 28106, 24)
    End Function

    Shared Function ecl() As String
        Return e.GetString(h, 160044, 42)
    End Function

    Shared Function dic() As String
        Return e.GetString(h, 67524, 38)
    End Function

    Shared Function did() As String
        Return e.GetString(h, 26146, 28)
    End Function

    Shared Function die() As String
        Return e.GetString(h, 16752, 52)
    End Function

    ''' <summary>
    ''' dip starts at the same offset, 66246, with 46 bytes. dif's 44 bytes are the first part of
    ''' dip's.
    ''' </summary>
    Shared Function dif() As String
        Return e.GetString(h, 66246, 44)
    End Function

    ''' <summary>
    ''' This slice ends at 59532 (59496 + 36), the offset where djz begins.
    ''' </summary>
    Shared Function dig() As String
        Return e.GetString(h, 59496, 36)
    End Function

    Shared Function dih() As String
        Return e.GetString(h, 26092, 54)
    End Function

    ''' <summary>
    ''' This slice ends at 58056 (58030 + 26), the offset where doe begins.
    ''' </summary>
    Shared Function dii() As String
        Return e.GetString(h, 58030, 26)
    End Function

    Shared Function dij() As String
        Return e.GetString(h, 12674, 46)
    End Function

    Shared Function dik() As String
        Return e.GetString(h, 83122, 12)
    End Function

    Shared Function dil() As String
        Return e.GetString(h, 82922, 46)
    End Function

    ''' <summary>
    ''' The brackets are required because Dim is a reserved word in Visual Basic. Without them this
    ''' declaration does not compile.
    ''' </summary>
    Shared Function [dim]() As String
        ' dki and doz both end at 35204, 26 bytes before this slice starts.
        Return e.GetString(h, 35230, 28)
    End Function

    Shared Function din() As String
        Return e.GetString(h, 76778, 24)
    End Function

    ''' <summary>
    ''' This slice ends at 34424 (34404 + 20), the offset where ddy begins.
    ''' </summary>
    Shared Function dio() As String
        Return e.GetString(h, 34404, 20)
    End Function

    Shared Function dip() As String
        Return e.GetString(h, 66246, 46)
    End Function

    Shared Function diq() As String
        Return e.GetString(h, 54382, 22)
    End Function

    Shared Function dir() As String
        ' Reads six bytes, 1308 through 1313. dkt starts 96 bytes later and reads only 4.
        Return e.GetString(h, 1308, 6)
    End Function

    ''' <summary>
    ''' ecn starts at the same offset, 2346, with 30 bytes. This slice's 8 bytes are the first part
    ''' of ecn's.
    ''' </summary>
    Shared Function dis() As String
        Return e.GetString(h, 2346, 8)
    End Function

    Shared Function dit() As String
        ' ecn ends at 2376 (2346 + 30), 188 bytes before this slice starts at 2564.
        Return e.GetString(h, 2564, 28)
    End Function

    Shared Function diu() As String
        Return e.GetString(h, 41426, 36)
    End Function

    Shared Function div() As String
        Return e.GetString(h, 9822, 24)
    End Function

    Shared Function diw() As String
        Return e.GetString(h, 54008, 20)
    End Function

    Shared Function dix() As String
        ' Reads 114 bytes, 97960 through 98073. drf starts 120 bytes after it, at 98194.
        Return e.GetString(h, 97960, 114)
    End Function

    Shared Function diy() As String
        ' Reads six bytes, 90510 through 90515, ending 150 bytes before dlu starts at 90666.
        Return e.GetString(h, 90510, 6)
    End Function

    Shared Function diz() As String
        Return e.GetString(h, 116302, 46)
    End Function

    Shared Function dja() As String
        ' Reads only four bytes, 5492 through 5495. dqc ends 148 bytes before it, at 5344.
        Return e.GetString(h, 5492, 4)
    End Function

    Shared Function djb() As String
        Return e.GetString(h, 50810, 28)
    End Function

    Shared Function djc() As String
        ' dda ends at 50374 (50320 + 54), 44 bytes before this slice starts at 50418. djb starts
        ' 364 bytes after this one ends.
        Return e.GetString(h, 50418, 28)
    End Function

    Shared Function djd() As String
        Return e.GetString(h, 49902, 40)
    End Function

    Shared Function dje() As String
        Return e.GetString(h, 92498, 36)
    End Function

    Shared Function djf() As String
        Return e.GetString(h, 48022, 34)
    End Function

    Shared Function djg() As String
        Return e.GetString(h, 44212, 24)
    End Function

    Shared Function ecm() As String
        Return e.GetString(h, 132592, 60)
    End Function

    Shared Function djh() As String
        Return e.GetString(h, 45918, 84)
    End Function

    Shared Function dji() As String
        ' Reads eight bytes, 44106 through 44113. dou ends 90 bytes before it, at 44016.
        Return e.GetString(h, 44106, 8)
    End Function

    Shared Function djj() As String
        ' Reads 86 bytes, 129040 through 129125. dlw starts 30 bytes later, at 129156.
        Return e.GetString(h, 129040, 86)
    End Function

    Shared Function djk() As String
        Return e.GetString(h, 58684, 50)
    End Function

    Shared Function djl() As String
        Return e.GetString(h, 100690, 54)
    End Function

    ''' <summary>
    ''' dkv starts at the same offset, 68262, with 8 bytes. Its bytes are the first part of this
    ''' slice's 18.
    ''' </summary>
    Shared Function djm() As String
        Return e.GetString(h, 68262, 18)
    End Function

    Shared Function djn() As String
        Return e.GetString(h, 67444, 18)
    End Function

    Shared Function djo() As String
        ' Covers 63454 through 63479 and ends at 63480, where the six-byte dnz begins, so djo and
        ' dnz read 63454 through 63485 as one run.
        Return e.GetString(h, 63454, 26)
    End Function

    Shared Function djp() As String
        Return e.GetString(h, 66136, 26)
    End Function

    Shared Function djq() As String
        Return e.GetString(h, 65438, 26)
    End Function

    Shared Function djr() As String
        Return e.GetString(h, 108024, 24)
    End Function

    Shared Function djs() As String
        ' Covers 17858 through 17873 and ends at 17874, where dmn begins, so a count above 16 here
        ' would overlap dmn's text.
        Return e.GetString(h, 17858, 16)
    End Function

    Shared Function djt() As String
        Return e.GetString(h, 62242, 20)
    End Function

    Shared Function dju() As String
        Return e.GetString(h, 61970, 24)
    End Function

    Shared Function djv() As String
        Return e.GetString(h, 61686, 24)
    End Function

    Shared Function djw() As String
        Return e.GetString(h, 105546, 18)
    End Function

    Shared Function djx() As String
        Return e.GetString(h, 60730, 30)
    End Function

    Shared Function djy() As String
        Return e.GetString(h, 60082, 26)
    End Function

    Shared Function djz() As String
        ' Ends at 59572 (59532 + 40), 28 bytes before dmx starts at 59600.
        Return e.GetString(h, 59532, 40)
    End Function

    Shared Function dka() As String
        ' Reads 118 bytes, 115516 through 115633. diz starts 668 bytes later.
        Return e.GetString(h, 115516, 118)
    End Function

    Shared Function dkb() As String
        Return e.GetString(h, 80754, 26)
    End Function

    Shared Function dkc() As String
        Return e.GetString(h, 73602, 52)
    End Function

    Shared Function dkd() As String
        Return e.GetString(h, 39144, 38)
    End Function

    Shared Function dke() As String
        Return e.GetString(h, 91828, 48)
    End Function

    Shared Function dkf() As String
        Return e.GetString(h, 41168, 58)
    End Function

    Shared Function dkg() As String
        Return e.GetString(h, 116748, 54)
    End Function

    Shared Function dkh() As String
        Return e.GetString(h, 137584, 32)
    End Function

    Shared Function dki() As String
        Return e.GetString(h, 35186, 18)
    End Function

    Shared Function dkj() As String
        Return e.GetString(h, 58860, 26)
    End Function

    ''' <summary>
    ''' dpa starts at the same offset, 34850, with 20 bytes. This slice's 12 bytes are the first
    ''' part of dpa's.
    ''' </summary>
    Shared Function dkk() As String
        Return e.GetString(h, 34850, 12)
    End Function

    Shared Function dkl() As String
        Return e.GetString(h, 79872, 54)
    End Function

    Shared Function dkm() As String
        Return e.GetString(h, 119320, 38)
    End Function

    Shared Function dkn() As String
        ' Covers 118366 through 118419. dlg ends 24 bytes before it, at 118342, and dle starts 58
        ' bytes after it, at 118478.
        Return e.GetString(h, 118366, 54)
    End Function

    ''' <summary>
    ''' dov's range, 82864 to 82893, lies wholly inside dko's range, 82862 to 82899. Editing dov's
    ''' bytes changes dko as well.
    ''' </summary>
    Shared Function dko() As String
        Return e.GetString(h, 82862, 38)
    End Function

    Shared Function dkp() As String
        Return e.GetString(h, 81960, 62)
    End Function

    Shared Function dkq() As String
        Return e.GetString(h, 84076, 46)
    End Function

    Shared Function dkr() As String
        Return e.GetString(h, 85310, 44)
    End Function

    ''' <summary>
    ''' dmu starts at the same offset, 13328, with 20 bytes. This slice's 10 bytes are the first
    ''' part of dmu's.
    ''' </summary>
    Shared Function dks() As String
        Return e.GetString(h, 13328, 10)
    End Function

    Shared Function dkt() As String
        Return e.GetString(h, 1410, 4)
    End Function

    Shared Function dku() As String
        Return e.GetString(h, 88346, 16)
    End Function

    Shared Function dkv() As String
        Return e.GetString(h, 68262, 8)
    End Function

    Shared Function dkw() As String
        Return e.GetString(h, 86990, 28)
    End Function

    Shared Function dkx() As String
        ' dgv ends at 86530 (86482 + 48), the offset where this slice starts, so dgu, dgv and dkx
        ' read 86482 through 86551 without a gap.
        Return e.GetString(h, 86530, 22)
    End Function

    Shared Function dky() As String
        ' Covers 171062 through 171111. Only dhm, which starts 378 bytes later, reads further into
        ' h.
        Return e.GetString(h, 171062, 50)
    End Function

    Shared Function dkz() As String
        Return e.GetString(h, 127476, 38)
    End Function

    Shared Function dla() As String
        Return e.GetString(h, 126650, 58)
    End Function

    Shared Function dlb() As String
        ' Reads 170 bytes, 39514 through 39683. dcq ends below it at 39234, and dcp starts above
        ' it at 40326.
        Return e.GetString(h, 39514, 170)
    End Function

    Shared Function dlc() As String
        ' Reads 158 bytes, 164958 through 165115. dht starts 664 bytes after it.
        Return e.GetString(h, 164958, 158)
    End Function

    Shared Function dld() As String
        ' These four bytes, 27802 through 27805, are the last four of dqs's range (27752 + 54 =
        ' 27806), so changing them also changes dqs's text.
        Return e.GetString(h, 27802, 4)
    End Function

    Shared Function dle() As String
        Return e.GetString(h, 118478, 4)
    End Function

    Shared Function dlf() As String
        ' Reads four bytes, 30232 through 30235. dpi ends 246 bytes earlier, at 29986.
        Return e.GetString(h, 30232, 4)
    End Function

    Shared Function dlg() As String
        Return e.GetString(h, 118336, 6)
    End Function

    Shared Function dlh() As String
        ' Covers 118330 through 118335 and ends at 118336, where dlg begins, so the two six-byte
        ' slices read one 12-byte run.
        Return e.GetString(h, 118330, 6)
    End Function

    Shared Function dli() As String
        ' Reads six bytes from 118144. dlj ends 254 bytes before it, at 117890.
        Return e.GetString(h, 118144, 6)
    End Function

    Shared Function dlj() As String
        Return e.GetString(h, 117842, 48)
    End Function

    ''' <summary>
    ''' This slice ends at 159750 (159722 + 28), the offset where dqm begins.
    ''' </summary>
    Shared Function dlk() As String
        Return e.GetString(h, 159722, 28)
    End Function

    Shared Function dll() As String
        Return e.GetString(h, 114108, 62)
    End Function

    Shared Function dlm() As String
        ' Reads 214 bytes, 112554 through 112767, more than every slice except dro, dcr and dln.
        ' doa ends 88 bytes before it.
        Return e.GetString(h, 112554, 214)
    End Function

    Shared Function dln() As String
        ' Reads 226 bytes, 108072 through 108297. djr ends 24 bytes before it, and drj starts 40
        ' bytes after it.
        Return e.GetString(h, 108072, 226)
    End Function

    Shared Function dlo() As String
        ' Reads 104 bytes, 103608 through 103711. dgp starts 240 bytes later.
        Return e.GetString(h, 103608, 104)
    End Function

    ''' <summary>
    ''' dlq starts 4 bytes earlier, at 99386, and reads 94 bytes. Both slices end at 99480, so dlp's
    ''' bytes are the tail of dlq's, and editing them changes both texts.
    ''' </summary>
    Shared Function dlp() As String
        Return e.GetString(h, 99390, 90)
    End Function

    Shared Function dlq() As String
        Return e.GetString(h, 99386, 94)
    End Function

    ''' <summary>
    ''' dls reads 98 bytes from 94866 and dlr reads 94 bytes from 94870. Both end at 94964, so dlr's
    ''' bytes are the tail of dls's.
    ''' </summary>
    Shared Function dlr() As String
        Return e.GetString(h, 94870, 94)
    End Function

    Shared Function dls() As String
        Return e.GetString(h, 94866, 98)
    End Function

    ''' <summary>
    ''' dlu reads 110 bytes from 90666 and dlt reads 106 bytes from 90670. Both end at 90776, so a
    ''' change inside dlt's range also changes dlu.
    ''' </summary>
    Shared Function dlt() As String
        Return e.GetString(h, 90670, 106)
    End Function

    Shared Function dlu() As String
        Return e.GetString(h, 90666, 110)
    End Function

    Shared Function dlv() As String
        Return e.GetString(h, 128276, 46)
    End Function

    Shared Function dlw() As String
        Return e.GetString(h, 129156, 30)
    End Function

    Shared Function dlx() As String
        ' dly ends at 129982 (129952 + 30), 276 bytes before this slice starts at 130258.
        Return e.GetString(h, 130258, 16)
    End Function

    Shared Function dly() As String
        Return e.GetString(h, 129952, 30)
    End Function

    Shared Function dlz() As String
        Return e.GetString(h, 2716, 16)
    End Function

    Shared Function dma() As String
        Return e.GetString(h, 86428, 26)
    End Function

    Shared Function dmb() As String
        ' Covers 1468 through 1485. dkt ends 54 bytes before it, at 1414.
        Return e.GetString(h, 1468, 18)
    End Function

    ''' <summary>
    ''' dot starts at the same offset, 45752, with 36 bytes. This slice's 24 bytes are the first
    ''' part of dot's.
    ''' </summary>
    Shared Function dmc() As String
        Return e.GetString(h, 45752, 24)
    End Function

    Shared Function dmd() As String
        Return e.GetString(h, 133132, 36)
    End Function

    ''' <summary>
    ''' dos starts at the same offset, 3848, with 30 bytes, so its bytes are the first part of this
    ''' slice's 64.
    ''' </summary>
    Shared Function dme() As String
        Return e.GetString(h, 3848, 64)
    End Function

    ''' <summary>
    ''' dpf starts at the same offset, 10872, with 28 bytes, so its bytes are the first part of this
    ''' slice's 40.
    ''' </summary>
    Shared Function dmf() As String
        Return e.GetString(h, 10872, 40)
    End Function

    Shared Function dmg() As String
        Return e.GetString(h, 139474, 40)
    End Function

    ''' <summary>
    ''' dph starts at the same offset, 56612, and reads 26 bytes. dph's bytes are the first part of
    ''' this slice's 38.
    ''' </summary>
    Shared Function dmh() As String
        Return e.GetString(h, 56612, 38)
    End Function

    Shared Function dmi() As String
        Return e.GetString(h, 140684, 36)
    End Function

    Shared Function dmj() As String
        ' drc ends at 144396 (144366 + 30), 54 bytes before this 68-byte slice begins.
        Return e.GetString(h, 144450, 68)
    End Function

    Shared Function dmk() As String
        Return e.GetString(h, 16386, 12)
    End Function

    ''' <summary>
    ''' dmm starts at the same offset, 15988, with 28 bytes, so its bytes are the first part of this
    ''' slice's 30.
    ''' </summary>
    Shared Function dml() As String
        Return e.GetString(h, 15988, 30)
    End Function

    Shared Function dmm() As String
        Return e.GetString(h, 15988, 28)
    End Function

    Shared Function dmn() As String
        Return e.GetString(h, 17874, 18)
    End Function

    Shared Function dmo() As String
        Return e.GetString(h, 94814, 28)
    End Function

    ''' <summary>
    ''' dmq starts at the same offset, 94320, with 34 bytes, so its bytes are the first part of this
    ''' slice's 46.
    ''' </summary>
    Shared Function dmp() As String
        Return e.GetString(h, 94320, 46)
    End Function

    Shared Function dmq() As String
        Return e.GetString(h, 94320, 34)
    End Function

    Shared Function dmr() As String
        Return e.GetString(h, 140142, 56)
    End Function

    Shared Function dms() As String
        ' dfv ends at 90980, 190 bytes before this slice starts at 91170.
        Return e.GetString(h, 91170, 44)
    End Function

    Shared Function dmt() As String
        Return e.GetString(h, 138042, 30)
    End Function

    Shared Function dmu() As String
        Return e.GetString(h, 13328, 20)
    End Function

    Shared Function dmv() As String
        Return e.GetString(h, 43712, 30)
    End Function

    Shared Function dmw() As String
        Return e.GetString(h, 88948, 40)
    End Function

    Shared Function dmx() As String
        Return e.GetString(h, 59600, 28)
    End Function

    Shared Function dmy() As String
        Return e.GetString(h, 86746, 30)
    End Function

    Shared Function dmz() As String
        Return e.GetString(h, 86290, 38)
    End Function

    Shared Function dna() As String
        Return e.GetString(h, 85554, 28)
    End Function

    ''' <summary>
    ''' dnj starts at the same offset, 78018, with 38 bytes. That offset is also where dpg ends
    ''' (77994 + 24).
    ''' </summary>
    Shared Function dnb() As String
        Return e.GetString(h, 78018, 26)
    End Function

    Shared Function dnc() As String
        Return e.GetString(h, 84428, 20)
    End Function

    Shared Function dnd() As String
        ' Covers 83716 through 83765 and ends at 83766, where doy begins, so dnd and doy read
        ' 83716 through 83801 as one run.
        Return e.GetString(h, 83716, 50)
    End Function

    Shared Function dne() As String
        Return e.GetString(h, 82604, 38)
    End Function

    Shared Function dnf() As String
        Return e.GetString(h, 81898, 32)
    End Function

    Shared Function dng() As String
        ' dqj ends at 81182 (81128 + 54), exactly where this slice begins, so dqj and dng cover
        ' 81128 through 81219 back to back.
        Return e.GetString(h, 81182, 38)
    End Function

    Shared Function dnh() As String
        Return e.GetString(h, 79958, 10)
    End Function

    Shared Function dni() As String
        Return e.GetString(h, 79722, 50)
    End Function

    Shared Function dnj() As String
        Return e.GetString(h, 78018, 38)
    End Function

    Shared Function dnk() As String
        Return e.GetString(h, 77696, 30)
    End Function

    Shared Function dnl() As String
        Return e.GetString(h, 77144, 60)
    End Function

    Shared Function dnm() As String
        Return e.GetString(h, 75554, 48)
    End Function

    Shared Function dnn() As String
        Return e.GetString(h, 169714, 46)
    End Function

    Shared Function dno() As String
        Return e.GetString(h, 73180, 34)
    End Function

    Shared Function dnp() As String
        Return e.GetString(h, 72492, 42)
    End Function

    Shared Function dnq() As String
        Return e.GetString(h, 167378, 30)
    End Function

    Shared Function dnr() As String
        Return e.GetString(h, 71630, 54)
    End Function

    Shared Function dns() As String
        Return e.GetString(h, 70064, 16)
    End Function

    Shared Function dnt() As String
        Return e.GetString(h, 69810, 50)
    End Function

    Shared Function dnu() As String
        Return e.GetString(h, 69046, 38)
    End Function

    Shared Function dnv() As String
        Return e.GetString(h, 162154, 42)
    End Function

    Shared Function dnw() As String
        Return e.GetString(h, 66908, 24)
    End Function

    Shared Function dnx() As String
        Return e.GetString(h, 161246, 58)
    End Function

    Shared Function dny() As String
        Return e.GetString(h, 113706, 46)
    End Function

    Shared Function dnz() As String
        Return e.GetString(h, 63480, 6)
    End Function

    Shared Function doa() As String
        Return e.GetString(h, 112388, 78)
    End Function

    Shared Function dob() As String
        Return e.GetString(h, 111222, 66)
    End Function

    Shared Function doc() As String
        Return e.GetString(h, 109662, 72)
    End Function

    Shared Function dod() As String
        Return e.GetString(h, 107846, 28)
    End Function

    Shared Function doe() As String
        Return e.GetString(h, 58056, 62)
    End Function

    Shared Function dof() As String
        Return e.GetString(h, 56378, 18)
    End Function

    Shared Function dog() As String
        Return e.GetString(h, 105758, 40)
    End Function

    Shared Function doh() As String
        ' This slice, 10748 through 10777, lies wholly inside dpx's range, 10726 through 10777.
        ' Both end at 10778, so editing these bytes changes both texts.
        Return e.GetString(h, 10748, 30)
    End Function

    ''' <summary>
    ''' doj starts at the same offset, 54028, and reads 32 bytes. Its text comes from the first part
    ''' of doi's 44 bytes.
    ''' </summary>
    Shared Function doi() As String
        Return e.GetString(h, 54028, 44)
    End Function

    Shared Function doj() As String
        Return e.GetString(h, 54028, 32)
    End Function

    Shared Function dok() As String
        Return e.GetString(h, 51842, 40)
    End Function

    Shared Function dol() As String
        Return e.GetString(h, 100892, 44)
    End Function

    Shared Function dom() As String
        ' Covers 146056 through 146099 and ends at 146100, the offset where dra begins, so the two
        ' slices read one run to 146129.
        Return e.GetString(h, 146056, 44)
    End Function

    Shared Function don() As String
        Return e.GetString(h, 49630, 32)
    End Function

    Shared Function doo() As String
        Return e.GetString(h, 48494, 54)
    End Function

    Shared Function dop() As String
        ' Reads four bytes, 4804 through 4807. dew ends 164 bytes before it, at 4640.
        Return e.GetString(h, 4804, 4)
    End Function

    Shared Function doq() As String
        ' Covers 34240 through 34271. dio starts 132 bytes later, at 34404.
        Return e.GetString(h, 34240, 32)
    End Function

    Shared Function dor() As String
        Return e.GetString(h, 46984, 32)
    End Function

    Shared Function dos() As String
        Return e.GetString(h, 3848, 30)
    End Function

    Shared Function dot() As String
        Return e.GetString(h, 45752, 36)
    End Function

    Shared Function dou() As String
        Return e.GetString(h, 43982, 34)
    End Function

    Shared Function dov() As String
        Return e.GetString(h, 82864, 30)
    End Function

    Shared Function dow() As String
        Return e.GetString(h, 38078, 16)
    End Function

    Shared Function dox() As String
        Return e.GetString(h, 131312, 44)
    End Function

    Shared Function doy() As String
        Return e.GetString(h, 83766, 36)
    End Function

    ''' <summary>
    ''' dpc (35180 + 18) and dki (35186 + 18) both lie inside this slice's range, 35180 to 35203.
    ''' dki and doz also end on the same byte.
    ''' </summary>
    Shared Function doz() As String
        Return e.GetString(h, 35180, 24)
    End Function

    Shared Function dpa() As String
        Return e.GetString(h, 34850, 20)
    End Function

    Shared Function dpb() As String
        Return e.GetString(h, 81930, 30)
    End Function

    Shared Function dpc() As String
        Return e.GetString(h, 35180, 18)
    End Function

    Shared Function dpd() As String
        Return e.GetString(h, 32804, 26)
    End Function

    Shared Function dpe() As String
        ' Covers 1212 through 1239. dir starts 68 bytes later, at 1308.
        Return e.GetString(h, 1212, 28)
    End Function

    Shared Function dpf() As String
        Return e.GetString(h, 10872, 28)
    End Function

    Shared Function dpg() As String
        Return e.GetString(h, 77994, 24)
    End Function

    Shared Function dph() As String
        Return e.GetString(h, 56612, 26)
    End Function

    Shared Function dpi() As String
        Return e.GetString(h, 29938, 48)
    End Function

    Shared Function dpj() As String
        ' Reads 68 bytes, 76012 through 76079. dev ends 106 bytes before it.
        Return e.GetString(h, 76012, 68)
    End Function

    ''' <summary>
    ''' This slice ends at 28010, the exact offset where dfo begins, so a longer count would spill
    ''' into dfo's bytes.
    ''' </summary>
    Shared Function dpk() As String
        Return e.GetString(h, 27954, 56)
    End Function

    Shared Function dpl() As String
        ' Covers 26972 through 27027. ddj starts 254 bytes later, at 27282.
        Return e.GetString(h, 26972, 56)
    End Function

    Shared Function dpm() As String
        Return e.GetString(h, 38178, 52)
    End Function

    Shared Function dpn() As String
        Return e.GetString(h, 24846, 64)
    End Function

    ''' <summary>
    ''' dpp starts at the same offset, 23364, with 48 bytes, so its bytes are the first part of this
    ''' slice's 60.
    ''' </summary>
    Shared Function dpo() As String
        Return e.GetString(h, 23364, 60)
    End Function

    Shared Function dpp() As String
        Return e.GetString(h, 23364, 48)
    End Function

    Shared Function dpq() As String
        Return e.GetString(h, 20568, 52)
    End Function

    Shared Function dpr() As String
        Return e.GetString(h, 19278, 68)
    End Function

    Shared Function dps() As String
        Return e.GetString(h, 18422, 56)
    End Function

    Shared Function dpt() As String
        ' Reads 88 bytes, 17372 through 17459. djs starts 398 bytes after this slice ends.
        Return e.GetString(h, 17372, 88)
    End Function

    Shared Function dpu() As String
        Return e.GetString(h, 15830, 76)
    End Function

    Shared Function dpv() As String
        Return e.GetString(h, 13588, 82)
    End Function

    Shared Function dpw() As String
        Return e.GetString(h, 11998, 72)
    End Function

    Shared Function dpx() As String
        Return e.GetString(h, 10726, 52)
    End Function

    Shared Function dpy() As String
        ' Ends at 54484 (54430 + 54), 540 bytes before dcx begins at 55024.
        Return e.GetString(h, 54430, 54)
    End Function

    Shared Function dpz() As String
        Return e.GetString(h, 8682, 42)
    End Function

    Shared Function dqa() As String
        Return e.GetString(h, 8012, 50)
    End Function

    Shared Function dqb() As String
        Return e.GetString(h, 51220, 54)
    End Function

    Shared Function dqc() As String
        Return e.GetString(h, 5290, 54)
    End Function

    Shared Function dqd() As String
        ' dme ends at 3912 (3848 + 64), 164 bytes before this slice starts.
        Return e.GetString(h, 4076, 42)
    End Function

    Shared Function dqe() As String
        Return e.GetString(h, 3296, 50)
    End Function

    Shared Function ecn() As String
        Return e.GetString(h, 2346, 30)
    End Function

    Shared Function dqf() As String
        Return e.GetString(h, 167188, 30)
    End Function

    Shared Function dqg() As String
        Return e.GetString(h, 163796, 32)
    End Function

    Shared Function dqh() As String
        Return e.GetString(h, 162694, 54)
    End Function

    Shared Function dqi() As String
        Return e.GetString(h, 81798, 24)
    End Function

    Shared Function dqj() As String
        Return e.GetString(h, 81128, 54)
    End Function

    Shared Function dqk() As String
        Return e.GetString(h, 79580, 18)
    End Function

    Shared Function dql() As String
        Return e.GetString(h, 160576, 24)
    End Function

    Shared Function dqm() As String
        Return e.GetString(h, 159750, 54)
    End Function

    Shared Function dqn() As String
        Return e.GetString(h, 159112, 28)
    End Function

    Shared Function dqo() As String
        Return e.GetString(h, 158532, 34)
    End Function

    Shared Function dqp() As String
        Return e.GetString(h, 157568, 54)
    End Function

    Shared Function dqq() As String
        Return e.GetString(h, 28794, 28)
    End Function

    Shared Function dqr() As String
        Return e.GetString(h, 155622, 30)
    End Function

    Shared Function dqs() As String
        Return e.GetString(h, 27752, 54)
    End Function

    Shared Function dqt() As String
        Return e.GetString(h, 153802, 36)
    End Function

    Shared Function dqu() As String
        ' Covers 25838 through 25871. dck, which starts at 25614, ends 76 bytes before it, at
        ' 25762.
        Return e.GetString(h, 25838, 34)
    End Function

    Shared Function dqv() As String
        ' Ends at 25490 (25436 + 54), 124 bytes before dck starts at 25614.
        Return e.GetString(h, 25436, 54)
    End Function

    Shared Function dqw() As String
        Return e.GetString(h, 69648, 54)
    End Function

    Shared Function dqx() As String
        Return e.GetString(h, 22978, 54)
    End Function

    Shared Function dqy() As String
        Return e.GetString(h, 21742, 54)
    End Function

    Shared Function dqz() As String
        Return e.GetString(h, 19948, 54)
    End Function

    Shared Function dra() As String
        Return e.GetString(h, 146100, 30)
    End Function

    Shared Function drb() As String
        Return e.GetString(h, 107206, 26)
    End Function

    Shared Function drc() As String
        Return e.GetString(h, 144366, 30)
    End Function

    Shared Function drd() As String
        Return e.GetString(h, 29244, 38)
    End Function

    Shared Function dre() As String
        ' Reads 122 bytes, 147782 through 147903. dgy starts 532 bytes later.
        Return e.GetString(h, 147782, 122)
    End Function

    Shared Function drf() As String
        Return e.GetString(h, 98194, 28)
    End Function

    Shared Function drg() As String
        ' Covers 19870 through 19931. dqz starts 16 bytes after it, at 19948.
        Return e.GetString(h, 19870, 62)
    End Function

    Shared Function drh() As String
        ' This 78-byte slice covers 26464 through 26541 and ends exactly where dcj begins. With
        ' dcj, whose range also holds dcm's, the run reaches 26593 without a gap.
        Return e.GetString(h, 26464, 78)
    End Function

    Shared Function dri() As String
        Return e.GetString(h, 123714, 22)
    End Function

    Shared Function drj() As String
        Return e.GetString(h, 108338, 40)
    End Function

    Shared Function eco() As String
        ' Covers 149684 through 149701. dhh ends 410 bytes earlier, and dhg starts 830 bytes
        ' later.
        Return e.GetString(h, 149684, 18)
    End Function

    Shared Function drk() As String
        Return e.GetString(h, 104728, 40)
    End Function

    Shared Function drl() As String
        Return e.GetString(h, 103986, 22)
    End Function

    Shared Function drm() As String
        Return e.GetString(h, 29530, 16)
    End Function

    Shared Function drn() As String
        Return e.GetString(h, 106746, 14)
    End Function

    ''' <summary>
    ''' At 358 bytes, from 162970 to 163327, this is the longest slice in this class.
    ''' </summary>
    Shared Function dro() As String
        Return e.GetString(h, 162970, 358)
    End Function

    Shared Function drp() As String
        Return e.GetString(h, 32200, 14)
    End Function

    Shared Function drq() As String
        ' Reads 72 bytes, 167034 through 167105. dhs ends 40 bytes before it, at 166994, and dqf
        ' starts 82 bytes after it.
        Return e.GetString(h, 167034, 72)
    End Function

    Shared Function drr() As String
        ' Reads 182 bytes, 122390 through 122571. dri starts 1142 bytes later.
        Return e.GetString(h, 122390, 182)
    End Function

    Shared Function drs() As String
        ' Covers 3046 through 3077. dqe starts 218 bytes later, at 3296.
        Return e.GetString(h, 3046, 32)
    End Function

End Class
End Namespace
