' Returns fixed pieces of text, each from a shared, parameterless accessor that calls GetString on
' e with the shared array h and a hard-coded byte offset and byte count. The accessors only read h
' and e and never assign them, so they can be called in any order. Nothing passes between
' accessors except the bytes of h they share. The order in which the methods are listed has
' nothing to do with where their bytes lie: some ranges abut, some nest inside longer ones, and
' some share their first or last bytes, so one edit to h can change several accessors at once.
' Together the reads span offsets 210 to 171594, with gaps that no accessor covers.
Imports System.Text

Namespace Pelvera.XPlica.UIManagement
Partial Friend NotInheritable Class ba
	''' <summary>
	''' In GetString(bytes, index, count), the second number is a byte offset and the third is a
	''' byte count, not a character count. Nothing is cached, so each call decodes again. If h is
	''' Nothing, the call throws ArgumentNullException. If e is Nothing, it throws
	''' NullReferenceException. If the offset plus the count passes h.Length (here 24618 + 74 =
	''' 24692), it throws ArgumentOutOfRangeException. Every offset and count in this class is even,
	''' and an edit that keeps that pattern keeps each slice aligned like the rest.
	''' </summary>
	Friend Shared Function clt() As String
		' czp reads 24600 + 18 = 24618, the offset used here, so the two ranges abut with no byte
		' between them. The next range above, crx at 24722, starts 24722 - 24692 = 30 bytes after
		' this one ends, so this count can grow by up to 30 before its text runs into crx's bytes.
		Return ba.e.GetString(ba.h, 24618, 74)
	End Function
	Friend Shared Function clu() As String
		' This range covers 41288 up to 41332. No accessor starts between that end and csf at
		' 41462, so the count could grow by 130 bytes before it touched another slice.
		Return ba.e.GetString(ba.h, 41288, 44)
	End Function
	Friend Shared Function clv() As String
		' Between crz, which ends at 21742, and cry, which starts at 22552, this is the only range
		' any accessor reads. It runs from 22272 to 22320, leaving 530 bytes below it and 232
		' above it that no accessor reads.
		Return ba.e.GetString(ba.h, 22272, 48)
	End Function
	Friend Shared Function clw() As String
		Return ba.e.GetString(ba.h, 20534, 34)
	End Function
	Friend Shared Function clx() As String
		Return ba.e.GetString(ba.h, 19786, 30)
	End Function
	Friend Shared Function cly() As String
		' cly and clz both read 56 bytes, but they start 1124 bytes apart (37860 against 36736),
		' and neither touches another range. Equal counts are a coincidence of length, not a sign
		' that the two slices are linked.
		Return ba.e.GetString(ba.h, 37860, 56)
	End Function
	Friend Shared Function clz() As String
		Return ba.e.GetString(ba.h, 36736, 56)
	End Function
	Friend Shared Function cma() As String
		Return ba.e.GetString(ba.h, 17278, 84)
	End Function
	Friend Shared Function cmb() As String
		' cps ends at 15852 + 8 = 15860, 46 bytes below this start. The next read above, csh at
		' 17066, begins 17066 - 15954 = 1112 bytes after this range ends.
		Return ba.e.GetString(ba.h, 15906, 48)
	End Function
	Friend Shared Function cmc() As String
		Return ba.e.GetString(ba.h, 51792, 30)
	End Function
	Friend Shared Function cmd() As String
		Return ba.e.GetString(ba.h, 40388, 32)
	End Function
	Friend Shared Function cme() As String
		Return ba.e.GetString(ba.h, 47832, 52)
	End Function
	Friend Shared Function cmf() As String
		Return ba.e.GetString(ba.h, 46388, 90)
	End Function
	Friend Shared Function cmg() As String
		Return ba.e.GetString(ba.h, 50760, 50)
	End Function
	Friend Shared Function cmh() As String
		Return ba.e.GetString(ba.h, 71516, 94)
	End Function
	Friend Shared Function cmi() As String
		' This range ends at 60268. Above it come cud at 60354, ctu at 60408 and ctv at 60428. cud
		' and ctu abut, and 6 bytes lie between ctu and ctv, so of the four only this slice and
		' cud have free bytes around them.
		Return ba.e.GetString(ba.h, 60206, 62)
	End Function
	Friend Shared Function cmj() As String
		Return ba.e.GetString(ba.h, 58964, 46)
	End Function
	Friend Shared Function cmk() As String
		' This 10-byte read spans 58118 to 58128. cuh ends at 57982 + 48 = 58030, 88 bytes below,
		' and cmj starts at 58964, so a longer count here meets no other range for 836 bytes.
		Return ba.e.GetString(ba.h, 58118, 10)
	End Function
	Friend Shared Function cml() As String
		Return ba.e.GetString(ba.h, 57364, 34)
	End Function
	Friend Shared Function cmm() As String
		Return ba.e.GetString(ba.h, 55410, 60)
	End Function
	Friend Shared Function cmn() As String
		Return ba.e.GetString(ba.h, 54106, 60)
	End Function
	Friend Shared Function cmo() As String
		Return ba.e.GetString(ba.h, 52790, 44)
	End Function
	Friend Shared Function cmp() As String
		Return ba.e.GetString(ba.h, 68980, 42)
	End Function
	Friend Shared Function cmq() As String
		' csy reads 35424 + 100 = 35524, so this 18-byte range begins on the byte right after
		' csy's last one. Raising csy's count would pull these bytes into csy's text. Moving this
		' start lower would make the two overlap.
		Return ba.e.GetString(ba.h, 35524, 18)
	End Function
	Friend Shared Function cmr() As String
		Return ba.e.GetString(ba.h, 67586, 72)
	End Function
	Friend Shared Function cms() As String
		Return ba.e.GetString(ba.h, 62504, 42)
	End Function
	Friend Shared Function cmt() As String
		Return ba.e.GetString(ba.h, 73058, 62)
	End Function
	Friend Shared Function cmu() As String
		' This read takes only 6 bytes, from 2056 to 2062. cqt ends at 1746 and crl starts at
		' 2564, so there is room on both sides without touching another accessor.
		Return ba.e.GetString(ba.h, 2056, 6)
	End Function
	Friend Shared Function cmv() As String
		Return ba.e.GetString(ba.h, 54808, 22)
	End Function
	Friend Shared Function cmw() As String
		Return ba.e.GetString(ba.h, 71114, 34)
	End Function
	Friend Shared Function cmx() As String
		Return ba.e.GetString(ba.h, 69992, 72)
	End Function
	Friend Shared Function cmy() As String
		' At 158 bytes this is among the longer reads. It covers 99050 to 99208, 34 bytes after
		' cnp ends at 99016 and 62 bytes before cnn starts at 99270.
		Return ba.e.GetString(ba.h, 99050, 158)
	End Function
	''' <summary>
	''' This ends at 99480 + 18 = 99498, where coe begins.
	''' </summary>
	Friend Shared Function cmz() As String
		Return ba.e.GetString(ba.h, 99480, 18)
	End Function
	Friend Shared Function cna() As String
		' The offsets jump back and forth as the listing goes on: cmz reads at 99480, this at
		' 107036, and cnb at 83104. To find a slice's neighbours you must compare offsets across
		' the whole class; the methods next to it in the listing tell you nothing.
		Return ba.e.GetString(ba.h, 107036, 60)
	End Function
	Friend Shared Function cnb() As String
		Return ba.e.GetString(ba.h, 83104, 18)
	End Function
	Friend Shared Function cnc() As String
		Return ba.e.GetString(ba.h, 82226, 74)
	End Function
	Friend Shared Function cnd() As String
		Return ba.e.GetString(ba.h, 80814, 18)
	End Function
	Friend Shared Function cne() As String
		Return ba.e.GetString(ba.h, 79190, 56)
	End Function
	Friend Shared Function cnf() As String
		' This 180-byte read spans 89068 to 89248. cri starts at 89286, 38 bytes after it ends,
		' and dam ends at 88580, 488 bytes before it starts.
		Return ba.e.GetString(ba.h, 89068, 180)
	End Function
	Friend Shared Function cng() As String
		Return ba.e.GetString(ba.h, 95614, 134)
	End Function
	''' <summary>
	''' This runs from 92704 to 92836, and cnl's 6 bytes at 92824 lie inside it, so an edit near its
	''' end also changes cnl.
	''' </summary>
	Friend Shared Function cnh() As String
		Return ba.e.GetString(ba.h, 92704, 132)
	End Function
	Friend Shared Function cni() As String
		Return ba.e.GetString(ba.h, 90136, 36)
	End Function
	Friend Shared Function cnj() As String
		Return ba.e.GetString(ba.h, 89824, 16)
	End Function
	Friend Shared Function cnk() As String
		Return ba.e.GetString(ba.h, 65856, 8)
	End Function
	Friend Shared Function cnl() As String
		' This range starts 120 bytes into cnh (92824 - 92704) and ends 6 bytes before cnh's end
		' (92836 - 92830). Its text is therefore a piece from the middle of cnh's, and editing
		' those 6 bytes changes both.
		Return ba.e.GetString(ba.h, 92824, 6)
	End Function
	Friend Shared Function cnm() As String
		Return ba.e.GetString(ba.h, 96150, 14)
	End Function
	Friend Shared Function cnn() As String
		Return ba.e.GetString(ba.h, 99270, 12)
	End Function
	Friend Shared Function cno() As String
		' This 16-byte range spans 137846 to 137862. cpg ends 262 bytes below it at 137584, and
		' cul starts 158 bytes above it at 138020.
		Return ba.e.GetString(ba.h, 137846, 16)
	End Function
	Friend Shared Function cnp() As String
		Return ba.e.GetString(ba.h, 98956, 60)
	End Function
	Friend Shared Function cnq() As String
		Return ba.e.GetString(ba.h, 96582, 14)
	End Function
	Friend Shared Function cnr() As String
		Return ba.e.GetString(ba.h, 115778, 12)
	End Function
	Friend Shared Function cns() As String
		Return ba.e.GetString(ba.h, 115504, 12)
	End Function
	Friend Shared Function cnt() As String
		Return ba.e.GetString(ba.h, 115000, 14)
	End Function
	''' <summary>
	''' This ends at 114692 + 82 = 114774, where dag begins, so neither can grow toward the other.
	''' </summary>
	Friend Shared Function cnu() As String
		Return ba.e.GetString(ba.h, 114692, 82)
	End Function
	Friend Shared Function cnv() As String
		Return ba.e.GetString(ba.h, 113182, 104)
	End Function
	Friend Shared Function cnw() As String
		Return ba.e.GetString(ba.h, 111330, 54)
	End Function
	Friend Shared Function cnx() As String
		Return ba.e.GetString(ba.h, 110180, 82)
	End Function
	Friend Shared Function cny() As String
		' At 218 bytes this is the third-longest read, after cym and czs. It covers 129406 to
		' 129624, and cum begins 182 bytes later at 129806.
		Return ba.e.GetString(ba.h, 129406, 218)
	End Function
	Friend Shared Function cnz() As String
		Return ba.e.GetString(ba.h, 103760, 62)
	End Function
	Friend Shared Function coa() As String
		Return ba.e.GetString(ba.h, 102324, 36)
	End Function
	''' <summary>
	''' This ends at 165690 + 38 = 165728, where cra begins.
	''' </summary>
	Friend Shared Function cob() As String
		Return ba.e.GetString(ba.h, 165690, 38)
	End Function
	Friend Shared Function coc() As String
		Return ba.e.GetString(ba.h, 100812, 40)
	End Function
	Friend Shared Function cod() As String
		Return ba.e.GetString(ba.h, 99942, 16)
	End Function
	Friend Shared Function coe() As String
		Return ba.e.GetString(ba.h, 99498, 14)
	End Function
	Friend Shared Function cof() As String
		' This range ends at 116022 + 26 = 116048, the start of cwh, so the two abut. Together
		' they cover 116022 to 116082 with no gap. dbk ends 88 bytes before this start, at 115934.
		Return ba.e.GetString(ba.h, 116022, 26)
	End Function
	Friend Shared Function cog() As String
		Return ba.e.GetString(ba.h, 143600, 52)
	End Function
	Friend Shared Function coh() As String
		Return ba.e.GetString(ba.h, 117634, 60)
	End Function
	Friend Shared Function coi() As String
		' This range begins 18 bytes after dbh ends (117890 + 38 = 117928). Those 18 bytes, 117928
		' to 117946, belong to no accessor, so dbh's count can grow by that much before it reaches
		' coi and coj.
		Return ba.e.GetString(ba.h, 117946, 16)
	End Function
	''' <summary>
	''' This starts at the same offset as coi, 117946, and reads 2 bytes more, so coi's text is the
	''' front of this one and both change if those 16 bytes change.
	''' </summary>
	Friend Shared Function coj() As String
		Return ba.e.GetString(ba.h, 117946, 18)
	End Function
	Friend Shared Function cok() As String
		Return ba.e.GetString(ba.h, 120640, 58)
	End Function
	Friend Shared Function col() As String
		Return ba.e.GetString(ba.h, 119176, 42)
	End Function
	Friend Shared Function com() As String
		' This 14-byte range, 51066 to 51080, sits 24 bytes below cto at 51104. cto in turn runs
		' straight into cth, so the free room around here is these 24 bytes and the 256 bytes
		' below, back to cmg's end at 50810.
		Return ba.e.GetString(ba.h, 51066, 14)
	End Function
	Friend Shared Function con() As String
		Return ba.e.GetString(ba.h, 144852, 42)
	End Function
	Friend Shared Function coo() As String
		Return ba.e.GetString(ba.h, 144024, 18)
	End Function
	Friend Shared Function cop() As String
		Return ba.e.GetString(ba.h, 121036, 16)
	End Function
	Friend Shared Function coq() As String
		Return ba.e.GetString(ba.h, 151878, 18)
	End Function
	Friend Shared Function cor() As String
		Return ba.e.GetString(ba.h, 130274, 12)
	End Function
	Friend Shared Function cos() As String
		Return ba.e.GetString(ba.h, 130692, 14)
	End Function
	Friend Shared Function cot() As String
		Return ba.e.GetString(ba.h, 130896, 16)
	End Function
	Friend Shared Function cou() As String
		Return ba.e.GetString(ba.h, 131174, 22)
	End Function
	Friend Shared Function cov() As String
		' czk ends at 132204 + 112 = 132316, 20 bytes below this start. This range ends at 132376,
		' 148 bytes before cws begins at 132524. cox reads from the same start, so moving this
		' offset moves cox's text too only if cox's offset is moved with it.
		Return ba.e.GetString(ba.h, 132336, 40)
	End Function
	Friend Shared Function cow() As String
		Return ba.e.GetString(ba.h, 133168, 40)
	End Function
	''' <summary>
	''' This starts where cov starts (132336) but reads 2 bytes fewer, so its text is cov's without
	''' the last 2 bytes.
	''' </summary>
	Friend Shared Function cox() As String
		Return ba.e.GetString(ba.h, 132336, 38)
	End Function
	Friend Shared Function coy() As String
		' This 8-byte range, 876 to 884, starts 40 bytes after cwf ends at 836. It ends 396 bytes
		' before crm starts at 1280.
		Return ba.e.GetString(ba.h, 876, 8)
	End Function
	Friend Shared Function coz() As String
		Return ba.e.GetString(ba.h, 134020, 16)
	End Function
	Friend Shared Function cpa() As String
		Return ba.e.GetString(ba.h, 135082, 32)
	End Function
	Friend Shared Function cpb() As String
		Return ba.e.GetString(ba.h, 158908, 60)
	End Function
	''' <summary>
	''' This ends at 136444 + 14 = 136458, where cvg begins.
	''' </summary>
	Friend Shared Function cpc() As String
		Return ba.e.GetString(ba.h, 136444, 14)
	End Function
	Friend Shared Function cpd() As String
		' This 12-byte range spans 10748 to 10760. It starts 538 bytes above dau's end at 10210
		' and ends 1194 bytes below csm's start at 11954.
		Return ba.e.GetString(ba.h, 10748, 12)
	End Function
	Friend Shared Function cpe() As String
		Return ba.e.GetString(ba.h, 137418, 28)
	End Function
	Friend Shared Function cpf() As String
		Return ba.e.GetString(ba.h, 23364, 14)
	End Function
	Friend Shared Function cpg() As String
		Return ba.e.GetString(ba.h, 137574, 10)
	End Function
	Friend Shared Function cph() As String
		' Besides sharing its front with cpi, this range ends at 36534 + 16 = 36550, where ctc
		' begins. So cph, cpi and ctc together cover 36534 to 36588 with no gap, and a longer
		' count here would run into ctc's text.
		Return ba.e.GetString(ba.h, 36534, 16)
	End Function
	''' <summary>
	''' This reads the first 8 of cph's 16 bytes at 36534, so editing those 8 bytes changes both
	''' accessors.
	''' </summary>
	Friend Shared Function cpi() As String
		Return ba.e.GetString(ba.h, 36534, 8)
	End Function
	Friend Shared Function cpj() As String
		Return ba.e.GetString(ba.h, 138604, 30)
	End Function
	''' <summary>
	''' This starts where cpj starts (138604) and reads 28 of its 30 bytes.
	''' </summary>
	Friend Shared Function cpk() As String
		Return ba.e.GetString(ba.h, 138604, 28)
	End Function
	Friend Shared Function cpl() As String
		Return ba.e.GetString(ba.h, 139788, 24)
	End Function
	''' <summary>
	''' This ends at 140286 + 24 = 140310, where czd begins.
	''' </summary>
	Friend Shared Function cpm() As String
		Return ba.e.GetString(ba.h, 140286, 24)
	End Function
	Friend Shared Function cpn() As String
		Return ba.e.GetString(ba.h, 140472, 10)
	End Function
	Friend Shared Function cpo() As String
		Return ba.e.GetString(ba.h, 141034, 18)
	End Function
	Friend Shared Function cpp() As String
		Return ba.e.GetString(ba.h, 141958, 32)
	End Function
	Friend Shared Function cpq() As String
		Return ba.e.GetString(ba.h, 142236, 14)
	End Function
	Friend Shared Function cpr() As String
		Return ba.e.GetString(ba.h, 142592, 20)
	End Function
	Friend Shared Function cps() As String
		' This read takes 8 bytes, from 15852 to 15860. It is one of several 8-byte reads, and
		' each of them decodes whatever those exact bytes hold.
		Return ba.e.GetString(ba.h, 15852, 8)
	End Function
	Friend Shared Function cpt() As String
		Return ba.e.GetString(ba.h, 165828, 24)
	End Function
	Friend Shared Function cpu() As String
		Return ba.e.GetString(ba.h, 143466, 18)
	End Function
	Friend Shared Function cpv() As String
		Return ba.e.GetString(ba.h, 143778, 22)
	End Function
	Friend Shared Function cpw() As String
		' This range runs from 818 to 830. czj ends 40 bytes below it at 778, and cwf starts only
		' 4 bytes above it at 834, so this count can grow by at most 4 before it covers cwf's
		' bytes.
		Return ba.e.GetString(ba.h, 818, 12)
	End Function
	Friend Shared Function cpx() As String
		Return ba.e.GetString(ba.h, 9046, 48)
	End Function
	Friend Shared Function cpy() As String
		Return ba.e.GetString(ba.h, 12426, 48)
	End Function
	Friend Shared Function cpz() As String
		Return ba.e.GetString(ba.h, 146328, 14)
	End Function
	Friend Shared Function cqa() As String
		Return ba.e.GetString(ba.h, 146828, 20)
	End Function
	Friend Shared Function cqb() As String
		Return ba.e.GetString(ba.h, 146996, 20)
	End Function
	Friend Shared Function cqc() As String
		Return ba.e.GetString(ba.h, 147930, 34)
	End Function
	Friend Shared Function cqd() As String
		Return ba.e.GetString(ba.h, 148272, 20)
	End Function
	Friend Shared Function cqe() As String
		Return ba.e.GetString(ba.h, 148920, 26)
	End Function
	Friend Shared Function cqf() As String
		Return ba.e.GetString(ba.h, 149146, 24)
	End Function
	Friend Shared Function cqg() As String
		' This range spans 1414 to 1432, 36 bytes after crm ends at 1378. The next read above, cqt
		' at 1740, starts 308 bytes later.
		Return ba.e.GetString(ba.h, 1414, 18)
	End Function
	Friend Shared Function cqh() As String
		Return ba.e.GetString(ba.h, 149638, 20)
	End Function
	Friend Shared Function cqi() As String
		Return ba.e.GetString(ba.h, 29534, 10)
	End Function
	Friend Shared Function cqj() As String
		Return ba.e.GetString(ba.h, 27976, 22)
	End Function
	Friend Shared Function cqk() As String
		' cmx begins at 69992, 8 bytes after this range ends (69940 + 44 = 69984). This count can
		' therefore grow by at most 8 before its text takes in the start of cmx's.
		Return ba.e.GetString(ba.h, 69940, 44)
	End Function
	Friend Shared Function cql() As String
		Return ba.e.GetString(ba.h, 72934, 44)
	End Function
	Friend Shared Function cqm() As String
		Return ba.e.GetString(ba.h, 153434, 26)
	End Function
	Friend Shared Function cqn() As String
		Return ba.e.GetString(ba.h, 5520, 32)
	End Function
	Friend Shared Function cqo() As String
		Return ba.e.GetString(ba.h, 88408, 30)
	End Function
	Friend Shared Function cqp() As String
		Return ba.e.GetString(ba.h, 6890, 10)
	End Function
	Friend Shared Function cqq() As String
		Return ba.e.GetString(ba.h, 155466, 16)
	End Function
	Friend Shared Function cqr() As String
		Return ba.e.GetString(ba.h, 30216, 20)
	End Function
	''' <summary>
	''' This reads the first 14 of cqr's 20 bytes at 30216. cqr ends at 30216 + 20 = 30236, where
	''' cxc begins, so cqr cannot grow without running into cxc.
	''' </summary>
	Friend Shared Function cqs() As String
		Return ba.e.GetString(ba.h, 30216, 14)
	End Function
	Friend Shared Function cqt() As String
		' At 6 bytes, this is one of four 6-byte reads, with cmu, cnl and cqt. It covers 1740 to
		' 1746.
		Return ba.e.GetString(ba.h, 1740, 6)
	End Function
	''' <summary>
	''' This ends at 157356 + 30 = 157386, where cxs begins.
	''' </summary>
	Friend Shared Function cqu() As String
		Return ba.e.GetString(ba.h, 157356, 30)
	End Function
	Friend Shared Function cqv() As String
		Return ba.e.GetString(ba.h, 31404, 12)
	End Function
	Friend Shared Function cqw() As String
		' This 8-byte range, 8704 to 8712, ends 12 bytes before crt starts at 8724, and it starts
		' 350 bytes after ech ends at 8354.
		Return ba.e.GetString(ba.h, 8704, 8)
	End Function
	Friend Shared Function cqx() As String
		Return ba.e.GetString(ba.h, 159226, 72)
	End Function
	Friend Shared Function cqy() As String
		Return ba.e.GetString(ba.h, 160698, 78)
	End Function
	Friend Shared Function cqz() As String
		' 210 is the lowest offset any accessor here reads. Bytes 0 to 209 of h are decoded by
		' none of these methods. This range ends at 264, and the next one, czj, starts 416 bytes
		' later at 680.
		Return ba.e.GetString(ba.h, 210, 54)
	End Function
	Friend Shared Function cra() As String
		Return ba.e.GetString(ba.h, 165728, 26)
	End Function
	Friend Shared Function crb() As String
		Return ba.e.GetString(ba.h, 165184, 80)
	End Function
	Friend Shared Function crc() As String
		Return ba.e.GetString(ba.h, 162790, 132)
	End Function
	Friend Shared Function crd() As String
		Return ba.e.GetString(ba.h, 167806, 36)
	End Function
	Friend Shared Function cre() As String
		Return ba.e.GetString(ba.h, 161062, 20)
	End Function
	Friend Shared Function crf() As String
		' This 106-byte range spans 170916 to 171022. Only dbm reads higher, starting at 171542,
		' 520 bytes after this ends. Below it, dbn ends at 168742, 2174 bytes earlier.
		Return ba.e.GetString(ba.h, 170916, 106)
	End Function
	Friend Shared Function crg() As String
		Return ba.e.GetString(ba.h, 73286, 18)
	End Function
	Friend Shared Function crh() As String
		Return ba.e.GetString(ba.h, 168248, 14)
	End Function
	Friend Shared Function cri() As String
		Return ba.e.GetString(ba.h, 89286, 48)
	End Function
	Friend Shared Function crj() As String
		Return ba.e.GetString(ba.h, 168126, 30)
	End Function
	Friend Shared Function crk() As String
		Return ba.e.GetString(ba.h, 138118, 24)
	End Function
	Friend Shared Function crl() As String
		Return ba.e.GetString(ba.h, 2564, 64)
	End Function
	Friend Shared Function crm() As String
		Return ba.e.GetString(ba.h, 1280, 98)
	End Function
	Friend Shared Function crn() As String
		Return ba.e.GetString(ba.h, 27428, 32)
	End Function
	Friend Shared Function cro() As String
		Return ba.e.GetString(ba.h, 3816, 32)
	End Function
	Friend Shared Function crp() As String
		Return ba.e.GetString(ba.h, 6948, 18)
	End Function
	Friend Shared Function crq() As String
		Return ba.e.GetString(ba.h, 4292, 38)
	End Function
	Friend Shared Function crr() As String
		Return ba.e.GetString(ba.h, 7976, 36)
	End Function
	Friend Shared Function crs() As String
		Return ba.e.GetString(ba.h, 4990, 30)
	End Function
	Friend Shared Function crt() As String
		Return ba.e.GetString(ba.h, 8724, 22)
	End Function
	Friend Shared Function cru() As String
		Return ba.e.GetString(ba.h, 6532, 54)
	End Function
	Friend Shared Function crv() As String
		' dau starts at 10130, 14 bytes after this range ends (10036 + 80 = 10116). So crv and dau
		' are near neighbours, and this count can grow by 14 bytes at most before it overlaps dau.
		Return ba.e.GetString(ba.h, 10036, 80)
	End Function
	Friend Shared Function ech() As String
		' ech is listed between crv and crw, but it reads 8334 to 8354, far from both. crr ends
		' 322 bytes below it at 8012, and cqw starts 350 bytes above it at 8704.
		Return ba.e.GetString(ba.h, 8334, 20)
	End Function
	Friend Shared Function crw() As String
		Return ba.e.GetString(ba.h, 75502, 16)
	End Function
	Friend Shared Function crx() As String
		Return ba.e.GetString(ba.h, 24722, 108)
	End Function
	Friend Shared Function cry() As String
		Return ba.e.GetString(ba.h, 22552, 36)
	End Function
	Friend Shared Function crz() As String
		Return ba.e.GetString(ba.h, 21686, 56)
	End Function
	Friend Shared Function csa() As String
		Return ba.e.GetString(ba.h, 73988, 44)
	End Function
	Friend Shared Function csb() As String
		Return ba.e.GetString(ba.h, 19932, 16)
	End Function
	Friend Shared Function csc() As String
		Return ba.e.GetString(ba.h, 19346, 32)
	End Function
	Friend Shared Function csd() As String
		Return ba.e.GetString(ba.h, 18974, 24)
	End Function
	Friend Shared Function cse() As String
		Return ba.e.GetString(ba.h, 11974, 22)
	End Function
	Friend Shared Function csf() As String
		Return ba.e.GetString(ba.h, 41462, 20)
	End Function
	Friend Shared Function csg() As String
		Return ba.e.GetString(ba.h, 17536, 16)
	End Function
	Friend Shared Function csh() As String
		Return ba.e.GetString(ba.h, 17066, 118)
	End Function
	Friend Shared Function csi() As String
		Return ba.e.GetString(ba.h, 14786, 32)
	End Function
	Friend Shared Function csj() As String
		Return ba.e.GetString(ba.h, 37414, 20)
	End Function
	Friend Shared Function csk() As String
		' This range ends at 28152 + 26 = 28178, exactly where cxg begins, so the two abut. csw
		' ends at 28092, 60 bytes below this start, which leaves room on that side only.
		Return ba.e.GetString(ba.h, 28152, 26)
	End Function
	Friend Shared Function csl() As String
		Return ba.e.GetString(ba.h, 35962, 22)
	End Function
	''' <summary>
	''' This runs from 11954 to 11998. cse's 22 bytes at 11974 lie inside it, starting 20 bytes in
	''' and ending 2 bytes before this slice does.
	''' </summary>
	Friend Shared Function csm() As String
		Return ba.e.GetString(ba.h, 11954, 44)
	End Function
	Friend Shared Function csn() As String
		Return ba.e.GetString(ba.h, 59900, 52)
	End Function
	''' <summary>
	''' This reads the first 22 of css's 36 bytes at 26892.
	''' </summary>
	Friend Shared Function cso() As String
		Return ba.e.GetString(ba.h, 26892, 22)
	End Function
	''' <summary>
	''' This ends at 55054 + 130 = 55184, where cuy begins.
	''' </summary>
	Friend Shared Function csp() As String
		Return ba.e.GetString(ba.h, 55054, 130)
	End Function
	Friend Shared Function csq() As String
		Return ba.e.GetString(ba.h, 27864, 34)
	End Function
	Friend Shared Function csr() As String
		Return ba.e.GetString(ba.h, 27514, 22)
	End Function
	Friend Shared Function css() As String
		Return ba.e.GetString(ba.h, 26892, 36)
	End Function
	Friend Shared Function cst() As String
		Return ba.e.GetString(ba.h, 26068, 24)
	End Function
	Friend Shared Function csu() As String
		Return ba.e.GetString(ba.h, 25596, 18)
	End Function
	Friend Shared Function csv() As String
		Return ba.e.GetString(ba.h, 25412, 24)
	End Function
	Friend Shared Function csw() As String
		Return ba.e.GetString(ba.h, 28050, 42)
	End Function
	Friend Shared Function csx() As String
		Return ba.e.GetString(ba.h, 57090, 36)
	End Function
	Friend Shared Function csy() As String
		Return ba.e.GetString(ba.h, 35424, 100)
	End Function
	Friend Shared Function csz() As String
		' This 116-byte read covers 33352 to 33468. cqv ends 1936 bytes below it at 31416, and ctw
		' starts 678 bytes above it at 34146.
		Return ba.e.GetString(ba.h, 33352, 116)
	End Function
	Friend Shared Function cta() As String
		Return ba.e.GetString(ba.h, 45700, 28)
	End Function
	Friend Shared Function eci() As String
		' This 40-byte range spans 30722 to 30762. cxc ends at 30260, 462 bytes below, and cxa
		' starts at 30956, 194 bytes above.
		Return ba.e.GetString(ba.h, 30722, 40)
	End Function
	Friend Shared Function ctb() As String
		Return ba.e.GetString(ba.h, 61710, 20)
	End Function
	Friend Shared Function ctc() As String
		Return ba.e.GetString(ba.h, 36550, 38)
	End Function
	Friend Shared Function ctd() As String
		Return ba.e.GetString(ba.h, 38094, 32)
	End Function
	Friend Shared Function cte() As String
		Return ba.e.GetString(ba.h, 37680, 18)
	End Function
	Friend Shared Function ctf() As String
		Return ba.e.GetString(ba.h, 37096, 40)
	End Function
	Friend Shared Function ctg() As String
		Return ba.e.GetString(ba.h, 44746, 84)
	End Function
	Friend Shared Function cth() As String
		Return ba.e.GetString(ba.h, 51156, 28)
	End Function
	Friend Shared Function cti() As String
		Return ba.e.GetString(ba.h, 43494, 56)
	End Function
	Friend Shared Function ctj() As String
		Return ba.e.GetString(ba.h, 42124, 66)
	End Function
	Friend Shared Function ctk() As String
		Return ba.e.GetString(ba.h, 40820, 84)
	End Function
	Friend Shared Function ctl() As String
		Return ba.e.GetString(ba.h, 65746, 32)
	End Function
	Friend Shared Function ctm() As String
		Return ba.e.GetString(ba.h, 44122, 46)
	End Function
	Friend Shared Function ctn() As String
		Return ba.e.GetString(ba.h, 85354, 52)
	End Function
	Friend Shared Function cto() As String
		Return ba.e.GetString(ba.h, 51104, 52)
	End Function
	''' <summary>
	''' This reads the first 20 of cto's 52 bytes at 51104. cto ends at 51104 + 52 = 51156, exactly
	''' where cth starts, so lengthening cto would take in cth's bytes.
	''' </summary>
	Friend Shared Function ctp() As String
		Return ba.e.GetString(ba.h, 51104, 20)
	End Function
	Friend Shared Function ctq() As String
		Return ba.e.GetString(ba.h, 50112, 60)
	End Function
	Friend Shared Function ctr() As String
		Return ba.e.GetString(ba.h, 77650, 46)
	End Function
	Friend Shared Function cts() As String
		Return ba.e.GetString(ba.h, 76802, 16)
	End Function
	Friend Shared Function ctt() As String
		Return ba.e.GetString(ba.h, 76080, 16)
	End Function
	Friend Shared Function ctu() As String
		Return ba.e.GetString(ba.h, 60408, 14)
	End Function
	Friend Shared Function ctv() As String
		' ctu ends at 60408 + 14 = 60422, and this range starts at 60428. The 6 bytes between them
		' are read by no accessor, so ctu can grow by up to 6 bytes without changing this text.
		Return ba.e.GetString(ba.h, 60428, 10)
	End Function
	Friend Shared Function ctw() As String
		Return ba.e.GetString(ba.h, 34146, 18)
	End Function
	Friend Shared Function ctx() As String
		Return ba.e.GetString(ba.h, 26542, 34)
	End Function
	Friend Shared Function cty() As String
		Return ba.e.GetString(ba.h, 107458, 162)
	End Function
	Friend Shared Function ctz() As String
		' This 128-byte read covers 48548 to 48676. cme ends 664 bytes below at 47884, and ctq
		' starts 1436 bytes above at 50112.
		Return ba.e.GetString(ba.h, 48548, 128)
	End Function
	Friend Shared Function cua() As String
		Return ba.e.GetString(ba.h, 86922, 68)
	End Function
	Friend Shared Function cub() As String
		Return ba.e.GetString(ba.h, 50618, 34)
	End Function
	''' <summary>
	''' This reads the first 28 of ctf's 40 bytes at 37096.
	''' </summary>
	Friend Shared Function cuc() As String
		Return ba.e.GetString(ba.h, 37096, 28)
	End Function
	''' <summary>
	''' This ends at 60354 + 54 = 60408, where ctu begins.
	''' </summary>
	Friend Shared Function cud() As String
		Return ba.e.GetString(ba.h, 60354, 54)
	End Function
	Friend Shared Function cue() As String
		Return ba.e.GetString(ba.h, 59234, 62)
	End Function
	Friend Shared Function cuf() As String
		Return ba.e.GetString(ba.h, 101286, 32)
	End Function
	Friend Shared Function cug() As String
		Return ba.e.GetString(ba.h, 132652, 32)
	End Function
	Friend Shared Function cuh() As String
		Return ba.e.GetString(ba.h, 57982, 48)
	End Function
	Friend Shared Function cui() As String
		Return ba.e.GetString(ba.h, 56552, 28)
	End Function
	Friend Shared Function cuj() As String
		Return ba.e.GetString(ba.h, 99318, 36)
	End Function
	Friend Shared Function cuk() As String
		Return ba.e.GetString(ba.h, 98738, 36)
	End Function
	Friend Shared Function cul() As String
		Return ba.e.GetString(ba.h, 138020, 22)
	End Function
	Friend Shared Function cum() As String
		Return ba.e.GetString(ba.h, 129806, 34)
	End Function
	Friend Shared Function cun() As String
		Return ba.e.GetString(ba.h, 128774, 42)
	End Function
	''' <summary>
	''' This reads the first 18 of cua's 68 bytes at 86922.
	''' </summary>
	Friend Shared Function cuo() As String
		Return ba.e.GetString(ba.h, 86922, 18)
	End Function
	Friend Shared Function cup() As String
		Return ba.e.GetString(ba.h, 95566, 26)
	End Function
	Friend Shared Function cuq() As String
		Return ba.e.GetString(ba.h, 94654, 20)
	End Function
	Friend Shared Function cur() As String
		Return ba.e.GetString(ba.h, 94300, 20)
	End Function
	Friend Shared Function cus() As String
		Return ba.e.GetString(ba.h, 126340, 46)
	End Function
	Friend Shared Function cut() As String
		Return ba.e.GetString(ba.h, 125038, 44)
	End Function
	Friend Shared Function cuu() As String
		Return ba.e.GetString(ba.h, 91876, 30)
	End Function
	Friend Shared Function cuv() As String
		Return ba.e.GetString(ba.h, 91098, 18)
	End Function
	Friend Shared Function cuw() As String
		Return ba.e.GetString(ba.h, 90776, 56)
	End Function
	Friend Shared Function cux() As String
		' csf ends at 41462 + 20 = 41482, 14 bytes below this start. This range ends at 41520, and
		' cwa starts 548 bytes later at 42068.
		Return ba.e.GetString(ba.h, 41496, 24)
	End Function
	Friend Shared Function cuy() As String
		Return ba.e.GetString(ba.h, 55184, 60)
	End Function
	Friend Shared Function cuz() As String
		Return ba.e.GetString(ba.h, 53902, 22)
	End Function
	Friend Shared Function cva() As String
		Return ba.e.GetString(ba.h, 53244, 38)
	End Function
	Friend Shared Function cvb() As String
		Return ba.e.GetString(ba.h, 52492, 28)
	End Function
	Friend Shared Function cvc() As String
		Return ba.e.GetString(ba.h, 51722, 30)
	End Function
	''' <summary>
	''' This ends at 120578 + 62 = 120640, where cok begins.
	''' </summary>
	Friend Shared Function cvd() As String
		Return ba.e.GetString(ba.h, 120578, 62)
	End Function
	Friend Shared Function cve() As String
		Return ba.e.GetString(ba.h, 149530, 56)
	End Function
	Friend Shared Function cvf() As String
		Return ba.e.GetString(ba.h, 106076, 44)
	End Function
	Friend Shared Function cvg() As String
		Return ba.e.GetString(ba.h, 136458, 44)
	End Function
	Friend Shared Function cvh() As String
		Return ba.e.GetString(ba.h, 135718, 50)
	End Function
	Friend Shared Function cvi() As String
		Return ba.e.GetString(ba.h, 103878, 68)
	End Function
	''' <summary>
	''' This ends at 137566 + 8 = 137574, where cpg begins.
	''' </summary>
	Friend Shared Function cvj() As String
		Return ba.e.GetString(ba.h, 137566, 8)
	End Function
	Friend Shared Function cvk() As String
		Return ba.e.GetString(ba.h, 106262, 10)
	End Function
	Friend Shared Function cvl() As String
		Return ba.e.GetString(ba.h, 121100, 24)
	End Function
	Friend Shared Function cvm() As String
		' cvn starts at 27252, 4 bytes after this range ends (27224 + 24 = 27248). So this count
		' can grow by 4 bytes at most before the two share text.
		Return ba.e.GetString(ba.h, 27224, 24)
	End Function
	Friend Shared Function cvn() As String
		' This range ends at 27278, and crn starts at 27428, 150 bytes later. On the other side,
		' cvm is only 4 bytes away.
		Return ba.e.GetString(ba.h, 27252, 26)
	End Function
	Friend Shared Function cvo() As String
		Return ba.e.GetString(ba.h, 131400, 12)
	End Function
	''' <summary>
	''' This ends at 144006 + 18 = 144024, where coo begins.
	''' </summary>
	Friend Shared Function cvp() As String
		Return ba.e.GetString(ba.h, 144006, 18)
	End Function
	''' <summary>
	''' This ends at 143576 + 24 = 143600, where cog begins.
	''' </summary>
	Friend Shared Function cvq() As String
		Return ba.e.GetString(ba.h, 143576, 24)
	End Function
	Friend Shared Function cvr() As String
		Return ba.e.GetString(ba.h, 111706, 38)
	End Function
	Friend Shared Function cvs() As String
		Return ba.e.GetString(ba.h, 111148, 34)
	End Function
	Friend Shared Function cvt() As String
		Return ba.e.GetString(ba.h, 141746, 44)
	End Function
	Friend Shared Function cvu() As String
		Return ba.e.GetString(ba.h, 109558, 38)
	End Function
	Friend Shared Function cvv() As String
		Return ba.e.GetString(ba.h, 108378, 22)
	End Function
	Friend Shared Function cvw() As String
		Return ba.e.GetString(ba.h, 107922, 22)
	End Function
	''' <summary>
	''' This ends at 107436 + 22 = 107458, where cty's 162 bytes begin.
	''' </summary>
	Friend Shared Function cvx() As String
		Return ba.e.GetString(ba.h, 107436, 22)
	End Function
	''' <summary>
	''' This reads the first 18 of cvf's 44 bytes at 106076.
	''' </summary>
	Friend Shared Function cvy() As String
		Return ba.e.GetString(ba.h, 106076, 18)
	End Function
	Friend Shared Function cvz() As String
		' dbb ends at 106816 + 46 = 106862, 16 bytes below this start. cna begins at 107036, 140
		' bytes after this range ends at 106896.
		Return ba.e.GetString(ba.h, 106878, 18)
	End Function
	Friend Shared Function cwa() As String
		Return ba.e.GetString(ba.h, 42068, 8)
	End Function
	Friend Shared Function cwb() As String
		Return ba.e.GetString(ba.h, 127640, 8)
	End Function
	Friend Shared Function cwc() As String
		Return ba.e.GetString(ba.h, 165116, 28)
	End Function
	Friend Shared Function cwd() As String
		Return ba.e.GetString(ba.h, 4050, 18)
	End Function
	Friend Shared Function cwe() As String
		Return ba.e.GetString(ba.h, 114370, 36)
	End Function
	''' <summary>
	''' This reads 2 bytes, the smallest count in this class; the count is bytes, not characters.
	''' </summary>
	Friend Shared Function cwf() As String
		Return ba.e.GetString(ba.h, 834, 2)
	End Function
	Friend Shared Function cwg() As String
		Return ba.e.GetString(ba.h, 115634, 40)
	End Function
	Friend Shared Function cwh() As String
		Return ba.e.GetString(ba.h, 116048, 34)
	End Function
	Friend Shared Function cwi() As String
		Return ba.e.GetString(ba.h, 118750, 60)
	End Function
	Friend Shared Function cwj() As String
		Return ba.e.GetString(ba.h, 23776, 32)
	End Function
	Friend Shared Function cwk() As String
		Return ba.e.GetString(ba.h, 117030, 38)
	End Function
	Friend Shared Function cwl() As String
		Return ba.e.GetString(ba.h, 124396, 52)
	End Function
	Friend Shared Function cwm() As String
		Return ba.e.GetString(ba.h, 123148, 50)
	End Function
	Friend Shared Function cwn() As String
		Return ba.e.GetString(ba.h, 121966, 50)
	End Function
	Friend Shared Function cwo() As String
		Return ba.e.GetString(ba.h, 126776, 72)
	End Function
	Friend Shared Function cwp() As String
		Return ba.e.GetString(ba.h, 127192, 18)
	End Function
	Friend Shared Function cwq() As String
		Return ba.e.GetString(ba.h, 127562, 32)
	End Function
	Friend Shared Function cwr() As String
		Return ba.e.GetString(ba.h, 128690, 18)
	End Function
	Friend Shared Function cws() As String
		Return ba.e.GetString(ba.h, 132524, 44)
	End Function
	Friend Shared Function cwt() As String
		Return ba.e.GetString(ba.h, 163752, 44)
	End Function
	Friend Shared Function cwu() As String
		Return ba.e.GetString(ba.h, 130490, 50)
	End Function
	Friend Shared Function cwv() As String
		Return ba.e.GetString(ba.h, 71416, 16)
	End Function
	Friend Shared Function cww() As String
		Return ba.e.GetString(ba.h, 110756, 38)
	End Function
	Friend Shared Function cwx() As String
		' dba ends where this range starts. This range ends at 133968, and coz starts at 134020,
		' 52 bytes later.
		Return ba.e.GetString(ba.h, 133958, 10)
	End Function
	Friend Shared Function cwy() As String
		Return ba.e.GetString(ba.h, 166438, 54)
	End Function
	Friend Shared Function cwz() As String
		Return ba.e.GetString(ba.h, 132802, 20)
	End Function
	Friend Shared Function cxa() As String
		Return ba.e.GetString(ba.h, 30956, 22)
	End Function
	Friend Shared Function cxb() As String
		' crj ends at 168156, 58 bytes below this start. crh begins at 168248, 16 bytes after this
		' range ends at 168232.
		Return ba.e.GetString(ba.h, 168214, 18)
	End Function
	Friend Shared Function cxc() As String
		Return ba.e.GetString(ba.h, 30236, 24)
	End Function
	Friend Shared Function cxd() As String
		Return ba.e.GetString(ba.h, 29862, 22)
	End Function
	Friend Shared Function cxe() As String
		Return ba.e.GetString(ba.h, 167272, 32)
	End Function
	Friend Shared Function cxf() As String
		Return ba.e.GetString(ba.h, 166238, 30)
	End Function
	Friend Shared Function cxg() As String
		Return ba.e.GetString(ba.h, 28178, 34)
	End Function
	Friend Shared Function cxh() As String
		Return ba.e.GetString(ba.h, 145424, 34)
	End Function
	Friend Shared Function cxi() As String
		Return ba.e.GetString(ba.h, 163504, 70)
	End Function
	Friend Shared Function cxj() As String
		Return ba.e.GetString(ba.h, 159830, 30)
	End Function
	Friend Shared Function cxk() As String
		Return ba.e.GetString(ba.h, 161132, 32)
	End Function
	''' <summary>
	''' This starts 2 bytes before cxk (161130 against 161132) and ends at the same byte, 161164, so
	''' cxk's text is the tail of this one.
	''' </summary>
	Friend Shared Function cxl() As String
		Return ba.e.GetString(ba.h, 161130, 34)
	End Function
	Friend Shared Function cxm() As String
		Return ba.e.GetString(ba.h, 160556, 20)
	End Function
	''' <summary>
	''' This ends at the same byte as cxj but begins 2 bytes earlier: 159828 + 32 = 159830 + 30 =
	''' 159860.
	''' </summary>
	Friend Shared Function cxn() As String
		Return ba.e.GetString(ba.h, 159828, 32)
	End Function
	Friend Shared Function cxo() As String
		Return ba.e.GetString(ba.h, 159484, 24)
	End Function
	Friend Shared Function cxp() As String
		Return ba.e.GetString(ba.h, 159094, 18)
	End Function
	Friend Shared Function cxq() As String
		Return ba.e.GetString(ba.h, 146612, 36)
	End Function
	Friend Shared Function cxr() As String
		' This range spans 83068 to 83088. cnb starts 16 bytes later at 83104, and cnc ends 768
		' bytes earlier at 82300.
		Return ba.e.GetString(ba.h, 83068, 20)
	End Function
	Friend Shared Function cxs() As String
		Return ba.e.GetString(ba.h, 157386, 20)
	End Function
	Friend Shared Function cxt() As String
		Return ba.e.GetString(ba.h, 18704, 18)
	End Function
	Friend Shared Function cxu() As String
		Return ba.e.GetString(ba.h, 156082, 20)
	End Function
	Friend Shared Function cxv() As String
		Return ba.e.GetString(ba.h, 155686, 30)
	End Function
	Friend Shared Function cxw() As String
		Return ba.e.GetString(ba.h, 155068, 22)
	End Function
	Friend Shared Function cxx() As String
		Return ba.e.GetString(ba.h, 154740, 84)
	End Function
	Friend Shared Function cxy() As String
		' This range ends at 151804, the same byte where cya ends. coq starts 74 bytes later, at
		' 151878.
		Return ba.e.GetString(ba.h, 151770, 34)
	End Function
	Friend Shared Function cxz() As String
		Return ba.e.GetString(ba.h, 78108, 18)
	End Function
	''' <summary>
	''' This shares its last 34 bytes with cxy: 151762 + 42 and 151770 + 34 both end at 151804.
	''' </summary>
	Friend Shared Function cya() As String
		Return ba.e.GetString(ba.h, 151762, 42)
	End Function
	Friend Shared Function cyb() As String
		Return ba.e.GetString(ba.h, 98160, 26)
	End Function
	Friend Shared Function cyc() As String
		Return ba.e.GetString(ba.h, 149024, 18)
	End Function
	Friend Shared Function cyd() As String
		Return ba.e.GetString(ba.h, 148774, 26)
	End Function
	Friend Shared Function cye() As String
		Return ba.e.GetString(ba.h, 148020, 22)
	End Function
	Friend Shared Function cyf() As String
		Return ba.e.GetString(ba.h, 147436, 28)
	End Function
	''' <summary>
	''' This ends at 146964 + 32 = 146996, where cqb begins.
	''' </summary>
	Friend Shared Function cyg() As String
		Return ba.e.GetString(ba.h, 146964, 32)
	End Function
	''' <summary>
	''' This shares its last 36 bytes with cxq: 146600 + 48 and 146612 + 36 both end at 146648.
	''' </summary>
	Friend Shared Function cyh() As String
		Return ba.e.GetString(ba.h, 146600, 48)
	End Function
	''' <summary>
	''' This shares its last 34 bytes with cxh: 145412 + 46 and 145424 + 34 both end at 145458.
	''' </summary>
	Friend Shared Function cyi() As String
		Return ba.e.GetString(ba.h, 145412, 46)
	End Function
	Friend Shared Function cyj() As String
		Return ba.e.GetString(ba.h, 144082, 20)
	End Function
	''' <summary>
	''' This reads the first 26 of cvi's 68 bytes at 103878.
	''' </summary>
	Friend Shared Function cyk() As String
		Return ba.e.GetString(ba.h, 103878, 26)
	End Function
	''' <summary>
	''' This ends at 143450 + 16 = 143466, where cpu begins.
	''' </summary>
	Friend Shared Function cyl() As String
		Return ba.e.GetString(ba.h, 143450, 16)
	End Function
	''' <summary>
	''' This reads 292 bytes from 142680 to 142972, the longest slice here. czb starts 86 bytes
	''' after it ends.
	''' </summary>
	Friend Shared Function cym() As String
		Return ba.e.GetString(ba.h, 142680, 292)
	End Function
	Friend Shared Function cyn() As String
		Return ba.e.GetString(ba.h, 77460, 40)
	End Function
	''' <summary>
	''' This ends at 111664 + 42 = 111706, where cvr begins.
	''' </summary>
	Friend Shared Function cyo() As String
		Return ba.e.GetString(ba.h, 111664, 42)
	End Function
	Friend Shared Function cyp() As String
		Return ba.e.GetString(ba.h, 116302, 92)
	End Function
	Friend Shared Function cyq() As String
		Return ba.e.GetString(ba.h, 121284, 74)
	End Function
	Friend Shared Function cyr() As String
		' This range ends at 62394 + 110 = 62504, exactly where cms begins, so the two abut. cyw
		' ends at 62176, 218 bytes below this start.
		Return ba.e.GetString(ba.h, 62394, 110)
	End Function
	Friend Shared Function cys() As String
		Return ba.e.GetString(ba.h, 155528, 94)
	End Function
	Friend Shared Function cyt() As String
		' This 6-byte read covers 26446 to 26452. cst ends 354 bytes below at 26092, and ctx
		' starts 90 bytes above at 26542.
		Return ba.e.GetString(ba.h, 26446, 6)
	End Function
	Friend Shared Function cyu() As String
		' ctt ends at 76080 + 16 = 76096, 20 bytes below this start. This range ends at 76178, and
		' cts starts at 76802.
		Return ba.e.GetString(ba.h, 76116, 62)
	End Function
	Friend Shared Function cyv() As String
		Return ba.e.GetString(ba.h, 74986, 26)
	End Function
	Friend Shared Function cyw() As String
		Return ba.e.GetString(ba.h, 62074, 102)
	End Function
	Friend Shared Function cyx() As String
		Return ba.e.GetString(ba.h, 123790, 90)
	End Function
	Friend Shared Function cyy() As String
		' This 134-byte range spans 114846 to 114980. dag ends 32 bytes below it at 114814, and
		' cnt starts 20 bytes above it at 115000.
		Return ba.e.GetString(ba.h, 114846, 134)
	End Function
	Friend Shared Function cyz() As String
		Return ba.e.GetString(ba.h, 12556, 48)
	End Function
	Friend Shared Function cza() As String
		Return ba.e.GetString(ba.h, 144164, 68)
	End Function
	Friend Shared Function czb() As String
		Return ba.e.GetString(ba.h, 143058, 124)
	End Function
	Friend Shared Function czc() As String
		Return ba.e.GetString(ba.h, 112128, 38)
	End Function
	Friend Shared Function czd() As String
		Return ba.e.GetString(ba.h, 140310, 68)
	End Function
	Friend Shared Function cze() As String
		Return ba.e.GetString(ba.h, 138828, 126)
	End Function
	Friend Shared Function czf() As String
		Return ba.e.GetString(ba.h, 86362, 66)
	End Function
	Friend Shared Function czg() As String
		Return ba.e.GetString(ba.h, 136960, 48)
	End Function
	Friend Shared Function czh() As String
		Return ba.e.GetString(ba.h, 135970, 30)
	End Function
	Friend Shared Function czi() As String
		Return ba.e.GetString(ba.h, 135486, 52)
	End Function
	Friend Shared Function czj() As String
		' This 98-byte read runs from 680 to 778. It is the first range above cqz, which ends 416
		' bytes below at 264, and it ends 40 bytes before cpw at 818.
		Return ba.e.GetString(ba.h, 680, 98)
	End Function
	Friend Shared Function czk() As String
		Return ba.e.GetString(ba.h, 132204, 112)
	End Function
	Friend Shared Function czl() As String
		Return ba.e.GetString(ba.h, 129982, 60)
	End Function
	Friend Shared Function czm() As String
		' This range ends at 128592 + 82 = 128674. cwr starts 16 bytes later at 128690, and cun
		' starts at 128774.
		Return ba.e.GetString(ba.h, 128592, 82)
	End Function
	Friend Shared Function czn() As String
		Return ba.e.GetString(ba.h, 111020, 34)
	End Function
	Friend Shared Function czo() As String
		Return ba.e.GetString(ba.h, 85662, 38)
	End Function
	Friend Shared Function czp() As String
		Return ba.e.GetString(ba.h, 24600, 18)
	End Function
	Friend Shared Function czq() As String
		Return ba.e.GetString(ba.h, 85426, 38)
	End Function
	Friend Shared Function czr() As String
		Return ba.e.GetString(ba.h, 111788, 28)
	End Function
	Friend Shared Function czs() As String
		' At 238 bytes this is the second-longest read, after cym's 292. It covers 83396 to 83634,
		' 156 bytes after czy ends at 83240 and 994 bytes before czv begins at 84628.
		Return ba.e.GetString(ba.h, 83396, 238)
	End Function
	Friend Shared Function czt() As String
		Return ba.e.GetString(ba.h, 77928, 56)
	End Function
	Friend Shared Function czu() As String
		Return ba.e.GetString(ba.h, 77090, 54)
	End Function
	Friend Shared Function czv() As String
		Return ba.e.GetString(ba.h, 84628, 38)
	End Function
	Friend Shared Function czw() As String
		Return ba.e.GetString(ba.h, 75618, 38)
	End Function
	Friend Shared Function czx() As String
		' This 214-byte range spans 74540 to 74754. csa ends 508 bytes below it at 74032, and cyv
		' starts 232 bytes above it at 74986.
		Return ba.e.GetString(ba.h, 74540, 214)
	End Function
	Friend Shared Function czy() As String
		Return ba.e.GetString(ba.h, 83200, 40)
	End Function
	Friend Shared Function ecj() As String
		' This range spans 120516 to 120556. dar ends 28 bytes below it at 120488, and cvd starts
		' 22 bytes above it at 120578. cvd in turn abuts cok, so these four ranges lie close
		' together.
		Return ba.e.GetString(ba.h, 120516, 40)
	End Function
	Friend Shared Function czz() As String
		' This range ends at 71086, and cmw starts 28 bytes later at 71114. This count can
		' therefore grow by 28 bytes before it overlaps cmw.
		Return ba.e.GetString(ba.h, 70950, 136)
	End Function
	Friend Shared Function daa() As String
		' This 140-byte range spans 68054 to 68194. cmr ends 396 bytes below it at 67658, and dad
		' starts 86 bytes above it at 68280.
		Return ba.e.GetString(ba.h, 68054, 140)
	End Function
	Friend Shared Function dab() As String
		Return ba.e.GetString(ba.h, 65236, 50)
	End Function
	Friend Shared Function dac() As String
		Return ba.e.GetString(ba.h, 63410, 44)
	End Function
	Friend Shared Function dad() As String
		Return ba.e.GetString(ba.h, 68280, 16)
	End Function
	Friend Shared Function dae() As String
		Return ba.e.GetString(ba.h, 68444, 18)
	End Function
	Friend Shared Function daf() As String
		' This range ends at 70838 + 112 = 70950, the start of czz. So daf and czz together cover
		' 70838 to 71086 without a gap, and a larger count here would run into czz's text.
		Return ba.e.GetString(ba.h, 70838, 112)
	End Function
	Friend Shared Function dag() As String
		Return ba.e.GetString(ba.h, 114774, 40)
	End Function
	Friend Shared Function dah() As String
		Return ba.e.GetString(ba.h, 72782, 58)
	End Function
	''' <summary>
	''' This reads the first 18 of dbd's 70 bytes at 112234.
	''' </summary>
	Friend Shared Function dai() As String
		Return ba.e.GetString(ba.h, 112234, 18)
	End Function
	Friend Shared Function daj() As String
		Return ba.e.GetString(ba.h, 102492, 26)
	End Function
	Friend Shared Function dak() As String
		Return ba.e.GetString(ba.h, 90202, 20)
	End Function
	Friend Shared Function dal() As String
		Return ba.e.GetString(ba.h, 116834, 56)
	End Function
	Friend Shared Function dam() As String
		Return ba.e.GetString(ba.h, 88542, 38)
	End Function
	Friend Shared Function dan() As String
		Return ba.e.GetString(ba.h, 110360, 22)
	End Function
	Friend Shared Function dao() As String
		Return ba.e.GetString(ba.h, 94440, 56)
	End Function
	Friend Shared Function dap() As String
		Return ba.e.GetString(ba.h, 91720, 80)
	End Function
	Friend Shared Function daq() As String
		' This 156-byte range spans 98266 to 98422. cyb ends 80 bytes below it at 98186, and cuk
		' starts 316 bytes above it at 98738.
		Return ba.e.GetString(ba.h, 98266, 156)
	End Function
	Friend Shared Function dar() As String
		Return ba.e.GetString(ba.h, 120414, 74)
	End Function
	Friend Shared Function das() As String
		Return ba.e.GetString(ba.h, 105798, 80)
	End Function
	''' <summary>
	''' This runs from 103822 to 103878, starting where cnz (103760 + 62) ends and ending where cvi
	''' starts, so the three lie back to back.
	''' </summary>
	Friend Shared Function dat() As String
		Return ba.e.GetString(ba.h, 103822, 56)
	End Function
	Friend Shared Function dau() As String
		' This range ends at 10210. Above it, cpd starts 538 bytes later at 10748. Below it, crv
		' sits only 14 bytes away.
		Return ba.e.GetString(ba.h, 10130, 80)
	End Function
	Friend Shared Function dav() As String
		Return ba.e.GetString(ba.h, 99898, 18)
	End Function
	''' <summary>
	''' This covers 99898 to 99942: dav's 18 bytes (99898 to 99916) followed by dbj's 26 bytes
	''' (99916 to 99942), so 18 + 26 = 44. Moving or resizing either of those changes this text too,
	''' and cod begins at 99942, right where this ends.
	''' </summary>
	Friend Shared Function daw() As String
		Return ba.e.GetString(ba.h, 99898, 44)
	End Function
	Friend Shared Function dax() As String
		Return ba.e.GetString(ba.h, 145734, 28)
	End Function
	''' <summary>
	''' This ends at 98926 + 30 = 98956, where cnp begins.
	''' </summary>
	Friend Shared Function day() As String
		Return ba.e.GetString(ba.h, 98926, 30)
	End Function
	''' <summary>
	''' This ends at 167218 + 54 = 167272, where cxe begins.
	''' </summary>
	Friend Shared Function daz() As String
		Return ba.e.GetString(ba.h, 167218, 54)
	End Function
	''' <summary>
	''' This ends at 133904 + 54 = 133958, where cwx begins.
	''' </summary>
	Friend Shared Function dba() As String
		Return ba.e.GetString(ba.h, 133904, 54)
	End Function
	Friend Shared Function dbb() As String
		Return ba.e.GetString(ba.h, 106816, 46)
	End Function
	Friend Shared Function dbc() As String
		Return ba.e.GetString(ba.h, 140784, 52)
	End Function
	Friend Shared Function dbd() As String
		Return ba.e.GetString(ba.h, 112234, 70)
	End Function
	''' <summary>
	''' This begins at 111182, the byte where cvs (111148 + 34) ends; the two ranges touch without
	''' overlapping.
	''' </summary>
	Friend Shared Function eck() As String
		Return ba.e.GetString(ba.h, 111182, 40)
	End Function
	Friend Shared Function dbe() As String
		Return ba.e.GetString(ba.h, 110064, 52)
	End Function
	Friend Shared Function dbf() As String
		Return ba.e.GetString(ba.h, 108750, 46)
	End Function
	Friend Shared Function dbg() As String
		Return ba.e.GetString(ba.h, 64344, 10)
	End Function
	Friend Shared Function dbh() As String
		Return ba.e.GetString(ba.h, 117890, 38)
	End Function
	Friend Shared Function dbi() As String
		Return ba.e.GetString(ba.h, 117356, 32)
	End Function
	Friend Shared Function dbj() As String
		Return ba.e.GetString(ba.h, 99916, 26)
	End Function
	Friend Shared Function dbk() As String
		Return ba.e.GetString(ba.h, 115898, 36)
	End Function
	Friend Shared Function dbl() As String
		Return ba.e.GetString(ba.h, 93586, 52)
	End Function
	''' <summary>
	''' This slice ends at 171542 + 52 = 171594, the highest byte any accessor reads, so h must hold
	''' at least 171594 bytes or this call throws.
	''' </summary>
	Friend Shared Function dbm() As String
		Return ba.e.GetString(ba.h, 171542, 52)
	End Function
	Friend Shared Function dbn() As String
		Return ba.e.GetString(ba.h, 168690, 52)
	End Function
	Friend Shared Function dbo() As String
		' This range ends at 166164 + 54 = 166218, and cxf begins 20 bytes later at 166238. cpt
		' ends 312 bytes below this start, at 165852.
		Return ba.e.GetString(ba.h, 166164, 54)
	End Function
	Friend Shared Function dbp() As String
		Return ba.e.GetString(ba.h, 165354, 54)
	End Function
	Friend Shared Function dbq() As String
		' This 20-byte range spans 122322 to 122342. cwn ends at 122016, 306 bytes below it, and
		' cwm starts at 123148.
		Return ba.e.GetString(ba.h, 122322, 20)
	End Function
	Friend Shared Function dbr() As String
		' This range ends at 121248, 36 bytes before cyq begins at 121284. cvl ends at 121124, 102
		' bytes below this start.
		Return ba.e.GetString(ba.h, 121226, 22)
	End Function
	Friend Shared Function dbs() As String
		' This 22-byte range spans 66908 to 66930. cnk ends 1044 bytes below it at 65864, and cmr
		' starts 656 bytes above it at 67586.
		Return ba.e.GetString(ba.h, 66908, 22)
	End Function
End Class
End Namespace
