Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model

' The export wizard pages of the migrator UI (039's App\Export\Ui, ExportWizard, …): each page loads its options from
' the task's settings and saves the user's choice back into them, as the wizard does when it leaves the page.
Public Class ExportWizardTests

    Private Shared Function Find(Of TControl As Control)(ByVal owner As Control, ByVal name As String) As TControl
        Return DirectCast(owner.Controls.Find(name, True)(0), TControl)
    End Function

    <Fact>
    Public Sub FolderImportPageSavesStructureOnlyAndLoadsItBack()
        Dim settings As New TaskSettings()
        Using page As New App.Export.Ui.FolderImportOptionsPage("FolderImportOptions", settings)
            page.Load()
            Assert.True(Find(Of RadioButton)(page, App.Export.Ui.ResourceStrings.FolderStructureRadioName).Checked)
            Find(Of RadioButton)(page, App.Export.Ui.ResourceStrings.StructureOnlyRadioName).Checked = True
            Find(Of CheckBox)(page, App.Export.Ui.ResourceStrings.CreateUnavailableFoldersCheckBoxName).Checked = True
            page.Save()
        End Using

        Assert.True(settings.FolderOptions.ImportFolderStructureOnly)
        Assert.True(settings.FolderOptions.ImportWithFolderStructure)
        Assert.False(settings.FolderOptions.ImportTopLevelOnly)
        Assert.True(settings.FolderOptions.CreateUnavailableFolders)

        Using page As New App.Export.Ui.FolderImportOptionsPage("FolderImportOptions", settings)
            page.Load()
            Assert.True(Find(Of RadioButton)(page, App.Export.Ui.ResourceStrings.StructureOnlyRadioName).Checked)
        End Using
    End Sub

End Class
