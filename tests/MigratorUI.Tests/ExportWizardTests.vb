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

    ' Job 6: the collect requests' credential prompt stores the profile the user enters (part 016's profile store).
    <Fact>
    Public Sub CredentialPromptOkStoresTheEnteredProfile()
        Dim profile As String = "t39-prompt-" & Guid.NewGuid().ToString("N")
        Try
            Using dialog As New CollectRequests.CredentialDialog()
                dialog.ShowCredentialPrompt("Migrator", "1.0", "http://127.0.0.1/sites/a", String.Empty)
                dialog.Show()
                Find(Of ComboBox)(dialog, "ProfileList").Text = profile
                Find(Of TextBox)(dialog, "PasswordTextBox").Text = "secret"
                Find(Of Button)(dialog, "OKButton").PerformClick()
                Assert.Equal(DialogResult.OK, dialog.DialogResult)
                Assert.Equal(profile, dialog.UserName)
            End Using
            Assert.True(Pelvera.DMS.ProfileManagerBase.IsProfileExists(profile))
        Finally
            Pelvera.DMS.ProfileManagerBase.RemoveProfile(profile)
        End Try
    End Sub

    <Fact>
    Public Sub SharePointViewsPageSavesTheSelectedViewsOneALine()
        Dim settings As New TaskSettings()
        Using page As New ExportWizard.SharePointViewsPage("SharePointViews", settings)
            page.Load()
            Find(Of RadioButton)(page, "RadioValueSelected_1292").Checked = True
            Dim views As TextBox = Find(Of TextBox)(page, "TxtSelectedView_9128")
            ' The box shows its prompt until the first change clears it (as focusing it does).
            views.Text = String.Empty
            views.Text = "All Items" & vbCrLf & "Open Tasks"
            page.Save()
        End Using

        Assert.Equal(ExportSharePointViewsOptions.ExportSelected, settings.Metadata.ExportSharePointViews)
        Assert.Equal(New String() {"All Items", "Open Tasks"}, settings.Metadata.Views.ToArray())
    End Sub

    <Fact>
    Public Sub BulkExportVersionPageSavesTheLastMajorVersionThroughThePageInterface()
        Dim settings As New TaskSettings()
        Using page As New ExportWizard.BulkExportVersionPage("BulkExportVersion", settings)
            Dim wizardPage As Wizard.IWizardPage = page
            wizardPage.Load()
            Find(Of RadioButton)(page, ExportWizard.Strings2.GetThirdVersionRadioName()).Checked = True
            wizardPage.Save()
        End Using

        Assert.Equal(BulkExportVersionOption.BulkExportVersion.LastMajor, settings.BulkExportVersion.option)
    End Sub

End Class
