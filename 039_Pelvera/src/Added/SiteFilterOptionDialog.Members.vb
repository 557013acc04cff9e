' What the site options dialog (SiteFilterOptionDialog) reads and no file declares: its process name and message texts
' are hidden class constants and string-table members, so they are placeholders (each its own name).

Namespace Pelvera.XPlica.UIManagement

    Partial Class SiteFilterOptionDialog

        Private Const GETWEBTEMPLATES_TASK_SC_CREATION As String = "GETWEBTEMPLATES_TASK_SC_CREATION"

        Private ReadOnly rm As New DialogResourceStrings()

        ''' <summary>The dialog's string table (placeholders: each text is its own name).</summary>
        Private NotInheritable Class DialogResourceStrings
            Public Function GetStringSIR(ByVal name As String) As String
                Return name
            End Function
        End Class

    End Class

    ''' <summary>Status texts (placeholders: each text is its own name).</summary>
    Friend NotInheritable Class UIMessageConstants
        Public Const CONNECTION_INPROGRESS_TARGET As String = "CONNECTION_INPROGRESS_TARGET"
    End Class

End Namespace
