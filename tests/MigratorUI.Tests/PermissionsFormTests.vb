Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model

' Job 5 of the migrator UI (039): the export template wizard's "Manage templates" button opens the template mappings
' window (ActivityLogReports.PermissionsForm); a domain template picked in its tree shows its saved pairs, a pair typed on
' the domain page is added, and closing the window saves the template (after its Yes/No question). The window lists the
' saved templates through its reporter under hidden member names (no template node is added here), so the test puts the
' saved template's node under the domain group as that listing would. The program data root is a folder of this test's own.
Public Class PermissionsFormTests
    Implements IDisposable

    Private ReadOnly _root As String = IO.Path.Combine(IO.Path.GetTempPath(), "MigratorUI.Tests", "mappings-" & Guid.NewGuid().ToString("N"))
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
    Public Sub ManageTemplatesOpensTheWindowAndClosingSavesTheAddedDomainPair()
        Dim saved As Pelvera.XPlica.UserMappingSettings = Pelvera.XPlica.UserMappingSettings.CreateInstance("Contoso domains", False, True, False, False)
        saved.PermissionsMapping.DomainsList.Add(New Pelvera.XPlica.MappingDomains("NEWDOMAIN", "OLDDOMAIN"))
        saved.Save(False, True, False)
        Dim loadedRows As Integer = -1

        ' The save questions on close are answered Yes from a timer of their own (they show while the window's timer runs).
        Dim messageTimer As New Timer With {.Interval = 100}
        AddHandler messageTimer.Tick, Sub()
                                          For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                              If open.GetType().Name.Contains("MessageBox") Then
                                                  Dim yes As Button = AllControls(open).OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.Yes OrElse b.Text.Replace("&", "") = "Yes")
                                                  If yes Is Nothing Then open.Close() Else yes.PerformClick()
                                              End If
                                          Next
                                      End Sub
        Dim windowTimer As New Timer With {.Interval = 200}
        AddHandler windowTimer.Tick, Sub()
                                         Dim window As ActivityLogReports.PermissionsForm = Application.OpenForms.OfType(Of ActivityLogReports.PermissionsForm)().SingleOrDefault()
                                         If window Is Nothing Then Return
                                         windowTimer.Stop()
                                         Try
                                             window.treeView.Nodes(0).Nodes.Add("Contoso domains", "Contoso domains")
                                             window.treeView.SelectedNode = window.treeView.Nodes(0).Nodes(0)
                                             loadedRows = window.domainMappingGrid.Rows.Count
                                             window.summaryBox.Text = "LEGACY"
                                             window.checkedNameBox.Text = "CONTOSO"
                                             window.btnSaveEntry.PerformClick()
                                         Finally
                                             window.Close()
                                         End Try
                                     End Sub
        Dim settings As New TaskSettings()
        Using page As New ExportTemplateWizard.TemplateSettingsPage("Templates", settings)
            page.Navigator = New ExportWizardTests.ExportTaskHost(settings)
            page.Load()
            windowTimer.Start()
            messageTimer.Start()
            page.ManageTemplatesButton.PerformClick()
            messageTimer.Stop()
        End Using
        windowTimer.Dispose()
        messageTimer.Dispose()

        Assert.Equal(1, loadedRows)
        Dim reloaded As Pelvera.XPlica.UserMappingSettings = Pelvera.XPlica.UserMappingSettings.CreateInstance("Contoso domains", False, True, False, False)
        Assert.Equal({"NEWDOMAIN", "CONTOSO"}, reloaded.PermissionsMapping.DomainsList.Select(Function(d) d.Destination))
        Assert.Equal("OLDDOMAIN", reloaded.PermissionsMapping.DomainsList(0).Source)
        ' The typed names are joined with the hidden table's list separator (a placeholder here) before its trailing comma is trimmed.
        Assert.StartsWith("LEGACY", reloaded.PermissionsMapping.DomainsList(1).Source)
    End Sub

    ' The lookup page of the same window: after an editable lookup template, the read-only default one leaves its
    ' source button and destination grid disabled.
    <Fact>
    Public Sub ReadOnlyLookupTemplateAfterAnEditableOneDisablesItsSourceButtonAndGrid()
        Dim enabled As New List(Of Boolean)
        Dim windowTimer As New Timer With {.Interval = 200}
        AddHandler windowTimer.Tick, Sub()
                                         Dim window As ActivityLogReports.PermissionsForm = Application.OpenForms.OfType(Of ActivityLogReports.PermissionsForm)().SingleOrDefault()
                                         If window Is Nothing Then Return
                                         windowTimer.Stop()
                                         Try
                                             window.treeView.Nodes(4).Nodes.Add("Contoso lookups", "Contoso lookups")
                                             window.treeView.Nodes(4).Nodes.Add(ExportTemplateWizard.ReportStrings.cvm, ExportTemplateWizard.ReportStrings.cvm)
                                             window.treeView.SelectedNode = window.treeView.Nodes(4).Nodes(0)
                                             window.treeView.SelectedNode = window.treeView.Nodes(4).Nodes(1)
                                             enabled.Add(window.btnSrc.Enabled)
                                             enabled.Add(window.DtGridDestColumns.Enabled)
                                         Finally
                                             window.Close()
                                         End Try
                                     End Sub
        ' The close's save questions are answered No.
        Dim messageTimer As New Timer With {.Interval = 100}
        AddHandler messageTimer.Tick, Sub()
                                          For Each open As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name.Contains("MessageBox")).ToList()
                                              Dim no As Button = AllControls(open).OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.No OrElse b.Text.Replace("&", "") = "No")
                                              If no Is Nothing Then open.Close() Else no.PerformClick()
                                          Next
                                      End Sub
        Dim settings As New TaskSettings()
        Using page As New ExportTemplateWizard.TemplateSettingsPage("Templates", settings)
            page.Navigator = New ExportWizardTests.ExportTaskHost(settings)
            page.Load()
            windowTimer.Start()
            messageTimer.Start()
            page.ManageTemplatesButton.PerformClick()
            messageTimer.Stop()
        End Using
        windowTimer.Dispose()
        messageTimer.Dispose()

        Assert.Equal({False, False}, enabled)
    End Sub

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

End Class
