' AdvancedSearchRuleWizard.StringResources: the string table of the search rule wizard's pages and the search
' form, which the first commit calls and does not hold. Each member is a placeholder that returns its own name.
Namespace AdvancedSearchRuleWizard
Friend NotInheritable Class StringResources

    Private Sub New()
    End Sub

    Friend Shared Function DefaultMetadataFolder() As String
        Return NameOf(DefaultMetadataFolder)
    End Function
    Friend Shared Function EssentialMessage() As String
        Return NameOf(EssentialMessage)
    End Function
    Friend Shared Function FavoriteSettingsFileName() As String
        Return NameOf(FavoriteSettingsFileName)
    End Function
    Friend Shared Function InvalidFolderNameTitle() As String
        Return NameOf(InvalidFolderNameTitle)
    End Function
    Friend Shared Function LogModuleName() As String
        Return NameOf(LogModuleName)
    End Function
    Friend Shared Function LogSearchContext() As String
        Return NameOf(LogSearchContext)
    End Function
    Friend Shared Function PageDescription() As String
        Return NameOf(PageDescription)
    End Function
    Friend Shared Function PageTitle() As String
        Return NameOf(PageTitle)
    End Function
    Friend Shared Function Valid_FileSystemExportPath_Empty() As String
        Return NameOf(Valid_FileSystemExportPath_Empty)
    End Function
    Friend Shared Function Valid_FileSystemExportPath_InvalidFolderName() As String
        Return NameOf(Valid_FileSystemExportPath_InvalidFolderName)
    End Function
    Friend Shared Function bnq() As String
        Return NameOf(bnq)
    End Function
    Friend Shared Function bnr() As String
        Return NameOf(bnr)
    End Function
    Friend Shared Function cjl() As String
        Return NameOf(cjl)
    End Function
    Friend Shared Function ckc() As String
        Return NameOf(ckc)
    End Function
    Friend Shared Function cke() As String
        Return NameOf(cke)
    End Function
    Friend Shared Function cqt() As String
        Return NameOf(cqt)
    End Function
    Friend Shared Function crv() As String
        Return NameOf(crv)
    End Function
    Friend Shared Function ctd() As String
        Return NameOf(ctd)
    End Function
    Friend Shared Function cuk() As String
        Return NameOf(cuk)
    End Function
    Friend Shared Function cuy() As String
        Return NameOf(cuy)
    End Function
    Friend Shared Function cwu() As String
        Return NameOf(cwu)
    End Function
    Friend Shared Function cyl() As String
        Return NameOf(cyl)
    End Function
    Friend Shared Function dgl() As String
        Return NameOf(dgl)
    End Function
    Friend Shared Function dgn() As String
        Return NameOf(dgn)
    End Function
    Friend Shared Function dgx() As String
        Return NameOf(dgx)
    End Function
    Friend Shared Function dhx() As String
        Return NameOf(dhx)
    End Function
    Friend Shared Function dhz() As String
        Return NameOf(dhz)
    End Function
    Friend Shared Function dib() As String
        Return NameOf(dib)
    End Function
    Friend Shared Function dja() As String
        Return NameOf(dja)
    End Function
    Friend Shared Function djk() As String
        Return NameOf(djk)
    End Function
    Friend Shared Function dqk() As String
        Return NameOf(dqk)
    End Function
    Friend Shared Function eat() As String
        Return NameOf(eat)
    End Function
    Friend Shared Function eau() As String
        Return NameOf(eau)
    End Function
    Friend Shared Function eav() As String
        Return NameOf(eav)
    End Function
    Friend Shared Function eay() As String
        Return NameOf(eay)
    End Function
    Friend Shared Function ebb() As String
        Return NameOf(ebb)
    End Function
    Friend Shared Function ebd() As String
        Return NameOf(ebd)
    End Function
    Friend Shared Function ebg() As String
        Return NameOf(ebg)
    End Function
    Friend Shared Function ebi() As String
        Return NameOf(ebi)
    End Function
    Friend Shared Function ebl() As String
        Return NameOf(ebl)
    End Function
    Friend Shared Function ebs() As String
        Return NameOf(ebs)
    End Function
    Friend Shared Function ebv() As String
        Return NameOf(ebv)
    End Function
    Friend Shared Function eby() As String
        Return NameOf(eby)
    End Function
    Friend Shared Function ebz() As String
        Return NameOf(ebz)
    End Function
    Friend Shared Function ech() As String
        Return NameOf(ech)
    End Function
    Friend Shared Function eci() As String
        Return NameOf(eci)
    End Function
    Friend Shared Function ecl() As String
        Return NameOf(ecl)
    End Function
    Friend Shared Function ecm() As String
        Return NameOf(ecm)
    End Function
    Friend Shared Function ecn() As String
        Return NameOf(ecn)
    End Function
    Friend Shared Function ecp() As String
        Return NameOf(ecp)
    End Function
    Friend Shared Function ewm() As String
        Return NameOf(ewm)
    End Function
    Friend Shared Function ewn() As String
        Return NameOf(ewn)
    End Function
    Friend Shared Function ewo() As String
        Return NameOf(ewo)
    End Function
    Friend Shared Function ewp() As String
        Return NameOf(ewp)
    End Function
    Friend Shared Function ewq() As String
        Return NameOf(ewq)
    End Function
    Friend Shared Function ewr() As String
        Return NameOf(ewr)
    End Function
    Friend Shared Function ews() As String
        Return NameOf(ews)
    End Function
    Friend Shared Function ewt() As String
        Return NameOf(ewt)
    End Function
    Friend Shared Function ewu() As String
        Return NameOf(ewu)
    End Function
    Friend Shared Function ewv() As String
        Return NameOf(ewv)
    End Function
    Friend Shared Function eww() As String
        Return NameOf(eww)
    End Function
    Friend Shared Function ewx() As String
        Return NameOf(ewx)
    End Function
    Friend Shared Function ewy() As String
        Return NameOf(ewy)
    End Function
    Friend Shared Function ewz() As String
        Return NameOf(ewz)
    End Function
    Friend Shared Function exa() As String
        Return NameOf(exa)
    End Function
    Friend Shared Function exb() As String
        Return NameOf(exb)
    End Function
    Friend Shared Function exc() As String
        Return NameOf(exc)
    End Function
    Friend Shared Function exd() As String
        Return NameOf(exd)
    End Function
    Friend Shared Function exe() As String
        Return NameOf(exe)
    End Function
    Friend Shared Function exf() As String
        Return NameOf(exf)
    End Function
    Friend Shared Function exg() As String
        Return NameOf(exg)
    End Function
    Friend Shared Function exh() As String
        Return NameOf(exh)
    End Function
    Friend Shared Function exi() As String
        Return NameOf(exi)
    End Function
    Friend Shared Function exj() As String
        Return NameOf(exj)
    End Function
    Friend Shared Function eyr() As String
        Return NameOf(eyr)
    End Function
    Friend Shared Function ª() As String
        Return NameOf(ª)
    End Function
    Friend Shared Function ªª() As String
        Return NameOf(ªª)
    End Function
    Friend Shared Function ªΌ() As String
        Return NameOf(ªΌ)
    End Function
    Friend Shared Function ªΎ() As String
        Return NameOf(ªΎ)
    End Function
    Friend Shared Function ªΒ() As String
        Return NameOf(ªΒ)
    End Function
    Friend Shared Function ªΓ() As String
        Return NameOf(ªΓ)
    End Function
    Friend Shared Function ªΘ() As String
        Return NameOf(ªΘ)
    End Function
    Friend Shared Function ªε() As String
        Return NameOf(ªε)
    End Function
    Friend Shared Function ªμ() As String
        Return NameOf(ªμ)
    End Function
    Friend Shared Function ªν() As String
        Return NameOf(ªν)
    End Function
    Friend Shared Function ªς() As String
        Return NameOf(ªς)
    End Function
    Friend Shared Function ªЪ() As String
        Return NameOf(ªЪ)
    End Function
    Friend Shared Function ªЫ() As String
        Return NameOf(ªЫ)
    End Function
    Friend Shared Function ªЬ() As String
        Return NameOf(ªЬ)
    End Function
    Friend Shared Function ªЭ() As String
        Return NameOf(ªЭ)
    End Function
    Friend Shared Function ªЮ() As String
        Return NameOf(ªЮ)
    End Function
    Friend Shared Function ªЯ() As String
        Return NameOf(ªЯ)
    End Function
    Friend Shared Function ªа() As String
        Return NameOf(ªа)
    End Function
    Friend Shared Function ªб() As String
        Return NameOf(ªб)
    End Function
    Friend Shared Function ªв() As String
        Return NameOf(ªв)
    End Function
    Friend Shared Function ªг() As String
        Return NameOf(ªг)
    End Function
    Friend Shared Function ªд() As String
        Return NameOf(ªд)
    End Function
    Friend Shared Function ªе() As String
        Return NameOf(ªе)
    End Function
    Friend Shared Function ªж() As String
        Return NameOf(ªж)
    End Function
    Friend Shared Function ªз() As String
        Return NameOf(ªз)
    End Function
    Friend Shared Function ªи() As String
        Return NameOf(ªи)
    End Function
    Friend Shared Function ªй() As String
        Return NameOf(ªй)
    End Function
    Friend Shared Function ªк() As String
        Return NameOf(ªк)
    End Function
    Friend Shared Function ªл() As String
        Return NameOf(ªл)
    End Function
    Friend Shared Function ªм() As String
        Return NameOf(ªм)
    End Function
    Friend Shared Function ªн() As String
        Return NameOf(ªн)
    End Function
    Friend Shared Function ªо() As String
        Return NameOf(ªо)
    End Function
    Friend Shared Function ªп() As String
        Return NameOf(ªп)
    End Function
    Friend Shared Function ªр() As String
        Return NameOf(ªр)
    End Function
    Friend Shared Function ªс() As String
        Return NameOf(ªс)
    End Function
    Friend Shared Function ªт() As String
        Return NameOf(ªт)
    End Function
    Friend Shared Function ªу() As String
        Return NameOf(ªу)
    End Function
    Friend Shared Function ªф() As String
        Return NameOf(ªф)
    End Function
    Friend Shared Function ªц() As String
        Return NameOf(ªц)
    End Function
    Friend Shared Function ªч() As String
        Return NameOf(ªч)
    End Function
    Friend Shared Function ªш() As String
        Return NameOf(ªш)
    End Function
    Friend Shared Function ªё() As String
        Return NameOf(ªё)
    End Function
    Friend Shared Function ªђ() As String
        Return NameOf(ªђ)
    End Function
    Friend Shared Function ªѓ() As String
        Return NameOf(ªѓ)
    End Function
    Friend Shared Function ªє() As String
        Return NameOf(ªє)
    End Function
    Friend Shared Function ªѕ() As String
        Return NameOf(ªѕ)
    End Function
    Friend Shared Function ªі() As String
        Return NameOf(ªі)
    End Function
    Friend Shared Function ªї() As String
        Return NameOf(ªї)
    End Function
    Friend Shared Function ªј() As String
        Return NameOf(ªј)
    End Function
    Friend Shared Function ªљ() As String
        Return NameOf(ªљ)
    End Function
    Friend Shared Function ªњ() As String
        Return NameOf(ªњ)
    End Function
    Friend Shared Function ªћ() As String
        Return NameOf(ªћ)
    End Function
    Friend Shared Function ªґ() As String
        Return NameOf(ªґ)
    End Function
    Friend Shared Function ªғ() As String
        Return NameOf(ªғ)
    End Function
    Friend Shared Function ªҖ() As String
        Return NameOf(ªҖ)
    End Function
    Friend Shared Function ªҚ() As String
        Return NameOf(ªҚ)
    End Function
    Friend Shared Function ªҜ() As String
        Return NameOf(ªҜ)
    End Function
    Friend Shared Function ªҢ() As String
        Return NameOf(ªҢ)
    End Function
    Friend Shared Function ªҰ() As String
        Return NameOf(ªҰ)
    End Function
    Friend Shared Function ªҲ() As String
        Return NameOf(ªҲ)
    End Function
    Friend Shared Function ªҸ() As String
        Return NameOf(ªҸ)
    End Function
    Friend Shared Function ªһ() As String
        Return NameOf(ªһ)
    End Function
    Friend Shared Function ªӘ() As String
        Return NameOf(ªӘ)
    End Function
    Friend Shared Function ªӨ() As String
        Return NameOf(ªӨ)
    End Function
    Friend Shared Function Ύ() As String
        Return NameOf(Ύ)
    End Function
    Friend Shared Function Β() As String
        Return NameOf(Β)
    End Function
    Friend Shared Function Γ() As String
        Return NameOf(Γ)
    End Function
    Friend Shared Function Δ() As String
        Return NameOf(Δ)
    End Function
    Friend Shared Function α() As String
        Return NameOf(α)
    End Function
    Friend Shared Function ι() As String
        Return NameOf(ι)
    End Function
    Friend Shared Function λ() As String
        Return NameOf(λ)
    End Function
    Friend Shared Function υ() As String
        Return NameOf(υ)
    End Function
    Friend Shared Function Ћ() As String
        Return NameOf(Ћ)
    End Function
    Friend Shared Function С() As String
        Return NameOf(С)
    End Function
    Friend Shared Function Ы() As String
        Return NameOf(Ы)
    End Function
    Friend Shared Function һ() As String
        Return NameOf(һ)
    End Function

    Friend Shared Function ªσ() As String
        Return NameOf(ªσ)
    End Function
End Class
End Namespace
