' The rest of AdvancedSearchRuleWizard.MetadataSettingsWizardPage: UpdateControls, which its option handlers call
' and no file holds, written from the page's own option handlers (the path panel follows the different-location
' option, the list-folder file format follows the list-folder option).
Namespace AdvancedSearchRuleWizard
Partial Public Class MetadataSettingsWizardPage

    Private Sub UpdateControls()
        Panel2.Enabled = DifferentLocationOption.Checked
        FileFormatOptionComboBox.Enabled = ListFolderLocationOption.Checked
    End Sub

End Class
End Namespace
