Imports Pelvera.XPlica.Exporting.Model

' The export option pages of another version (039's App\Export\Ui): each loads the task's options into its choices and
' saves the user's choice back under this version's option names (018's enums and MetadataSettings).
Public Class ExportUiPagesTests

    ' The pages log a failure through the application's error log writer, which the program's start creates.
    Public Sub New()
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = IO.Path.GetTempPath()
    End Sub

    ' The radios stand for other values than their names say (AskExisting = new versions, CheckedOutUndo = Remove,
    ' CustomComment = macros); Load and Save map them the same way round.
    <Fact>
    Public Sub CheckInOptionsPageLoadsTheTasksChoicesAndSavesTheNewOne()
        Dim settings As New TaskSettings()
        settings.FileOptions.VersionType = FileOptions.ExportVersionType.AllVersionsAsSingleUnit
        settings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.CreateNewVersions
        settings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.Remove
        settings.FileOptions.CheckInCommentOption = CheckInCommentOptions.UseMacros
        settings.FileOptions.CheckInComments = "Moved by [User]"

        Using page As New App.Export.Ui.CheckInOptionsPage("CheckIn", settings)
            page.Load()
            Assert.True(page.AskExistingRadio.Checked)
            Assert.True(page.CheckedOutUndoRadio.Checked)
            Assert.True(page.CustomCommentRadio.Checked)
            Assert.Equal("Moved by [User]", page.CommentTextBox.Text)

            page.MergeExistingRadio.Checked = True
            page.CheckedOutSkipRadio.Checked = True
            page.ClearCommentRadio.Checked = True
            page.Save()
        End Using

        Assert.Equal(FileOptions.ExistingFileSettingsOptions.SkipFile, settings.FileOptions.Option)
        Assert.Equal(FileOptions.CheckedOutUserOptions.Discard, settings.FileOptions.UserCheckedOutAction)
        Assert.Equal(CheckInCommentOptions.UseDefaultComments, settings.FileOptions.CheckInCommentOption)
        Assert.Equal(String.Empty, settings.FileOptions.CheckInComments)
    End Sub

    ' The mode combo's index + 1 is the content type option: a named type is loaded into the name box, and the default
    ' type saved clears the name.
    <Fact>
    Public Sub ContentTypePageLoadsANamedTypeAndSavesTheDefaultType()
        Dim settings As New TaskSettings()
        settings.Metadata.FolderContentTypeOption = ContentTypeOptions.CreateContentType
        settings.Metadata.FolderContentType = "Project Folder"
        settings.Metadata.FileContentTypeOption = ContentTypeOptions.CreateContentType
        settings.Metadata.FileContentType = "Contract"

        Using page As New App.Export.Ui.ContentTypePage("ContentTypes", settings)
            page.Load()
            Assert.True(page.FolderSpecificRadio.Checked)
            Assert.Equal(0, page.FolderModeCombo.SelectedIndex)
            Assert.Equal("Project Folder", page.FolderNameTextBox.Text)

            page.FileAnyRadio.Checked = True
            page.Save()
        End Using

        Assert.Equal(ContentTypeOptions.CreateContentType, settings.Metadata.FolderContentTypeOption)
        Assert.Equal("Project Folder", settings.Metadata.FolderContentType)
        Assert.Equal(ContentTypeOptions.CreateDefaultContentType, settings.Metadata.FileContentTypeOption)
        Assert.Equal(String.Empty, settings.Metadata.FileContentType)
    End Sub

End Class
