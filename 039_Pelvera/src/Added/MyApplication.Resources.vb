' The application's texts that the batch file page reads through My.Application.Resources (a string table no file
' holds): each text is its key (placeholder).
Namespace My

    Partial Friend Class MyApplication

        Private ReadOnly _resources As New PlaceholderResourceManager()

        Public ReadOnly Property Resources() As System.Resources.ResourceManager
            Get
                Return _resources
            End Get
        End Property

        Private NotInheritable Class PlaceholderResourceManager
            Inherits System.Resources.ResourceManager

            Public Overrides Function GetString(ByVal name As String) As String
                Return name
            End Function
        End Class

    End Class

End Namespace
