Imports System.IO
Imports System.Reflection

' Job 6: the settings of an older data folder move to the new one when the licence evaluation hands
' them over (015 SettingsMigration.SettingsMigrator). The evaluation itself refuses here, so the test
' starts behind it: it calls the migrator's callback the way the evaluation does.
Public Class SettingsMigrationTests

    Public Sub New()
        ' The start sets up the error log before anything runs; the migrator logs what it copies.
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
    End Sub

    <Fact>
    Public Sub OlderSettingsAreCopiedIntoTheNewDataFolder()
        Dim root As String = Path.Combine(Path.GetTempPath(), "ListExporterUI.Tests", Guid.NewGuid().ToString("N"))
        ' The migrator takes only a folder whose name ends with the settings-folder suffix of its
        ' string table (here the table's placeholder).
        Dim oldFolder As String = Path.Combine(root, "old" & "SettingsFolderSuffix")
        Dim newFolder As String = Path.Combine(root, "new")
        Directory.CreateDirectory(Path.Combine(oldFolder, "Tasks"))
        File.WriteAllText(Path.Combine(oldFolder, "Favorites.xml"), "<FavoriteSettings />")
        File.WriteAllText(Path.Combine(oldFolder, "Tasks", "task.xml"), "<TaskSettings />")
        Dim previousPath As String = ConfigHelpers.StoreSettings.Current.CommonUserDataPath
        Dim previousDirectory As String = Environment.CurrentDirectory
        Try
            Dim migrate As [Delegate] = CType(GetType(SettingsMigration.SettingsMigrator).GetField("settingsMigrationHandler", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), [Delegate])
            Dim answered As Boolean = False
            Dim message As String = Nothing
            Using timer As New Timer With {.Interval = 50}
                AddHandler timer.Tick, Sub()
                                           For Each openForm As Form In Application.OpenForms
                                               If openForm.GetType().Name = "MessageBoxForm" Then
                                                   ' A message instead of the question: close it, so the test fails instead of waiting.
                                                   message = openForm.Controls.Cast(Of Control)().Aggregate("", Function(text, c) text & c.Text)
                                                   openForm.Close()
                                                   Exit For
                                               End If
                                               Dim dialog As App.ImportOptions.SettingsCopierDialog = TryCast(openForm, App.ImportOptions.SettingsCopierDialog)
                                               If dialog IsNot Nothing AndAlso dialog.Visible AndAlso Not answered Then
                                                   answered = True
                                                   timer.Stop()
                                                   dialog.CopyButton.PerformClick()
                                                   Exit For
                                               End If
                                           Next
                                       End Sub
                timer.Start()
                migrate.DynamicInvoke(oldFolder, newFolder)
            End Using

            Assert.Null(message)
            Assert.True(answered)
            Assert.Equal(newFolder, ConfigHelpers.StoreSettings.Current.CommonUserDataPath)
            Assert.True(File.Exists(Path.Combine(newFolder, "Favorites.xml")))
            Assert.True(File.Exists(Path.Combine(newFolder, "Tasks", "task.xml")))
            ' Copy leaves the older folder as it was.
            Assert.True(File.Exists(Path.Combine(oldFolder, "Favorites.xml")))
        Finally
            ' The migrator moves the current directory into the new data folder, which goes away here.
            Environment.CurrentDirectory = previousDirectory
            ConfigHelpers.StoreSettings.Current.CommonUserDataPath = previousPath
            ConfigHelpers.AppDataPaths.Reload()
            ' The migration points the error log at the new folder's log folder; it goes away here.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.ErrorLogPath = Path.GetTempPath()
            Directory.Delete(root, True)
        End Try
    End Sub

End Class
