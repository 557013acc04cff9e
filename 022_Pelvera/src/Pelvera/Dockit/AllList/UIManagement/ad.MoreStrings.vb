' Provides shared, parameterless accessors on the partial class ad. Each one returns a String by
' passing the shared member h, a fixed second number and a fixed third number to e.GetString. No
' accessor keeps state or caches its result, so each call repeats the same three-argument call,
' and what e and h hold at that moment decides the value. The accessors never call one another and
' need no call order. Every second and third argument in this file is even. Read as start plus
' count, many pairs sit back to back or inside one another, so editing one number can change how
' its span lines up with its neighbours.
Imports System.Text

Namespace Pelvera.Dockit.AllList.UIManagement
Partial Friend NotInheritable Class ad

    ''' <summary>
    ''' Read as start plus count, this pair reaches 90712 (90662 + 50). The same sum gives the end
    ''' of every span named in the comments below.
    ''' </summary>
    Friend Shared Function ªҜ() As String
        Return e.GetString(h, 90662, 50)
    End Function
    Friend Shared Function ªҝ_() As String
        Return e.GetString(h, 90432, 22)
    End Function
    Friend Shared Function ªҢ() As String
        Return e.GetString(h, 2154, 62)
    End Function
    Friend Shared Function ªң_() As String
        Return e.GetString(h, 576, 130)
    End Function
    Friend Shared Function ªҮ() As String
        Return e.GetString(h, 92170, 12)
    End Function
    ''' <summary>
    ''' ªҰ below ends at 5722 + 92 = 5814, exactly where this 4-wide span begins, so the two pairs
    ''' sit back to back. Changing ªҰ's count or this start would open a gap or make them overlap.
    ''' </summary>
    Friend Shared Function ªү_() As String
        Return e.GetString(h, 5814, 4)
    End Function
    Friend Shared Function ªҰ() As String
        Return e.GetString(h, 5722, 92)
    End Function
    ''' <summary>
    ''' byu further down ends at 39768 + 42 = 39810, which is this pair's start, so the two spans
    ''' abut.
    ''' </summary>
    Friend Shared Function ªұ_() As String
        Return e.GetString(h, 39810, 28)
    End Function
    Friend Shared Function ªҲ() As String
        Return e.GetString(h, 43872, 76)
    End Function
    Friend Shared Function ªҳ_() As String
        Return e.GetString(h, 42232, 6)
    End Function
    Friend Shared Function ªҸ() As String
        Return e.GetString(h, 26882, 122)
    End Function
    Friend Shared Function ªҹ_() As String
        Return e.GetString(h, 23132, 42)
    End Function
    Friend Shared Function ªҺ() As String
        Return e.GetString(h, 22066, 58)
    End Function
    Friend Shared Function ªһ_() As String
        Return e.GetString(h, 67798, 196)
    End Function
    Friend Shared Function ªӘ() As String
        Return e.GetString(h, 16456, 42)
    End Function
    ''' <summary>
    ''' Shares its start of 1830 with buo, whose count is only 8, so buo's span is the first 8 of
    ''' these 18. This span ends at 1848 while bug runs from 1836 to 1852, so the two overlap by 12.
    ''' </summary>
    Friend Shared Function ªә_() As String
        Return e.GetString(h, 1830, 18)
    End Function
    Friend Shared Function ªӨ() As String
        Return e.GetString(h, 14778, 60)
    End Function
    Friend Shared Function ªө_() As String
        Return e.GetString(h, 36156, 194)
    End Function
    Friend Shared Function buf() As String
        Return e.GetString(h, 8418, 44)
    End Function
    ''' <summary>
    ''' This span (1836 + 16) and buk's (1844 + 8) both end at 1852, so buk's span is the last 8 of
    ''' this one's 16.
    ''' </summary>
    Friend Shared Function bug() As String
        Return e.GetString(h, 1836, 16)
    End Function
    Friend Shared Function buh() As String
        Return e.GetString(h, 30546, 62)
    End Function
    Friend Shared Function bui() As String
        Return e.GetString(h, 5506, 144)
    End Function
    ''' <summary>
    ''' Runs from 1816 to 1860 and so covers every other span here that starts between 1830 and
    ''' 1844: ªә_, buo, bug and buk. Shrinking this count below 36 would cut buk's end at 1852 out
    ''' of it.
    ''' </summary>
    Friend Shared Function buj() As String
        Return e.GetString(h, 1816, 44)
    End Function
    Friend Shared Function buk() As String
        Return e.GetString(h, 1844, 8)
    End Function
    Friend Shared Function bul() As String
        Return e.GetString(h, 406, 60)
    End Function
    Friend Shared Function bum() As String
        Return e.GetString(h, 93620, 140)
    End Function
    Friend Shared Function bun() As String
        Return e.GetString(h, 90128, 44)
    End Function
    ''' <summary>
    ''' Same start as ªә_ with a smaller count. Changing 1830 here alone would separate two spans
    ''' that now begin together.
    ''' </summary>
    Friend Shared Function buo() As String
        Return e.GetString(h, 1830, 8)
    End Function
    Friend Shared Function bup() As String
        Return e.GetString(h, 38670, 36)
    End Function
    Friend Shared Function buq() As String
        Return e.GetString(h, 15562, 80)
    End Function
    Friend Shared Function bur() As String
        Return e.GetString(h, 86502, 26)
    End Function
    Friend Shared Function bus() As String
        Return e.GetString(h, 28828, 4)
    End Function
    ''' <summary>
    ''' bvw ends at 35126 + 76 = 35202, where this span starts, so the two are contiguous.
    ''' </summary>
    Friend Shared Function but() As String
        Return e.GetString(h, 35202, 56)
    End Function
    Friend Shared Function buu() As String
        Return e.GetString(h, 55342, 26)
    End Function
    Friend Shared Function buv() As String
        Return e.GetString(h, 83840, 84)
    End Function
    Friend Shared Function buw() As String
        Return e.GetString(h, 8222, 90)
    End Function
    Friend Shared Function bux() As String
        Return e.GetString(h, 80520, 4)
    End Function
    Friend Shared Function buy() As String
        Return e.GetString(h, 80264, 54)
    End Function
    Friend Shared Function buz() As String
        Return e.GetString(h, 4704, 24)
    End Function
    Friend Shared Function bva() As String
        Return e.GetString(h, 25350, 82)
    End Function
    Friend Shared Function bvb() As String
        Return e.GetString(h, 46022, 80)
    End Function
    ''' <summary>
    ''' Falls inside bvq's span from 10562 to 10626 (10562 + 64), ending at 10614 (10606 + 8).
    ''' </summary>
    Friend Shared Function bvc() As String
        Return e.GetString(h, 10606, 8)
    End Function
    Friend Shared Function bvd() As String
        Return e.GetString(h, 84358, 54)
    End Function
    Friend Shared Function bve() As String
        Return e.GetString(h, 73412, 110)
    End Function
    Friend Shared Function bvf() As String
        Return e.GetString(h, 38480, 82)
    End Function
    Friend Shared Function bvg() As String
        Return e.GetString(h, 69938, 98)
    End Function
    Friend Shared Function bvh() As String
        Return e.GetString(h, 67604, 16)
    End Function
    Friend Shared Function bvi() As String
        Return e.GetString(h, 85858, 70)
    End Function
    Friend Shared Function bvj() As String
        Return e.GetString(h, 65454, 82)
    End Function
    Friend Shared Function bvk() As String
        Return e.GetString(h, 29888, 146)
    End Function
    Friend Shared Function bvl() As String
        Return e.GetString(h, 16976, 4)
    End Function
    Friend Shared Function bvm() As String
        Return e.GetString(h, 60120, 104)
    End Function
    Friend Shared Function bvn() As String
        Return e.GetString(h, 56556, 92)
    End Function
    ''' <summary>
    ''' bwq ends at 54678 + 18 = 54696, the start used here, so its span leads straight into this
    ''' one.
    ''' </summary>
    Friend Shared Function bvo() As String
        Return e.GetString(h, 54696, 118)
    End Function
    ''' <summary>
    ''' A count of 208 is the second largest in the file, after byb's 364.
    ''' </summary>
    Friend Shared Function bvp() As String
        Return e.GetString(h, 51964, 208)
    End Function
    ''' <summary>
    ''' Covers 10562 to 10626, which contains both bvr (10590 to 10604) and bvc (10606 to 10614). A
    ''' gap of 2 lies between those two inner spans.
    ''' </summary>
    Friend Shared Function bvq() As String
        Return e.GetString(h, 10562, 64)
    End Function
    Friend Shared Function bvr() As String
        Return e.GetString(h, 10590, 14)
    End Function
    Friend Shared Function bvs() As String
        Return e.GetString(h, 83624, 72)
    End Function
    Friend Shared Function bvt() As String
        Return e.GetString(h, 42750, 82)
    End Function
    Friend Shared Function bvu() As String
        Return e.GetString(h, 62304, 148)
    End Function
    Friend Shared Function bvv() As String
        Return e.GetString(h, 57864, 84)
    End Function
    Friend Shared Function bvw() As String
        Return e.GetString(h, 35126, 76)
    End Function
    Friend Shared Function bvx() As String
        Return e.GetString(h, 33074, 96)
    End Function
    Friend Shared Function bvy() As String
        Return e.GetString(h, 50932, 178)
    End Function
    Friend Shared Function bvz() As String
        Return e.GetString(h, 9178, 76)
    End Function
    Friend Shared Function bwa() As String
        Return e.GetString(h, 23566, 10)
    End Function
    Friend Shared Function bwb() As String
        Return e.GetString(h, 82510, 76)
    End Function
    Friend Shared Function bwc() As String
        Return e.GetString(h, 42558, 72)
    End Function
    Friend Shared Function bwd() As String
        Return e.GetString(h, 40694, 56)
    End Function
    Friend Shared Function bwe() As String
        Return e.GetString(h, 19034, 20)
    End Function
    Friend Shared Function bwf() As String
        Return e.GetString(h, 58596, 108)
    End Function
    Friend Shared Function bwg() As String
        Return e.GetString(h, 74314, 56)
    End Function
    Friend Shared Function bwh() As String
        Return e.GetString(h, 14162, 42)
    End Function
    Friend Shared Function bwi() As String
        Return e.GetString(h, 33260, 160)
    End Function
    Friend Shared Function bwj() As String
        Return e.GetString(h, 68756, 132)
    End Function
    Friend Shared Function bwk() As String
        Return e.GetString(h, 2528, 8)
    End Function
    Friend Shared Function bwl() As String
        Return e.GetString(h, 27832, 24)
    End Function
    Friend Shared Function bwm() As String
        Return e.GetString(h, 28746, 22)
    End Function
    Friend Shared Function bwn() As String
        Return e.GetString(h, 95332, 24)
    End Function
    ''' <summary>
    ''' bxy ends at 55222 + 18 = 55240, this pair's start, so the two spans meet end to start.
    ''' </summary>
    Friend Shared Function bwo() As String
        Return e.GetString(h, 55240, 14)
    End Function
    Friend Shared Function bwp() As String
        Return e.GetString(h, 50564, 16)
    End Function
    Friend Shared Function bwq() As String
        Return e.GetString(h, 54678, 18)
    End Function
    Friend Shared Function bwr() As String
        Return e.GetString(h, 75726, 14)
    End Function
    Friend Shared Function bws() As String
        Return e.GetString(h, 54082, 34)
    End Function
    Friend Shared Function bwt() As String
        Return e.GetString(h, 29866, 22)
    End Function
    Friend Shared Function bwu() As String
        Return e.GetString(h, 33952, 24)
    End Function
    Friend Shared Function bwv() As String
        Return e.GetString(h, 78150, 20)
    End Function
    Friend Shared Function bww() As String
        Return e.GetString(h, 4948, 32)
    End Function
    Friend Shared Function bwx() As String
        Return e.GetString(h, 60712, 106)
    End Function
    Friend Shared Function bwy() As String
        Return e.GetString(h, 38178, 90)
    End Function
    Friend Shared Function bwz() As String
        Return e.GetString(h, 38706, 14)
    End Function
    Friend Shared Function bxa() As String
        Return e.GetString(h, 65696, 8)
    End Function
    Friend Shared Function bxb() As String
        Return e.GetString(h, 41806, 64)
    End Function
    Friend Shared Function bxc() As String
        Return e.GetString(h, 54892, 34)
    End Function
    ''' <summary>
    ''' cap ends at 68290 + 22 = 68312, the start used here, so cap's span runs straight into this
    ''' one.
    ''' </summary>
    Friend Shared Function bxd() As String
        Return e.GetString(h, 68312, 24)
    End Function
    ''' <summary>
    ''' Shares start 46140 with bxt. With counts of 58 and 18, bxt's span is the first 18 of this
    ''' one and ends at 46158, while this one ends at 46198.
    ''' </summary>
    Friend Shared Function bxe() As String
        Return e.GetString(h, 46140, 58)
    End Function
    ''' <summary>
    ''' ªҮ ends at 92170 + 12 = 92182, where this span begins.
    ''' </summary>
    Friend Shared Function bxf() As String
        Return e.GetString(h, 92182, 60)
    End Function
    Friend Shared Function bxg() As String
        Return e.GetString(h, 47994, 34)
    End Function
    Friend Shared Function bxh() As String
        Return e.GetString(h, 94106, 54)
    End Function
    ''' <summary>
    ''' A count of 2 is the smallest in the file. Its start of 6000 lies just past ªү_'s span, which
    ''' ends at 5818.
    ''' </summary>
    Friend Shared Function bxi() As String
        Return e.GetString(h, 6000, 2)
    End Function
    ''' <summary>
    ''' Ends at 93568 + 52 = 93620, the start bum uses, so the two spans are contiguous.
    ''' </summary>
    Friend Shared Function bxj() As String
        Return e.GetString(h, 93568, 52)
    End Function
    Friend Shared Function bxk() As String
        Return e.GetString(h, 18586, 28)
    End Function
    Friend Shared Function bxl() As String
        Return e.GetString(h, 52250, 38)
    End Function
    Friend Shared Function bxm() As String
        Return e.GetString(h, 54228, 48)
    End Function
    Friend Shared Function bxn() As String
        Return e.GetString(h, 53468, 36)
    End Function
    ''' <summary>
    ''' Sits inside bzg's span from 10952 to 11006 (10952 + 54) and ends at 10990 (10960 + 30).
    ''' </summary>
    Friend Shared Function bxo() As String
        Return e.GetString(h, 10960, 30)
    End Function
    Friend Shared Function bxp() As String
        Return e.GetString(h, 62260, 22)
    End Function
    Friend Shared Function bxq() As String
        Return e.GetString(h, 61784, 50)
    End Function
    Friend Shared Function bxr() As String
        Return e.GetString(h, 60266, 18)
    End Function
    Friend Shared Function bxs() As String
        Return e.GetString(h, 9490, 22)
    End Function
    ''' <summary>
    ''' Same start as bxe but with a count of 18, so its span is a leading part of bxe's 58.
    ''' </summary>
    Friend Shared Function bxt() As String
        Return e.GetString(h, 46140, 18)
    End Function
    Friend Shared Function bxu() As String
        Return e.GetString(h, 32618, 28)
    End Function
    Friend Shared Function bxv() As String
        Return e.GetString(h, 57158, 34)
    End Function
    Friend Shared Function bxw() As String
        Return e.GetString(h, 77354, 14)
    End Function
    Friend Shared Function bxx() As String
        Return e.GetString(h, 55468, 20)
    End Function
    Friend Shared Function bxy() As String
        Return e.GetString(h, 55222, 18)
    End Function
    Friend Shared Function bxz() As String
        Return e.GetString(h, 63512, 32)
    End Function
    Friend Shared Function bya() As String
        Return e.GetString(h, 76094, 26)
    End Function
    ''' <summary>
    ''' The largest count here at 364, running from 29486 to 29850. The next start above it in this
    ''' file is bwt's 29866, which leaves a gap of 16.
    ''' </summary>
    Friend Shared Function byb() As String
        Return e.GetString(h, 29486, 364)
    End Function
    Friend Shared Function byc() As String
        Return e.GetString(h, 5826, 40)
    End Function
    ''' <summary>
    ''' bxz ends at 63512 + 32 = 63544, the start used here, so the spans abut.
    ''' </summary>
    Friend Shared Function byd() As String
        Return e.GetString(h, 63544, 8)
    End Function
    Friend Shared Function bye() As String
        Return e.GetString(h, 68574, 150)
    End Function
    Friend Shared Function byf() As String
        Return e.GetString(h, 65156, 68)
    End Function
    Friend Shared Function byg() As String
        Return e.GetString(h, 31674, 32)
    End Function
    Friend Shared Function byh() As String
        Return e.GetString(h, 25432, 50)
    End Function
    Friend Shared Function byi() As String
        Return e.GetString(h, 54512, 42)
    End Function
    Friend Shared Function byj() As String
        Return e.GetString(h, 49340, 44)
    End Function
    Friend Shared Function byk() As String
        Return e.GetString(h, 91966, 48)
    End Function
    Friend Shared Function byl() As String
        Return e.GetString(h, 93922, 66)
    End Function
    Friend Shared Function bym() As String
        Return e.GetString(h, 22274, 18)
    End Function
    Friend Shared Function byn() As String
        Return e.GetString(h, 88030, 30)
    End Function
    Friend Shared Function byo() As String
        Return e.GetString(h, 43802, 28)
    End Function
    Friend Shared Function byp() As String
        Return e.GetString(h, 86924, 34)
    End Function
    ''' <summary>
    ''' Ends at 86468 + 34 = 86502, the same number bur starts at, so the two spans sit back to
    ''' back.
    ''' </summary>
    Friend Shared Function byq() As String
        Return e.GetString(h, 86468, 34)
    End Function
    Friend Shared Function byr() As String
        Return e.GetString(h, 41606, 30)
    End Function
    ''' <summary>
    ''' bzi ends at 14634 + 26 = 14660, where this span begins.
    ''' </summary>
    Friend Shared Function bys() As String
        Return e.GetString(h, 14660, 60)
    End Function
    Friend Shared Function byt() As String
        Return e.GetString(h, 83578, 46)
    End Function
    ''' <summary>
    ''' Ends at 39768 + 42 = 39810, meeting the start of ªұ_ exactly.
    ''' </summary>
    Friend Shared Function byu() As String
        Return e.GetString(h, 39768, 42)
    End Function
    Friend Shared Function byv() As String
        Return e.GetString(h, 81820, 38)
    End Function
    Friend Shared Function byw() As String
        Return e.GetString(h, 80964, 24)
    End Function
    Friend Shared Function byx() As String
        Return e.GetString(h, 34730, 38)
    End Function
    Friend Shared Function byy() As String
        Return e.GetString(h, 79644, 38)
    End Function
    Friend Shared Function byz() As String
        Return e.GetString(h, 78308, 28)
    End Function
    Friend Shared Function bza() As String
        Return e.GetString(h, 32044, 22)
    End Function
    Friend Shared Function bzb() As String
        Return e.GetString(h, 81290, 138)
    End Function
    Friend Shared Function bzc() As String
        Return e.GetString(h, 2488, 58)
    End Function
    Friend Shared Function bzd() As String
        Return e.GetString(h, 9818, 106)
    End Function
    Friend Shared Function bze() As String
        Return e.GetString(h, 7316, 54)
    End Function
    Friend Shared Function bzf() As String
        Return e.GetString(h, 20420, 40)
    End Function
    ''' <summary>
    ''' Spans 10952 to 11006, which contains bxo's 10960 to 10990. Lowering this count below 38
    ''' would leave part of bxo outside it.
    ''' </summary>
    Friend Shared Function bzg() As String
        Return e.GetString(h, 10952, 54)
    End Function
    ''' <summary>
    ''' Stands between bzg and bzh, outside the run of names around it. Declaration order has no
    ''' effect on how Visual Basic resolves these shared calls, so moving it changes nothing at run
    ''' time.
    ''' </summary>
    Friend Shared Function cap() As String
        Return e.GetString(h, 68290, 22)
    End Function
    ''' <summary>
    ''' Ends at 67740 + 24 = 67764, which is 34 short of ªһ_'s start at 67798, so the two spans do
    ''' not touch.
    ''' </summary>
    Friend Shared Function bzh() As String
        Return e.GetString(h, 67740, 24)
    End Function
    Friend Shared Function bzi() As String
        Return e.GetString(h, 14634, 26)
    End Function
    Friend Shared Function bzj() As String
        Return e.GetString(h, 40334, 34)
    End Function
    ''' <summary>
    ''' Starts at 65536 and ends at 65572 (65536 + 36). No other span in this file falls within that
    ''' range.
    ''' </summary>
    Friend Shared Function bzk() As String
        Return e.GetString(h, 65536, 36)
    End Function
    Friend Shared Function bzl() As String
        Return e.GetString(h, 37884, 36)
    End Function
    Friend Shared Function bzm() As String
        Return e.GetString(h, 23304, 72)
    End Function
    ''' <summary>
    ''' Runs from 19614 to 19660. The nearest spans in this file are bwe, ending at 19054, and bzf,
    ''' starting at 20420, so nothing else here touches this one.
    ''' </summary>
    Friend Shared Function bzn() As String
        Return e.GetString(h, 19614, 46)
    End Function
End Class
End Namespace
