' What the version options page (App/Export/Forms/VersionOptionsPage) reads and no file holds: its texts (App.Resources
' and Resources_ConstructedStrings: missing string-table members, each returns its own name), the characters its
' masks may hold besides a path's (Pelvera.SPListX.UIManagement.Controls.Constants), its version parser (the
' file options page's, Utilities.VersionParser) and the update of the per-version options on each option change.
Namespace App.Resources

    ''' <summary>The version options page's texts (App.Resources.*).</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module VersionOptionsText
        Public ReadOnly Property ActionsPageHelpLink As String = NameOf(ActionsPageHelpLink)
        Public ReadOnly Property DateErrorMsg As String = NameOf(DateErrorMsg)
        Public ReadOnly Property DateRangeForExpValidateFailError As String = NameOf(DateRangeForExpValidateFailError)
        Public ReadOnly Property DateRangeValidateFailError As String = NameOf(DateRangeValidateFailError)
        Public ReadOnly Property ExportDocumentsVersionHistorySettingsCaption As String = NameOf(ExportDocumentsVersionHistorySettingsCaption)
        Public ReadOnly Property FieldExampleCaption As String = NameOf(FieldExampleCaption)
        Public ReadOnly Property FieldExampleText As String = NameOf(FieldExampleText)
        Public ReadOnly Property FieldMacroName As String = NameOf(FieldMacroName)
        Public ReadOnly Property FileNameHelpLink As String = NameOf(FileNameHelpLink)
        Public ReadOnly Property FileNameMaskDialogCaption As String = NameOf(FileNameMaskDialogCaption)
        Public ReadOnly Property FileNameToken As String = NameOf(FileNameToken)
        Public ReadOnly Property FolderToken As String = NameOf(FolderToken)
        Public ReadOnly Property InternalMacroDescriptionText As String = NameOf(InternalMacroDescriptionText)
        Public ReadOnly Property InternalMacroText As String = NameOf(InternalMacroText)
        Public ReadOnly Property InternalMacroTextDefaultValueFormat As String = NameOf(InternalMacroTextDefaultValueFormat)
        Public ReadOnly Property InternalMacroTextDefaultValueFormatText As String = NameOf(InternalMacroTextDefaultValueFormatText)
        Public ReadOnly Property InternalMacroTextDesc As String = NameOf(InternalMacroTextDesc)
        Public ReadOnly Property InternalMacroTextFieldType As String = NameOf(InternalMacroTextFieldType)
        Public ReadOnly Property InternalMacroTextFieldTypeText As String = NameOf(InternalMacroTextFieldTypeText)
        Public ReadOnly Property InvalidTaskSettingsWarning As String = NameOf(InvalidTaskSettingsWarning)
        Public ReadOnly Property LatestVersionMaskError As String = NameOf(LatestVersionMaskError)
        Public ReadOnly Property LoadErrorCaption As String = NameOf(LoadErrorCaption)
        Public ReadOnly Property SaveErrorCaption As String = NameOf(SaveErrorCaption)
        Public ReadOnly Property ShowMacroError As String = NameOf(ShowMacroError)
        Public ReadOnly Property TaskSettingCaption As String = NameOf(TaskSettingCaption)
        Public ReadOnly Property ValidationCaption As String = NameOf(ValidationCaption)
        Public ReadOnly Property ValidationError As String = NameOf(ValidationError)
        Public ReadOnly Property VersionFileMaskError As String = NameOf(VersionFileMaskError)
        Public ReadOnly Property VersionFileSystemError As String = NameOf(VersionFileSystemError) & " {0}"
        Public ReadOnly Property VersionFolderMaskError As String = NameOf(VersionFolderMaskError)
        Public ReadOnly Property VersionFolderMaskFileSystemError As String = NameOf(VersionFolderMaskFileSystemError)
        Public ReadOnly Property VersionRangeErrorMsg As String = NameOf(VersionRangeErrorMsg)
    End Module

End Namespace

Namespace App.Export.Forms

    Friend NotInheritable Class Resources_ConstructedStrings
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property VersionSettingsHeader As String = NameOf(VersionSettingsHeader)
    End Class

    Partial Public Class VersionOptionsPage

        ''' <summary>
        ''' Called on each change of the version options, before initializeControls enables the panels by them: a
        ''' version choice other than the latest exports each version to a folder or a file, so when neither is
        ''' chosen the folder is (the designer's choice), and an empty mask box gets the mask Load gives it.
        ''' </summary>
        Private Sub initializeExportOptions()
            If LatestVersionOption.Checked Then
                If String.IsNullOrEmpty(LatestVersionFolderNameTextBox.Text.Trim()) Then LatestVersionFolderNameTextBox.Text = "{Folder}"
                Return
            End If
            If Not ExportVersionFolderRadioButton.Checked AndAlso Not ExportVersionFileRadioButton.Checked Then
                ExportVersionFolderRadioButton.Checked = True
            End If
            If String.IsNullOrEmpty(VersionFolderNameTextBox.Text.Trim()) Then VersionFolderNameTextBox.Text = "{Folder}"
            If String.IsNullOrEmpty(VersionFileNameMaskTextBox.Text.Trim()) Then VersionFileNameMaskTextBox.Text = "{OriginalFileName}"
        End Sub

    End Class

End Namespace

Namespace Pelvera.SPListX.UIManagement.Controls

    ''' <summary>The characters the version masks may hold though a path can't (removed before the path check).</summary>
    Friend NotInheritable Class Constants
        Private Sub New()
        End Sub
        Public Const FORWARDSLASH As String = "/"
        Public Const COLON As String = ":"
        Public Const STAR As String = "*"
        Public Const QUOTE As String = """"
    End Class

End Namespace

Namespace RemoteSiteModel

    ''' <summary>The version page's version parser: the file options page's (Utilities.VersionParser).</summary>
    Friend NotInheritable Class VersionParser
        Private Sub New()
        End Sub
        Public Shared Function FromFullVersion(ByVal versionText As String) As System.Version
            Return Global.Utilities.VersionParser.ConvertStringToVersion(versionText)
        End Function
    End Class

End Namespace
