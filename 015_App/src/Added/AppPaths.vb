' The list exporter's paths and formats (AppEnvironment.AppPaths), missing from the first commit and
' written from its callers as they come into the build.
Namespace AppEnvironment

    Public NotInheritable Class AppPaths

        Private Sub New()
        End Sub

        ''' <summary>The format of a date and time in macro samples (the culture's general pattern).</summary>
        Public Shared Function DateTimeFormat() As String
            Return "G"
        End Function

    End Class

End Namespace
