' Helpers that 039's ActivityLogExport.RuleEditorForm calls by names no file holds: the value quoting of its condition
' text, which is 017's StringFormat.Quotes (the same hashed name stands for it in 010's ListValueSplitter.CsvFormatter).

Namespace RemotingHelpers
    Public NotInheritable Class CsvFormatter
        Public Shared Function Quotes(ByVal value As Object) As String
            Return Pelvera.Windows.Application.Text.StringFormat.Quotes(value)
        End Function
    End Class
End Namespace
