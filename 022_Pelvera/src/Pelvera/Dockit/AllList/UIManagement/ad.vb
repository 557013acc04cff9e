' Returns text by decoding fixed slices of one shared byte array. Each function passes the field
' h, its own hard-coded byte offset and its own byte count to the shared encoding e, and returns
' the string that comes back. No function takes arguments or changes state, so the only shared
' state is the pair h and e, and both must be assigned before the first call. Callers may use the
' getters in any order and any number of times; each call decodes again, because nothing is cached
' here. Many getters read the same, overlapping or touching byte ranges, so an edit to h can
' change several results at once.
Namespace Pelvera.Dockit.AllList.UIManagement
Partial Friend NotInheritable Class ad

    ''' <summary>
    ''' Backing bytes for every getter below. On a Shared field, ReadOnly means only a shared
    ''' initializer or a shared constructor of this class can assign it. After that the reference
    ''' cannot change, although code that holds the array could still write to its elements. The
    ''' range that ends highest is adv's, which starts at 95140 and reads 192 bytes, so h needs at
    ''' least 95332 bytes. If h is shorter, adv throws. If h is Nothing, every getter throws
    ''' ArgumentNullException from GetString.
    ''' </summary>
    Friend Shared ReadOnly h As Byte()
    ''' <summary>
    ''' Decoder applied to each slice. Every count below counts bytes, not characters, so the length
    ''' of each result depends on e: a one-byte-per-character encoding turns count 34 into 34
    ''' characters, and a two-byte one turns it into 17. If e is Nothing, every getter fails with
    ''' NullReferenceException before h is read. Replacing e without matching how the bytes in h
    ''' were laid out changes the text that every getter returns.
    ''' </summary>
    Friend Shared ReadOnly e As System.Text.Encoding

    ''' <summary>
    ''' Reads the 162 bytes at positions 20634 through 20795. GetString needs a non-negative offset
    ''' and needs offset plus count to be no more than h.Length. When that fails it throws
    ''' ArgumentOutOfRangeException; it does not return a shorter string. So this getter needs h to
    ''' hold at least 20796 bytes, and the same check, with its own numbers, guards every function
    ''' in the class.
    ''' </summary>
    Friend Shared Function og() As String
        Return e.GetString(h, 20634, 162)
    End Function

    Friend Shared Function oh() As String
        Return e.GetString(h, 16982, 34)
    End Function

    Friend Shared Function oi() As String
        Return e.GetString(h, 75366, 18)
    End Function

    Friend Shared Function oj() As String
        Return e.GetString(h, 16278, 30)
    End Function

    Friend Shared Function ok() As String
        Return e.GetString(h, 15246, 170)
    End Function

    Friend Shared Function ol() As String
        Return e.GetString(h, 6418, 32)
    End Function

    Friend Shared Function om() As String
        Return e.GetString(h, 8384, 34)
    End Function

    Friend Shared Function oo() As String
        Return e.GetString(h, 57974, 34)
    End Function

    Friend Shared Function op() As String
        Return e.GetString(h, 56648, 26)
    End Function

    Friend Shared Function oq() As String
        Return e.GetString(h, 738, 26)
    End Function

    Friend Shared Function os() As String
        Return e.GetString(h, 59138, 42)
    End Function

    ''' <summary>
    ''' Shares start byte 902 with vd (count 30) and va (count 38). The three ranges are 902–909,
    ''' 902–931 and 902–939, so editing bytes 902–909 changes all three results. This range also
    ''' begins exactly where adu's 44 bytes from 858 end, so adu and ot touch without overlapping.
    ''' Moving either offset by even one byte would make them overlap or leave a gap.
    ''' </summary>
    Friend Shared Function ot() As String
        Return e.GetString(h, 902, 8)
    End Function

    Friend Shared Function ou() As String
        Return e.GetString(h, 10406, 28)
    End Function

    ''' <summary>
    ''' Covers bytes 60284–60309. The 12 bytes that qd reads, 60288–60299, lie wholly inside this
    ''' range, 4 bytes after its start. Any change to those twelve bytes alters both strings, while
    ''' bytes 60284–60287 and 60300–60309 affect only this one.
    ''' </summary>
    Friend Shared Function ov() As String
        Return e.GetString(h, 60284, 26)
    End Function

    Friend Shared Function ow() As String
        Return e.GetString(h, 61738, 46)
    End Function

    Friend Shared Function ox() As String
        Return e.GetString(h, 62452, 34)
    End Function

    Friend Shared Function oy() As String
        Return e.GetString(h, 69478, 32)
    End Function

    Friend Shared Function oz() As String
        Return e.GetString(h, 75044, 30)
    End Function

    Friend Shared Function pa() As String
        Return e.GetString(h, 13888, 34)
    End Function

    Friend Shared Function pb() As String
        Return e.GetString(h, 62976, 36)
    End Function

    Friend Shared Function pc() As String
        Return e.GetString(h, 24694, 40)
    End Function

    ''' <summary>
    ''' Reads 58 bytes, 8360–8417. Two other getters sit inside this range: um reads 8370–8397, and
    ''' om reads 8384–8417, so om ends on the same last byte as this one. An edit anywhere in
    ''' 8384–8397 therefore changes pd, um and om together. Changing pd's count alone would not move
    ''' the bytes the other two read.
    ''' </summary>
    Friend Shared Function pd() As String
        Return e.GetString(h, 8360, 58)
    End Function

    Friend Shared Function pe() As String
        Return e.GetString(h, 88840, 10)
    End Function

    Friend Shared Function pf() As String
        Return e.GetString(h, 67006, 48)
    End Function

    Friend Shared Function pg() As String
        Return e.GetString(h, 89566, 40)
    End Function

    Friend Shared Function ph() As String
        Return e.GetString(h, 958, 8)
    End Function

    Friend Shared Function pi() As String
        Return e.GetString(h, 37060, 24)
    End Function

    Friend Shared Function pj() As String
        Return e.GetString(h, 38584, 26)
    End Function

    Friend Shared Function pk() As String
        Return e.GetString(h, 64434, 60)
    End Function

    Friend Shared Function pl() As String
        Return e.GetString(h, 87182, 34)
    End Function

    Friend Shared Function pm() As String
        Return e.GetString(h, 65812, 32)
    End Function

    Friend Shared Function pn() As String
        Return e.GetString(h, 440, 10)
    End Function

    ''' <summary>
    ''' Reads 14 bytes from 12642, the first 14 of the 52 that aba reads from the same offset. aba
    ''' ends at 12693, and qc starts at 12694. So po, aba and qc cover a run of bytes with no gap:
    ''' po is the start of aba, and qc follows aba.
    ''' </summary>
    Friend Shared Function po() As String
        Return e.GetString(h, 12642, 14)
    End Function

    Friend Shared Function pp() As String
        Return e.GetString(h, 7440, 10)
    End Function

    Friend Shared Function pq() As String
        Return e.GetString(h, 6248, 38)
    End Function

    Friend Shared Function pr() As String
        Return e.GetString(h, 12594, 24)
    End Function

    Friend Shared Function ps() As String
        Return e.GetString(h, 68724, 32)
    End Function

    Friend Shared Function pt() As String
        Return e.GetString(h, 70116, 34)
    End Function

    Friend Shared Function pu() As String
        Return e.GetString(h, 69246, 22)
    End Function

    ''' <summary>
    ''' Starts at 10374, the same byte as px, but reads 24 bytes instead of 32, so its range
    ''' 10374–10397 lies inside px's 10374–10405. aac's 52 bytes from 10322 end at 10373, and ou
    ''' starts at 10406. aac, px and ou therefore form one run with no gap, and pv covers part of
    ''' it.
    ''' </summary>
    Friend Shared Function pv() As String
        Return e.GetString(h, 10374, 24)
    End Function

    Friend Shared Function pw() As String
        Return e.GetString(h, 72202, 48)
    End Function

    Friend Shared Function px() As String
        Return e.GetString(h, 10374, 32)
    End Function

    Friend Shared Function py() As String
        Return e.GetString(h, 70720, 36)
    End Function

    Friend Shared Function pz() As String
        Return e.GetString(h, 74962, 36)
    End Function

    Friend Shared Function qa() As String
        Return e.GetString(h, 74184, 36)
    End Function

    Friend Shared Function qb() As String
        Return e.GetString(h, 73378, 34)
    End Function

    Friend Shared Function qc() As String
        Return e.GetString(h, 12694, 12)
    End Function

    Friend Shared Function qd() As String
        Return e.GetString(h, 60288, 12)
    End Function

    Friend Shared Function qe() As String
        Return e.GetString(h, 54022, 18)
    End Function

    Friend Shared Function qf() As String
        Return e.GetString(h, 75352, 14)
    End Function

    Friend Shared Function qg() As String
        Return e.GetString(h, 49496, 12)
    End Function

    Friend Shared Function qh() As String
        Return e.GetString(h, 23510, 26)
    End Function

    Friend Shared Function qi() As String
        Return e.GetString(h, 76620, 22)
    End Function

    Friend Shared Function qj() As String
        Return e.GetString(h, 77268, 30)
    End Function

    Friend Shared Function qk() As String
        Return e.GetString(h, 24746, 58)
    End Function

    Friend Shared Function ql() As String
        Return e.GetString(h, 87986, 44)
    End Function

    Friend Shared Function qm() As String
        Return e.GetString(h, 82302, 208)
    End Function

    Friend Shared Function qn() As String
        Return e.GetString(h, 77490, 10)
    End Function

    ''' <summary>
    ''' Reads only 4 bytes, 182–185. With a two-byte encoding that is two characters; with a
    ''' one-byte encoding it is four. Because the count is this small, a one-byte shift in the
    ''' offset changes the whole result and does not just trim it.
    ''' </summary>
    Friend Shared Function qo() As String
        Return e.GetString(h, 182, 4)
    End Function

    Friend Shared Function qp() As String
        Return e.GetString(h, 86026, 64)
    End Function

    Friend Shared Function qq() As String
        Return e.GetString(h, 84616, 38)
    End Function

    Friend Shared Function qr() As String
        Return e.GetString(h, 90606, 28)
    End Function

    Friend Shared Function qs() As String
        Return e.GetString(h, 89728, 74)
    End Function

    Friend Shared Function qt() As String
        Return e.GetString(h, 86572, 40)
    End Function

    Friend Shared Function qu() As String
        Return e.GetString(h, 14634, 24)
    End Function

    Friend Shared Function qv() As String
        Return e.GetString(h, 47050, 38)
    End Function

    Friend Shared Function qw() As String
        Return e.GetString(h, 81774, 46)
    End Function

    Friend Shared Function qx() As String
        Return e.GetString(h, 65536, 34)
    End Function

    Friend Shared Function qy() As String
        Return e.GetString(h, 15702, 32)
    End Function

    ''' <summary>
    ''' Covers 92370–92415, and ach's 16 bytes begin at 92416, directly after it. The two ranges
    ''' touch without overlapping, so growing this count would make qz take in ach's leading bytes.
    ''' </summary>
    Friend Shared Function qz() As String
        Return e.GetString(h, 92370, 46)
    End Function

    Friend Shared Function ra() As String
        Return e.GetString(h, 74134, 34)
    End Function

    Friend Shared Function rb() As String
        Return e.GetString(h, 15528, 34)
    End Function

    Friend Shared Function rc() As String
        Return e.GetString(h, 93354, 46)
    End Function

    Friend Shared Function rd() As String
        Return e.GetString(h, 37218, 12)
    End Function

    Friend Shared Function re() As String
        Return e.GetString(h, 1664, 36)
    End Function

    ''' <summary>
    ''' Reads 48 bytes, 726–773. oq's 26 bytes, 738–763, lie entirely inside this range. Any edit to
    ''' those bytes changes both rf and oq, while the 12 leading and 10 trailing bytes belong to rf
    ''' alone.
    ''' </summary>
    Friend Shared Function rf() As String
        Return e.GetString(h, 726, 48)
    End Function

    Friend Shared Function rg() As String
        Return e.GetString(h, 49788, 36)
    End Function

    Friend Shared Function rh() As String
        Return e.GetString(h, 5080, 86)
    End Function

    Friend Shared Function ri() As String
        Return e.GetString(h, 3106, 52)
    End Function

    Friend Shared Function rj() As String
        Return e.GetString(h, 6286, 52)
    End Function

    Friend Shared Function rk() As String
        Return e.GetString(h, 7038, 22)
    End Function

    Friend Shared Function rl() As String
        Return e.GetString(h, 48028, 58)
    End Function

    ''' <summary>
    ''' Starts at 11566, like rn, and reads 42 bytes against rn's 30. rn's range, 11566–11595, is
    ''' the first part of this one, 11566–11607. Changing bytes in rn's part changes both results,
    ''' while the last 12 bytes affect only rm.
    ''' </summary>
    Friend Shared Function rm() As String
        Return e.GetString(h, 11566, 42)
    End Function

    Friend Shared Function rn() As String
        Return e.GetString(h, 11566, 30)
    End Function

    Friend Shared Function ro() As String
        Return e.GetString(h, 478, 12)
    End Function

    Friend Shared Function rp() As String
        Return e.GetString(h, 74440, 48)
    End Function

    ''' <summary>
    ''' Reads 46 bytes, 17354–17399, and ti reads the first 34 of them from the same offset. Because
    ''' the start is shared, the two results differ only by what bytes 17388–17399 decode to. Those
    ''' twelve bytes belong to this getter alone.
    ''' </summary>
    Friend Shared Function rq() As String
        Return e.GetString(h, 17354, 46)
    End Function

    Friend Shared Function rr() As String
        Return e.GetString(h, 60864, 50)
    End Function

    Friend Shared Function rs() As String
        Return e.GetString(h, 20266, 58)
    End Function

    Friend Shared Function rt() As String
        Return e.GetString(h, 80054, 28)
    End Function

    ''' <summary>
    ''' Reads 60 bytes, 18888–18947, and tl reads the first 48 of them from the same offset. Only
    ''' bytes 18936–18947 separate the two results, so an edit before 18936 shows up in both.
    ''' </summary>
    Friend Shared Function ru() As String
        Return e.GetString(h, 18888, 60)
    End Function

    Friend Shared Function rv() As String
        Return e.GetString(h, 22904, 78)
    End Function

    Friend Shared Function rw() As String
        Return e.GetString(h, 4550, 10)
    End Function

    Friend Shared Function rx() As String
        Return e.GetString(h, 45374, 14)
    End Function

    Friend Shared Function ry() As String
        Return e.GetString(h, 32370, 12)
    End Function

    Friend Shared Function rz() As String
        Return e.GetString(h, 31424, 10)
    End Function

    Friend Shared Function sa() As String
        Return e.GetString(h, 7774, 16)
    End Function

    Friend Shared Function sb() As String
        Return e.GetString(h, 44516, 16)
    End Function

    Friend Shared Function sc() As String
        Return e.GetString(h, 80718, 32)
    End Function

    Friend Shared Function sd() As String
        Return e.GetString(h, 42630, 20)
    End Function

    ''' <summary>
    ''' Reads 30 bytes from 41734, and sf reads 54 bytes from that same offset. se's range,
    ''' 41734–41763, is therefore the first part of sf's, 41734–41787. Any change inside se's range
    ''' also changes sf.
    ''' </summary>
    Friend Shared Function se() As String
        Return e.GetString(h, 41734, 30)
    End Function

    Friend Shared Function sf() As String
        Return e.GetString(h, 41734, 54)
    End Function

    Friend Shared Function sg() As String
        Return e.GetString(h, 39866, 14)
    End Function

    Friend Shared Function sh() As String
        Return e.GetString(h, 37478, 34)
    End Function

    Friend Shared Function si() As String
        Return e.GetString(h, 35654, 30)
    End Function

    Friend Shared Function sj() As String
        Return e.GetString(h, 36410, 36)
    End Function

    Friend Shared Function sk() As String
        Return e.GetString(h, 28368, 26)
    End Function

    Friend Shared Function sl() As String
        Return e.GetString(h, 35070, 20)
    End Function

    Friend Shared Function sm() As String
        Return e.GetString(h, 23118, 14)
    End Function

    Friend Shared Function sn() As String
        Return e.GetString(h, 12912, 42)
    End Function

    Friend Shared Function so() As String
        Return e.GetString(h, 32880, 20)
    End Function

    Friend Shared Function sp() As String
        Return e.GetString(h, 32524, 20)
    End Function

    Friend Shared Function sq() As String
        Return e.GetString(h, 70622, 30)
    End Function

    Friend Shared Function sr() As String
        Return e.GetString(h, 70052, 38)
    End Function

    Friend Shared Function ss() As String
        Return e.GetString(h, 30726, 30)
    End Function

    Friend Shared Function st() As String
        Return e.GetString(h, 30034, 30)
    End Function

    Friend Shared Function su() As String
        Return e.GetString(h, 28626, 22)
    End Function

    Friend Shared Function sv() As String
        Return e.GetString(h, 1338, 16)
    End Function

    Friend Shared Function sw() As String
        Return e.GetString(h, 27916, 18)
    End Function

    Friend Shared Function sx() As String
        Return e.GetString(h, 27268, 30)
    End Function

    Friend Shared Function sy() As String
        Return e.GetString(h, 234, 14)
    End Function

    Friend Shared Function sz() As String
        Return e.GetString(h, 25302, 20)
    End Function

    Friend Shared Function ta() As String
        Return e.GetString(h, 49224, 52)
    End Function

    Friend Shared Function tb() As String
        Return e.GetString(h, 80082, 30)
    End Function

    Friend Shared Function tc() As String
        Return e.GetString(h, 22586, 28)
    End Function

    Friend Shared Function td() As String
        Return e.GetString(h, 78394, 18)
    End Function

    Friend Shared Function te() As String
        Return e.GetString(h, 63274, 18)
    End Function

    ''' <summary>
    ''' Covers 21150–21185. aal begins at 21186, aco at 21196 and xo at 21232. Each begins on the
    ''' byte after the previous range ends, so the four form one run from 21150 to 21263 with no gap
    ''' or overlap. Changing the count of any one of them without moving the next offset breaks that
    ''' tiling.
    ''' </summary>
    Friend Shared Function tf() As String
        Return e.GetString(h, 21150, 36)
    End Function

    Friend Shared Function tg() As String
        Return e.GetString(h, 76768, 48)
    End Function

    Friend Shared Function th() As String
        Return e.GetString(h, 75680, 46)
    End Function

    Friend Shared Function ti() As String
        Return e.GetString(h, 17354, 34)
    End Function

    ''' <summary>
    ''' Reads 16 bytes, 74168–74183. ra ends at 74167 and qa starts at 74184, so ra, tj and qa form
    ''' a run from 74134 through 74219 with no gap. acg, at 74058–74087, ends before this run
    ''' starts.
    ''' </summary>
    Friend Shared Function tj() As String
        Return e.GetString(h, 74168, 16)
    End Function

    Friend Shared Function tk() As String
        Return e.GetString(h, 73908, 66)
    End Function

    ''' <summary>
    ''' Reads 60 bytes, 72718–72777. The range starts on the byte after ack's 26 bytes, 72692–72717,
    ''' so the two ranges touch and do not overlap.
    ''' </summary>
    Friend Shared Function bzz() As String
        Return e.GetString(h, 72718, 60)
    End Function

    Friend Shared Function tl() As String
        Return e.GetString(h, 18888, 48)
    End Function

    Friend Shared Function tm() As String
        Return e.GetString(h, 70562, 16)
    End Function

    Friend Shared Function tn() As String
        Return e.GetString(h, 70184, 96)
    End Function

    ''' <summary>
    ''' The brackets are needed because To is a reserved word in Visual Basic. Callers still write
    ''' ad.to or ad.[to]. The slice it reads, 68094–68137, starts right after xj's 14 bytes from
    ''' 68080.
    ''' </summary>
    Friend Shared Function [to]() As String
        Return e.GetString(h, 68094, 44)
    End Function

    Friend Shared Function tp() As String
        Return e.GetString(h, 66894, 36)
    End Function

    Friend Shared Function tq() As String
        Return e.GetString(h, 66082, 24)
    End Function

    Friend Shared Function tr() As String
        Return e.GetString(h, 83002, 20)
    End Function

    Friend Shared Function ts() As String
        Return e.GetString(h, 60016, 30)
    End Function

    Friend Shared Function tt() As String
        Return e.GetString(h, 65314, 26)
    End Function

    Friend Shared Function tu() As String
        Return e.GetString(h, 64822, 38)
    End Function

    Friend Shared Function tv() As String
        Return e.GetString(h, 63824, 30)
    End Function

    Friend Shared Function tw() As String
        Return e.GetString(h, 63292, 26)
    End Function

    Friend Shared Function tx() As String
        Return e.GetString(h, 62822, 38)
    End Function

    Friend Shared Function ty() As String
        Return e.GetString(h, 57102, 30)
    End Function

    Friend Shared Function tz() As String
        Return e.GetString(h, 62154, 26)
    End Function

    Friend Shared Function ua() As String
        Return e.GetString(h, 61418, 38)
    End Function

    Friend Shared Function ub() As String
        Return e.GetString(h, 60096, 24)
    End Function

    Friend Shared Function uc() As String
        Return e.GetString(h, 59100, 38)
    End Function

    Friend Shared Function ud() As String
        Return e.GetString(h, 58042, 38)
    End Function

    Friend Shared Function ue() As String
        Return e.GetString(h, 56516, 40)
    End Function

    Friend Shared Function uf() As String
        Return e.GetString(h, 55424, 44)
    End Function

    Friend Shared Function ug() As String
        Return e.GetString(h, 54866, 26)
    End Function

    Friend Shared Function uh() As String
        Return e.GetString(h, 54276, 36)
    End Function

    Friend Shared Function ui() As String
        Return e.GetString(h, 53636, 22)
    End Function

    Friend Shared Function uj() As String
        Return e.GetString(h, 53336, 40)
    End Function

    Friend Shared Function uk() As String
        Return e.GetString(h, 51780, 22)
    End Function

    Friend Shared Function ul() As String
        Return e.GetString(h, 50696, 116)
    End Function

    Friend Shared Function um() As String
        Return e.GetString(h, 8370, 28)
    End Function

    Friend Shared Function un() As String
        Return e.GetString(h, 82920, 10)
    End Function

    Friend Shared Function uo() As String
        Return e.GetString(h, 27798, 34)
    End Function

    Friend Shared Function up() As String
        Return e.GetString(h, 81994, 20)
    End Function

    Friend Shared Function caa() As String
        Return e.GetString(h, 25340, 10)
    End Function

    Friend Shared Function uq() As String
        Return e.GetString(h, 67496, 108)
    End Function

    Friend Shared Function ur() As String
        Return e.GetString(h, 65038, 26)
    End Function

    Friend Shared Function us() As String
        Return e.GetString(h, 64322, 60)
    End Function

    Friend Shared Function ut() As String
        Return e.GetString(h, 63074, 106)
    End Function

    Friend Shared Function uu() As String
        Return e.GetString(h, 9766, 12)
    End Function

    Friend Shared Function uv() As String
        Return e.GetString(h, 38640, 30)
    End Function

    Friend Shared Function uw() As String
        Return e.GetString(h, 22182, 32)
    End Function

    ''' <summary>
    ''' Covers 92814–92863. yu's 36 bytes begin at 92864, directly after it. The shared boundary
    ''' means a longer count here would make ux take in yu's opening bytes.
    ''' </summary>
    Friend Shared Function ux() As String
        Return e.GetString(h, 92814, 50)
    End Function

    ''' <summary>
    ''' Reads the most bytes of any getter, 388, spanning 91412–91799. With a two-byte encoding that
    ''' is 194 characters. h must reach at least byte 91799 for this call to succeed.
    ''' </summary>
    Friend Shared Function uy() As String
        Return e.GetString(h, 91412, 388)
    End Function

    ''' <summary>
    ''' Covers 93448–93487, and yv's 42 bytes begin at 93488. The two ranges touch end to start. rc,
    ''' at 93354–93399, lies before both with a gap of 48 bytes.
    ''' </summary>
    Friend Shared Function uz() As String
        Return e.GetString(h, 93448, 40)
    End Function

    Friend Shared Function va() As String
        Return e.GetString(h, 902, 38)
    End Function

    ''' <summary>
    ''' Reads 14 bytes from 6002, and vc reads the first 12 of them. vj's 38 bytes from 5978 also
    ''' end at 6015, the same last byte as this getter. ze then starts at 6016, and adm starts right
    ''' after ze ends at 6043. Edits to 6002–6013 change vb, vc and vj together.
    ''' </summary>
    Friend Shared Function vb() As String
        Return e.GetString(h, 6002, 14)
    End Function

    Friend Shared Function vc() As String
        Return e.GetString(h, 6002, 12)
    End Function

    Friend Shared Function vd() As String
        Return e.GetString(h, 902, 30)
    End Function

    Friend Shared Function ve() As String
        Return e.GetString(h, 94970, 38)
    End Function

    Friend Shared Function vf() As String
        Return e.GetString(h, 73184, 30)
    End Function

    Friend Shared Function vg() As String
        Return e.GetString(h, 4038, 32)
    End Function

    Friend Shared Function vh() As String
        Return e.GetString(h, 14108, 46)
    End Function

    Friend Shared Function vi() As String
        Return e.GetString(h, 3358, 84)
    End Function

    Friend Shared Function vj() As String
        Return e.GetString(h, 5978, 38)
    End Function

    Friend Shared Function vk() As String
        Return e.GetString(h, 5000, 42)
    End Function

    Friend Shared Function vl() As String
        Return e.GetString(h, 87758, 20)
    End Function

    Friend Shared Function vm() As String
        Return e.GetString(h, 82730, 54)
    End Function

    Friend Shared Function vn() As String
        Return e.GetString(h, 7474, 50)
    End Function

    Friend Shared Function vo() As String
        Return e.GetString(h, 6134, 10)
    End Function

    Friend Shared Function vp() As String
        Return e.GetString(h, 25144, 150)
    End Function

    Friend Shared Function vq() As String
        Return e.GetString(h, 21350, 224)
    End Function

    Friend Shared Function vr() As String
        Return e.GetString(h, 16538, 104)
    End Function

    Friend Shared Function vs() As String
        Return e.GetString(h, 13616, 150)
    End Function

    Friend Shared Function vt() As String
        Return e.GetString(h, 10082, 104)
    End Function

    Friend Shared Function vu() As String
        Return e.GetString(h, 31248, 92)
    End Function

    Friend Shared Function vv() As String
        Return e.GetString(h, 28484, 92)
    End Function

    Friend Shared Function vw() As String
        Return e.GetString(h, 12526, 34)
    End Function

    Friend Shared Function vx() As String
        Return e.GetString(h, 10626, 34)
    End Function

    Friend Shared Function vy() As String
        Return e.GetString(h, 25562, 12)
    End Function

    Friend Shared Function vz() As String
        Return e.GetString(h, 78538, 156)
    End Function

    Friend Shared Function wa() As String
        Return e.GetString(h, 34866, 170)
    End Function

    Friend Shared Function wb() As String
        Return e.GetString(h, 51368, 30)
    End Function

    Friend Shared Function wc() As String
        Return e.GetString(h, 46712, 76)
    End Function

    Friend Shared Function wd() As String
        Return e.GetString(h, 45006, 58)
    End Function

    Friend Shared Function we() As String
        Return e.GetString(h, 50398, 92)
    End Function

    Friend Shared Function wf() As String
        Return e.GetString(h, 86196, 66)
    End Function

    Friend Shared Function wg() As String
        Return e.GetString(h, 60510, 46)
    End Function

    Friend Shared Function wh() As String
        Return e.GetString(h, 148, 32)
    End Function

    Friend Shared Function wi() As String
        Return e.GetString(h, 58724, 62)
    End Function

    Friend Shared Function wj() As String
        Return e.GetString(h, 22, 22)
    End Function

    Friend Shared Function wk() As String
        Return e.GetString(h, 57238, 14)
    End Function

    Friend Shared Function wl() As String
        Return e.GetString(h, 76534, 44)
    End Function

    Friend Shared Function wm() As String
        Return e.GetString(h, 56442, 28)
    End Function

    Friend Shared Function wn() As String
        Return e.GetString(h, 55704, 32)
    End Function

    Friend Shared Function wo() As String
        Return e.GetString(h, 55190, 32)
    End Function

    Friend Shared Function wp() As String
        Return e.GetString(h, 54640, 38)
    End Function

    Friend Shared Function wq() As String
        Return e.GetString(h, 53968, 40)
    End Function

    Friend Shared Function wr() As String
        Return e.GetString(h, 53240, 54)
    End Function

    Friend Shared Function ws() As String
        Return e.GetString(h, 89802, 28)
    End Function

    Friend Shared Function wt() As String
        Return e.GetString(h, 50244, 32)
    End Function

    Friend Shared Function wu() As String
        Return e.GetString(h, 49840, 46)
    End Function

    Friend Shared Function wv() As String
        Return e.GetString(h, 67668, 52)
    End Function

    Friend Shared Function ww() As String
        Return e.GetString(h, 69056, 52)
    End Function

    Friend Shared Function wx() As String
        Return e.GetString(h, 48086, 54)
    End Function

    Friend Shared Function wy() As String
        Return e.GetString(h, 47142, 102)
    End Function

    Friend Shared Function wz() As String
        Return e.GetString(h, 58312, 44)
    End Function

    Friend Shared Function xa() As String
        Return e.GetString(h, 44660, 182)
    End Function

    Friend Shared Function xb() As String
        Return e.GetString(h, 40076, 50)
    End Function

    Friend Shared Function xc() As String
        Return e.GetString(h, 77384, 34)
    End Function

    Friend Shared Function xd() As String
        Return e.GetString(h, 35468, 46)
    End Function

    Friend Shared Function xe() As String
        Return e.GetString(h, 63960, 32)
    End Function

    Friend Shared Function xf() As String
        Return e.GetString(h, 95100, 40)
    End Function

    Friend Shared Function xg() As String
        Return e.GetString(h, 21346, 4)
    End Function

    ''' <summary>
    ''' Reads 8 bytes from 68080, the first part of the 14 bytes that xj reads from the same start.
    ''' xj ends at 68093, and [to] begins at 68094. So xh sits inside xj, which in turn touches
    ''' [to].
    ''' </summary>
    Friend Shared Function xh() As String
        Return e.GetString(h, 68080, 8)
    End Function

    Friend Shared Function xi() As String
        Return e.GetString(h, 68274, 16)
    End Function

    Friend Shared Function xj() As String
        Return e.GetString(h, 68080, 14)
    End Function

    ''' <summary>
    ''' Among the getters with the smallest count, 2, as are xs, zg, zk, abg, ade, aea and aem. With
    ''' a two-byte encoding each of these yields a single character. With a one-byte encoding each
    ''' yields two, so the meaning of these results depends on e in particular.
    ''' </summary>
    Friend Shared Function xk() As String
        Return e.GetString(h, 2488, 2)
    End Function

    Friend Shared Function xl() As String
        Return e.GetString(h, 70960, 34)
    End Function

    Friend Shared Function xm() As String
        Return e.GetString(h, 70460, 86)
    End Function

    Friend Shared Function xn() As String
        Return e.GetString(h, 92126, 44)
    End Function

    Friend Shared Function xo() As String
        Return e.GetString(h, 21232, 32)
    End Function

    Friend Shared Function xp() As String
        Return e.GetString(h, 19660, 78)
    End Function

    Friend Shared Function xq() As String
        Return e.GetString(h, 71966, 52)
    End Function

    ''' <summary>
    ''' One of the longest reads: 374 bytes, 88240–88613. It ends before ql's range starts at 87986
    ''' plus 44? No, ql's range lies earlier, 87986–88029, so the two do not overlap. Any resize of
    ''' h below 88614 bytes makes this call throw.
    ''' </summary>
    Friend Shared Function xr() As String
        Return e.GetString(h, 88240, 374)
    End Function

    Friend Shared Function xs() As String
        Return e.GetString(h, 16836, 2)
    End Function

    Friend Shared Function xt() As String
        Return e.GetString(h, 78714, 232)
    End Function

    Friend Shared Function xu() As String
        Return e.GetString(h, 85138, 16)
    End Function

    Friend Shared Function xv() As String
        Return e.GetString(h, 58704, 20)
    End Function

    Friend Shared Function xw() As String
        Return e.GetString(h, 19542, 16)
    End Function

    Friend Shared Function xx() As String
        Return e.GetString(h, 84504, 32)
    End Function

    Friend Shared Function xy() As String
        Return e.GetString(h, 828, 30)
    End Function

    Friend Shared Function xz() As String
        Return e.GetString(h, 30908, 32)
    End Function

    Friend Shared Function ya() As String
        Return e.GetString(h, 24804, 30)
    End Function

    Friend Shared Function yb() As String
        Return e.GetString(h, 23262, 26)
    End Function

    Friend Shared Function yc() As String
        Return e.GetString(h, 83494, 20)
    End Function

    Friend Shared Function yd() As String
        Return e.GetString(h, 23702, 22)
    End Function

    Friend Shared Function ye() As String
        Return e.GetString(h, 26786, 40)
    End Function

    Friend Shared Function yf() As String
        Return e.GetString(h, 22226, 26)
    End Function

    Friend Shared Function yg() As String
        Return e.GetString(h, 83122, 22)
    End Function

    Friend Shared Function yh() As String
        Return e.GetString(h, 29180, 94)
    End Function

    Friend Shared Function yi() As String
        Return e.GetString(h, 3612, 14)
    End Function

    Friend Shared Function yj() As String
        Return e.GetString(h, 4332, 10)
    End Function

    Friend Shared Function yk() As String
        Return e.GetString(h, 4786, 50)
    End Function

    Friend Shared Function yl() As String
        Return e.GetString(h, 3564, 36)
    End Function

    Friend Shared Function ym() As String
        Return e.GetString(h, 2408, 44)
    End Function

    Friend Shared Function yn() As String
        Return e.GetString(h, 30940, 216)
    End Function

    Friend Shared Function yo() As String
        Return e.GetString(h, 77526, 34)
    End Function

    Friend Shared Function yp() As String
        Return e.GetString(h, 77094, 48)
    End Function

    Friend Shared Function yq() As String
        Return e.GetString(h, 86818, 32)
    End Function

    ''' <summary>
    ''' Reads 88 bytes, 88774–88861. yt reads the first 46 of them from the same start, and pe's 10
    ''' bytes, 88840–88849, lie inside the part that yt does not reach. An edit to 88840–88849
    ''' therefore changes yr and pe but leaves yt as it was.
    ''' </summary>
    Friend Shared Function yr() As String
        Return e.GetString(h, 88774, 88)
    End Function

    ''' <summary>
    ''' Covers 92048–92125, and xn's 44 bytes begin at 92126. The two ranges meet end to start with
    ''' no overlap, so together they span 92048–92169.
    ''' </summary>
    Friend Shared Function ys() As String
        Return e.GetString(h, 92048, 78)
    End Function

    Friend Shared Function yt() As String
        Return e.GetString(h, 88774, 46)
    End Function

    Friend Shared Function yu() As String
        Return e.GetString(h, 92864, 36)
    End Function

    Friend Shared Function yv() As String
        Return e.GetString(h, 93488, 42)
    End Function

    Friend Shared Function yw() As String
        Return e.GetString(h, 27508, 20)
    End Function

    Friend Shared Function yx() As String
        Return e.GetString(h, 26710, 16)
    End Function

    Friend Shared Function yy() As String
        Return e.GetString(h, 3802, 112)
    End Function

    Friend Shared Function yz() As String
        Return e.GetString(h, 782, 38)
    End Function

    Friend Shared Function za() As String
        Return e.GetString(h, 4898, 50)
    End Function

    ''' <summary>
    ''' Reads 10 bytes from 4876, the first part of ado's 22 bytes from the same start. ado ends at
    ''' 4897, and za begins at 4898. So zb lies inside ado, and ado touches za.
    ''' </summary>
    Friend Shared Function zb() As String
        Return e.GetString(h, 4876, 10)
    End Function

    Friend Shared Function zc() As String
        Return e.GetString(h, 15642, 20)
    End Function

    Friend Shared Function zd() As String
        Return e.GetString(h, 20502, 14)
    End Function

    Friend Shared Function ze() As String
        Return e.GetString(h, 6016, 28)
    End Function

    Friend Shared Function zf() As String
        Return e.GetString(h, 10562, 10)
    End Function

    Friend Shared Function zg() As String
        Return e.GetString(h, 436, 2)
    End Function

    Friend Shared Function zh() As String
        Return e.GetString(h, 19892, 12)
    End Function

    Friend Shared Function zi() As String
        Return e.GetString(h, 602, 8)
    End Function

    Friend Shared Function zj() As String
        Return e.GetString(h, 7422, 30)
    End Function

    Friend Shared Function zk() As String
        Return e.GetString(h, 1828, 2)
    End Function

    Friend Shared Function zl() As String
        Return e.GetString(h, 24918, 42)
    End Function

    Friend Shared Function zm() As String
        Return e.GetString(h, 37400, 10)
    End Function

    Friend Shared Function zn() As String
        Return e.GetString(h, 7414, 8)
    End Function

    Friend Shared Function zo() As String
        Return e.GetString(h, 88914, 34)
    End Function

    Friend Shared Function zp() As String
        Return e.GetString(h, 87794, 16)
    End Function

    Friend Shared Function zq() As String
        Return e.GetString(h, 87592, 18)
    End Function

    Friend Shared Function zr() As String
        Return e.GetString(h, 14838, 12)
    End Function

    Friend Shared Function zs() As String
        Return e.GetString(h, 10454, 6)
    End Function

    Friend Shared Function zt() As String
        Return e.GetString(h, 14260, 12)
    End Function

    Friend Shared Function zu() As String
        Return e.GetString(h, 16960, 14)
    End Function

    Friend Shared Function zv() As String
        Return e.GetString(h, 16642, 18)
    End Function

    Friend Shared Function zw() As String
        Return e.GetString(h, 16196, 16)
    End Function

    Friend Shared Function zx() As String
        Return e.GetString(h, 15662, 12)
    End Function

    Friend Shared Function zy() As String
        Return e.GetString(h, 15160, 16)
    End Function

    Friend Shared Function zz() As String
        Return e.GetString(h, 69208, 16)
    End Function

    Friend Shared Function aaa() As String
        Return e.GetString(h, 9412, 14)
    End Function

    Friend Shared Function aab() As String
        Return e.GetString(h, 8846, 40)
    End Function

    ''' <summary>
    ''' Covers 10322–10373, ending on the byte just before pv and px both start at 10374. Growing
    ''' this count would pull their opening bytes into this result.
    ''' </summary>
    Friend Shared Function aac() As String
        Return e.GetString(h, 10322, 52)
    End Function

    Friend Shared Function aad() As String
        Return e.GetString(h, 23576, 12)
    End Function

    Friend Shared Function aae() As String
        Return e.GetString(h, 23288, 16)
    End Function

    ''' <summary>
    ''' Reads 20 bytes, 68458–68477. aek reads 18 bytes from 68460, so it ends on the same last byte
    ''' and lies inside this range, missing only the first 2 bytes. An edit from 68460 on changes
    ''' both strings.
    ''' </summary>
    Friend Shared Function aaf() As String
        Return e.GetString(h, 68458, 20)
    End Function

    Friend Shared Function aag() As String
        Return e.GetString(h, 2282, 12)
    End Function

    Friend Shared Function aah() As String
        Return e.GetString(h, 1244, 10)
    End Function

    Friend Shared Function aai() As String
        Return e.GetString(h, 67472, 6)
    End Function

    Friend Shared Function aaj() As String
        Return e.GetString(h, 20836, 14)
    End Function

    Friend Shared Function aak() As String
        Return e.GetString(h, 14266, 6)
    End Function

    Friend Shared Function aal() As String
        Return e.GetString(h, 21186, 10)
    End Function

    ''' <summary>
    ''' Covers 20830–20849, and aaj's 14 bytes from 20836 end on that same byte, 20849. aaj
    ''' therefore equals the tail of this range, and only bytes 20830–20835 are read by aam alone.
    ''' </summary>
    Friend Shared Function aam() As String
        Return e.GetString(h, 20830, 20)
    End Function

    ''' <summary>
    ''' Reads 8 bytes from 11468, and aao reads 12 bytes from 11466, two bytes earlier. aao's range,
    ''' 11466–11477, contains this getter's range, 11468–11475. Unlike the pairs that share a start,
    ''' this range is not at the front of the wider one.
    ''' </summary>
    Friend Shared Function aan() As String
        Return e.GetString(h, 11468, 8)
    End Function

    Friend Shared Function aao() As String
        Return e.GetString(h, 11466, 12)
    End Function

    Friend Shared Function aap() As String
        Return e.GetString(h, 3750, 8)
    End Function

    Friend Shared Function aaq() As String
        Return e.GetString(h, 15586, 8)
    End Function

    Friend Shared Function aar() As String
        Return e.GetString(h, 1254, 8)
    End Function

    Friend Shared Function aas() As String
        Return e.GetString(h, 19514, 22)
    End Function

    Friend Shared Function aat() As String
        Return e.GetString(h, 1554, 8)
    End Function

    Friend Shared Function aau() As String
        Return e.GetString(h, 18722, 42)
    End Function

    Friend Shared Function aav() As String
        Return e.GetString(h, 17492, 34)
    End Function

    Friend Shared Function aaw() As String
        Return e.GetString(h, 16934, 26)
    End Function

    Friend Shared Function aax() As String
        Return e.GetString(h, 16256, 22)
    End Function

    Friend Shared Function aay() As String
        Return e.GetString(h, 14900, 24)
    End Function

    Friend Shared Function aaz() As String
        Return e.GetString(h, 14404, 48)
    End Function

    Friend Shared Function aba() As String
        Return e.GetString(h, 12642, 52)
    End Function

    Friend Shared Function abb() As String
        Return e.GetString(h, 11680, 46)
    End Function

    Friend Shared Function abc() As String
        Return e.GetString(h, 17418, 12)
    End Function

    Friend Shared Function abd() As String
        Return e.GetString(h, 12058, 6)
    End Function

    Friend Shared Function abe() As String
        Return e.GetString(h, 62568, 64)
    End Function

    Friend Shared Function abf() As String
        Return e.GetString(h, 60634, 78)
    End Function

    Friend Shared Function abg() As String
        Return e.GetString(h, 1202, 2)
    End Function

    Friend Shared Function abh() As String
        Return e.GetString(h, 1810, 4)
    End Function

    Friend Shared Function abi() As String
        Return e.GetString(h, 58250, 62)
    End Function

    Friend Shared Function abj() As String
        Return e.GetString(h, 56344, 70)
    End Function

    Friend Shared Function abk() As String
        Return e.GetString(h, 54926, 64)
    End Function

    Friend Shared Function abl() As String
        Return e.GetString(h, 53706, 150)
    End Function

    Friend Shared Function abm() As String
        Return e.GetString(h, 19790, 18)
    End Function

    Friend Shared Function abn() As String
        Return e.GetString(h, 49886, 36)
    End Function

    Friend Shared Function cab() As String
        Return e.GetString(h, 48806, 98)
    End Function

    Friend Shared Function abo() As String
        Return e.GetString(h, 46536, 56)
    End Function

    Friend Shared Function abp() As String
        Return e.GetString(h, 45116, 196)
    End Function

    Friend Shared Function abq() As String
        Return e.GetString(h, 39926, 150)
    End Function

    Friend Shared Function abr() As String
        Return e.GetString(h, 35896, 100)
    End Function

    Friend Shared Function abs() As String
        Return e.GetString(h, 33838, 114)
    End Function

    Friend Shared Function abt() As String
        Return e.GetString(h, 21868, 154)
    End Function

    Friend Shared Function abu() As String
        Return e.GetString(h, 34832, 34)
    End Function

    Friend Shared Function abv() As String
        Return e.GetString(h, 79970, 22)
    End Function

    Friend Shared Function abw() As String
        Return e.GetString(h, 33188, 34)
    End Function

    Friend Shared Function abx() As String
        Return e.GetString(h, 32506, 18)
    End Function

    Friend Shared Function aby() As String
        Return e.GetString(h, 77630, 14)
    End Function

    Friend Shared Function abz() As String
        Return e.GetString(h, 77418, 34)
    End Function

    Friend Shared Function aca() As String
        Return e.GetString(h, 864, 16)
    End Function

    Friend Shared Function acb() As String
        Return e.GetString(h, 30756, 26)
    End Function

    Friend Shared Function acc() As String
        Return e.GetString(h, 30102, 22)
    End Function

    Friend Shared Function acd() As String
        Return e.GetString(h, 28908, 22)
    End Function

    Friend Shared Function ace() As String
        Return e.GetString(h, 28454, 18)
    End Function

    Friend Shared Function acf() As String
        Return e.GetString(h, 28236, 20)
    End Function

    Friend Shared Function acg() As String
        Return e.GetString(h, 74058, 30)
    End Function

    Friend Shared Function ach() As String
        Return e.GetString(h, 92416, 16)
    End Function

    Friend Shared Function aci() As String
        Return e.GetString(h, 73302, 24)
    End Function

    Friend Shared Function acj() As String
        Return e.GetString(h, 22520, 16)
    End Function

    Friend Shared Function ack() As String
        Return e.GetString(h, 72692, 26)
    End Function

    Friend Shared Function acl() As String
        Return e.GetString(h, 71582, 38)
    End Function

    Friend Shared Function acm() As String
        Return e.GetString(h, 23068, 34)
    End Function

    ''' <summary>
    ''' Covers 20224–20265, and rs's 58 bytes start at 20266. The two ranges touch and do not
    ''' overlap, so together they span 20224–20323.
    ''' </summary>
    Friend Shared Function acn() As String
        Return e.GetString(h, 20224, 42)
    End Function

    Friend Shared Function aco() As String
        Return e.GetString(h, 21196, 36)
    End Function

    ''' <summary>
    ''' Reads 42 bytes, 20474–20515. zd's 14 bytes from 20502 end on the same byte, 20515, so zd is
    ''' the last 14 bytes of this range.
    ''' </summary>
    Friend Shared Function acp() As String
        Return e.GetString(h, 20474, 42)
    End Function

    Friend Shared Function acq() As String
        Return e.GetString(h, 19760, 30)
    End Function

    Friend Shared Function acr() As String
        Return e.GetString(h, 19054, 34)
    End Function

    Friend Shared Function acs() As String
        Return e.GetString(h, 66106, 30)
    End Function

    Friend Shared Function cac() As String
        Return e.GetString(h, 14584, 24)
    End Function

    Friend Shared Function act() As String
        Return e.GetString(h, 13766, 10)
    End Function

    Friend Shared Function acu() As String
        Return e.GetString(h, 12954, 12)
    End Function

    Friend Shared Function acv() As String
        Return e.GetString(h, 12726, 10)
    End Function

    Friend Shared Function acw() As String
        Return e.GetString(h, 12514, 12)
    End Function

    Friend Shared Function acx() As String
        Return e.GetString(h, 12280, 8)
    End Function

    Friend Shared Function acy() As String
        Return e.GetString(h, 12150, 22)
    End Function

    Friend Shared Function acz() As String
        Return e.GetString(h, 11658, 22)
    End Function

    Friend Shared Function ada() As String
        Return e.GetString(h, 1460, 6)
    End Function

    Friend Shared Function adb() As String
        Return e.GetString(h, 10660, 28)
    End Function

    Friend Shared Function adc() As String
        Return e.GetString(h, 10216, 22)
    End Function

    Friend Shared Function ade() As String
        Return e.GetString(h, 9692, 2)
    End Function

    Friend Shared Function adf() As String
        Return e.GetString(h, 9652, 12)
    End Function

    Friend Shared Function adg() As String
        Return e.GetString(h, 5818, 8)
    End Function

    Friend Shared Function adh() As String
        Return e.GetString(h, 9148, 30)
    End Function

    Friend Shared Function adi() As String
        Return e.GetString(h, 8186, 36)
    End Function

    Friend Shared Function adj() As String
        Return e.GetString(h, 7408, 14)
    End Function

    Friend Shared Function adk() As String
        Return e.GetString(h, 7022, 16)
    End Function

    Friend Shared Function adl() As String
        Return e.GetString(h, 6476, 16)
    End Function

    Friend Shared Function adm() As String
        Return e.GetString(h, 6044, 22)
    End Function

    Friend Shared Function adn() As String
        Return e.GetString(h, 5650, 24)
    End Function

    Friend Shared Function ado() As String
        Return e.GetString(h, 4876, 22)
    End Function

    Friend Shared Function adp() As String
        Return e.GetString(h, 4514, 24)
    End Function

    Friend Shared Function adq() As String
        Return e.GetString(h, 3914, 24)
    End Function

    Friend Shared Function adr() As String
        Return e.GetString(h, 3200, 24)
    End Function

    ''' <summary>
    ''' Covers 2376–2407, and ym's 44 bytes begin at 2408. The two ranges form a run with no gap,
    ''' 2376–2451.
    ''' </summary>
    Friend Shared Function ads() As String
        Return e.GetString(h, 2376, 32)
    End Function

    Friend Shared Function adt() As String
        Return e.GetString(h, 1622, 20)
    End Function

    ''' <summary>
    ''' Reads 44 bytes, 858–901. xy's 30 bytes end at 857 and ot begins at 902, so xy, adu and ot
    ''' run with no gap from 828 to 909. aca's 16 bytes, 864–879, sit inside this range, so edits
    ''' there change both adu and aca.
    ''' </summary>
    Friend Shared Function adu() As String
        Return e.GetString(h, 858, 44)
    End Function

    ''' <summary>
    ''' Sets the minimum size of h for the whole class: 95140 plus 192 gives 95332, the highest end
    ''' of any range here. xf's 40 bytes from 95100 end at 95139, directly before this range.
    ''' </summary>
    Friend Shared Function adv() As String
        Return e.GetString(h, 95140, 192)
    End Function

    Friend Shared Function adw() As String
        Return e.GetString(h, 87112, 32)
    End Function

    Friend Shared Function adx() As String
        Return e.GetString(h, 86528, 32)
    End Function

    Friend Shared Function ady() As String
        Return e.GetString(h, 86090, 38)
    End Function

    Friend Shared Function adz() As String
        Return e.GetString(h, 85538, 12)
    End Function

    Friend Shared Function aea() As String
        Return e.GetString(h, 11434, 2)
    End Function

    Friend Shared Function aeb() As String
        Return e.GetString(h, 85116, 22)
    End Function

    Friend Shared Function aec() As String
        Return e.GetString(h, 84322, 12)
    End Function

    Friend Shared Function aed() As String
        Return e.GetString(h, 83768, 14)
    End Function

    Friend Shared Function aee() As String
        Return e.GetString(h, 83430, 12)
    End Function

    Friend Shared Function aef() As String
        Return e.GetString(h, 34634, 22)
    End Function

    Friend Shared Function aeg() As String
        Return e.GetString(h, 82844, 32)
    End Function

    Friend Shared Function aeh() As String
        Return e.GetString(h, 32778, 30)
    End Function

    Friend Shared Function aei() As String
        Return e.GetString(h, 81508, 46)
    End Function

    Friend Shared Function aej() As String
        Return e.GetString(h, 80524, 20)
    End Function

    Friend Shared Function aek() As String
        Return e.GetString(h, 68460, 18)
    End Function

    Friend Shared Function ael() As String
        Return e.GetString(h, 30364, 14)
    End Function

    Friend Shared Function aem() As String
        Return e.GetString(h, 1652, 2)
    End Function

    Friend Shared Function aen() As String
        Return e.GetString(h, 78694, 20)
    End Function

    Friend Shared Function aeo() As String
        Return e.GetString(h, 78170, 74)
    End Function

    Friend Shared Function aep() As String
        Return e.GetString(h, 52234, 16)
    End Function

    ''' <summary>
    ''' Reads 16 bytes, 76642–76657, starting on the byte after qi's 22 bytes from 76620 end. Like
    ''' every getter here it needs both h and e assigned, and it throws rather than shortening its
    ''' result if h is too small.
    ''' </summary>
    Friend Shared Function aeq() As String
        Return e.GetString(h, 76642, 16)
    End Function

End Class
End Namespace
