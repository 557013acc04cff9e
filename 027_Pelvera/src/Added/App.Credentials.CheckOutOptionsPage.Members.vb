' What the other version's check-out options page (App/Credentials/CheckOutOptionsPage) calls and no file holds, joined
' as its built twin ExistingFileSettingsPage reads the same settings of the wizard context (its ProfileData):
' - WizardContext.GetCheckOutSettings() = ProfileData; IsReadOnly = IsLocked; DocumentWithMacro.GetSourceType = the
'   action the document was opened for (where the twin compares ActionName, the page compares the source type and
'   then sets the existing-file option the twin sets: overwrite), GetFileName = the document's file name;
' - CheckOutSettings: ReplaceExistingFile = ExistingFileSettings overwrite (else keep), SuppressPrompt =
'   IgnoreCheckedOutFiles (the twin's automatic check-out box is its inverse, as this page's prompt box is), the
'   checked-out options under the page's names (CheckedOutBySameUser = the object's configured account, NotChange =
'   skip, SelectAnotherUser = the owning directory account), SelectAnothervalue = overwrite;
' - WizardViews.FieldEditorDialog: 017's macro field editor (MacroBuilderDialog: the same constructor – title, text, fields)
'   under the names the page calls; MacroFieldParenthesis.SquaredOpenCloseMacroFieldParenthesis = SquareBrackets (017);
' - the page's SetPageChanged (SetDirty), LogManager.GetInstance (the error log).
Namespace SourceModels

    Partial Public Class WizardContext
        Public Function GetCheckOutSettings() As CheckOutSettings
            Return ProfileData
        End Function

        Public Function IsReadOnly() As Boolean
            Return IsLocked
        End Function
    End Class

    Partial Public Class CheckOutSettings
        Public Function GetReplaceExistingFile() As Boolean
            Return ExistingFileSettings = ExistingFileSettingsOptions.OverwriteExisting
        End Function

        Public Sub SetReplaceExistingFile(ByVal value As Boolean)
            ExistingFileSettings = If(value, ExistingFileSettingsOptions.OverwriteExisting, ExistingFileSettingsOptions.DoNotOverwriteExisting)
        End Sub

        Public Sub SetExistingFileOption(ByVal value As ExistingFileSettingsOptions)
            ExistingFileSettings = value
        End Sub

        Public Function GetCheckedOutUserOption() As CheckedOutUserOptions
            Return CheckedOutUserOption
        End Function

        Public Sub SetCheckedOutUserOption(ByVal value As CheckedOutUserOptions)
            CheckedOutUserOption = value
        End Sub

        Public Function GetSuppressPrompt() As Boolean
            Return IgnoreCheckedOutFiles
        End Function

        Public Sub SetSuppressPrompt(ByVal value As Boolean)
            IgnoreCheckedOutFiles = value
        End Sub
    End Class

End Namespace

Namespace ApplicationHost

    Partial Public Class DocumentWithMacro
        ''' <summary>The file the document stands for (empty when it has none).</summary>
        Public Property FileName() As String = String.Empty

        Public Function GetFileName() As String
            Return FileName
        End Function

        Public Function GetSourceType() As String
            Return ActionName
        End Function
    End Class

End Namespace

Namespace WizardViews

    ''' <summary>The macro field editor: 017's MacroBuilderDialog under the names the other version's pages call.</summary>
    Public Class FieldEditorDialog
        Implements IDisposable

        Private ReadOnly _dialog As Pelvera.Windows.Application.UI.MacroBuilderDialog

        Public Sub New(ByVal title As String, ByVal text As String, ByVal fields As Dictionary(Of String, String))
            _dialog = New Pelvera.Windows.Application.UI.MacroBuilderDialog(title, text, fields)
        End Sub

        Public Property Text As String
            Get
                Return _dialog.Text
            End Get
            Set(value As String)
                _dialog.Text = value
            End Set
        End Property

        Public Sub EnableMacroFields(ByVal enable As Boolean)
            _dialog.EnableInternalMacros(enable)
        End Sub

        ''' <summary>The message shown when the text is left empty (the title is the dialog's own).</summary>
        Public Sub SpecifyErrorMsgAndTitle(ByVal message As String, ByVal title As String)
            _dialog.ResultEmptyValidateMessage = message
        End Sub

        ''' <summary>The style the fields are written in.</summary>
        Public Sub ShowAllowEnterBlankMacroOptions(ByVal parenthesis As Pelvera.Windows.Application.UI.MacroFieldParenthesis)
            _dialog.SetMacroFieldParenthesis(parenthesis)
        End Sub

        Public Function ShowDialog() As System.Windows.Forms.DialogResult
            Return _dialog.ShowDialog()
        End Function

        Public Function SelectedText() As String
            Return _dialog.Result
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _dialog.Dispose()
        End Sub
    End Class

End Namespace

Namespace LoggerProvider

    Partial Public NotInheritable Class LogManager
        Public Shared Function GetInstance() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
        End Function
    End Class

End Namespace

Namespace App.Credentials

    Partial Class CheckOutOptionsPage
        Private Sub SetPageChanged(ByVal changed As Boolean)
            SetDirty(changed)
        End Sub
    End Class

End Namespace
