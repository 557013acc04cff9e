Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model

' Job 5 of the migrator UI (039): the export template wizard's template page (ExportTemplateWizard.TemplateSettingsPage)
' lists the saved mapping templates, writes the default ones and saves the templates the user picks into the task.
' Nothing in the first commit creates the page (its navigator, ActivityLogReports.CopyNavigator, is implemented by no
' wizard), so the test opens it with a task's settings as the other wizard pages' tests do. The program data root is a
' folder of this test's own.
Public Class TemplateWizardTests
    Implements IDisposable

    Private ReadOnly _root As String = IO.Path.Combine(IO.Path.GetTempPath(), "MigratorUI.Tests", "templates-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _previousRoot As String = Environment.GetEnvironmentVariable("PELVERA_DATA_ROOT")

    Public Sub New()
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", _root)
        Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text).ErrorLogPath = IO.Path.GetTempPath()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", _previousRoot)
        If IO.Directory.Exists(_root) Then IO.Directory.Delete(_root, True)
    End Sub

    <Fact>
    Public Sub TemplatePageShowsTheTasksPermissionTemplateAndSavesThePickedOne()
        For Each name As String In New String() {"Archive rights", "Team rights"}
            Pelvera.XPlica.UserMappingSettings.CreateInstance(name, False, False, True, False).Save(False, False, True)
        Next
        Dim settings As New TaskSettings()
        settings.Lookup.PermissionMappingTemplate = "Archive rights"

        Using page As New ExportTemplateWizard.TemplateSettingsPage("Templates", settings)
            page.Navigator = New ExportWizardTests.ExportTaskHost(settings)
            page.Load()
            Assert.Equal("Archive rights", page.PermissionMappingComboBox.Text)
            page.PermissionMappingComboBox.SelectedIndex = page.PermissionMappingComboBox.FindStringExact("Team rights")
            page.Save()
        End Using

        Assert.Equal("Team rights", settings.Lookup.PermissionMappingTemplate)
        Assert.Equal(MappingOptions.UseTemplate, settings.Lookup.MappingOption)
        ' The page wrote the default permission template (four source-to-target pairs) where the engine reads it.
        Dim defaultTemplate As Pelvera.XPlica.UserMappingSettings = Pelvera.XPlica.UserMappingSettings.CreateInstance(ExportTemplateWizard.ReportStrings.DefaultTemplateName, False, False, True, False)
        Assert.Equal(4, defaultTemplate.PermissionsMapping.PermissionsList.Count)
    End Sub

End Class
