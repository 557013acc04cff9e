Imports Pelvera.Windows.Application.Logging

Namespace Logging

    ''' <summary>
    ''' The application's error log writer (ErrorLog.ActiveErrorLogWriter, as 017's AppLogger gives it) under the
    ''' name that the list updater's other-version wizards write to.
    ''' </summary>
    Partial Public NotInheritable Class LogHost

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Logger() As IErrorLogWriter
            Get
                Return ErrorLog.ActiveErrorLogWriter
            End Get
        End Property

        ''' <summary>Logger under the name that App/MetadataPages/CredentialsWizardPage calls.</summary>
        Public Shared Function GetInstance() As IErrorLogWriter
            Return Logger
        End Function

    End Class

End Namespace
