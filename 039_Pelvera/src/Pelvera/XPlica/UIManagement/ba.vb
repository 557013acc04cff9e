' Serves fixed text to the rest of the class from one shared byte array: each parameterless Shared
' function passes the Encoding in e a byte offset and a byte count inside h, and returns the
' decoded String. No getter takes input, keeps state or writes to either field, so h and e are the
' only shared state, and both must be set before the first call. Getters are independent and can
' be called in any order. Several of them read the same start offset with different counts, or
' ranges that abut or end together, so one stretch of h can back more than one string. Text is
' decoded afresh on every call and nothing is cached.
Imports System.Text

Namespace Pelvera.XPlica.UIManagement
  Partial Friend NotInheritable Class ba

    ''' <summary>
    ''' Encoding.GetString(bytes, index, count) decodes count bytes starting at index. Here index
    ''' &amp;H14CA8 is 85160 and count &amp;H18 is 24, so bytes 85160 through 85183 of h are
    ''' decoded. If h holds fewer than 85184 bytes, the call throws ArgumentOutOfRangeException
    ''' rather than returning a shorter string. If h is Nothing it throws ArgumentNullException, and
    ''' if e is Nothing the member call itself throws NullReferenceException.
    ''' </summary>
    Friend Shared Function aha() As String
      Return e.GetString(h, &H14CA8, &H18)
    End Function
    ''' <summary>
    ''' The getters are not laid out in offset order. ahb starts at &amp;H1B318 (111384), while ahe,
    ''' three getters below, starts near the front of h at &amp;HC86 (3206). A getter's position in
    ''' this file says nothing about where its bytes sit in h.
    ''' </summary>
    Friend Shared Function ahb() As String
      Return e.GetString(h, &H1B318, &H26)
    End Function
    Friend Shared Function ahc() As String
      Return e.GetString(h, &H1B166, &H22)
    End Function
    Friend Shared Function ahd() As String
      Return e.GetString(h, &H1AE24, &H2A)
    End Function
    Friend Shared Function ahe() As String
      Return e.GetString(h, &HC86, &H10)
    End Function
    Friend Shared Function ahf() As String
      Return e.GetString(h, &H1A9DE, &H10)
    End Function
    Friend Shared Function ahg() As String
      Return e.GetString(h, &H1A770, &H24)
    End Function
    Friend Shared Function ahh() As String
      Return e.GetString(h, &H1A4FE, &H2A)
    End Function
    Friend Shared Function ahi() As String
      Return e.GetString(h, &HC858, &H1E)
    End Function
    Friend Shared Function ahj() As String
      Return e.GetString(h, &H1A054, &H22)
    End Function
    Friend Shared Function ahk() As String
      Return e.GetString(h, &HED6A, &HC)
    End Function
    Friend Shared Function ahl() As String
      Return e.GetString(h, &H19CEA, &H1E)
    End Function
    Friend Shared Function ahm() As String
      Return e.GetString(h, &H18F9C, &H18)
    End Function
    Friend Shared Function ahn() As String
      Return e.GetString(h, &H18EDE, &HA)
    End Function
    Friend Shared Function aho() As String
      Return e.GetString(h, &H11E80, &HC)
    End Function
    Friend Shared Function ahp() As String
      Return e.GetString(h, &H18B32, &HA)
    End Function
    ''' <summary>
    ''' ahq covers the 12 bytes &amp;H18A48 through &amp;H18A53 and ends exactly where aoq's range
    ''' begins at &amp;H18A54. The two strings therefore sit back to back in h without sharing a
    ''' byte, and lengthening ahq's count would run into aoq's text.
    ''' </summary>
    Friend Shared Function ahq() As String
      Return e.GetString(h, &H18A48, &HC)
    End Function
    Friend Shared Function ahr() As String
      Return e.GetString(h, &H2556, &H8)
    End Function
    ''' <summary>
    ''' ahs reads &amp;H188CC up to &amp;H188E2. apc's 50-byte range from &amp;H1889A ends exactly
    ''' at &amp;H188CC, and aos starts exactly at &amp;H188E2, so apc, ahs and aos read three
    ''' consecutive stretches of h. Changing any one of those offsets or counts can make
    ''' neighbouring ranges overlap.
    ''' </summary>
    Friend Shared Function ahs() As String
      Return e.GetString(h, &H188CC, &H16)
    End Function
    Friend Shared Function aht() As String
      Return e.GetString(h, &H186AE, &H16)
    End Function
    Friend Shared Function ahu() As String
      Return e.GetString(h, &H3296, &H6)
    End Function
    Friend Shared Function ahv() As String
      Return e.GetString(h, &H1184C, &H1C)
    End Function
    Friend Shared Function ahw() As String
      Return e.GetString(h, &H4434, &H16)
    End Function
    ''' <summary>
    ''' With a count of 2, ahx reads only the bytes at 488 and 489 (&amp;H1E8 and &amp;H1E9). This
    ''' is one of the shortest ranges in the class, alongside aih, aiw, aql, aru, arv and arw. Every
    ''' count in this class is an even number of bytes.
    ''' </summary>
    Friend Shared Function ahx() As String
      Return e.GetString(h, &H1E8, &H2)
    End Function
    Friend Shared Function ahy() As String
      Return e.GetString(h, &H18076, &HC)
    End Function
    Friend Shared Function ahz() As String
      Return e.GetString(h, &H17F8A, &H8)
    End Function
    Friend Shared Function aia() As String
      Return e.GetString(h, &H17E26, &H20)
    End Function
    ''' <summary>
    ''' aib's 20 bytes from &amp;H10FD8 end at &amp;H10FEC, which is the start offset of ajy. The
    ''' two ranges are adjacent but do not overlap.
    ''' </summary>
    Friend Shared Function aib() As String
      Return e.GetString(h, &H10FD8, &H14)
    End Function
    ''' <summary>
    ''' aic's 24 bytes from &amp;H7A84 end at &amp;H7A9C, the start offset shared by ass and asu
    ''' further down.
    ''' </summary>
    Friend Shared Function aic() As String
      Return e.GetString(h, &H7A84, &H18)
    End Function
    ''' <summary>
    ''' aid's 24 bytes from &amp;H1771A end at &amp;H17732, where amk begins. amk reads the 32 bytes
    ''' that immediately follow.
    ''' </summary>
    Friend Shared Function aid() As String
      Return e.GetString(h, &H1771A, &H18)
    End Function
    Friend Shared Function aie() As String
      Return e.GetString(h, &H9BA0, &H20)
    End Function
    Friend Shared Function aif() As String
      Return e.GetString(h, &H17238, &H26)
    End Function
    Friend Shared Function aig() As String
      Return e.GetString(h, &H17024, &HC)
    End Function
    Friend Shared Function aih() As String
      Return e.GetString(h, &H4054, &H2)
    End Function
    Friend Shared Function aii() As String
      Return e.GetString(h, &H16F3A, &H16)
    End Function
    ''' <summary>
    ''' amc (&amp;H16CC4, 16 bytes) ends at &amp;H16CD4, where aij begins. aij's own 12 bytes end at
    ''' &amp;H16CE0, where apj begins, so these three getters read one continuous run of h end to
    ''' end.
    ''' </summary>
    Friend Shared Function aij() As String
      Return e.GetString(h, &H16CD4, &HC)
    End Function
    ''' <summary>
    ''' aik starts at &amp;H1007E, the byte right after akx's range (&amp;H10048 + &amp;H36 =
    ''' &amp;H1007E).
    ''' </summary>
    Friend Shared Function aik() As String
      Return e.GetString(h, &H1007E, &HE)
    End Function
    Friend Shared Function ail() As String
      Return e.GetString(h, &H3EDC, &HC)
    End Function
    Friend Shared Function aim() As String
      Return e.GetString(h, &HAAF8, &H16)
    End Function
    Friend Shared Function ain() As String
      Return e.GetString(h, &H16A08, &H18)
    End Function
    Friend Shared Function aio() As String
      Return e.GetString(h, &H1685C, &H16)
    End Function
    Friend Shared Function aip() As String
      Return e.GetString(h, &H165CA, &H18)
    End Function
    Friend Shared Function aiq() As String
      Return e.GetString(h, &H15A5A, &H20)
    End Function
    Friend Shared Function air() As String
      Return e.GetString(h, &H1563A, &H1E)
    End Function
    Friend Shared Function ais() As String
      Return e.GetString(h, &H1532C, &H2E)
    End Function
    Friend Shared Function ait() As String
      Return e.GetString(h, &H15098, &H14)
    End Function
    Friend Shared Function aiu() As String
      Return e.GetString(h, &H3856, &H12)
    End Function
    Friend Shared Function aiv() As String
      Return e.GetString(h, &HDE0E, &HE)
    End Function
    Friend Shared Function aiw() As String
      Return e.GetString(h, &H1578, &H2)
    End Function
    Friend Shared Function aix() As String
      Return e.GetString(h, &H14D1E, &H14)
    End Function
    Friend Shared Function aiy() As String
      Return e.GetString(h, &HDB1C, &H4A)
    End Function
    Friend Shared Function aiz() As String
      Return e.GetString(h, &H14304, &H16)
    End Function
    ''' <summary>
    ''' aja starts at &amp;H140E4, the end of alm's 108-byte range (&amp;H14078 + &amp;H6C =
    ''' &amp;H140E4). Growing alm's count would pull aja's leading bytes into alm's text.
    ''' </summary>
    Friend Shared Function aja() As String
      Return e.GetString(h, &H140E4, &H20)
    End Function
    Friend Shared Function ajb() As String
      Return e.GetString(h, &H13EE2, &H2C)
    End Function
    ''' <summary>
    ''' ajc reads &amp;HC0 = 192 bytes from &amp;H13DA (5082), so it covers bytes 5082 through 5273.
    ''' It is one of the longer fixed ranges near the front of h.
    ''' </summary>
    Friend Shared Function ajc() As String
      Return e.GetString(h, &H13DA, &HC0)
    End Function
    Friend Shared Function ajd() As String
      Return e.GetString(h, &H52A4, &H22)
    End Function
    Friend Shared Function aje() As String
      Return e.GetString(h, &H12554, &H28)
    End Function
    ''' <summary>
    ''' From ajf through ajr, the counts alternate between 12 (&amp;HC) and 6 bytes while the
    ''' offsets step down from &amp;H120F8 to &amp;H11982. Each call still reads only its own range,
    ''' and no two ranges in that run share a byte.
    ''' </summary>
    Friend Shared Function ajf() As String
      Return e.GetString(h, &H120F8, &HC)
    End Function
    Friend Shared Function ajg() As String
      Return e.GetString(h, &H11FEC, &H6)
    End Function
    ''' <summary>
    ''' ajh begins at &amp;H11F56, exactly where als (&amp;H11F20 + &amp;H36) stops. Its own 12
    ''' bytes stop at &amp;H11F62, where aly begins, so als, ajh and aly read consecutive bytes.
    ''' </summary>
    Friend Shared Function ajh() As String
      Return e.GetString(h, &H11F56, &HC)
    End Function
    Friend Shared Function aji() As String
      Return e.GetString(h, &H11EE6, &H6)
    End Function
    Friend Shared Function ajj() As String
      Return e.GetString(h, &H11E58, &HC)
    End Function
    Friend Shared Function ajk() As String
      Return e.GetString(h, &H11D5C, &H6)
    End Function
    Friend Shared Function ajl() As String
      Return e.GetString(h, &H11CB6, &HC)
    End Function
    Friend Shared Function ajm() As String
      Return e.GetString(h, &H11B56, &H6)
    End Function
    Friend Shared Function ajn() As String
      Return e.GetString(h, &H11B20, &HC)
    End Function
    Friend Shared Function ajo() As String
      Return e.GetString(h, &H11AE6, &H6)
    End Function
    Friend Shared Function ajp() As String
      Return e.GetString(h, &H11AC2, &HC)
    End Function
    Friend Shared Function ajq() As String
      Return e.GetString(h, &H119C6, &H6)
    End Function
    Friend Shared Function ajr() As String
      Return e.GetString(h, &H11982, &HC)
    End Function
    Friend Shared Function ajs() As String
      Return e.GetString(h, &H7AC, &H6)
    End Function
    Friend Shared Function ajt() As String
      Return e.GetString(h, &H11838, &H14)
    End Function
    Friend Shared Function aju() As String
      Return e.GetString(h, &H116C8, &H14)
    End Function
    Friend Shared Function ajv() As String
      Return e.GetString(h, &H11470, &HE)
    End Function
    Friend Shared Function ajw() As String
      Return e.GetString(h, &H111C0, &H10)
    End Function
    Friend Shared Function ajx() As String
      Return e.GetString(h, &H110E4, &H1E)
    End Function
    Friend Shared Function ajy() As String
      Return e.GetString(h, &H10FEC, &H24)
    End Function
    Friend Shared Function ajz() As String
      Return e.GetString(h, &H10B6E, &HE)
    End Function
    Friend Shared Function aka() As String
      Return e.GetString(h, &H10AF2, &H10)
    End Function
    Friend Shared Function akb() As String
      Return e.GetString(h, &H109A8, &H10)
    End Function
    Friend Shared Function akc() As String
      Return e.GetString(h, &H1084A, &H10)
    End Function
    Friend Shared Function akd() As String
      Return e.GetString(h, &H9890, &H34)
    End Function
    Friend Shared Function ake() As String
      Return e.GetString(h, &H945A, &H30)
    End Function
    ''' <summary>
    ''' akf starts at &amp;H9022, the end of ats's 20-byte range from &amp;H900E (&amp;H900E +
    ''' &amp;H14 = &amp;H9022).
    ''' </summary>
    Friend Shared Function akf() As String
      Return e.GetString(h, &H9022, &H42)
    End Function
    ''' <summary>
    ''' akg's 22 bytes from &amp;H8C2E end at &amp;H8C44, the start offset that atv, atw and atx all
    ''' share.
    ''' </summary>
    Friend Shared Function akg() As String
      Return e.GetString(h, &H8C2E, &H16)
    End Function
    Friend Shared Function akh() As String
      Return e.GetString(h, &H8B08, &H38)
    End Function
    Friend Shared Function aki() As String
      Return e.GetString(h, &H886C, &H20)
    End Function
    Friend Shared Function akj() As String
      Return e.GetString(h, &H85E0, &H2E)
    End Function
    ''' <summary>
    ''' akk's 32 bytes from &amp;H7FE8 end at &amp;H8008, where aof's 28-byte range begins.
    ''' </summary>
    Friend Shared Function akk() As String
      Return e.GetString(h, &H7FE8, &H20)
    End Function
    ''' <summary>
    ''' akl's 32 bytes from &amp;H7BE8 end at &amp;H7C08, the start offset shared by asr and ast.
    ''' </summary>
    Friend Shared Function akl() As String
      Return e.GetString(h, &H7BE8, &H20)
    End Function
    ''' <summary>
    ''' akm (&amp;H20A02, 34 bytes), arb (&amp;H20A24, 36 bytes) and arz (&amp;H20A48, 20 bytes)
    ''' form a run in which each range ends at the next one's start: &amp;H20A02 + &amp;H22 =
    ''' &amp;H20A24, and &amp;H20A24 + &amp;H24 = &amp;H20A48.
    ''' </summary>
    Friend Shared Function akm() As String
      Return e.GetString(h, &H20A02, &H22)
    End Function
    Friend Shared Function akn() As String
      Return e.GetString(h, &H7922, &H3C)
    End Function
    Friend Shared Function ako() As String
      Return e.GetString(h, &H1CD4A, &H8)
    End Function
    Friend Shared Function akp() As String
      Return e.GetString(h, &H2473C, &H2C)
    End Function
    Friend Shared Function akq() As String
      Return e.GetString(h, &H75A8, &H32)
    End Function
    Friend Shared Function akr() As String
      Return e.GetString(h, &H7262, &H2E)
    End Function
    Friend Shared Function aks() As String
      Return e.GetString(h, &H6E34, &H1C)
    End Function
    Friend Shared Function akt() As String
      Return e.GetString(h, &H6CFA, &H38)
    End Function
    Friend Shared Function aku() As String
      Return e.GetString(h, &H6930, &H2C)
    End Function
    Friend Shared Function akv() As String
      Return e.GetString(h, &H6510, &H30)
    End Function
    ''' <summary>
    ''' akw's 34 bytes from &amp;H6256 end at &amp;H6278, where ati begins (&amp;H6256 + &amp;H22 =
    ''' &amp;H6278).
    ''' </summary>
    Friend Shared Function akw() As String
      Return e.GetString(h, &H6256, &H22)
    End Function
    Friend Shared Function akx() As String
      Return e.GetString(h, &H10048, &H36)
    End Function
    ''' <summary>
    ''' aky's 38 bytes from &amp;H5FC2 end at &amp;H5FE8, the start of atk.
    ''' </summary>
    Friend Shared Function aky() As String
      Return e.GetString(h, &H5FC2, &H26)
    End Function
    Friend Shared Function akz() As String
      Return e.GetString(h, &H5BB2, &H24)
    End Function
    Friend Shared Function ala() As String
      Return e.GetString(h, &H106E2, &H2C)
    End Function
    Friend Shared Function alb() As String
      Return e.GetString(h, &H25DA8, &H14)
    End Function
    Friend Shared Function alc() As String
      Return e.GetString(h, &HF122, &H1C)
    End Function
    Friend Shared Function ald() As String
      Return e.GetString(h, &HEE26, &H16)
    End Function
    Friend Shared Function ale() As String
      Return e.GetString(h, &HED20, &H1A)
    End Function
    Friend Shared Function alf() As String
      Return e.GetString(h, &HEAA0, &H12)
    End Function
    Friend Shared Function alg() As String
      Return e.GetString(h, &HE8EC, &H18)
    End Function
    Friend Shared Function alh() As String
      Return e.GetString(h, &HE69C, &H9C)
    End Function
    Friend Shared Function ali() As String
      Return e.GetString(h, &H198D8, &H1A)
    End Function
    ''' <summary>
    ''' alj and alk both start at &amp;H9652. alj reads 8 bytes and alk reads 16, so alj's bytes are
    ''' exactly the first half of alk's. The decoded texts agree on that prefix only when e maps
    ''' those 8 bytes to whole characters; a multi-byte character cut at the boundary would decode
    ''' differently.
    ''' </summary>
    Friend Shared Function alj() As String
      Return e.GetString(h, &H9652, &H8)
    End Function
    Friend Shared Function alk() As String
      Return e.GetString(h, &H9652, &H10)
    End Function
    Friend Shared Function all() As String
      Return e.GetString(h, &H23278, &HE)
    End Function
    Friend Shared Function alm() As String
      Return e.GetString(h, &H14078, &H6C)
    End Function
    Friend Shared Function aln() As String
      Return e.GetString(h, &HFF62, &H3C)
    End Function
    ''' <summary>
    ''' alo's 106 bytes from &amp;HF748 end at &amp;HF7B2, where aot begins (&amp;HF748 + &amp;H6A =
    ''' &amp;HF7B2). aot then runs 42 bytes to &amp;HF7DC.
    ''' </summary>
    Friend Shared Function alo() As String
      Return e.GetString(h, &HF748, &H6A)
    End Function
    Friend Shared Function alp() As String
      Return e.GetString(h, &H1AF4, &HC)
    End Function
    ''' <summary>
    ''' alq reads &amp;HD0 = 208 bytes from &amp;H1AB26. That offset is the end of aoh's range
    ''' (&amp;H1AAEA + &amp;H3C = &amp;H1AB26), so the two getters read adjacent stretches of h.
    ''' </summary>
    Friend Shared Function alq() As String
      Return e.GetString(h, &H1AB26, &HD0)
    End Function
    Friend Shared Function alr() As String
      Return e.GetString(h, &H948, &HBC)
    End Function
    Friend Shared Function als() As String
      Return e.GetString(h, &H11F20, &H36)
    End Function
    Friend Shared Function alt() As String
      Return e.GetString(h, &HE4DE, &H24)
    End Function
    Friend Shared Function alu() As String
      Return e.GetString(h, &HDF9E, &H24)
    End Function
    Friend Shared Function alv() As String
      Return e.GetString(h, &HFEA8, &H2C)
    End Function
    Friend Shared Function alw() As String
      Return e.GetString(h, &H2C44, &HEA)
    End Function
    Friend Shared Function alx() As String
      Return e.GetString(h, &HCF42, &H76)
    End Function
    Friend Shared Function aly() As String
      Return e.GetString(h, &H11F62, &H20)
    End Function
    Friend Shared Function alz() As String
      Return e.GetString(h, &H11DA0, &H30)
    End Function
    Friend Shared Function ama() As String
      Return e.GetString(h, &HAC5A, &H10)
    End Function
    Friend Shared Function ebr() As String
      Return e.GetString(h, &H1E4AC, &H36)
    End Function
    ''' <summary>
    ''' amb's range has the highest end offset in the class: &amp;H29E4A + &amp;H16 = &amp;H29E60
    ''' (171616). h must therefore hold at least 171616 bytes for every getter to succeed. A shorter
    ''' array makes amb throw ArgumentOutOfRangeException while getters with lower ranges still
    ''' return normally.
    ''' </summary>
    Friend Shared Function amb() As String
      Return e.GetString(h, &H29E4A, &H16)
    End Function
    Friend Shared Function amc() As String
      Return e.GetString(h, &H16CC4, &H10)
    End Function
    Friend Shared Function amd() As String
      Return e.GetString(h, &H1709E, &H10)
    End Function
    Friend Shared Function ame() As String
      Return e.GetString(h, &HE952, &H16)
    End Function
    Friend Shared Function amf() As String
      Return e.GetString(h, &H1727A, &H18)
    End Function
    Friend Shared Function amg() As String
      Return e.GetString(h, &HCCA, &H16)
    End Function
    Friend Shared Function amh() As String
      Return e.GetString(h, &HF252, &H28)
    End Function
    Friend Shared Function ami() As String
      Return e.GetString(h, &H4320, &H3A)
    End Function
    Friend Shared Function amj() As String
      Return e.GetString(h, &H17568, &H16)
    End Function
    Friend Shared Function amk() As String
      Return e.GetString(h, &H17732, &H20)
    End Function
    Friend Shared Function aml() As String
      Return e.GetString(h, &H170BA, &H2E)
    End Function
    Friend Shared Function amm() As String
      Return e.GetString(h, &HE7A0, &HC8)
    End Function
    Friend Shared Function amn() As String
      Return e.GetString(h, &HD436, &H34)
    End Function
    Friend Shared Function amo() As String
      Return e.GetString(h, &HEB1A, &H14)
    End Function
    Friend Shared Function amp() As String
      Return e.GetString(h, &H1FEA, &H20)
    End Function
    Friend Shared Function amq() As String
      Return e.GetString(h, &H1D50, &H26)
    End Function
    Friend Shared Function amr() As String
      Return e.GetString(h, &H15A40, &H1A)
    End Function
    Friend Shared Function ams() As String
      Return e.GetString(h, &HAE9C, &H2E)
    End Function
    Friend Shared Function amt() As String
      Return e.GetString(h, &H468C, &H26)
    End Function
    ''' <summary>
    ''' amu's 16 bytes start at &amp;H7708, the end of asx's range (&amp;H76F8 + &amp;H10 =
    ''' &amp;H7708).
    ''' </summary>
    Friend Shared Function amu() As String
      Return e.GetString(h, &H7708, &H10)
    End Function
    Friend Shared Function amv() As String
      Return e.GetString(h, &H11A40, &H6A)
    End Function
    Friend Shared Function amw() As String
      Return e.GetString(h, &H11134, &H34)
    End Function
    Friend Shared Function amx() As String
      Return e.GetString(h, &H10EFA, &H5A)
    End Function
    Friend Shared Function amy() As String
      Return e.GetString(h, &H10750, &H24)
    End Function
    ''' <summary>
    ''' amz's 92 bytes from &amp;H102F4 end at &amp;H10350, the start of aok (&amp;H102F4 + &amp;H5C
    ''' = &amp;H10350).
    ''' </summary>
    Friend Shared Function amz() As String
      Return e.GetString(h, &H102F4, &H5C)
    End Function
    ''' <summary>
    ''' ana's 38 bytes from &amp;HFAD8 end at &amp;HFAFE, where atd begins.
    ''' </summary>
    Friend Shared Function ana() As String
      Return e.GetString(h, &HFAD8, &H26)
    End Function
    ''' <summary>
    ''' anb's 96 bytes from &amp;HF584 end at &amp;HF5E4, the start of auu's 238-byte range.
    ''' </summary>
    Friend Shared Function anb() As String
      Return e.GetString(h, &HF584, &H60)
    End Function
    Friend Shared Function anc() As String
      Return e.GetString(h, &HEDC0, &H2A)
    End Function
    Friend Shared Function ane() As String
      Return e.GetString(h, &H125FE, &H6A)
    End Function
    Friend Shared Function anf() As String
      Return e.GetString(h, &H11CE6, &H34)
    End Function
    Friend Shared Function ang() As String
      Return e.GetString(h, &H4A94, &H2C)
    End Function
    Friend Shared Function ebs() As String
      Return e.GetString(h, &H20F00, &HE)
    End Function
    Friend Shared Function anh() As String
      Return e.GetString(h, &H216DA, &H26)
    End Function
    Friend Shared Function ani() As String
      Return e.GetString(h, &H12C12, &H3E)
    End Function
    ''' <summary>
    ''' anj reads &amp;H1F6 = 502 bytes from &amp;H15658 (87640), the largest count in the class.
    ''' air's 30-byte range (&amp;H1563A + &amp;H1E = &amp;H15658) ends exactly where anj begins.
    ''' </summary>
    Friend Shared Function anj() As String
      Return e.GetString(h, &H15658, &H1F6)
    End Function
    Friend Shared Function ank() As String
      Return e.GetString(h, &HDEE2, &H20)
    End Function
    Friend Shared Function anl() As String
      Return e.GetString(h, &H22EAA, &H28)
    End Function
    Friend Shared Function anm() As String
      Return e.GetString(h, &H223D8, &H26)
    End Function
    Friend Shared Function ann() As String
      Return e.GetString(h, &H22BAA, &H54)
    End Function
    Friend Shared Function ano() As String
      Return e.GetString(h, &H26488, &H1A)
    End Function
    Friend Shared Function anp() As String
      Return e.GetString(h, &H2614E, &H2C)
    End Function
    Friend Shared Function anq() As String
      Return e.GetString(h, &H72AE, &HC)
    End Function
    Friend Shared Function anr() As String
      Return e.GetString(h, &HF7FE, &H16)
    End Function
    Friend Shared Function ans() As String
      Return e.GetString(h, &H1E8EE, &H30)
    End Function
    Friend Shared Function ant() As String
      Return e.GetString(h, &H26DEA, &H10)
    End Function
    Friend Shared Function anu() As String
      Return e.GetString(h, &H7B46, &HA2)
    End Function
    Friend Shared Function anv() As String
      Return e.GetString(h, &H1A26E, &H26)
    End Function
    Friend Shared Function anw() As String
      Return e.GetString(h, &H81FC, &H12)
    End Function
    Friend Shared Function anx() As String
      Return e.GetString(h, &HFFE8, &HC)
    End Function
    Friend Shared Function any() As String
      Return e.GetString(h, &H1BCCA, &H7E)
    End Function
    Friend Shared Function anz() As String
      Return e.GetString(h, &H11B8A, &H3A)
    End Function
    Friend Shared Function aoa() As String
      Return e.GetString(h, &HAD94, &H22)
    End Function
    Friend Shared Function aob() As String
      Return e.GetString(h, &HABAE, &H20)
    End Function
    Friend Shared Function aoc() As String
      Return e.GetString(h, &HA916, &H32)
    End Function
    Friend Shared Function aod() As String
      Return e.GetString(h, &H23E9C, &H7E)
    End Function
    Friend Shared Function aoe() As String
      Return e.GetString(h, &H30C2, &H2A)
    End Function
    Friend Shared Function aof() As String
      Return e.GetString(h, &H8008, &H1C)
    End Function
    Friend Shared Function aog() As String
      Return e.GetString(h, &H163EC, &H1E)
    End Function
    Friend Shared Function aoh() As String
      Return e.GetString(h, &H1AAEA, &H3C)
    End Function
    ''' <summary>
    ''' aoi and aox share the start offset &amp;H11068. aoi takes 42 bytes (&amp;H2A) and aox takes
    ''' 34 (&amp;H22), so aox's bytes are the first 34 of aoi's.
    ''' </summary>
    Friend Shared Function aoi() As String
      Return e.GetString(h, &H11068, &H2A)
    End Function
    Friend Shared Function aoj() As String
      Return e.GetString(h, &H10CDE, &H66)
    End Function
    Friend Shared Function aok() As String
      Return e.GetString(h, &H10350, &H1A)
    End Function
    Friend Shared Function aol() As String
      Return e.GetString(h, &H196FE, &H9A)
    End Function
    Friend Shared Function aom() As String
      Return e.GetString(h, &H64BA, &HC)
    End Function
    Friend Shared Function aon() As String
      Return e.GetString(h, &H63A2, &H14)
    End Function
    Friend Shared Function aoo() As String
      Return e.GetString(h, &H61E2, &H3E)
    End Function
    Friend Shared Function aop() As String
      Return e.GetString(h, &H563A, &H10)
    End Function
    Friend Shared Function aoq() As String
      Return e.GetString(h, &H18A54, &H16)
    End Function
    Friend Shared Function aor() As String
      Return e.GetString(h, &H14DBE, &H1A)
    End Function
    Friend Shared Function aos() As String
      Return e.GetString(h, &H188E2, &H70)
    End Function
    Friend Shared Function aot() As String
      Return e.GetString(h, &HF7B2, &H2A)
    End Function
    Friend Shared Function aou() As String
      Return e.GetString(h, &H1AC42, &H1C)
    End Function
    Friend Shared Function aov() As String
      Return e.GetString(h, &H565E, &H20)
    End Function
    Friend Shared Function aow() As String
      Return e.GetString(h, &H1A562, &H30)
    End Function
    Friend Shared Function aox() As String
      Return e.GetString(h, &H11068, &H22)
    End Function
    Friend Shared Function aoy() As String
      Return e.GetString(h, &H19E88, &H5A)
    End Function
    Friend Shared Function aoz() As String
      Return e.GetString(h, &H177A4, &H1A)
    End Function
    Friend Shared Function apa() As String
      Return e.GetString(h, &H22188, &H58)
    End Function
    ''' <summary>
    ''' apb/apc, apd/ape and apf/apg are three pairs in which the second getter reads from the same
    ''' start offset as the first, plus 16 more bytes: &amp;H22 against &amp;H32, &amp;H1E against
    ''' &amp;H2E, and &amp;H20 against &amp;H30. The shorter range is always a leading slice of the
    ''' longer one.
    ''' </summary>
    Friend Shared Function apb() As String
      Return e.GetString(h, &H1889A, &H22)
    End Function
    Friend Shared Function apc() As String
      Return e.GetString(h, &H1889A, &H32)
    End Function
    Friend Shared Function apd() As String
      Return e.GetString(h, &H18202, &H1E)
    End Function
    Friend Shared Function ape() As String
      Return e.GetString(h, &H18202, &H2E)
    End Function
    Friend Shared Function apf() As String
      Return e.GetString(h, &H17954, &H20)
    End Function
    Friend Shared Function apg() As String
      Return e.GetString(h, &H17954, &H30)
    End Function
    Friend Shared Function aph() As String
      Return e.GetString(h, &H176A4, &H1C)
    End Function
    Friend Shared Function api() As String
      Return e.GetString(h, &H1714C, &H3E)
    End Function
    Friend Shared Function apj() As String
      Return e.GetString(h, &H16CE0, &H20)
    End Function
    Friend Shared Function apk() As String
      Return e.GetString(h, &H1698C, &H68)
    End Function
    Friend Shared Function apl() As String
      Return e.GetString(h, &H16194, &H1E)
    End Function
    Friend Shared Function apm() As String
      Return e.GetString(h, &H15FDE, &H16)
    End Function
    Friend Shared Function apn() As String
      Return e.GetString(h, &H1E44C, &H20)
    End Function
    Friend Shared Function apo() As String
      Return e.GetString(h, &H250A0, &H32)
    End Function
    Friend Shared Function app() As String
      Return e.GetString(h, &H24A1E, &H24)
    End Function
    Friend Shared Function apq() As String
      Return e.GetString(h, &H24768, &H22)
    End Function
    Friend Shared Function apr() As String
      Return e.GetString(h, &H24612, &HE)
    End Function
    Friend Shared Function aps() As String
      Return e.GetString(h, &H24540, &H22)
    End Function
    Friend Shared Function apt() As String
      Return e.GetString(h, &H24210, &H10)
    End Function
    ''' <summary>
    ''' apu reads &amp;H140 = 320 bytes from &amp;H1734C, so it covers up to offset &amp;H1748B.
    ''' </summary>
    Friend Shared Function apu() As String
      Return e.GetString(h, &H1734C, &H140)
    End Function
    Friend Shared Function apv() As String
      Return e.GetString(h, &H13872, &H2A)
    End Function
    Friend Shared Function apw() As String
      Return e.GetString(h, &H1FDE, &HC)
    End Function
    Friend Shared Function apx() As String
      Return e.GetString(h, &H9110, &H20)
    End Function
    Friend Shared Function apy() As String
      Return e.GetString(h, &H1D066, &H1E)
    End Function
    Friend Shared Function apz() As String
      Return e.GetString(h, &H1436A, &H1A)
    End Function
    Friend Shared Function aqa() As String
      Return e.GetString(h, &H172, &H24)
    End Function
    Friend Shared Function aqb() As String
      Return e.GetString(h, &H29720, &H32)
    End Function
    Friend Shared Function aqc() As String
      Return e.GetString(h, &H29018, &H28)
    End Function
    Friend Shared Function aqd() As String
      Return e.GetString(h, &H5F66, &H1A)
    End Function
    Friend Shared Function aqe() As String
      Return e.GetString(h, &H49E8, &H10)
    End Function
    Friend Shared Function aqf() As String
      Return e.GetString(h, &H632, &HE)
    End Function
    Friend Shared Function aqg() As String
      Return e.GetString(h, &H12762, &H1C)
    End Function
    Friend Shared Function aqh() As String
      Return e.GetString(h, &H1CA8C, &H22)
    End Function
    Friend Shared Function aqi() As String
      Return e.GetString(h, &H1C7EA, &H22)
    End Function
    Friend Shared Function aqj() As String
      Return e.GetString(h, &H20DDC, &H12)
    End Function
    Friend Shared Function aqk() As String
      Return e.GetString(h, &H6BA, &H12)
    End Function
    Friend Shared Function aql() As String
      Return e.GetString(h, &H64A, &H2)
    End Function
    Friend Shared Function aqm() As String
      Return e.GetString(h, &H1DEE8, &H2C)
    End Function
    Friend Shared Function aqn() As String
      Return e.GetString(h, &H1C51E, &HE)
    End Function
    Friend Shared Function aqo() As String
      Return e.GetString(h, &H961A, &HE)
    End Function
    Friend Shared Function aqp() As String
      Return e.GetString(h, &H1E8D0, &H1E)
    End Function
    Friend Shared Function aqq() As String
      Return e.GetString(h, &H1C40C, &H36)
    End Function
    Friend Shared Function aqr() As String
      Return e.GetString(h, &H1666, &HA)
    End Function
    Friend Shared Function aqs() As String
      Return e.GetString(h, &H68, &H8)
    End Function
    Friend Shared Function aqt() As String
      Return e.GetString(h, &H1D886, &H20)
    End Function
    Friend Shared Function aqu() As String
      Return e.GetString(h, &H1E18E, &H18)
    End Function
    Friend Shared Function aqv() As String
      Return e.GetString(h, &H1672A, &H12)
    End Function
    Friend Shared Function aqw() As String
      Return e.GetString(h, &H5FEE, &H14)
    End Function
    Friend Shared Function aqx() As String
      Return e.GetString(h, &H898A, &H14)
    End Function
    Friend Shared Function aqy() As String
      Return e.GetString(h, &H1E712, &H2A)
    End Function
    Friend Shared Function aqz() As String
      Return e.GetString(h, &H2149C, &H1E)
    End Function
    Friend Shared Function ara() As String
      Return e.GetString(h, &H20E06, &H20)
    End Function
    Friend Shared Function arb() As String
      Return e.GetString(h, &H20A24, &H24)
    End Function
    Friend Shared Function arc() As String
      Return e.GetString(h, &H1D9A0, &H24)
    End Function
    Friend Shared Function ard() As String
      Return e.GetString(h, &H1320A, &H3C)
    End Function
    Friend Shared Function are() As String
      Return e.GetString(h, &H12DFE, &H26)
    End Function
    Friend Shared Function arf() As String
      Return e.GetString(h, &H276C8, &H12)
    End Function
    Friend Shared Function arg() As String
      Return e.GetString(h, &H23D42, &H22)
    End Function
    Friend Shared Function arh() As String
      Return e.GetString(h, &H1C4DE, &H28)
    End Function
    Friend Shared Function ari() As String
      Return e.GetString(h, &H1EC64, &HA4)
    End Function
    Friend Shared Function arj() As String
      Return e.GetString(h, &H1F60E, &H1E)
    End Function
    Friend Shared Function ark() As String
      Return e.GetString(h, &H18D9E, &H3E)
    End Function
    Friend Shared Function arl() As String
      Return e.GetString(h, &H187CA, &H36)
    End Function
    Friend Shared Function arm() As String
      Return e.GetString(h, &H1EF80, &H1C)
    End Function
    Friend Shared Function arn() As String
      Return e.GetString(h, &HC84A, &HE)
    End Function
    Friend Shared Function aro() As String
      Return e.GetString(h, &H24CE, &HA)
    End Function
    Friend Shared Function arp() As String
      Return e.GetString(h, &H10E0, &HA)
    End Function
    Friend Shared Function arq() As String
      Return e.GetString(h, &H2A66, &H12)
    End Function
    Friend Shared Function arr() As String
      Return e.GetString(h, &H2784, &HE)
    End Function
    Friend Shared Function ars() As String
      Return e.GetString(h, &H5364, &H14)
    End Function
    Friend Shared Function art() As String
      Return e.GetString(h, &H5DC2, &HA)
    End Function
    Friend Shared Function aru() As String
      Return e.GetString(h, &H892, &H2)
    End Function
    Friend Shared Function arv() As String
      Return e.GetString(h, &H3B4, &H2)
    End Function
    Friend Shared Function arw() As String
      Return e.GetString(h, &H3DBA, &H2)
    End Function
    Friend Shared Function arx() As String
      Return e.GetString(h, &H217B6, &H2E)
    End Function
    Friend Shared Function ary() As String
      Return e.GetString(h, &H10F54, &H30)
    End Function
    Friend Shared Function arz() As String
      Return e.GetString(h, &H20A48, &H14)
    End Function
    Friend Shared Function asa() As String
      Return e.GetString(h, &H1ECAE, &H14)
    End Function
    Friend Shared Function asb() As String
      Return e.GetString(h, &H2077C, &H4A)
    End Function
    Friend Shared Function asc() As String
      Return e.GetString(h, &H2007C, &H16)
    End Function
    Friend Shared Function asd() As String
      Return e.GetString(h, &H1FF60, &H18)
    End Function
    Friend Shared Function ase() As String
      Return e.GetString(h, &H1FD54, &H58)
    End Function
    Friend Shared Function asf() As String
      Return e.GetString(h, &H18A4, &H1C)
    End Function
    Friend Shared Function asg() As String
      Return e.GetString(h, &H16D24, &H6E)
    End Function
    Friend Shared Function ash() As String
      Return e.GetString(h, &H2356, &H38)
    End Function
    Friend Shared Function asi() As String
      Return e.GetString(h, &H3A7C, &H6E)
    End Function
    Friend Shared Function asj() As String
      Return e.GetString(h, &H308A, &H38)
    End Function
    Friend Shared Function ask() As String
      Return e.GetString(h, &H20D32, &H1C)
    End Function
    Friend Shared Function asl() As String
      Return e.GetString(h, &H2138C, &H42)
    End Function
    Friend Shared Function asm() As String
      Return e.GetString(h, &H21C4C, &H5A)
    End Function
    Friend Shared Function asn() As String
      Return e.GetString(h, &H2210A, &H3C)
    End Function
    Friend Shared Function aso() As String
      Return e.GetString(h, &H889C, &H1A)
    End Function
    Friend Shared Function asp() As String
      Return e.GetString(h, &H851A, &HC)
    End Function
    Friend Shared Function asq() As String
      Return e.GetString(h, &H820E, &H18)
    End Function
    ''' <summary>
    ''' asr and ast both start at &amp;H7C08, with 12 and 16 bytes. ass and asu likewise both start
    ''' at &amp;H7A9C, with 12 and 16 bytes. In each pair, the shorter range is the leading part of
    ''' the longer one.
    ''' </summary>
    Friend Shared Function asr() As String
      Return e.GetString(h, &H7C08, &HC)
    End Function
    Friend Shared Function ass() As String
      Return e.GetString(h, &H7A9C, &HC)
    End Function
    Friend Shared Function ast() As String
      Return e.GetString(h, &H7C08, &H10)
    End Function
    Friend Shared Function asu() As String
      Return e.GetString(h, &H7A9C, &H10)
    End Function
    ''' <summary>
    ''' asv and asw share &amp;H782A and read 16 and 20 bytes, so asw's range extends 4 bytes past
    ''' asv's.
    ''' </summary>
    Friend Shared Function asv() As String
      Return e.GetString(h, &H782A, &H10)
    End Function
    Friend Shared Function asw() As String
      Return e.GetString(h, &H782A, &H14)
    End Function
    Friend Shared Function asx() As String
      Return e.GetString(h, &H76F8, &H10)
    End Function
    Friend Shared Function asy() As String
      Return e.GetString(h, &H75F2, &H16)
    End Function
    ''' <summary>
    ''' asz's 22 bytes from &amp;H68A2 end at &amp;H68B8, the same end as atf (&amp;H6896 +
    ''' &amp;H22). asz therefore reads the last 22 of atf's 34 bytes, a suffix rather than a prefix.
    ''' Its text lines up with the end of atf's only if &amp;H68A2 falls on a character boundary
    ''' under e.
    ''' </summary>
    Friend Shared Function asz() As String
      Return e.GetString(h, &H68A2, &H16)
    End Function
    ''' <summary>
    ''' ata (&amp;H65BC, 24 bytes) ends at &amp;H65D4, the same end as atg (&amp;H65B0 + &amp;H24).
    ''' ata reads the trailing 24 of atg's 36 bytes.
    ''' </summary>
    Friend Shared Function ata() As String
      Return e.GetString(h, &H65BC, &H18)
    End Function
    Friend Shared Function atb() As String
      Return e.GetString(h, &H713A, &H16)
    End Function
    ''' <summary>
    ''' atc (&amp;H6C20, 24 bytes) ends at &amp;H6C38, the same end as ate (&amp;H6C14 + &amp;H24).
    ''' atc reads the trailing 24 of ate's 36 bytes.
    ''' </summary>
    Friend Shared Function atc() As String
      Return e.GetString(h, &H6C20, &H18)
    End Function
    Friend Shared Function atd() As String
      Return e.GetString(h, &HFAFE, &H24)
    End Function
    Friend Shared Function ate() As String
      Return e.GetString(h, &H6C14, &H24)
    End Function
    Friend Shared Function atf() As String
      Return e.GetString(h, &H6896, &H22)
    End Function
    Friend Shared Function atg() As String
      Return e.GetString(h, &H65B0, &H24)
    End Function
    ''' <summary>
    ''' ath (&amp;H6102, 12 bytes) and atj (&amp;H60FE, 16 bytes) both end at &amp;H610E, so ath
    ''' reads atj's last 12 bytes.
    ''' </summary>
    Friend Shared Function ath() As String
      Return e.GetString(h, &H6102, &HC)
    End Function
    Friend Shared Function ati() As String
      Return e.GetString(h, &H6278, &H10)
    End Function
    Friend Shared Function atj() As String
      Return e.GetString(h, &H60FE, &H10)
    End Function
    ''' <summary>
    ''' atk spans &amp;H5FE8 to &amp;H6002. aqw (&amp;H5FEE + &amp;H14) ends at the same &amp;H6002,
    ''' so aqw reads atk's last 20 of 26 bytes.
    ''' </summary>
    Friend Shared Function atk() As String
      Return e.GetString(h, &H5FE8, &H1A)
    End Function
    Friend Shared Function atl() As String
      Return e.GetString(h, &H9960, &H2C)
    End Function
    ''' <summary>
    ''' aqo (&amp;H961A, 14 bytes) ends at &amp;H9628 where atm begins, and atm (42 bytes) ends at
    ''' &amp;H9652 where alj and alk begin. Together these form one unbroken run through that part
    ''' of h.
    ''' </summary>
    Friend Shared Function atm() As String
      Return e.GetString(h, &H9628, &H2A)
    End Function
    Friend Shared Function atn() As String
      Return e.GetString(h, &H2696A, &HE)
    End Function
    Friend Shared Function ato() As String
      Return e.GetString(h, &H267C6, &H26)
    End Function
    Friend Shared Function atp() As String
      Return e.GetString(h, &H93D2, &H12)
    End Function
    ''' <summary>
    ''' atq and ats both start at &amp;H900E; atq reads 6 bytes and ats reads 20.
    ''' </summary>
    Friend Shared Function atq() As String
      Return e.GetString(h, &H900E, &H6)
    End Function
    Friend Shared Function atr() As String
      Return e.GetString(h, &H12130, &HA)
    End Function
    Friend Shared Function ats() As String
      Return e.GetString(h, &H900E, &H14)
    End Function
    Friend Shared Function att() As String
      Return e.GetString(h, &H4B4, &H6)
    End Function
    Friend Shared Function atu() As String
      Return e.GetString(h, &H8EEC, &HA)
    End Function
    ''' <summary>
    ''' atv, atw and atx all start at &amp;H8C44 with counts of 6, 10 and 16, so each range extends
    ''' the one before it. aty, atz and aua repeat the same three counts from &amp;H8A50.
    ''' </summary>
    Friend Shared Function atv() As String
      Return e.GetString(h, &H8C44, &H6)
    End Function
    Friend Shared Function atw() As String
      Return e.GetString(h, &H8C44, &HA)
    End Function
    Friend Shared Function atx() As String
      Return e.GetString(h, &H8C44, &H10)
    End Function
    Friend Shared Function aty() As String
      Return e.GetString(h, &H8A50, &H6)
    End Function
    Friend Shared Function atz() As String
      Return e.GetString(h, &H8A50, &HA)
    End Function
    Friend Shared Function aua() As String
      Return e.GetString(h, &H8A50, &H10)
    End Function
    ''' <summary>
    ''' aub (&amp;H8984, 26 bytes) and aqx (&amp;H898A, 20 bytes) both end at &amp;H899E, so aqx
    ''' reads aub's trailing 20 bytes.
    ''' </summary>
    Friend Shared Function aub() As String
      Return e.GetString(h, &H8984, &H1A)
    End Function
    ''' <summary>
    ''' auc (&amp;H20D3A, 20 bytes) ends at &amp;H20D4E, the same end as ask (&amp;H20D32 +
    ''' &amp;H1C). auc reads ask's last 20 of 28 bytes.
    ''' </summary>
    Friend Shared Function auc() As String
      Return e.GetString(h, &H20D3A, &H14)
    End Function
    ''' <summary>
    ''' aud and asm share the start offset &amp;H21C4C. aud reads 60 bytes and asm reads 90, so
    ''' aud's range is asm's first 60 bytes.
    ''' </summary>
    Friend Shared Function aud() As String
      Return e.GetString(h, &H21C4C, &H3C)
    End Function
    Friend Shared Function aue() As String
      Return e.GetString(h, &H2570A, &H50)
    End Function
    Friend Shared Function ebt() As String
      Return e.GetString(h, &H24008, &HE6)
    End Function
    Friend Shared Function auf() As String
      Return e.GetString(h, &H1B480, &H2C)
    End Function
    Friend Shared Function aug() As String
      Return e.GetString(h, &H25320, &H1A4)
    End Function
    Friend Shared Function auh() As String
      Return e.GetString(h, &H231B8, &H30)
    End Function
    Friend Shared Function aui() As String
      Return e.GetString(h, &H1BC58, &H72)
    End Function
    Friend Shared Function auj() As String
      Return e.GetString(h, &H224C2, &H8A)
    End Function
    ''' <summary>
    ''' auk starts at &amp;H1A794, the end of ahg's 36-byte range (&amp;H1A770 + &amp;H24), and
    ''' reads &amp;HB0 = 176 bytes from there.
    ''' </summary>
    Friend Shared Function auk() As String
      Return e.GetString(h, &H1A794, &HB0)
    End Function
    Friend Shared Function aul() As String
      Return e.GetString(h, &H20E6A, &H96)
    End Function
    ''' <summary>
    ''' aum reads &amp;H1B8 = 440 bytes from &amp;H18BC6. This is the second-largest count here,
    ''' after anj's 502.
    ''' </summary>
    Friend Shared Function aum() As String
      Return e.GetString(h, &H18BC6, &H1B8)
    End Function
    Friend Shared Function aun() As String
      Return e.GetString(h, &H1DF34, &H74)
    End Function
    Friend Shared Function auo() As String
      Return e.GetString(h, &H4696, &H1C)
    End Function
    Friend Shared Function aup() As String
      Return e.GetString(h, &H1D2A6, &H18E)
    End Function
    Friend Shared Function auq() As String
      Return e.GetString(h, &H3632, &HA)
    End Function
    Friend Shared Function aur() As String
      Return e.GetString(h, &H133C4, &H162)
    End Function
    Friend Shared Function aus() As String
      Return e.GetString(h, &H19870, &H54)
    End Function
    Friend Shared Function aut() As String
      Return e.GetString(h, &H19196, &H120)
    End Function
    Friend Shared Function auu() As String
      Return e.GetString(h, &HF5E4, &HEE)
    End Function
    Friend Shared Function auv() As String
      Return e.GetString(h, &H1644E, &H6E)
    End Function
    Friend Shared Function auw() As String
      Return e.GetString(h, &HE12, &H6)
    End Function
    Friend Shared Function aux() As String
      Return e.GetString(h, &H15D0C, &H18E)
    End Function
    Friend Shared Function auy() As String
      Return e.GetString(h, &H139A6, &HFC)
    End Function
    Friend Shared Function auz() As String
      Return e.GetString(h, &H30A, &H8)
    End Function
    Friend Shared Function ava() As String
      Return e.GetString(h, &H1213A, &H190)
    End Function
    Friend Shared Function avb() As String
      Return e.GetString(h, &H103F0, &HE8)
    End Function
    Friend Shared Function avc() As String
      Return e.GetString(h, &HEEAE, &HEC)
    End Function
    Friend Shared Function avd() As String
      Return e.GetString(h, &H18A, &HC)
    End Function
    Friend Shared Function ave() As String
      Return e.GetString(h, &HD8D2, &H17C)
    End Function
    Friend Shared Function avf() As String
      Return e.GetString(h, &HB96E, &HF4)
    End Function
    Friend Shared Function avg() As String
      Return e.GetString(h, &H2424A, &HE6)
    End Function
    Friend Shared Function avh() As String
      Return e.GetString(h, &H1220, &H10E)
    End Function
    Friend Shared Function avi() As String
      Return e.GetString(h, &H29CC2, &H120)
    End Function
    Friend Shared Function avj() As String
      Return e.GetString(h, &H6A3C, &HE8)
    End Function
    Friend Shared Function ebu() As String
      Return e.GetString(h, &H2709A, &H6C)
    End Function
    Friend Shared Function avk() As String
      Return e.GetString(h, &H4BE4, &HE6)
    End Function
    Friend Shared Function avl() As String
      Return e.GetString(h, &H3BF4, &H18E)
    End Function
    Friend Shared Function avm() As String
      Return e.GetString(h, &H1D76, &HFE)
    End Function
    Friend Shared Function avn() As String
      Return e.GetString(h, &H21FAC, &HD0)
    End Function
    Friend Shared Function avo() As String
      Return e.GetString(h, &H2945A, &HEA)
    End Function
    Friend Shared Function avp() As String
      Return e.GetString(h, &H28138, &HF4)
    End Function
    Friend Shared Function avq() As String
      Return e.GetString(h, &H25696, &H16)
    End Function
    Friend Shared Function avr() As String
      Return e.GetString(h, &H89D8, &H20)
    End Function
    Friend Shared Function avs() As String
      Return e.GetString(h, &H2673E, &H2A)
    End Function
    Friend Shared Function avt() As String
      Return e.GetString(h, &H2625E, &H9E)
    End Function
    Friend Shared Function avu() As String
      Return e.GetString(h, &H1358E, &H3A)
    End Function
    Friend Shared Function avv() As String
      Return e.GetString(h, &H27106, &H26)
    End Function
    Friend Shared Function avw() As String
      Return e.GetString(h, &H15218, &H10)
    End Function
    Friend Shared Function avx() As String
      Return e.GetString(h, &H23D2E, &H14)
    End Function
    Friend Shared Function avy() As String
      Return e.GetString(h, &H23096, &H26)
    End Function
    Friend Shared Function avz() As String
      Return e.GetString(h, &H1175C, &H4E)
    End Function
    Friend Shared Function awa() As String
      Return e.GetString(h, &H220AC, &H26)
    End Function
    Friend Shared Function awb() As String
      Return e.GetString(h, &HB534, &H50)
    End Function
    Friend Shared Function awc() As String
      Return e.GetString(h, &H43D2, &HA)
    End Function
    Friend Shared Function awd() As String
      Return e.GetString(h, &H1D8C0, &HC)
    End Function
    Friend Shared Function awe() As String
      Return e.GetString(h, &H1E520, &H8E)
    End Function
    Friend Shared Function awf() As String
      Return e.GetString(h, &H1F6FA, &HC)
    End Function
    ''' <summary>
    ''' awg reads &amp;HCC = 204 bytes from &amp;H1F542 and ends at &amp;H1F60E, where arj begins.
    ''' awi reads only the first 10 of those bytes from the same offset.
    ''' </summary>
    Friend Shared Function awg() As String
      Return e.GetString(h, &H1F542, &HCC)
    End Function
    Friend Shared Function awh() As String
      Return e.GetString(h, &H24DE4, &HC)
    End Function
    Friend Shared Function awi() As String
      Return e.GetString(h, &H1F542, &HA)
    End Function
    Friend Shared Function awj() As String
      Return e.GetString(h, &H2471A, &H22)
    End Function
    Friend Shared Function awk() As String
      Return e.GetString(h, &H7AB8, &H20)
    End Function
    Friend Shared Function awl() As String
      Return e.GetString(h, &H786E, &H1C)
    End Function
    Friend Shared Function awm() As String
      Return e.GetString(h, &H240EE, &H26)
    End Function
    Friend Shared Function awn() As String
      Return e.GetString(h, &H1FB62, &HC)
    End Function
    Friend Shared Function awo() As String
      Return e.GetString(h, &H1F964, &H1A)
    End Function
    Friend Shared Function awp() As String
      Return e.GetString(h, &H7178, &H20)
    End Function
    Friend Shared Function awq() As String
      Return e.GetString(h, &H2385A, &H56)
    End Function
    Friend Shared Function awr() As String
      Return e.GetString(h, &H22868, &H1C)
    End Function
    Friend Shared Function aws() As String
      Return e.GetString(h, &H22478, &H40)
    End Function
    Friend Shared Function awt() As String
      Return e.GetString(h, &H217A0, &H16)
    End Function
    Friend Shared Function awu() As String
      Return e.GetString(h, &H21622, &H5E)
    End Function
    ''' <summary>
    ''' awv starts at &amp;H20E26, the end of ara's 32-byte range (&amp;H20E06 + &amp;H20).
    ''' </summary>
    Friend Shared Function awv() As String
      Return e.GetString(h, &H20E26, &H12)
    End Function
    Friend Shared Function aww() As String
      Return e.GetString(h, &H20B50, &H34)
    End Function
    Friend Shared Function awx() As String
      Return e.GetString(h, &H20858, &H16)
    End Function
    Friend Shared Function awy() As String
      Return e.GetString(h, &H20684, &H18)
    End Function
    Friend Shared Function awz() As String
      Return e.GetString(h, &H4D4A, &H12)
    End Function
    Friend Shared Function axa() As String
      Return e.GetString(h, &H202DC, &H12)
    End Function
    Friend Shared Function axb() As String
      Return e.GetString(h, &H3466, &H16)
    End Function
    ''' <summary>
    ''' axc starts at &amp;H1FF78, the end of asd's range (&amp;H1FF60 + &amp;H18). axd, next, ends
    ''' at &amp;H1FD54 (&amp;H1FD34 + &amp;H20), which is where ase begins.
    ''' </summary>
    Friend Shared Function axc() As String
      Return e.GetString(h, &H1FF78, &H1C)
    End Function
    Friend Shared Function axd() As String
      Return e.GetString(h, &H1FD34, &H20)
    End Function
    Friend Shared Function axe() As String
      Return e.GetString(h, &H1639C, &HE)
    End Function
    ''' <summary>
    ''' axf reads 26 bytes from &amp;H2489A. Like every getter above, it depends only on h and e, so
    ''' its result changes only if the array contents or the encoding change.
    ''' </summary>
    Friend Shared Function axf() As String
      Return e.GetString(h, &H2489A, &H1A)
    End Function

    ''' <summary>
    ''' Source bytes for every getter. As a Shared ReadOnly field, it can be assigned only by its
    ''' declaration or by a Shared constructor of ba. ReadOnly fixes the reference, not the
    ''' contents, so any write into the array would change what later calls decode. The getters here
    ''' only read from it.
    ''' </summary>
    Friend Shared ReadOnly h As Byte()
    ''' <summary>
    ''' Decoder applied to every range of h. The choice of encoding decides both the text and how
    ''' many characters a byte count yields. For example, aha's 24 bytes become 24 characters under
    ''' a one-byte encoding but 12 UTF-16 code units under Encoding.Unicode. If this field is
    ''' Nothing, every getter throws NullReferenceException.
    ''' </summary>
    Friend Shared ReadOnly e As Encoding
  End Class
End Namespace
