Namespace My
    ''' <summary>
    ''' String table My.msgs: the first commit calls it but does not hold it. Each member is a
    ''' placeholder that returns its own name.
    ''' </summary>
    Friend NotInheritable Class msgs

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property ClassDescription() As String
            Get
                Return NameOf(ClassDescription)
            End Get
        End Property

        Friend Shared ReadOnly Property CreateTaskErrorKey() As String
            Get
                Return NameOf(CreateTaskErrorKey)
            End Get
        End Property

        Friend Shared ReadOnly Property DateFormat() As String
            Get
                Return NameOf(DateFormat)
            End Get
        End Property

        Friend Shared ReadOnly Property DateTimeSeparator() As String
            Get
                Return NameOf(DateTimeSeparator)
            End Get
        End Property

        Friend Shared ReadOnly Property DefaultSchedulerHandle() As String
            Get
                Return NameOf(DefaultSchedulerHandle)
            End Get
        End Property

        Friend Shared ReadOnly Property DefaultSchedulerProgId() As String
            Get
                Return NameOf(DefaultSchedulerProgId)
            End Get
        End Property

        Friend Shared ReadOnly Property DefaultTaskName() As String
            Get
                Return NameOf(DefaultTaskName)
            End Get
        End Property

        Friend Shared ReadOnly Property DefaultWeekDays() As String
            Get
                Return NameOf(DefaultWeekDays)
            End Get
        End Property

        Friend Shared ReadOnly Property DeleteTaskErrorMessage() As String
            Get
                Return NameOf(DeleteTaskErrorMessage)
            End Get
        End Property

        Friend Shared ReadOnly Property DetailSeparator() As String
            Get
                Return NameOf(DetailSeparator)
            End Get
        End Property

        Friend Shared ReadOnly Property DisabledFlag() As String
            Get
                Return NameOf(DisabledFlag)
            End Get
        End Property

        Friend Shared ReadOnly Property DomainSeparator() As String
            Get
                Return NameOf(DomainSeparator)
            End Get
        End Property

        Friend Shared ReadOnly Property DoubleQuote() As String
            Get
                Return NameOf(DoubleQuote)
            End Get
        End Property

        Friend Shared ReadOnly Property JapaneseResourceBaseName() As String
            Get
                Return NameOf(JapaneseResourceBaseName)
            End Get
        End Property

        Friend Shared ReadOnly Property JobFileExtension() As String
            Get
                Return NameOf(JobFileExtension)
            End Get
        End Property

        Friend Shared ReadOnly Property LastRunStatusErrorMessage() As String
            Get
                Return NameOf(LastRunStatusErrorMessage)
            End Get
        End Property

        Friend Shared ReadOnly Property LastRunTimeErrorMessage() As String
            Get
                Return NameOf(LastRunTimeErrorMessage)
            End Get
        End Property

        Friend Shared ReadOnly Property LeadingSeparator() As String
            Get
                Return NameOf(LeadingSeparator)
            End Get
        End Property

        Friend Shared ReadOnly Property ListSeparator() As String
            Get
                Return NameOf(ListSeparator)
            End Get
        End Property

        Friend Shared ReadOnly Property MessageSeparator() As String
            Get
                Return NameOf(MessageSeparator)
            End Get
        End Property

        Friend Shared ReadOnly Property MonthName1() As String
            Get
                Return NameOf(MonthName1)
            End Get
        End Property

        Friend Shared ReadOnly Property MonthName10() As String
            Get
                Return NameOf(MonthName10)
            End Get
        End Property

        Friend Shared ReadOnly Property MonthName11() As String
            Get
                Return NameOf(MonthName11)
            End Get
        End Property

        Friend Shared ReadOnly Property MonthName12() As String
            Get
                Return NameOf(MonthName12)
            End Get
        End Property

        Friend Shared ReadOnly Property MonthName2() As String
            Get
                Return NameOf(MonthName2)
            End Get
        End Property

        Friend Shared ReadOnly Property MonthName3() As String
            Get
                Return NameOf(MonthName3)
            End Get
        End Property

        Friend Shared ReadOnly Property MonthName4() As String
            Get
                Return NameOf(MonthName4)
            End Get
        End Property

        Friend Shared ReadOnly Property MonthName5() As String
            Get
                Return NameOf(MonthName5)
            End Get
        End Property

        Friend Shared ReadOnly Property MonthName6() As String
            Get
                Return NameOf(MonthName6)
            End Get
        End Property

        Friend Shared ReadOnly Property MonthName7() As String
            Get
                Return NameOf(MonthName7)
            End Get
        End Property

        Friend Shared ReadOnly Property MonthName8() As String
            Get
                Return NameOf(MonthName8)
            End Get
        End Property

        Friend Shared ReadOnly Property MonthName9() As String
            Get
                Return NameOf(MonthName9)
            End Get
        End Property

        Friend Shared ReadOnly Property NeverRunText() As String
            Get
                Return NameOf(NeverRunText)
            End Get
        End Property

        Friend Shared ReadOnly Property NeverRunValue() As String
            Get
                Return NameOf(NeverRunValue)
            End Get
        End Property

        Friend Shared ReadOnly Property NextRunTimeErrorMessage() As String
            Get
                Return NameOf(NextRunTimeErrorMessage)
            End Get
        End Property

        Friend Shared ReadOnly Property PasswordMask() As String
            Get
                Return NameOf(PasswordMask)
            End Get
        End Property

        Friend Shared ReadOnly Property RawDateTimeSeparator() As String
            Get
                Return NameOf(RawDateTimeSeparator)
            End Get
        End Property

        Friend Shared ReadOnly Property ResourceBaseName() As String
            Get
                Return NameOf(ResourceBaseName)
            End Get
        End Property

        Friend Shared ReadOnly Property RunTimeFormat() As String
            Get
                Return NameOf(RunTimeFormat)
            End Get
        End Property

        Friend Shared ReadOnly Property RunningStatus() As String
            Get
                Return NameOf(RunningStatus)
            End Get
        End Property

        Friend Shared ReadOnly Property SetTaskEnabledErrorMessage() As String
            Get
                Return NameOf(SetTaskEnabledErrorMessage)
            End Get
        End Property

        Friend Shared ReadOnly Property StatusPrefix() As String
            Get
                Return NameOf(StatusPrefix)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskEnabledErrorMessage() As String
            Get
                Return NameOf(TaskEnabledErrorMessage)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskErrorReasonKey() As String
            Get
                Return NameOf(TaskErrorReasonKey)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskExistsErrorMessage() As String
            Get
                Return NameOf(TaskExistsErrorMessage)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskNameLabel() As String
            Get
                Return NameOf(TaskNameLabel)
            End Get
        End Property

        Friend Shared ReadOnly Property TaskRunningErrorMessage() As String
            Get
                Return NameOf(TaskRunningErrorMessage)
            End Get
        End Property

        Friend Shared ReadOnly Property TimeDisplayFormat() As String
            Get
                Return NameOf(TimeDisplayFormat)
            End Get
        End Property

        Friend Shared ReadOnly Property TimeFormat() As String
            Get
                Return NameOf(TimeFormat)
            End Get
        End Property

        Friend Shared ReadOnly Property TriggerDateFormat() As String
            Get
                Return NameOf(TriggerDateFormat)
            End Get
        End Property

        Friend Shared ReadOnly Property UpdateTaskErrorKey() As String
            Get
                Return NameOf(UpdateTaskErrorKey)
            End Get
        End Property

        Friend Shared ReadOnly Property UserDomainVariable() As String
            Get
                Return NameOf(UserDomainVariable)
            End Get
        End Property

        Friend Shared ReadOnly Property UserNameVariable() As String
            Get
                Return NameOf(UserNameVariable)
            End Get
        End Property
    End Class
End Namespace
