Imports System.Reflection
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Job 7 of the importer, the re-import's move of the source items: 027's move dialog (SharePointConnection.MoveFilesForm,
''' which ReimportContentDialog's Move button opens) in its settings mode keeps the chosen move in the task (010's
''' SourceMoveItem, through the dialog's MoveSettings), as its twin MoveItemsDialog does.
''' </summary>
Public Class ReimportMoveOptionsTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "reimport-move-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    <Fact>
    Public Sub ChosenMoveIsKeptInTheTask()
        Dim target As String = Path.Combine(_root, "moved")
        Directory.CreateDirectory(target)
        Dim task As New ImportModel.ContentSource("", TaskTypes.SharepointOnlineExport)

        Using dialog As New SharePointConnection.MoveFilesForm(task)
            dialog.Show()
            Application.DoEvents()
            ' The designer names its controls through the hidden string table, so they are reached by their fields.
            Dim control = Function(name As String) CType(dialog.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dialog), Control)
            CType(control("optMoveAllFiles"), RadioButton).Checked = True
            control("txtTargetLocation").Text = target
            CType(control("DeleteTheFileAlreadyExistsCheckbox"), CheckBox).Checked = True
            CType(control("OKButton"), Button).PerformClick()
            Application.DoEvents()
        End Using

        Assert.Equal(SourceMoveItem.MoveOptions.MoveAllFiles, task.SourceMoveItem.MoveOption)
        Assert.Equal(target, task.SourceMoveItem.TargetLocation)
        Assert.True(task.SourceMoveItem.DeleteExistingFile)
    End Sub

    <Fact>
    Public Sub TimeStampFolderChoiceIsKeptInTheTask()
        Dim target As String = Path.Combine(_root, "moved")
        Directory.CreateDirectory(target)
        Dim task As New ImportModel.ContentSource("", TaskTypes.SharepointOnlineExport)

        Using dialog As New SharePointConnection.MoveFilesForm(task)
            dialog.Show()
            Application.DoEvents()
            Dim control = Function(name As String) CType(dialog.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dialog), Control)
            CType(control("optMoveAllFiles"), RadioButton).Checked = True
            control("txtTargetLocation").Text = target
            CType(control("CreateCurrentTimeStampFolderCheckbox"), CheckBox).Checked = True
            CType(control("DeleteTheFileAlreadyExistsCheckbox"), CheckBox).Checked = False
            CType(control("OKButton"), Button).PerformClick()
            Application.DoEvents()
        End Using

        Assert.True(task.SourceMoveItem.CreateTimeStampFolder)
        Assert.False(task.SourceMoveItem.DeleteExistingFile)
    End Sub

End Class
