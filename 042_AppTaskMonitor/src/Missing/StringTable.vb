' String table of the task monitor (missing from the first commit): each member returns its own name as a
' placeholder; the texts themselves are not known.
Friend Module StringTable
    Friend Function ApplicationTitle() As String
        Return NameOf(ApplicationTitle)
    End Function
    Friend Function BlankUserText() As String
        Return NameOf(BlankUserText)
    End Function
    Friend Function CancelConfirmationMessage() As String
        Return NameOf(CancelConfirmationMessage)
    End Function
    Friend Function CheckFailedText() As String
        Return NameOf(CheckFailedText)
    End Function
    Friend Function CredentialLogText() As String
        Return NameOf(CredentialLogText)
    End Function
    Friend Function DestinationPasswordText() As String
        Return NameOf(DestinationPasswordText)
    End Function
    Friend Function ElapsedTimeFormat() As String
        Return NameOf(ElapsedTimeFormat)
    End Function
    Friend Function ExitMarkerText() As String
        Return NameOf(ExitMarkerText)
    End Function
    Friend Function HeaderNameText() As String
        Return NameOf(HeaderNameText)
    End Function
    Friend Function HeaderUrlText() As String
        Return NameOf(HeaderUrlText)
    End Function
    Friend Function HideDetailsText() As String
        Return NameOf(HideDetailsText)
    End Function
    Friend Function InfoLogText() As String
        Return NameOf(InfoLogText)
    End Function
    Friend Function InteractivePrefixText() As String
        Return NameOf(InteractivePrefixText)
    End Function
    Friend Function InvalidUserText() As String
        Return NameOf(InvalidUserText)
    End Function
    Friend Function ItemsMigratedFormat() As String
        Return NameOf(ItemsMigratedFormat)
    End Function
    Friend Function ItemsProcessedFormat() As String
        Return NameOf(ItemsProcessedFormat)
    End Function
    Friend Function LogFileSuffixText() As String
        Return NameOf(LogFileSuffixText)
    End Function
    Friend Function LogSourceName() As String
        Return NameOf(LogSourceName)
    End Function
    Friend Function MainLogText() As String
        Return NameOf(MainLogText)
    End Function
    Friend Function NotScheduledText() As String
        Return NameOf(NotScheduledText)
    End Function
    Friend Function NullValueText() As String
        Return NameOf(NullValueText)
    End Function
    Friend Function NumberFormat() As String
        Return NameOf(NumberFormat)
    End Function
    Friend Function OutputFolderFormatText() As String
        Return NameOf(OutputFolderFormatText)
    End Function
    Friend Function PasswordTitleText() As String
        Return NameOf(PasswordTitleText)
    End Function
    Friend Function PercentCompleteText() As String
        Return NameOf(PercentCompleteText)
    End Function
    Friend Function PrepareErrorContext() As String
        Return NameOf(PrepareErrorContext)
    End Function
    Friend Function PreparingText() As String
        Return NameOf(PreparingText)
    End Function
    Friend Function ProgressUpdateContext() As String
        Return NameOf(ProgressUpdateContext)
    End Function
    Friend Function ProgressUpdateErrorText() As String
        Return NameOf(ProgressUpdateErrorText)
    End Function
    Friend Function ProxyErrorText() As String
        Return NameOf(ProxyErrorText)
    End Function
    Friend Function ProxyFileText() As String
        Return NameOf(ProxyFileText)
    End Function
    Friend Function ProxyLogText() As String
        Return NameOf(ProxyLogText)
    End Function
    Friend Function RunTaskContext() As String
        Return NameOf(RunTaskContext)
    End Function
    Friend Function RunningStatusText() As String
        Return NameOf(RunningStatusText)
    End Function
    Friend Function RunningText() As String
        Return NameOf(RunningText)
    End Function
    Friend Function ScheduleFileText() As String
        Return NameOf(ScheduleFileText)
    End Function
    Friend Function SemaphoreNameText() As String
        Return NameOf(SemaphoreNameText)
    End Function
    Friend Function ShowDetailsText() As String
        Return NameOf(ShowDetailsText)
    End Function
    Friend Function SignalNameText() As String
        Return NameOf(SignalNameText)
    End Function
    Friend Function SizeFormat() As String
        Return NameOf(SizeFormat)
    End Function
    Friend Function SourcePasswordText() As String
        Return NameOf(SourcePasswordText)
    End Function
    Friend Function TaskAbortedText() As String
        Return NameOf(TaskAbortedText)
    End Function
    Friend Function TaskCancelledText() As String
        Return NameOf(TaskCancelledText)
    End Function
    Friend Function TaskCompletedWithErrorsText() As String
        Return NameOf(TaskCompletedWithErrorsText)
    End Function
    Friend Function TaskFailedText() As String
        Return NameOf(TaskFailedText)
    End Function
    Friend Function TaskSucceededText() As String
        Return NameOf(TaskSucceededText)
    End Function
    Friend Function TaskThreadName() As String
        Return NameOf(TaskThreadName)
    End Function
    Friend Function TempFolderText() As String
        Return NameOf(TempFolderText)
    End Function
    Friend Function TextAt1166Len34() As String
        Return NameOf(TextAt1166Len34)
    End Function
    Friend Function TextAt1200Len40() As String
        Return NameOf(TextAt1200Len40)
    End Function
    Friend Function TextAt1830Len122() As String
        Return NameOf(TextAt1830Len122)
    End Function
    Friend Function TextAt2042Len10() As String
        Return NameOf(TextAt2042Len10)
    End Function
    Friend Function TextAt2194Len38() As String
        Return NameOf(TextAt2194Len38)
    End Function
    Friend Function TextAt2294Len28() As String
        Return NameOf(TextAt2294Len28)
    End Function
    Friend Function TextAt2556Len34() As String
        Return NameOf(TextAt2556Len34)
    End Function
    Friend Function TextAt2590Len14() As String
        Return NameOf(TextAt2590Len14)
    End Function
    Friend Function TextAt26Len2() As String
        Return NameOf(TextAt26Len2)
    End Function
    Friend Function TextAt2814Len30() As String
        Return NameOf(TextAt2814Len30)
    End Function
    Friend Function TextAt2858Len58() As String
        Return NameOf(TextAt2858Len58)
    End Function
    Friend Function TextAt2944Len14() As String
        Return NameOf(TextAt2944Len14)
    End Function
    Friend Function TextAt3124Len6() As String
        Return NameOf(TextAt3124Len6)
    End Function
    Friend Function TextAt338Len76() As String
        Return NameOf(TextAt338Len76)
    End Function
    Friend Function TextAt3476Len30() As String
        Return NameOf(TextAt3476Len30)
    End Function
    Friend Function TextAt3552Len46() As String
        Return NameOf(TextAt3552Len46)
    End Function
    Friend Function TextAt3750Len18() As String
        Return NameOf(TextAt3750Len18)
    End Function
    Friend Function TextAt3750Len2() As String
        Return NameOf(TextAt3750Len2)
    End Function
    Friend Function TextAt3796Len6() As String
        Return NameOf(TextAt3796Len6)
    End Function
    Friend Function TextAt3802Len30() As String
        Return NameOf(TextAt3802Len30)
    End Function
    Friend Function TextAt3888Len6() As String
        Return NameOf(TextAt3888Len6)
    End Function
    Friend Function TextAt4114Len24() As String
        Return NameOf(TextAt4114Len24)
    End Function
    Friend Function TextAt4138Len44() As String
        Return NameOf(TextAt4138Len44)
    End Function
    Friend Function TextAt4182Len14() As String
        Return NameOf(TextAt4182Len14)
    End Function
    Friend Function TextAt4390Len14() As String
        Return NameOf(TextAt4390Len14)
    End Function
    Friend Function TextAt4404Len18() As String
        Return NameOf(TextAt4404Len18)
    End Function
    Friend Function TextAt584Len2() As String
        Return NameOf(TextAt584Len2)
    End Function
    Friend Function TextAt852Len8() As String
        Return NameOf(TextAt852Len8)
    End Function
    Friend Function TextAt970Len2() As String
        Return NameOf(TextAt970Len2)
    End Function
    Friend Function ThreadStartErrorMessage() As String
        Return NameOf(ThreadStartErrorMessage)
    End Function
    Friend Function TimeSeparatorText() As String
        Return NameOf(TimeSeparatorText)
    End Function
    Friend Function UnavailableText() As String
        Return NameOf(UnavailableText)
    End Function
End Module
