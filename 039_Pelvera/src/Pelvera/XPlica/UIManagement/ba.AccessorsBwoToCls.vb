Imports System.Text

Namespace Pelvera.XPlica.UIManagement
Partial Friend NotInheritable Class ba

''' <summary>
''' The second argument is a byte offset into h and the third is a byte count, not a character
''' count, so the length of the returned string depends on e. A slice that would run past the end of
''' h makes GetString throw ArgumentOutOfRangeException instead of returning a shorter string.
''' Nothing is cached: each call decodes again and returns a new string.
''' </summary>
Friend Shared Function ªҚ() As String
	Return e.GetString(ba.h, 8150, 8)
End Function

''' <summary>
''' In the Text members the number in the name equals the offset passed, so moving a slice breaks
''' that match. For example, offset 130872 with count 24 reads bytes 130872 through 130895.
''' </summary>
Friend Shared Function Text130872() As String
	Return e.GetString(ba.h, 130872, 24)
End Function

Friend Shared Function ªҜ() As String
	Return e.GetString(ba.h, 124130, 34)
End Function

Friend Shared Function Text123560() As String
	Return e.GetString(ba.h, 123560, 58)
End Function

Friend Shared Function ªҢ() As String
	Return e.GetString(ba.h, 122108, 42)
End Function

Friend Shared Function Text127370() As String
	Return e.GetString(ba.h, 127370, 44)
End Function

Friend Shared Function ªҮ() As String
	Return e.GetString(ba.h, 120488, 28)
End Function

Friend Shared Function Text100814() As String
	Return e.GetString(ba.h, 100814, 8)
End Function

Friend Shared Function ªҰ() As String
	Return e.GetString(ba.h, 125868, 62)
End Function

Friend Shared Function Text118150() As String
	Return e.GetString(ba.h, 118150, 48)
End Function

Friend Shared Function ªҲ() As String
	Return e.GetString(ba.h, 117464, 34)
End Function

Friend Shared Function Text116802() As String
	Return e.GetString(ba.h, 116802, 32)
End Function

Friend Shared Function ªҸ() As String
	Return e.GetString(ba.h, 116012, 10)
End Function

Friend Shared Function Text115974() As String
	Return e.GetString(ba.h, 115974, 24)
End Function

Friend Shared Function ªҺ() As String
	Return e.GetString(ba.h, 133532, 24)
End Function

Friend Shared Function Text133086() As String
	Return e.GetString(ba.h, 133086, 46)
End Function

Friend Shared Function ªӘ() As String
	Return e.GetString(ba.h, 115394, 74)
End Function

Friend Shared Function Text113992() As String
	Return e.GetString(ba.h, 113992, 52)
End Function

Friend Shared Function ªӨ() As String
	Return e.GetString(ba.h, 82642, 22)
End Function

Friend Shared Function Text112206() As String
	Return e.GetString(ba.h, 112206, 28)
End Function

Friend Shared Function bwo() As String
    Return e.GetString(ba.h, 54326, 34)
End Function

Friend Shared Function bwp() As String
    Return e.GetString(ba.h, 41394, 32)
End Function

Friend Shared Function bwq() As String
    Return e.GetString(ba.h, 131058, 56)
End Function

Friend Shared Function bwr() As String
    Return e.GetString(ba.h, 110382, 62)
End Function

Friend Shared Function bws() As String
    Return e.GetString(ba.h, 136422, 22)
End Function

Friend Shared Function bwt() As String
    Return e.GetString(ba.h, 15112, 4)
End Function

Friend Shared Function bwu() As String
    Return e.GetString(ba.h, 114616, 22)
End Function

Friend Shared Function bwv() As String
    Return e.GetString(ba.h, 108298, 40)
End Function

''' <summary>
''' bww reads the first 22 of the 44 bytes that cfu reads from 35102, so editing bytes 35102 through
''' 35123 changes both texts.
''' </summary>
Friend Shared Function bww() As String
    Return e.GetString(ba.h, 35102, 22)
End Function

''' <summary>
''' bwx reads the first 32 of the 54 bytes that cfv reads from 32686, so bytes 32686 through 32717
''' belong to both.
''' </summary>
Friend Shared Function bwx() As String
    Return e.GetString(ba.h, 32686, 32)
End Function

Friend Shared Function bwy() As String
    Return e.GetString(ba.h, 29824, 20)
End Function

Friend Shared Function bwz() As String
    Return e.GetString(ba.h, 28130, 30)
End Function

Friend Shared Function bxa() As String
    Return e.GetString(ba.h, 105586, 40)
End Function

Friend Shared Function bxb() As String
    Return e.GetString(ba.h, 104344, 56)
End Function

Friend Shared Function bxc() As String
    Return e.GetString(ba.h, 127716, 34)
End Function

Friend Shared Function bxd() As String
    Return e.GetString(ba.h, 139918, 42)
End Function

Friend Shared Function bxe() As String
    Return e.GetString(ba.h, 152862, 30)
End Function

Friend Shared Function bxf() As String
    Return e.GetString(ba.h, 145316, 72)
End Function

Friend Shared Function bxg() As String
    Return e.GetString(ba.h, 149988, 58)
End Function

Friend Shared Function bxh() As String
    Return e.GetString(ba.h, 142528, 64)
End Function

Friend Shared Function bxi() As String
    Return e.GetString(ba.h, 141232, 64)
End Function

Friend Shared Function bxj() As String
    Return e.GetString(ba.h, 132024, 46)
End Function

Friend Shared Function bxk() As String
    Return e.GetString(ba.h, 129328, 52)
End Function

Friend Shared Function bxl() As String
    Return e.GetString(ba.h, 144042, 36)
End Function

Friend Shared Function bxm() As String
    Return e.GetString(ba.h, 157406, 38)
End Function

Friend Shared Function bxn() As String
    Return e.GetString(ba.h, 156146, 40)
End Function

Friend Shared Function bxo() As String
    Return e.GetString(ba.h, 155482, 4)
End Function

Friend Shared Function bxp() As String
    Return e.GetString(ba.h, 24060, 6)
End Function

Friend Shared Function bxq() As String
    Return e.GetString(ba.h, 44106, 6)
End Function

Friend Shared Function bxr() As String
    Return e.GetString(ba.h, 155010, 38)
End Function

Friend Shared Function bxs() As String
    Return e.GetString(ba.h, 154432, 52)
End Function

Friend Shared Function bxt() As String
    Return e.GetString(ba.h, 155090, 96)
End Function

Friend Shared Function bxu() As String
    Return e.GetString(ba.h, 150882, 86)
End Function

Friend Shared Function bxv() As String
    Return e.GetString(ba.h, 153156, 82)
End Function

Friend Shared Function bxw() As String
    Return e.GetString(ba.h, 147278, 98)
End Function

Friend Shared Function bxx() As String
    Return e.GetString(ba.h, 145652, 82)
End Function

Friend Shared Function bxy() As String
    Return e.GetString(ba.h, 143652, 72)
End Function

Friend Shared Function bxz() As String
    Return e.GetString(ba.h, 142472, 56)
End Function

Friend Shared Function bya() As String
    Return e.GetString(ba.h, 141354, 62)
End Function

Friend Shared Function byb() As String
    Return e.GetString(ba.h, 139812, 106)
End Function

Friend Shared Function byc() As String
    Return e.GetString(ba.h, 137718, 74)
End Function

Friend Shared Function byd() As String
    Return e.GetString(ba.h, 136594, 70)
End Function

Friend Shared Function bye() As String
    Return e.GetString(ba.h, 135290, 82)
End Function

Friend Shared Function byf() As String
    Return e.GetString(ba.h, 133456, 76)
End Function

Friend Shared Function byg() As String
    Return e.GetString(ba.h, 131822, 78)
End Function

Friend Shared Function byh() As String
    Return e.GetString(ba.h, 130286, 70)
End Function

Friend Shared Function byi() As String
    Return e.GetString(ba.h, 128816, 70)
End Function

Friend Shared Function byj() As String
    Return e.GetString(ba.h, 127300, 70)
End Function

Friend Shared Function byk() As String
    Return e.GetString(ba.h, 126252, 78)
End Function

Friend Shared Function byl() As String
    Return e.GetString(ba.h, 125412, 70)
End Function

Friend Shared Function bym() As String
    Return e.GetString(ba.h, 123070, 40)
End Function

Friend Shared Function byn() As String
    Return e.GetString(ba.h, 122150, 36)
End Function

Friend Shared Function byo() As String
    Return e.GetString(ba.h, 13934, 4)
End Function

Friend Shared Function byp() As String
    Return e.GetString(ba.h, 121136, 60)
End Function

Friend Shared Function byq() As String
    Return e.GetString(ba.h, 120216, 62)
End Function

Friend Shared Function byr() As String
    Return e.GetString(ba.h, 118420, 58)
End Function

Friend Shared Function bys() As String
    Return e.GetString(ba.h, 117572, 62)
End Function

Friend Shared Function byt() As String
    Return e.GetString(ba.h, 116244, 58)
End Function

Friend Shared Function byu() As String
    Return e.GetString(ba.h, 115324, 70)
End Function

Friend Shared Function byv() As String
    Return e.GetString(ba.h, 114044, 64)
End Function

Friend Shared Function byw() As String
    Return e.GetString(ba.h, 112466, 66)
End Function

Friend Shared Function byx() As String
    Return e.GetString(ba.h, 111554, 58)
End Function

Friend Shared Function byy() As String
    Return e.GetString(ba.h, 110302, 58)
End Function

Friend Shared Function byz() As String
    Return e.GetString(ba.h, 109062, 58)
End Function

Friend Shared Function bza() As String
    Return e.GetString(ba.h, 107708, 66)
End Function

Friend Shared Function bzb() As String
    Return e.GetString(ba.h, 106688, 58)
End Function

Friend Shared Function bzc() As String
    Return e.GetString(ba.h, 161644, 90)
End Function

Friend Shared Function bzd() As String
    Return e.GetString(ba.h, 160600, 98)
End Function

''' <summary>
''' bze covers 158640 through 158857 and starts right after cej, which ends at 158639. A larger
''' count for cej would overlap bze.
''' </summary>
Friend Shared Function bze() As String
    Return e.GetString(ba.h, 158640, 218)
End Function

Friend Shared Function bzf() As String
    Return e.GetString(ba.h, 154148, 126)
End Function

Friend Shared Function bzg() As String
    Return e.GetString(ba.h, 97752, 26)
End Function

Friend Shared Function bzh() As String
    Return e.GetString(ba.h, 158290, 36)
End Function

Friend Shared Function bzi() As String
    Return e.GetString(ba.h, 162748, 42)
End Function

''' <summary>
''' bzj covers bytes 4538 through 4567, and bzw reads the last 20 of them, from 4548. Changing
''' either range changes both texts.
''' </summary>
Friend Shared Function bzj() As String
    Return e.GetString(ba.h, 4538, 30)
End Function

Friend Shared Function bzk() As String
    Return e.GetString(ba.h, 50478, 36)
End Function

Friend Shared Function bzl() As String
    Return e.GetString(ba.h, 8798, 24)
End Function

Friend Shared Function bzm() As String
    Return e.GetString(ba.h, 5710, 22)
End Function

Friend Shared Function bzn() As String
    Return e.GetString(ba.h, 5402, 32)
End Function

Friend Shared Function bzo() As String
    Return e.GetString(ba.h, 22430, 30)
End Function

Friend Shared Function bzp() As String
    Return e.GetString(ba.h, 7074, 52)
End Function

Friend Shared Function bzq() As String
    Return e.GetString(ba.h, 169366, 54)
End Function

Friend Shared Function bzr() As String
    Return e.GetString(ba.h, 4330, 36)
End Function

Friend Shared Function bzs() As String
    Return e.GetString(ba.h, 22872, 34)
End Function

Friend Shared Function bzt() As String
    Return e.GetString(ba.h, 5034, 44)
End Function

''' <summary>
''' bzu and cam both start at 2732. cam reads 16 bytes and bzu reads 26, so bytes 2732 through 2747
''' are shared.
''' </summary>
Friend Shared Function bzu() As String
    Return e.GetString(ba.h, 2732, 26)
End Function

Friend Shared Function bzv() As String
    Return e.GetString(ba.h, 33468, 28)
End Function

Friend Shared Function bzw() As String
    Return e.GetString(ba.h, 4548, 20)
End Function

Friend Shared Function bzx() As String
    Return e.GetString(ba.h, 54532, 228)
End Function

Friend Shared Function bzy() As String
    Return e.GetString(ba.h, 50276, 44)
End Function

Friend Shared Function bzz() As String
    Return e.GetString(ba.h, 49196, 268)
End Function

Friend Shared Function caa() As String
    Return e.GetString(ba.h, 43366, 128)
End Function

''' <summary>
''' Slices are not stored in member order: this one starts at 40718 while its neighbours here sit
''' near 43366 and 38882. Check the offsets themselves, not the order of members, when looking for
''' room in h.
''' </summary>
Friend Shared Function cab() As String
    Return e.GetString(ba.h, 40718, 76)
End Function

Friend Shared Function cac() As String
    Return e.GetString(ba.h, 38882, 138)
End Function

Friend Shared Function cad() As String
    Return e.GetString(ba.h, 45064, 46)
End Function

Friend Shared Function cae() As String
    Return e.GetString(ba.h, 30500, 222)
End Function

''' <summary>
''' At 278 bytes, covering 21796 through 22073, this is the longest single slice here.
''' </summary>
Friend Shared Function caf() As String
    Return e.GetString(ba.h, 21796, 278)
End Function

Friend Shared Function cag() As String
    Return e.GetString(ba.h, 163722, 30)
End Function

Friend Shared Function cah() As String
    Return e.GetString(ba.h, 12170, 28)
End Function

Friend Shared Function cai() As String
    Return e.GetString(ba.h, 5616, 28)
End Function

Friend Shared Function caj() As String
    Return e.GetString(ba.h, 2652, 30)
End Function

Friend Shared Function cak() As String
    Return e.GetString(ba.h, 2024, 38)
End Function

Friend Shared Function cal() As String
    Return e.GetString(ba.h, 1240, 40)
End Function

''' <summary>
''' These 16 bytes are also the start of bzu's 26-byte slice.
''' </summary>
Friend Shared Function cam() As String
    Return e.GetString(ba.h, 2732, 16)
End Function

Friend Shared Function can() As String
    Return e.GetString(ba.h, 170496, 44)
End Function

Friend Shared Function cao() As String
    Return e.GetString(ba.h, 162328, 40)
End Function

Friend Shared Function cap() As String
    Return e.GetString(ba.h, 167912, 48)
End Function

Friend Shared Function caq() As String
    Return e.GetString(ba.h, 168966, 66)
End Function

Friend Shared Function car() As String
    Return e.GetString(ba.h, 165654, 36)
End Function

Friend Shared Function cas() As String
    Return e.GetString(ba.h, 164396, 30)
End Function

Friend Shared Function cat() As String
    Return e.GetString(ba.h, 168262, 36)
End Function

Friend Shared Function cau() As String
    Return e.GetString(ba.h, 3998, 52)
End Function

Friend Shared Function cav() As String
    Return e.GetString(ba.h, 7928, 30)
End Function

Friend Shared Function caw() As String
    Return e.GetString(ba.h, 149170, 48)
End Function

Friend Shared Function cax() As String
    Return e.GetString(ba.h, 72362, 20)
End Function

Friend Shared Function cay() As String
    Return e.GetString(ba.h, 72010, 30)
End Function

Friend Shared Function caz() As String
    Return e.GetString(ba.h, 121358, 18)
End Function

Friend Shared Function cba() As String
    Return e.GetString(ba.h, 147964, 20)
End Function

Friend Shared Function cbb() As String
    Return e.GetString(ba.h, 120278, 20)
End Function

Friend Shared Function cbc() As String
    Return e.GetString(ba.h, 148750, 24)
End Function

Friend Shared Function cbd() As String
    Return e.GetString(ba.h, 155394, 26)
End Function

Friend Shared Function cbe() As String
    Return e.GetString(ba.h, 147376, 26)
End Function

Friend Shared Function cbf() As String
    Return e.GetString(ba.h, 146944, 20)
End Function

Friend Shared Function cbg() As String
    Return e.GetString(ba.h, 153780, 22)
End Function

Friend Shared Function cbh() As String
    Return e.GetString(ba.h, 13662, 22)
End Function

Friend Shared Function cbi() As String
    Return e.GetString(ba.h, 145762, 18)
End Function

Friend Shared Function cbj() As String
    Return e.GetString(ba.h, 144950, 20)
End Function

Friend Shared Function cbk() As String
    Return e.GetString(ba.h, 144430, 20)
End Function

Friend Shared Function cbl() As String
    Return e.GetString(ba.h, 6966, 54)
End Function

Friend Shared Function cbm() As String
    Return e.GetString(ba.h, 788, 8)
End Function

Friend Shared Function cbn() As String
    Return e.GetString(ba.h, 14706, 6)
End Function

Friend Shared Function cbo() As String
    Return e.GetString(ba.h, 14486, 10)
End Function

Friend Shared Function cbp() As String
    Return e.GetString(ba.h, 14384, 18)
End Function

Friend Shared Function ecd() As String
    Return e.GetString(ba.h, 91964, 216)
End Function

Friend Shared Function cbq() As String
    Return e.GetString(ba.h, 76670, 108)
End Function

Friend Shared Function cbr() As String
    Return e.GetString(ba.h, 59010, 26)
End Function

Friend Shared Function cbs() As String
    Return e.GetString(ba.h, 7894, 34)
End Function

Friend Shared Function cbt() As String
    Return e.GetString(ba.h, 2120, 56)
End Function

Friend Shared Function cbu() As String
    Return e.GetString(ba.h, 164426, 64)
End Function

''' <summary>
''' This slice, bytes 53726 through 53759, lies wholly inside ccd's range of 53578 through 53811.
''' Edits to it also change ccd's text.
''' </summary>
Friend Shared Function cbv() As String
    Return e.GetString(ba.h, 53726, 34)
End Function

Friend Shared Function cbw() As String
    Return e.GetString(ba.h, 9112, 22)
End Function

Friend Shared Function cbx() As String
    Return e.GetString(ba.h, 43266, 20)
End Function

Friend Shared Function cby() As String
    Return e.GetString(ba.h, 41716, 20)
End Function

Friend Shared Function cbz() As String
    Return e.GetString(ba.h, 23270, 30)
End Function

Friend Shared Function cca() As String
    Return e.GetString(ba.h, 71492, 24)
End Function

Friend Shared Function ccb() As String
    Return e.GetString(ba.h, 8624, 20)
End Function

''' <summary>
''' This is the slice that sets the minimum size of h: offset 171616 plus count 20 needs 171636
''' bytes.
''' </summary>
Friend Shared Function ccc() As String
    Return e.GetString(ba.h, 171616, 20)
End Function

''' <summary>
''' At 234 bytes this is one of the longest slices, and it contains cbv's bytes 53726 through 53759.
''' </summary>
Friend Shared Function ccd() As String
    Return e.GetString(ba.h, 53578, 234)
End Function

Friend Shared Function cce() As String
    Return e.GetString(ba.h, 26808, 84)
End Function

Friend Shared Function ccf() As String
    Return e.GetString(ba.h, 25224, 132)
End Function

Friend Shared Function ccg() As String
    Return e.GetString(ba.h, 69124, 246)
End Function

''' <summary>
''' cch reads the first 8 of the 22 bytes that ckq reads from 7872.
''' </summary>
Friend Shared Function cch() As String
    Return e.GetString(ba.h, 7872, 8)
End Function

Friend Shared Function cci() As String
    Return e.GetString(ba.h, 17576, 72)
End Function

Friend Shared Function ccj() As String
    Return e.GetString(ba.h, 61632, 54)
End Function

Friend Shared Function cck() As String
    Return e.GetString(ba.h, 60438, 134)
End Function

Friend Shared Function ccl() As String
    Return e.GetString(ba.h, 85298, 12)
End Function

Friend Shared Function ccm() As String
    Return e.GetString(ba.h, 77824, 12)
End Function

''' <summary>
''' ccn covers bytes 50918 through 50927, which are also the last ten bytes of chm's range, 50838
''' through 50927.
''' </summary>
Friend Shared Function ccn() As String
    Return e.GetString(ba.h, 50918, 10)
End Function

''' <summary>
''' cco covers bytes 77348 through 77361. ceq reads the last ten of them, from 77352.
''' </summary>
Friend Shared Function cco() As String
    Return e.GetString(ba.h, 77348, 14)
End Function

Friend Shared Function ccp() As String
    Return e.GetString(ba.h, 72746, 36)
End Function

Friend Shared Function ccq() As String
    Return e.GetString(ba.h, 72382, 4)
End Function

Friend Shared Function ccr() As String
    Return e.GetString(ba.h, 72190, 24)
End Function

Friend Shared Function ccs() As String
    Return e.GetString(ba.h, 71914, 46)
End Function

Friend Shared Function cct() As String
    Return e.GetString(ba.h, 70804, 34)
End Function

Friend Shared Function ccu() As String
    Return e.GetString(ba.h, 71868, 34)
End Function

Friend Shared Function ece() As String
    Return e.GetString(ba.h, 69890, 50)
End Function

Friend Shared Function ccv() As String
    Return e.GetString(ba.h, 92534, 22)
End Function

Friend Shared Function ccw() As String
    Return e.GetString(ba.h, 11048, 68)
End Function

Friend Shared Function ccx() As String
    Return e.GetString(ba.h, 29988, 108)
End Function

Friend Shared Function ccy() As String
    Return e.GetString(ba.h, 27094, 102)
End Function

Friend Shared Function ccz() As String
    Return e.GetString(ba.h, 85894, 156)
End Function

Friend Shared Function cda() As String
    Return e.GetString(ba.h, 82300, 46)
End Function

Friend Shared Function cdb() As String
    Return e.GetString(ba.h, 81592, 42)
End Function

Friend Shared Function cdc() As String
    Return e.GetString(ba.h, 80054, 46)
End Function

Friend Shared Function cdd() As String
    Return e.GetString(ba.h, 101180, 70)
End Function

Friend Shared Function cde() As String
    Return e.GetString(ba.h, 77582, 38)
End Function

Friend Shared Function cdf() As String
    Return e.GetString(ba.h, 76880, 72)
End Function

''' <summary>
''' cdg reads the first 42 of the 52 bytes that ckn reads from 10912.
''' </summary>
Friend Shared Function cdg() As String
    Return e.GetString(ba.h, 10912, 42)
End Function

Friend Shared Function cdh() As String
    Return e.GetString(ba.h, 82834, 8)
End Function

Friend Shared Function cdi() As String
    Return e.GetString(ba.h, 82596, 8)
End Function

Friend Shared Function cdj() As String
    Return e.GetString(ba.h, 86252, 38)
End Function

Friend Shared Function cdk() As String
    Return e.GetString(ba.h, 73906, 70)
End Function

Friend Shared Function cdl() As String
    Return e.GetString(ba.h, 111080, 30)
End Function

Friend Shared Function cdm() As String
    Return e.GetString(ba.h, 862, 12)
End Function

Friend Shared Function cdn() As String
    Return e.GetString(ba.h, 131900, 74)
End Function

Friend Shared Function cdo() As String
    Return e.GetString(ba.h, 2192, 8)
End Function

Friend Shared Function cdp() As String
    Return e.GetString(ba.h, 10596, 20)
End Function

Friend Shared Function cdq() As String
    Return e.GetString(ba.h, 131414, 32)
End Function

Friend Shared Function cdr() As String
    Return e.GetString(ba.h, 108612, 138)
End Function

Friend Shared Function cds() As String
    Return e.GetString(ba.h, 105932, 144)
End Function

Friend Shared Function cdt() As String
    Return e.GetString(ba.h, 102518, 76)
End Function

Friend Shared Function cdu() As String
    Return e.GetString(ba.h, 111984, 38)
End Function

Friend Shared Function cdv() As String
    Return e.GetString(ba.h, 125396, 16)
End Function

Friend Shared Function cdw() As String
    Return e.GetString(ba.h, 133772, 80)
End Function

Friend Shared Function cdx() As String
    Return e.GetString(ba.h, 100036, 104)
End Function

Friend Shared Function cdy() As String
    Return e.GetString(ba.h, 98074, 112)
End Function

Friend Shared Function cdz() As String
    Return e.GetString(ba.h, 95372, 84)
End Function

Friend Shared Function cea() As String
    Return e.GetString(ba.h, 117740, 36)
End Function

Friend Shared Function ceb() As String
    Return e.GetString(ba.h, 127750, 34)
End Function

Friend Shared Function cec() As String
    Return e.GetString(ba.h, 116144, 100)
End Function

Friend Shared Function ced() As String
    Return e.GetString(ba.h, 114440, 108)
End Function

Friend Shared Function cee() As String
    Return e.GetString(ba.h, 123198, 80)
End Function

Friend Shared Function cef() As String
    Return e.GetString(ba.h, 124046, 30)
End Function

Friend Shared Function ceg() As String
    Return e.GetString(ba.h, 123618, 96)
End Function

Friend Shared Function ceh() As String
    Return e.GetString(ba.h, 132822, 104)
End Function

Friend Shared Function cei() As String
    Return e.GetString(ba.h, 118810, 76)
End Function

Friend Shared Function cej() As String
    Return e.GetString(ba.h, 158612, 28)
End Function

Friend Shared Function cek() As String
    Return e.GetString(ba.h, 130964, 94)
End Function

Friend Shared Function cel() As String
    Return e.GetString(ba.h, 128938, 102)
End Function

Friend Shared Function cem() As String
    Return e.GetString(ba.h, 127042, 74)
End Function

Friend Shared Function cen() As String
    Return e.GetString(ba.h, 125082, 54)
End Function

Friend Shared Function ceo() As String
    Return e.GetString(ba.h, 138696, 28)
End Function

Friend Shared Function cep() As String
    Return e.GetString(ba.h, 138158, 158)
End Function

''' <summary>
''' These ten bytes are also the tail of cco's slice, so the two texts cannot be changed separately.
''' </summary>
Friend Shared Function ceq() As String
    Return e.GetString(ba.h, 77352, 10)
End Function

Friend Shared Function cer() As String
    Return e.GetString(ba.h, 135386, 32)
End Function

Friend Shared Function ces() As String
    Return e.GetString(ba.h, 154320, 10)
End Function

Friend Shared Function cet() As String
    Return e.GetString(ba.h, 166268, 10)
End Function

Friend Shared Function ceu() As String
    Return e.GetString(ba.h, 1706, 16)
End Function

Friend Shared Function cev() As String
    Return e.GetString(ba.h, 153506, 134)
End Function

Friend Shared Function cew() As String
    Return e.GetString(ba.h, 150580, 164)
End Function

Friend Shared Function cex() As String
    Return e.GetString(ba.h, 144518, 36)
End Function

Friend Shared Function cey() As String
    Return e.GetString(ba.h, 34846, 4)
End Function

Friend Shared Function cez() As String
    Return e.GetString(ba.h, 143182, 80)
End Function

Friend Shared Function cfa() As String
    Return e.GetString(ba.h, 153744, 36)
End Function

Friend Shared Function cfb() As String
    Return e.GetString(ba.h, 152892, 40)
End Function

Friend Shared Function cfc() As String
    Return e.GetString(ba.h, 139744, 44)
End Function

Friend Shared Function cfd() As String
    Return e.GetString(ba.h, 1586, 68)
End Function

Friend Shared Function cfe() As String
    Return e.GetString(ba.h, 55470, 36)
End Function

Friend Shared Function cff() As String
    Return e.GetString(ba.h, 51752, 40)
End Function

Friend Shared Function cfg() As String
    Return e.GetString(ba.h, 159452, 32)
End Function

Friend Shared Function cfh() As String
    Return e.GetString(ba.h, 158378, 84)
End Function

Friend Shared Function cfi() As String
    Return e.GetString(ba.h, 156026, 56)
End Function

Friend Shared Function cfj() As String
    Return e.GetString(ba.h, 154970, 40)
End Function

Friend Shared Function cfk() As String
    Return e.GetString(ba.h, 122342, 46)
End Function

Friend Shared Function cfl() As String
    Return e.GetString(ba.h, 162410, 50)
End Function

Friend Shared Function cfm() As String
    Return e.GetString(ba.h, 37364, 50)
End Function

Friend Shared Function cfn() As String
    Return e.GetString(ba.h, 161014, 48)
End Function

Friend Shared Function cfo() As String
    Return e.GetString(ba.h, 15250, 66)
End Function

Friend Shared Function cfp() As String
    Return e.GetString(ba.h, 614, 66)
End Function

''' <summary>
''' This slice ends at 171201. Only ccc, which ends at 171635, reaches further into h.
''' </summary>
Friend Shared Function cfq() As String
    Return e.GetString(ba.h, 171112, 90)
End Function

Friend Shared Function cfr() As String
    Return e.GetString(ba.h, 20706, 84)
End Function

Friend Shared Function cfs() As String
    Return e.GetString(ba.h, 164916, 42)
End Function

Friend Shared Function cft() As String
    Return e.GetString(ba.h, 29080, 38)
End Function

''' <summary>
''' This is the same start as bww, with twice the length: 44 bytes against 22.
''' </summary>
Friend Shared Function cfu() As String
    Return e.GetString(ba.h, 35102, 44)
End Function

''' <summary>
''' This shares its start and first 32 bytes with bwx.
''' </summary>
Friend Shared Function cfv() As String
    Return e.GetString(ba.h, 32686, 54)
End Function

Friend Shared Function cfw() As String
    Return e.GetString(ba.h, 3592, 40)
End Function

Friend Shared Function cfx() As String
    Return e.GetString(ba.h, 27028, 34)
End Function

Friend Shared Function cfy() As String
    Return e.GetString(ba.h, 30978, 32)
End Function

Friend Shared Function cfz() As String
    Return e.GetString(ba.h, 17784, 34)
End Function

Friend Shared Function cga() As String
    Return e.GetString(ba.h, 51038, 8)
End Function

Friend Shared Function cgb() As String
    Return e.GetString(ba.h, 16596, 18)
End Function

Friend Shared Function cgc() As String
    Return e.GetString(ba.h, 16276, 92)
End Function

Friend Shared Function cgd() As String
    Return e.GetString(ba.h, 13480, 108)
End Function

Friend Shared Function cge() As String
    Return e.GetString(ba.h, 11732, 30)
End Function

Friend Shared Function cgf() As String
    Return e.GetString(ba.h, 10842, 30)
End Function

Friend Shared Function cgg() As String
    Return e.GetString(ba.h, 9686, 92)
End Function

Friend Shared Function cgh() As String
    Return e.GetString(ba.h, 21468, 18)
End Function

Friend Shared Function cgi() As String
    Return e.GetString(ba.h, 7958, 18)
End Function

Friend Shared Function cgj() As String
    Return e.GetString(ba.h, 7472, 32)
End Function

Friend Shared Function cgk() As String
    Return e.GetString(ba.h, 6792, 22)
End Function

Friend Shared Function cgl() As String
    Return e.GetString(ba.h, 5700, 10)
End Function

Friend Shared Function cgm() As String
    Return e.GetString(ba.h, 18998, 42)
End Function

Friend Shared Function cgn() As String
    Return e.GetString(ba.h, 24100, 32)
End Function

Friend Shared Function cgo() As String
    Return e.GetString(ba.h, 25356, 56)
End Function

Friend Shared Function cgp() As String
    Return e.GetString(ba.h, 24174, 62)
End Function

Friend Shared Function cgq() As String
    Return e.GetString(ba.h, 22804, 68)
End Function

Friend Shared Function cgr() As String
    Return e.GetString(ba.h, 20620, 86)
End Function

Friend Shared Function cgs() As String
    Return e.GetString(ba.h, 36490, 38)
End Function

Friend Shared Function cgt() As String
    Return e.GetString(ba.h, 35746, 78)
End Function

Friend Shared Function cgu() As String
    Return e.GetString(ba.h, 34526, 78)
End Function

Friend Shared Function cgv() As String
    Return e.GetString(ba.h, 32538, 38)
End Function

Friend Shared Function cgw() As String
    Return e.GetString(ba.h, 45728, 24)
End Function

Friend Shared Function cgx() As String
    Return e.GetString(ba.h, 30892, 64)
End Function

Friend Shared Function cgy() As String
    Return e.GetString(ba.h, 29884, 54)
End Function

Friend Shared Function cgz() As String
    Return e.GetString(ba.h, 71784, 84)
End Function

Friend Shared Function cha() As String
    Return e.GetString(ba.h, 39726, 48)
End Function

Friend Shared Function chb() As String
    Return e.GetString(ba.h, 41872, 54)
End Function

Friend Shared Function chc() As String
    Return e.GetString(ba.h, 56050, 42)
End Function

Friend Shared Function chd() As String
    Return e.GetString(ba.h, 39684, 42)
End Function

Friend Shared Function che() As String
    Return e.GetString(ba.h, 38798, 46)
End Function

Friend Shared Function chf() As String
    Return e.GetString(ba.h, 65464, 30)
End Function

Friend Shared Function chg() As String
    Return e.GetString(ba.h, 48262, 86)
End Function

Friend Shared Function chh() As String
    Return e.GetString(ba.h, 46288, 44)
End Function

Friend Shared Function chi() As String
    Return e.GetString(ba.h, 45234, 92)
End Function

Friend Shared Function chj() As String
    Return e.GetString(ba.h, 43654, 38)
End Function

Friend Shared Function chk() As String
    Return e.GetString(ba.h, 65864, 40)
End Function

Friend Shared Function chl() As String
    Return e.GetString(ba.h, 84666, 88)
End Function

''' <summary>
''' chm's last ten bytes, 50918 through 50927, are also ccn's whole slice.
''' </summary>
Friend Shared Function chm() As String
    Return e.GetString(ba.h, 50838, 90)
End Function

''' <summary>
''' chn and cjj both start at 60790, with 42 and 36 bytes. The first 36 bytes are shared.
''' </summary>
Friend Shared Function chn() As String
    Return e.GetString(ba.h, 60790, 42)
End Function

Friend Shared Function cho() As String
    Return e.GetString(ba.h, 60108, 78)
End Function

Friend Shared Function chp() As String
    Return e.GetString(ba.h, 58510, 80)
End Function

Friend Shared Function chq() As String
    Return e.GetString(ba.h, 56396, 66)
End Function

Friend Shared Function chr() As String
    Return e.GetString(ba.h, 71280, 88)
End Function

''' <summary>
''' At 2 bytes this is the shortest slice, bytes 3348 and 3349 only.
''' </summary>
Friend Shared Function chs() As String
    Return e.GetString(ba.h, 3348, 2)
End Function

Friend Shared Function cht() As String
    Return e.GetString(ba.h, 158326, 34)
End Function

Friend Shared Function chu() As String
    Return e.GetString(ba.h, 40294, 32)
End Function

Friend Shared Function chv() As String
    Return e.GetString(ba.h, 490, 26)
End Function

Friend Shared Function chw() As String
    Return e.GetString(ba.h, 65286, 76)
End Function

''' <summary>
''' chx covers bytes 62546 through 62637 and wholly contains chy's range of 62586 through 62617.
''' </summary>
Friend Shared Function chx() As String
    Return e.GetString(ba.h, 62546, 92)
End Function

''' <summary>
''' This slice lies inside chx's range, so changes here also change chx's text.
''' </summary>
Friend Shared Function chy() As String
    Return e.GetString(ba.h, 62586, 32)
End Function

Friend Shared Function chz() As String
    Return e.GetString(ba.h, 86776, 52)
End Function

Friend Shared Function cia() As String
    Return e.GetString(ba.h, 86050, 50)
End Function

Friend Shared Function cib() As String
    Return e.GetString(ba.h, 85184, 94)
End Function

Friend Shared Function cic() As String
    Return e.GetString(ba.h, 82714, 80)
End Function

Friend Shared Function cid() As String
    Return e.GetString(ba.h, 81036, 92)
End Function

Friend Shared Function cie() As String
    Return e.GetString(ba.h, 78406, 88)
End Function

Friend Shared Function cif() As String
    Return e.GetString(ba.h, 80914, 44)
End Function

Friend Shared Function cig() As String
    Return e.GetString(ba.h, 17912, 26)
End Function

Friend Shared Function cih() As String
    Return e.GetString(ba.h, 78494, 28)
End Function

Friend Shared Function cii() As String
    Return e.GetString(ba.h, 76952, 42)
End Function

Friend Shared Function cij() As String
    Return e.GetString(ba.h, 61932, 38)
End Function

Friend Shared Function cik() As String
    Return e.GetString(ba.h, 75656, 48)
End Function

Friend Shared Function cil() As String
    Return e.GetString(ba.h, 74454, 56)
End Function

Friend Shared Function cim() As String
    Return e.GetString(ba.h, 73364, 82)
End Function

Friend Shared Function cin() As String
    Return e.GetString(ba.h, 72140, 50)
End Function

Friend Shared Function cio() As String
    Return e.GetString(ba.h, 26446, 4)
End Function

Friend Shared Function cip() As String
    Return e.GetString(ba.h, 71388, 28)
End Function

Friend Shared Function ciq() As String
    Return e.GetString(ba.h, 70674, 94)
End Function

Friend Shared Function cir() As String
    Return e.GetString(ba.h, 68560, 92)
End Function

Friend Shared Function cis() As String
    Return e.GetString(ba.h, 66512, 32)
End Function

Friend Shared Function cit() As String
    Return e.GetString(ba.h, 99282, 36)
End Function

''' <summary>
''' ciu and cjk both start at 93670. cjk reads the first 54 of ciu's 60 bytes.
''' </summary>
Friend Shared Function ciu() As String
    Return e.GetString(ba.h, 93670, 60)
End Function

Friend Shared Function civ() As String
    Return e.GetString(ba.h, 92330, 90)
End Function

Friend Shared Function ciw() As String
    Return e.GetString(ba.h, 90420, 90)
End Function

Friend Shared Function cix() As String
    Return e.GetString(ba.h, 88580, 60)
End Function

Friend Shared Function ciy() As String
    Return e.GetString(ba.h, 98662, 52)
End Function

Friend Shared Function ciz() As String
    Return e.GetString(ba.h, 97584, 82)
End Function

Friend Shared Function cja() As String
    Return e.GetString(ba.h, 95484, 82)
End Function

''' <summary>
''' cjb and cje both start at 104456. cje reads the first 58 of cjb's 64 bytes.
''' </summary>
Friend Shared Function cjb() As String
    Return e.GetString(ba.h, 104456, 64)
End Function

Friend Shared Function cjc() As String
    Return e.GetString(ba.h, 103192, 90)
End Function

Friend Shared Function cjd() As String
    Return e.GetString(ba.h, 101080, 90)
End Function

Friend Shared Function cje() As String
    Return e.GetString(ba.h, 104456, 58)
End Function

Friend Shared Function cjf() As String
    Return e.GetString(ba.h, 84482, 46)
End Function

Friend Shared Function cjg() As String
    Return e.GetString(ba.h, 23808, 46)
End Function

Friend Shared Function cjh() As String
    Return e.GetString(ba.h, 155652, 34)
End Function

Friend Shared Function cji() As String
    Return e.GetString(ba.h, 91004, 32)
End Function

Friend Shared Function cjj() As String
    Return e.GetString(ba.h, 60790, 36)
End Function

Friend Shared Function cjk() As String
    Return e.GetString(ba.h, 93670, 54)
End Function

Friend Shared Function cjl() As String
    Return e.GetString(ba.h, 105626, 38)
End Function

Friend Shared Function cjm() As String
    Return e.GetString(ba.h, 137616, 76)
End Function

Friend Shared Function cjn() As String
    Return e.GetString(ba.h, 136502, 60)
End Function

Friend Shared Function cjo() As String
    Return e.GetString(ba.h, 152068, 46)
End Function

Friend Shared Function cjp() As String
    Return e.GetString(ba.h, 134036, 100)
End Function

Friend Shared Function cjq() As String
    Return e.GetString(ba.h, 132376, 148)
End Function

Friend Shared Function cjr() As String
    Return e.GetString(ba.h, 129248, 36)
End Function

Friend Shared Function cjs() As String
    Return e.GetString(ba.h, 122792, 128)
End Function

Friend Shared Function ecf() As String
    Return e.GetString(ba.h, 120334, 44)
End Function

Friend Shared Function cjt() As String
    Return e.GetString(ba.h, 118916, 64)
End Function

Friend Shared Function cju() As String
    Return e.GetString(ba.h, 12842, 52)
End Function

Friend Shared Function cjv() As String
    Return e.GetString(ba.h, 117196, 108)
End Function

Friend Shared Function cjw() As String
    Return e.GetString(ba.h, 146178, 24)
End Function

Friend Shared Function cjx() As String
    Return e.GetString(ba.h, 114218, 32)
End Function

Friend Shared Function cjy() As String
    Return e.GetString(ba.h, 113358, 42)
End Function

Friend Shared Function cjz() As String
    Return e.GetString(ba.h, 128708, 32)
End Function

Friend Shared Function cka() As String
    Return e.GetString(ba.h, 4366, 28)
End Function

''' <summary>
''' ckb ends at 158289, bzh starts at 158290, and cht follows at 158326. Lengthening ckb's count
''' would pull in bzh's bytes rather than fail.
''' </summary>
Friend Shared Function ckb() As String
    Return e.GetString(ba.h, 158156, 134)
End Function

Friend Shared Function ckc() As String
    Return e.GetString(ba.h, 1378, 32)
End Function

Friend Shared Function ckd() As String
    Return e.GetString(ba.h, 154538, 54)
End Function

Friend Shared Function cke() As String
    Return e.GetString(ba.h, 110794, 118)
End Function

Friend Shared Function ckf() As String
    Return e.GetString(ba.h, 120080, 100)
End Function

''' <summary>
''' ckg ends at 148749 and cbc starts at 148750, so the two slices are packed end to end.
''' </summary>
Friend Shared Function ckg() As String
    Return e.GetString(ba.h, 148638, 112)
End Function

Friend Shared Function ckh() As String
    Return e.GetString(ba.h, 146372, 228)
End Function

Friend Shared Function cki() As String
    Return e.GetString(ba.h, 141802, 156)
End Function

Friend Shared Function ckj() As String
    Return e.GetString(ba.h, 138422, 36)
End Function

Friend Shared Function ckk() As String
    Return e.GetString(ba.h, 143724, 52)
End Function

Friend Shared Function ckl() As String
    Return e.GetString(ba.h, 166338, 38)
End Function

Friend Shared Function ckm() As String
    Return e.GetString(ba.h, 165408, 48)
End Function

Friend Shared Function ckn() As String
    Return e.GetString(ba.h, 10912, 52)
End Function

Friend Shared Function cko() As String
    Return e.GetString(ba.h, 162460, 44)
End Function

Friend Shared Function ckp() As String
    Return e.GetString(ba.h, 136142, 62)
End Function

Friend Shared Function ckq() As String
    Return e.GetString(ba.h, 7872, 22)
End Function

Friend Shared Function ckr() As String
    Return e.GetString(ba.h, 160816, 58)
End Function

Friend Shared Function cks() As String
    Return e.GetString(ba.h, 159610, 46)
End Function

Friend Shared Function ckt() As String
    Return e.GetString(ba.h, 12688, 16)
End Function

Friend Shared Function cku() As String
    Return e.GetString(ba.h, 13202, 72)
End Function

Friend Shared Function ckv() As String
    Return e.GetString(ba.h, 65848, 16)
End Function

Friend Shared Function ckw() As String
    Return e.GetString(ba.h, 11844, 20)
End Function

Friend Shared Function ckx() As String
    Return e.GetString(ba.h, 11238, 36)
End Function

Friend Shared Function ecg() As String
    Return e.GetString(ba.h, 10518, 32)
End Function

Friend Shared Function cky() As String
    Return e.GetString(ba.h, 9614, 46)
End Function

Friend Shared Function ckz() As String
    Return e.GetString(ba.h, 8838, 84)
End Function

''' <summary>
''' This 258-byte slice spans 7214 through 7471, and cgj begins at 7472. Growing this count would
''' take in cgj's bytes.
''' </summary>
Friend Shared Function cla() As String
    Return e.GetString(ba.h, 7214, 258)
End Function

Friend Shared Function clb() As String
    Return e.GetString(ba.h, 168156, 28)
End Function

Friend Shared Function clc() As String
    Return e.GetString(ba.h, 36964, 82)
End Function

Friend Shared Function cld() As String
    Return e.GetString(ba.h, 35690, 24)
End Function

Friend Shared Function cle() As String
    Return e.GetString(ba.h, 35320, 40)
End Function

Friend Shared Function clf() As String
    Return e.GetString(ba.h, 34870, 54)
End Function

Friend Shared Function clg() As String
    Return e.GetString(ba.h, 33318, 18)
End Function

Friend Shared Function clh() As String
    Return e.GetString(ba.h, 32830, 62)
End Function

Friend Shared Function cli() As String
    Return e.GetString(ba.h, 31274, 40)
End Function

Friend Shared Function clj() As String
    Return e.GetString(ba.h, 30488, 12)
End Function

Friend Shared Function clk() As String
    Return e.GetString(ba.h, 30314, 28)
End Function

Friend Shared Function cll() As String
    Return e.GetString(ba.h, 49488, 42)
End Function

Friend Shared Function clm() As String
    Return e.GetString(ba.h, 13424, 10)
End Function

Friend Shared Function cln() As String
    Return e.GetString(ba.h, 28900, 38)
End Function

Friend Shared Function clo() As String
    Return e.GetString(ba.h, 46932, 52)
End Function

Friend Shared Function clp() As String
    Return e.GetString(ba.h, 27536, 18)
End Function

Friend Shared Function clq() As String
    Return e.GetString(ba.h, 26174, 30)
End Function

Friend Shared Function clr() As String
    Return e.GetString(ba.h, 25762, 24)
End Function

Friend Shared Function cls() As String
    Return e.GetString(ba.h, 43630, 24)
End Function

End Class
End Namespace
