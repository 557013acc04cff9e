Option Strict On

''' <summary>
''' The installer's string table. Each member returns its own name (placeholder, see BUILD.md).
''' </summary>
Friend NotInheritable Class ResourceStrings
    Private Sub New()
    End Sub

    Friend Shared Function DescriptionLabelName() As String
        Return NameOf(DescriptionLabelName)
    End Function
    Friend Shared Function DescriptionLabelTextKey() As String
        Return NameOf(DescriptionLabelTextKey)
    End Function
    Friend Shared Function DetailLabelName() As String
        Return NameOf(DetailLabelName)
    End Function
    Friend Shared Function DetailLabelText() As String
        Return NameOf(DetailLabelText)
    End Function
    Friend Shared Function HeaderLabelName() As String
        Return NameOf(HeaderLabelName)
    End Function
    Friend Shared Function HeaderLabelText() As String
        Return NameOf(HeaderLabelText)
    End Function
    Friend Shared Function HighlightLabelFontName() As String
        Return NameOf(HighlightLabelFontName)
    End Function
    Friend Shared Function HighlightLabelName() As String
        Return NameOf(HighlightLabelName)
    End Function
    Friend Shared Function HighlightLabelText() As String
        Return NameOf(HighlightLabelText)
    End Function
    Friend Shared Function PageHeading() As String
        Return NameOf(PageHeading)
    End Function
    Friend Shared Function PageName() As String
        Return NameOf(PageName)
    End Function
    Friend Shared Function PageSubHeading() As String
        Return NameOf(PageSubHeading)
    End Function
    Friend Shared Function WarningLabelFontName() As String
        Return NameOf(WarningLabelFontName)
    End Function
    Friend Shared Function WarningLabelName() As String
        Return NameOf(WarningLabelName)
    End Function
    Friend Shared Function WarningLabelText() As String
        Return NameOf(WarningLabelText)
    End Function
End Class
