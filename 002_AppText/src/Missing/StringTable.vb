' String table of the runner (missing from the first commit): each member returns its own name as a
' placeholder; the texts themselves are not known.
Friend Module StringTable
    Friend Function ActivityTraceText() As String
        Return NameOf(ActivityTraceText)
    End Function
    Friend Function CancelStateErrorText() As String
        Return NameOf(CancelStateErrorText)
    End Function
    Friend Function CancelledText() As String
        Return NameOf(CancelledText)
    End Function
    Friend Function CancellingText() As String
        Return NameOf(CancellingText)
    End Function
    Friend Function CloseConfirmText() As String
        Return NameOf(CloseConfirmText)
    End Function
    Friend Function ClosingText() As String
        Return NameOf(ClosingText)
    End Function
    Friend Function CompletedText() As String
        Return NameOf(CompletedText)
    End Function
    Friend Function CompletedWithErrorsText() As String
        Return NameOf(CompletedWithErrorsText)
    End Function
    Friend Function CredentialsMissingText() As String
        Return NameOf(CredentialsMissingText)
    End Function
    Friend Function DefaultVersionText() As String
        Return NameOf(DefaultVersionText)
    End Function
    Friend Function EvalExpiredText() As String
        Return NameOf(EvalExpiredText)
    End Function
    Friend Function EvalRestrictFileName() As String
        Return NameOf(EvalRestrictFileName)
    End Function
    Friend Function InProgressText() As String
        Return NameOf(InProgressText)
    End Function
    Friend Function InvalidUserText() As String
        Return NameOf(InvalidUserText)
    End Function
    Friend Function ItemsProcessedCaption() As String
        Return NameOf(ItemsProcessedCaption)
    End Function
    Friend Function Label12Caption() As String
        Return NameOf(Label12Caption)
    End Function
    Friend Function LicenseFailedText() As String
        Return NameOf(LicenseFailedText)
    End Function
    Friend Function LockFailedText() As String
        Return NameOf(LockFailedText)
    End Function
    Friend Function LogDescriptionFormat() As String
        Return NameOf(LogDescriptionFormat)
    End Function
    Friend Function LogFolderFormat() As String
        Return NameOf(LogFolderFormat)
    End Function
    Friend Function LogFolderSuffix() As String
        Return NameOf(LogFolderSuffix)
    End Function
    Friend Function LogPathErrorText() As String
        Return NameOf(LogPathErrorText)
    End Function
    Friend Function LoginTitleSuffix() As String
        Return NameOf(LoginTitleSuffix)
    End Function
    Friend Function MainLogSource() As String
        Return NameOf(MainLogSource)
    End Function
    Friend Function NotAvailableText() As String
        Return NameOf(NotAvailableText)
    End Function
    Friend Function NotFiringText() As String
        Return NameOf(NotFiringText)
    End Function
    Friend Function OptionalCaption() As String
        Return NameOf(OptionalCaption)
    End Function
    Friend Function OptionalStageText() As String
        Return NameOf(OptionalStageText)
    End Function
    Friend Function PercentSuffix() As String
        Return NameOf(PercentSuffix)
    End Function
    Friend Function PrepareErrorText() As String
        Return NameOf(PrepareErrorText)
    End Function
    Friend Function PreparingText() As String
        Return NameOf(PreparingText)
    End Function
    Friend Function ProcessedItemsCaption() As String
        Return NameOf(ProcessedItemsCaption)
    End Function
    Friend Function ProductFullName() As String
        Return NameOf(ProductFullName)
    End Function
    Friend Function ProgressErrorText() As String
        Return NameOf(ProgressErrorText)
    End Function
    Friend Function RunTaskLogText() As String
        Return NameOf(RunTaskLogText)
    End Function
    Friend Function RunnerFileName() As String
        Return NameOf(RunnerFileName)
    End Function
    Friend Function SiteLoginText() As String
        Return NameOf(SiteLoginText)
    End Function
    Friend Function StartErrorText() As String
        Return NameOf(StartErrorText)
    End Function
    Friend Function TaskNameHeader() As String
        Return NameOf(TaskNameHeader)
    End Function
    Friend Function TaskThreadName() As String
        Return NameOf(TaskThreadName)
    End Function
    Friend Function TaskTitleHeader() As String
        Return NameOf(TaskTitleHeader)
    End Function
    Friend Function TaskTitleMarker() As String
        Return NameOf(TaskTitleMarker)
    End Function
    Friend Function TextAt0x2() As String
        Return NameOf(TextAt0x2)
    End Function
    Friend Function TextAt1026x14() As String
        Return NameOf(TextAt1026x14)
    End Function
    Friend Function TextAt1096x58() As String
        Return NameOf(TextAt1096x58)
    End Function
    Friend Function TextAt140x12() As String
        Return NameOf(TextAt140x12)
    End Function
    Friend Function TextAt1536x30() As String
        Return NameOf(TextAt1536x30)
    End Function
    Friend Function TextAt1566x38() As String
        Return NameOf(TextAt1566x38)
    End Function
    Friend Function TextAt1762x46() As String
        Return NameOf(TextAt1762x46)
    End Function
    Friend Function TextAt1886x34() As String
        Return NameOf(TextAt1886x34)
    End Function
    Friend Function TextAt1976x18() As String
        Return NameOf(TextAt1976x18)
    End Function
    Friend Function TextAt1976x2() As String
        Return NameOf(TextAt1976x2)
    End Function
    Friend Function TextAt2174x6() As String
        Return NameOf(TextAt2174x6)
    End Function
    Friend Function TextAt2180x18() As String
        Return NameOf(TextAt2180x18)
    End Function
    Friend Function TextAt2306x6() As String
        Return NameOf(TextAt2306x6)
    End Function
    Friend Function TextAt2312x2() As String
        Return NameOf(TextAt2312x2)
    End Function
    Friend Function TextAt2548x30() As String
        Return NameOf(TextAt2548x30)
    End Function
    Friend Function TextAt28x32() As String
        Return NameOf(TextAt28x32)
    End Function
    Friend Function TextAt2998x60() As String
        Return NameOf(TextAt2998x60)
    End Function
    Friend Function TextAt3154x76() As String
        Return NameOf(TextAt3154x76)
    End Function
    Friend Function TextAt342x2() As String
        Return NameOf(TextAt342x2)
    End Function
    Friend Function TextAt392x34() As String
        Return NameOf(TextAt392x34)
    End Function
    Friend Function TextAt4084x40() As String
        Return NameOf(TextAt4084x40)
    End Function
    Friend Function TextAt40x2() As String
        Return NameOf(TextAt40x2)
    End Function
    Friend Function TextAt426x28() As String
        Return NameOf(TextAt426x28)
    End Function
    Friend Function TextAt4438x122() As String
        Return NameOf(TextAt4438x122)
    End Function
    Friend Function TextAt628x14() As String
        Return NameOf(TextAt628x14)
    End Function
    Friend Function TextAt72x2() As String
        Return NameOf(TextAt72x2)
    End Function
    Friend Function TextAt818x32() As String
        Return NameOf(TextAt818x32)
    End Function
    Friend Function TextAt86x10() As String
        Return NameOf(TextAt86x10)
    End Function
    Friend Function UserPrefixText() As String
        Return NameOf(UserPrefixText)
    End Function
End Module
