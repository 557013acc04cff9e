' Logging.LogProvider: the list exporter's log entry point under the name that the search rule wizard's pages
' call; it is 013's Diagnostics.LogProvider (GetInstance, GetErrorLogWriter), handed on.
Namespace Logging

    Friend NotInheritable Class LogProvider

        Private Sub New()
        End Sub

        Public Shared Function GetInstance() As Diagnostics.LogProvider
            Return Diagnostics.LogProvider.GetInstance()
        End Function

        Public Shared Function GetErrorLogWriter() As Diagnostics.LogProvider
            Return Diagnostics.LogProvider.GetErrorLogWriter()
        End Function

        ''' <summary>The same under the batch page's name.</summary>
        Public Shared ReadOnly Property Instance As Diagnostics.LogProvider
            Get
                Return GetInstance()
            End Get
        End Property

    End Class

End Namespace
