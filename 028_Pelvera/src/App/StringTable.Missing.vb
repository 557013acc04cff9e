' Members of App.StringTable that the engine calls and the first commit's table does not hold.
' Each is a placeholder that returns its own name; the table's own byte block is untouched.
Namespace App
    Partial Friend NotInheritable Class StringTable
        Friend Shared Function AuthorKey() As String
            Return NameOf(AuthorKey)
        End Function
        Friend Shared Function BuildNumberKey() As String
            Return NameOf(BuildNumberKey)
        End Function
        Friend Shared Function CleanupMethodName() As String
            Return NameOf(CleanupMethodName)
        End Function
        Friend Shared Function CommentsKey() As String
            Return NameOf(CommentsKey)
        End Function
        Friend Shared Function CompressedFileSizeKey() As String
            Return NameOf(CompressedFileSizeKey)
        End Function
        Friend Shared Function CreatedDateKey() As String
            Return NameOf(CreatedDateKey)
        End Function
        Friend Shared Function CreatorKey() As String
            Return NameOf(CreatorKey)
        End Function
        Friend Shared Function CustomValuePrefix() As String
            Return NameOf(CustomValuePrefix)
        End Function
        Friend Shared Function DoubleQuotesMethodName() As String
            Return NameOf(DoubleQuotesMethodName)
        End Function
        Friend Shared Function EmptyCustomValue() As String
            Return NameOf(EmptyCustomValue)
        End Function
        Friend Shared Function ErrorMessagePrefix() As String
            Return NameOf(ErrorMessagePrefix)
        End Function
        Friend Shared Function ExtensionKey() As String
            Return NameOf(ExtensionKey)
        End Function
        Friend Shared Function FieldSeparator() As String
            Return NameOf(FieldSeparator)
        End Function
        Friend Shared Function FileAccessError() As String
            Return NameOf(FileAccessError)
        End Function
        Friend Shared Function FileDescriptionKey() As String
            Return NameOf(FileDescriptionKey)
        End Function
        Friend Shared Function FileStreamError() As String
            Return NameOf(FileStreamError)
        End Function
        Friend Shared Function GetFilePropertiesName() As String
            Return NameOf(GetFilePropertiesName)
        End Function
        Friend Shared Function HelperLogModuleName() As String
            Return NameOf(HelperLogModuleName)
        End Function
        Friend Shared Function IsValidCustomPropertyName() As String
            Return NameOf(IsValidCustomPropertyName)
        End Function
        Friend Shared Function IsValidUserInputName() As String
            Return NameOf(IsValidUserInputName)
        End Function
        Friend Shared Function KeywordsKey() As String
            Return NameOf(KeywordsKey)
        End Function
        Friend Shared Function LogModuleName() As String
            Return NameOf(LogModuleName)
        End Function
        Friend Shared Function MajorVersionKey() As String
            Return NameOf(MajorVersionKey)
        End Function
        Friend Shared Function MinorVersionKey() As String
            Return NameOf(MinorVersionKey)
        End Function
        Friend Shared Function ModifiedDateKey() As String
            Return NameOf(ModifiedDateKey)
        End Function
        Friend Shared Function OpenFileError() As String
            Return NameOf(OpenFileError)
        End Function
        Friend Shared Function PathSeparator() As String
            Return NameOf(PathSeparator)
        End Function
        Friend Shared Function ProductNamesKey() As String
            Return NameOf(ProductNamesKey)
        End Function
        Friend Shared Function PropertySeparator() As String
            Return NameOf(PropertySeparator)
        End Function
        Friend Shared Function QuoteText() As String
            Return NameOf(QuoteText)
        End Function
        Friend Shared Function QuotesMethodName() As String
            Return NameOf(QuotesMethodName)
        End Function
        Friend Shared Function ReadPropertiesError() As String
            Return NameOf(ReadPropertiesError)
        End Function
        Friend Shared Function StockSupportNumberKey() As String
            Return NameOf(StockSupportNumberKey)
        End Function
        Friend Shared Function SubjectKey() As String
            Return NameOf(SubjectKey)
        End Function
        Friend Shared Function TableFormatName() As String
            Return NameOf(TableFormatName)
        End Function
        Friend Shared Function TitleKey() As String
            Return NameOf(TitleKey)
        End Function
        Friend Shared Function ValueSeparator() As String
            Return NameOf(ValueSeparator)
        End Function
        Friend Shared Function VariationKey() As String
            Return NameOf(VariationKey)
        End Function
        Friend Shared Function WriteEntryError() As String
            Return NameOf(WriteEntryError)
        End Function
        Friend Shared Function WriteFileEntryName() As String
            Return NameOf(WriteFileEntryName)
        End Function
        Friend Shared Function ErrorLogCategory() As String
            Return NameOf(ErrorLogCategory)
        End Function
        Friend Shared Function ErrorLogMessage() As String
            Return NameOf(ErrorLogMessage)
        End Function
        Friend Shared Function ErrorLogSource() As String
            Return NameOf(ErrorLogSource)
        End Function
        Friend Shared Function ExceptionPrefix() As String
            Return NameOf(ExceptionPrefix)
        End Function
        Friend Shared Function ExcludeSubFoldersOption() As String
            Return NameOf(ExcludeSubFoldersOption)
        End Function
        Friend Shared Function ExportErrorText1() As String
            Return NameOf(ExportErrorText1)
        End Function
        Friend Shared Function ExportErrorText2() As String
            Return NameOf(ExportErrorText2)
        End Function
        Friend Shared Function ExportErrorText3() As String
            Return NameOf(ExportErrorText3)
        End Function
        Friend Shared Function FileType01() As String
            Return NameOf(FileType01)
        End Function
        Friend Shared Function FileType01Text() As String
            Return NameOf(FileType01Text)
        End Function
        Friend Shared Function FileType02() As String
            Return NameOf(FileType02)
        End Function
        Friend Shared Function FileType02Text() As String
            Return NameOf(FileType02Text)
        End Function
        Friend Shared Function FileType03() As String
            Return NameOf(FileType03)
        End Function
        Friend Shared Function FileType03Text() As String
            Return NameOf(FileType03Text)
        End Function
        Friend Shared Function FileType04() As String
            Return NameOf(FileType04)
        End Function
        Friend Shared Function FileType04Text() As String
            Return NameOf(FileType04Text)
        End Function
        Friend Shared Function FileType05() As String
            Return NameOf(FileType05)
        End Function
        Friend Shared Function FileType05Text() As String
            Return NameOf(FileType05Text)
        End Function
        Friend Shared Function FileType06() As String
            Return NameOf(FileType06)
        End Function
        Friend Shared Function FileType06Text() As String
            Return NameOf(FileType06Text)
        End Function
        Friend Shared Function FileType07() As String
            Return NameOf(FileType07)
        End Function
        Friend Shared Function FileType07Text() As String
            Return NameOf(FileType07Text)
        End Function
        Friend Shared Function FileType08() As String
            Return NameOf(FileType08)
        End Function
        Friend Shared Function FileType08Text() As String
            Return NameOf(FileType08Text)
        End Function
        Friend Shared Function FileType09() As String
            Return NameOf(FileType09)
        End Function
        Friend Shared Function FileType09Text() As String
            Return NameOf(FileType09Text)
        End Function
        Friend Shared Function FileType10() As String
            Return NameOf(FileType10)
        End Function
        Friend Shared Function FileType10Text() As String
            Return NameOf(FileType10Text)
        End Function
        Friend Shared Function FileType11() As String
            Return NameOf(FileType11)
        End Function
        Friend Shared Function FileType11Text() As String
            Return NameOf(FileType11Text)
        End Function
        Friend Shared Function FileType12() As String
            Return NameOf(FileType12)
        End Function
        Friend Shared Function FileType12Text() As String
            Return NameOf(FileType12Text)
        End Function
        Friend Shared Function FileType13() As String
            Return NameOf(FileType13)
        End Function
        Friend Shared Function FileType13Text() As String
            Return NameOf(FileType13Text)
        End Function
        Friend Shared Function FileType14() As String
            Return NameOf(FileType14)
        End Function
        Friend Shared Function FileType14Text() As String
            Return NameOf(FileType14Text)
        End Function
        Friend Shared Function FileType15() As String
            Return NameOf(FileType15)
        End Function
        Friend Shared Function FileType15Text() As String
            Return NameOf(FileType15Text)
        End Function
        Friend Shared Function FileType16() As String
            Return NameOf(FileType16)
        End Function
        Friend Shared Function FileType16Text() As String
            Return NameOf(FileType16Text)
        End Function
        Friend Shared Function FileType17() As String
            Return NameOf(FileType17)
        End Function
        Friend Shared Function FileType17Text() As String
            Return NameOf(FileType17Text)
        End Function
        Friend Shared Function FileType18() As String
            Return NameOf(FileType18)
        End Function
        Friend Shared Function FileType18Text() As String
            Return NameOf(FileType18Text)
        End Function
        Friend Shared Function FileType19() As String
            Return NameOf(FileType19)
        End Function
        Friend Shared Function FileType19Text() As String
            Return NameOf(FileType19Text)
        End Function
        Friend Shared Function FileType20() As String
            Return NameOf(FileType20)
        End Function
        Friend Shared Function FileType20Text() As String
            Return NameOf(FileType20Text)
        End Function
        Friend Shared Function FileType21() As String
            Return NameOf(FileType21)
        End Function
        Friend Shared Function FileType21Text() As String
            Return NameOf(FileType21Text)
        End Function
        Friend Shared Function FileType22() As String
            Return NameOf(FileType22)
        End Function
        Friend Shared Function FileType22Text() As String
            Return NameOf(FileType22Text)
        End Function
        Friend Shared Function FileType23() As String
            Return NameOf(FileType23)
        End Function
        Friend Shared Function FileType23Text() As String
            Return NameOf(FileType23Text)
        End Function
        Friend Shared Function FileType24() As String
            Return NameOf(FileType24)
        End Function
        Friend Shared Function FileType24Text() As String
            Return NameOf(FileType24Text)
        End Function
        Friend Shared Function FileType25() As String
            Return NameOf(FileType25)
        End Function
        Friend Shared Function FileType25Text() As String
            Return NameOf(FileType25Text)
        End Function
        Friend Shared Function FileType26() As String
            Return NameOf(FileType26)
        End Function
        Friend Shared Function FileType26Text() As String
            Return NameOf(FileType26Text)
        End Function
        Friend Shared Function FileType27() As String
            Return NameOf(FileType27)
        End Function
        Friend Shared Function FileType27Text() As String
            Return NameOf(FileType27Text)
        End Function
        Friend Shared Function FileType28() As String
            Return NameOf(FileType28)
        End Function
        Friend Shared Function FileType28Text() As String
            Return NameOf(FileType28Text)
        End Function
        Friend Shared Function FileType29() As String
            Return NameOf(FileType29)
        End Function
        Friend Shared Function FileType29Text() As String
            Return NameOf(FileType29Text)
        End Function
        Friend Shared Function FileType30() As String
            Return NameOf(FileType30)
        End Function
        Friend Shared Function FileType30Text() As String
            Return NameOf(FileType30Text)
        End Function
        Friend Shared Function FileType31() As String
            Return NameOf(FileType31)
        End Function
        Friend Shared Function FileType31Text() As String
            Return NameOf(FileType31Text)
        End Function
        Friend Shared Function FileType32() As String
            Return NameOf(FileType32)
        End Function
        Friend Shared Function FileType32Text() As String
            Return NameOf(FileType32Text)
        End Function
        Friend Shared Function FileType33() As String
            Return NameOf(FileType33)
        End Function
        Friend Shared Function FileType33Text() As String
            Return NameOf(FileType33Text)
        End Function
        Friend Shared Function FileType34() As String
            Return NameOf(FileType34)
        End Function
        Friend Shared Function FileType34Text() As String
            Return NameOf(FileType34Text)
        End Function
        Friend Shared Function FileType35() As String
            Return NameOf(FileType35)
        End Function
        Friend Shared Function FileType35Text() As String
            Return NameOf(FileType35Text)
        End Function
        Friend Shared Function FileType36() As String
            Return NameOf(FileType36)
        End Function
        Friend Shared Function FileType36Text() As String
            Return NameOf(FileType36Text)
        End Function
        Friend Shared Function FileType37() As String
            Return NameOf(FileType37)
        End Function
        Friend Shared Function FileType37Text() As String
            Return NameOf(FileType37Text)
        End Function
        Friend Shared Function FileType38() As String
            Return NameOf(FileType38)
        End Function
        Friend Shared Function FileType38Text() As String
            Return NameOf(FileType38Text)
        End Function
        Friend Shared Function FileType39() As String
            Return NameOf(FileType39)
        End Function
        Friend Shared Function FileType39Text() As String
            Return NameOf(FileType39Text)
        End Function
        Friend Shared Function FileType40() As String
            Return NameOf(FileType40)
        End Function
        Friend Shared Function FileType40Text() As String
            Return NameOf(FileType40Text)
        End Function
        Friend Shared Function FileType41() As String
            Return NameOf(FileType41)
        End Function
        Friend Shared Function FileType41Text() As String
            Return NameOf(FileType41Text)
        End Function
        Friend Shared Function FileType42() As String
            Return NameOf(FileType42)
        End Function
        Friend Shared Function FileType42Text() As String
            Return NameOf(FileType42Text)
        End Function
        Friend Shared Function FileType43() As String
            Return NameOf(FileType43)
        End Function
        Friend Shared Function FileType43Text() As String
            Return NameOf(FileType43Text)
        End Function
        Friend Shared Function FileType44() As String
            Return NameOf(FileType44)
        End Function
        Friend Shared Function FileType44Text() As String
            Return NameOf(FileType44Text)
        End Function
        Friend Shared Function FileType45() As String
            Return NameOf(FileType45)
        End Function
        Friend Shared Function FileType45Text() As String
            Return NameOf(FileType45Text)
        End Function
        Friend Shared Function FileType46() As String
            Return NameOf(FileType46)
        End Function
        Friend Shared Function FileType46Text() As String
            Return NameOf(FileType46Text)
        End Function
        Friend Shared Function FileType47() As String
            Return NameOf(FileType47)
        End Function
        Friend Shared Function FileType47Text() As String
            Return NameOf(FileType47Text)
        End Function
        Friend Shared Function FolderPathColumnName() As String
            Return NameOf(FolderPathColumnName)
        End Function
        Friend Shared Function Group01() As String
            Return NameOf(Group01)
        End Function
        Friend Shared Function Group02() As String
            Return NameOf(Group02)
        End Function
        Friend Shared Function Group03() As String
            Return NameOf(Group03)
        End Function
        Friend Shared Function Group04() As String
            Return NameOf(Group04)
        End Function
        Friend Shared Function Group05() As String
            Return NameOf(Group05)
        End Function
        Friend Shared Function Group06() As String
            Return NameOf(Group06)
        End Function
        Friend Shared Function Group07() As String
            Return NameOf(Group07)
        End Function
        Friend Shared Function Group08() As String
            Return NameOf(Group08)
        End Function
        Friend Shared Function Group09() As String
            Return NameOf(Group09)
        End Function
        Friend Shared Function Group10() As String
            Return NameOf(Group10)
        End Function
        Friend Shared Function Group11() As String
            Return NameOf(Group11)
        End Function
        Friend Shared Function Group12() As String
            Return NameOf(Group12)
        End Function
        Friend Shared Function Group13() As String
            Return NameOf(Group13)
        End Function
        Friend Shared Function Group14() As String
            Return NameOf(Group14)
        End Function
        Friend Shared Function Group15() As String
            Return NameOf(Group15)
        End Function
        Friend Shared Function Group16() As String
            Return NameOf(Group16)
        End Function
        Friend Shared Function Group17() As String
            Return NameOf(Group17)
        End Function
        Friend Shared Function Group18() As String
            Return NameOf(Group18)
        End Function
        Friend Shared Function Group19() As String
            Return NameOf(Group19)
        End Function
        Friend Shared Function Group20() As String
            Return NameOf(Group20)
        End Function
        Friend Shared Function Group21() As String
            Return NameOf(Group21)
        End Function
        Friend Shared Function Group22() As String
            Return NameOf(Group22)
        End Function
        Friend Shared Function Group23() As String
            Return NameOf(Group23)
        End Function
        Friend Shared Function Group24() As String
            Return NameOf(Group24)
        End Function
        Friend Shared Function Group25() As String
            Return NameOf(Group25)
        End Function
        Friend Shared Function Group26() As String
            Return NameOf(Group26)
        End Function
        Friend Shared Function Group27() As String
            Return NameOf(Group27)
        End Function
        Friend Shared Function Group28() As String
            Return NameOf(Group28)
        End Function
        Friend Shared Function Group29() As String
            Return NameOf(Group29)
        End Function
        Friend Shared Function Group30() As String
            Return NameOf(Group30)
        End Function
        Friend Shared Function Group31() As String
            Return NameOf(Group31)
        End Function
        Friend Shared Function Group32() As String
            Return NameOf(Group32)
        End Function
        Friend Shared Function Group33() As String
            Return NameOf(Group33)
        End Function
        Friend Shared Function Group34() As String
            Return NameOf(Group34)
        End Function
        Friend Shared Function Group35() As String
            Return NameOf(Group35)
        End Function
        Friend Shared Function Group36() As String
            Return NameOf(Group36)
        End Function
        Friend Shared Function Group37() As String
            Return NameOf(Group37)
        End Function
        Friend Shared Function Group38() As String
            Return NameOf(Group38)
        End Function
        Friend Shared Function Group39() As String
            Return NameOf(Group39)
        End Function
        Friend Shared Function Group40() As String
            Return NameOf(Group40)
        End Function
        Friend Shared Function Group41() As String
            Return NameOf(Group41)
        End Function
        Friend Shared Function Group42() As String
            Return NameOf(Group42)
        End Function
        Friend Shared Function Group43() As String
            Return NameOf(Group43)
        End Function
        Friend Shared Function Group44() As String
            Return NameOf(Group44)
        End Function
        Friend Shared Function Group45() As String
            Return NameOf(Group45)
        End Function
        Friend Shared Function Group46() As String
            Return NameOf(Group46)
        End Function
        Friend Shared Function Group47() As String
            Return NameOf(Group47)
        End Function
        Friend Shared Function IncludeSubFoldersOption() As String
            Return NameOf(IncludeSubFoldersOption)
        End Function
        Friend Shared Function LogSource() As String
            Return NameOf(LogSource)
        End Function
        Friend Shared Function MetadataFileFormat1() As String
            Return NameOf(MetadataFileFormat1)
        End Function
        Friend Shared Function MetadataFileFormat2() As String
            Return NameOf(MetadataFileFormat2)
        End Function
        Friend Shared Function MetadataFileFormat3() As String
            Return NameOf(MetadataFileFormat3)
        End Function
        Friend Shared Function MoveItemsContext() As String
            Return NameOf(MoveItemsContext)
        End Function
        Friend Shared Function SelectSubFolderOptionMessage() As String
            Return NameOf(SelectSubFolderOptionMessage)
        End Function
        Friend Shared Function SubFolderOptionColumnName() As String
            Return NameOf(SubFolderOptionColumnName)
        End Function
        Friend Shared Function aaa() As String
            Return NameOf(aaa)
        End Function
        Friend Shared Function aab() As String
            Return NameOf(aab)
        End Function
        Friend Shared Function aac() As String
            Return NameOf(aac)
        End Function
        Friend Shared Function aad() As String
            Return NameOf(aad)
        End Function
        Friend Shared Function aae() As String
            Return NameOf(aae)
        End Function
        Friend Shared Function aaf() As String
            Return NameOf(aaf)
        End Function
        Friend Shared Function aag() As String
            Return NameOf(aag)
        End Function
        Friend Shared Function aah() As String
            Return NameOf(aah)
        End Function
        Friend Shared Function aai() As String
            Return NameOf(aai)
        End Function
        Friend Shared Function aaj() As String
            Return NameOf(aaj)
        End Function
        Friend Shared Function aak() As String
            Return NameOf(aak)
        End Function
        Friend Shared Function aal() As String
            Return NameOf(aal)
        End Function
        Friend Shared Function aam() As String
            Return NameOf(aam)
        End Function
        Friend Shared Function aan() As String
            Return NameOf(aan)
        End Function
        Friend Shared Function aao() As String
            Return NameOf(aao)
        End Function
        Friend Shared Function aap() As String
            Return NameOf(aap)
        End Function
        Friend Shared Function aaq() As String
            Return NameOf(aaq)
        End Function
        Friend Shared Function aar() As String
            Return NameOf(aar)
        End Function
        Friend Shared Function aas() As String
            Return NameOf(aas)
        End Function
        Friend Shared Function aat() As String
            Return NameOf(aat)
        End Function
        Friend Shared Function aau() As String
            Return NameOf(aau)
        End Function
        Friend Shared Function aav() As String
            Return NameOf(aav)
        End Function
        Friend Shared Function aaw() As String
            Return NameOf(aaw)
        End Function
        Friend Shared Function aax() As String
            Return NameOf(aax)
        End Function
        Friend Shared Function aay() As String
            Return NameOf(aay)
        End Function
        Friend Shared Function aaz() As String
            Return NameOf(aaz)
        End Function
        Friend Shared Function aba() As String
            Return NameOf(aba)
        End Function
        Friend Shared Function abb() As String
            Return NameOf(abb)
        End Function
        Friend Shared Function abc() As String
            Return NameOf(abc)
        End Function
        Friend Shared Function abd() As String
            Return NameOf(abd)
        End Function
        Friend Shared Function abe() As String
            Return NameOf(abe)
        End Function
        Friend Shared Function abf() As String
            Return NameOf(abf)
        End Function
        Friend Shared Function abg() As String
            Return NameOf(abg)
        End Function
        Friend Shared Function abh() As String
            Return NameOf(abh)
        End Function
        Friend Shared Function abi() As String
            Return NameOf(abi)
        End Function
        Friend Shared Function abj() As String
            Return NameOf(abj)
        End Function
        Friend Shared Function abk() As String
            Return NameOf(abk)
        End Function
        Friend Shared Function abl() As String
            Return NameOf(abl)
        End Function
        Friend Shared Function abm() As String
            Return NameOf(abm)
        End Function
        Friend Shared Function abn() As String
            Return NameOf(abn)
        End Function
        Friend Shared Function abo() As String
            Return NameOf(abo)
        End Function
        Friend Shared Function abp() As String
            Return NameOf(abp)
        End Function
        Friend Shared Function abq() As String
            Return NameOf(abq)
        End Function
        Friend Shared Function abr() As String
            Return NameOf(abr)
        End Function
        Friend Shared Function abs() As String
            Return NameOf(abs)
        End Function
        Friend Shared Function abt() As String
            Return NameOf(abt)
        End Function
        Friend Shared Function abu() As String
            Return NameOf(abu)
        End Function
        Friend Shared Function abv() As String
            Return NameOf(abv)
        End Function
        Friend Shared Function abw() As String
            Return NameOf(abw)
        End Function
        Friend Shared Function abx() As String
            Return NameOf(abx)
        End Function
        Friend Shared Function aby() As String
            Return NameOf(aby)
        End Function
        Friend Shared Function abz() As String
            Return NameOf(abz)
        End Function
        Friend Shared Function aca() As String
            Return NameOf(aca)
        End Function
        Friend Shared Function acb() As String
            Return NameOf(acb)
        End Function
        Friend Shared Function acc() As String
            Return NameOf(acc)
        End Function
        Friend Shared Function acd() As String
            Return NameOf(acd)
        End Function
        Friend Shared Function ace() As String
            Return NameOf(ace)
        End Function
        Friend Shared Function acf() As String
            Return NameOf(acf)
        End Function
        Friend Shared Function acg() As String
            Return NameOf(acg)
        End Function
        Friend Shared Function ach() As String
            Return NameOf(ach)
        End Function
        Friend Shared Function aci() As String
            Return NameOf(aci)
        End Function
        Friend Shared Function acj() As String
            Return NameOf(acj)
        End Function
        Friend Shared Function ack() As String
            Return NameOf(ack)
        End Function
        Friend Shared Function acl() As String
            Return NameOf(acl)
        End Function
        Friend Shared Function acm() As String
            Return NameOf(acm)
        End Function
        Friend Shared Function acn() As String
            Return NameOf(acn)
        End Function
        Friend Shared Function aco() As String
            Return NameOf(aco)
        End Function
        Friend Shared Function acp() As String
            Return NameOf(acp)
        End Function
        Friend Shared Function acq() As String
            Return NameOf(acq)
        End Function
        Friend Shared Function acr() As String
            Return NameOf(acr)
        End Function
        Friend Shared Function acs() As String
            Return NameOf(acs)
        End Function
        Friend Shared Function act() As String
            Return NameOf(act)
        End Function
        Friend Shared Function acu() As String
            Return NameOf(acu)
        End Function
        Friend Shared Function acv() As String
            Return NameOf(acv)
        End Function
        Friend Shared Function acw() As String
            Return NameOf(acw)
        End Function
        Friend Shared Function acx() As String
            Return NameOf(acx)
        End Function
        Friend Shared Function acy() As String
            Return NameOf(acy)
        End Function
        Friend Shared Function acz() As String
            Return NameOf(acz)
        End Function
        Friend Shared Function ada() As String
            Return NameOf(ada)
        End Function
        Friend Shared Function adb() As String
            Return NameOf(adb)
        End Function
        Friend Shared Function adc() As String
            Return NameOf(adc)
        End Function
        Friend Shared Function ade() As String
            Return NameOf(ade)
        End Function
        Friend Shared Function adf() As String
            Return NameOf(adf)
        End Function
        Friend Shared Function adg() As String
            Return NameOf(adg)
        End Function
        Friend Shared Function adh() As String
            Return NameOf(adh)
        End Function
        Friend Shared Function adi() As String
            Return NameOf(adi)
        End Function
        Friend Shared Function adj() As String
            Return NameOf(adj)
        End Function
        Friend Shared Function adk() As String
            Return NameOf(adk)
        End Function
        Friend Shared Function adl() As String
            Return NameOf(adl)
        End Function
        Friend Shared Function adm() As String
            Return NameOf(adm)
        End Function
        Friend Shared Function adn() As String
            Return NameOf(adn)
        End Function
        Friend Shared Function ado() As String
            Return NameOf(ado)
        End Function
        Friend Shared Function adp() As String
            Return NameOf(adp)
        End Function
        Friend Shared Function adq() As String
            Return NameOf(adq)
        End Function
        Friend Shared Function adr() As String
            Return NameOf(adr)
        End Function
        Friend Shared Function ads() As String
            Return NameOf(ads)
        End Function
        Friend Shared Function adt() As String
            Return NameOf(adt)
        End Function
        Friend Shared Function adu() As String
            Return NameOf(adu)
        End Function
        Friend Shared Function adv() As String
            Return NameOf(adv)
        End Function
        Friend Shared Function adw() As String
            Return NameOf(adw)
        End Function
        Friend Shared Function adx() As String
            Return NameOf(adx)
        End Function
        Friend Shared Function ady() As String
            Return NameOf(ady)
        End Function
        Friend Shared Function adz() As String
            Return NameOf(adz)
        End Function
        Friend Shared Function aea() As String
            Return NameOf(aea)
        End Function
        Friend Shared Function aeb() As String
            Return NameOf(aeb)
        End Function
        Friend Shared Function aec() As String
            Return NameOf(aec)
        End Function
        Friend Shared Function aed() As String
            Return NameOf(aed)
        End Function
        Friend Shared Function aee() As String
            Return NameOf(aee)
        End Function
        Friend Shared Function aef() As String
            Return NameOf(aef)
        End Function
        Friend Shared Function aeg() As String
            Return NameOf(aeg)
        End Function
        Friend Shared Function aeh() As String
            Return NameOf(aeh)
        End Function
        Friend Shared Function aei() As String
            Return NameOf(aei)
        End Function
        Friend Shared Function aej() As String
            Return NameOf(aej)
        End Function
        Friend Shared Function aek() As String
            Return NameOf(aek)
        End Function
        Friend Shared Function ael() As String
            Return NameOf(ael)
        End Function
        Friend Shared Function aem() As String
            Return NameOf(aem)
        End Function
        Friend Shared Function aen() As String
            Return NameOf(aen)
        End Function
        Friend Shared Function aeo() As String
            Return NameOf(aeo)
        End Function
        Friend Shared Function aep() As String
            Return NameOf(aep)
        End Function
        Friend Shared Function aeq() As String
            Return NameOf(aeq)
        End Function
        Friend Shared Function aer() As String
            Return NameOf(aer)
        End Function
        Friend Shared Function aff() As String
            Return NameOf(aff)
        End Function
        Friend Shared Function afg() As String
            Return NameOf(afg)
        End Function
        Friend Shared Function afh() As String
            Return NameOf(afh)
        End Function
        Friend Shared Function afi() As String
            Return NameOf(afi)
        End Function
        Friend Shared Function ji() As String
            Return NameOf(ji)
        End Function
        Friend Shared Function jl() As String
            Return NameOf(jl)
        End Function
        Friend Shared Function kc() As String
            Return NameOf(kc)
        End Function
        Friend Shared Function kh() As String
            Return NameOf(kh)
        End Function
        Friend Shared Function kq() As String
            Return NameOf(kq)
        End Function
        Friend Shared Function kr() As String
            Return NameOf(kr)
        End Function
        Friend Shared Function ks() As String
            Return NameOf(ks)
        End Function
        Friend Shared Function kt() As String
            Return NameOf(kt)
        End Function
        Friend Shared Function ku() As String
            Return NameOf(ku)
        End Function
        Friend Shared Function kv() As String
            Return NameOf(kv)
        End Function
        Friend Shared Function kw() As String
            Return NameOf(kw)
        End Function
        Friend Shared Function kx() As String
            Return NameOf(kx)
        End Function
        Friend Shared Function ky() As String
            Return NameOf(ky)
        End Function
        Friend Shared Function kz() As String
            Return NameOf(kz)
        End Function
        Friend Shared Function la() As String
            Return NameOf(la)
        End Function
        Friend Shared Function lb() As String
            Return NameOf(lb)
        End Function
        Friend Shared Function lc() As String
            Return NameOf(lc)
        End Function
        Friend Shared Function ld() As String
            Return NameOf(ld)
        End Function
        Friend Shared Function le() As String
            Return NameOf(le)
        End Function
        Friend Shared Function lf() As String
            Return NameOf(lf)
        End Function
        Friend Shared Function lg() As String
            Return NameOf(lg)
        End Function
        Friend Shared Function lh() As String
            Return NameOf(lh)
        End Function
        Friend Shared Function li() As String
            Return NameOf(li)
        End Function
        Friend Shared Function lj() As String
            Return NameOf(lj)
        End Function
        Friend Shared Function lk() As String
            Return NameOf(lk)
        End Function
        Friend Shared Function ll() As String
            Return NameOf(ll)
        End Function
        Friend Shared Function lm() As String
            Return NameOf(lm)
        End Function
        Friend Shared Function ln() As String
            Return NameOf(ln)
        End Function
        Friend Shared Function lo() As String
            Return NameOf(lo)
        End Function
        Friend Shared Function lp() As String
            Return NameOf(lp)
        End Function
        Friend Shared Function lq() As String
            Return NameOf(lq)
        End Function
        Friend Shared Function lr() As String
            Return NameOf(lr)
        End Function
        Friend Shared Function ls() As String
            Return NameOf(ls)
        End Function
        Friend Shared Function lt() As String
            Return NameOf(lt)
        End Function
        Friend Shared Function lu() As String
            Return NameOf(lu)
        End Function
        Friend Shared Function lv() As String
            Return NameOf(lv)
        End Function
        Friend Shared Function lw() As String
            Return NameOf(lw)
        End Function
        Friend Shared Function lx() As String
            Return NameOf(lx)
        End Function
        Friend Shared Function ly() As String
            Return NameOf(ly)
        End Function
        Friend Shared Function lz() As String
            Return NameOf(lz)
        End Function
        Friend Shared Function ma() As String
            Return NameOf(ma)
        End Function
        Friend Shared Function mb() As String
            Return NameOf(mb)
        End Function
        Friend Shared Function mc() As String
            Return NameOf(mc)
        End Function
        Friend Shared Function md() As String
            Return NameOf(md)
        End Function
        Friend Shared Function mf() As String
            Return NameOf(mf)
        End Function
        Friend Shared Function mg() As String
            Return NameOf(mg)
        End Function
        Friend Shared Function mh() As String
            Return NameOf(mh)
        End Function
        Friend Shared Function mi() As String
            Return NameOf(mi)
        End Function
        Friend Shared Function mj() As String
            Return NameOf(mj)
        End Function
        Friend Shared Function mk() As String
            Return NameOf(mk)
        End Function
        Friend Shared Function ml() As String
            Return NameOf(ml)
        End Function
        Friend Shared Function mm() As String
            Return NameOf(mm)
        End Function
        Friend Shared Function mn() As String
            Return NameOf(mn)
        End Function
        Friend Shared Function mo() As String
            Return NameOf(mo)
        End Function
        Friend Shared Function mp() As String
            Return NameOf(mp)
        End Function
        Friend Shared Function mq() As String
            Return NameOf(mq)
        End Function
        Friend Shared Function mr() As String
            Return NameOf(mr)
        End Function
        Friend Shared Function ms() As String
            Return NameOf(ms)
        End Function
        Friend Shared Function mt() As String
            Return NameOf(mt)
        End Function
        Friend Shared Function mu() As String
            Return NameOf(mu)
        End Function
        Friend Shared Function mv() As String
            Return NameOf(mv)
        End Function
        Friend Shared Function mw() As String
            Return NameOf(mw)
        End Function
        Friend Shared Function mx() As String
            Return NameOf(mx)
        End Function
        Friend Shared Function my() As String
            Return NameOf(my)
        End Function
        Friend Shared Function mz() As String
            Return NameOf(mz)
        End Function
        Friend Shared Function na() As String
            Return NameOf(na)
        End Function
        Friend Shared Function nb() As String
            Return NameOf(nb)
        End Function
        Friend Shared Function nc() As String
            Return NameOf(nc)
        End Function
        Friend Shared Function nd() As String
            Return NameOf(nd)
        End Function
        Friend Shared Function ne() As String
            Return NameOf(ne)
        End Function
        Friend Shared Function nf() As String
            Return NameOf(nf)
        End Function
        Friend Shared Function ng() As String
            Return NameOf(ng)
        End Function
        Friend Shared Function nh() As String
            Return NameOf(nh)
        End Function
        Friend Shared Function ni() As String
            Return NameOf(ni)
        End Function
        Friend Shared Function nj() As String
            Return NameOf(nj)
        End Function
        Friend Shared Function nk() As String
            Return NameOf(nk)
        End Function
        Friend Shared Function nl() As String
            Return NameOf(nl)
        End Function
        Friend Shared Function nm() As String
            Return NameOf(nm)
        End Function
        Friend Shared Function nn() As String
            Return NameOf(nn)
        End Function
        Friend Shared Function no() As String
            Return NameOf(no)
        End Function
        Friend Shared Function np() As String
            Return NameOf(np)
        End Function
        Friend Shared Function nq() As String
            Return NameOf(nq)
        End Function
        Friend Shared Function nr() As String
            Return NameOf(nr)
        End Function
        Friend Shared Function ns() As String
            Return NameOf(ns)
        End Function
        Friend Shared Function nt() As String
            Return NameOf(nt)
        End Function
        Friend Shared Function nu() As String
            Return NameOf(nu)
        End Function
        Friend Shared Function nv() As String
            Return NameOf(nv)
        End Function
        Friend Shared Function nw() As String
            Return NameOf(nw)
        End Function
        Friend Shared Function nx() As String
            Return NameOf(nx)
        End Function
        Friend Shared Function ny() As String
            Return NameOf(ny)
        End Function
        Friend Shared Function nz() As String
            Return NameOf(nz)
        End Function
        Friend Shared Function oa() As String
            Return NameOf(oa)
        End Function
        Friend Shared Function ob() As String
            Return NameOf(ob)
        End Function
        Friend Shared Function oc() As String
            Return NameOf(oc)
        End Function
        Friend Shared Function od() As String
            Return NameOf(od)
        End Function
        Friend Shared Function oe() As String
            Return NameOf(oe)
        End Function
        Friend Shared Function og() As String
            Return NameOf(og)
        End Function
        Friend Shared Function oh() As String
            Return NameOf(oh)
        End Function
        Friend Shared Function oi() As String
            Return NameOf(oi)
        End Function
        Friend Shared Function oj() As String
            Return NameOf(oj)
        End Function
        Friend Shared Function ok() As String
            Return NameOf(ok)
        End Function
        Friend Shared Function ol() As String
            Return NameOf(ol)
        End Function
        Friend Shared Function om() As String
            Return NameOf(om)
        End Function
        Friend Shared Function oo() As String
            Return NameOf(oo)
        End Function
        Friend Shared Function op() As String
            Return NameOf(op)
        End Function
        Friend Shared Function oq() As String
            Return NameOf(oq)
        End Function
        Friend Shared Function os() As String
            Return NameOf(os)
        End Function
        Friend Shared Function ot() As String
            Return NameOf(ot)
        End Function
        Friend Shared Function ou() As String
            Return NameOf(ou)
        End Function
        Friend Shared Function ov() As String
            Return NameOf(ov)
        End Function
        Friend Shared Function ow() As String
            Return NameOf(ow)
        End Function
        Friend Shared Function ox() As String
            Return NameOf(ox)
        End Function
        Friend Shared Function oy() As String
            Return NameOf(oy)
        End Function
        Friend Shared Function oz() As String
            Return NameOf(oz)
        End Function
        Friend Shared Function pa() As String
            Return NameOf(pa)
        End Function
        Friend Shared Function pb() As String
            Return NameOf(pb)
        End Function
        Friend Shared Function pc() As String
            Return NameOf(pc)
        End Function
        Friend Shared Function pd() As String
            Return NameOf(pd)
        End Function
        Friend Shared Function pe() As String
            Return NameOf(pe)
        End Function
        Friend Shared Function pf() As String
            Return NameOf(pf)
        End Function
        Friend Shared Function pg() As String
            Return NameOf(pg)
        End Function
        Friend Shared Function ph() As String
            Return NameOf(ph)
        End Function
        Friend Shared Function pi() As String
            Return NameOf(pi)
        End Function
        Friend Shared Function pj() As String
            Return NameOf(pj)
        End Function
        Friend Shared Function pk() As String
            Return NameOf(pk)
        End Function
        Friend Shared Function pl() As String
            Return NameOf(pl)
        End Function
        Friend Shared Function pm() As String
            Return NameOf(pm)
        End Function
        Friend Shared Function pn() As String
            Return NameOf(pn)
        End Function
        Friend Shared Function po() As String
            Return NameOf(po)
        End Function
        Friend Shared Function pp() As String
            Return NameOf(pp)
        End Function
        Friend Shared Function pq() As String
            Return NameOf(pq)
        End Function
        Friend Shared Function pr() As String
            Return NameOf(pr)
        End Function
        Friend Shared Function ps() As String
            Return NameOf(ps)
        End Function
        Friend Shared Function pt() As String
            Return NameOf(pt)
        End Function
        Friend Shared Function pu() As String
            Return NameOf(pu)
        End Function
        Friend Shared Function pv() As String
            Return NameOf(pv)
        End Function
        Friend Shared Function pw() As String
            Return NameOf(pw)
        End Function
        Friend Shared Function px() As String
            Return NameOf(px)
        End Function
        Friend Shared Function py() As String
            Return NameOf(py)
        End Function
        Friend Shared Function pz() As String
            Return NameOf(pz)
        End Function
        Friend Shared Function qa() As String
            Return NameOf(qa)
        End Function
        Friend Shared Function qb() As String
            Return NameOf(qb)
        End Function
        Friend Shared Function qc() As String
            Return NameOf(qc)
        End Function
        Friend Shared Function qd() As String
            Return NameOf(qd)
        End Function
        Friend Shared Function qe() As String
            Return NameOf(qe)
        End Function
        Friend Shared Function qf() As String
            Return NameOf(qf)
        End Function
        Friend Shared Function qg() As String
            Return NameOf(qg)
        End Function
        Friend Shared Function qh() As String
            Return NameOf(qh)
        End Function
        Friend Shared Function qi() As String
            Return NameOf(qi)
        End Function
        Friend Shared Function qj() As String
            Return NameOf(qj)
        End Function
        Friend Shared Function qk() As String
            Return NameOf(qk)
        End Function
        Friend Shared Function ql() As String
            Return NameOf(ql)
        End Function
        Friend Shared Function qm() As String
            Return NameOf(qm)
        End Function
        Friend Shared Function qn() As String
            Return NameOf(qn)
        End Function
        Friend Shared Function qo() As String
            Return NameOf(qo)
        End Function
        Friend Shared Function qp() As String
            Return NameOf(qp)
        End Function
        Friend Shared Function qq() As String
            Return NameOf(qq)
        End Function
        Friend Shared Function qr() As String
            Return NameOf(qr)
        End Function
        Friend Shared Function qs() As String
            Return NameOf(qs)
        End Function
        Friend Shared Function qt() As String
            Return NameOf(qt)
        End Function
        Friend Shared Function qu() As String
            Return NameOf(qu)
        End Function
        Friend Shared Function qv() As String
            Return NameOf(qv)
        End Function
        Friend Shared Function qw() As String
            Return NameOf(qw)
        End Function
        Friend Shared Function qx() As String
            Return NameOf(qx)
        End Function
        Friend Shared Function qy() As String
            Return NameOf(qy)
        End Function
        Friend Shared Function qz() As String
            Return NameOf(qz)
        End Function
        Friend Shared Function ra() As String
            Return NameOf(ra)
        End Function
        Friend Shared Function rb() As String
            Return NameOf(rb)
        End Function
        Friend Shared Function rc() As String
            Return NameOf(rc)
        End Function
        Friend Shared Function rd() As String
            Return NameOf(rd)
        End Function
        Friend Shared Function re() As String
            Return NameOf(re)
        End Function
        Friend Shared Function rf() As String
            Return NameOf(rf)
        End Function
        Friend Shared Function rg() As String
            Return NameOf(rg)
        End Function
        Friend Shared Function rh() As String
            Return NameOf(rh)
        End Function
        Friend Shared Function ri() As String
            Return NameOf(ri)
        End Function
        Friend Shared Function rj() As String
            Return NameOf(rj)
        End Function
        Friend Shared Function rk() As String
            Return NameOf(rk)
        End Function
        Friend Shared Function rl() As String
            Return NameOf(rl)
        End Function
        Friend Shared Function rm() As String
            Return NameOf(rm)
        End Function
        Friend Shared Function rn() As String
            Return NameOf(rn)
        End Function
        Friend Shared Function ro() As String
            Return NameOf(ro)
        End Function
        Friend Shared Function rp() As String
            Return NameOf(rp)
        End Function
        Friend Shared Function rq() As String
            Return NameOf(rq)
        End Function
        Friend Shared Function rr() As String
            Return NameOf(rr)
        End Function
        Friend Shared Function rs() As String
            Return NameOf(rs)
        End Function
        Friend Shared Function rt() As String
            Return NameOf(rt)
        End Function
        Friend Shared Function ru() As String
            Return NameOf(ru)
        End Function
        Friend Shared Function rv() As String
            Return NameOf(rv)
        End Function
        Friend Shared Function rw() As String
            Return NameOf(rw)
        End Function
        Friend Shared Function rx() As String
            Return NameOf(rx)
        End Function
        Friend Shared Function ry() As String
            Return NameOf(ry)
        End Function
        Friend Shared Function rz() As String
            Return NameOf(rz)
        End Function
        Friend Shared Function sa() As String
            Return NameOf(sa)
        End Function
        Friend Shared Function sb() As String
            Return NameOf(sb)
        End Function
        Friend Shared Function sc() As String
            Return NameOf(sc)
        End Function
        Friend Shared Function sd() As String
            Return NameOf(sd)
        End Function
        Friend Shared Function se() As String
            Return NameOf(se)
        End Function
        Friend Shared Function sf() As String
            Return NameOf(sf)
        End Function
        Friend Shared Function sg() As String
            Return NameOf(sg)
        End Function
        Friend Shared Function sh() As String
            Return NameOf(sh)
        End Function
        Friend Shared Function si() As String
            Return NameOf(si)
        End Function
        Friend Shared Function sj() As String
            Return NameOf(sj)
        End Function
        Friend Shared Function sk() As String
            Return NameOf(sk)
        End Function
        Friend Shared Function sl() As String
            Return NameOf(sl)
        End Function
        Friend Shared Function sm() As String
            Return NameOf(sm)
        End Function
        Friend Shared Function sn() As String
            Return NameOf(sn)
        End Function
        Friend Shared Function so() As String
            Return NameOf(so)
        End Function
        Friend Shared Function sp() As String
            Return NameOf(sp)
        End Function
        Friend Shared Function sq() As String
            Return NameOf(sq)
        End Function
        Friend Shared Function sr() As String
            Return NameOf(sr)
        End Function
        Friend Shared Function ss() As String
            Return NameOf(ss)
        End Function
        Friend Shared Function st() As String
            Return NameOf(st)
        End Function
        Friend Shared Function su() As String
            Return NameOf(su)
        End Function
        Friend Shared Function sv() As String
            Return NameOf(sv)
        End Function
        Friend Shared Function sw() As String
            Return NameOf(sw)
        End Function
        Friend Shared Function sx() As String
            Return NameOf(sx)
        End Function
        Friend Shared Function sy() As String
            Return NameOf(sy)
        End Function
        Friend Shared Function sz() As String
            Return NameOf(sz)
        End Function
        Friend Shared Function ta() As String
            Return NameOf(ta)
        End Function
        Friend Shared Function tb() As String
            Return NameOf(tb)
        End Function
        Friend Shared Function tc() As String
            Return NameOf(tc)
        End Function
        Friend Shared Function td() As String
            Return NameOf(td)
        End Function
        Friend Shared Function te() As String
            Return NameOf(te)
        End Function
        Friend Shared Function tf() As String
            Return NameOf(tf)
        End Function
        Friend Shared Function tg() As String
            Return NameOf(tg)
        End Function
        Friend Shared Function th() As String
            Return NameOf(th)
        End Function
        Friend Shared Function ti() As String
            Return NameOf(ti)
        End Function
        Friend Shared Function tj() As String
            Return NameOf(tj)
        End Function
        Friend Shared Function tk() As String
            Return NameOf(tk)
        End Function
        Friend Shared Function tl() As String
            Return NameOf(tl)
        End Function
        Friend Shared Function tm() As String
            Return NameOf(tm)
        End Function
        Friend Shared Function tn() As String
            Return NameOf(tn)
        End Function
        Friend Shared Function tp() As String
            Return NameOf(tp)
        End Function
        Friend Shared Function tq() As String
            Return NameOf(tq)
        End Function
        Friend Shared Function tr() As String
            Return NameOf(tr)
        End Function
        Friend Shared Function ts() As String
            Return NameOf(ts)
        End Function
        Friend Shared Function tt() As String
            Return NameOf(tt)
        End Function
        Friend Shared Function tu() As String
            Return NameOf(tu)
        End Function
        Friend Shared Function tv() As String
            Return NameOf(tv)
        End Function
        Friend Shared Function tw() As String
            Return NameOf(tw)
        End Function
        Friend Shared Function tx() As String
            Return NameOf(tx)
        End Function
        Friend Shared Function ty() As String
            Return NameOf(ty)
        End Function
        Friend Shared Function tz() As String
            Return NameOf(tz)
        End Function
        Friend Shared Function ua() As String
            Return NameOf(ua)
        End Function
        Friend Shared Function ub() As String
            Return NameOf(ub)
        End Function
        Friend Shared Function uc() As String
            Return NameOf(uc)
        End Function
        Friend Shared Function ud() As String
            Return NameOf(ud)
        End Function
        Friend Shared Function ue() As String
            Return NameOf(ue)
        End Function
        Friend Shared Function uf() As String
            Return NameOf(uf)
        End Function
        Friend Shared Function ug() As String
            Return NameOf(ug)
        End Function
        Friend Shared Function uh() As String
            Return NameOf(uh)
        End Function
        Friend Shared Function ui() As String
            Return NameOf(ui)
        End Function
        Friend Shared Function uj() As String
            Return NameOf(uj)
        End Function
        Friend Shared Function uk() As String
            Return NameOf(uk)
        End Function
        Friend Shared Function ul() As String
            Return NameOf(ul)
        End Function
        Friend Shared Function um() As String
            Return NameOf(um)
        End Function
        Friend Shared Function un() As String
            Return NameOf(un)
        End Function
        Friend Shared Function uo() As String
            Return NameOf(uo)
        End Function
        Friend Shared Function up() As String
            Return NameOf(up)
        End Function
        Friend Shared Function uq() As String
            Return NameOf(uq)
        End Function
        Friend Shared Function ur() As String
            Return NameOf(ur)
        End Function
        Friend Shared Function us() As String
            Return NameOf(us)
        End Function
        Friend Shared Function ut() As String
            Return NameOf(ut)
        End Function
        Friend Shared Function uu() As String
            Return NameOf(uu)
        End Function
        Friend Shared Function uv() As String
            Return NameOf(uv)
        End Function
        Friend Shared Function uw() As String
            Return NameOf(uw)
        End Function
        Friend Shared Function ux() As String
            Return NameOf(ux)
        End Function
        Friend Shared Function uy() As String
            Return NameOf(uy)
        End Function
        Friend Shared Function uz() As String
            Return NameOf(uz)
        End Function
        Friend Shared Function va() As String
            Return NameOf(va)
        End Function
        Friend Shared Function vb() As String
            Return NameOf(vb)
        End Function
        Friend Shared Function vc() As String
            Return NameOf(vc)
        End Function
        Friend Shared Function vd() As String
            Return NameOf(vd)
        End Function
        Friend Shared Function ve() As String
            Return NameOf(ve)
        End Function
        Friend Shared Function vf() As String
            Return NameOf(vf)
        End Function
        Friend Shared Function vg() As String
            Return NameOf(vg)
        End Function
        Friend Shared Function vh() As String
            Return NameOf(vh)
        End Function
        Friend Shared Function vi() As String
            Return NameOf(vi)
        End Function
        Friend Shared Function vj() As String
            Return NameOf(vj)
        End Function
        Friend Shared Function vk() As String
            Return NameOf(vk)
        End Function
        Friend Shared Function vl() As String
            Return NameOf(vl)
        End Function
        Friend Shared Function vm() As String
            Return NameOf(vm)
        End Function
        Friend Shared Function vn() As String
            Return NameOf(vn)
        End Function
        Friend Shared Function vo() As String
            Return NameOf(vo)
        End Function
        Friend Shared Function vp() As String
            Return NameOf(vp)
        End Function
        Friend Shared Function vq() As String
            Return NameOf(vq)
        End Function
        Friend Shared Function vr() As String
            Return NameOf(vr)
        End Function
        Friend Shared Function vs() As String
            Return NameOf(vs)
        End Function
        Friend Shared Function vt() As String
            Return NameOf(vt)
        End Function
        Friend Shared Function vu() As String
            Return NameOf(vu)
        End Function
        Friend Shared Function vv() As String
            Return NameOf(vv)
        End Function
        Friend Shared Function vw() As String
            Return NameOf(vw)
        End Function
        Friend Shared Function vx() As String
            Return NameOf(vx)
        End Function
        Friend Shared Function vy() As String
            Return NameOf(vy)
        End Function
        Friend Shared Function vz() As String
            Return NameOf(vz)
        End Function
        Friend Shared Function wa() As String
            Return NameOf(wa)
        End Function
        Friend Shared Function wb() As String
            Return NameOf(wb)
        End Function
        Friend Shared Function wc() As String
            Return NameOf(wc)
        End Function
        Friend Shared Function wd() As String
            Return NameOf(wd)
        End Function
        Friend Shared Function we() As String
            Return NameOf(we)
        End Function
        Friend Shared Function wf() As String
            Return NameOf(wf)
        End Function
        Friend Shared Function wg() As String
            Return NameOf(wg)
        End Function
        Friend Shared Function wh() As String
            Return NameOf(wh)
        End Function
        Friend Shared Function wi() As String
            Return NameOf(wi)
        End Function
        Friend Shared Function wj() As String
            Return NameOf(wj)
        End Function
        Friend Shared Function wk() As String
            Return NameOf(wk)
        End Function
        Friend Shared Function wl() As String
            Return NameOf(wl)
        End Function
        Friend Shared Function wm() As String
            Return NameOf(wm)
        End Function
        Friend Shared Function wn() As String
            Return NameOf(wn)
        End Function
        Friend Shared Function wo() As String
            Return NameOf(wo)
        End Function
        Friend Shared Function wp() As String
            Return NameOf(wp)
        End Function
        Friend Shared Function wq() As String
            Return NameOf(wq)
        End Function
        Friend Shared Function wr() As String
            Return NameOf(wr)
        End Function
        Friend Shared Function ws() As String
            Return NameOf(ws)
        End Function
        Friend Shared Function wt() As String
            Return NameOf(wt)
        End Function
        Friend Shared Function wu() As String
            Return NameOf(wu)
        End Function
        Friend Shared Function wv() As String
            Return NameOf(wv)
        End Function
        Friend Shared Function ww() As String
            Return NameOf(ww)
        End Function
        Friend Shared Function wx() As String
            Return NameOf(wx)
        End Function
        Friend Shared Function wy() As String
            Return NameOf(wy)
        End Function
        Friend Shared Function wz() As String
            Return NameOf(wz)
        End Function
        Friend Shared Function xa() As String
            Return NameOf(xa)
        End Function
        Friend Shared Function xb() As String
            Return NameOf(xb)
        End Function
        Friend Shared Function xc() As String
            Return NameOf(xc)
        End Function
        Friend Shared Function xd() As String
            Return NameOf(xd)
        End Function
        Friend Shared Function xe() As String
            Return NameOf(xe)
        End Function
        Friend Shared Function xf() As String
            Return NameOf(xf)
        End Function
        Friend Shared Function xg() As String
            Return NameOf(xg)
        End Function
        Friend Shared Function xh() As String
            Return NameOf(xh)
        End Function
        Friend Shared Function xi() As String
            Return NameOf(xi)
        End Function
        Friend Shared Function xj() As String
            Return NameOf(xj)
        End Function
        Friend Shared Function xk() As String
            Return NameOf(xk)
        End Function
        Friend Shared Function xl() As String
            Return NameOf(xl)
        End Function
        Friend Shared Function xm() As String
            Return NameOf(xm)
        End Function
        Friend Shared Function xn() As String
            Return NameOf(xn)
        End Function
        Friend Shared Function xo() As String
            Return NameOf(xo)
        End Function
        Friend Shared Function xp() As String
            Return NameOf(xp)
        End Function
        Friend Shared Function xq() As String
            Return NameOf(xq)
        End Function
        Friend Shared Function xr() As String
            Return NameOf(xr)
        End Function
        Friend Shared Function xs() As String
            Return NameOf(xs)
        End Function
        Friend Shared Function xt() As String
            Return NameOf(xt)
        End Function
        Friend Shared Function xu() As String
            Return NameOf(xu)
        End Function
        Friend Shared Function xv() As String
            Return NameOf(xv)
        End Function
        Friend Shared Function xw() As String
            Return NameOf(xw)
        End Function
        Friend Shared Function xx() As String
            Return NameOf(xx)
        End Function
        Friend Shared Function xy() As String
            Return NameOf(xy)
        End Function
        Friend Shared Function xz() As String
            Return NameOf(xz)
        End Function
        Friend Shared Function ya() As String
            Return NameOf(ya)
        End Function
        Friend Shared Function yb() As String
            Return NameOf(yb)
        End Function
        Friend Shared Function yc() As String
            Return NameOf(yc)
        End Function
        Friend Shared Function yd() As String
            Return NameOf(yd)
        End Function
        Friend Shared Function ye() As String
            Return NameOf(ye)
        End Function
        Friend Shared Function yf() As String
            Return NameOf(yf)
        End Function
        Friend Shared Function yg() As String
            Return NameOf(yg)
        End Function
        Friend Shared Function yh() As String
            Return NameOf(yh)
        End Function
        Friend Shared Function yi() As String
            Return NameOf(yi)
        End Function
        Friend Shared Function yj() As String
            Return NameOf(yj)
        End Function
        Friend Shared Function yk() As String
            Return NameOf(yk)
        End Function
        Friend Shared Function yl() As String
            Return NameOf(yl)
        End Function
        Friend Shared Function ym() As String
            Return NameOf(ym)
        End Function
        Friend Shared Function yn() As String
            Return NameOf(yn)
        End Function
        Friend Shared Function yo() As String
            Return NameOf(yo)
        End Function
        Friend Shared Function yp() As String
            Return NameOf(yp)
        End Function
        Friend Shared Function yq() As String
            Return NameOf(yq)
        End Function
        Friend Shared Function yr() As String
            Return NameOf(yr)
        End Function
        Friend Shared Function ys() As String
            Return NameOf(ys)
        End Function
        Friend Shared Function yt() As String
            Return NameOf(yt)
        End Function
        Friend Shared Function yu() As String
            Return NameOf(yu)
        End Function
        Friend Shared Function yv() As String
            Return NameOf(yv)
        End Function
        Friend Shared Function yw() As String
            Return NameOf(yw)
        End Function
        Friend Shared Function yx() As String
            Return NameOf(yx)
        End Function
        Friend Shared Function yy() As String
            Return NameOf(yy)
        End Function
        Friend Shared Function yz() As String
            Return NameOf(yz)
        End Function
        Friend Shared Function za() As String
            Return NameOf(za)
        End Function
        Friend Shared Function zb() As String
            Return NameOf(zb)
        End Function
        Friend Shared Function zc() As String
            Return NameOf(zc)
        End Function
        Friend Shared Function zd() As String
            Return NameOf(zd)
        End Function
        Friend Shared Function ze() As String
            Return NameOf(ze)
        End Function
        Friend Shared Function zf() As String
            Return NameOf(zf)
        End Function
        Friend Shared Function zg() As String
            Return NameOf(zg)
        End Function
        Friend Shared Function zh() As String
            Return NameOf(zh)
        End Function
        Friend Shared Function zi() As String
            Return NameOf(zi)
        End Function
        Friend Shared Function zj() As String
            Return NameOf(zj)
        End Function
        Friend Shared Function zk() As String
            Return NameOf(zk)
        End Function
        Friend Shared Function zl() As String
            Return NameOf(zl)
        End Function
        Friend Shared Function zm() As String
            Return NameOf(zm)
        End Function
        Friend Shared Function zn() As String
            Return NameOf(zn)
        End Function
        Friend Shared Function zo() As String
            Return NameOf(zo)
        End Function
        Friend Shared Function zp() As String
            Return NameOf(zp)
        End Function
        Friend Shared Function zq() As String
            Return NameOf(zq)
        End Function
        Friend Shared Function zr() As String
            Return NameOf(zr)
        End Function
        Friend Shared Function zs() As String
            Return NameOf(zs)
        End Function
        Friend Shared Function zt() As String
            Return NameOf(zt)
        End Function
        Friend Shared Function zu() As String
            Return NameOf(zu)
        End Function
        Friend Shared Function zv() As String
            Return NameOf(zv)
        End Function
        Friend Shared Function zw() As String
            Return NameOf(zw)
        End Function
        Friend Shared Function zx() As String
            Return NameOf(zx)
        End Function
        Friend Shared Function zy() As String
            Return NameOf(zy)
        End Function
        Friend Shared Function zz() As String
            Return NameOf(zz)
        End Function
        Friend Shared Function Ϋ() As String
            Return NameOf(Ϋ)
        End Function
        Friend Shared Function ΰ() As String
            Return NameOf(ΰ)
        End Function
        Friend Shared Function μ() As String
            Return NameOf(μ)
        End Function
        Friend Shared Function Ѓ() As String
            Return NameOf(Ѓ)
        End Function
        Friend Shared Function ә() As String
            Return NameOf(ә)
        End Function
        Friend Shared Function Ө() As String
            Return NameOf(Ө)
        End Function
        Friend Shared Function [me]() As String
            Return NameOf([me])
        End Function
        Friend Shared Function [of]() As String
            Return NameOf([of])
        End Function
        Friend Shared Function [to]() As String
            Return NameOf([to])
        End Function
    End Class
End Namespace
