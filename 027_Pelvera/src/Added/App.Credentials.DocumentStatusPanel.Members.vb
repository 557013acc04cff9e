' What the other version's document status panel (App/Credentials/DocumentStatusPanel) calls and no file holds, joined
' as its built twin DocumentStatusPage (the wizard's status page: a status choice and a macro text) does the same work:
' - WizardContext.Configuration() = the context's settings (ProfileData), which hold the document status the panel
'   chooses (DocumentStatusOptions Draft/Final; Final is the designer's default choice); IsGlobalAction = IsLocked (the
'   panel then shows the status read-only, as CheckOutOptionsPage does with IsReadOnly); GetExecutingUser() = the
'   account the task works under (GetCredentials: the twin offers the task site's user here), GetName = its user name;
' - DocumentWithMacro.GetTriggeredItem = the document's file (the item the action runs on);
' - WizardViews.FieldEditorDialog (017's MacroBuilderDialog) under the panel's names, as the twin sets the same dialog:
'   IsParentActivity = CanResultBeEmpty, AppendRadioButtonText = SetMacroHeaderTitle, AddContextMenuItemByFieldType =
'   the brace style (MacroFieldParenthesis.Parenthesis = FlowerBraces, the twin's), GetMacroText = Result;
' - GridPaintSuspender.LockWindow = the painting lock; the panel's _configSettings, SetModifiedFlag (SetDirty), HelpPage.
Namespace SourceModels

    Partial Public Class WizardContext
        Public Function Configuration() As CheckOutSettings
            Return ProfileData
        End Function

        Public Function IsGlobalAction() As Boolean
            Return IsLocked
        End Function

        Public Function GetExecutingUser() As ContextCredentials
            Return GetCredentials()
        End Function
    End Class

    Partial Public Class ContextCredentials
        Public Function GetName() As String
            Return _userName
        End Function
    End Class

    Partial Public Class CheckOutSettings
        Public Enum DocumentStatusOptions
            Final = 0
            Draft
        End Enum

        Private _documentStatus As DocumentStatusOptions = DocumentStatusOptions.Final

        Public Function GetDocumentStatus() As DocumentStatusOptions
            Return _documentStatus
        End Function

        Public Sub SetDocumentStatus(ByVal value As DocumentStatusOptions)
            _documentStatus = value
        End Sub
    End Class

End Namespace

Namespace ApplicationHost

    Partial Public Class DocumentWithMacro
        Public Function GetTriggeredItem() As String
            Return FileName
        End Function
    End Class

    Partial Public NotInheritable Class GridPaintSuspender
        ''' <summary>Locks painting of a window; IntPtr.Zero ends the lock.</summary>
        Public Shared Sub LockWindow(ByVal handle As IntPtr)
            SetThreadExecutionStateEx(handle)
        End Sub
    End Class

End Namespace

Namespace WizardViews

    Partial Public Class FieldEditorDialog
        Public Sub IsParentActivity(ByVal value As Boolean)
            _dialog.CanResultBeEmpty = value
        End Sub

        Public Sub AppendRadioButtonText(ByVal macroTitle As String, ByVal valueTitle As String)
            _dialog.SetMacroHeaderTitle(macroTitle, valueTitle)
        End Sub

        Public Sub AddContextMenuItemByFieldType(ByVal parenthesis As Pelvera.Windows.Application.UI.MacroFieldParenthesis)
            _dialog.MacroBraceStyle = parenthesis
        End Sub

        Public Function GetMacroText() As String
            Return _dialog.Result
        End Function
    End Class

End Namespace

Namespace App.Credentials

    Partial Class DocumentStatusPanel
        Private _configSettings As SourceModels.CheckOutSettings

        ''' <summary>The help page of the panel (set by its designer).</summary>
        Public Property HelpPage As String

        Private Sub SetModifiedFlag(ByVal changed As Boolean)
            SetDirty(changed)
        End Sub
    End Class

End Namespace
