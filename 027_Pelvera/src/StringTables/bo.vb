' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace Pelvera.Dockit.UIManagement.Dialogs
    Public NotInheritable Class bo
        Public Shared Function [aao](ParamArray args As Object()) As String
            Return NameOf([aao])
        End Function
        Public Shared Function [acc](ParamArray args As Object()) As String
            Return NameOf([acc])
        End Function
        Public Shared Function [ace](ParamArray args As Object()) As String
            Return NameOf([ace])
        End Function
        Public Shared Function [adi](ParamArray args As Object()) As String
            Return NameOf([adi])
        End Function
        Public Shared Function [ail](ParamArray args As Object()) As String
            Return NameOf([ail])
        End Function
        Public Shared Function [ain](ParamArray args As Object()) As String
            Return NameOf([ain])
        End Function
        Public Shared Function [aix](ParamArray args As Object()) As String
            Return NameOf([aix])
        End Function
        Public Shared Function [ajx](ParamArray args As Object()) As String
            Return NameOf([ajx])
        End Function
        Public Shared Function [akl](ParamArray args As Object()) As String
            Return NameOf([akl])
        End Function
        Public Shared Function [akn](ParamArray args As Object()) As String
            Return NameOf([akn])
        End Function
        Public Shared Function [aks](ParamArray args As Object()) As String
            Return NameOf([aks])
        End Function
        Public Shared Function [akv](ParamArray args As Object()) As String
            Return NameOf([akv])
        End Function
        Public Shared Function [all](ParamArray args As Object()) As String
            Return NameOf([all])
        End Function
        Public Shared Function [alp](ParamArray args As Object()) As String
            Return NameOf([alp])
        End Function
        Public Shared Function [anc](ParamArray args As Object()) As String
            Return NameOf([anc])
        End Function
        Public Shared Function [ang](ParamArray args As Object()) As String
            Return NameOf([ang])
        End Function
        Public Shared Function [ant](ParamArray args As Object()) As String
            Return NameOf([ant])
        End Function
        Public Shared Function [aoi](ParamArray args As Object()) As String
            Return NameOf([aoi])
        End Function
        Public Shared Function [aoj](ParamArray args As Object()) As String
            Return NameOf([aoj])
        End Function
        Public Shared Function [aou](ParamArray args As Object()) As String
            Return NameOf([aou])
        End Function
        Public Shared Function [aov](ParamArray args As Object()) As String
            Return NameOf([aov])
        End Function
        Public Shared Function [aow](ParamArray args As Object()) As String
            Return NameOf([aow])
        End Function
        Public Shared Function [aoy](ParamArray args As Object()) As String
            Return NameOf([aoy])
        End Function
        Public Shared Function [apc](ParamArray args As Object()) As String
            Return NameOf([apc])
        End Function
        Public Shared Function [apd](ParamArray args As Object()) As String
            Return NameOf([apd])
        End Function
        Public Shared Function [ape](ParamArray args As Object()) As String
            Return NameOf([ape])
        End Function
        Public Shared Function [apj](ParamArray args As Object()) As String
            Return NameOf([apj])
        End Function
        Public Shared Function [aqv](ParamArray args As Object()) As String
            Return NameOf([aqv])
        End Function
        Public Shared Function [aqw](ParamArray args As Object()) As String
            Return NameOf([aqw])
        End Function
        Public Shared Function [aso](ParamArray args As Object()) As String
            Return NameOf([aso])
        End Function
        Public Shared Function [ast](ParamArray args As Object()) As String
            Return NameOf([ast])
        End Function
        Public Shared Function [asu](ParamArray args As Object()) As String
            Return NameOf([asu])
        End Function
        Public Shared Function [atm](ParamArray args As Object()) As String
            Return NameOf([atm])
        End Function
        Public Shared Function [ato](ParamArray args As Object()) As String
            Return NameOf([ato])
        End Function
        Public Shared Function [atq](ParamArray args As Object()) As String
            Return NameOf([atq])
        End Function
        Public Shared Function [att](ParamArray args As Object()) As String
            Return NameOf([att])
        End Function
        Public Shared Function [atv](ParamArray args As Object()) As String
            Return NameOf([atv])
        End Function
        Public Shared Function [atw](ParamArray args As Object()) As String
            Return NameOf([atw])
        End Function
        Public Shared Function [atx](ParamArray args As Object()) As String
            Return NameOf([atx])
        End Function
        Public Shared Function [aty](ParamArray args As Object()) As String
            Return NameOf([aty])
        End Function
        Public Shared Function [atz](ParamArray args As Object()) As String
            Return NameOf([atz])
        End Function
        Public Shared Function [aua](ParamArray args As Object()) As String
            Return NameOf([aua])
        End Function
        Public Shared Function [aub](ParamArray args As Object()) As String
            Return NameOf([aub])
        End Function
        Public Shared Function [auc](ParamArray args As Object()) As String
            Return NameOf([auc])
        End Function
        Public Shared Function [aud](ParamArray args As Object()) As String
            Return NameOf([aud])
        End Function
        Public Shared Function [aue](ParamArray args As Object()) As String
            Return NameOf([aue])
        End Function
        Public Shared Function [auf](ParamArray args As Object()) As String
            Return NameOf([auf])
        End Function
        Public Shared Function [aug](ParamArray args As Object()) As String
            Return NameOf([aug])
        End Function
        Public Shared Function [aul](ParamArray args As Object()) As String
            Return NameOf([aul])
        End Function
        Public Shared Function [bap](ParamArray args As Object()) As String
            Return NameOf([bap])
        End Function
        Public Shared Function [baq](ParamArray args As Object()) As String
            Return NameOf([baq])
        End Function
        Public Shared Function [bbf](ParamArray args As Object()) As String
            Return NameOf([bbf])
        End Function
        Public Shared Function [bdt](ParamArray args As Object()) As String
            Return NameOf([bdt])
        End Function
        Public Shared Function [bdv](ParamArray args As Object()) As String
            Return NameOf([bdv])
        End Function
        Public Shared Function [bdw](ParamArray args As Object()) As String
            Return NameOf([bdw])
        End Function
        Public Shared Function [ben](ParamArray args As Object()) As String
            Return NameOf([ben])
        End Function
        Public Shared Function [bfl](ParamArray args As Object()) As String
            Return NameOf([bfl])
        End Function
        Public Shared Function [bfr](ParamArray args As Object()) As String
            Return NameOf([bfr])
        End Function
        Public Shared Function [bgc](ParamArray args As Object()) As String
            Return NameOf([bgc])
        End Function
        Public Shared Function [bgk](ParamArray args As Object()) As String
            Return NameOf([bgk])
        End Function
        Public Shared Function [bgl](ParamArray args As Object()) As String
            Return NameOf([bgl])
        End Function
        Public Shared Function [bgm](ParamArray args As Object()) As String
            Return NameOf([bgm])
        End Function
        Public Shared Function [bgn](ParamArray args As Object()) As String
            Return NameOf([bgn])
        End Function
        Public Shared Function [bgo](ParamArray args As Object()) As String
            Return NameOf([bgo])
        End Function
        Public Shared Function [bgp](ParamArray args As Object()) As String
            Return NameOf([bgp])
        End Function
        Public Shared Function [bgq](ParamArray args As Object()) As String
            Return NameOf([bgq])
        End Function
        Public Shared Function [bgr](ParamArray args As Object()) As String
            Return NameOf([bgr])
        End Function
        Public Shared Function [bgs](ParamArray args As Object()) As String
            Return NameOf([bgs])
        End Function
        Public Shared Function [bgt](ParamArray args As Object()) As String
            Return NameOf([bgt])
        End Function
        Public Shared Function [bgu](ParamArray args As Object()) As String
            Return NameOf([bgu])
        End Function
        Public Shared Function [bgv](ParamArray args As Object()) As String
            Return NameOf([bgv])
        End Function
        Public Shared Function [bhe](ParamArray args As Object()) As String
            Return NameOf([bhe])
        End Function
        Public Shared Function [bhj](ParamArray args As Object()) As String
            Return NameOf([bhj])
        End Function
        Public Shared Function [bhn](ParamArray args As Object()) As String
            Return NameOf([bhn])
        End Function
        Public Shared Function [bhq](ParamArray args As Object()) As String
            Return NameOf([bhq])
        End Function
        Public Shared Function [bhr](ParamArray args As Object()) As String
            Return NameOf([bhr])
        End Function
        Public Shared Function [bhs](ParamArray args As Object()) As String
            Return NameOf([bhs])
        End Function
        Public Shared Function [bhu](ParamArray args As Object()) As String
            Return NameOf([bhu])
        End Function
        Public Shared Function [bhv](ParamArray args As Object()) As String
            Return NameOf([bhv])
        End Function
        Public Shared Function [bhw](ParamArray args As Object()) As String
            Return NameOf([bhw])
        End Function
        Public Shared Function [bhx](ParamArray args As Object()) As String
            Return NameOf([bhx])
        End Function
        Public Shared Function [bhy](ParamArray args As Object()) As String
            Return NameOf([bhy])
        End Function
        Public Shared Function [bhz](ParamArray args As Object()) As String
            Return NameOf([bhz])
        End Function
        Public Shared Function [bia](ParamArray args As Object()) As String
            Return NameOf([bia])
        End Function
        Public Shared Function [bib](ParamArray args As Object()) As String
            Return NameOf([bib])
        End Function
        Public Shared Function [bic](ParamArray args As Object()) As String
            Return NameOf([bic])
        End Function
        Public Shared Function [bid](ParamArray args As Object()) As String
            Return NameOf([bid])
        End Function
        Public Shared Function [bie](ParamArray args As Object()) As String
            Return NameOf([bie])
        End Function
        Public Shared Function [bif](ParamArray args As Object()) As String
            Return NameOf([bif])
        End Function
        Public Shared Function [big](ParamArray args As Object()) As String
            Return NameOf([big])
        End Function
        Public Shared Function [bih](ParamArray args As Object()) As String
            Return NameOf([bih])
        End Function
        Public Shared Function [bix](ParamArray args As Object()) As String
            Return NameOf([bix])
        End Function
        Public Shared Function [bjq](ParamArray args As Object()) As String
            Return NameOf([bjq])
        End Function
        Public Shared Function [bju](ParamArray args As Object()) As String
            Return NameOf([bju])
        End Function
        Public Shared Function [bjv](ParamArray args As Object()) As String
            Return NameOf([bjv])
        End Function
        Public Shared Function [bjw](ParamArray args As Object()) As String
            Return NameOf([bjw])
        End Function
        Public Shared Function [bjx](ParamArray args As Object()) As String
            Return NameOf([bjx])
        End Function
        Public Shared Function [bjy](ParamArray args As Object()) As String
            Return NameOf([bjy])
        End Function
        Public Shared Function [bjz](ParamArray args As Object()) As String
            Return NameOf([bjz])
        End Function
        Public Shared Function [bka](ParamArray args As Object()) As String
            Return NameOf([bka])
        End Function
        Public Shared Function [bnd](ParamArray args As Object()) As String
            Return NameOf([bnd])
        End Function
        Public Shared Function [bnf](ParamArray args As Object()) As String
            Return NameOf([bnf])
        End Function
        Public Shared Function [bnz](ParamArray args As Object()) As String
            Return NameOf([bnz])
        End Function
        Public Shared Function [brg](ParamArray args As Object()) As String
            Return NameOf([brg])
        End Function
        Public Shared Function [bsb](ParamArray args As Object()) As String
            Return NameOf([bsb])
        End Function
        Public Shared Function [bso](ParamArray args As Object()) As String
            Return NameOf([bso])
        End Function
        Public Shared Function [bst](ParamArray args As Object()) As String
            Return NameOf([bst])
        End Function
        Public Shared Function [bsy](ParamArray args As Object()) As String
            Return NameOf([bsy])
        End Function
        Public Shared Function [btd](ParamArray args As Object()) As String
            Return NameOf([btd])
        End Function
        Public Shared Function [bti](ParamArray args As Object()) As String
            Return NameOf([bti])
        End Function
        Public Shared Function [btn](ParamArray args As Object()) As String
            Return NameOf([btn])
        End Function
        Public Shared Function [btt](ParamArray args As Object()) As String
            Return NameOf([btt])
        End Function
        Public Shared Function [btz](ParamArray args As Object()) As String
            Return NameOf([btz])
        End Function
        Public Shared Function [buf](ParamArray args As Object()) As String
            Return NameOf([buf])
        End Function
        Public Shared Function [buj](ParamArray args As Object()) As String
            Return NameOf([buj])
        End Function
        Public Shared Function [buq](ParamArray args As Object()) As String
            Return NameOf([buq])
        End Function
        Public Shared Function [buw](ParamArray args As Object()) As String
            Return NameOf([buw])
        End Function
        Public Shared Function [bvc](ParamArray args As Object()) As String
            Return NameOf([bvc])
        End Function
        Public Shared Function [bvh](ParamArray args As Object()) As String
            Return NameOf([bvh])
        End Function
        Public Shared Function [bwh](ParamArray args As Object()) As String
            Return NameOf([bwh])
        End Function
        Public Shared Function [bwi](ParamArray args As Object()) As String
            Return NameOf([bwi])
        End Function
        Public Shared Function [bwj](ParamArray args As Object()) As String
            Return NameOf([bwj])
        End Function
        Public Shared Function [bwx](ParamArray args As Object()) As String
            Return NameOf([bwx])
        End Function
        Public Shared Function [bxq](ParamArray args As Object()) As String
            Return NameOf([bxq])
        End Function
        Public Shared Function [bxs](ParamArray args As Object()) As String
            Return NameOf([bxs])
        End Function
        Public Shared Function [bxt](ParamArray args As Object()) As String
            Return NameOf([bxt])
        End Function
        Public Shared Function [bxy](ParamArray args As Object()) As String
            Return NameOf([bxy])
        End Function
        Public Shared Function [bxz](ParamArray args As Object()) As String
            Return NameOf([bxz])
        End Function
        Public Shared Function [byc](ParamArray args As Object()) As String
            Return NameOf([byc])
        End Function
        Public Shared Function [byd](ParamArray args As Object()) As String
            Return NameOf([byd])
        End Function
        Public Shared Function [bye](ParamArray args As Object()) As String
            Return NameOf([bye])
        End Function
        Public Shared Function [byf](ParamArray args As Object()) As String
            Return NameOf([byf])
        End Function
        Public Shared Function [byg](ParamArray args As Object()) As String
            Return NameOf([byg])
        End Function
        Public Shared Function [byh](ParamArray args As Object()) As String
            Return NameOf([byh])
        End Function
        Public Shared Function [byi](ParamArray args As Object()) As String
            Return NameOf([byi])
        End Function
        Public Shared Function [byj](ParamArray args As Object()) As String
            Return NameOf([byj])
        End Function
        Public Shared Function [byn](ParamArray args As Object()) As String
            Return NameOf([byn])
        End Function
        Public Shared Function [byo](ParamArray args As Object()) As String
            Return NameOf([byo])
        End Function
        Public Shared Function [byq](ParamArray args As Object()) As String
            Return NameOf([byq])
        End Function
        Public Shared Function [byt](ParamArray args As Object()) As String
            Return NameOf([byt])
        End Function
        Public Shared Function [byu](ParamArray args As Object()) As String
            Return NameOf([byu])
        End Function
        Public Shared Function [byv](ParamArray args As Object()) As String
            Return NameOf([byv])
        End Function
        Public Shared Function [byw](ParamArray args As Object()) As String
            Return NameOf([byw])
        End Function
        Public Shared Function [byx](ParamArray args As Object()) As String
            Return NameOf([byx])
        End Function
        Public Shared Function [byy](ParamArray args As Object()) As String
            Return NameOf([byy])
        End Function
        Public Shared Function [byz](ParamArray args As Object()) As String
            Return NameOf([byz])
        End Function
        Public Shared Function [bza](ParamArray args As Object()) As String
            Return NameOf([bza])
        End Function
        Public Shared Function [bzb](ParamArray args As Object()) As String
            Return NameOf([bzb])
        End Function
        Public Shared Function [bzc](ParamArray args As Object()) As String
            Return NameOf([bzc])
        End Function
        Public Shared Function [bzd](ParamArray args As Object()) As String
            Return NameOf([bzd])
        End Function
        Public Shared Function [bze](ParamArray args As Object()) As String
            Return NameOf([bze])
        End Function
        Public Shared Function [bzf](ParamArray args As Object()) As String
            Return NameOf([bzf])
        End Function
        Public Shared Function [bzg](ParamArray args As Object()) As String
            Return NameOf([bzg])
        End Function
        Public Shared Function [bzj](ParamArray args As Object()) As String
            Return NameOf([bzj])
        End Function
        Public Shared Function [bzk](ParamArray args As Object()) As String
            Return NameOf([bzk])
        End Function
        Public Shared Function [bzl](ParamArray args As Object()) As String
            Return NameOf([bzl])
        End Function
        Public Shared Function [bzm](ParamArray args As Object()) As String
            Return NameOf([bzm])
        End Function
        Public Shared Function [bzn](ParamArray args As Object()) As String
            Return NameOf([bzn])
        End Function
        Public Shared Function [bzo](ParamArray args As Object()) As String
            Return NameOf([bzo])
        End Function
        Public Shared Function [bzp](ParamArray args As Object()) As String
            Return NameOf([bzp])
        End Function
        Public Shared Function [bzq](ParamArray args As Object()) As String
            Return NameOf([bzq])
        End Function
        Public Shared Function [bzr](ParamArray args As Object()) As String
            Return NameOf([bzr])
        End Function
        Public Shared Function [bzs](ParamArray args As Object()) As String
            Return NameOf([bzs])
        End Function
        Public Shared Function [bzt](ParamArray args As Object()) As String
            Return NameOf([bzt])
        End Function
        Public Shared Function [bzu](ParamArray args As Object()) As String
            Return NameOf([bzu])
        End Function
        Public Shared Function [bzv](ParamArray args As Object()) As String
            Return NameOf([bzv])
        End Function
        Public Shared Function [bzw](ParamArray args As Object()) As String
            Return NameOf([bzw])
        End Function
        Public Shared Function [bzx](ParamArray args As Object()) As String
            Return NameOf([bzx])
        End Function
        Public Shared Function [bzy](ParamArray args As Object()) As String
            Return NameOf([bzy])
        End Function
        Public Shared Function [bzz](ParamArray args As Object()) As String
            Return NameOf([bzz])
        End Function
        Public Shared Function [caa](ParamArray args As Object()) As String
            Return NameOf([caa])
        End Function
        Public Shared Function [cab](ParamArray args As Object()) As String
            Return NameOf([cab])
        End Function
        Public Shared Function [cac](ParamArray args As Object()) As String
            Return NameOf([cac])
        End Function
        Public Shared Function [cad](ParamArray args As Object()) As String
            Return NameOf([cad])
        End Function
        Public Shared Function [cae](ParamArray args As Object()) As String
            Return NameOf([cae])
        End Function
        Public Shared Function [caf](ParamArray args As Object()) As String
            Return NameOf([caf])
        End Function
        Public Shared Function [cag](ParamArray args As Object()) As String
            Return NameOf([cag])
        End Function
        Public Shared Function [cah](ParamArray args As Object()) As String
            Return NameOf([cah])
        End Function
        Public Shared Function [cai](ParamArray args As Object()) As String
            Return NameOf([cai])
        End Function
        Public Shared Function [caj](ParamArray args As Object()) As String
            Return NameOf([caj])
        End Function
        Public Shared Function [cak](ParamArray args As Object()) As String
            Return NameOf([cak])
        End Function
        Public Shared Function [cal](ParamArray args As Object()) As String
            Return NameOf([cal])
        End Function
        Public Shared Function [cam](ParamArray args As Object()) As String
            Return NameOf([cam])
        End Function
        Public Shared Function [can](ParamArray args As Object()) As String
            Return NameOf([can])
        End Function
        Public Shared Function [cao](ParamArray args As Object()) As String
            Return NameOf([cao])
        End Function
        Public Shared Function [cap](ParamArray args As Object()) As String
            Return NameOf([cap])
        End Function
        Public Shared Function [caq](ParamArray args As Object()) As String
            Return NameOf([caq])
        End Function
        Public Shared Function [car](ParamArray args As Object()) As String
            Return NameOf([car])
        End Function
        Public Shared Function [cas](ParamArray args As Object()) As String
            Return NameOf([cas])
        End Function
        Public Shared Function [cat](ParamArray args As Object()) As String
            Return NameOf([cat])
        End Function
        Public Shared Function [cau](ParamArray args As Object()) As String
            Return NameOf([cau])
        End Function
        Public Shared Function [cav](ParamArray args As Object()) As String
            Return NameOf([cav])
        End Function
        Public Shared Function [caw](ParamArray args As Object()) As String
            Return NameOf([caw])
        End Function
        Public Shared Function [cax](ParamArray args As Object()) As String
            Return NameOf([cax])
        End Function
        Public Shared Function [cay](ParamArray args As Object()) As String
            Return NameOf([cay])
        End Function
        Public Shared Function [caz](ParamArray args As Object()) As String
            Return NameOf([caz])
        End Function
        Public Shared Function [cba](ParamArray args As Object()) As String
            Return NameOf([cba])
        End Function
        Public Shared Function [cbb](ParamArray args As Object()) As String
            Return NameOf([cbb])
        End Function
        Public Shared Function [cbc](ParamArray args As Object()) As String
            Return NameOf([cbc])
        End Function
        Public Shared Function [cbd](ParamArray args As Object()) As String
            Return NameOf([cbd])
        End Function
        Public Shared Function [cbe](ParamArray args As Object()) As String
            Return NameOf([cbe])
        End Function
        Public Shared Function [cbf](ParamArray args As Object()) As String
            Return NameOf([cbf])
        End Function
        Public Shared Function [cbg](ParamArray args As Object()) As String
            Return NameOf([cbg])
        End Function
        Public Shared Function [cbh](ParamArray args As Object()) As String
            Return NameOf([cbh])
        End Function
        Public Shared Function [cbj](ParamArray args As Object()) As String
            Return NameOf([cbj])
        End Function
        Public Shared Function [cbk](ParamArray args As Object()) As String
            Return NameOf([cbk])
        End Function
        Public Shared Function [cbl](ParamArray args As Object()) As String
            Return NameOf([cbl])
        End Function
        Public Shared Function [cbm](ParamArray args As Object()) As String
            Return NameOf([cbm])
        End Function
        Public Shared Function [cbn](ParamArray args As Object()) As String
            Return NameOf([cbn])
        End Function
        Public Shared Function [cbo](ParamArray args As Object()) As String
            Return NameOf([cbo])
        End Function
        Public Shared Function [cbp](ParamArray args As Object()) As String
            Return NameOf([cbp])
        End Function
        Public Shared Function [cbq](ParamArray args As Object()) As String
            Return NameOf([cbq])
        End Function
        Public Shared Function [cbr](ParamArray args As Object()) As String
            Return NameOf([cbr])
        End Function
        Public Shared Function [cbs](ParamArray args As Object()) As String
            Return NameOf([cbs])
        End Function
        Public Shared Function [cbt](ParamArray args As Object()) As String
            Return NameOf([cbt])
        End Function
        Public Shared Function [cbu](ParamArray args As Object()) As String
            Return NameOf([cbu])
        End Function
        Public Shared Function [cbv](ParamArray args As Object()) As String
            Return NameOf([cbv])
        End Function
        Public Shared Function [ccm](ParamArray args As Object()) As String
            Return NameOf([ccm])
        End Function
        Public Shared Function [cdv](ParamArray args As Object()) As String
            Return NameOf([cdv])
        End Function
        Public Shared Function [cdw](ParamArray args As Object()) As String
            Return NameOf([cdw])
        End Function
        Public Shared Function [cdx](ParamArray args As Object()) As String
            Return NameOf([cdx])
        End Function
        Public Shared Function [cdy](ParamArray args As Object()) As String
            Return NameOf([cdy])
        End Function
        Public Shared Function [cdz](ParamArray args As Object()) As String
            Return NameOf([cdz])
        End Function
        Public Shared Function [cea](ParamArray args As Object()) As String
            Return NameOf([cea])
        End Function
        Public Shared Function [ceb](ParamArray args As Object()) As String
            Return NameOf([ceb])
        End Function
        Public Shared Function [cec](ParamArray args As Object()) As String
            Return NameOf([cec])
        End Function
        Public Shared Function [ced](ParamArray args As Object()) As String
            Return NameOf([ced])
        End Function
        Public Shared Function [cef](ParamArray args As Object()) As String
            Return NameOf([cef])
        End Function
        Public Shared Function [ceh](ParamArray args As Object()) As String
            Return NameOf([ceh])
        End Function
        Public Shared Function [cen](ParamArray args As Object()) As String
            Return NameOf([cen])
        End Function
        Public Shared Function [ceu](ParamArray args As Object()) As String
            Return NameOf([ceu])
        End Function
        Public Shared Function [cev](ParamArray args As Object()) As String
            Return NameOf([cev])
        End Function
        Public Shared Function [cew](ParamArray args As Object()) As String
            Return NameOf([cew])
        End Function
        Public Shared Function [cex](ParamArray args As Object()) As String
            Return NameOf([cex])
        End Function
        Public Shared Function [cey](ParamArray args As Object()) As String
            Return NameOf([cey])
        End Function
        Public Shared Function [cez](ParamArray args As Object()) As String
            Return NameOf([cez])
        End Function
        Public Shared Function [cfa](ParamArray args As Object()) As String
            Return NameOf([cfa])
        End Function
        Public Shared Function [cfi](ParamArray args As Object()) As String
            Return NameOf([cfi])
        End Function
        Public Shared Function [cfk](ParamArray args As Object()) As String
            Return NameOf([cfk])
        End Function
        Public Shared Function [ckt](ParamArray args As Object()) As String
            Return NameOf([ckt])
        End Function
        Public Shared Function [cmq](ParamArray args As Object()) As String
            Return NameOf([cmq])
        End Function
        Public Shared Function [cmr](ParamArray args As Object()) As String
            Return NameOf([cmr])
        End Function
        Public Shared Function [cms](ParamArray args As Object()) As String
            Return NameOf([cms])
        End Function
        Public Shared Function [cmt](ParamArray args As Object()) As String
            Return NameOf([cmt])
        End Function
        Public Shared Function [cmu](ParamArray args As Object()) As String
            Return NameOf([cmu])
        End Function
        Public Shared Function [cmv](ParamArray args As Object()) As String
            Return NameOf([cmv])
        End Function
        Public Shared Function [cmw](ParamArray args As Object()) As String
            Return NameOf([cmw])
        End Function
        Public Shared Function [cmx](ParamArray args As Object()) As String
            Return NameOf([cmx])
        End Function
        Public Shared Function [cmy](ParamArray args As Object()) As String
            Return NameOf([cmy])
        End Function
        Public Shared Function [cmz](ParamArray args As Object()) As String
            Return NameOf([cmz])
        End Function
        Public Shared Function [cna](ParamArray args As Object()) As String
            Return NameOf([cna])
        End Function
        Public Shared Function [cnb](ParamArray args As Object()) As String
            Return NameOf([cnb])
        End Function
        Public Shared Function [cnc](ParamArray args As Object()) As String
            Return NameOf([cnc])
        End Function
        Public Shared Function [cnd](ParamArray args As Object()) As String
            Return NameOf([cnd])
        End Function
        Public Shared Function [cne](ParamArray args As Object()) As String
            Return NameOf([cne])
        End Function
        Public Shared Function [cnf](ParamArray args As Object()) As String
            Return NameOf([cnf])
        End Function
        Public Shared Function [cng](ParamArray args As Object()) As String
            Return NameOf([cng])
        End Function
        Public Shared Function [cnh](ParamArray args As Object()) As String
            Return NameOf([cnh])
        End Function
        Public Shared Function [cni](ParamArray args As Object()) As String
            Return NameOf([cni])
        End Function
        Public Shared Function [cnj](ParamArray args As Object()) As String
            Return NameOf([cnj])
        End Function
        Public Shared Function [cnk](ParamArray args As Object()) As String
            Return NameOf([cnk])
        End Function
        Public Shared Function [cnl](ParamArray args As Object()) As String
            Return NameOf([cnl])
        End Function
        Public Shared Function [cnm](ParamArray args As Object()) As String
            Return NameOf([cnm])
        End Function
        Public Shared Function [cnn](ParamArray args As Object()) As String
            Return NameOf([cnn])
        End Function
        Public Shared Function [cno](ParamArray args As Object()) As String
            Return NameOf([cno])
        End Function
        Public Shared Function [cnp](ParamArray args As Object()) As String
            Return NameOf([cnp])
        End Function
        Public Shared Function [cnq](ParamArray args As Object()) As String
            Return NameOf([cnq])
        End Function
        Public Shared Function [cnr](ParamArray args As Object()) As String
            Return NameOf([cnr])
        End Function
        Public Shared Function [cns](ParamArray args As Object()) As String
            Return NameOf([cns])
        End Function
        Public Shared Function [cnt](ParamArray args As Object()) As String
            Return NameOf([cnt])
        End Function
        Public Shared Function [cnu](ParamArray args As Object()) As String
            Return NameOf([cnu])
        End Function
        Public Shared Function [cnv](ParamArray args As Object()) As String
            Return NameOf([cnv])
        End Function
        Public Shared Function [cnw](ParamArray args As Object()) As String
            Return NameOf([cnw])
        End Function
        Public Shared Function [cnx](ParamArray args As Object()) As String
            Return NameOf([cnx])
        End Function
        Public Shared Function [cny](ParamArray args As Object()) As String
            Return NameOf([cny])
        End Function
        Public Shared Function [cnz](ParamArray args As Object()) As String
            Return NameOf([cnz])
        End Function
        Public Shared Function [coa](ParamArray args As Object()) As String
            Return NameOf([coa])
        End Function
        Public Shared Function [cob](ParamArray args As Object()) As String
            Return NameOf([cob])
        End Function
        Public Shared Function [coc](ParamArray args As Object()) As String
            Return NameOf([coc])
        End Function
        Public Shared Function [cod](ParamArray args As Object()) As String
            Return NameOf([cod])
        End Function
        Public Shared Function [coe](ParamArray args As Object()) As String
            Return NameOf([coe])
        End Function
        Public Shared Function [cof](ParamArray args As Object()) As String
            Return NameOf([cof])
        End Function
        Public Shared Function [cog](ParamArray args As Object()) As String
            Return NameOf([cog])
        End Function
        Public Shared Function [coh](ParamArray args As Object()) As String
            Return NameOf([coh])
        End Function
        Public Shared Function [drd](ParamArray args As Object()) As String
            Return NameOf([drd])
        End Function
        Public Shared Function [dte](ParamArray args As Object()) As String
            Return NameOf([dte])
        End Function
        Public Shared Function [dtf](ParamArray args As Object()) As String
            Return NameOf([dtf])
        End Function
        Public Shared Function [dtg](ParamArray args As Object()) As String
            Return NameOf([dtg])
        End Function
        Public Shared Function [dth](ParamArray args As Object()) As String
            Return NameOf([dth])
        End Function
        Public Shared Function [dti](ParamArray args As Object()) As String
            Return NameOf([dti])
        End Function
        Public Shared Function [dtj](ParamArray args As Object()) As String
            Return NameOf([dtj])
        End Function
        Public Shared Function [dtk](ParamArray args As Object()) As String
            Return NameOf([dtk])
        End Function
        Public Shared Function [dtl](ParamArray args As Object()) As String
            Return NameOf([dtl])
        End Function
        Public Shared Function [dtm](ParamArray args As Object()) As String
            Return NameOf([dtm])
        End Function
        Public Shared Function [dtn](ParamArray args As Object()) As String
            Return NameOf([dtn])
        End Function
        Public Shared Function [dto](ParamArray args As Object()) As String
            Return NameOf([dto])
        End Function
        Public Shared Function [dtp](ParamArray args As Object()) As String
            Return NameOf([dtp])
        End Function
        Public Shared Function [dtq](ParamArray args As Object()) As String
            Return NameOf([dtq])
        End Function
        Public Shared Function [dtr](ParamArray args As Object()) As String
            Return NameOf([dtr])
        End Function
        Public Shared Function [dts](ParamArray args As Object()) As String
            Return NameOf([dts])
        End Function
        Public Shared Function [dtt](ParamArray args As Object()) As String
            Return NameOf([dtt])
        End Function
        Public Shared Function [dtu](ParamArray args As Object()) As String
            Return NameOf([dtu])
        End Function
        Public Shared Function [dtv](ParamArray args As Object()) As String
            Return NameOf([dtv])
        End Function
        Public Shared Function [dtw](ParamArray args As Object()) As String
            Return NameOf([dtw])
        End Function
        Public Shared Function [dtx](ParamArray args As Object()) As String
            Return NameOf([dtx])
        End Function
        Public Shared Function [dty](ParamArray args As Object()) As String
            Return NameOf([dty])
        End Function
        Public Shared Function [dtz](ParamArray args As Object()) As String
            Return NameOf([dtz])
        End Function
        Public Shared Function [dua](ParamArray args As Object()) As String
            Return NameOf([dua])
        End Function
        Public Shared Function [dub](ParamArray args As Object()) As String
            Return NameOf([dub])
        End Function
        Public Shared Function [duc](ParamArray args As Object()) As String
            Return NameOf([duc])
        End Function
        Public Shared Function [dud](ParamArray args As Object()) As String
            Return NameOf([dud])
        End Function
        Public Shared Function [due](ParamArray args As Object()) As String
            Return NameOf([due])
        End Function
        Public Shared Function [duf](ParamArray args As Object()) As String
            Return NameOf([duf])
        End Function
        Public Shared Function [dug](ParamArray args As Object()) As String
            Return NameOf([dug])
        End Function
        Public Shared Function [duh](ParamArray args As Object()) As String
            Return NameOf([duh])
        End Function
        Public Shared Function [dui](ParamArray args As Object()) As String
            Return NameOf([dui])
        End Function
        Public Shared Function [duj](ParamArray args As Object()) As String
            Return NameOf([duj])
        End Function
        Public Shared Function [duk](ParamArray args As Object()) As String
            Return NameOf([duk])
        End Function
        Public Shared Function [dul](ParamArray args As Object()) As String
            Return NameOf([dul])
        End Function
        Public Shared Function [dum](ParamArray args As Object()) As String
            Return NameOf([dum])
        End Function
        Public Shared Function [dun](ParamArray args As Object()) As String
            Return NameOf([dun])
        End Function
        Public Shared Function [duo](ParamArray args As Object()) As String
            Return NameOf([duo])
        End Function
        Public Shared Function [dup](ParamArray args As Object()) As String
            Return NameOf([dup])
        End Function
        Public Shared Function [duq](ParamArray args As Object()) As String
            Return NameOf([duq])
        End Function
        Public Shared Function [dur](ParamArray args As Object()) As String
            Return NameOf([dur])
        End Function
        Public Shared Function [dus](ParamArray args As Object()) As String
            Return NameOf([dus])
        End Function
        Public Shared Function [dut](ParamArray args As Object()) As String
            Return NameOf([dut])
        End Function
        Public Shared Function [duu](ParamArray args As Object()) As String
            Return NameOf([duu])
        End Function
        Public Shared Function [duv](ParamArray args As Object()) As String
            Return NameOf([duv])
        End Function
        Public Shared Function [duw](ParamArray args As Object()) As String
            Return NameOf([duw])
        End Function
        Public Shared Function [dux](ParamArray args As Object()) As String
            Return NameOf([dux])
        End Function
        Public Shared Function [duy](ParamArray args As Object()) As String
            Return NameOf([duy])
        End Function
        Public Shared Function [duz](ParamArray args As Object()) As String
            Return NameOf([duz])
        End Function
        Public Shared Function [dva](ParamArray args As Object()) As String
            Return NameOf([dva])
        End Function
        Public Shared Function [dvb](ParamArray args As Object()) As String
            Return NameOf([dvb])
        End Function
        Public Shared Function [dvc](ParamArray args As Object()) As String
            Return NameOf([dvc])
        End Function
        Public Shared Function [dvd](ParamArray args As Object()) As String
            Return NameOf([dvd])
        End Function
        Public Shared Function [dve](ParamArray args As Object()) As String
            Return NameOf([dve])
        End Function
        Public Shared Function [dvf](ParamArray args As Object()) As String
            Return NameOf([dvf])
        End Function
        Public Shared Function [dvg](ParamArray args As Object()) As String
            Return NameOf([dvg])
        End Function
        Public Shared Function [dvh](ParamArray args As Object()) As String
            Return NameOf([dvh])
        End Function
        Public Shared Function [dvi](ParamArray args As Object()) As String
            Return NameOf([dvi])
        End Function
        Public Shared Function [dvj](ParamArray args As Object()) As String
            Return NameOf([dvj])
        End Function
        Public Shared Function [dvk](ParamArray args As Object()) As String
            Return NameOf([dvk])
        End Function
        Public Shared Function [dvl](ParamArray args As Object()) As String
            Return NameOf([dvl])
        End Function
        Public Shared Function [dvm](ParamArray args As Object()) As String
            Return NameOf([dvm])
        End Function
        Public Shared Function [dvn](ParamArray args As Object()) As String
            Return NameOf([dvn])
        End Function
        Public Shared Function [dvo](ParamArray args As Object()) As String
            Return NameOf([dvo])
        End Function
        Public Shared Function [dvp](ParamArray args As Object()) As String
            Return NameOf([dvp])
        End Function
        Public Shared Function [dvq](ParamArray args As Object()) As String
            Return NameOf([dvq])
        End Function
        Public Shared Function [dvr](ParamArray args As Object()) As String
            Return NameOf([dvr])
        End Function
        Public Shared Function [dvs](ParamArray args As Object()) As String
            Return NameOf([dvs])
        End Function
        Public Shared Function [dvt](ParamArray args As Object()) As String
            Return NameOf([dvt])
        End Function
        Public Shared Function [dvu](ParamArray args As Object()) As String
            Return NameOf([dvu])
        End Function
        Public Shared Function [dvv](ParamArray args As Object()) As String
            Return NameOf([dvv])
        End Function
        Public Shared Function [dvw](ParamArray args As Object()) As String
            Return NameOf([dvw])
        End Function
        Public Shared Function [dvx](ParamArray args As Object()) As String
            Return NameOf([dvx])
        End Function
        Public Shared Function [dvy](ParamArray args As Object()) As String
            Return NameOf([dvy])
        End Function
        Public Shared Function [dvz](ParamArray args As Object()) As String
            Return NameOf([dvz])
        End Function
        Public Shared Function [dwa](ParamArray args As Object()) As String
            Return NameOf([dwa])
        End Function
        Public Shared Function [dwb](ParamArray args As Object()) As String
            Return NameOf([dwb])
        End Function
        Public Shared Function [dwc](ParamArray args As Object()) As String
            Return NameOf([dwc])
        End Function
        Public Shared Function [dwd](ParamArray args As Object()) As String
            Return NameOf([dwd])
        End Function
        Public Shared Function [dwe](ParamArray args As Object()) As String
            Return NameOf([dwe])
        End Function
        Public Shared Function [dwf](ParamArray args As Object()) As String
            Return NameOf([dwf])
        End Function
        Public Shared Function [dwg](ParamArray args As Object()) As String
            Return NameOf([dwg])
        End Function
        Public Shared Function [dwh](ParamArray args As Object()) As String
            Return NameOf([dwh])
        End Function
        Public Shared Function [dwi](ParamArray args As Object()) As String
            Return NameOf([dwi])
        End Function
        Public Shared Function [dwj](ParamArray args As Object()) As String
            Return NameOf([dwj])
        End Function
        Public Shared Function [dwk](ParamArray args As Object()) As String
            Return NameOf([dwk])
        End Function
        Public Shared Function [dwl](ParamArray args As Object()) As String
            Return NameOf([dwl])
        End Function
        Public Shared Function [dwm](ParamArray args As Object()) As String
            Return NameOf([dwm])
        End Function
        Public Shared Function [dwn](ParamArray args As Object()) As String
            Return NameOf([dwn])
        End Function
        Public Shared Function [dwo](ParamArray args As Object()) As String
            Return NameOf([dwo])
        End Function
        Public Shared Function [dwp](ParamArray args As Object()) As String
            Return NameOf([dwp])
        End Function
        Public Shared Function [dwq](ParamArray args As Object()) As String
            Return NameOf([dwq])
        End Function
        Public Shared Function [dwr](ParamArray args As Object()) As String
            Return NameOf([dwr])
        End Function
        Public Shared Function [dws](ParamArray args As Object()) As String
            Return NameOf([dws])
        End Function
        Public Shared Function [dwt](ParamArray args As Object()) As String
            Return NameOf([dwt])
        End Function
        Public Shared Function [dwu](ParamArray args As Object()) As String
            Return NameOf([dwu])
        End Function
        Public Shared Function [dwv](ParamArray args As Object()) As String
            Return NameOf([dwv])
        End Function
        Public Shared Function [dww](ParamArray args As Object()) As String
            Return NameOf([dww])
        End Function
        Public Shared Function [dwx](ParamArray args As Object()) As String
            Return NameOf([dwx])
        End Function
        Public Shared Function [dwy](ParamArray args As Object()) As String
            Return NameOf([dwy])
        End Function
        Public Shared Function [dwz](ParamArray args As Object()) As String
            Return NameOf([dwz])
        End Function
        Public Shared Function [dxa](ParamArray args As Object()) As String
            Return NameOf([dxa])
        End Function
        Public Shared Function [dxb](ParamArray args As Object()) As String
            Return NameOf([dxb])
        End Function
        Public Shared Function [dxc](ParamArray args As Object()) As String
            Return NameOf([dxc])
        End Function
        Public Shared Function [dxd](ParamArray args As Object()) As String
            Return NameOf([dxd])
        End Function
        Public Shared Function [dxe](ParamArray args As Object()) As String
            Return NameOf([dxe])
        End Function
        Public Shared Function [dxf](ParamArray args As Object()) As String
            Return NameOf([dxf])
        End Function
        Public Shared Function [dxg](ParamArray args As Object()) As String
            Return NameOf([dxg])
        End Function
        Public Shared Function [dxh](ParamArray args As Object()) As String
            Return NameOf([dxh])
        End Function
        Public Shared Function [dxi](ParamArray args As Object()) As String
            Return NameOf([dxi])
        End Function
        Public Shared Function [dxj](ParamArray args As Object()) As String
            Return NameOf([dxj])
        End Function
        Public Shared Function [dzh](ParamArray args As Object()) As String
            Return NameOf([dzh])
        End Function
        Public Shared Function [dzi](ParamArray args As Object()) As String
            Return NameOf([dzi])
        End Function
        Public Shared Function [dzq](ParamArray args As Object()) As String
            Return NameOf([dzq])
        End Function
        Public Shared Function [dzy](ParamArray args As Object()) As String
            Return NameOf([dzy])
        End Function
        Public Shared Function [eaa](ParamArray args As Object()) As String
            Return NameOf([eaa])
        End Function
        Public Shared Function [eal](ParamArray args As Object()) As String
            Return NameOf([eal])
        End Function
        Public Shared Function [eam](ParamArray args As Object()) As String
            Return NameOf([eam])
        End Function
        Public Shared Function [mx](ParamArray args As Object()) As String
            Return NameOf([mx])
        End Function
        Public Shared Function [ni](ParamArray args As Object()) As String
            Return NameOf([ni])
        End Function
        Public Shared Function [nk](ParamArray args As Object()) As String
            Return NameOf([nk])
        End Function
        Public Shared Function [nu](ParamArray args As Object()) As String
            Return NameOf([nu])
        End Function
        Public Shared Function [nv](ParamArray args As Object()) As String
            Return NameOf([nv])
        End Function
        Public Shared Function [nw](ParamArray args As Object()) As String
            Return NameOf([nw])
        End Function
        Public Shared Function [nx](ParamArray args As Object()) As String
            Return NameOf([nx])
        End Function
        Public Shared Function [ny](ParamArray args As Object()) As String
            Return NameOf([ny])
        End Function
        Public Shared Function [nz](ParamArray args As Object()) As String
            Return NameOf([nz])
        End Function
        Public Shared Function [oa](ParamArray args As Object()) As String
            Return NameOf([oa])
        End Function
        Public Shared Function [ob](ParamArray args As Object()) As String
            Return NameOf([ob])
        End Function
        Public Shared Function [oc](ParamArray args As Object()) As String
            Return NameOf([oc])
        End Function
        Public Shared Function [od](ParamArray args As Object()) As String
            Return NameOf([od])
        End Function
        Public Shared Function [oe](ParamArray args As Object()) As String
            Return NameOf([oe])
        End Function
        Public Shared Function [of](ParamArray args As Object()) As String
            Return NameOf([of])
        End Function
        Public Shared Function [og](ParamArray args As Object()) As String
            Return NameOf([og])
        End Function
        Public Shared Function [oh](ParamArray args As Object()) As String
            Return NameOf([oh])
        End Function
        Public Shared Function [oi](ParamArray args As Object()) As String
            Return NameOf([oi])
        End Function
        Public Shared Function [oj](ParamArray args As Object()) As String
            Return NameOf([oj])
        End Function
        Public Shared Function [ok](ParamArray args As Object()) As String
            Return NameOf([ok])
        End Function
        Public Shared Function [ol](ParamArray args As Object()) As String
            Return NameOf([ol])
        End Function
        Public Shared Function [om](ParamArray args As Object()) As String
            Return NameOf([om])
        End Function
        Public Shared Function [oo](ParamArray args As Object()) As String
            Return NameOf([oo])
        End Function
        Public Shared Function [op](ParamArray args As Object()) As String
            Return NameOf([op])
        End Function
        Public Shared Function [oq](ParamArray args As Object()) As String
            Return NameOf([oq])
        End Function
        Public Shared Function [os](ParamArray args As Object()) As String
            Return NameOf([os])
        End Function
        Public Shared Function [ot](ParamArray args As Object()) As String
            Return NameOf([ot])
        End Function
        Public Shared Function [ou](ParamArray args As Object()) As String
            Return NameOf([ou])
        End Function
        Public Shared Function [ov](ParamArray args As Object()) As String
            Return NameOf([ov])
        End Function
        Public Shared Function [ow](ParamArray args As Object()) As String
            Return NameOf([ow])
        End Function
        Public Shared Function [ox](ParamArray args As Object()) As String
            Return NameOf([ox])
        End Function
        Public Shared Function [oy](ParamArray args As Object()) As String
            Return NameOf([oy])
        End Function
        Public Shared Function [oz](ParamArray args As Object()) As String
            Return NameOf([oz])
        End Function
        Public Shared Function [pa](ParamArray args As Object()) As String
            Return NameOf([pa])
        End Function
        Public Shared Function [pb](ParamArray args As Object()) As String
            Return NameOf([pb])
        End Function
        Public Shared Function [pc](ParamArray args As Object()) As String
            Return NameOf([pc])
        End Function
        Public Shared Function [pd](ParamArray args As Object()) As String
            Return NameOf([pd])
        End Function
        Public Shared Function [pe](ParamArray args As Object()) As String
            Return NameOf([pe])
        End Function
        Public Shared Function [pf](ParamArray args As Object()) As String
            Return NameOf([pf])
        End Function
        Public Shared Function [pg](ParamArray args As Object()) As String
            Return NameOf([pg])
        End Function
        Public Shared Function [ph](ParamArray args As Object()) As String
            Return NameOf([ph])
        End Function
        Public Shared Function [pi](ParamArray args As Object()) As String
            Return NameOf([pi])
        End Function
        Public Shared Function [pj](ParamArray args As Object()) As String
            Return NameOf([pj])
        End Function
        Public Shared Function [pk](ParamArray args As Object()) As String
            Return NameOf([pk])
        End Function
        Public Shared Function [pl](ParamArray args As Object()) As String
            Return NameOf([pl])
        End Function
        Public Shared Function [pm](ParamArray args As Object()) As String
            Return NameOf([pm])
        End Function
        Public Shared Function [pn](ParamArray args As Object()) As String
            Return NameOf([pn])
        End Function
        Public Shared Function [po](ParamArray args As Object()) As String
            Return NameOf([po])
        End Function
        Public Shared Function [pp](ParamArray args As Object()) As String
            Return NameOf([pp])
        End Function
        Public Shared Function [pq](ParamArray args As Object()) As String
            Return NameOf([pq])
        End Function
        Public Shared Function [pr](ParamArray args As Object()) As String
            Return NameOf([pr])
        End Function
        Public Shared Function [ps](ParamArray args As Object()) As String
            Return NameOf([ps])
        End Function
        Public Shared Function [pt](ParamArray args As Object()) As String
            Return NameOf([pt])
        End Function
        Public Shared Function [pu](ParamArray args As Object()) As String
            Return NameOf([pu])
        End Function
        Public Shared Function [pv](ParamArray args As Object()) As String
            Return NameOf([pv])
        End Function
        Public Shared Function [pw](ParamArray args As Object()) As String
            Return NameOf([pw])
        End Function
        Public Shared Function [px](ParamArray args As Object()) As String
            Return NameOf([px])
        End Function
        Public Shared Function [py](ParamArray args As Object()) As String
            Return NameOf([py])
        End Function
        Public Shared Function [pz](ParamArray args As Object()) As String
            Return NameOf([pz])
        End Function
        Public Shared Function [qc](ParamArray args As Object()) As String
            Return NameOf([qc])
        End Function
        Public Shared Function [qd](ParamArray args As Object()) As String
            Return NameOf([qd])
        End Function
        Public Shared Function [qi](ParamArray args As Object()) As String
            Return NameOf([qi])
        End Function
        Public Shared Function [ss](ParamArray args As Object()) As String
            Return NameOf([ss])
        End Function
        Public Shared Function [te](ParamArray args As Object()) As String
            Return NameOf([te])
        End Function
        Public Shared Function [tg](ParamArray args As Object()) As String
            Return NameOf([tg])
        End Function
        Public Shared Function [to](ParamArray args As Object()) As String
            Return NameOf([to])
        End Function
        Public Shared Function [tr](ParamArray args As Object()) As String
            Return NameOf([tr])
        End Function
        Public Shared Function [tu](ParamArray args As Object()) As String
            Return NameOf([tu])
        End Function
        Public Shared Function [tw](ParamArray args As Object()) As String
            Return NameOf([tw])
        End Function
        Public Shared Function [tx](ParamArray args As Object()) As String
            Return NameOf([tx])
        End Function
        Public Shared Function [ub](ParamArray args As Object()) As String
            Return NameOf([ub])
        End Function
        Public Shared Function [uc](ParamArray args As Object()) As String
            Return NameOf([uc])
        End Function
        Public Shared Function [uh](ParamArray args As Object()) As String
            Return NameOf([uh])
        End Function
        Public Shared Function [uj](ParamArray args As Object()) As String
            Return NameOf([uj])
        End Function
        Public Shared Function [uk](ParamArray args As Object()) As String
            Return NameOf([uk])
        End Function
        Public Shared Function [vd](ParamArray args As Object()) As String
            Return NameOf([vd])
        End Function
        Public Shared Function [ve](ParamArray args As Object()) As String
            Return NameOf([ve])
        End Function
        Public Shared Function [vh](ParamArray args As Object()) As String
            Return NameOf([vh])
        End Function
        Public Shared Function [vi](ParamArray args As Object()) As String
            Return NameOf([vi])
        End Function
        Public Shared Function [vj](ParamArray args As Object()) As String
            Return NameOf([vj])
        End Function
        Public Shared Function [vk](ParamArray args As Object()) As String
            Return NameOf([vk])
        End Function
        Public Shared Function [vl](ParamArray args As Object()) As String
            Return NameOf([vl])
        End Function
        Public Shared Function [vn](ParamArray args As Object()) As String
            Return NameOf([vn])
        End Function
        Public Shared Function [vp](ParamArray args As Object()) As String
            Return NameOf([vp])
        End Function
        Public Shared Function [vu](ParamArray args As Object()) As String
            Return NameOf([vu])
        End Function
        Public Shared Function [wu](ParamArray args As Object()) As String
            Return NameOf([wu])
        End Function
        Public Shared Function [xg](ParamArray args As Object()) As String
            Return NameOf([xg])
        End Function
        Public Shared Function [xm](ParamArray args As Object()) As String
            Return NameOf([xm])
        End Function
        Public Shared Function [xr](ParamArray args As Object()) As String
            Return NameOf([xr])
        End Function
        Public Shared Function [xv](ParamArray args As Object()) As String
            Return NameOf([xv])
        End Function
        Public Shared Function [xw](ParamArray args As Object()) As String
            Return NameOf([xw])
        End Function
        Public Shared Function [xx](ParamArray args As Object()) As String
            Return NameOf([xx])
        End Function
        Public Shared Function [xy](ParamArray args As Object()) As String
            Return NameOf([xy])
        End Function
        Public Shared Function [xz](ParamArray args As Object()) As String
            Return NameOf([xz])
        End Function
        Public Shared Function [ya](ParamArray args As Object()) As String
            Return NameOf([ya])
        End Function
        Public Shared Function [yb](ParamArray args As Object()) As String
            Return NameOf([yb])
        End Function
        Public Shared Function [yc](ParamArray args As Object()) As String
            Return NameOf([yc])
        End Function
        Public Shared Function [yd](ParamArray args As Object()) As String
            Return NameOf([yd])
        End Function
        Public Shared Function [ye](ParamArray args As Object()) As String
            Return NameOf([ye])
        End Function
        Public Shared Function [yf](ParamArray args As Object()) As String
            Return NameOf([yf])
        End Function
        Public Shared Function [yg](ParamArray args As Object()) As String
            Return NameOf([yg])
        End Function
        Public Shared Function [yh](ParamArray args As Object()) As String
            Return NameOf([yh])
        End Function
        Public Shared Function [yi](ParamArray args As Object()) As String
            Return NameOf([yi])
        End Function
        Public Shared Function [yj](ParamArray args As Object()) As String
            Return NameOf([yj])
        End Function
        Public Shared Function [yk](ParamArray args As Object()) As String
            Return NameOf([yk])
        End Function
        Public Shared Function [yl](ParamArray args As Object()) As String
            Return NameOf([yl])
        End Function
        Public Shared Function [ym](ParamArray args As Object()) As String
            Return NameOf([ym])
        End Function
        Public Shared Function [yo](ParamArray args As Object()) As String
            Return NameOf([yo])
        End Function
        Public Shared Function [yp](ParamArray args As Object()) As String
            Return NameOf([yp])
        End Function
        Public Shared Function [yq](ParamArray args As Object()) As String
            Return NameOf([yq])
        End Function
        Public Shared Function [yr](ParamArray args As Object()) As String
            Return NameOf([yr])
        End Function
        Public Shared Function [ys](ParamArray args As Object()) As String
            Return NameOf([ys])
        End Function
        Public Shared Function [yt](ParamArray args As Object()) As String
            Return NameOf([yt])
        End Function
        Public Shared Function [yu](ParamArray args As Object()) As String
            Return NameOf([yu])
        End Function
        Public Shared Function [yv](ParamArray args As Object()) As String
            Return NameOf([yv])
        End Function
        Public Shared Function [yw](ParamArray args As Object()) As String
            Return NameOf([yw])
        End Function
        Public Shared Function [yx](ParamArray args As Object()) As String
            Return NameOf([yx])
        End Function
        Public Shared Function [yy](ParamArray args As Object()) As String
            Return NameOf([yy])
        End Function
        Public Shared Function [yz](ParamArray args As Object()) As String
            Return NameOf([yz])
        End Function
        Public Shared Function [za](ParamArray args As Object()) As String
            Return NameOf([za])
        End Function
        Public Shared Function [zb](ParamArray args As Object()) As String
            Return NameOf([zb])
        End Function
        Public Shared Function [zc](ParamArray args As Object()) As String
            Return NameOf([zc])
        End Function
        Public Shared Function [zd](ParamArray args As Object()) As String
            Return NameOf([zd])
        End Function
        Public Shared Function [ze](ParamArray args As Object()) As String
            Return NameOf([ze])
        End Function
        Public Shared Function [zf](ParamArray args As Object()) As String
            Return NameOf([zf])
        End Function
        Public Shared Function [ªª](ParamArray args As Object()) As String
            Return NameOf([ªª])
        End Function
        Public Shared Function [ªµ](ParamArray args As Object()) As String
            Return NameOf([ªµ])
        End Function
        Public Shared Function [ªº](ParamArray args As Object()) As String
            Return NameOf([ªº])
        End Function
        Public Shared Function [ªΈ](ParamArray args As Object()) As String
            Return NameOf([ªΈ])
        End Function
        Public Shared Function [ªΉ](ParamArray args As Object()) As String
            Return NameOf([ªΉ])
        End Function
        Public Shared Function [ªΊ](ParamArray args As Object()) As String
            Return NameOf([ªΊ])
        End Function
        Public Shared Function [ªΌ](ParamArray args As Object()) As String
            Return NameOf([ªΌ])
        End Function
        Public Shared Function [ªΎ](ParamArray args As Object()) As String
            Return NameOf([ªΎ])
        End Function
        Public Shared Function [ªΏ](ParamArray args As Object()) As String
            Return NameOf([ªΏ])
        End Function
        Public Shared Function [ªΐ](ParamArray args As Object()) As String
            Return NameOf([ªΐ])
        End Function
        Public Shared Function [ªΑ](ParamArray args As Object()) As String
            Return NameOf([ªΑ])
        End Function
        Public Shared Function [ªΒ](ParamArray args As Object()) As String
            Return NameOf([ªΒ])
        End Function
        Public Shared Function [ªΓ](ParamArray args As Object()) As String
            Return NameOf([ªΓ])
        End Function
        Public Shared Function [ªΔ](ParamArray args As Object()) As String
            Return NameOf([ªΔ])
        End Function
        Public Shared Function [ªΕ](ParamArray args As Object()) As String
            Return NameOf([ªΕ])
        End Function
        Public Shared Function [ªΖ](ParamArray args As Object()) As String
            Return NameOf([ªΖ])
        End Function
        Public Shared Function [ªΗ](ParamArray args As Object()) As String
            Return NameOf([ªΗ])
        End Function
        Public Shared Function [ªΘ](ParamArray args As Object()) As String
            Return NameOf([ªΘ])
        End Function
        Public Shared Function [ªΙ](ParamArray args As Object()) As String
            Return NameOf([ªΙ])
        End Function
        Public Shared Function [ªΚ](ParamArray args As Object()) As String
            Return NameOf([ªΚ])
        End Function
        Public Shared Function [ªΛ](ParamArray args As Object()) As String
            Return NameOf([ªΛ])
        End Function
        Public Shared Function [ªΜ](ParamArray args As Object()) As String
            Return NameOf([ªΜ])
        End Function
        Public Shared Function [ªΞ](ParamArray args As Object()) As String
            Return NameOf([ªΞ])
        End Function
        Public Shared Function [ªΟ](ParamArray args As Object()) As String
            Return NameOf([ªΟ])
        End Function
        Public Shared Function [ªΠ](ParamArray args As Object()) As String
            Return NameOf([ªΠ])
        End Function
        Public Shared Function [ªΡ](ParamArray args As Object()) As String
            Return NameOf([ªΡ])
        End Function
        Public Shared Function [ªΣ](ParamArray args As Object()) As String
            Return NameOf([ªΣ])
        End Function
        Public Shared Function [ªΤ](ParamArray args As Object()) As String
            Return NameOf([ªΤ])
        End Function
        Public Shared Function [ªΥ](ParamArray args As Object()) As String
            Return NameOf([ªΥ])
        End Function
        Public Shared Function [ªΦ](ParamArray args As Object()) As String
            Return NameOf([ªΦ])
        End Function
        Public Shared Function [ªΧ](ParamArray args As Object()) As String
            Return NameOf([ªΧ])
        End Function
        Public Shared Function [ªΨ](ParamArray args As Object()) As String
            Return NameOf([ªΨ])
        End Function
        Public Shared Function [ªΩ](ParamArray args As Object()) As String
            Return NameOf([ªΩ])
        End Function
        Public Shared Function [ªΪ](ParamArray args As Object()) As String
            Return NameOf([ªΪ])
        End Function
        Public Shared Function [ªΫ](ParamArray args As Object()) As String
            Return NameOf([ªΫ])
        End Function
        Public Shared Function [ªά](ParamArray args As Object()) As String
            Return NameOf([ªά])
        End Function
        Public Shared Function [ªΰ](ParamArray args As Object()) As String
            Return NameOf([ªΰ])
        End Function
        Public Shared Function [ªν](ParamArray args As Object()) As String
            Return NameOf([ªν])
        End Function
        Public Shared Function [ªς](ParamArray args As Object()) As String
            Return NameOf([ªς])
        End Function
        Public Shared Function [ªЁ](ParamArray args As Object()) As String
            Return NameOf([ªЁ])
        End Function
        Public Shared Function [ªЂ](ParamArray args As Object()) As String
            Return NameOf([ªЂ])
        End Function
        Public Shared Function [ªЃ](ParamArray args As Object()) As String
            Return NameOf([ªЃ])
        End Function
        Public Shared Function [ªЄ](ParamArray args As Object()) As String
            Return NameOf([ªЄ])
        End Function
        Public Shared Function [ªЅ](ParamArray args As Object()) As String
            Return NameOf([ªЅ])
        End Function
        Public Shared Function [ªІ](ParamArray args As Object()) As String
            Return NameOf([ªІ])
        End Function
        Public Shared Function [ªЇ](ParamArray args As Object()) As String
            Return NameOf([ªЇ])
        End Function
        Public Shared Function [ªЈ](ParamArray args As Object()) As String
            Return NameOf([ªЈ])
        End Function
        Public Shared Function [ªЉ](ParamArray args As Object()) As String
            Return NameOf([ªЉ])
        End Function
        Public Shared Function [ªЊ](ParamArray args As Object()) As String
            Return NameOf([ªЊ])
        End Function
        Public Shared Function [ªЋ](ParamArray args As Object()) As String
            Return NameOf([ªЋ])
        End Function
        Public Shared Function [ªЌ](ParamArray args As Object()) As String
            Return NameOf([ªЌ])
        End Function
        Public Shared Function [ªЎ](ParamArray args As Object()) As String
            Return NameOf([ªЎ])
        End Function
        Public Shared Function [ªЏ](ParamArray args As Object()) As String
            Return NameOf([ªЏ])
        End Function
        Public Shared Function [ªА](ParamArray args As Object()) As String
            Return NameOf([ªА])
        End Function
        Public Shared Function [ªБ](ParamArray args As Object()) As String
            Return NameOf([ªБ])
        End Function
        Public Shared Function [ªВ](ParamArray args As Object()) As String
            Return NameOf([ªВ])
        End Function
        Public Shared Function [ªГ](ParamArray args As Object()) As String
            Return NameOf([ªГ])
        End Function
        Public Shared Function [ªД](ParamArray args As Object()) As String
            Return NameOf([ªД])
        End Function
        Public Shared Function [ªЕ](ParamArray args As Object()) As String
            Return NameOf([ªЕ])
        End Function
        Public Shared Function [ªЖ](ParamArray args As Object()) As String
            Return NameOf([ªЖ])
        End Function
        Public Shared Function [ªЗ](ParamArray args As Object()) As String
            Return NameOf([ªЗ])
        End Function
        Public Shared Function [ªИ](ParamArray args As Object()) As String
            Return NameOf([ªИ])
        End Function
        Public Shared Function [ªЙ](ParamArray args As Object()) As String
            Return NameOf([ªЙ])
        End Function
        Public Shared Function [ªК](ParamArray args As Object()) As String
            Return NameOf([ªК])
        End Function
        Public Shared Function [ªЛ](ParamArray args As Object()) As String
            Return NameOf([ªЛ])
        End Function
        Public Shared Function [ªМ](ParamArray args As Object()) As String
            Return NameOf([ªМ])
        End Function
        Public Shared Function [ªН](ParamArray args As Object()) As String
            Return NameOf([ªН])
        End Function
        Public Shared Function [ªО](ParamArray args As Object()) As String
            Return NameOf([ªО])
        End Function
        Public Shared Function [ªП](ParamArray args As Object()) As String
            Return NameOf([ªП])
        End Function
        Public Shared Function [ªР](ParamArray args As Object()) As String
            Return NameOf([ªР])
        End Function
        Public Shared Function [ªС](ParamArray args As Object()) As String
            Return NameOf([ªС])
        End Function
        Public Shared Function [ªТ](ParamArray args As Object()) As String
            Return NameOf([ªТ])
        End Function
        Public Shared Function [ªУ](ParamArray args As Object()) As String
            Return NameOf([ªУ])
        End Function
        Public Shared Function [ªФ](ParamArray args As Object()) As String
            Return NameOf([ªФ])
        End Function
        Public Shared Function [ªц](ParamArray args As Object()) As String
            Return NameOf([ªц])
        End Function
        Public Shared Function [ªч](ParamArray args As Object()) As String
            Return NameOf([ªч])
        End Function
        Public Shared Function [ªш](ParamArray args As Object()) As String
            Return NameOf([ªш])
        End Function
        Public Shared Function [ªщ](ParamArray args As Object()) As String
            Return NameOf([ªщ])
        End Function
        Public Shared Function [ªъ](ParamArray args As Object()) As String
            Return NameOf([ªъ])
        End Function
        Public Shared Function [ªы](ParamArray args As Object()) As String
            Return NameOf([ªы])
        End Function
        Public Shared Function [ªь](ParamArray args As Object()) As String
            Return NameOf([ªь])
        End Function
        Public Shared Function [ªэ](ParamArray args As Object()) As String
            Return NameOf([ªэ])
        End Function
        Public Shared Function [ªю](ParamArray args As Object()) As String
            Return NameOf([ªю])
        End Function
        Public Shared Function [ªя](ParamArray args As Object()) As String
            Return NameOf([ªя])
        End Function
        Public Shared Function [Έ](ParamArray args As Object()) As String
            Return NameOf([Έ])
        End Function
        Public Shared Function [Ώ](ParamArray args As Object()) As String
            Return NameOf([Ώ])
        End Function
        Public Shared Function [ΐ](ParamArray args As Object()) As String
            Return NameOf([ΐ])
        End Function
        Public Shared Function [Α](ParamArray args As Object()) As String
            Return NameOf([Α])
        End Function
        Public Shared Function [Β](ParamArray args As Object()) As String
            Return NameOf([Β])
        End Function
        Public Shared Function [Γ](ParamArray args As Object()) As String
            Return NameOf([Γ])
        End Function
        Public Shared Function [Δ](ParamArray args As Object()) As String
            Return NameOf([Δ])
        End Function
        Public Shared Function [Ε](ParamArray args As Object()) As String
            Return NameOf([Ε])
        End Function
        Public Shared Function [Ζ](ParamArray args As Object()) As String
            Return NameOf([Ζ])
        End Function
        Public Shared Function [Η](ParamArray args As Object()) As String
            Return NameOf([Η])
        End Function
        Public Shared Function [Θ](ParamArray args As Object()) As String
            Return NameOf([Θ])
        End Function
        Public Shared Function [Ι](ParamArray args As Object()) As String
            Return NameOf([Ι])
        End Function
        Public Shared Function [Κ](ParamArray args As Object()) As String
            Return NameOf([Κ])
        End Function
        Public Shared Function [Λ](ParamArray args As Object()) As String
            Return NameOf([Λ])
        End Function
        Public Shared Function [Μ](ParamArray args As Object()) As String
            Return NameOf([Μ])
        End Function
        Public Shared Function [Ξ](ParamArray args As Object()) As String
            Return NameOf([Ξ])
        End Function
        Public Shared Function [Ο](ParamArray args As Object()) As String
            Return NameOf([Ο])
        End Function
        Public Shared Function [Π](ParamArray args As Object()) As String
            Return NameOf([Π])
        End Function
        Public Shared Function [Ρ](ParamArray args As Object()) As String
            Return NameOf([Ρ])
        End Function
        Public Shared Function [Σ](ParamArray args As Object()) As String
            Return NameOf([Σ])
        End Function
        Public Shared Function [Τ](ParamArray args As Object()) As String
            Return NameOf([Τ])
        End Function
        Public Shared Function [Υ](ParamArray args As Object()) As String
            Return NameOf([Υ])
        End Function
        Public Shared Function [Ψ](ParamArray args As Object()) As String
            Return NameOf([Ψ])
        End Function
        Public Shared Function [ά](ParamArray args As Object()) As String
            Return NameOf([ά])
        End Function
        Public Shared Function [ί](ParamArray args As Object()) As String
            Return NameOf([ί])
        End Function
        Public Shared Function [ΰ](ParamArray args As Object()) As String
            Return NameOf([ΰ])
        End Function
        Public Shared Function [ν](ParamArray args As Object()) As String
            Return NameOf([ν])
        End Function
        Public Shared Function [ς](ParamArray args As Object()) As String
            Return NameOf([ς])
        End Function
        Public Shared Function [ω](ParamArray args As Object()) As String
            Return NameOf([ω])
        End Function
        Public Shared Function [ϊ](ParamArray args As Object()) As String
            Return NameOf([ϊ])
        End Function
        Public Shared Function [Ё](ParamArray args As Object()) As String
            Return NameOf([Ё])
        End Function
        Public Shared Function [А](ParamArray args As Object()) As String
            Return NameOf([А])
        End Function
        Public Shared Function [Г](ParamArray args As Object()) As String
            Return NameOf([Г])
        End Function
        Public Shared Function [Ж](ParamArray args As Object()) As String
            ' A file dialog's filter (Wizard/Pages/MappingLoadPage's designer): its name as a valid filter.
            Return NameOf([Ж]) & "|*.*"
        End Function
        Public Shared Function [К](ParamArray args As Object()) As String
            Return NameOf([К])
        End Function
        Public Shared Function [Н](ParamArray args As Object()) As String
            Return NameOf([Н])
        End Function
        Public Shared Function [Ф](ParamArray args As Object()) As String
            Return NameOf([Ф])
        End Function
        Public Shared Function [Ц](ParamArray args As Object()) As String
            Return NameOf([Ц])
        End Function
        Public Shared Function [Ч](ParamArray args As Object()) As String
            Return NameOf([Ч])
        End Function
        Public Shared Function [Ш](ParamArray args As Object()) As String
            Return NameOf([Ш])
        End Function
        Public Shared Function [Щ](ParamArray args As Object()) As String
            Return NameOf([Щ])
        End Function
        Public Shared Function [Ъ](ParamArray args As Object()) As String
            Return NameOf([Ъ])
        End Function
        Public Shared Function [Ь](ParamArray args As Object()) As String
            Return NameOf([Ь])
        End Function
        Public Shared Function [Э](ParamArray args As Object()) As String
            Return NameOf([Э])
        End Function
        Public Shared Function [Ю](ParamArray args As Object()) As String
            Return NameOf([Ю])
        End Function
        Public Shared Function [Я](ParamArray args As Object()) As String
            Return NameOf([Я])
        End Function
        Public Shared Function [б](ParamArray args As Object()) As String
            Return NameOf([б])
        End Function
        Public Shared Function [з](ParamArray args As Object()) As String
            Return NameOf([з])
        End Function
        Public Shared Function [и](ParamArray args As Object()) As String
            Return NameOf([и])
        End Function
        Public Shared Function [й](ParamArray args As Object()) As String
            Return NameOf([й])
        End Function
        Public Shared Function [о](ParamArray args As Object()) As String
            Return NameOf([о])
        End Function
        Public Shared Function [п](ParamArray args As Object()) As String
            Return NameOf([п])
        End Function
        Public Shared Function [с](ParamArray args As Object()) As String
            Return NameOf([с])
        End Function
        Public Shared Function [у](ParamArray args As Object()) As String
            Return NameOf([у])
        End Function
        Public Shared Function [ы](ParamArray args As Object()) As String
            Return NameOf([ы])
        End Function
        Public Shared Function [ѓ](ParamArray args As Object()) As String
            Return NameOf([ѓ])
        End Function
        Public Shared Function [є](ParamArray args As Object()) As String
            Return NameOf([є])
        End Function
        Public Shared Function [ѕ](ParamArray args As Object()) As String
            Return NameOf([ѕ])
        End Function
        Public Shared Function [і](ParamArray args As Object()) As String
            Return NameOf([і])
        End Function
        Public Shared Function [ћ](ParamArray args As Object()) As String
            Return NameOf([ћ])
        End Function
        Public Shared Function [ќ](ParamArray args As Object()) As String
            Return NameOf([ќ])
        End Function
        Public Shared Function [ў](ParamArray args As Object()) As String
            Return NameOf([ў])
        End Function
        Public Shared Function [ң](ParamArray args As Object()) As String
            Return NameOf([ң])
        End Function
        Public Shared Function [ҳ](ParamArray args As Object()) As String
            Return NameOf([ҳ])
        End Function
        Public Shared Function [Ҹ](ParamArray args As Object()) As String
            Return NameOf([Ҹ])
        End Function
        Public Shared Function [Һ](ParamArray args As Object()) As String
            Return NameOf([Һ])
        End Function
        Public Shared Function [Ә](ParamArray args As Object()) As String
            Return NameOf([Ә])
        End Function
        Public Shared Function [Ө](ParamArray args As Object()) As String
            Return NameOf([Ө])
        End Function
    End Class
End Namespace
