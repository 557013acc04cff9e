Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model

' The export wizard pages of the migrator UI (039's App\Export\Ui, ExportWizard, …): each page loads its options from
' the task's settings and saves the user's choice back into them, as the wizard does when it leaves the page.
Public Class ExportWizardTests

    ' The pages log a failure through the application's error log writer, which the program's start creates.
    Public Sub New()
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = IO.Path.GetTempPath()
    End Sub

    Private Shared Function Find(Of TControl As Control)(ByVal owner As Control, ByVal name As String) As TControl
        Return DirectCast(owner.Controls.Find(name, True)(0), TControl)
    End Function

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

    ' Job 6: the export wizard's credentials page stores a typed account for the source site as a profile.
    <Fact>
    Public Sub CredentialsPageStoresTheSourceAccountAndSavesFormsSignIn()
        Dim settings As New TaskSettings()
        Dim profile As String = "t39-source-" & Guid.NewGuid().ToString("N")
        Try
            Using page As New ExportWizard.CredentialsPage("Credentials", settings)
                page.Load()
                Find(Of ComboBox)(page, ExportWizard.Strings2.fhc()).SelectedIndex = 1
                Find(Of ComboBox)(page, ExportWizard.Strings2.fhf()).Text = profile
                Find(Of TextBox)(page, ExportWizard.Strings2.grf()).Text = "secret"
                page.Save()
            End Using

            Assert.Equal(Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.FormsAuthentication, settings.SourceSite.AuthenticationMode)
            Assert.Equal(profile, settings.SourceSite.UserContextName)
            Assert.True(settings.SourceSite.SaveCredential)
            Assert.False(settings.SourceSite.UseCurrentlyLoggedOnUser)
            Assert.True(Pelvera.DMS.ProfileManagerBase.IsProfileExists(profile))
        Finally
            Pelvera.DMS.ProfileManagerBase.RemoveProfile(profile)
        End Try
    End Sub

    <Fact>
    Public Sub PermissionsPageSavesTheCustomizedPermissionChoices()
        Dim settings As New TaskSettings()
        Using page As New ExportWizard.PermissionsPage("Permissions", settings, True)
            page.Load()
            Find(Of RadioButton)(page, "rdoCustomPermissions").Checked = True
            Find(Of CheckBox)(page, "chkAddMembership").Checked = True
            Find(Of RadioButton)(page, "rdoSkip").Checked = True
            Find(Of CheckBox)(page, "chkMigrateGlobalGroup").Checked = False
            Find(Of RadioButton)(page, "rdoBreakInheritThenAssignPermissions").Checked = True
            page.Save()
        End Using

        Dim permissions As SPPermissionSettings = settings.PermissionSettings
        Assert.Equal(SPPermissionSettings.PermissionOption.Migrate, permissions.option)
        Assert.Equal(SPPermissionSettings.PermissionOption.Migrate, permissions.migrateRoles)
        Assert.Equal(SPPermissionSettings.updateObjectsOption.Update, permissions.migrateRolesIfAvailable)
        Assert.Equal(SPPermissionSettings.PermissionOption.DoNotMigrate, permissions.migrateUserAndUserGroups)
        Assert.Equal(SPPermissionSettings.ListInheritanceOption.BreakInheritance, permissions.migratePermissionsRegardLessOfInheritance)
    End Sub

    ' Job 6: the export pages' credential step stores a typed account for the source site as a profile.
    <Fact>
    Public Sub SiteCredentialsPageSavesAStoredProfileForTheSourceAndTheCurrentUserForTheDestination()
        Dim settings As New TaskSettings()
        settings.SourceSite.UserContextType = SiteCredentialType.UseCurrentContext
        settings.DestinationSite.UserContextType = SiteCredentialType.UseCurrentContext
        Dim profile As String = "t39-export-" & Guid.NewGuid().ToString("N")
        Try
            Using page As New App.Export.Ui.SiteCredentialsPage("SiteCredentials", settings)
                page.Load()
                Find(Of RadioButton)(page, App.Export.Ui.ResourceStrings.byf).Checked = True
                Find(Of ComboBox)(page, App.Export.Ui.ResourceStrings.bye).Text = profile
                Find(Of TextBox)(page, App.Export.Ui.ResourceStrings.bxz).Text = "secret"
                Find(Of RadioButton)(page, App.Export.Ui.ResourceStrings.bxt).Checked = True
                page.Save()
            End Using

            Assert.Equal(SiteCredentialType.UseStoredProfile, settings.SourceSite.UserContextType)
            Assert.Equal(profile, settings.SourceSite.UserContextName)
            Assert.Equal(SiteCredentialType.UseCurrentContext, settings.DestinationSite.UserContextType)
            Assert.True(Pelvera.DMS.ProfileManagerBase.IsProfileExists(profile))
        Finally
            Pelvera.DMS.ProfileManagerBase.RemoveProfile(profile)
        End Try
    End Sub

    ' Job 5: the migration rules page turns the item level's conditions on and keeps the task's item rules.
    <Fact>
    Public Sub MigrationRulesPageAppliesTheItemRulesWhenTheConditionalOptionIsChosen()
        Dim settings As New TaskSettings()
        settings.TaskName = "RulesTask"
        settings.ItemMetadataRules.Add(New MigrationRules("Title equals A", "Title|Eq|A"))
        Using page As New ExportWizard.MigrationRulesPage("MigrationRules", settings)
            page.Load()
            Assert.False(settings.ItemRuleSettings.ApplyMigrationCondition)
            Find(Of RadioButton)(page, ExportWizard.Strings2.ggd).Checked = True
            page.Save()
        End Using

        Assert.True(settings.ItemRuleSettings.ApplyMigrationCondition)
        Assert.Equal("Title equals A", Assert.Single(settings.ItemMetadataRules).DisplayRule)
    End Sub

    ' Job 5: a level switched from conditional back to copy-everything saves its conditions off.
    <Fact>
    Public Sub MigrationRulesPageTurnsTheItemConditionsOffWhenCopyEverythingIsChosen()
        Dim settings As New TaskSettings()
        settings.TaskName = "RulesTask"
        settings.ItemRuleSettings.ApplyMigrationCondition = True
        settings.ItemMetadataRules.Add(New MigrationRules("Title equals A", "Title|Eq|A"))
        Using page As New ExportWizard.MigrationRulesPage("MigrationRules", settings)
            page.Load()
            Find(Of RadioButton)(page, ExportWizard.Strings2.ggf).Checked = True
            page.Save()
        End Using

        Assert.False(settings.ItemRuleSettings.ApplyMigrationCondition)
        Assert.Empty(settings.ItemMetadataRules)
    End Sub

    ' Job 5: the version page keeps a stored version count when the wizard saves it without validating (going back).
    <Fact>
    Public Sub ExportVersionPageKeepsTheStoredVersionCountWhenSavedWithoutValidating()
        Dim settings As New TaskSettings()
        settings.FileOptions.VersionType = FileOptions.ExportVersionType.NVersion
        settings.FileOptions.VersionNRange = 5
        Using page As New ExportWizard.ExportVersionPage("ExportVersion", settings)
            page.Load()
            page.Save()
        End Using

        Assert.Equal(FileOptions.ExportVersionType.NVersion, settings.FileOptions.VersionType)
        Assert.Equal(5, settings.FileOptions.VersionNRange)
    End Sub

    ' Job 5: the site filter dialog changes the task's site rules only when OK's check passes; an open row without an
    ' operator is refused (its message is answered here) and the stored rules stay as they were.
    <Fact>
    Public Sub SiteFilterDialogKeepsTheSiteRulesWhenOkRefusesTheOpenRow()
        Dim rules As New Pelvera.TorbeNo.Exporting.Model.RulePair()
        rules.WebMetadataRules.Add(New MigrationRules("Title equals A", "Title|Eq|A"))
        Dim messages As Integer = 0
        Dim messageTimer As New Timer With {.Interval = 200}
        AddHandler messageTimer.Tick, Sub()
                                          Dim box As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                          If box Is Nothing Then Return
                                          messages += 1
                                          box.Controls.OfType(Of Button)().First().PerformClick()
                                      End Sub
        Using dialog As New Pelvera.XPlica.UIManagement.SiteFilterConditions(rules)
            dialog.Show()
            DirectCast(dialog.ControlPanel.Controls(dialog.ControlPanel.Controls.Count - 6), ComboBox).SelectedIndex = 0
            messageTimer.Start()
            dialog.OK_Button.PerformClick()
            messageTimer.Stop()
        End Using

        Assert.Equal(1, messages)
        Assert.Equal("Title equals A", Assert.Single(rules.WebMetadataRules).DisplayRule)
        Assert.False(rules.WebRuleSettings.ApplyMigrationCondition)
    End Sub

    ' Job 6: the publish wizard's source site page shows a task's stored sign-in: its authentication and the stored
    ' profile, with the password masked.
    <Fact>
    Public Sub SourceSitePageShowsTheTasksStoredProfileMaskedWithItsAuthentication()
        Dim settings As New TaskSettings()
        Dim profile As String = "t39-publish-" & Guid.NewGuid().ToString("N")
        settings.SourceSite.URL = "http://localhost/sites/source"
        settings.SourceSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.NtlmOrKerberos
        settings.SourceSite.AuthenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Kerberos
        settings.SourceSite.UseCurrentlyLoggedOnUser = False
        settings.SourceSite.UserContextName = profile
        Try
            AppHost.CredentialStore.AddCredential(profile, "secret")
            Using page As New ExportWizard.SourceSitePage("SourceSite", settings)
                page.Load()
                Assert.Equal(1, Find(Of ComboBox)(page, ExportWizard.Strings2.GetAuthenticationModeBoxName()).SelectedIndex)
                Assert.Equal(profile, Find(Of ComboBox)(page, ExportWizard.Strings2.GetProfileComboName()).Text)
                Assert.Equal(ExportWizard.Strings2.GetSavedPasswordMask(), Find(Of TextBox)(page, ExportWizard.Strings2.GetPasswordBoxName()).Text)
            End Using
        Finally
            Pelvera.DMS.ProfileManagerBase.RemoveProfile(profile)
        End Try
    End Sub

    ' Job 6: the publish wizard's destination page shows a task that signs in through the identity manager (the
    ' PowerShell provider) as its fourth entry, with the signed-in Windows account.
    <Fact>
    Public Sub DestinationSitePageShowsTheIdentityManagerSignInAsTheCurrentAccount()
        Dim settings As New TaskSettings()
        settings.DestinationSite.URL = "http://localhost/sites/destination"
        settings.DestinationSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.PowerShell
        settings.DestinationSite.UseCurrentlyLoggedOnUser = True
        Using page As New ExportWizard.DestinationSitePage("DestinationSite", settings)
            page.Load()
            Assert.Equal(3, Find(Of ComboBox)(page, "FarmComboBox").SelectedIndex)
            Assert.Equal(Environment.UserDomainName & "\" & Environment.UserName, Find(Of ComboBox)(page, "UsernameTextBox").Text)
            Assert.Equal("http://localhost/sites/destination", Find(Of TextBox)(page, "MFAEndPointComboBox").Text)
        End Using
    End Sub

    ' Job 6: the App\Export\Ui destination page of a task whose destination signs in with the source's account shows
    ' the source's stored profile, its password masked.
    <Fact>
    Public Sub DestinationPageOfAnInheritedSignInShowsTheSourcesStoredProfile()
        Dim settings As New TaskSettings()
        Dim profile As String = "t39-inherited-" & Guid.NewGuid().ToString("N")
        settings.SourceSite.UserContextType = SiteCredentialType.UseStoredProfile
        settings.SourceSite.UserContextName = profile
        settings.DestinationSite.UserContextType = SiteCredentialType.UseInherited
        Try
            AppHost.CredentialStore.AddCredential(profile, "secret")
            Using page As New App.Export.Ui.DestinationSitePage("DestinationSite", settings)
                page.Load()
                Assert.True(Find(Of RadioButton)(page, "UserCredentialsRadioButton").Checked)
                Assert.Equal(profile, Find(Of ComboBox)(page, "UserNameComboBox").Text)
                Assert.Equal(App.Export.Ui.ResourceStrings.StoredPasswordMask(), Find(Of TextBox)(page, "PasswordTextBox").Text)
            End Using
        Finally
            Pelvera.DMS.ProfileManagerBase.RemoveProfile(profile)
        End Try
    End Sub

    ' Job 2: the publish wizard's SharePoint options page saves its Keep/Replace choices as the engine's conflict settings.
    <Fact>
    Public Sub SharePointOptionsPageSavesItsKeepAndReplaceChoicesAsTheEnginesConflictSettings()
        Dim settings As New TaskSettings()
        Using page As New ExportWizard.SharePointOptionsPage("SharePointOptions", settings)
            page.Load()
            page.WebPartsCheck.Checked = True
            page.KeepWebpartsRadio.Checked = True
            page.WorkflowsCheck.Checked = True
            page.WorkflowTypeThirdRadio.Checked = True
            page.ReplaceWorkflowsRadio.Checked = True
            page.ExportAlertsCheck.Checked = True
            page.AlertsKeepRadio.Checked = True
            page.Save()
        End Using

        Assert.Equal(WebParts.ExistingWebpartSettings.Retain, settings.Webparts.webPartAction)
        Assert.Equal(SPContentOptions.WorkflowSettings.Migrate, settings.SharePointContentOptions.WorkflowOption)
        Assert.Equal(SPContentOptions.WorkflowTypes.None, settings.SharePointContentOptions.WorkflowType)
        Assert.Equal(SPContentOptions.WorkflowsConflict.Replace, settings.SharePointContentOptions.ExistingWorkflows)
        Assert.Equal(SPContentOptions.AlertOptions.Migrate, settings.SharePointContentOptions.AlertOption)
        Assert.Equal(SPContentOptions.AlertsConflict.Merge, settings.SharePointContentOptions.ExistingAlerts)
    End Sub

    ' Job 2: the publish wizard's date page saves the task's date choices into the task's column mapping template, where
    ' the engine reads them.
    <Fact>
    Public Sub DateImportPageSavesTheDateChoicesIntoTheTasksMappingTemplate()
        Dim settings As New TaskSettings()
        settings.Lookup.ColumnMappingTemplate = "t39-dates-" & Guid.NewGuid().ToString("N")
        Try
            Using page As New ExportWizard.DateImportPage("Dates", settings)
                page.Navigator = New ExportTaskHost(settings)
                page.Load()
                page.FileCreatedCheck.Checked = True
                page.FolderModifiedCheck.Checked = False
                page.Save()
            End Using

            Dim template As Pelvera.XPlica.MappingSettings = Pelvera.XPlica.MappingSettings.CreateInstance(settings.Lookup.ColumnMappingTemplate, False)
            Assert.True(template.MetadataSettings.ImportFileCreatedDate)
            Assert.False(template.MetadataSettings.ImportFolderModifiedDate)
        Finally
            Pelvera.XPlica.MappingSettings.CreateInstance(settings.Lookup.ColumnMappingTemplate, False).DeleteTemplate(settings.Lookup.ColumnMappingTemplate, False)
        End Try
    End Sub

    ' The publish wizard's navigator as the pages see it (its own, App/ExportTasks ExportTaskView, is not built): the
    ' task's settings.
    Friend NotInheritable Class ExportTaskHost
        Implements Pelvera.Windows.Application.UI.INavigator, ActivityLogExport.IExportTaskHost

        Private settings As TaskSettings

        Public Sub New(ByVal settings As TaskSettings)
            Me.settings = settings
        End Sub

        Public Property TaskSettings() As TaskSettings Implements ActivityLogExport.IExportTaskHost.TaskSettings
            Get
                Return settings
            End Get
            Set(ByVal value As TaskSettings)
                settings = value
            End Set
        End Property
        Public ReadOnly Property SourceCredential() As System.Net.ICredentials Implements ActivityLogExport.IExportTaskHost.SourceCredential
        Public ReadOnly Property DestinationCredential() As System.Net.ICredentials Implements ActivityLogExport.IExportTaskHost.DestinationCredential
        Public Property HasXPlicaServices() As Boolean Implements ActivityLogExport.IExportTaskHost.HasXPlicaServices
        Public Property HasSourceXPlicaServices() As Boolean Implements ActivityLogExport.IExportTaskHost.HasSourceXPlicaServices
        Public Property SourceWeb() As Pelvera.SharePoint.Remoting.SPWeb Implements WizardViews.IViewHost.SourceWeb
        Public Property DestinationWeb() As Pelvera.SharePoint.Remoting.SPWeb Implements WizardViews.IViewHost.DestinationWeb
        Public Property IsDirty() As Boolean Implements Pelvera.Windows.Application.UI.INavigator.IsDirty
        Public ReadOnly Property NextViewName() As String = "" Implements Pelvera.Windows.Application.UI.INavigator.NextViewName
        Public ReadOnly Property PreviousViewName() As String = "" Implements Pelvera.Windows.Application.UI.INavigator.PreviousViewName
        Public ReadOnly Property IsCalledByInvalidateRequest() As Boolean Implements Pelvera.Windows.Application.UI.INavigator.IsCalledByInvalidateRequest
        Public Function CanMoveNext() As Boolean Implements Pelvera.Windows.Application.UI.INavigator.CanMoveNext
            Return False
        End Function
        Public Function CanMoveBack() As Boolean Implements Pelvera.Windows.Application.UI.INavigator.CanMoveBack
            Return False
        End Function
        Public Function CanCancel() As Boolean Implements Pelvera.Windows.Application.UI.INavigator.CanCancel
            Return True
        End Function
        Public Function CanFinish() As Boolean Implements Pelvera.Windows.Application.UI.INavigator.CanFinish
            Return True
        End Function
        Public Function Navigate(ByVal navigateValue As String) As Boolean Implements Pelvera.Windows.Application.UI.INavigator.Navigate
            Return False
        End Function
        Public Function GetActiveView() As Pelvera.Windows.Application.UI.IView Implements Pelvera.Windows.Application.UI.INavigator.GetActiveView
            Return Nothing
        End Function
        Public Function GetActiveWizardViewTransition() As Pelvera.Windows.Application.UI.IWizardViewTransition Implements Pelvera.Windows.Application.UI.INavigator.GetActiveWizardViewTransition
            Return Nothing
        End Function
        Public Sub ActivateView(ByVal viewName As String) Implements Pelvera.Windows.Application.UI.INavigator.ActivateView
        End Sub
        Public Sub DeactivateCurrentView() Implements Pelvera.Windows.Application.UI.INavigator.DeactivateCurrentView
        End Sub
        Public Sub SendInvalidateRequest(ByVal view As Pelvera.Windows.Application.UI.IWizardViewTransition) Implements Pelvera.Windows.Application.UI.INavigator.SendInvalidateRequest
        End Sub
    End Class

End Class
