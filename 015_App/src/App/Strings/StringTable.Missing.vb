' Members of App.Strings.StringTable that the part's files call and the first commit's table does not hold.
' Each is a placeholder that returns its own name; the table's own members are untouched.
Namespace App.Strings
Partial Friend NotInheritable Class StringTable
    Friend Shared Function ActivityFormName() As String
        Return NameOf(ActivityFormName)
    End Function
    Friend Shared Function ActivityLogImageListStreamKey() As String
        Return NameOf(ActivityLogImageListStreamKey)
    End Function
    ''' <summary>A file dialog's filter: the placeholder in the "name|pattern" form a filter needs.</summary>
    Friend Shared Function ActivitySaveFileFilter() As String
        Return NameOf(ActivitySaveFileFilter) & "|*.*"
    End Function
    Friend Shared Function ActivitySaveFileTitle() As String
        Return NameOf(ActivitySaveFileTitle)
    End Function
    Friend Shared Function ActivitySignatureFileSuffix() As String
        Return NameOf(ActivitySignatureFileSuffix)
    End Function
    Friend Shared Function AdCredentialsFileName() As String
        Return NameOf(AdCredentialsFileName)
    End Function
    Friend Shared Function AdvancedJobsListPath() As String
        Return NameOf(AdvancedJobsListPath)
    End Function
    Friend Shared Function AllContentText() As String
        Return NameOf(AllContentText)
    End Function
    Friend Shared Function AllVersionsText() As String
        Return NameOf(AllVersionsText)
    End Function
    Friend Shared Function AlternateClientProcessName() As String
        Return NameOf(AlternateClientProcessName)
    End Function
    Friend Shared Function AlternateFileNameLabel() As String
        Return NameOf(AlternateFileNameLabel)
    End Function
    Friend Shared Function AlternateFileNameOptionLabel() As String
        Return NameOf(AlternateFileNameOptionLabel)
    End Function
    Friend Shared Function AlternateHeaderColumnLabel() As String
        Return NameOf(AlternateHeaderColumnLabel)
    End Function
    Friend Shared Function AlternateHeaderTitleCell() As String
        Return NameOf(AlternateHeaderTitleCell)
    End Function
    Friend Shared Function AlternateHeaderValueLabel() As String
        Return NameOf(AlternateHeaderValueLabel)
    End Function
    Friend Shared Function AlternateHeadersHeader() As String
        Return NameOf(AlternateHeadersHeader)
    End Function
    Friend Shared Function AlternateHeadersLogAction() As String
        Return NameOf(AlternateHeadersLogAction)
    End Function
    Friend Shared Function AppendMetadataFileText() As String
        Return NameOf(AppendMetadataFileText)
    End Function
    Friend Shared Function ApplyRuleLabel() As String
        Return NameOf(ApplyRuleLabel)
    End Function
    Friend Shared Function ApplyRuleText() As String
        Return NameOf(ApplyRuleText)
    End Function
    Friend Shared Function AttachmentFolderNameLabel() As String
        Return NameOf(AttachmentFolderNameLabel)
    End Function
    Friend Shared Function AttachmentsSubfolderLabel() As String
        Return NameOf(AttachmentsSubfolderLabel)
    End Function
    Friend Shared Function AuthenticatedByLabel() As String
        Return NameOf(AuthenticatedByLabel)
    End Function
    Friend Shared Function BannerLabelText() As String
        Return NameOf(BannerLabelText)
    End Function
    Friend Shared Function BannerTitleLabelName() As String
        Return NameOf(BannerTitleLabelName)
    End Function
    Friend Shared Function BooleanControlPrefix() As String
        Return NameOf(BooleanControlPrefix)
    End Function
    Friend Shared Function BooleanOptionText2() As String
        Return NameOf(BooleanOptionText2)
    End Function
    Friend Shared Function BottomGroupName() As String
        Return NameOf(BottomGroupName)
    End Function
    Friend Shared Function ButtonStateErrorText() As String
        Return NameOf(ButtonStateErrorText)
    End Function
    Friend Shared Function CategoriesFileName() As String
        Return NameOf(CategoriesFileName)
    End Function
    Friend Shared Function CategoriesGridName() As String
        Return NameOf(CategoriesGridName)
    End Function
    Friend Shared Function CategoryColumnHeaderText() As String
        Return NameOf(CategoryColumnHeaderText)
    End Function
    Friend Shared Function CategoryColumnName() As String
        Return NameOf(CategoryColumnName)
    End Function
    Friend Shared Function CategoryElementName() As String
        Return NameOf(CategoryElementName)
    End Function
    Friend Shared Function CategoryFormName() As String
        Return NameOf(CategoryFormName)
    End Function
    Friend Shared Function CategoryFormTitle() As String
        Return NameOf(CategoryFormTitle)
    End Function
    Friend Shared Function ChildCountQueryStart() As String
        Return NameOf(ChildCountQueryStart)
    End Function
    Friend Shared Function ChildIdCondition() As String
        Return NameOf(ChildIdCondition)
    End Function
    Friend Shared Function ChildQueryAlternative() As String
        Return NameOf(ChildQueryAlternative)
    End Function
    Friend Shared Function ChildQueryCondition() As String
        Return NameOf(ChildQueryCondition)
    End Function
    Friend Shared Function ChildQueryEnd() As String
        Return NameOf(ChildQueryEnd)
    End Function
    Friend Shared Function ClearClickMethodName() As String
        Return NameOf(ClearClickMethodName)
    End Function
    Friend Shared Function ClientProcessName() As String
        Return NameOf(ClientProcessName)
    End Function
    Friend Shared Function CmdCloseName() As String
        Return NameOf(CmdCloseName)
    End Function
    Friend Shared Function CmdNextName() As String
        Return NameOf(CmdNextName)
    End Function
    Friend Shared Function CmdNextToolTip() As String
        Return NameOf(CmdNextToolTip)
    End Function
    Friend Shared Function CmdPreviousName() As String
        Return NameOf(CmdPreviousName)
    End Function
    Friend Shared Function CmdPreviousToolTip() As String
        Return NameOf(CmdPreviousToolTip)
    End Function
    Friend Shared Function ColorAttributeName() As String
        Return NameOf(ColorAttributeName)
    End Function
    Friend Shared Function ColorChangedLogText() As String
        Return NameOf(ColorChangedLogText)
    End Function
    Friend Shared Function ColorColumnName() As String
        Return NameOf(ColorColumnName)
    End Function
    Friend Shared Function ColorComboName() As String
        Return NameOf(ColorComboName)
    End Function
    Friend Shared Function ColorDrawItemLogText() As String
        Return NameOf(ColorDrawItemLogText)
    End Function
    Friend Shared Function ColumnTitleCell() As String
        Return NameOf(ColumnTitleCell)
    End Function
    Friend Shared Function ConfigFolderStructureHeader() As String
        Return NameOf(ConfigFolderStructureHeader)
    End Function
    Friend Shared Function ConfigFolderStructureLogAction() As String
        Return NameOf(ConfigFolderStructureLogAction)
    End Function
    Friend Shared Function ConfigTimeStampFolderLabel() As String
        Return NameOf(ConfigTimeStampFolderLabel)
    End Function
    Friend Shared Function ConfigUnavailableFolderLabel() As String
        Return NameOf(ConfigUnavailableFolderLabel)
    End Function
    Friend Shared Function ContentToExportLabel() As String
        Return NameOf(ContentToExportLabel)
    End Function
    Friend Shared Function CopyFileFailedLogText() As String
        Return NameOf(CopyFileFailedLogText)
    End Function
    Friend Shared Function CopyFolderFailedLogText() As String
        Return NameOf(CopyFolderFailedLogText)
    End Function
    Friend Shared Function CopyFolderFailedMessage() As String
        Return NameOf(CopyFolderFailedMessage)
    End Function
    Friend Shared Function CopyNotNeededLogText() As String
        Return NameOf(CopyNotNeededLogText)
    End Function
    Friend Shared Function CopySettingsCaption() As String
        Return NameOf(CopySettingsCaption)
    End Function
    Friend Shared Function CopySettingsFailedMessage() As String
        Return NameOf(CopySettingsFailedMessage)
    End Function
    Friend Shared Function CopyWhileRunningQuestion() As String
        Return NameOf(CopyWhileRunningQuestion)
    End Function
    Friend Shared Function CountMethodName() As String
        Return NameOf(CountMethodName)
    End Function
    Friend Shared Function CountQueryStart() As String
        Return NameOf(CountQueryStart)
    End Function
    Friend Shared Function CountsFormat() As String
        Return NameOf(CountsFormat)
    End Function
    Friend Shared Function CreateLatestVersionLabel() As String
        Return NameOf(CreateLatestVersionLabel)
    End Function
    Friend Shared Function CreateRootFolderLabel() As String
        Return NameOf(CreateRootFolderLabel)
    End Function
    Friend Shared Function CredentialsSuffix() As String
        Return NameOf(CredentialsSuffix)
    End Function
    Friend Shared Function CsvText() As String
        Return NameOf(CsvText)
    End Function
    Friend Shared Function CustomColumnsText() As String
        Return NameOf(CustomColumnsText)
    End Function
    Friend Shared Function DataTypeTitleCell() As String
        Return NameOf(DataTypeTitleCell)
    End Function
    Friend Shared Function DateFormat() As String
        Return NameOf(DateFormat)
    End Function
    Friend Shared Function DateFormulaDisplayPart() As String
        Return NameOf(DateFormulaDisplayPart)
    End Function
    Friend Shared Function DateFormulaDisplayPart2() As String
        Return NameOf(DateFormulaDisplayPart2)
    End Function
    Friend Shared Function DateFormulaQueryPart() As String
        Return NameOf(DateFormulaQueryPart)
    End Function
    Friend Shared Function DateFormulaQueryPart2() As String
        Return NameOf(DateFormulaQueryPart2)
    End Function
    Friend Shared Function DateFormulaQueryPart3() As String
        Return NameOf(DateFormulaQueryPart3)
    End Function
    Friend Shared Function DateFormulaText3() As String
        Return NameOf(DateFormulaText3)
    End Function
    Friend Shared Function DateFormulaText4() As String
        Return NameOf(DateFormulaText4)
    End Function
    Friend Shared Function DateFormulaText6() As String
        Return NameOf(DateFormulaText6)
    End Function
    Friend Shared Function DateFormulaText7() As String
        Return NameOf(DateFormulaText7)
    End Function
    Friend Shared Function DateFormulaText8() As String
        Return NameOf(DateFormulaText8)
    End Function
    Friend Shared Function DateFormulaText9() As String
        Return NameOf(DateFormulaText9)
    End Function
    Friend Shared Function DatePickerControlPrefix() As String
        Return NameOf(DatePickerControlPrefix)
    End Function
    Friend Shared Function DateValuePrefix() As String
        Return NameOf(DateValuePrefix)
    End Function
    Friend Shared Function DecodeAlternateObjectTypeName() As String
        Return NameOf(DecodeAlternateObjectTypeName)
    End Function
    Friend Shared Function DecodeAt100662Len126() As String
        Return NameOf(DecodeAt100662Len126)
    End Function
    Friend Shared Function DecodeAt1012Len10() As String
        Return NameOf(DecodeAt1012Len10)
    End Function
    Friend Shared Function DecodeAt101320Len20() As String
        Return NameOf(DecodeAt101320Len20)
    End Function
    Friend Shared Function DecodeAt101716Len52() As String
        Return NameOf(DecodeAt101716Len52)
    End Function
    Friend Shared Function DecodeAt10262Len50() As String
        Return NameOf(DecodeAt10262Len50)
    End Function
    Friend Shared Function DecodeAt102824Len126() As String
        Return NameOf(DecodeAt102824Len126)
    End Function
    Friend Shared Function DecodeAt10346Len32() As String
        Return NameOf(DecodeAt10346Len32)
    End Function
    Friend Shared Function DecodeAt104362Len58() As String
        Return NameOf(DecodeAt104362Len58)
    End Function
    Friend Shared Function DecodeAt104502Len52() As String
        Return NameOf(DecodeAt104502Len52)
    End Function
    Friend Shared Function DecodeAt10480Len46() As String
        Return NameOf(DecodeAt10480Len46)
    End Function
    Friend Shared Function DecodeAt104900Len124() As String
        Return NameOf(DecodeAt104900Len124)
    End Function
    Friend Shared Function DecodeAt105064Len30() As String
        Return NameOf(DecodeAt105064Len30)
    End Function
    Friend Shared Function DecodeAt10548Len52() As String
        Return NameOf(DecodeAt10548Len52)
    End Function
    Friend Shared Function DecodeAt10600Len26() As String
        Return NameOf(DecodeAt10600Len26)
    End Function
    Friend Shared Function DecodeAt106060Len142() As String
        Return NameOf(DecodeAt106060Len142)
    End Function
    Friend Shared Function DecodeAt106418Len32() As String
        Return NameOf(DecodeAt106418Len32)
    End Function
    Friend Shared Function DecodeAt107174Len26() As String
        Return NameOf(DecodeAt107174Len26)
    End Function
    Friend Shared Function DecodeAt108034Len50() As String
        Return NameOf(DecodeAt108034Len50)
    End Function
    Friend Shared Function DecodeAt108330Len20() As String
        Return NameOf(DecodeAt108330Len20)
    End Function
    Friend Shared Function DecodeAt108636Len20() As String
        Return NameOf(DecodeAt108636Len20)
    End Function
    Friend Shared Function DecodeAt108656Len30() As String
        Return NameOf(DecodeAt108656Len30)
    End Function
    Friend Shared Function DecodeAt108808Len26() As String
        Return NameOf(DecodeAt108808Len26)
    End Function
    Friend Shared Function DecodeAt108868Len84() As String
        Return NameOf(DecodeAt108868Len84)
    End Function
    Friend Shared Function DecodeAt110084Len32() As String
        Return NameOf(DecodeAt110084Len32)
    End Function
    Friend Shared Function DecodeAt11046Len38() As String
        Return NameOf(DecodeAt11046Len38)
    End Function
    Friend Shared Function DecodeAt111274Len26() As String
        Return NameOf(DecodeAt111274Len26)
    End Function
    Friend Shared Function DecodeAt111326Len54() As String
        Return NameOf(DecodeAt111326Len54)
    End Function
    Friend Shared Function DecodeAt111628Len64() As String
        Return NameOf(DecodeAt111628Len64)
    End Function
    Friend Shared Function DecodeAt112198Len36() As String
        Return NameOf(DecodeAt112198Len36)
    End Function
    Friend Shared Function DecodeAt112990Len28() As String
        Return NameOf(DecodeAt112990Len28)
    End Function
    Friend Shared Function DecodeAt113198Len60() As String
        Return NameOf(DecodeAt113198Len60)
    End Function
    Friend Shared Function DecodeAt113258Len32() As String
        Return NameOf(DecodeAt113258Len32)
    End Function
    Friend Shared Function DecodeAt113862Len28() As String
        Return NameOf(DecodeAt113862Len28)
    End Function
    Friend Shared Function DecodeAt11394Len44() As String
        Return NameOf(DecodeAt11394Len44)
    End Function
    Friend Shared Function DecodeAt114210Len40() As String
        Return NameOf(DecodeAt114210Len40)
    End Function
    Friend Shared Function DecodeAt1146Len60() As String
        Return NameOf(DecodeAt1146Len60)
    End Function
    Friend Shared Function DecodeAt114934Len58() As String
        Return NameOf(DecodeAt114934Len58)
    End Function
    Friend Shared Function DecodeAt11494Len34() As String
        Return NameOf(DecodeAt11494Len34)
    End Function
    Friend Shared Function DecodeAt114992Len36() As String
        Return NameOf(DecodeAt114992Len36)
    End Function
    Friend Shared Function DecodeAt115450Len42() As String
        Return NameOf(DecodeAt115450Len42)
    End Function
    Friend Shared Function DecodeAt116064Len76() As String
        Return NameOf(DecodeAt116064Len76)
    End Function
    Friend Shared Function DecodeAt11614Len12() As String
        Return NameOf(DecodeAt11614Len12)
    End Function
    Friend Shared Function DecodeAt117022Len28() As String
        Return NameOf(DecodeAt117022Len28)
    End Function
    Friend Shared Function DecodeAt117560Len108() As String
        Return NameOf(DecodeAt117560Len108)
    End Function
    Friend Shared Function DecodeAt11774Len24() As String
        Return NameOf(DecodeAt11774Len24)
    End Function
    Friend Shared Function DecodeAt117896Len30() As String
        Return NameOf(DecodeAt117896Len30)
    End Function
    Friend Shared Function DecodeAt118202Len8() As String
        Return NameOf(DecodeAt118202Len8)
    End Function
    Friend Shared Function DecodeAt118210Len28() As String
        Return NameOf(DecodeAt118210Len28)
    End Function
    Friend Shared Function DecodeAt11854Len62() As String
        Return NameOf(DecodeAt11854Len62)
    End Function
    Friend Shared Function DecodeAt118934Len22() As String
        Return NameOf(DecodeAt118934Len22)
    End Function
    Friend Shared Function DecodeAt119190Len38() As String
        Return NameOf(DecodeAt119190Len38)
    End Function
    Friend Shared Function DecodeAt11932Len42() As String
        Return NameOf(DecodeAt11932Len42)
    End Function
    Friend Shared Function DecodeAt119602Len24() As String
        Return NameOf(DecodeAt119602Len24)
    End Function
    Friend Shared Function DecodeAt119714Len46() As String
        Return NameOf(DecodeAt119714Len46)
    End Function
    Friend Shared Function DecodeAt119910Len40() As String
        Return NameOf(DecodeAt119910Len40)
    End Function
    Friend Shared Function DecodeAt120498Len18() As String
        Return NameOf(DecodeAt120498Len18)
    End Function
    Friend Shared Function DecodeAt121114Len20() As String
        Return NameOf(DecodeAt121114Len20)
    End Function
    Friend Shared Function DecodeAt121230Len50() As String
        Return NameOf(DecodeAt121230Len50)
    End Function
    Friend Shared Function DecodeAt121380Len38() As String
        Return NameOf(DecodeAt121380Len38)
    End Function
    Friend Shared Function DecodeAt121498Len22() As String
        Return NameOf(DecodeAt121498Len22)
    End Function
    Friend Shared Function DecodeAt122022Len40() As String
        Return NameOf(DecodeAt122022Len40)
    End Function
    Friend Shared Function DecodeAt122062Len26() As String
        Return NameOf(DecodeAt122062Len26)
    End Function
    Friend Shared Function DecodeAt122396Len22() As String
        Return NameOf(DecodeAt122396Len22)
    End Function
    Friend Shared Function DecodeAt122510Len36() As String
        Return NameOf(DecodeAt122510Len36)
    End Function
    Friend Shared Function DecodeAt122758Len18() As String
        Return NameOf(DecodeAt122758Len18)
    End Function
    Friend Shared Function DecodeAt123122Len20() As String
        Return NameOf(DecodeAt123122Len20)
    End Function
    Friend Shared Function DecodeAt123206Len16() As String
        Return NameOf(DecodeAt123206Len16)
    End Function
    Friend Shared Function DecodeAt123390Len54() As String
        Return NameOf(DecodeAt123390Len54)
    End Function
    Friend Shared Function DecodeAt123470Len6() As String
        Return NameOf(DecodeAt123470Len6)
    End Function
    Friend Shared Function DecodeAt123712Len30() As String
        Return NameOf(DecodeAt123712Len30)
    End Function
    Friend Shared Function DecodeAt123862Len34() As String
        Return NameOf(DecodeAt123862Len34)
    End Function
    Friend Shared Function DecodeAt124082Len40() As String
        Return NameOf(DecodeAt124082Len40)
    End Function
    Friend Shared Function DecodeAt124252Len54() As String
        Return NameOf(DecodeAt124252Len54)
    End Function
    Friend Shared Function DecodeAt12434Len20() As String
        Return NameOf(DecodeAt12434Len20)
    End Function
    Friend Shared Function DecodeAt124424Len128() As String
        Return NameOf(DecodeAt124424Len128)
    End Function
    Friend Shared Function DecodeAt12454Len52() As String
        Return NameOf(DecodeAt12454Len52)
    End Function
    Friend Shared Function DecodeAt124568Len26() As String
        Return NameOf(DecodeAt124568Len26)
    End Function
    Friend Shared Function DecodeAt124594Len34() As String
        Return NameOf(DecodeAt124594Len34)
    End Function
    Friend Shared Function DecodeAt124712Len20() As String
        Return NameOf(DecodeAt124712Len20)
    End Function
    Friend Shared Function DecodeAt12548Len24() As String
        Return NameOf(DecodeAt12548Len24)
    End Function
    Friend Shared Function DecodeAt125524Len16() As String
        Return NameOf(DecodeAt125524Len16)
    End Function
    Friend Shared Function DecodeAt12562Len10() As String
        Return NameOf(DecodeAt12562Len10)
    End Function
    Friend Shared Function DecodeAt126050Len18() As String
        Return NameOf(DecodeAt126050Len18)
    End Function
    Friend Shared Function DecodeAt126168Len40() As String
        Return NameOf(DecodeAt126168Len40)
    End Function
    Friend Shared Function DecodeAt126540Len22() As String
        Return NameOf(DecodeAt126540Len22)
    End Function
    Friend Shared Function DecodeAt126562Len28() As String
        Return NameOf(DecodeAt126562Len28)
    End Function
    Friend Shared Function DecodeAt126700Len64() As String
        Return NameOf(DecodeAt126700Len64)
    End Function
    Friend Shared Function DecodeAt126782Len34() As String
        Return NameOf(DecodeAt126782Len34)
    End Function
    Friend Shared Function DecodeAt127466Len20() As String
        Return NameOf(DecodeAt127466Len20)
    End Function
    Friend Shared Function DecodeAt127466Len30() As String
        Return NameOf(DecodeAt127466Len30)
    End Function
    Friend Shared Function DecodeAt127736Len40() As String
        Return NameOf(DecodeAt127736Len40)
    End Function
    Friend Shared Function DecodeAt127974Len54() As String
        Return NameOf(DecodeAt127974Len54)
    End Function
    Friend Shared Function DecodeAt13128Len46() As String
        Return NameOf(DecodeAt13128Len46)
    End Function
    Friend Shared Function DecodeAt1400Len20() As String
        Return NameOf(DecodeAt1400Len20)
    End Function
    Friend Shared Function DecodeAt14400Len34() As String
        Return NameOf(DecodeAt14400Len34)
    End Function
    Friend Shared Function DecodeAt14434Len42() As String
        Return NameOf(DecodeAt14434Len42)
    End Function
    Friend Shared Function DecodeAt14520Len136() As String
        Return NameOf(DecodeAt14520Len136)
    End Function
    Friend Shared Function DecodeAt14760Len26() As String
        Return NameOf(DecodeAt14760Len26)
    End Function
    Friend Shared Function DecodeAt14940Len88() As String
        Return NameOf(DecodeAt14940Len88)
    End Function
    Friend Shared Function DecodeAt15574Len12() As String
        Return NameOf(DecodeAt15574Len12)
    End Function
    Friend Shared Function DecodeAt15586Len44() As String
        Return NameOf(DecodeAt15586Len44)
    End Function
    Friend Shared Function DecodeAt15700Len34() As String
        Return NameOf(DecodeAt15700Len34)
    End Function
    Friend Shared Function DecodeAt16334Len22() As String
        Return NameOf(DecodeAt16334Len22)
    End Function
    Friend Shared Function DecodeAt16356Len14() As String
        Return NameOf(DecodeAt16356Len14)
    End Function
    Friend Shared Function DecodeAt16446Len60() As String
        Return NameOf(DecodeAt16446Len60)
    End Function
    Friend Shared Function DecodeAt16608Len52() As String
        Return NameOf(DecodeAt16608Len52)
    End Function
    Friend Shared Function DecodeAt16926Len50() As String
        Return NameOf(DecodeAt16926Len50)
    End Function
    Friend Shared Function DecodeAt1694Len34() As String
        Return NameOf(DecodeAt1694Len34)
    End Function
    Friend Shared Function DecodeAt1728Len48() As String
        Return NameOf(DecodeAt1728Len48)
    End Function
    Friend Shared Function DecodeAt17290Len154() As String
        Return NameOf(DecodeAt17290Len154)
    End Function
    Friend Shared Function DecodeAt17770Len64() As String
        Return NameOf(DecodeAt17770Len64)
    End Function
    Friend Shared Function DecodeAt1820Len6() As String
        Return NameOf(DecodeAt1820Len6)
    End Function
    Friend Shared Function DecodeAt18250Len54() As String
        Return NameOf(DecodeAt18250Len54)
    End Function
    Friend Shared Function DecodeAt184Len2() As String
        Return NameOf(DecodeAt184Len2)
    End Function
    Friend Shared Function DecodeAt18752Len20() As String
        Return NameOf(DecodeAt18752Len20)
    End Function
    Friend Shared Function DecodeAt19250Len72() As String
        Return NameOf(DecodeAt19250Len72)
    End Function
    Friend Shared Function DecodeAt19734Len96() As String
        Return NameOf(DecodeAt19734Len96)
    End Function
    Friend Shared Function DecodeAt19924Len34() As String
        Return NameOf(DecodeAt19924Len34)
    End Function
    Friend Shared Function DecodeAt20032Len44() As String
        Return NameOf(DecodeAt20032Len44)
    End Function
    Friend Shared Function DecodeAt200Len38() As String
        Return NameOf(DecodeAt200Len38)
    End Function
    Friend Shared Function DecodeAt20108Len18() As String
        Return NameOf(DecodeAt20108Len18)
    End Function
    Friend Shared Function DecodeAt20146Len32() As String
        Return NameOf(DecodeAt20146Len32)
    End Function
    Friend Shared Function DecodeAt20526Len22() As String
        Return NameOf(DecodeAt20526Len22)
    End Function
    Friend Shared Function DecodeAt20548Len42() As String
        Return NameOf(DecodeAt20548Len42)
    End Function
    Friend Shared Function DecodeAt20710Len106() As String
        Return NameOf(DecodeAt20710Len106)
    End Function
    Friend Shared Function DecodeAt20850Len36() As String
        Return NameOf(DecodeAt20850Len36)
    End Function
    Friend Shared Function DecodeAt20886Len14() As String
        Return NameOf(DecodeAt20886Len14)
    End Function
    Friend Shared Function DecodeAt2092Len30() As String
        Return NameOf(DecodeAt2092Len30)
    End Function
    Friend Shared Function DecodeAt21102Len12() As String
        Return NameOf(DecodeAt21102Len12)
    End Function
    Friend Shared Function DecodeAt21402Len36() As String
        Return NameOf(DecodeAt21402Len36)
    End Function
    Friend Shared Function DecodeAt21650Len22() As String
        Return NameOf(DecodeAt21650Len22)
    End Function
    Friend Shared Function DecodeAt21876Len34() As String
        Return NameOf(DecodeAt21876Len34)
    End Function
    Friend Shared Function DecodeAt21944Len76() As String
        Return NameOf(DecodeAt21944Len76)
    End Function
    Friend Shared Function DecodeAt22032Len68() As String
        Return NameOf(DecodeAt22032Len68)
    End Function
    Friend Shared Function DecodeAt22242Len44() As String
        Return NameOf(DecodeAt22242Len44)
    End Function
    Friend Shared Function DecodeAt22342Len12() As String
        Return NameOf(DecodeAt22342Len12)
    End Function
    Friend Shared Function DecodeAt22368Len28() As String
        Return NameOf(DecodeAt22368Len28)
    End Function
    Friend Shared Function DecodeAt22650Len12() As String
        Return NameOf(DecodeAt22650Len12)
    End Function
    Friend Shared Function DecodeAt22728Len54() As String
        Return NameOf(DecodeAt22728Len54)
    End Function
    Friend Shared Function DecodeAt2296Len26() As String
        Return NameOf(DecodeAt2296Len26)
    End Function
    Friend Shared Function DecodeAt22974Len48() As String
        Return NameOf(DecodeAt22974Len48)
    End Function
    Friend Shared Function DecodeAt23112Len6() As String
        Return NameOf(DecodeAt23112Len6)
    End Function
    Friend Shared Function DecodeAt23294Len16() As String
        Return NameOf(DecodeAt23294Len16)
    End Function
    Friend Shared Function DecodeAt23360Len44() As String
        Return NameOf(DecodeAt23360Len44)
    End Function
    Friend Shared Function DecodeAt23500Len222() As String
        Return NameOf(DecodeAt23500Len222)
    End Function
    Friend Shared Function DecodeAt23852Len12() As String
        Return NameOf(DecodeAt23852Len12)
    End Function
    Friend Shared Function DecodeAt23998Len20() As String
        Return NameOf(DecodeAt23998Len20)
    End Function
    Friend Shared Function DecodeAt23998Len8() As String
        Return NameOf(DecodeAt23998Len8)
    End Function
    Friend Shared Function DecodeAt24056Len44() As String
        Return NameOf(DecodeAt24056Len44)
    End Function
    Friend Shared Function DecodeAt24100Len50() As String
        Return NameOf(DecodeAt24100Len50)
    End Function
    Friend Shared Function DecodeAt2442Len24() As String
        Return NameOf(DecodeAt2442Len24)
    End Function
    Friend Shared Function DecodeAt24800Len184() As String
        Return NameOf(DecodeAt24800Len184)
    End Function
    Friend Shared Function DecodeAt24810Len174() As String
        Return NameOf(DecodeAt24810Len174)
    End Function
    Friend Shared Function DecodeAt25000Len8() As String
        Return NameOf(DecodeAt25000Len8)
    End Function
    Friend Shared Function DecodeAt25012Len32() As String
        Return NameOf(DecodeAt25012Len32)
    End Function
    Friend Shared Function DecodeAt25292Len6() As String
        Return NameOf(DecodeAt25292Len6)
    End Function
    Friend Shared Function DecodeAt25448Len26() As String
        Return NameOf(DecodeAt25448Len26)
    End Function
    Friend Shared Function DecodeAt25474Len76() As String
        Return NameOf(DecodeAt25474Len76)
    End Function
    Friend Shared Function DecodeAt25680Len20() As String
        Return NameOf(DecodeAt25680Len20)
    End Function
    Friend Shared Function DecodeAt25734Len50() As String
        Return NameOf(DecodeAt25734Len50)
    End Function
    Friend Shared Function DecodeAt26154Len30() As String
        Return NameOf(DecodeAt26154Len30)
    End Function
    Friend Shared Function DecodeAt2636Len12() As String
        Return NameOf(DecodeAt2636Len12)
    End Function
    Friend Shared Function DecodeAt2636Len36() As String
        Return NameOf(DecodeAt2636Len36)
    End Function
    Friend Shared Function DecodeAt26416Len26() As String
        Return NameOf(DecodeAt26416Len26)
    End Function
    Friend Shared Function DecodeAt2658Len14() As String
        Return NameOf(DecodeAt2658Len14)
    End Function
    Friend Shared Function DecodeAt26968Len52() As String
        Return NameOf(DecodeAt26968Len52)
    End Function
    Friend Shared Function DecodeAt27078Len18() As String
        Return NameOf(DecodeAt27078Len18)
    End Function
    Friend Shared Function DecodeAt27080Len16() As String
        Return NameOf(DecodeAt27080Len16)
    End Function
    Friend Shared Function DecodeAt27368Len34() As String
        Return NameOf(DecodeAt27368Len34)
    End Function
    Friend Shared Function DecodeAt2744Len38() As String
        Return NameOf(DecodeAt2744Len38)
    End Function
    Friend Shared Function DecodeAt27592Len66() As String
        Return NameOf(DecodeAt27592Len66)
    End Function
    Friend Shared Function DecodeAt2782Len12() As String
        Return NameOf(DecodeAt2782Len12)
    End Function
    Friend Shared Function DecodeAt2782Len28() As String
        Return NameOf(DecodeAt2782Len28)
    End Function
    Friend Shared Function DecodeAt2782Len70() As String
        Return NameOf(DecodeAt2782Len70)
    End Function
    Friend Shared Function DecodeAt27886Len34() As String
        Return NameOf(DecodeAt27886Len34)
    End Function
    Friend Shared Function DecodeAt27920Len24() As String
        Return NameOf(DecodeAt27920Len24)
    End Function
    Friend Shared Function DecodeAt27934Len10() As String
        Return NameOf(DecodeAt27934Len10)
    End Function
    Friend Shared Function DecodeAt28092Len28() As String
        Return NameOf(DecodeAt28092Len28)
    End Function
    Friend Shared Function DecodeAt282Len14() As String
        Return NameOf(DecodeAt282Len14)
    End Function
    Friend Shared Function DecodeAt28462Len20() As String
        Return NameOf(DecodeAt28462Len20)
    End Function
    Friend Shared Function DecodeAt28472Len10() As String
        Return NameOf(DecodeAt28472Len10)
    End Function
    Friend Shared Function DecodeAt28528Len12() As String
        Return NameOf(DecodeAt28528Len12)
    End Function
    Friend Shared Function DecodeAt28528Len50() As String
        Return NameOf(DecodeAt28528Len50)
    End Function
    Friend Shared Function DecodeAt2852Len12() As String
        Return NameOf(DecodeAt2852Len12)
    End Function
    Friend Shared Function DecodeAt28610Len32() As String
        Return NameOf(DecodeAt28610Len32)
    End Function
    Friend Shared Function DecodeAt28676Len34() As String
        Return NameOf(DecodeAt28676Len34)
    End Function
    Friend Shared Function DecodeAt28922Len20() As String
        Return NameOf(DecodeAt28922Len20)
    End Function
    Friend Shared Function DecodeAt29208Len28() As String
        Return NameOf(DecodeAt29208Len28)
    End Function
    Friend Shared Function DecodeAt29466Len74() As String
        Return NameOf(DecodeAt29466Len74)
    End Function
    Friend Shared Function DecodeAt29648Len50() As String
        Return NameOf(DecodeAt29648Len50)
    End Function
    Friend Shared Function DecodeAt30016Len30() As String
        Return NameOf(DecodeAt30016Len30)
    End Function
    Friend Shared Function DecodeAt30200Len56() As String
        Return NameOf(DecodeAt30200Len56)
    End Function
    Friend Shared Function DecodeAt302Len20() As String
        Return NameOf(DecodeAt302Len20)
    End Function
    Friend Shared Function DecodeAt30306Len28() As String
        Return NameOf(DecodeAt30306Len28)
    End Function
    Friend Shared Function DecodeAt3042Len26() As String
        Return NameOf(DecodeAt3042Len26)
    End Function
    Friend Shared Function DecodeAt30508Len46() As String
        Return NameOf(DecodeAt30508Len46)
    End Function
    Friend Shared Function DecodeAt30508Len70() As String
        Return NameOf(DecodeAt30508Len70)
    End Function
    Friend Shared Function DecodeAt31020Len42() As String
        Return NameOf(DecodeAt31020Len42)
    End Function
    Friend Shared Function DecodeAt31134Len24() As String
        Return NameOf(DecodeAt31134Len24)
    End Function
    Friend Shared Function DecodeAt31278Len18() As String
        Return NameOf(DecodeAt31278Len18)
    End Function
    Friend Shared Function DecodeAt32228Len88() As String
        Return NameOf(DecodeAt32228Len88)
    End Function
    Friend Shared Function DecodeAt32496Len26() As String
        Return NameOf(DecodeAt32496Len26)
    End Function
    Friend Shared Function DecodeAt32522Len74() As String
        Return NameOf(DecodeAt32522Len74)
    End Function
    Friend Shared Function DecodeAt3272Len16() As String
        Return NameOf(DecodeAt3272Len16)
    End Function
    Friend Shared Function DecodeAt32866Len64() As String
        Return NameOf(DecodeAt32866Len64)
    End Function
    Friend Shared Function DecodeAt32930Len8() As String
        Return NameOf(DecodeAt32930Len8)
    End Function
    Friend Shared Function DecodeAt32980Len32() As String
        Return NameOf(DecodeAt32980Len32)
    End Function
    Friend Shared Function DecodeAt33034Len18() As String
        Return NameOf(DecodeAt33034Len18)
    End Function
    Friend Shared Function DecodeAt33034Len8() As String
        Return NameOf(DecodeAt33034Len8)
    End Function
    Friend Shared Function DecodeAt3306Len6() As String
        Return NameOf(DecodeAt3306Len6)
    End Function
    Friend Shared Function DecodeAt3312Len22() As String
        Return NameOf(DecodeAt3312Len22)
    End Function
    Friend Shared Function DecodeAt34242Len42() As String
        Return NameOf(DecodeAt34242Len42)
    End Function
    Friend Shared Function DecodeAt34284Len18() As String
        Return NameOf(DecodeAt34284Len18)
    End Function
    Friend Shared Function DecodeAt35202Len44() As String
        Return NameOf(DecodeAt35202Len44)
    End Function
    Friend Shared Function DecodeAt35420Len12() As String
        Return NameOf(DecodeAt35420Len12)
    End Function
    ''' <summary>The items editor's tree context id (ItemImportForm's designer makes a Guid of it): the empty Guid.</summary>
    Friend Shared Function DecodeAt35630Len72() As String
        Return Guid.Empty.ToString()
    End Function
    Friend Shared Function DecodeAt35842Len44() As String
        Return NameOf(DecodeAt35842Len44)
    End Function
    Friend Shared Function DecodeAt35998Len28() As String
        Return NameOf(DecodeAt35998Len28)
    End Function
    Friend Shared Function DecodeAt36084Len28() As String
        Return NameOf(DecodeAt36084Len28)
    End Function
    Friend Shared Function DecodeAt36458Len48() As String
        Return NameOf(DecodeAt36458Len48)
    End Function
    Friend Shared Function DecodeAt364Len30() As String
        Return NameOf(DecodeAt364Len30)
    End Function
    Friend Shared Function DecodeAt36846Len184() As String
        Return NameOf(DecodeAt36846Len184)
    End Function
    Friend Shared Function DecodeAt37282Len26() As String
        Return NameOf(DecodeAt37282Len26)
    End Function
    Friend Shared Function DecodeAt37308Len20() As String
        Return NameOf(DecodeAt37308Len20)
    End Function
    Friend Shared Function DecodeAt3730Len40() As String
        Return NameOf(DecodeAt3730Len40)
    End Function
    Friend Shared Function DecodeAt3730Len52() As String
        Return NameOf(DecodeAt3730Len52)
    End Function
    Friend Shared Function DecodeAt37328Len180() As String
        Return NameOf(DecodeAt37328Len180)
    End Function
    Friend Shared Function DecodeAt37668Len16() As String
        Return NameOf(DecodeAt37668Len16)
    End Function
    Friend Shared Function DecodeAt3782Len38() As String
        Return NameOf(DecodeAt3782Len38)
    End Function
    Friend Shared Function DecodeAt3798Len22() As String
        Return NameOf(DecodeAt3798Len22)
    End Function
    Friend Shared Function DecodeAt38028Len30() As String
        Return NameOf(DecodeAt38028Len30)
    End Function
    Friend Shared Function DecodeAt38294Len36() As String
        Return NameOf(DecodeAt38294Len36)
    End Function
    Friend Shared Function DecodeAt38378Len34() As String
        Return NameOf(DecodeAt38378Len34)
    End Function
    Friend Shared Function DecodeAt38412Len48() As String
        Return NameOf(DecodeAt38412Len48)
    End Function
    Friend Shared Function DecodeAt38460Len30() As String
        Return NameOf(DecodeAt38460Len30)
    End Function
    Friend Shared Function DecodeAt38792Len34() As String
        Return NameOf(DecodeAt38792Len34)
    End Function
    Friend Shared Function DecodeAt38896Len12() As String
        Return NameOf(DecodeAt38896Len12)
    End Function
    Friend Shared Function DecodeAt3974Len22() As String
        Return NameOf(DecodeAt3974Len22)
    End Function
    Friend Shared Function DecodeAt39996Len38() As String
        Return NameOf(DecodeAt39996Len38)
    End Function
    Friend Shared Function DecodeAt40068Len36() As String
        Return NameOf(DecodeAt40068Len36)
    End Function
    Friend Shared Function DecodeAt40240Len22() As String
        Return NameOf(DecodeAt40240Len22)
    End Function
    Friend Shared Function DecodeAt40262Len130() As String
        Return NameOf(DecodeAt40262Len130)
    End Function
    Friend Shared Function DecodeAt40380Len6() As String
        Return NameOf(DecodeAt40380Len6)
    End Function
    Friend Shared Function DecodeAt40908Len258() As String
        Return NameOf(DecodeAt40908Len258)
    End Function
    Friend Shared Function DecodeAt40Len2() As String
        Return NameOf(DecodeAt40Len2)
    End Function
    Friend Shared Function DecodeAt41166Len38() As String
        Return NameOf(DecodeAt41166Len38)
    End Function
    Friend Shared Function DecodeAt41166Len64() As String
        Return NameOf(DecodeAt41166Len64)
    End Function
    Friend Shared Function DecodeAt41738Len12() As String
        Return NameOf(DecodeAt41738Len12)
    End Function
    Friend Shared Function DecodeAt42184Len14() As String
        Return NameOf(DecodeAt42184Len14)
    End Function
    Friend Shared Function DecodeAt42240Len22() As String
        Return NameOf(DecodeAt42240Len22)
    End Function
    Friend Shared Function DecodeAt42468Len26() As String
        Return NameOf(DecodeAt42468Len26)
    End Function
    Friend Shared Function DecodeAt42538Len134() As String
        Return NameOf(DecodeAt42538Len134)
    End Function
    Friend Shared Function DecodeAt42710Len24() As String
        Return NameOf(DecodeAt42710Len24)
    End Function
    Friend Shared Function DecodeAt42772Len6() As String
        Return NameOf(DecodeAt42772Len6)
    End Function
    Friend Shared Function DecodeAt42774Len4() As String
        Return NameOf(DecodeAt42774Len4)
    End Function
    Friend Shared Function DecodeAt42Len16() As String
        Return NameOf(DecodeAt42Len16)
    End Function
    Friend Shared Function DecodeAt43058Len18() As String
        Return NameOf(DecodeAt43058Len18)
    End Function
    Friend Shared Function DecodeAt43304Len24() As String
        Return NameOf(DecodeAt43304Len24)
    End Function
    Friend Shared Function DecodeAt43328Len14() As String
        Return NameOf(DecodeAt43328Len14)
    End Function
    Friend Shared Function DecodeAt43512Len14() As String
        Return NameOf(DecodeAt43512Len14)
    End Function
    Friend Shared Function DecodeAt43636Len32() As String
        Return NameOf(DecodeAt43636Len32)
    End Function
    Friend Shared Function DecodeAt4370Len24() As String
        Return NameOf(DecodeAt4370Len24)
    End Function
    Friend Shared Function DecodeAt44294Len60() As String
        Return NameOf(DecodeAt44294Len60)
    End Function
    Friend Shared Function DecodeAt44378Len12() As String
        Return NameOf(DecodeAt44378Len12)
    End Function
    Friend Shared Function DecodeAt44500Len26() As String
        Return NameOf(DecodeAt44500Len26)
    End Function
    Friend Shared Function DecodeAt44540Len14() As String
        Return NameOf(DecodeAt44540Len14)
    End Function
    Friend Shared Function DecodeAt446Len14() As String
        Return NameOf(DecodeAt446Len14)
    End Function
    Friend Shared Function DecodeAt44730Len16() As String
        Return NameOf(DecodeAt44730Len16)
    End Function
    Friend Shared Function DecodeAt44746Len44() As String
        Return NameOf(DecodeAt44746Len44)
    End Function
    Friend Shared Function DecodeAt44922Len40() As String
        Return NameOf(DecodeAt44922Len40)
    End Function
    Friend Shared Function DecodeAt4510Len32() As String
        Return NameOf(DecodeAt4510Len32)
    End Function
    Friend Shared Function DecodeAt45152Len40() As String
        Return NameOf(DecodeAt45152Len40)
    End Function
    Friend Shared Function DecodeAt45192Len22() As String
        Return NameOf(DecodeAt45192Len22)
    End Function
    Friend Shared Function DecodeAt45510Len30() As String
        Return NameOf(DecodeAt45510Len30)
    End Function
    Friend Shared Function DecodeAt45660Len38() As String
        Return NameOf(DecodeAt45660Len38)
    End Function
    Friend Shared Function DecodeAt46412Len114() As String
        Return NameOf(DecodeAt46412Len114)
    End Function
    Friend Shared Function DecodeAt46526Len36() As String
        Return NameOf(DecodeAt46526Len36)
    End Function
    Friend Shared Function DecodeAt46562Len32() As String
        Return NameOf(DecodeAt46562Len32)
    End Function
    Friend Shared Function DecodeAt46608Len30() As String
        Return NameOf(DecodeAt46608Len30)
    End Function
    Friend Shared Function DecodeAt46638Len12() As String
        Return NameOf(DecodeAt46638Len12)
    End Function
    Friend Shared Function DecodeAt46786Len28() As String
        Return NameOf(DecodeAt46786Len28)
    End Function
    Friend Shared Function DecodeAt46814Len56() As String
        Return NameOf(DecodeAt46814Len56)
    End Function
    Friend Shared Function DecodeAt4708Len32() As String
        Return NameOf(DecodeAt4708Len32)
    End Function
    Friend Shared Function DecodeAt4740Len50() As String
        Return NameOf(DecodeAt4740Len50)
    End Function
    Friend Shared Function DecodeAt47600Len12() As String
        Return NameOf(DecodeAt47600Len12)
    End Function
    Friend Shared Function DecodeAt47600Len46() As String
        Return NameOf(DecodeAt47600Len46)
    End Function
    Friend Shared Function DecodeAt47646Len20() As String
        Return NameOf(DecodeAt47646Len20)
    End Function
    Friend Shared Function DecodeAt47646Len30() As String
        Return NameOf(DecodeAt47646Len30)
    End Function
    Friend Shared Function DecodeAt47676Len62() As String
        Return NameOf(DecodeAt47676Len62)
    End Function
    Friend Shared Function DecodeAt47790Len36() As String
        Return NameOf(DecodeAt47790Len36)
    End Function
    Friend Shared Function DecodeAt47876Len28() As String
        Return NameOf(DecodeAt47876Len28)
    End Function
    Friend Shared Function DecodeAt48654Len42() As String
        Return NameOf(DecodeAt48654Len42)
    End Function
    Friend Shared Function DecodeAt48696Len58() As String
        Return NameOf(DecodeAt48696Len58)
    End Function
    Friend Shared Function DecodeAt48754Len36() As String
        Return NameOf(DecodeAt48754Len36)
    End Function
    Friend Shared Function DecodeAt48754Len56() As String
        Return NameOf(DecodeAt48754Len56)
    End Function
    Friend Shared Function DecodeAt48820Len26() As String
        Return NameOf(DecodeAt48820Len26)
    End Function
    Friend Shared Function DecodeAt48932Len16() As String
        Return NameOf(DecodeAt48932Len16)
    End Function
    Friend Shared Function DecodeAt48980Len56() As String
        Return NameOf(DecodeAt48980Len56)
    End Function
    Friend Shared Function DecodeAt490Len12() As String
        Return NameOf(DecodeAt490Len12)
    End Function
    Friend Shared Function DecodeAt49404Len32() As String
        Return NameOf(DecodeAt49404Len32)
    End Function
    Friend Shared Function DecodeAt49452Len20() As String
        Return NameOf(DecodeAt49452Len20)
    End Function
    Friend Shared Function DecodeAt49898Len62() As String
        Return NameOf(DecodeAt49898Len62)
    End Function
    Friend Shared Function DecodeAt4990Len8() As String
        Return NameOf(DecodeAt4990Len8)
    End Function
    Friend Shared Function DecodeAt50092Len24() As String
        Return NameOf(DecodeAt50092Len24)
    End Function
    Friend Shared Function DecodeAt50526Len48() As String
        Return NameOf(DecodeAt50526Len48)
    End Function
    Friend Shared Function DecodeAt50662Len24() As String
        Return NameOf(DecodeAt50662Len24)
    End Function
    Friend Shared Function DecodeAt50792Len34() As String
        Return NameOf(DecodeAt50792Len34)
    End Function
    Friend Shared Function DecodeAt51268Len10() As String
        Return NameOf(DecodeAt51268Len10)
    End Function
    Friend Shared Function DecodeAt51344Len34() As String
        Return NameOf(DecodeAt51344Len34)
    End Function
    Friend Shared Function DecodeAt51378Len218() As String
        Return NameOf(DecodeAt51378Len218)
    End Function
    Friend Shared Function DecodeAt5150Len36() As String
        Return NameOf(DecodeAt5150Len36)
    End Function
    Friend Shared Function DecodeAt51626Len50() As String
        Return NameOf(DecodeAt51626Len50)
    End Function
    Friend Shared Function DecodeAt51676Len24() As String
        Return NameOf(DecodeAt51676Len24)
    End Function
    Friend Shared Function DecodeAt51978Len22() As String
        Return NameOf(DecodeAt51978Len22)
    End Function
    Friend Shared Function DecodeAt52000Len14() As String
        Return NameOf(DecodeAt52000Len14)
    End Function
    Friend Shared Function DecodeAt5224Len62() As String
        Return NameOf(DecodeAt5224Len62)
    End Function
    Friend Shared Function DecodeAt52548Len82() As String
        Return NameOf(DecodeAt52548Len82)
    End Function
    Friend Shared Function DecodeAt52874Len26() As String
        Return NameOf(DecodeAt52874Len26)
    End Function
    Friend Shared Function DecodeAt5320Len28() As String
        Return NameOf(DecodeAt5320Len28)
    End Function
    Friend Shared Function DecodeAt53232Len54() As String
        Return NameOf(DecodeAt53232Len54)
    End Function
    Friend Shared Function DecodeAt53442Len60() As String
        Return NameOf(DecodeAt53442Len60)
    End Function
    Friend Shared Function DecodeAt54266Len28() As String
        Return NameOf(DecodeAt54266Len28)
    End Function
    Friend Shared Function DecodeAt54862Len104() As String
        Return NameOf(DecodeAt54862Len104)
    End Function
    Friend Shared Function DecodeAt5506Len8() As String
        Return NameOf(DecodeAt5506Len8)
    End Function
    Friend Shared Function DecodeAt55576Len24() As String
        Return NameOf(DecodeAt55576Len24)
    End Function
    Friend Shared Function DecodeAt55576Len40() As String
        Return NameOf(DecodeAt55576Len40)
    End Function
    Friend Shared Function DecodeAt5580Len2() As String
        Return NameOf(DecodeAt5580Len2)
    End Function
    Friend Shared Function DecodeAt55984Len40() As String
        Return NameOf(DecodeAt55984Len40)
    End Function
    Friend Shared Function DecodeAt56028Len46() As String
        Return NameOf(DecodeAt56028Len46)
    End Function
    Friend Shared Function DecodeAt56198Len36() As String
        Return NameOf(DecodeAt56198Len36)
    End Function
    Friend Shared Function DecodeAt56608Len82() As String
        Return NameOf(DecodeAt56608Len82)
    End Function
    Friend Shared Function DecodeAt56740Len46() As String
        Return NameOf(DecodeAt56740Len46)
    End Function
    Friend Shared Function DecodeAt56786Len30() As String
        Return NameOf(DecodeAt56786Len30)
    End Function
    Friend Shared Function DecodeAt56856Len14() As String
        Return NameOf(DecodeAt56856Len14)
    End Function
    Friend Shared Function DecodeAt57188Len12() As String
        Return NameOf(DecodeAt57188Len12)
    End Function
    Friend Shared Function DecodeAt57566Len18() As String
        Return NameOf(DecodeAt57566Len18)
    End Function
    Friend Shared Function DecodeAt57670Len12() As String
        Return NameOf(DecodeAt57670Len12)
    End Function
    Friend Shared Function DecodeAt5782Len28() As String
        Return NameOf(DecodeAt5782Len28)
    End Function
    Friend Shared Function DecodeAt58082Len26() As String
        Return NameOf(DecodeAt58082Len26)
    End Function
    Friend Shared Function DecodeAt5810Len12() As String
        Return NameOf(DecodeAt5810Len12)
    End Function
    Friend Shared Function DecodeAt5810Len30() As String
        Return NameOf(DecodeAt5810Len30)
    End Function
    Friend Shared Function DecodeAt58170Len36() As String
        Return NameOf(DecodeAt58170Len36)
    End Function
    Friend Shared Function DecodeAt58262Len44() As String
        Return NameOf(DecodeAt58262Len44)
    End Function
    Friend Shared Function DecodeAt58306Len50() As String
        Return NameOf(DecodeAt58306Len50)
    End Function
    Friend Shared Function DecodeAt5840Len12() As String
        Return NameOf(DecodeAt5840Len12)
    End Function
    Friend Shared Function DecodeAt58472Len32() As String
        Return NameOf(DecodeAt58472Len32)
    End Function
    Friend Shared Function DecodeAt58730Len34() As String
        Return NameOf(DecodeAt58730Len34)
    End Function
    Friend Shared Function DecodeAt59036Len30() As String
        Return NameOf(DecodeAt59036Len30)
    End Function
    Friend Shared Function DecodeAt59036Len42() As String
        Return NameOf(DecodeAt59036Len42)
    End Function
    Friend Shared Function DecodeAt5920Len30() As String
        Return NameOf(DecodeAt5920Len30)
    End Function
    Friend Shared Function DecodeAt59240Len56() As String
        Return NameOf(DecodeAt59240Len56)
    End Function
    Friend Shared Function DecodeAt5940Len10() As String
        Return NameOf(DecodeAt5940Len10)
    End Function
    Friend Shared Function DecodeAt59478Len72() As String
        Return NameOf(DecodeAt59478Len72)
    End Function
    Friend Shared Function DecodeAt59582Len58() As String
        Return NameOf(DecodeAt59582Len58)
    End Function
    Friend Shared Function DecodeAt59640Len36() As String
        Return NameOf(DecodeAt59640Len36)
    End Function
    Friend Shared Function DecodeAt60586Len54() As String
        Return NameOf(DecodeAt60586Len54)
    End Function
    Friend Shared Function DecodeAt61072Len44() As String
        Return NameOf(DecodeAt61072Len44)
    End Function
    Friend Shared Function DecodeAt6256Len28() As String
        Return NameOf(DecodeAt6256Len28)
    End Function
    Friend Shared Function DecodeAt62Len2() As String
        Return NameOf(DecodeAt62Len2)
    End Function
    Friend Shared Function DecodeAt63156Len84() As String
        Return NameOf(DecodeAt63156Len84)
    End Function
    Friend Shared Function DecodeAt63460Len14() As String
        Return NameOf(DecodeAt63460Len14)
    End Function
    Friend Shared Function DecodeAt63474Len32() As String
        Return NameOf(DecodeAt63474Len32)
    End Function
    Friend Shared Function DecodeAt63948Len30() As String
        Return NameOf(DecodeAt63948Len30)
    End Function
    Friend Shared Function DecodeAt640Len6() As String
        Return NameOf(DecodeAt640Len6)
    End Function
    Friend Shared Function DecodeAt64906Len36() As String
        Return NameOf(DecodeAt64906Len36)
    End Function
    Friend Shared Function DecodeAt64Len10() As String
        Return NameOf(DecodeAt64Len10)
    End Function
    Friend Shared Function DecodeAt66958Len32() As String
        Return NameOf(DecodeAt66958Len32)
    End Function
    Friend Shared Function DecodeAt67554Len26() As String
        Return NameOf(DecodeAt67554Len26)
    End Function
    Friend Shared Function DecodeAt68490Len42() As String
        Return NameOf(DecodeAt68490Len42)
    End Function
    Friend Shared Function DecodeAt68864Len64() As String
        Return NameOf(DecodeAt68864Len64)
    End Function
    Friend Shared Function DecodeAt68956Len28() As String
        Return NameOf(DecodeAt68956Len28)
    End Function
    Friend Shared Function DecodeAt69278Len60() As String
        Return NameOf(DecodeAt69278Len60)
    End Function
    Friend Shared Function DecodeAt69344Len24() As String
        Return NameOf(DecodeAt69344Len24)
    End Function
    Friend Shared Function DecodeAt6942Len14() As String
        Return NameOf(DecodeAt6942Len14)
    End Function
    Friend Shared Function DecodeAt69970Len46() As String
        Return NameOf(DecodeAt69970Len46)
    End Function
    Friend Shared Function DecodeAt70976Len68() As String
        Return NameOf(DecodeAt70976Len68)
    End Function
    Friend Shared Function DecodeAt71232Len8() As String
        Return NameOf(DecodeAt71232Len8)
    End Function
    Friend Shared Function DecodeAt71240Len48() As String
        Return NameOf(DecodeAt71240Len48)
    End Function
    Friend Shared Function DecodeAt7160Len10() As String
        Return NameOf(DecodeAt7160Len10)
    End Function
    Friend Shared Function DecodeAt7160Len20() As String
        Return NameOf(DecodeAt7160Len20)
    End Function
    Friend Shared Function DecodeAt71876Len66() As String
        Return NameOf(DecodeAt71876Len66)
    End Function
    Friend Shared Function DecodeAt72298Len34() As String
        Return NameOf(DecodeAt72298Len34)
    End Function
    Friend Shared Function DecodeAt724Len38() As String
        Return NameOf(DecodeAt724Len38)
    End Function
    Friend Shared Function DecodeAt72562Len54() As String
        Return NameOf(DecodeAt72562Len54)
    End Function
    Friend Shared Function DecodeAt7282Len44() As String
        Return NameOf(DecodeAt7282Len44)
    End Function
    Friend Shared Function DecodeAt73162Len36() As String
        Return NameOf(DecodeAt73162Len36)
    End Function
    Friend Shared Function DecodeAt73162Len72() As String
        Return NameOf(DecodeAt73162Len72)
    End Function
    Friend Shared Function DecodeAt73402Len48() As String
        Return NameOf(DecodeAt73402Len48)
    End Function
    Friend Shared Function DecodeAt74048Len24() As String
        Return NameOf(DecodeAt74048Len24)
    End Function
    Friend Shared Function DecodeAt74234Len24() As String
        Return NameOf(DecodeAt74234Len24)
    End Function
    Friend Shared Function DecodeAt75526Len32() As String
        Return NameOf(DecodeAt75526Len32)
    End Function
    Friend Shared Function DecodeAt75870Len46() As String
        Return NameOf(DecodeAt75870Len46)
    End Function
    Friend Shared Function DecodeAt75970Len24() As String
        Return NameOf(DecodeAt75970Len24)
    End Function
    Friend Shared Function DecodeAt76958Len62() As String
        Return NameOf(DecodeAt76958Len62)
    End Function
    Friend Shared Function DecodeAt77154Len66() As String
        Return NameOf(DecodeAt77154Len66)
    End Function
    Friend Shared Function DecodeAt77782Len16() As String
        Return NameOf(DecodeAt77782Len16)
    End Function
    Friend Shared Function DecodeAt77890Len30() As String
        Return NameOf(DecodeAt77890Len30)
    End Function
    Friend Shared Function DecodeAt78906Len36() As String
        Return NameOf(DecodeAt78906Len36)
    End Function
    Friend Shared Function DecodeAt79200Len10() As String
        Return NameOf(DecodeAt79200Len10)
    End Function
    Friend Shared Function DecodeAt79564Len178() As String
        Return NameOf(DecodeAt79564Len178)
    End Function
    Friend Shared Function DecodeAt79860Len750() As String
        Return NameOf(DecodeAt79860Len750)
    End Function
    Friend Shared Function DecodeAt8050Len2() As String
        Return NameOf(DecodeAt8050Len2)
    End Function
    Friend Shared Function DecodeAt80Len2() As String
        Return NameOf(DecodeAt80Len2)
    End Function
    Friend Shared Function DecodeAt82746Len170() As String
        Return NameOf(DecodeAt82746Len170)
    End Function
    Friend Shared Function DecodeAt82916Len232() As String
        Return NameOf(DecodeAt82916Len232)
    End Function
    Friend Shared Function DecodeAt8334Len18() As String
        Return NameOf(DecodeAt8334Len18)
    End Function
    Friend Shared Function DecodeAt83728Len28() As String
        Return NameOf(DecodeAt83728Len28)
    End Function
    Friend Shared Function DecodeAt83728Len40() As String
        Return NameOf(DecodeAt83728Len40)
    End Function
    Friend Shared Function DecodeAt84200Len40() As String
        Return NameOf(DecodeAt84200Len40)
    End Function
    Friend Shared Function DecodeAt8428Len42() As String
        Return NameOf(DecodeAt8428Len42)
    End Function
    Friend Shared Function DecodeAt84314Len24() As String
        Return NameOf(DecodeAt84314Len24)
    End Function
    Friend Shared Function DecodeAt84466Len40() As String
        Return NameOf(DecodeAt84466Len40)
    End Function
    Friend Shared Function DecodeAt8470Len50() As String
        Return NameOf(DecodeAt8470Len50)
    End Function
    Friend Shared Function DecodeAt84960Len36() As String
        Return NameOf(DecodeAt84960Len36)
    End Function
    Friend Shared Function DecodeAt85704Len24() As String
        Return NameOf(DecodeAt85704Len24)
    End Function
    Friend Shared Function DecodeAt85808Len44() As String
        Return NameOf(DecodeAt85808Len44)
    End Function
    Friend Shared Function DecodeAt86140Len44() As String
        Return NameOf(DecodeAt86140Len44)
    End Function
    Friend Shared Function DecodeAt8652Len50() As String
        Return NameOf(DecodeAt8652Len50)
    End Function
    Friend Shared Function DecodeAt86828Len54() As String
        Return NameOf(DecodeAt86828Len54)
    End Function
    Friend Shared Function DecodeAt87274Len26() As String
        Return NameOf(DecodeAt87274Len26)
    End Function
    Friend Shared Function DecodeAt884Len2() As String
        Return NameOf(DecodeAt884Len2)
    End Function
    Friend Shared Function DecodeAt88600Len30() As String
        Return NameOf(DecodeAt88600Len30)
    End Function
    Friend Shared Function DecodeAt89054Len18() As String
        Return NameOf(DecodeAt89054Len18)
    End Function
    Friend Shared Function DecodeAt89202Len20() As String
        Return NameOf(DecodeAt89202Len20)
    End Function
    Friend Shared Function DecodeAt89372Len44() As String
        Return NameOf(DecodeAt89372Len44)
    End Function
    Friend Shared Function DecodeAt89416Len52() As String
        Return NameOf(DecodeAt89416Len52)
    End Function
    Friend Shared Function DecodeAt89572Len62() As String
        Return NameOf(DecodeAt89572Len62)
    End Function
    Friend Shared Function DecodeAt89646Len142() As String
        Return NameOf(DecodeAt89646Len142)
    End Function
    Friend Shared Function DecodeAt89788Len8() As String
        Return NameOf(DecodeAt89788Len8)
    End Function
    Friend Shared Function DecodeAt90442Len52() As String
        Return NameOf(DecodeAt90442Len52)
    End Function
    Friend Shared Function DecodeAt9078Len44() As String
        Return NameOf(DecodeAt9078Len44)
    End Function
    Friend Shared Function DecodeAt90880Len68() As String
        Return NameOf(DecodeAt90880Len68)
    End Function
    Friend Shared Function DecodeAt9122Len44() As String
        Return NameOf(DecodeAt9122Len44)
    End Function
    Friend Shared Function DecodeAt91286Len70() As String
        Return NameOf(DecodeAt91286Len70)
    End Function
    Friend Shared Function DecodeAt91988Len46() As String
        Return NameOf(DecodeAt91988Len46)
    End Function
    Friend Shared Function DecodeAt92034Len140() As String
        Return NameOf(DecodeAt92034Len140)
    End Function
    Friend Shared Function DecodeAt92326Len62() As String
        Return NameOf(DecodeAt92326Len62)
    End Function
    Friend Shared Function DecodeAt93420Len22() As String
        Return NameOf(DecodeAt93420Len22)
    End Function
    Friend Shared Function DecodeAt93640Len66() As String
        Return NameOf(DecodeAt93640Len66)
    End Function
    Friend Shared Function DecodeAt93922Len38() As String
        Return NameOf(DecodeAt93922Len38)
    End Function
    Friend Shared Function DecodeAt9418Len24() As String
        Return NameOf(DecodeAt9418Len24)
    End Function
    Friend Shared Function DecodeAt9442Len36() As String
        Return NameOf(DecodeAt9442Len36)
    End Function
    Friend Shared Function DecodeAt94558Len58() As String
        Return NameOf(DecodeAt94558Len58)
    End Function
    Friend Shared Function DecodeAt94952Len22() As String
        Return NameOf(DecodeAt94952Len22)
    End Function
    Friend Shared Function DecodeAt94982Len28() As String
        Return NameOf(DecodeAt94982Len28)
    End Function
    Friend Shared Function DecodeAt95362Len48() As String
        Return NameOf(DecodeAt95362Len48)
    End Function
    Friend Shared Function DecodeAt96110Len50() As String
        Return NameOf(DecodeAt96110Len50)
    End Function
    Friend Shared Function DecodeAt96652Len24() As String
        Return NameOf(DecodeAt96652Len24)
    End Function
    Friend Shared Function DecodeAt9668Len36() As String
        Return NameOf(DecodeAt9668Len36)
    End Function
    Friend Shared Function DecodeAt96972Len52() As String
        Return NameOf(DecodeAt96972Len52)
    End Function
    Friend Shared Function DecodeAt97024Len22() As String
        Return NameOf(DecodeAt97024Len22)
    End Function
    Friend Shared Function DecodeAt97048Len22() As String
        Return NameOf(DecodeAt97048Len22)
    End Function
    Friend Shared Function DecodeAt97740Len18() As String
        Return NameOf(DecodeAt97740Len18)
    End Function
    Friend Shared Function DecodeAt9814Len42() As String
        Return NameOf(DecodeAt9814Len42)
    End Function
    Friend Shared Function DecodeAt98498Len52() As String
        Return NameOf(DecodeAt98498Len52)
    End Function
    Friend Shared Function DecodeAt98550Len370() As String
        Return NameOf(DecodeAt98550Len370)
    End Function
    Friend Shared Function DecodeAt988Len12() As String
        Return NameOf(DecodeAt988Len12)
    End Function
    Friend Shared Function DecodeAt99446Len28() As String
        Return NameOf(DecodeAt99446Len28)
    End Function
    Friend Shared Function DecodeAt99996Len52() As String
        Return NameOf(DecodeAt99996Len52)
    End Function
    Friend Shared Function DecodeFontName() As String
        Return NameOf(DecodeFontName)
    End Function
    Friend Shared Function DecodeListTaskType() As String
        Return NameOf(DecodeListTaskType)
    End Function
    Friend Shared Function DecodeObjectTypeName() As String
        Return NameOf(DecodeObjectTypeName)
    End Function
    Friend Shared Function DecodeString01() As String
        Return NameOf(DecodeString01)
    End Function
    Friend Shared Function DecodeString02() As String
        Return NameOf(DecodeString02)
    End Function
    Friend Shared Function DecodeString03() As String
        Return NameOf(DecodeString03)
    End Function
    Friend Shared Function DecodeString04() As String
        Return NameOf(DecodeString04)
    End Function
    Friend Shared Function DecodeString05() As String
        Return NameOf(DecodeString05)
    End Function
    Friend Shared Function DecodeString140() As String
        Return NameOf(DecodeString140)
    End Function
    Friend Shared Function DecodeString301() As String
        Return NameOf(DecodeString301)
    End Function
    Friend Shared Function DecodeString394() As String
        Return NameOf(DecodeString394)
    End Function
    Friend Shared Function DecodeString395() As String
        Return NameOf(DecodeString395)
    End Function
    Friend Shared Function DecodeString396() As String
        Return NameOf(DecodeString396)
    End Function
    Friend Shared Function DecodeString397() As String
        Return NameOf(DecodeString397)
    End Function
    Friend Shared Function DecodeString398() As String
        Return NameOf(DecodeString398)
    End Function
    Friend Shared Function DecodeString399() As String
        Return NameOf(DecodeString399)
    End Function
    Friend Shared Function DecodeString400() As String
        Return NameOf(DecodeString400)
    End Function
    Friend Shared Function DecodeString401() As String
        Return NameOf(DecodeString401)
    End Function
    Friend Shared Function DecodeString402() As String
        Return NameOf(DecodeString402)
    End Function
    Friend Shared Function DecodeString403() As String
        Return NameOf(DecodeString403)
    End Function
    Friend Shared Function DecodeString404() As String
        Return NameOf(DecodeString404)
    End Function
    Friend Shared Function DecodeString405() As String
        Return NameOf(DecodeString405)
    End Function
    Friend Shared Function DecodeString406() As String
        Return NameOf(DecodeString406)
    End Function
    Friend Shared Function DefaultAttachmentFolderName() As String
        Return NameOf(DefaultAttachmentFolderName)
    End Function
    Friend Shared Function DefaultErrorDescriptionTitle() As String
        Return NameOf(DefaultErrorDescriptionTitle)
    End Function
    Friend Shared Function DefaultExtension() As String
        Return NameOf(DefaultExtension)
    End Function
    Friend Shared Function DefaultFailedToStartTitle() As String
        Return NameOf(DefaultFailedToStartTitle)
    End Function
    Friend Shared Function DefaultFormatText() As String
        Return NameOf(DefaultFormatText)
    End Function
    Friend Shared Function DefaultNumber() As String
        Return NameOf(DefaultNumber)
    End Function
    Friend Shared Function DeleteButtonName() As String
        Return NameOf(DeleteButtonName)
    End Function
    Friend Shared Function DeleteButtonText() As String
        Return NameOf(DeleteButtonText)
    End Function
    Friend Shared Function DeleteFolderLogText() As String
        Return NameOf(DeleteFolderLogText)
    End Function
    Friend Shared Function DeleteProfileLogSourceText() As String
        Return NameOf(DeleteProfileLogSourceText)
    End Function
    Friend Shared Function DeleteRowLogSourceText() As String
        Return NameOf(DeleteRowLogSourceText)
    End Function
    Friend Shared Function DescriptionGroupName() As String
        Return NameOf(DescriptionGroupName)
    End Function
    Friend Shared Function DescriptionLabelText() As String
        Return NameOf(DescriptionLabelText)
    End Function
    Friend Shared Function DescriptionPanelName() As String
        Return NameOf(DescriptionPanelName)
    End Function
    Friend Shared Function DetailColumn() As String
        Return NameOf(DetailColumn)
    End Function
    Friend Shared Function DetailPanelName() As String
        Return NameOf(DetailPanelName)
    End Function
    Friend Shared Function DoNotExportFoldersText() As String
        Return NameOf(DoNotExportFoldersText)
    End Function
    Friend Shared Function DoNotExportItemsText() As String
        Return NameOf(DoNotExportItemsText)
    End Function
    Friend Shared Function DoNotExportListItemsText() As String
        Return NameOf(DoNotExportListItemsText)
    End Function
    Friend Shared Function DoNotOverwriteText() As String
        Return NameOf(DoNotOverwriteText)
    End Function
    Friend Shared Function DomainUserPrefix() As String
        Return NameOf(DomainUserPrefix)
    End Function
    Friend Shared Function DomainUserSuffix() As String
        Return NameOf(DomainUserSuffix)
    End Function
    Friend Shared Function EditProfileErrorText() As String
        Return NameOf(EditProfileErrorText)
    End Function
    Friend Shared Function EncodedText09() As String
        Return NameOf(EncodedText09)
    End Function
    Friend Shared Function EncodedText10() As String
        Return NameOf(EncodedText10)
    End Function
    Friend Shared Function EncodedText11() As String
        Return NameOf(EncodedText11)
    End Function
    Friend Shared Function EncodedText12() As String
        Return NameOf(EncodedText12)
    End Function
    Friend Shared Function EncodedText13() As String
        Return NameOf(EncodedText13)
    End Function
    Friend Shared Function EncodedText14() As String
        Return NameOf(EncodedText14)
    End Function
    Friend Shared Function EncodedText15() As String
        Return NameOf(EncodedText15)
    End Function
    Friend Shared Function EncodedText16() As String
        Return NameOf(EncodedText16)
    End Function
    Friend Shared Function EncodedText17() As String
        Return NameOf(EncodedText17)
    End Function
    Friend Shared Function EncodedText18() As String
        Return NameOf(EncodedText18)
    End Function
    Friend Shared Function EncodedText19() As String
        Return NameOf(EncodedText19)
    End Function
    Friend Shared Function EncodedText20() As String
        Return NameOf(EncodedText20)
    End Function
    Friend Shared Function EncodedText21() As String
        Return NameOf(EncodedText21)
    End Function
    Friend Shared Function EncodedText22() As String
        Return NameOf(EncodedText22)
    End Function
    Friend Shared Function EncodedText23() As String
        Return NameOf(EncodedText23)
    End Function
    ''' <summary>The wizard's Finish step: the value 017's NavigatorBase.Navigate compares with.</summary>
    Friend Shared Function EncodedText24() As String
        Return Pelvera.Windows.Application.UI.WizardNavigationTypes.Finish
    End Function
    Friend Shared Function EncodedText25() As String
        Return NameOf(EncodedText25)
    End Function
    Friend Shared Function EncodedText26() As String
        Return NameOf(EncodedText26)
    End Function
    ''' <summary>The wizard's Back step: the value 017's NavigatorBase.Navigate compares with.</summary>
    Friend Shared Function EncodedText27() As String
        Return Pelvera.Windows.Application.UI.WizardNavigationTypes.Back
    End Function
    ''' <summary>The wizard's Next step: the value 017's NavigatorBase.Navigate compares with.</summary>
    Friend Shared Function EncodedText28() As String
        Return Pelvera.Windows.Application.UI.WizardNavigationTypes.[Next]
    End Function
    Friend Shared Function EncodedText29() As String
        Return NameOf(EncodedText29)
    End Function
    Friend Shared Function EncodedText30() As String
        Return NameOf(EncodedText30)
    End Function
    Friend Shared Function EncodedText31() As String
        Return NameOf(EncodedText31)
    End Function
    Friend Shared Function EncodedText32() As String
        Return NameOf(EncodedText32)
    End Function
    Friend Shared Function EncodedText33() As String
        Return NameOf(EncodedText33)
    End Function
    Friend Shared Function EncodedText34() As String
        Return NameOf(EncodedText34)
    End Function
    Friend Shared Function EncodedText35() As String
        Return NameOf(EncodedText35)
    End Function
    Friend Shared Function EncodedText36() As String
        Return NameOf(EncodedText36)
    End Function
    Friend Shared Function EncodedText37() As String
        Return NameOf(EncodedText37)
    End Function
    Friend Shared Function EncodedText38() As String
        Return NameOf(EncodedText38)
    End Function
    Friend Shared Function EncodedTextExtra() As String
        Return NameOf(EncodedTextExtra)
    End Function
    Friend Shared Function ErrorCaptionText() As String
        Return NameOf(ErrorCaptionText)
    End Function
    Friend Shared Function ErrorStatus() As String
        Return NameOf(ErrorStatus)
    End Function
    Friend Shared Function ExcelXlsText() As String
        Return NameOf(ExcelXlsText)
    End Function
    Friend Shared Function ExcelXlsxText() As String
        Return NameOf(ExcelXlsxText)
    End Function
    Friend Shared Function ExportColumnsLogAction() As String
        Return NameOf(ExportColumnsLogAction)
    End Function
    Friend Shared Function ExportConditionLabel() As String
        Return NameOf(ExportConditionLabel)
    End Function
    Friend Shared Function ExportFoldersText() As String
        Return NameOf(ExportFoldersText)
    End Function
    Friend Shared Function ExportItemsText() As String
        Return NameOf(ExportItemsText)
    End Function
    Friend Shared Function ExportListItemsText() As String
        Return NameOf(ExportListItemsText)
    End Function
    Friend Shared Function ExportPathRequiredText() As String
        Return NameOf(ExportPathRequiredText)
    End Function
    Friend Shared Function ExportTaskFormType() As String
        Return NameOf(ExportTaskFormType)
    End Function
    ''' <summary>The list export navigator's task type (ExportTaskView, with the items step): the task's export mode,
    ''' the engine's items-list mode (a value read under another name, not a hidden text).</summary>
    Friend Shared Function ExportTaskViewType() As String
        Return Pelvera.SPListX.Exporting.Model.TaskSettings.ItemsListExportMode()
    End Function
    Friend Shared Function ExtraColumn() As String
        Return NameOf(ExtraColumn)
    End Function
    Friend Shared Function FallbackColumn() As String
        Return NameOf(FallbackColumn)
    End Function
    Friend Shared Function FieldFormatTitleCell() As String
        Return NameOf(FieldFormatTitleCell)
    End Function
    Friend Shared Function FieldTypeControlPrefix() As String
        Return NameOf(FieldTypeControlPrefix)
    End Function
    Friend Shared Function FieldTypeLabelName() As String
        Return NameOf(FieldTypeLabelName)
    End Function
    Friend Shared Function FieldTypeLabelText() As String
        Return NameOf(FieldTypeLabelText)
    End Function
    Friend Shared Function FieldTypeText2() As String
        Return NameOf(FieldTypeText2)
    End Function
    Friend Shared Function FieldTypeTitleCell() As String
        Return NameOf(FieldTypeTitleCell)
    End Function
    Friend Shared Function FileNameFieldName() As String
        Return NameOf(FileNameFieldName)
    End Function
    Friend Shared Function FileOverwriteLabel() As String
        Return NameOf(FileOverwriteLabel)
    End Function
    Friend Shared Function FilterQueryEnd() As String
        Return NameOf(FilterQueryEnd)
    End Function
    Friend Shared Function FilterQueryMiddle() As String
        Return NameOf(FilterQueryMiddle)
    End Function
    Friend Shared Function FilterQueryStart() As String
        Return NameOf(FilterQueryStart)
    End Function
    Friend Shared Function FirstSumQueryStart() As String
        Return NameOf(FirstSumQueryStart)
    End Function
    Friend Shared Function FirstValueColumn() As String
        Return NameOf(FirstValueColumn)
    End Function
    Friend Shared Function FolderAndSubfoldersText() As String
        Return NameOf(FolderAndSubfoldersText)
    End Function
    Friend Shared Function FolderDialogCaption() As String
        Return NameOf(FolderDialogCaption)
    End Function
    Friend Shared Function FolderDialogDescription() As String
        Return NameOf(FolderDialogDescription)
    End Function
    Friend Shared Function FolderFieldName7() As String
        Return NameOf(FolderFieldName7)
    End Function
    Friend Shared Function FolderFieldName8() As String
        Return NameOf(FolderFieldName8)
    End Function
    Friend Shared Function FolderHasFilesText() As String
        Return NameOf(FolderHasFilesText)
    End Function
    Friend Shared Function FolderHasSubfoldersText() As String
        Return NameOf(FolderHasSubfoldersText)
    End Function
    Friend Shared Function FolderRulesHeader() As String
        Return NameOf(FolderRulesHeader)
    End Function
    Friend Shared Function FolderStructureHeader() As String
        Return NameOf(FolderStructureHeader)
    End Function
    Friend Shared Function FolderStructureLogAction() As String
        Return NameOf(FolderStructureLogAction)
    End Function
    Friend Shared Function FolderStructureOnlyText() As String
        Return NameOf(FolderStructureOnlyText)
    End Function
    Friend Shared Function FolderText() As String
        Return NameOf(FolderText)
    End Function
    Friend Shared Function FormCaption() As String
        Return NameOf(FormCaption)
    End Function
    Friend Shared Function FormIconKey() As String
        Return NameOf(FormIconKey)
    End Function
    Friend Shared Function FormLogSourceText() As String
        Return NameOf(FormLogSourceText)
    End Function
    Friend Shared Function FormNameText() As String
        Return NameOf(FormNameText)
    End Function
    Friend Shared Function FormatTitleCell() As String
        Return NameOf(FormatTitleCell)
    End Function
    Friend Shared Function GenerateLogEventName() As String
        Return NameOf(GenerateLogEventName)
    End Function
    Friend Shared Function GetBatchTaskType() As String
        Return NameOf(GetBatchTaskType)
    End Function
    Friend Shared Function GetDestinationHeaderText() As String
        Return NameOf(GetDestinationHeaderText)
    End Function
    Friend Shared Function GetErrorRecordsMethodName() As String
        Return NameOf(GetErrorRecordsMethodName)
    End Function
    Friend Shared Function GetExportTaskType() As String
        Return NameOf(GetExportTaskType)
    End Function
    Friend Shared Function GetIgnoredRecordsMethodName() As String
        Return NameOf(GetIgnoredRecordsMethodName)
    End Function
    Friend Shared Function GetItemPropertiesMethodName() As String
        Return NameOf(GetItemPropertiesMethodName)
    End Function
    Friend Shared Function GetItemsToExportTitle() As String
        Return NameOf(GetItemsToExportTitle)
    End Function
    Friend Shared Function GetModuleNameText() As String
        Return NameOf(GetModuleNameText)
    End Function
    Friend Shared Function GetRecordsByFilterMethodName() As String
        Return NameOf(GetRecordsByFilterMethodName)
    End Function
    Friend Shared Function GetRecordsMethodName() As String
        Return NameOf(GetRecordsMethodName)
    End Function
    Friend Shared Function GetSourceTaskName() As String
        Return NameOf(GetSourceTaskName)
    End Function
    Friend Shared Function GetTableText001() As String
        Return NameOf(GetTableText001)
    End Function
    Friend Shared Function GetTableText004() As String
        Return NameOf(GetTableText004)
    End Function
    Friend Shared Function GetTableText014() As String
        Return NameOf(GetTableText014)
    End Function
    Friend Shared Function GetTableText015() As String
        Return NameOf(GetTableText015)
    End Function
    Friend Shared Function GetTableText016() As String
        Return NameOf(GetTableText016)
    End Function
    Friend Shared Function GetTableText018() As String
        Return NameOf(GetTableText018)
    End Function
    Friend Shared Function GetTableText020() As String
        Return NameOf(GetTableText020)
    End Function
    Friend Shared Function GetTableText043() As String
        Return NameOf(GetTableText043)
    End Function
    Friend Shared Function GetTableText045() As String
        Return NameOf(GetTableText045)
    End Function
    Friend Shared Function GetTableText062() As String
        Return NameOf(GetTableText062)
    End Function
    Friend Shared Function GetTableText063() As String
        Return NameOf(GetTableText063)
    End Function
    Friend Shared Function GetTableText064() As String
        Return NameOf(GetTableText064)
    End Function
    Friend Shared Function GetTableText133() As String
        Return NameOf(GetTableText133)
    End Function
    Friend Shared Function GetTableText168() As String
        Return NameOf(GetTableText168)
    End Function
    Friend Shared Function GetTableText179() As String
        Return NameOf(GetTableText179)
    End Function
    Friend Shared Function GetTableText202() As String
        Return NameOf(GetTableText202)
    End Function
    Friend Shared Function GetTableText223() As String
        Return NameOf(GetTableText223)
    End Function
    Friend Shared Function GetTableText224() As String
        Return NameOf(GetTableText224)
    End Function
    Friend Shared Function GetTableText279() As String
        Return NameOf(GetTableText279)
    End Function
    Friend Shared Function GetTableText314() As String
        Return NameOf(GetTableText314)
    End Function
    Friend Shared Function GetTableText322() As String
        Return NameOf(GetTableText322)
    End Function
    Friend Shared Function GetTableText325() As String
        Return NameOf(GetTableText325)
    End Function
    Friend Shared Function GetTableText328() As String
        Return NameOf(GetTableText328)
    End Function
    Friend Shared Function GetTableText331() As String
        Return NameOf(GetTableText331)
    End Function
    Friend Shared Function GetTableText347() As String
        Return NameOf(GetTableText347)
    End Function
    Friend Shared Function GetTableText353() As String
        Return NameOf(GetTableText353)
    End Function
    Friend Shared Function GetTableText377() As String
        Return NameOf(GetTableText377)
    End Function
    Friend Shared Function GetTableText380() As String
        Return NameOf(GetTableText380)
    End Function
    Friend Shared Function GetTableText384() As String
        Return NameOf(GetTableText384)
    End Function
    Friend Shared Function GetTableText393() As String
        Return NameOf(GetTableText393)
    End Function
    Friend Shared Function GetTableText406() As String
        Return NameOf(GetTableText406)
    End Function
    Friend Shared Function GetTableText407() As String
        Return NameOf(GetTableText407)
    End Function
    Friend Shared Function GetTableText409() As String
        Return NameOf(GetTableText409)
    End Function
    Friend Shared Function GetTableText411() As String
        Return NameOf(GetTableText411)
    End Function
    Friend Shared Function GetTableText412() As String
        Return NameOf(GetTableText412)
    End Function
    Friend Shared Function GetTableText413() As String
        Return NameOf(GetTableText413)
    End Function
    Friend Shared Function GetTableText416() As String
        Return NameOf(GetTableText416)
    End Function
    Friend Shared Function GetTableText419() As String
        Return NameOf(GetTableText419)
    End Function
    Friend Shared Function GetViewNameText() As String
        Return NameOf(GetViewNameText)
    End Function
    Friend Shared Function GetWarningRecordsMethodName() As String
        Return NameOf(GetWarningRecordsMethodName)
    End Function
    Friend Shared Function HeaderGroupName() As String
        Return NameOf(HeaderGroupName)
    End Function
    Friend Shared Function IdColumn() As String
        Return NameOf(IdColumn)
    End Function
    Friend Shared Function IgnoredStatus() As String
        Return NameOf(IgnoredStatus)
    End Function
    Friend Shared Function InitializationFailedMessage() As String
        Return NameOf(InitializationFailedMessage)
    End Function
    Friend Shared Function IntervalSuccessMiddle() As String
        Return NameOf(IntervalSuccessMiddle)
    End Function
    Friend Shared Function IntervalSuccessPrefix() As String
        Return NameOf(IntervalSuccessPrefix)
    End Function
    Friend Shared Function IntervalSuccessSuffix() As String
        Return NameOf(IntervalSuccessSuffix)
    End Function
    Friend Shared Function IntervalUnitName1() As String
        Return NameOf(IntervalUnitName1)
    End Function
    Friend Shared Function IntervalUnitName2() As String
        Return NameOf(IntervalUnitName2)
    End Function
    Friend Shared Function InvalidNumberMessage() As String
        Return NameOf(InvalidNumberMessage)
    End Function
    Friend Shared Function ItemDialogCaption() As String
        Return NameOf(ItemDialogCaption)
    End Function
    Friend Shared Function ItemDialogDescription() As String
        Return NameOf(ItemDialogDescription)
    End Function
    Friend Shared Function ItemFieldName10() As String
        Return NameOf(ItemFieldName10)
    End Function
    Friend Shared Function ItemFieldName11() As String
        Return NameOf(ItemFieldName11)
    End Function
    Friend Shared Function ItemRulesHeader() As String
        Return NameOf(ItemRulesHeader)
    End Function
    Friend Shared Function ItemTypeColumn() As String
        Return NameOf(ItemTypeColumn)
    End Function
    Friend Shared Function LastColumn() As String
        Return NameOf(LastColumn)
    End Function
    Friend Shared Function LatestVersionFolderLabel() As String
        Return NameOf(LatestVersionFolderLabel)
    End Function
    Friend Shared Function LatestVersionFolderNameLabel() As String
        Return NameOf(LatestVersionFolderNameLabel)
    End Function
    Friend Shared Function LatestVersionOnlyText() As String
        Return NameOf(LatestVersionOnlyText)
    End Function
    Friend Shared Function LblDestinationUserName() As String
        Return NameOf(LblDestinationUserName)
    End Function
    Friend Shared Function LblDestinationUserText() As String
        Return NameOf(LblDestinationUserText)
    End Function
    Friend Shared Function LblElapsedTimeName() As String
        Return NameOf(LblElapsedTimeName)
    End Function
    Friend Shared Function LblElapsedTimeText() As String
        Return NameOf(LblElapsedTimeText)
    End Function
    Friend Shared Function LblEndTimeName() As String
        Return NameOf(LblEndTimeName)
    End Function
    Friend Shared Function LblEndTimeText() As String
        Return NameOf(LblEndTimeText)
    End Function
    Friend Shared Function LblRemarksName() As String
        Return NameOf(LblRemarksName)
    End Function
    Friend Shared Function LblRemarksText() As String
        Return NameOf(LblRemarksText)
    End Function
    Friend Shared Function LblStartTimeName() As String
        Return NameOf(LblStartTimeName)
    End Function
    Friend Shared Function LblStartTimeText() As String
        Return NameOf(LblStartTimeText)
    End Function
    Friend Shared Function LblTaskNameName() As String
        Return NameOf(LblTaskNameName)
    End Function
    Friend Shared Function LblTaskNameText() As String
        Return NameOf(LblTaskNameText)
    End Function
    Friend Shared Function ListMetadataFileName() As String
        Return NameOf(ListMetadataFileName)
    End Function
    Friend Shared Function ListMetadataText() As String
        Return NameOf(ListMetadataText)
    End Function
    Friend Shared Function ListPathMetadataText() As String
        Return NameOf(ListPathMetadataText)
    End Function
    Friend Shared Function ListRulesHeader() As String
        Return NameOf(ListRulesHeader)
    End Function
    Friend Shared Function ListTaskType() As String
        Return NameOf(ListTaskType)
    End Function
    Friend Shared Function LoadCountsMethodName() As String
        Return NameOf(LoadCountsMethodName)
    End Function
    Friend Shared Function LoadProfilesStatusText() As String
        Return NameOf(LoadProfilesStatusText)
    End Function
    Friend Shared Function LogCategory() As String
        Return NameOf(LogCategory)
    End Function
    Friend Shared Function LogSourceCopyFolder() As String
        Return NameOf(LogSourceCopyFolder)
    End Function
    Friend Shared Function LogSourceCopySettings() As String
        Return NameOf(LogSourceCopySettings)
    End Function
    Friend Shared Function LogSourceEvaluateUsage() As String
        Return NameOf(LogSourceEvaluateUsage)
    End Function
    Friend Shared Function LogSourceInstanceCheck() As String
        Return NameOf(LogSourceInstanceCheck)
    End Function
    Friend Shared Function LogSourceStartTracking() As String
        Return NameOf(LogSourceStartTracking)
    End Function
    Friend Shared Function LogSourceUsageResult() As String
        Return NameOf(LogSourceUsageResult)
    End Function
    Friend Shared Function LoggedOnUserCredentialsText() As String
        Return NameOf(LoggedOnUserCredentialsText)
    End Function
    Friend Shared Function MasterPanelName() As String
        Return NameOf(MasterPanelName)
    End Function
    Friend Shared Function MetadataFieldsHeader() As String
        Return NameOf(MetadataFieldsHeader)
    End Function
    Friend Shared Function MetadataFieldsLogAction() As String
        Return NameOf(MetadataFieldsLogAction)
    End Function
    Friend Shared Function MetadataFileFormatLabel() As String
        Return NameOf(MetadataFileFormatLabel)
    End Function
    Friend Shared Function MetadataFileNameLabel() As String
        Return NameOf(MetadataFileNameLabel)
    End Function
    Friend Shared Function MetadataFilePathLabel() As String
        Return NameOf(MetadataFilePathLabel)
    End Function
    Friend Shared Function MetadataFileSettingsHeader() As String
        Return NameOf(MetadataFileSettingsHeader)
    End Function
    Friend Shared Function MetadataFolderAndSubfoldersText() As String
        Return NameOf(MetadataFolderAndSubfoldersText)
    End Function
    Friend Shared Function MetadataFolderStructureOnlyText() As String
        Return NameOf(MetadataFolderStructureOnlyText)
    End Function
    Friend Shared Function MetadataTopLevelOnlyText() As String
        Return NameOf(MetadataTopLevelOnlyText)
    End Function
    Friend Shared Function MetadataViewTemplateFile() As String
        Return NameOf(MetadataViewTemplateFile)
    End Function
    Friend Shared Function MissingConnectorMessage() As String
        Return NameOf(MissingConnectorMessage)
    End Function
    Friend Shared Function MissingDateFormulaMessage() As String
        Return NameOf(MissingDateFormulaMessage)
    End Function
    Friend Shared Function MissingFieldTypeMessage() As String
        Return NameOf(MissingFieldTypeMessage)
    End Function
    Friend Shared Function MissingProfileText() As String
        Return NameOf(MissingProfileText)
    End Function
    Friend Shared Function MissingValueMessage() As String
        Return NameOf(MissingValueMessage)
    End Function
    Friend Shared Function ModifiedDateControlPrefix() As String
        Return NameOf(ModifiedDateControlPrefix)
    End Function
    Friend Shared Function MoveFileFailedLogText() As String
        Return NameOf(MoveFileFailedLogText)
    End Function
    Friend Shared Function NameEndMarker() As String
        Return NameOf(NameEndMarker)
    End Function
    Friend Shared Function NavigatorSeparatorName() As String
        Return NameOf(NavigatorSeparatorName)
    End Function
    Friend Shared Function NewButtonName() As String
        Return NameOf(NewButtonName)
    End Function
    Friend Shared Function NewButtonText() As String
        Return NameOf(NewButtonText)
    End Function
    Friend Shared Function NoCountsText() As String
        Return NameOf(NoCountsText)
    End Function
    Friend Shared Function NoFolderRuleText() As String
        Return NameOf(NoFolderRuleText)
    End Function
    Friend Shared Function NoItemRuleText() As String
        Return NameOf(NoItemRuleText)
    End Function
    Friend Shared Function NoListRuleText() As String
        Return NameOf(NoListRuleText)
    End Function
    Friend Shared Function NoRowsFoundText() As String
        Return NameOf(NoRowsFoundText)
    End Function
    Friend Shared Function NoVersionText() As String
        Return NameOf(NoVersionText)
    End Function
    Friend Shared Function NumberFormat() As String
        Return NameOf(NumberFormat)
    End Function
    Friend Shared Function OkClickMethodName() As String
        Return NameOf(OkClickMethodName)
    End Function
    Friend Shared Function OnlineFedAuthText() As String
        Return NameOf(OnlineFedAuthText)
    End Function
    Friend Shared Function OpenLogFolderButtonName() As String
        Return NameOf(OpenLogFolderButtonName)
    End Function
    Friend Shared Function OpenLogFolderButtonText() As String
        Return NameOf(OpenLogFolderButtonText)
    End Function
    Friend Shared Function OperatorChangedMethodName() As String
        Return NameOf(OperatorChangedMethodName)
    End Function
    Friend Shared Function OtherJobsListPath() As String
        Return NameOf(OtherJobsListPath)
    End Function
    Friend Shared Function OverwriteMetadataFileLabel() As String
        Return NameOf(OverwriteMetadataFileLabel)
    End Function
    Friend Shared Function OverwriteText() As String
        Return NameOf(OverwriteText)
    End Function
    Friend Shared Function ParseRuleMethodName() As String
        Return NameOf(ParseRuleMethodName)
    End Function
    Friend Shared Function PathNotFoundText() As String
        Return NameOf(PathNotFoundText)
    End Function
    Friend Shared Function PreferredColumn() As String
        Return NameOf(PreferredColumn)
    End Function
    Friend Shared Function PropertyChangedMethodName() As String
        Return NameOf(PropertyChangedMethodName)
    End Function
    Friend Shared Function PropertyTextChangedMethodName() As String
        Return NameOf(PropertyTextChangedMethodName)
    End Function
    Friend Shared Function QueryRecordsMethodName() As String
        Return NameOf(QueryRecordsMethodName)
    End Function
    Friend Shared Function RefreshProfilesFailedText() As String
        Return NameOf(RefreshProfilesFailedText)
    End Function
    Friend Shared Function RefreshRowMethodName() As String
        Return NameOf(RefreshRowMethodName)
    End Function
    Friend Shared Function RepositoryClassName() As String
        Return NameOf(RepositoryClassName)
    End Function
    Friend Shared Function RetainCreatedDateLabel() As String
        Return NameOf(RetainCreatedDateLabel)
    End Function
    Friend Shared Function RetainModifiedDateLabel() As String
        Return NameOf(RetainModifiedDateLabel)
    End Function
    Friend Shared Function RetrieveCategoriesLogText() As String
        Return NameOf(RetrieveCategoriesLogText)
    End Function
    Friend Shared Function RuleBuilderClassName() As String
        Return NameOf(RuleBuilderClassName)
    End Function
    Friend Shared Function RuleItemFormat() As String
        Return NameOf(RuleItemFormat)
    End Function
    Friend Shared Function RulesLabel() As String
        Return NameOf(RulesLabel)
    End Function
    Friend Shared Function RulesLogAction() As String
        Return NameOf(RulesLogAction)
    End Function
    Friend Shared Function RunHistoryListPath() As String
        Return NameOf(RunHistoryListPath)
    End Function
    Friend Shared Function SaveButtonText() As String
        Return NameOf(SaveButtonText)
    End Function
    Friend Shared Function SaveCategoriesLogText() As String
        Return NameOf(SaveCategoriesLogText)
    End Function
    Friend Shared Function SaveEventName() As String
        Return NameOf(SaveEventName)
    End Function
    Friend Shared Function SavedCredentialsPrefix() As String
        Return NameOf(SavedCredentialsPrefix)
    End Function
    Friend Shared Function ScheduledTaskCountPath() As String
        Return NameOf(ScheduledTaskCountPath)
    End Function
    Friend Shared Function ScheduledUserPrefix() As String
        Return NameOf(ScheduledUserPrefix)
    End Function
    Friend Shared Function ScheduledUserSuffix() As String
        Return NameOf(ScheduledUserSuffix)
    End Function
    Friend Shared Function SearchFolderLabel() As String
        Return NameOf(SearchFolderLabel)
    End Function
    Friend Shared Function SearchResultsLogAction() As String
        Return NameOf(SearchResultsLogAction)
    End Function
    Friend Shared Function SearchResultsRowEnd() As String
        Return NameOf(SearchResultsRowEnd)
    End Function
    Friend Shared Function SearchResultsRowStart() As String
        Return NameOf(SearchResultsRowStart)
    End Function
    Friend Shared Function SearchResultsTitleCell() As String
        Return NameOf(SearchResultsTitleCell)
    End Function
    Friend Shared Function SearchTaskType() As String
        Return NameOf(SearchTaskType)
    End Function
    Friend Shared Function SecondSumQueryStart() As String
        Return NameOf(SecondSumQueryStart)
    End Function
    Friend Shared Function SecondValueColumn() As String
        Return NameOf(SecondValueColumn)
    End Function
    Friend Shared Function SelectQueryStart() As String
        Return NameOf(SelectQueryStart)
    End Function
    Friend Shared Function SelectedColumnsHeader() As String
        Return NameOf(SelectedColumnsHeader)
    End Function
    Friend Shared Function SelectedColumnsLogAction() As String
        Return NameOf(SelectedColumnsLogAction)
    End Function
    Friend Shared Function SelectedMetadataHeader() As String
        Return NameOf(SelectedMetadataHeader)
    End Function
    Friend Shared Function SelectedMetadataLabel() As String
        Return NameOf(SelectedMetadataLabel)
    End Function
    Friend Shared Function SelectedSearchResultsHeader() As String
        Return NameOf(SelectedSearchResultsHeader)
    End Function
    Friend Shared Function SelectedViewText() As String
        Return NameOf(SelectedViewText)
    End Function
    Friend Shared Function SettingsFolderSuffix() As String
        Return NameOf(SettingsFolderSuffix)
    End Function
    Friend Shared Function SiteSettingsHeader() As String
        Return NameOf(SiteSettingsHeader)
    End Function
    Friend Shared Function SiteSettingsLogAction() As String
        Return NameOf(SiteSettingsLogAction)
    End Function
    Friend Shared Function SizeFieldInternalName() As String
        Return NameOf(SizeFieldInternalName)
    End Function
    Friend Shared Function SizeFieldName() As String
        Return NameOf(SizeFieldName)
    End Function
    Friend Shared Function SourceFolderLogText() As String
        Return NameOf(SourceFolderLogText)
    End Function
    Friend Shared Function StatusColumn() As String
        Return NameOf(StatusColumn)
    End Function
    Friend Shared Function StatusCountQuery() As String
        Return NameOf(StatusCountQuery)
    End Function
    Friend Shared Function StatusFilter() As String
        Return NameOf(StatusFilter)
    End Function
    Friend Shared Function StatusPrefix() As String
        Return NameOf(StatusPrefix)
    End Function
    Friend Shared Function SuccessStatus() As String
        Return NameOf(SuccessStatus)
    End Function
    Friend Shared Function SumMethodName() As String
        Return NameOf(SumMethodName)
    End Function
    Friend Shared Function SystemFieldName3() As String
        Return NameOf(SystemFieldName3)
    End Function
    Friend Shared Function SystemFieldName4() As String
        Return NameOf(SystemFieldName4)
    End Function
    Friend Shared Function SystemFieldName6() As String
        Return NameOf(SystemFieldName6)
    End Function
    Friend Shared Function TabDelimitedText() As String
        Return NameOf(TabDelimitedText)
    End Function
    Friend Shared Function TableRowEnd() As String
        Return NameOf(TableRowEnd)
    End Function
    Friend Shared Function TableRowStart() As String
        Return NameOf(TableRowStart)
    End Function
    Friend Shared Function TargetFileSettingsHeader() As String
        Return NameOf(TargetFileSettingsHeader)
    End Function
    Friend Shared Function TargetFolderLogText() As String
        Return NameOf(TargetFolderLogText)
    End Function
    Friend Shared Function TargetLocationLogAction() As String
        Return NameOf(TargetLocationLogAction)
    End Function
    Friend Shared Function TargetSettingsLogSource() As String
        Return NameOf(TargetSettingsLogSource)
    End Function
    Friend Shared Function TaskActivityPageContainerName() As String
        Return NameOf(TaskActivityPageContainerName)
    End Function
    Friend Shared Function TaskResultRequiredText() As String
        Return NameOf(TaskResultRequiredText)
    End Function
    Friend Shared Function TimeStampFolderLabel() As String
        Return NameOf(TimeStampFolderLabel)
    End Function
    Friend Shared Function TitleColumn() As String
        Return NameOf(TitleColumn)
    End Function
    Friend Shared Function TopLevelFolderForEmptyItemsLabel() As String
        Return NameOf(TopLevelFolderForEmptyItemsLabel)
    End Function
    Friend Shared Function TopLevelOnlyText() As String
        Return NameOf(TopLevelOnlyText)
    End Function
    Friend Shared Function TxtDestinationUserName() As String
        Return NameOf(TxtDestinationUserName)
    End Function
    Friend Shared Function TxtElapsedTimeName() As String
        Return NameOf(TxtElapsedTimeName)
    End Function
    Friend Shared Function TxtEndTimeName() As String
        Return NameOf(TxtEndTimeName)
    End Function
    Friend Shared Function TxtRemarksName() As String
        Return NameOf(TxtRemarksName)
    End Function
    Friend Shared Function TxtStartTimeName() As String
        Return NameOf(TxtStartTimeName)
    End Function
    Friend Shared Function TxtTaskNameName() As String
        Return NameOf(TxtTaskNameName)
    End Function
    Friend Shared Function UnavailableFolderLabel() As String
        Return NameOf(UnavailableFolderLabel)
    End Function
    Friend Shared Function UncheckedMark() As String
        Return NameOf(UncheckedMark)
    End Function
    Friend Shared Function UpdateSuccessMiddle() As String
        Return NameOf(UpdateSuccessMiddle)
    End Function
    Friend Shared Function UpdateSuccessPrefix() As String
        Return NameOf(UpdateSuccessPrefix)
    End Function
    Friend Shared Function UpdaterClickMethodName() As String
        Return NameOf(UpdaterClickMethodName)
    End Function
    Friend Shared Function UrlColumn() As String
        Return NameOf(UrlColumn)
    End Function
    Friend Shared Function UrlSuffix() As String
        Return NameOf(UrlSuffix)
    End Function
    Friend Shared Function UsageExpiredLogText() As String
        Return NameOf(UsageExpiredLogText)
    End Function
    Friend Shared Function UserCredentialsLogAction() As String
        Return NameOf(UserCredentialsLogAction)
    End Function
    Friend Shared Function UserCredentialsPrefix() As String
        Return NameOf(UserCredentialsPrefix)
    End Function
    Friend Shared Function ValidateMethodName() As String
        Return NameOf(ValidateMethodName)
    End Function
    Friend Shared Function ValidateMethodText() As String
        Return NameOf(ValidateMethodText)
    End Function
    Friend Shared Function ValueTypeAttributeName() As String
        Return NameOf(ValueTypeAttributeName)
    End Function
    Friend Shared Function VersionDateFormat() As String
        Return NameOf(VersionDateFormat)
    End Function
    Friend Shared Function VersionDateRangeFormat() As String
        Return NameOf(VersionDateRangeFormat)
    End Function
    Friend Shared Function VersionFileNameLabel() As String
        Return NameOf(VersionFileNameLabel)
    End Function
    Friend Shared Function VersionFolderNameLabel() As String
        Return NameOf(VersionFolderNameLabel)
    End Function
    Friend Shared Function VersionHeader() As String
        Return NameOf(VersionHeader)
    End Function
    Friend Shared Function VersionLogAction() As String
        Return NameOf(VersionLogAction)
    End Function
    Friend Shared Function VersionOptionLabel() As String
        Return NameOf(VersionOptionLabel)
    End Function
    Friend Shared Function VersionRangeFormat() As String
        Return NameOf(VersionRangeFormat)
    End Function
    Friend Shared Function ViewColumnsWithCustomText() As String
        Return NameOf(ViewColumnsWithCustomText)
    End Function
    Friend Shared Function ViewMetadataFileName() As String
        Return NameOf(ViewMetadataFileName)
    End Function
    Friend Shared Function ViewNameFormat() As String
        Return NameOf(ViewNameFormat)
    End Function
    Friend Shared Function ViewsLabel() As String
        Return NameOf(ViewsLabel)
    End Function
    Friend Shared Function WarningStatus() As String
        Return NameOf(WarningStatus)
    End Function
    Friend Shared Function WizardCaption() As String
        Return NameOf(WizardCaption)
    End Function
    Friend Shared Function XmlText() As String
        Return NameOf(XmlText)
    End Function
    Friend Shared Function epe() As String
        Return NameOf(epe)
    End Function
    Friend Shared Function epf() As String
        Return NameOf(epf)
    End Function
    Friend Shared Function epg() As String
        Return NameOf(epg)
    End Function
    Friend Shared Function eph() As String
        Return NameOf(eph)
    End Function
    Friend Shared Function epi() As String
        Return NameOf(epi)
    End Function
    Friend Shared Function epj() As String
        Return NameOf(epj)
    End Function
    Friend Shared Function epk() As String
        Return NameOf(epk)
    End Function
    Friend Shared Function epl() As String
        Return NameOf(epl)
    End Function
    Friend Shared Function epm() As String
        Return NameOf(epm)
    End Function
    Friend Shared Function epn() As String
        Return NameOf(epn)
    End Function
    Friend Shared Function epo() As String
        Return NameOf(epo)
    End Function
    Friend Shared Function epp() As String
        Return NameOf(epp)
    End Function
    Friend Shared Function epq() As String
        Return NameOf(epq)
    End Function
    Friend Shared Function epr() As String
        Return NameOf(epr)
    End Function
    Friend Shared Function eps() As String
        Return NameOf(eps)
    End Function
    Friend Shared Function ept() As String
        Return NameOf(ept)
    End Function
    Friend Shared Function epu() As String
        Return NameOf(epu)
    End Function
    Friend Shared Function epv() As String
        Return NameOf(epv)
    End Function
    Friend Shared Function epw() As String
        Return NameOf(epw)
    End Function
    Friend Shared Function epx() As String
        Return NameOf(epx)
    End Function
    Friend Shared Function epy() As String
        Return NameOf(epy)
    End Function
    Friend Shared Function epz() As String
        Return NameOf(epz)
    End Function
    Friend Shared Function eqa() As String
        Return NameOf(eqa)
    End Function
    Friend Shared Function eqb() As String
        Return NameOf(eqb)
    End Function
    Friend Shared Function eqc() As String
        Return NameOf(eqc)
    End Function
    Friend Shared Function eqd() As String
        Return NameOf(eqd)
    End Function
    Friend Shared Function eqe() As String
        Return NameOf(eqe)
    End Function
    Friend Shared Function eqf() As String
        Return NameOf(eqf)
    End Function
    Friend Shared Function eqg() As String
        Return NameOf(eqg)
    End Function
    Friend Shared Function eqh() As String
        Return NameOf(eqh)
    End Function
    Friend Shared Function eqi() As String
        Return NameOf(eqi)
    End Function
    Friend Shared Function eqj() As String
        Return NameOf(eqj)
    End Function
    Friend Shared Function eqk() As String
        Return NameOf(eqk)
    End Function
    Friend Shared Function eql() As String
        Return NameOf(eql)
    End Function
    Friend Shared Function eqm() As String
        Return NameOf(eqm)
    End Function
    Friend Shared Function eqn() As String
        Return NameOf(eqn)
    End Function
    Friend Shared Function eqo() As String
        Return NameOf(eqo)
    End Function
    Friend Shared Function eqp() As String
        Return NameOf(eqp)
    End Function
    Friend Shared Function eqq() As String
        Return NameOf(eqq)
    End Function
    Friend Shared Function eqr() As String
        Return NameOf(eqr)
    End Function
    Friend Shared Function eqs() As String
        Return NameOf(eqs)
    End Function
    Friend Shared Function eqt() As String
        Return NameOf(eqt)
    End Function
    Friend Shared Function equ() As String
        Return NameOf(equ)
    End Function
    Friend Shared Function eqv() As String
        Return NameOf(eqv)
    End Function
    Friend Shared Function eqw() As String
        Return NameOf(eqw)
    End Function
    Friend Shared Function eqx() As String
        Return NameOf(eqx)
    End Function
    Friend Shared Function eqy() As String
        Return NameOf(eqy)
    End Function
    Friend Shared Function eqz() As String
        Return NameOf(eqz)
    End Function
    Friend Shared Function era() As String
        Return NameOf(era)
    End Function
    Friend Shared Function erb() As String
        Return NameOf(erb)
    End Function
    Friend Shared Function erc() As String
        Return NameOf(erc)
    End Function
    Friend Shared Function erd() As String
        Return NameOf(erd)
    End Function
    Friend Shared Function ere() As String
        Return NameOf(ere)
    End Function
    Friend Shared Function erf() As String
        Return NameOf(erf)
    End Function
    Friend Shared Function erg() As String
        Return NameOf(erg)
    End Function
    Friend Shared Function erh() As String
        Return NameOf(erh)
    End Function
    Friend Shared Function eri() As String
        Return NameOf(eri)
    End Function
    Friend Shared Function erj() As String
        Return NameOf(erj)
    End Function
    Friend Shared Function erk() As String
        Return NameOf(erk)
    End Function
    Friend Shared Function erl() As String
        Return NameOf(erl)
    End Function
    Friend Shared Function erm() As String
        Return NameOf(erm)
    End Function
    Friend Shared Function ern() As String
        Return NameOf(ern)
    End Function
    Friend Shared Function ero() As String
        Return NameOf(ero)
    End Function
    Friend Shared Function erp() As String
        Return NameOf(erp)
    End Function
    Friend Shared Function erq() As String
        Return NameOf(erq)
    End Function
    Friend Shared Function err() As String
        Return NameOf(err)
    End Function
    Friend Shared Function ers() As String
        Return NameOf(ers)
    End Function
    Friend Shared Function ert() As String
        Return NameOf(ert)
    End Function
    Friend Shared Function eru() As String
        Return NameOf(eru)
    End Function
    Friend Shared Function erv() As String
        Return NameOf(erv)
    End Function
    Friend Shared Function erw() As String
        Return NameOf(erw)
    End Function
    Friend Shared Function erx() As String
        Return NameOf(erx)
    End Function
    Friend Shared Function ery() As String
        Return NameOf(ery)
    End Function
    Friend Shared Function erz() As String
        Return NameOf(erz)
    End Function
    Friend Shared Function esa() As String
        Return NameOf(esa)
    End Function
    Friend Shared Function esb() As String
        Return NameOf(esb)
    End Function
    Friend Shared Function esc() As String
        Return NameOf(esc)
    End Function
    Friend Shared Function esd() As String
        Return NameOf(esd)
    End Function
    Friend Shared Function ese() As String
        Return NameOf(ese)
    End Function
    Friend Shared Function esf() As String
        Return NameOf(esf)
    End Function
    Friend Shared Function esg() As String
        Return NameOf(esg)
    End Function
    Friend Shared Function esh() As String
        Return NameOf(esh)
    End Function
    Friend Shared Function esi() As String
        Return NameOf(esi)
    End Function
    Friend Shared Function esj() As String
        Return NameOf(esj)
    End Function
    Friend Shared Function esk() As String
        Return NameOf(esk)
    End Function
    Friend Shared Function esl() As String
        Return NameOf(esl)
    End Function
    Friend Shared Function esm() As String
        Return NameOf(esm)
    End Function
    Friend Shared Function esn() As String
        Return NameOf(esn)
    End Function
    Friend Shared Function eso() As String
        Return NameOf(eso)
    End Function
    Friend Shared Function esp() As String
        Return NameOf(esp)
    End Function
    Friend Shared Function esq() As String
        Return NameOf(esq)
    End Function
    Friend Shared Function esr() As String
        Return NameOf(esr)
    End Function
    Friend Shared Function ess() As String
        Return NameOf(ess)
    End Function
    Friend Shared Function est() As String
        Return NameOf(est)
    End Function
    Friend Shared Function esu() As String
        Return NameOf(esu)
    End Function
    Friend Shared Function esv() As String
        Return NameOf(esv)
    End Function
    Friend Shared Function esw() As String
        Return NameOf(esw)
    End Function
    Friend Shared Function esx() As String
        Return NameOf(esx)
    End Function
    Friend Shared Function euf() As String
        Return NameOf(euf)
    End Function
    Friend Shared Function eug() As String
        Return NameOf(eug)
    End Function
    Friend Shared Function euh() As String
        Return NameOf(euh)
    End Function
    Friend Shared Function Ш() As String
        Return NameOf(Ш)
    End Function
    Friend Shared Function ΐ() As String
        Return NameOf(ΐ)
    End Function
    Friend Shared Function ι() As String
        Return NameOf(ι)
    End Function
End Class
End Namespace
