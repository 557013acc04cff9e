Namespace Pelvera.Windows.Application
    ''' <summary>
    ''' String table BaseStringResources: the first commit calls it but does not hold it. Each
    ''' member is a placeholder that returns its own name.
    ''' </summary>
    Public NotInheritable Class BaseStringResources

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property AngleBracketHtmlEscape() As String
            Get
                Return NameOf(AngleBracketHtmlEscape)
            End Get
        End Property

        Public Shared ReadOnly Property ClosingAngleBracket() As String
            Get
                Return NameOf(ClosingAngleBracket)
            End Get
        End Property

        Public Shared ReadOnly Property InvertedAngleBracketHTMLEscape() As String
            Get
                Return NameOf(InvertedAngleBracketHTMLEscape)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningAngleBracket() As String
            Get
                Return NameOf(OpeningAngleBracket)
            End Get
        End Property
    End Class
End Namespace
