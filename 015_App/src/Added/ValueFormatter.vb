' Formatting.ValueFormatter.Quote: the export rules page, the search rule page and the activity log report put a value
' into a rule or query through it. It is SecureStrings.ServerNameFormatter.FormatValue (a quoted literal) under the
' name those files call.
Namespace Formatting

    Public NotInheritable Class ValueFormatter

        Private Sub New()
        End Sub

        Public Shared Function Quote(ByVal value As String) As String
            Return SecureStrings.ServerNameFormatter.FormatValue(value)
        End Function

        ''' <summary>The same quoting under the name the search rule page calls.</summary>
        Public Shared Function FormatValue(ByVal value As String) As String
            Return Quote(value)
        End Function

        ''' <summary>The same quoting under the name the activity log report calls (a row filter's value).</summary>
        Public Shared Function EncloseWithQuotes(ByVal value As String) As String
            Return Quote(value)
        End Function

    End Class

End Namespace
