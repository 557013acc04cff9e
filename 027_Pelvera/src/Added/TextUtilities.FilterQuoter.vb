Namespace TextUtilities

    ''' <summary>
    ''' A value in single quotes, inner quotes doubled, for DataTable filters and status texts: 017's
    ''' Pelvera.Windows.Application.Text.StringFormat.Quotes under the other version's names. Partial, so the other
    ''' folders' callers add the names they use beside.
    ''' </summary>
    Partial Public NotInheritable Class FilterQuoter
        Private Sub New()
        End Sub

        Public Shared Function Quotes(ByVal value As Object) As String
            Return Pelvera.Windows.Application.Text.StringFormat.Quotes(value)
        End Function
    End Class
End Namespace
