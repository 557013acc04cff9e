' The macro builder's members under the names that the list exporter's wizard pages (015) call: the
' same file-name switch, column captions, brace style, banner and result.
Namespace Pelvera.Windows.Application.UI
Partial Public NotInheritable Class MacroBuilderDialog

    Public Property SupportsFileNameMacros() As Boolean
        Get
            Return IsFile
        End Get
        Set(ByVal value As Boolean)
            IsFile = value
        End Set
    End Property

    Public Sub SetTemplateFieldLabels(ByVal macroTitle As String, ByVal valueTitle As String)
        SetMacroHeaderTitle(macroTitle, valueTitle)
    End Sub

    Public Sub SetMacroFieldParenthesis(ByVal parenthesis As MacroFieldParenthesis)
        MacroBraceStyle = parenthesis
    End Sub

    Public Function GetMacroString() As String
        Return Result
    End Function

    ' The folder page's names (015 App.Export.Forms.ExportFolderSettingsPage).

    ''' <summary>Whether the banner above the fields shows (the text given to the constructor).</summary>
    Public Property IncludeHeader() As Boolean
        Get
            Return BannerLabel.Visible
        End Get
        Set(ByVal value As Boolean)
            BannerLabel.Visible = value
        End Set
    End Property

    ''' <summary>Encloses each inserted field in the delimiters: a curly pair is the FlowerBraces style.</summary>
    Public Sub AddHyphenBeforeMacroValue(ByVal openingDelimiter As FieldDelimiter, ByVal closingDelimiter As FieldDelimiter)
        If openingDelimiter = FieldDelimiter.OpeningCurly AndAlso closingDelimiter = FieldDelimiter.ClosingCurly Then
            MacroBraceStyle = MacroFieldParenthesis.FlowerBraces
        End If
    End Sub

    ''' <summary>The brace style (MacroBraceStyle); None keeps the delimiters given by AddHyphenBeforeMacroValue.</summary>
    Public Property DisplayFieldParanthesis() As MacroFieldParenthesis
        Get
            Return MacroBraceStyle
        End Get
        Set(ByVal value As MacroFieldParenthesis)
            If value <> MacroFieldParenthesis.None Then MacroBraceStyle = value
        End Set
    End Property

    ''' <summary>The value the result takes while it is empty.</summary>
    Public WriteOnly Property DefaultMacroValue() As String
        Set(ByVal value As String)
            If String.IsNullOrEmpty(Result) Then Result = value
        End Set
    End Property

    Public Function GetFullMacroText() As String
        Return Result
    End Function

    ' The file options page's names (015 App.Export.Forms.FileOptionsPage).

    ''' <summary>The result is a file name built from macros (IsFile).</summary>
    Public Property MacroOnly() As Boolean
        Get
            Return IsFile
        End Get
        Set(ByVal value As Boolean)
            IsFile = value
        End Set
    End Property

    ''' <summary>The delimiters each inserted field is enclosed in: the brace style of that pair.</summary>
    Public Sub SetFieldLabel(ByVal openingDelimiter As String, ByVal closingDelimiter As String)
        Select Case openingDelimiter & closingDelimiter
            Case "{}" : MacroBraceStyle = MacroFieldParenthesis.FlowerBraces
            Case "[]" : MacroBraceStyle = MacroFieldParenthesis.SquareBrackets
            Case "<>" : MacroBraceStyle = MacroFieldParenthesis.AngleParenthesis
        End Select
    End Sub

    Public Property AllowedFields() As MacroFieldParenthesis
        Get
            Return MacroBraceStyle
        End Get
        Set(ByVal value As MacroFieldParenthesis)
            MacroBraceStyle = value
        End Set
    End Property

    ''' <summary>Characters the result may not hold: typing one of them is refused.</summary>
    Public Property IllegalCharacters() As String = String.Empty

    Private Sub RefuseIllegalCharacter(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ResultTextBox.KeyPress
        If Not String.IsNullOrEmpty(IllegalCharacters) AndAlso IllegalCharacters.IndexOf(e.KeyChar) >= 0 Then e.Handled = True
    End Sub

    Public Function CurrentText() As String
        Return Result
    End Function

    ' The version options page's names (015 App.Export.Forms.VersionOptionsPage).

    Public Sub SetParenthesis(ByVal parenthesis As MacroFieldParenthesis)
        MacroBraceStyle = parenthesis
    End Sub

    ''' <summary>Whether the given macros can be picked and inserted (the macro list).</summary>
    Public Sub EnableInternalMacros(ByVal enable As Boolean)
        MacrotionaryView.Enabled = enable
    End Sub

    ''' <summary>An example of the result under its caption, shown in the dialog's note.</summary>
    Public Sub SetExampleText(ByVal exampleText As String, ByVal caption As String)
        Note = caption & " " & exampleText
    End Sub

    ''' <summary>The help topic of the dialog (nothing reads it).</summary>
    Public Property HelpLink As String

    Public Sub SetHelpLink(ByVal link As String)
        HelpLink = link
    End Sub

    Public Function GetMacroText() As String
        Return Result
    End Function

End Class
End Namespace
