' Helpers that 039's ActivityLogExport.RuleEditorForm calls by names no file holds: the value quoting of its condition
' text, which is 017's StringFormat.Quotes (the same hashed name stands for it in 010's ListValueSplitter.CsvFormatter),
' and the name of the task whose rules it edits (PF7lmZ; TaskFolderService sets that name through SetTaskName).
Imports System.Runtime.CompilerServices

Namespace RemotingHelpers
    Public NotInheritable Class CsvFormatter
        Public Shared Function Quotes(ByVal value As Object) As String
            Return Pelvera.Windows.Application.Text.StringFormat.Quotes(value)
        End Function
    End Class
End Namespace

Public Module TaskBaseNames
    <Extension()>
    Public Function PF7lmZ(ByVal task As Pelvera.XPlica.TaskBase) As String
        Return task.TaskName
    End Function
End Module
