' What the migration item page (App\Export\Ui\MigrationItemPage) calls and no file holds, written from its calls:
' - its navigator context (ReferenceSelection.ExportWizardContext): whether the task moves several lists, and the
'   node picked in the site tree (032's SPTreeNode, WSSTreeNode by the page);
' - the tooltip its designer sets (a page base member of its version, as 027's and 015's pages declare it);
' - DisplayMessage (a warning about a control, which then takes the focus) and the message box title
'   (GlobalInstances: the product name of the application's error log writer);
' - the macro field editor under its WizardFramework name: 027's WizardViews.FieldEditorDialog (017's MacroBuilderDialog),
'   the preset fields being its macros and their header titles;
' - the check of its folder name template: the task manager's file name check (ControlHost.CredentialParser);
' - the task's library name for the editor's preview: the last segment of the source address (empty for a site's
'   root).
Imports System.Runtime.CompilerServices

Namespace ReferenceSelection

    Partial Public Interface ExportWizardContext
        ReadOnly Property IsMultipleLists() As Boolean
        ReadOnly Property SelectedNode() As WSSTreeNode
    End Interface

End Namespace

Namespace App.Export.Ui

    Partial Class MigrationItemPage

        Public Property ToolTipText As String

        Public Property FinishButtonKey As String

        Private Sub DisplayMessage(ByVal control As Control, ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
            MessageBox.Show(Me, text, caption, buttons, icon)
            control.Focus()
        End Sub

    End Class

    Friend NotInheritable Class GlobalInstances

        Private Sub New()
        End Sub

        Public Shared Function GetMessageBoxTitle() As String
            Return ApplicationServices.AppHost.GetInstance().ProductName
        End Function

    End Class

    Public Module MigrationItemNames

        <Extension()>
        Public Function GetLibraryName(ByVal task As Pelvera.XPlica.Exporting.Model.TaskSettings) As String
            Dim address As Uri = Nothing
            If Not Uri.TryCreate(task.SourceSite.URL, UriKind.Absolute, address) Then Return String.Empty
            Return address.Segments(address.Segments.Length - 1).Trim("/"c)
        End Function

    End Module

End Namespace

Namespace ControlHost

    Partial Public NotInheritable Class CredentialParser

        ''' <summary>The page's check of its folder name template (the tags taken out): the task manager's file name
        ''' check, as the publish wizard's item options page checks its alternate file name (ItemOptionsPage.vb:228).</summary>
        Public Shared Function CheckFileNameLength(ByVal fileName As String) As Boolean
            Return Pelvera.XPlica.TaskManagerBase.IsValidFileName(fileName)
        End Function

    End Class

End Namespace

Namespace WizardFramework

    Public Class FieldEditorDialog
        Inherits WizardViews.FieldEditorDialog

        Public Sub New(ByVal title As String, ByVal text As String, ByVal fields As Dictionary(Of String, String))
            MyBase.New(title, text, fields)
        End Sub

        Public Sub EnablePresets(ByVal enable As Boolean)
            EnableMacroFields(enable)
        End Sub

        Public Sub SetPresetText(ByVal presetTitle As String, ByVal exampleTitle As String)
            AppendRadioButtonText(presetTitle, exampleTitle)
        End Sub

        Public Sub SetFieldParenthesis(ByVal parenthesis As Pelvera.Windows.Application.UI.MacroFieldParenthesis)
            ShowAllowEnterBlankMacroOptions(parenthesis)
        End Sub

        Public Function GetFormattedText() As String
            Return SelectedText()
        End Function

    End Class

End Namespace

Namespace ReferenceSelection

    ''' <summary>The reference column templates' manager that the settings dialog opens: the mapping templates window,
    ''' which this version's pages open for the reference templates (ExportWizard\ItemOptionsPage.vb:382).</summary>
    Friend Class CharacterMappingTemplateForm
        Inherits ActivityLogExport.MappingSettingsForm

        Public Sub New()
            MyBase.New(True)
        End Sub

    End Class

End Namespace
