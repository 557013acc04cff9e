' Constants of the job-management texts that the retention form reads and that no file holds: each returns its own name (placeholder).
Namespace Global.Pelvera.Common.Constants
    Public Module JobManagement
        Public ReadOnly Property BACKWARDSLASH As String
            Get
                Return NameOf(BACKWARDSLASH)
            End Get
        End Property
        Public ReadOnly Property CLEANUP_LOG_MESSAGE As String
            Get
                Return NameOf(CLEANUP_LOG_MESSAGE)
            End Get
        End Property
        Public ReadOnly Property CLEANUP_LOG_MESSAGE_ALT As String
            Get
                Return NameOf(CLEANUP_LOG_MESSAGE_ALT)
            End Get
        End Property
        Public ReadOnly Property DAYS_TO_RETAIN_EROR As String
            Get
                Return NameOf(DAYS_TO_RETAIN_EROR)
            End Get
        End Property
        Public ReadOnly Property DOUBLE_TAB As String
            Get
                Return NameOf(DOUBLE_TAB)
            End Get
        End Property
        Public ReadOnly Property ERROR_IN_CLEANINGUP_LOG_ENVIRONMENT As String
            Get
                Return NameOf(ERROR_IN_CLEANINGUP_LOG_ENVIRONMENT)
            End Get
        End Property
        Public ReadOnly Property ERROR_IN_PERFORMING_LOG_CLEANUP As String
            Get
                Return NameOf(ERROR_IN_PERFORMING_LOG_CLEANUP)
            End Get
        End Property
        Public ReadOnly Property ERROR_IN_STARTING_LOG_CLEANUP As String
            Get
                Return NameOf(ERROR_IN_STARTING_LOG_CLEANUP)
            End Get
        End Property
        Public ReadOnly Property PROCESSING_TASK_LOG As String
            Get
                Return NameOf(PROCESSING_TASK_LOG)
            End Get
        End Property
        Public ReadOnly Property RUNNAME As String
            Get
                Return NameOf(RUNNAME)
            End Get
        End Property
        Public ReadOnly Property RUNS_TO_RETAIN_EROR As String
            Get
                Return NameOf(RUNS_TO_RETAIN_EROR)
            End Get
        End Property
        Public ReadOnly Property RUN_NAME_EQUALS_SIGN_SINGLE_QUOTE As String
            Get
                Return NameOf(RUN_NAME_EQUALS_SIGN_SINGLE_QUOTE)
            End Get
        End Property
        Public ReadOnly Property SINGLE_QUOTE As String
            Get
                Return NameOf(SINGLE_QUOTE)
            End Get
        End Property
        Public ReadOnly Property SPACE_AND_SPACE As String
            Get
                Return NameOf(SPACE_AND_SPACE)
            End Get
        End Property
        Public ReadOnly Property TASK_COMPLETED As String
            Get
                Return NameOf(TASK_COMPLETED)
            End Get
        End Property
        Public ReadOnly Property TASK_LOG_CLEANUP_COMPLETE As String
            Get
                Return NameOf(TASK_LOG_CLEANUP_COMPLETE)
            End Get
        End Property
        Public ReadOnly Property TIMEINITIATED_DESC As String
            Get
                Return NameOf(TIMEINITIATED_DESC)
            End Get
        End Property
        Public ReadOnly Property TIME_INITIATED As String
            Get
                Return NameOf(TIME_INITIATED)
            End Get
        End Property
        Public ReadOnly Property TRACING_TRACING_LIBRARY As String
            Get
                Return NameOf(TRACING_TRACING_LIBRARY)
            End Get
        End Property
    End Module
End Namespace
