' Logging.LogProvider: the list exporter's log entry point under the name that the search rule wizard's pages
' call; it is 013's Diagnostics.LogProvider (GetInstance, eWkNW), handed on.
Namespace Logging

    Friend NotInheritable Class LogProvider

        Private Sub New()
        End Sub

        Public Shared Function GetInstance() As Diagnostics.LogProvider
            Return Diagnostics.LogProvider.GetInstance()
        End Function

        Public Shared Function eWkNW() As Diagnostics.LogProvider
            Return Diagnostics.LogProvider.eWkNW()
        End Function

    End Class

End Namespace
