' The string table of App.Documents is missing from the first commit. Each member is a
' placeholder that returns its own name (no text is restored, nothing is decoded).
Namespace App.Documents
    Friend NotInheritable Class StringTable
        Friend Shared Function LookupText001() As String
            Return NameOf(LookupText001)
        End Function
        Friend Shared Function LookupText002() As String
            Return NameOf(LookupText002)
        End Function
        Friend Shared Function LookupText003() As String
            Return NameOf(LookupText003)
        End Function
        Friend Shared Function LookupText004() As String
            Return NameOf(LookupText004)
        End Function
        Friend Shared Function LookupText005() As String
            Return NameOf(LookupText005)
        End Function
        Friend Shared Function LookupText006() As String
            Return NameOf(LookupText006)
        End Function
        Friend Shared Function LookupText007() As String
            Return NameOf(LookupText007)
        End Function
        Friend Shared Function LookupText008() As String
            Return NameOf(LookupText008)
        End Function
        Friend Shared Function LookupText009() As String
            Return NameOf(LookupText009)
        End Function
        Friend Shared Function LookupText010() As String
            Return NameOf(LookupText010)
        End Function
        Friend Shared Function LookupText011() As String
            Return NameOf(LookupText011)
        End Function
        Friend Shared Function LookupText012() As String
            Return NameOf(LookupText012)
        End Function
        Friend Shared Function LookupText013() As String
            Return NameOf(LookupText013)
        End Function
        Friend Shared Function LookupText014() As String
            Return NameOf(LookupText014)
        End Function
        Friend Shared Function LookupText015() As String
            Return NameOf(LookupText015)
        End Function
        Friend Shared Function LookupText016() As String
            Return NameOf(LookupText016)
        End Function
        Friend Shared Function LookupText017() As String
            Return NameOf(LookupText017)
        End Function
        Friend Shared Function LookupText018() As String
            Return NameOf(LookupText018)
        End Function
        Friend Shared Function LookupText019() As String
            Return NameOf(LookupText019)
        End Function
        Friend Shared Function LookupText020() As String
            Return NameOf(LookupText020)
        End Function
        Friend Shared Function LookupText021() As String
            Return NameOf(LookupText021)
        End Function
        Friend Shared Function LookupText022() As String
            Return NameOf(LookupText022)
        End Function
        Friend Shared Function LookupText023() As String
            Return NameOf(LookupText023)
        End Function
        Friend Shared Function LookupText024() As String
            Return NameOf(LookupText024)
        End Function
        Friend Shared Function LookupText025() As String
            Return NameOf(LookupText025)
        End Function
        Friend Shared Function LookupText026() As String
            Return NameOf(LookupText026)
        End Function
        Friend Shared Function LookupText027() As String
            Return NameOf(LookupText027)
        End Function
        Friend Shared Function LookupText028() As String
            Return NameOf(LookupText028)
        End Function
        Friend Shared Function LookupText029() As String
            Return NameOf(LookupText029)
        End Function
        Friend Shared Function LookupText030() As String
            Return NameOf(LookupText030)
        End Function
        Friend Shared Function LookupText031() As String
            Return NameOf(LookupText031)
        End Function
        Friend Shared Function LookupText032() As String
            Return NameOf(LookupText032)
        End Function
        Friend Shared Function LookupText033() As String
            Return NameOf(LookupText033)
        End Function
        Friend Shared Function LookupText034() As String
            Return NameOf(LookupText034)
        End Function
        Friend Shared Function LookupText035() As String
            Return NameOf(LookupText035)
        End Function
        Friend Shared Function LookupText036() As String
            Return NameOf(LookupText036)
        End Function
        Friend Shared Function LookupText037() As String
            Return NameOf(LookupText037)
        End Function
        Friend Shared Function LookupText038() As String
            Return NameOf(LookupText038)
        End Function
        Friend Shared Function LookupText039() As String
            Return NameOf(LookupText039)
        End Function
        Friend Shared Function LookupText040() As String
            Return NameOf(LookupText040)
        End Function
        Friend Shared Function LookupText041() As String
            Return NameOf(LookupText041)
        End Function
        Friend Shared Function LookupText042() As String
            Return NameOf(LookupText042)
        End Function
        Friend Shared Function LookupText043() As String
            Return NameOf(LookupText043)
        End Function
        Friend Shared Function LookupText044() As String
            Return NameOf(LookupText044)
        End Function
        Friend Shared Function LookupText045() As String
            Return NameOf(LookupText045)
        End Function
        Friend Shared Function LookupText046() As String
            Return NameOf(LookupText046)
        End Function
        Friend Shared Function LookupText047() As String
            Return NameOf(LookupText047)
        End Function
        Friend Shared Function LookupText048() As String
            Return NameOf(LookupText048)
        End Function
        Friend Shared Function LookupText049() As String
            Return NameOf(LookupText049)
        End Function
        Friend Shared Function LookupText050() As String
            Return NameOf(LookupText050)
        End Function
        Friend Shared Function LookupText051() As String
            Return NameOf(LookupText051)
        End Function
        Friend Shared Function LookupText052() As String
            Return NameOf(LookupText052)
        End Function
        Friend Shared Function LookupText053() As String
            Return NameOf(LookupText053)
        End Function
        Friend Shared Function LookupText054() As String
            Return NameOf(LookupText054)
        End Function
        Friend Shared Function LookupText055() As String
            Return NameOf(LookupText055)
        End Function
        Friend Shared Function LookupText056() As String
            Return NameOf(LookupText056)
        End Function
        Friend Shared Function LookupText057() As String
            Return NameOf(LookupText057)
        End Function
        Friend Shared Function LookupText058() As String
            Return NameOf(LookupText058)
        End Function
        Friend Shared Function LookupText059() As String
            Return NameOf(LookupText059)
        End Function
        Friend Shared Function LookupText060() As String
            Return NameOf(LookupText060)
        End Function
        Friend Shared Function LookupText061() As String
            Return NameOf(LookupText061)
        End Function
        Friend Shared Function LookupText062() As String
            Return NameOf(LookupText062)
        End Function
        Friend Shared Function LookupText063() As String
            Return NameOf(LookupText063)
        End Function
        Friend Shared Function LookupText064() As String
            Return NameOf(LookupText064)
        End Function
        Friend Shared Function LookupText065() As String
            Return NameOf(LookupText065)
        End Function
        Friend Shared Function LookupText230() As String
            Return NameOf(LookupText230)
        End Function
        Friend Shared Function LookupText232() As String
            Return NameOf(LookupText232)
        End Function
        Friend Shared Function LookupText233() As String
            Return NameOf(LookupText233)
        End Function
        Friend Shared Function LookupText234() As String
            Return NameOf(LookupText234)
        End Function
        Friend Shared Function LookupText235() As String
            Return NameOf(LookupText235)
        End Function
        Friend Shared Function LookupText236() As String
            Return NameOf(LookupText236)
        End Function
        Friend Shared Function LookupText237() As String
            Return NameOf(LookupText237)
        End Function
        Friend Shared Function LookupText238() As String
            Return NameOf(LookupText238)
        End Function
        Friend Shared Function LookupText239() As String
            Return NameOf(LookupText239)
        End Function
        Friend Shared Function LookupText240() As String
            Return NameOf(LookupText240)
        End Function
        Friend Shared Function LookupText241() As String
            Return NameOf(LookupText241)
        End Function
        Friend Shared Function LookupText242() As String
            Return NameOf(LookupText242)
        End Function
        Friend Shared Function LookupText243() As String
            Return NameOf(LookupText243)
        End Function
        Friend Shared Function LookupText244() As String
            Return NameOf(LookupText244)
        End Function
        Friend Shared Function LookupText245() As String
            Return NameOf(LookupText245)
        End Function
        Friend Shared Function LookupText246() As String
            Return NameOf(LookupText246)
        End Function
        Friend Shared Function LookupText248() As String
            Return NameOf(LookupText248)
        End Function
        Friend Shared Function LookupText249() As String
            Return NameOf(LookupText249)
        End Function
        Friend Shared Function LookupText250() As String
            Return NameOf(LookupText250)
        End Function
        Friend Shared Function LookupText251() As String
            Return NameOf(LookupText251)
        End Function
        Friend Shared Function LookupText252() As String
            Return NameOf(LookupText252)
        End Function
        Friend Shared Function LookupText253() As String
            Return NameOf(LookupText253)
        End Function
        Friend Shared Function LookupText254() As String
            Return NameOf(LookupText254)
        End Function
        Friend Shared Function LookupText255() As String
            Return NameOf(LookupText255)
        End Function
        Friend Shared Function LookupText256() As String
            Return NameOf(LookupText256)
        End Function
        Friend Shared Function LookupText257() As String
            Return NameOf(LookupText257)
        End Function
        Friend Shared Function LookupText258() As String
            Return NameOf(LookupText258)
        End Function
        Friend Shared Function LookupText259() As String
            Return NameOf(LookupText259)
        End Function
        Friend Shared Function LookupText260() As String
            Return NameOf(LookupText260)
        End Function
        Friend Shared Function LookupText261() As String
            Return NameOf(LookupText261)
        End Function
        Friend Shared Function LookupText263() As String
            Return NameOf(LookupText263)
        End Function
        Friend Shared Function LookupText265() As String
            Return NameOf(LookupText265)
        End Function
        Friend Shared Function LookupText266() As String
            Return NameOf(LookupText266)
        End Function
        Friend Shared Function LookupText267() As String
            Return NameOf(LookupText267)
        End Function
        Friend Shared Function LookupText268() As String
            Return NameOf(LookupText268)
        End Function
        Friend Shared Function LookupText269() As String
            Return NameOf(LookupText269)
        End Function
        Friend Shared Function LookupText270() As String
            Return NameOf(LookupText270)
        End Function
        Friend Shared Function LookupText271() As String
            Return NameOf(LookupText271)
        End Function
        Friend Shared Function LookupText272() As String
            Return NameOf(LookupText272)
        End Function
        Friend Shared Function LookupText273() As String
            Return NameOf(LookupText273)
        End Function
        Friend Shared Function LookupText274() As String
            Return NameOf(LookupText274)
        End Function
        Friend Shared Function LookupText275() As String
            Return NameOf(LookupText275)
        End Function
        Friend Shared Function LookupText276() As String
            Return NameOf(LookupText276)
        End Function
        Friend Shared Function LookupText277() As String
            Return NameOf(LookupText277)
        End Function
        Friend Shared Function LookupText278() As String
            Return NameOf(LookupText278)
        End Function
        Friend Shared Function LookupText279() As String
            Return NameOf(LookupText279)
        End Function
        Friend Shared Function LookupText280() As String
            Return NameOf(LookupText280)
        End Function
        Friend Shared Function LookupText281() As String
            Return NameOf(LookupText281)
        End Function
        Friend Shared Function LookupText282() As String
            Return NameOf(LookupText282)
        End Function
        Friend Shared Function LookupText283() As String
            Return NameOf(LookupText283)
        End Function
        Friend Shared Function LookupText284() As String
            Return NameOf(LookupText284)
        End Function
        Friend Shared Function LookupText285() As String
            Return NameOf(LookupText285)
        End Function
        Friend Shared Function LookupText286() As String
            Return NameOf(LookupText286)
        End Function
        Friend Shared Function LookupText287() As String
            Return NameOf(LookupText287)
        End Function
        Friend Shared Function LookupText288() As String
            Return NameOf(LookupText288)
        End Function
        Friend Shared Function LookupText289() As String
            Return NameOf(LookupText289)
        End Function
        Friend Shared Function LookupText290() As String
            Return NameOf(LookupText290)
        End Function
        Friend Shared Function LookupText291() As String
            Return NameOf(LookupText291)
        End Function
        Friend Shared Function LookupText292() As String
            Return NameOf(LookupText292)
        End Function
        Friend Shared Function LookupText293() As String
            Return NameOf(LookupText293)
        End Function
        Friend Shared Function LookupText294() As String
            Return NameOf(LookupText294)
        End Function
        Friend Shared Function LookupText295() As String
            Return NameOf(LookupText295)
        End Function
        Friend Shared Function LookupText296() As String
            Return NameOf(LookupText296)
        End Function
        Friend Shared Function LookupText297() As String
            Return NameOf(LookupText297)
        End Function
        Friend Shared Function LookupText298() As String
            Return NameOf(LookupText298)
        End Function
        Friend Shared Function LookupText299() As String
            Return NameOf(LookupText299)
        End Function
        Friend Shared Function LookupText300() As String
            Return NameOf(LookupText300)
        End Function
        Friend Shared Function LookupText301() As String
            Return NameOf(LookupText301)
        End Function
        Friend Shared Function LookupText302() As String
            Return NameOf(LookupText302)
        End Function
        Friend Shared Function LookupText303() As String
            Return NameOf(LookupText303)
        End Function
        Friend Shared Function LookupText304() As String
            Return NameOf(LookupText304)
        End Function
        Friend Shared Function LookupText305() As String
            Return NameOf(LookupText305)
        End Function
        Friend Shared Function LookupText306() As String
            Return NameOf(LookupText306)
        End Function
        Friend Shared Function LookupText307() As String
            Return NameOf(LookupText307)
        End Function
        Friend Shared Function LookupText308() As String
            Return NameOf(LookupText308)
        End Function
        Friend Shared Function LookupText309() As String
            Return NameOf(LookupText309)
        End Function
        Friend Shared Function LookupText310() As String
            Return NameOf(LookupText310)
        End Function
        Friend Shared Function LookupText311() As String
            Return NameOf(LookupText311)
        End Function
        Friend Shared Function LookupText312() As String
            Return NameOf(LookupText312)
        End Function
        Friend Shared Function LookupText313() As String
            Return NameOf(LookupText313)
        End Function
        Friend Shared Function LookupText314() As String
            Return NameOf(LookupText314)
        End Function
        Friend Shared Function LookupText315() As String
            Return NameOf(LookupText315)
        End Function
        Friend Shared Function LookupText316() As String
            Return NameOf(LookupText316)
        End Function
        Friend Shared Function LookupText317() As String
            Return NameOf(LookupText317)
        End Function
        Friend Shared Function LookupText318() As String
            Return NameOf(LookupText318)
        End Function
        Friend Shared Function LookupText319() As String
            Return NameOf(LookupText319)
        End Function
        Friend Shared Function LookupText320() As String
            Return NameOf(LookupText320)
        End Function
        Friend Shared Function LookupText321() As String
            Return NameOf(LookupText321)
        End Function
        Friend Shared Function LookupText322() As String
            Return NameOf(LookupText322)
        End Function
        Friend Shared Function LookupText323() As String
            Return NameOf(LookupText323)
        End Function
        Friend Shared Function LookupText324() As String
            Return NameOf(LookupText324)
        End Function
        Friend Shared Function LookupText325() As String
            Return NameOf(LookupText325)
        End Function
        Friend Shared Function LookupText326() As String
            Return NameOf(LookupText326)
        End Function
        Friend Shared Function LookupText327() As String
            Return NameOf(LookupText327)
        End Function
        Friend Shared Function LookupText328() As String
            Return NameOf(LookupText328)
        End Function
        Friend Shared Function LookupText329() As String
            Return NameOf(LookupText329)
        End Function
        Friend Shared Function LookupText330() As String
            Return NameOf(LookupText330)
        End Function
        Friend Shared Function LookupText331() As String
            Return NameOf(LookupText331)
        End Function
        Friend Shared Function LookupText332() As String
            Return NameOf(LookupText332)
        End Function
        Friend Shared Function LookupText333() As String
            Return NameOf(LookupText333)
        End Function
        Friend Shared Function LookupText334() As String
            Return NameOf(LookupText334)
        End Function
        Friend Shared Function LookupText335() As String
            Return NameOf(LookupText335)
        End Function
        Friend Shared Function LookupText336() As String
            Return NameOf(LookupText336)
        End Function
        Friend Shared Function LookupText337() As String
            Return NameOf(LookupText337)
        End Function
        Friend Shared Function LookupText338() As String
            Return NameOf(LookupText338)
        End Function
        Friend Shared Function LookupText339() As String
            Return NameOf(LookupText339)
        End Function
        Friend Shared Function LookupText340() As String
            Return NameOf(LookupText340)
        End Function
        Friend Shared Function LookupText341() As String
            Return NameOf(LookupText341)
        End Function
        Friend Shared Function LookupText342() As String
            Return NameOf(LookupText342)
        End Function
        Friend Shared Function LookupText343() As String
            Return NameOf(LookupText343)
        End Function
        Friend Shared Function LookupText344() As String
            Return NameOf(LookupText344)
        End Function
        Friend Shared Function LookupText345() As String
            Return NameOf(LookupText345)
        End Function
        Friend Shared Function LookupText346() As String
            Return NameOf(LookupText346)
        End Function
        Friend Shared Function LookupText347() As String
            Return NameOf(LookupText347)
        End Function
        Friend Shared Function LookupText348() As String
            Return NameOf(LookupText348)
        End Function
        Friend Shared Function LookupText349() As String
            Return NameOf(LookupText349)
        End Function
        Friend Shared Function LookupText350() As String
            Return NameOf(LookupText350)
        End Function
        Friend Shared Function LookupText351() As String
            Return NameOf(LookupText351)
        End Function
        Friend Shared Function LookupText352() As String
            Return NameOf(LookupText352)
        End Function
        Friend Shared Function LookupText353() As String
            Return NameOf(LookupText353)
        End Function
        Friend Shared Function LookupText354() As String
            Return NameOf(LookupText354)
        End Function
        Friend Shared Function LookupText355() As String
            Return NameOf(LookupText355)
        End Function
        Friend Shared Function LookupText356() As String
            Return NameOf(LookupText356)
        End Function
        Friend Shared Function LookupText357() As String
            Return NameOf(LookupText357)
        End Function
        Friend Shared Function LookupText358() As String
            Return NameOf(LookupText358)
        End Function
        Friend Shared Function LookupText359() As String
            Return NameOf(LookupText359)
        End Function
        Friend Shared Function LookupText360() As String
            Return NameOf(LookupText360)
        End Function
        Friend Shared Function LookupText361() As String
            Return NameOf(LookupText361)
        End Function
        Friend Shared Function LookupText362() As String
            Return NameOf(LookupText362)
        End Function
        Friend Shared Function LookupText363() As String
            Return NameOf(LookupText363)
        End Function
        Friend Shared Function LookupText364() As String
            Return NameOf(LookupText364)
        End Function
        Friend Shared Function LookupText365() As String
            Return NameOf(LookupText365)
        End Function
        Friend Shared Function LookupText366() As String
            Return NameOf(LookupText366)
        End Function
        Friend Shared Function LookupText367() As String
            Return NameOf(LookupText367)
        End Function
        Friend Shared Function LookupText368() As String
            Return NameOf(LookupText368)
        End Function
        Friend Shared Function LookupText369() As String
            Return NameOf(LookupText369)
        End Function
        Friend Shared Function LookupText370() As String
            Return NameOf(LookupText370)
        End Function
        Friend Shared Function LookupText371() As String
            Return NameOf(LookupText371)
        End Function
        Friend Shared Function LookupText372() As String
            Return NameOf(LookupText372)
        End Function
        Friend Shared Function LookupText373() As String
            Return NameOf(LookupText373)
        End Function
        Friend Shared Function LookupText374() As String
            Return NameOf(LookupText374)
        End Function
        Friend Shared Function LookupText375() As String
            Return NameOf(LookupText375)
        End Function
        Friend Shared Function LookupText376() As String
            Return NameOf(LookupText376)
        End Function
        Friend Shared Function LookupText377() As String
            Return NameOf(LookupText377)
        End Function
        Friend Shared Function LookupText378() As String
            Return NameOf(LookupText378)
        End Function
        Friend Shared Function LookupText379() As String
            Return NameOf(LookupText379)
        End Function
        Friend Shared Function LookupText380() As String
            Return NameOf(LookupText380)
        End Function
        Friend Shared Function LookupText381() As String
            Return NameOf(LookupText381)
        End Function
        Friend Shared Function LookupText382() As String
            Return NameOf(LookupText382)
        End Function
        Friend Shared Function LookupText383() As String
            Return NameOf(LookupText383)
        End Function
        Friend Shared Function LookupText384() As String
            Return NameOf(LookupText384)
        End Function
        Friend Shared Function LookupText385() As String
            Return NameOf(LookupText385)
        End Function
        Friend Shared Function LookupText386() As String
            Return NameOf(LookupText386)
        End Function
        Friend Shared Function LookupText387() As String
            Return NameOf(LookupText387)
        End Function
        Friend Shared Function LookupText388() As String
            Return NameOf(LookupText388)
        End Function
        Friend Shared Function LookupText389() As String
            Return NameOf(LookupText389)
        End Function
        Friend Shared Function LookupText390() As String
            Return NameOf(LookupText390)
        End Function
        Friend Shared Function LookupText391() As String
            Return NameOf(LookupText391)
        End Function
        Friend Shared Function LookupText392() As String
            Return NameOf(LookupText392)
        End Function
        Friend Shared Function LookupText393() As String
            Return NameOf(LookupText393)
        End Function
        Friend Shared Function LookupText394() As String
            Return NameOf(LookupText394)
        End Function
        Friend Shared Function LookupText395() As String
            Return NameOf(LookupText395)
        End Function
        Friend Shared Function LookupText396() As String
            Return NameOf(LookupText396)
        End Function
        Friend Shared Function LookupText397() As String
            Return NameOf(LookupText397)
        End Function
        Friend Shared Function LookupText398() As String
            Return NameOf(LookupText398)
        End Function
        Friend Shared Function LookupText399() As String
            Return NameOf(LookupText399)
        End Function
        Friend Shared Function LookupText400() As String
            Return NameOf(LookupText400)
        End Function
        Friend Shared Function LookupText401() As String
            Return NameOf(LookupText401)
        End Function
        Friend Shared Function LookupText402() As String
            Return NameOf(LookupText402)
        End Function
        Friend Shared Function LookupText403() As String
            Return NameOf(LookupText403)
        End Function
        Friend Shared Function LookupText404() As String
            Return NameOf(LookupText404)
        End Function
        Friend Shared Function LookupText405() As String
            Return NameOf(LookupText405)
        End Function
        Friend Shared Function LookupText406() As String
            Return NameOf(LookupText406)
        End Function
        Friend Shared Function LookupText407() As String
            Return NameOf(LookupText407)
        End Function
        Friend Shared Function LookupText408() As String
            Return NameOf(LookupText408)
        End Function
        Friend Shared Function LookupText409() As String
            Return NameOf(LookupText409)
        End Function
        Friend Shared Function LookupText410() As String
            Return NameOf(LookupText410)
        End Function
        Friend Shared Function LookupText411() As String
            Return NameOf(LookupText411)
        End Function
        Friend Shared Function LookupText412() As String
            Return NameOf(LookupText412)
        End Function
        Friend Shared Function LookupText413() As String
            Return NameOf(LookupText413)
        End Function
        Friend Shared Function LookupText414() As String
            Return NameOf(LookupText414)
        End Function
        Friend Shared Function LookupText415() As String
            Return NameOf(LookupText415)
        End Function
        Friend Shared Function LookupText416() As String
            Return NameOf(LookupText416)
        End Function
        Friend Shared Function LookupText417() As String
            Return NameOf(LookupText417)
        End Function
        Friend Shared Function LookupText418() As String
            Return NameOf(LookupText418)
        End Function
        Friend Shared Function LookupText419() As String
            Return NameOf(LookupText419)
        End Function
        Friend Shared Function LookupText420() As String
            Return NameOf(LookupText420)
        End Function
        Friend Shared Function LookupText421() As String
            Return NameOf(LookupText421)
        End Function
        Friend Shared Function LookupText422() As String
            Return NameOf(LookupText422)
        End Function
        Friend Shared Function LookupText423() As String
            Return NameOf(LookupText423)
        End Function
        Friend Shared Function LookupText424() As String
            Return NameOf(LookupText424)
        End Function
        Friend Shared Function LookupText425() As String
            Return NameOf(LookupText425)
        End Function
        Friend Shared Function LookupText426() As String
            Return NameOf(LookupText426)
        End Function
        Friend Shared Function LookupText427() As String
            Return NameOf(LookupText427)
        End Function
        Friend Shared Function LookupText428() As String
            Return NameOf(LookupText428)
        End Function
        Friend Shared Function LookupText429() As String
            Return NameOf(LookupText429)
        End Function
        Friend Shared Function LookupText430() As String
            Return NameOf(LookupText430)
        End Function
        Friend Shared Function LookupText431() As String
            Return NameOf(LookupText431)
        End Function
        Friend Shared Function LookupText432() As String
            Return NameOf(LookupText432)
        End Function
        Friend Shared Function LookupText433() As String
            Return NameOf(LookupText433)
        End Function
        Friend Shared Function LookupText434() As String
            Return NameOf(LookupText434)
        End Function
        Friend Shared Function LookupText435() As String
            Return NameOf(LookupText435)
        End Function
        Friend Shared Function LookupText436() As String
            Return NameOf(LookupText436)
        End Function
        Friend Shared Function LookupText437() As String
            Return NameOf(LookupText437)
        End Function
        Friend Shared Function LookupText438() As String
            Return NameOf(LookupText438)
        End Function
        Friend Shared Function LookupText439() As String
            Return NameOf(LookupText439)
        End Function
        Friend Shared Function LookupText440() As String
            Return NameOf(LookupText440)
        End Function
        Friend Shared Function LookupText441() As String
            Return NameOf(LookupText441)
        End Function
        Friend Shared Function LookupText442() As String
            Return NameOf(LookupText442)
        End Function
        Friend Shared Function LookupText443() As String
            Return NameOf(LookupText443)
        End Function
        Friend Shared Function LookupText444() As String
            Return NameOf(LookupText444)
        End Function
        Friend Shared Function LookupText445() As String
            Return NameOf(LookupText445)
        End Function
        Friend Shared Function LookupText446() As String
            Return NameOf(LookupText446)
        End Function
        Friend Shared Function LookupText447() As String
            Return NameOf(LookupText447)
        End Function
        Friend Shared Function LookupText448() As String
            Return NameOf(LookupText448)
        End Function
        Friend Shared Function LookupText449() As String
            Return NameOf(LookupText449)
        End Function
        Friend Shared Function LookupText450() As String
            Return NameOf(LookupText450)
        End Function
        Friend Shared Function LookupText451() As String
            Return NameOf(LookupText451)
        End Function
        Friend Shared Function LookupText452() As String
            Return NameOf(LookupText452)
        End Function
        Friend Shared Function LookupText453() As String
            Return NameOf(LookupText453)
        End Function
        Friend Shared Function LookupText454() As String
            Return NameOf(LookupText454)
        End Function
        Friend Shared Function LookupText455() As String
            Return NameOf(LookupText455)
        End Function
        Friend Shared Function LookupText456() As String
            Return NameOf(LookupText456)
        End Function
        Friend Shared Function LookupText457() As String
            Return NameOf(LookupText457)
        End Function
        Friend Shared Function LookupText458() As String
            Return NameOf(LookupText458)
        End Function
        Friend Shared Function LookupText459() As String
            Return NameOf(LookupText459)
        End Function
        Friend Shared Function LookupText460() As String
            Return NameOf(LookupText460)
        End Function
        Friend Shared Function LookupText461() As String
            Return NameOf(LookupText461)
        End Function
        Friend Shared Function LookupText462() As String
            Return NameOf(LookupText462)
        End Function
        Friend Shared Function LookupText463() As String
            Return NameOf(LookupText463)
        End Function
        Friend Shared Function LookupText464() As String
            Return NameOf(LookupText464)
        End Function
        Friend Shared Function LookupText465() As String
            Return NameOf(LookupText465)
        End Function
        Friend Shared Function LookupText466() As String
            Return NameOf(LookupText466)
        End Function
        Friend Shared Function LookupText467() As String
            Return NameOf(LookupText467)
        End Function
        Friend Shared Function LookupText468() As String
            Return NameOf(LookupText468)
        End Function
        Friend Shared Function LookupText469() As String
            Return NameOf(LookupText469)
        End Function
        Friend Shared Function LookupText470() As String
            Return NameOf(LookupText470)
        End Function
        Friend Shared Function LookupText471() As String
            Return NameOf(LookupText471)
        End Function
        Friend Shared Function LookupText472() As String
            Return NameOf(LookupText472)
        End Function
        Friend Shared Function LookupText473() As String
            Return NameOf(LookupText473)
        End Function
        Friend Shared Function LookupText474() As String
            Return NameOf(LookupText474)
        End Function
        Friend Shared Function LookupText475() As String
            Return NameOf(LookupText475)
        End Function
        Friend Shared Function LookupText476() As String
            Return NameOf(LookupText476)
        End Function
        Friend Shared Function LookupText477() As String
            Return NameOf(LookupText477)
        End Function
        Friend Shared Function LookupText478() As String
            Return NameOf(LookupText478)
        End Function
        Friend Shared Function LookupText479() As String
            Return NameOf(LookupText479)
        End Function
        Friend Shared Function LookupText480() As String
            Return NameOf(LookupText480)
        End Function
        Friend Shared Function LookupText481() As String
            Return NameOf(LookupText481)
        End Function
        Friend Shared Function LookupText482() As String
            Return NameOf(LookupText482)
        End Function
        Friend Shared Function LookupText483() As String
            Return NameOf(LookupText483)
        End Function
        Friend Shared Function LookupText484() As String
            Return NameOf(LookupText484)
        End Function
        Friend Shared Function LookupText485() As String
            Return NameOf(LookupText485)
        End Function
        Friend Shared Function LookupText486() As String
            Return NameOf(LookupText486)
        End Function
        Friend Shared Function LookupText487() As String
            Return NameOf(LookupText487)
        End Function
        Friend Shared Function LookupText488() As String
            Return NameOf(LookupText488)
        End Function
        Friend Shared Function LookupText489() As String
            Return NameOf(LookupText489)
        End Function
        Friend Shared Function LookupText490() As String
            Return NameOf(LookupText490)
        End Function
        Friend Shared Function LookupText491() As String
            Return NameOf(LookupText491)
        End Function
        Friend Shared Function LookupText492() As String
            Return NameOf(LookupText492)
        End Function
        Friend Shared Function LookupText493() As String
            Return NameOf(LookupText493)
        End Function
        Friend Shared Function LookupText494() As String
            Return NameOf(LookupText494)
        End Function
        Friend Shared Function LookupText495() As String
            Return NameOf(LookupText495)
        End Function
        Friend Shared Function LookupText496() As String
            Return NameOf(LookupText496)
        End Function
        Friend Shared Function LookupText497() As String
            Return NameOf(LookupText497)
        End Function
        Friend Shared Function LookupText498() As String
            Return NameOf(LookupText498)
        End Function
        Friend Shared Function LookupText499() As String
            Return NameOf(LookupText499)
        End Function
        Friend Shared Function LookupText500() As String
            Return NameOf(LookupText500)
        End Function
        Friend Shared Function LookupText501() As String
            Return NameOf(LookupText501)
        End Function
        Friend Shared Function LookupText502() As String
            Return NameOf(LookupText502)
        End Function
        Friend Shared Function LookupText503() As String
            Return NameOf(LookupText503)
        End Function
        Friend Shared Function LookupText504() As String
            Return NameOf(LookupText504)
        End Function
        Friend Shared Function LookupText505() As String
            Return NameOf(LookupText505)
        End Function
        Friend Shared Function LookupText506() As String
            Return NameOf(LookupText506)
        End Function
        Friend Shared Function LookupText507() As String
            Return NameOf(LookupText507)
        End Function
        Friend Shared Function LookupText508() As String
            Return NameOf(LookupText508)
        End Function
        Friend Shared Function LookupText509() As String
            Return NameOf(LookupText509)
        End Function
        Friend Shared Function LookupText510() As String
            Return NameOf(LookupText510)
        End Function
        Friend Shared Function LookupText511() As String
            Return NameOf(LookupText511)
        End Function
        Friend Shared Function LookupText512() As String
            Return NameOf(LookupText512)
        End Function
        Friend Shared Function LookupText513() As String
            Return NameOf(LookupText513)
        End Function
        Friend Shared Function LookupText514() As String
            Return NameOf(LookupText514)
        End Function
        Friend Shared Function LookupText515() As String
            Return NameOf(LookupText515)
        End Function
        Friend Shared Function LookupText516() As String
            Return NameOf(LookupText516)
        End Function
        Friend Shared Function LookupText517() As String
            Return NameOf(LookupText517)
        End Function
        Friend Shared Function LookupText518() As String
            Return NameOf(LookupText518)
        End Function
        Friend Shared Function LookupText519() As String
            Return NameOf(LookupText519)
        End Function
        Friend Shared Function LookupText520() As String
            Return NameOf(LookupText520)
        End Function
        Friend Shared Function LookupText521() As String
            Return NameOf(LookupText521)
        End Function
        Friend Shared Function LookupText522() As String
            Return NameOf(LookupText522)
        End Function
        Friend Shared Function LookupText523() As String
            Return NameOf(LookupText523)
        End Function
        Friend Shared Function LookupText524() As String
            Return NameOf(LookupText524)
        End Function
        Friend Shared Function LookupText525() As String
            Return NameOf(LookupText525)
        End Function
        Friend Shared Function LookupText526() As String
            Return NameOf(LookupText526)
        End Function
        Friend Shared Function LookupText527() As String
            Return NameOf(LookupText527)
        End Function
        Friend Shared Function LookupText528() As String
            Return NameOf(LookupText528)
        End Function
        Friend Shared Function LookupText529() As String
            Return NameOf(LookupText529)
        End Function
        Friend Shared Function LookupText530() As String
            Return NameOf(LookupText530)
        End Function
        Friend Shared Function LookupText531() As String
            Return NameOf(LookupText531)
        End Function
        Friend Shared Function LookupText532() As String
            Return NameOf(LookupText532)
        End Function
        Friend Shared Function LookupText533() As String
            Return NameOf(LookupText533)
        End Function
        Friend Shared Function LookupText534() As String
            Return NameOf(LookupText534)
        End Function
        Friend Shared Function LookupText535() As String
            Return NameOf(LookupText535)
        End Function
        Friend Shared Function LookupText536() As String
            Return NameOf(LookupText536)
        End Function
        Friend Shared Function LookupText537() As String
            Return NameOf(LookupText537)
        End Function
        Friend Shared Function LookupText538() As String
            Return NameOf(LookupText538)
        End Function
        Friend Shared Function LookupText539() As String
            Return NameOf(LookupText539)
        End Function
        Friend Shared Function LookupText540() As String
            Return NameOf(LookupText540)
        End Function
        Friend Shared Function LookupText541() As String
            Return NameOf(LookupText541)
        End Function
        Friend Shared Function LookupText542() As String
            Return NameOf(LookupText542)
        End Function
        Friend Shared Function LookupText543() As String
            Return NameOf(LookupText543)
        End Function
        Friend Shared Function LookupText544() As String
            Return NameOf(LookupText544)
        End Function
        Friend Shared Function LookupText545() As String
            Return NameOf(LookupText545)
        End Function
        Friend Shared Function LookupText546() As String
            Return NameOf(LookupText546)
        End Function
        Friend Shared Function LookupText547() As String
            Return NameOf(LookupText547)
        End Function
        Friend Shared Function LookupText548() As String
            Return NameOf(LookupText548)
        End Function
        Friend Shared Function LookupText549() As String
            Return NameOf(LookupText549)
        End Function
        Friend Shared Function LookupText550() As String
            Return NameOf(LookupText550)
        End Function
        Friend Shared Function LookupText551() As String
            Return NameOf(LookupText551)
        End Function
        Friend Shared Function LookupText552() As String
            Return NameOf(LookupText552)
        End Function
        Friend Shared Function LookupText553() As String
            Return NameOf(LookupText553)
        End Function
        Friend Shared Function LookupText554() As String
            Return NameOf(LookupText554)
        End Function
        Friend Shared Function LookupText555() As String
            Return NameOf(LookupText555)
        End Function
        Friend Shared Function LookupText556() As String
            Return NameOf(LookupText556)
        End Function
        Friend Shared Function LookupText557() As String
            Return NameOf(LookupText557)
        End Function
        Friend Shared Function LookupText558() As String
            Return NameOf(LookupText558)
        End Function
        Friend Shared Function LookupText559() As String
            Return NameOf(LookupText559)
        End Function
        Friend Shared Function LookupText560() As String
            Return NameOf(LookupText560)
        End Function
        Friend Shared Function LookupText561() As String
            Return NameOf(LookupText561)
        End Function
        Friend Shared Function LookupText562() As String
            Return NameOf(LookupText562)
        End Function
        Friend Shared Function LookupText563() As String
            Return NameOf(LookupText563)
        End Function
        Friend Shared Function LookupText564() As String
            Return NameOf(LookupText564)
        End Function
        Friend Shared Function LookupText565() As String
            Return NameOf(LookupText565)
        End Function
        Friend Shared Function LookupText566() As String
            Return NameOf(LookupText566)
        End Function
        Friend Shared Function LookupText567() As String
            Return NameOf(LookupText567)
        End Function
        Friend Shared Function LookupText568() As String
            Return NameOf(LookupText568)
        End Function
        Friend Shared Function LookupText569() As String
            Return NameOf(LookupText569)
        End Function
        Friend Shared Function LookupText570() As String
            Return NameOf(LookupText570)
        End Function
        Friend Shared Function LookupText571() As String
            Return NameOf(LookupText571)
        End Function
        Friend Shared Function LookupText572() As String
            Return NameOf(LookupText572)
        End Function
        Friend Shared Function LookupText573() As String
            Return NameOf(LookupText573)
        End Function
        Friend Shared Function LookupText574() As String
            Return NameOf(LookupText574)
        End Function
        Friend Shared Function LookupText575() As String
            Return NameOf(LookupText575)
        End Function
        Friend Shared Function LookupText576() As String
            Return NameOf(LookupText576)
        End Function
        Friend Shared Function LookupText577() As String
            Return NameOf(LookupText577)
        End Function
        Friend Shared Function LookupText578() As String
            Return NameOf(LookupText578)
        End Function
        Friend Shared Function LookupText579() As String
            Return NameOf(LookupText579)
        End Function
        Friend Shared Function LookupText580() As String
            Return NameOf(LookupText580)
        End Function
        Friend Shared Function LookupText581() As String
            Return NameOf(LookupText581)
        End Function
        Friend Shared Function LookupText582() As String
            Return NameOf(LookupText582)
        End Function
        Friend Shared Function LookupText583() As String
            Return NameOf(LookupText583)
        End Function
        Friend Shared Function LookupText584() As String
            Return NameOf(LookupText584)
        End Function
        Friend Shared Function LookupText585() As String
            Return NameOf(LookupText585)
        End Function
        Friend Shared Function LookupText586() As String
            Return NameOf(LookupText586)
        End Function
        Friend Shared Function LookupText587() As String
            Return NameOf(LookupText587)
        End Function
        Friend Shared Function LookupText588() As String
            Return NameOf(LookupText588)
        End Function
        Friend Shared Function LookupText589() As String
            Return NameOf(LookupText589)
        End Function
        Friend Shared Function LookupText590() As String
            Return NameOf(LookupText590)
        End Function
        Friend Shared Function LookupText591() As String
            Return NameOf(LookupText591)
        End Function
        Friend Shared Function LookupText592() As String
            Return NameOf(LookupText592)
        End Function
        Friend Shared Function LookupText593() As String
            Return NameOf(LookupText593)
        End Function
        Friend Shared Function LookupText594() As String
            Return NameOf(LookupText594)
        End Function
        Friend Shared Function LookupText595() As String
            Return NameOf(LookupText595)
        End Function
        Friend Shared Function LookupText596() As String
            Return NameOf(LookupText596)
        End Function
        Friend Shared Function LookupText597() As String
            Return NameOf(LookupText597)
        End Function
        Friend Shared Function LookupText598() As String
            Return NameOf(LookupText598)
        End Function
        Friend Shared Function LookupText599() As String
            Return NameOf(LookupText599)
        End Function
        Friend Shared Function LookupText600() As String
            Return NameOf(LookupText600)
        End Function
        Friend Shared Function LookupText601() As String
            Return NameOf(LookupText601)
        End Function
        Friend Shared Function LookupText602() As String
            Return NameOf(LookupText602)
        End Function
        Friend Shared Function LookupText603() As String
            Return NameOf(LookupText603)
        End Function
        Friend Shared Function LookupText604() As String
            Return NameOf(LookupText604)
        End Function
        Friend Shared Function LookupText605() As String
            Return NameOf(LookupText605)
        End Function
        Friend Shared Function LookupText606() As String
            Return NameOf(LookupText606)
        End Function
        Friend Shared Function LookupText607() As String
            Return NameOf(LookupText607)
        End Function
        Friend Shared Function LookupText608() As String
            Return NameOf(LookupText608)
        End Function
        Friend Shared Function LookupText609() As String
            Return NameOf(LookupText609)
        End Function
        Friend Shared Function LookupText610() As String
            Return NameOf(LookupText610)
        End Function
        Friend Shared Function LookupText611() As String
            Return NameOf(LookupText611)
        End Function
        Friend Shared Function LookupText612() As String
            Return NameOf(LookupText612)
        End Function
        Friend Shared Function LookupText613() As String
            Return NameOf(LookupText613)
        End Function
        Friend Shared Function LookupText614() As String
            Return NameOf(LookupText614)
        End Function
        Friend Shared Function LookupText615() As String
            Return NameOf(LookupText615)
        End Function
        Friend Shared Function LookupText616() As String
            Return NameOf(LookupText616)
        End Function
        Friend Shared Function LookupText617() As String
            Return NameOf(LookupText617)
        End Function
        Friend Shared Function LookupText618() As String
            Return NameOf(LookupText618)
        End Function
        Friend Shared Function LookupText619() As String
            Return NameOf(LookupText619)
        End Function
        Friend Shared Function LookupText620() As String
            Return NameOf(LookupText620)
        End Function
        Friend Shared Function LookupText621() As String
            Return NameOf(LookupText621)
        End Function
        Friend Shared Function LookupText622() As String
            Return NameOf(LookupText622)
        End Function
        Friend Shared Function LookupText623() As String
            Return NameOf(LookupText623)
        End Function
        Friend Shared Function LookupText624() As String
            Return NameOf(LookupText624)
        End Function
        Friend Shared Function LookupText625() As String
            Return NameOf(LookupText625)
        End Function
        Friend Shared Function LookupText626() As String
            Return NameOf(LookupText626)
        End Function
        Friend Shared Function LookupText627() As String
            Return NameOf(LookupText627)
        End Function
        Friend Shared Function LookupText628() As String
            Return NameOf(LookupText628)
        End Function
        Friend Shared Function LookupText629() As String
            Return NameOf(LookupText629)
        End Function
        Friend Shared Function LookupText630() As String
            Return NameOf(LookupText630)
        End Function
        Friend Shared Function LookupText631() As String
            Return NameOf(LookupText631)
        End Function
        Friend Shared Function LookupText632() As String
            Return NameOf(LookupText632)
        End Function
        Friend Shared Function LookupText633() As String
            Return NameOf(LookupText633)
        End Function
        Friend Shared Function LookupText634() As String
            Return NameOf(LookupText634)
        End Function
        Friend Shared Function LookupText635() As String
            Return NameOf(LookupText635)
        End Function
        Friend Shared Function LookupText636() As String
            Return NameOf(LookupText636)
        End Function
        Friend Shared Function LookupText637() As String
            Return NameOf(LookupText637)
        End Function
        Friend Shared Function LookupText638() As String
            Return NameOf(LookupText638)
        End Function
        Friend Shared Function LookupText639() As String
            Return NameOf(LookupText639)
        End Function
        Friend Shared Function LookupText640() As String
            Return NameOf(LookupText640)
        End Function
        Friend Shared Function LookupText641() As String
            Return NameOf(LookupText641)
        End Function
        Friend Shared Function LookupText642() As String
            Return NameOf(LookupText642)
        End Function
        Friend Shared Function LookupText643() As String
            Return NameOf(LookupText643)
        End Function
        Friend Shared Function LookupText644() As String
            Return NameOf(LookupText644)
        End Function
        Friend Shared Function LookupText645() As String
            Return NameOf(LookupText645)
        End Function
        Friend Shared Function LookupText646() As String
            Return NameOf(LookupText646)
        End Function
        Friend Shared Function LookupText647() As String
            Return NameOf(LookupText647)
        End Function
        Friend Shared Function LookupText648() As String
            Return NameOf(LookupText648)
        End Function
        Friend Shared Function LookupText649() As String
            Return NameOf(LookupText649)
        End Function
        Friend Shared Function LookupText650() As String
            Return NameOf(LookupText650)
        End Function
        Friend Shared Function LookupText651() As String
            Return NameOf(LookupText651)
        End Function
        Friend Shared Function LookupText652() As String
            Return NameOf(LookupText652)
        End Function
        Friend Shared Function LookupText653() As String
            Return NameOf(LookupText653)
        End Function
        Friend Shared Function LookupText654() As String
            Return NameOf(LookupText654)
        End Function
        Friend Shared Function LookupText655() As String
            Return NameOf(LookupText655)
        End Function
        Friend Shared Function LookupText656() As String
            Return NameOf(LookupText656)
        End Function
        Friend Shared Function LookupText657() As String
            Return NameOf(LookupText657)
        End Function
        Friend Shared Function LookupText658() As String
            Return NameOf(LookupText658)
        End Function
        Friend Shared Function LookupText659() As String
            Return NameOf(LookupText659)
        End Function
        Friend Shared Function LookupText660() As String
            Return NameOf(LookupText660)
        End Function
        Friend Shared Function LookupText661() As String
            Return NameOf(LookupText661)
        End Function
        Friend Shared Function LookupText662() As String
            Return NameOf(LookupText662)
        End Function
        Friend Shared Function LookupText663() As String
            Return NameOf(LookupText663)
        End Function
        Friend Shared Function LookupText664() As String
            Return NameOf(LookupText664)
        End Function
        Friend Shared Function LookupText665() As String
            Return NameOf(LookupText665)
        End Function
        Friend Shared Function LookupText666() As String
            Return NameOf(LookupText666)
        End Function
        Friend Shared Function LookupText667() As String
            Return NameOf(LookupText667)
        End Function
        Friend Shared Function LookupText668() As String
            Return NameOf(LookupText668)
        End Function
        Friend Shared Function LookupText669() As String
            Return NameOf(LookupText669)
        End Function
        Friend Shared Function LookupText670() As String
            Return NameOf(LookupText670)
        End Function
        Friend Shared Function LookupText671() As String
            Return NameOf(LookupText671)
        End Function
        Friend Shared Function LookupText672() As String
            Return NameOf(LookupText672)
        End Function
        Friend Shared Function LookupText673() As String
            Return NameOf(LookupText673)
        End Function
        Friend Shared Function LookupText674() As String
            Return NameOf(LookupText674)
        End Function
        Friend Shared Function LookupText675() As String
            Return NameOf(LookupText675)
        End Function
        Friend Shared Function LookupText676() As String
            Return NameOf(LookupText676)
        End Function
        Friend Shared Function LookupText677() As String
            Return NameOf(LookupText677)
        End Function
        Friend Shared Function LookupText678() As String
            Return NameOf(LookupText678)
        End Function
        Friend Shared Function LookupText679() As String
            Return NameOf(LookupText679)
        End Function
        Friend Shared Function LookupText680() As String
            Return NameOf(LookupText680)
        End Function
        Friend Shared Function LookupText681() As String
            Return NameOf(LookupText681)
        End Function
        Friend Shared Function LookupText682() As String
            Return NameOf(LookupText682)
        End Function
        Friend Shared Function LookupText683() As String
            Return NameOf(LookupText683)
        End Function
        Friend Shared Function LookupText684() As String
            Return NameOf(LookupText684)
        End Function
        Friend Shared Function LookupText685() As String
            Return NameOf(LookupText685)
        End Function
        Friend Shared Function LookupText686() As String
            Return NameOf(LookupText686)
        End Function
        Friend Shared Function LookupText687() As String
            Return NameOf(LookupText687)
        End Function
        Friend Shared Function LookupText688() As String
            Return NameOf(LookupText688)
        End Function
        Friend Shared Function LookupText689() As String
            Return NameOf(LookupText689)
        End Function
        Friend Shared Function LookupText690() As String
            Return NameOf(LookupText690)
        End Function
        Friend Shared Function LookupText691() As String
            Return NameOf(LookupText691)
        End Function
        Friend Shared Function LookupText692() As String
            Return NameOf(LookupText692)
        End Function
        Friend Shared Function LookupText693() As String
            Return NameOf(LookupText693)
        End Function
        Friend Shared Function LookupText694() As String
            Return NameOf(LookupText694)
        End Function
        Friend Shared Function LookupText695() As String
            Return NameOf(LookupText695)
        End Function
        Friend Shared Function LookupText696() As String
            Return NameOf(LookupText696)
        End Function
        Friend Shared Function LookupText697() As String
            Return NameOf(LookupText697)
        End Function
        Friend Shared Function LookupText698() As String
            Return NameOf(LookupText698)
        End Function
        Friend Shared Function LookupText699() As String
            Return NameOf(LookupText699)
        End Function
        Friend Shared Function LookupText700() As String
            Return NameOf(LookupText700)
        End Function
        Friend Shared Function LookupText701() As String
            Return NameOf(LookupText701)
        End Function
        Friend Shared Function LookupText702() As String
            Return NameOf(LookupText702)
        End Function
        Friend Shared Function LookupText703() As String
            Return NameOf(LookupText703)
        End Function
        Friend Shared Function LookupText704() As String
            Return NameOf(LookupText704)
        End Function
        Friend Shared Function LookupText705() As String
            Return NameOf(LookupText705)
        End Function
        Friend Shared Function LookupText706() As String
            Return NameOf(LookupText706)
        End Function
        Friend Shared Function LookupText707() As String
            Return NameOf(LookupText707)
        End Function
        Friend Shared Function LookupText744() As String
            Return NameOf(LookupText744)
        End Function
        Friend Shared Function LookupText745() As String
            Return NameOf(LookupText745)
        End Function
        Friend Shared Function LookupText746() As String
            Return NameOf(LookupText746)
        End Function
        Friend Shared Function LookupText747() As String
            Return NameOf(LookupText747)
        End Function
        Friend Shared Function LookupText748() As String
            Return NameOf(LookupText748)
        End Function
        Friend Shared Function LookupText749() As String
            Return NameOf(LookupText749)
        End Function
        Friend Shared Function LookupText750() As String
            Return NameOf(LookupText750)
        End Function
        Friend Shared Function LookupText751() As String
            Return NameOf(LookupText751)
        End Function
        Friend Shared Function LookupText752() As String
            Return NameOf(LookupText752)
        End Function
        Friend Shared Function LookupText753() As String
            Return NameOf(LookupText753)
        End Function
        Friend Shared Function LookupText754() As String
            Return NameOf(LookupText754)
        End Function
        Friend Shared Function LookupText755() As String
            Return NameOf(LookupText755)
        End Function
        Friend Shared Function LookupText756() As String
            Return NameOf(LookupText756)
        End Function
        Friend Shared Function LookupText757() As String
            Return NameOf(LookupText757)
        End Function
        Friend Shared Function LookupText758() As String
            Return NameOf(LookupText758)
        End Function
        Friend Shared Function LookupText759() As String
            Return NameOf(LookupText759)
        End Function
        Friend Shared Function LookupText760() As String
            Return NameOf(LookupText760)
        End Function
        Friend Shared Function LookupText761() As String
            Return NameOf(LookupText761)
        End Function
        Friend Shared Function LookupText762() As String
            Return NameOf(LookupText762)
        End Function
        Friend Shared Function LookupText763() As String
            Return NameOf(LookupText763)
        End Function
        Friend Shared Function LookupText764() As String
            Return NameOf(LookupText764)
        End Function
        Friend Shared Function LookupText765() As String
            Return NameOf(LookupText765)
        End Function
        Friend Shared Function LookupText766() As String
            Return NameOf(LookupText766)
        End Function
        Friend Shared Function LookupText767() As String
            Return NameOf(LookupText767)
        End Function
        Friend Shared Function LookupText768() As String
            Return NameOf(LookupText768)
        End Function
        Friend Shared Function LookupText769() As String
            Return NameOf(LookupText769)
        End Function
        Friend Shared Function LookupText770() As String
            Return NameOf(LookupText770)
        End Function
        Friend Shared Function LookupText771() As String
            Return NameOf(LookupText771)
        End Function
        Friend Shared Function LookupText772() As String
            Return NameOf(LookupText772)
        End Function
        Friend Shared Function LookupText773() As String
            Return NameOf(LookupText773)
        End Function
        Friend Shared Function LookupText774() As String
            Return NameOf(LookupText774)
        End Function
        Friend Shared Function LookupText775() As String
            Return NameOf(LookupText775)
        End Function
        Friend Shared Function LookupText776() As String
            Return NameOf(LookupText776)
        End Function
        Friend Shared Function LookupText777() As String
            Return NameOf(LookupText777)
        End Function
        Friend Shared Function LookupText778() As String
            Return NameOf(LookupText778)
        End Function
        Friend Shared Function LookupText779() As String
            Return NameOf(LookupText779)
        End Function
        Friend Shared Function LookupText780() As String
            Return NameOf(LookupText780)
        End Function
        Friend Shared Function LookupText781() As String
            Return NameOf(LookupText781)
        End Function
        Friend Shared Function LookupText782() As String
            Return NameOf(LookupText782)
        End Function
        Friend Shared Function LookupText783() As String
            Return NameOf(LookupText783)
        End Function
        Friend Shared Function LookupText784() As String
            Return NameOf(LookupText784)
        End Function
        Friend Shared Function LookupText785() As String
            Return NameOf(LookupText785)
        End Function
        Friend Shared Function LookupText786() As String
            Return NameOf(LookupText786)
        End Function
        Friend Shared Function LookupText787() As String
            Return NameOf(LookupText787)
        End Function
        Friend Shared Function LookupText788() As String
            Return NameOf(LookupText788)
        End Function
        Friend Shared Function LookupText789() As String
            Return NameOf(LookupText789)
        End Function
        Friend Shared Function LookupText790() As String
            Return NameOf(LookupText790)
        End Function
        Friend Shared Function LookupText791() As String
            Return NameOf(LookupText791)
        End Function
        Friend Shared Function LookupText792() As String
            Return NameOf(LookupText792)
        End Function
        Friend Shared Function LookupText793() As String
            Return NameOf(LookupText793)
        End Function
        Friend Shared Function LookupText794() As String
            Return NameOf(LookupText794)
        End Function
        Friend Shared Function LookupText795() As String
            Return NameOf(LookupText795)
        End Function
        Friend Shared Function LookupText796() As String
            Return NameOf(LookupText796)
        End Function
        Friend Shared Function LookupText797() As String
            Return NameOf(LookupText797)
        End Function
        Friend Shared Function LookupText798() As String
            Return NameOf(LookupText798)
        End Function
        Friend Shared Function LookupText799() As String
            Return NameOf(LookupText799)
        End Function
        Friend Shared Function LookupText800() As String
            Return NameOf(LookupText800)
        End Function
        Friend Shared Function LookupText801() As String
            Return NameOf(LookupText801)
        End Function
        Friend Shared Function LookupText802() As String
            Return NameOf(LookupText802)
        End Function
        Friend Shared Function LookupText803() As String
            Return NameOf(LookupText803)
        End Function
        Friend Shared Function LookupText804() As String
            Return NameOf(LookupText804)
        End Function
        Friend Shared Function LookupText805() As String
            Return NameOf(LookupText805)
        End Function
        Friend Shared Function LookupText806() As String
            Return NameOf(LookupText806)
        End Function
        Friend Shared Function LookupText807() As String
            Return NameOf(LookupText807)
        End Function
        Friend Shared Function LookupText808() As String
            Return NameOf(LookupText808)
        End Function
        Friend Shared Function LookupTextDefault() As String
            Return NameOf(LookupTextDefault)
        End Function
        Friend Shared Function LookupTextPageCount() As String
            Return NameOf(LookupTextPageCount)
        End Function
        Friend Shared Function PropertySetStorageIid() As String
            Return NameOf(PropertySetStorageIid)
        End Function
        Friend Shared Function Ή() As String
            Return NameOf(Ή)
        End Function
        Friend Shared Function Η() As String
            Return NameOf(Η)
        End Function
        Friend Shared Function Θ() As String
            Return NameOf(Θ)
        End Function
        Friend Shared Function Ι() As String
            Return NameOf(Ι)
        End Function
        Friend Shared Function Κ() As String
            Return NameOf(Κ)
        End Function
        Friend Shared Function Λ() As String
            Return NameOf(Λ)
        End Function
        Friend Shared Function Μ() As String
            Return NameOf(Μ)
        End Function
        Friend Shared Function Ξ() As String
            Return NameOf(Ξ)
        End Function
        Friend Shared Function Ο() As String
            Return NameOf(Ο)
        End Function
        Friend Shared Function Π() As String
            Return NameOf(Π)
        End Function
        Friend Shared Function Σ() As String
            Return NameOf(Σ)
        End Function
        Friend Shared Function Τ() As String
            Return NameOf(Τ)
        End Function
        Friend Shared Function Υ() As String
            Return NameOf(Υ)
        End Function
        Friend Shared Function Φ() As String
            Return NameOf(Φ)
        End Function
        Friend Shared Function Χ() As String
            Return NameOf(Χ)
        End Function
        Friend Shared Function Ψ() As String
            Return NameOf(Ψ)
        End Function
        Friend Shared Function Ω() As String
            Return NameOf(Ω)
        End Function
        Friend Shared Function Ϊ() As String
            Return NameOf(Ϊ)
        End Function
        Friend Shared Function Ϋ() As String
            Return NameOf(Ϋ)
        End Function
        Friend Shared Function ά() As String
            Return NameOf(ά)
        End Function
        Friend Shared Function έ() As String
            Return NameOf(έ)
        End Function
        Friend Shared Function ί() As String
            Return NameOf(ί)
        End Function
        Friend Shared Function ΰ() As String
            Return NameOf(ΰ)
        End Function
        Friend Shared Function ResourceBaseName() As String
            Return NameOf(ResourceBaseName)
        End Function
    End Class
End Namespace
