' Shows a task's folder options in a wizard page and writes the user's choices back. UpdateView
' reads the FolderOptions flags from the task settings into radio buttons and a checkbox. Update
' turns the selected controls back into flag values. _folderOptions is assigned only in
' UpdateView, so UpdateView must run before Update. Every option control marks the page dirty when
' it changes.
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.DMS

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Friend Class FolderOptionsPage

    ''' <summary>
    ''' Taken from the task settings in UpdateView; Update writes the chosen flags to this object.
    ''' </summary>
    Private _folderOptions As FolderOptions
    Private _taskSettings As TaskSettings

    Friend Sub New(ByVal settings As Pelvera.Dockit.Importing.Model.TaskSettings)
        _taskSettings = settings
        InitializeComponent()
    End Sub

    Overrides Sub UpdateView()
        MyBase.UpdateView()
        _folderOptions = _taskSettings.FolderOptions
        NoToCreateOption.Checked = Not _folderOptions.CreateRootFolder
        ' Flags are tested in priority order. Subfolders-only is saved by Update with both
        ' ImportFolderStructureOnly and ImportWithFolderStructure set, so it must be tested before
        ' ImportWithFolderStructure.
        If _folderOptions.DoNotImportAnyContent Then
            DoNotImportFolderContentOption.Checked = True
        ElseIf _folderOptions.ImportFolderStructureOnly Then
            ImportSubFoldersOnlyOption.Checked = True
        ElseIf _folderOptions.ImportTopLevelOnly Then
            ImportTopLevelOnlyOption.Checked = True
        ElseIf _folderOptions.ImportWithFolderStructure Then
            ImportFullStructureOption.Checked = True
        Else
            ' Reached when all four content flags are False, which is what Update writes for the
            ' ignore-structure choice.
            IgnoreStructureOption.Checked = True
        End If
        ' The checkbox is shown only for the two export task types. Update writes its flag only
        ' for these types, so other tasks keep their stored value.
        If (_taskSettings.TaskType = TaskTypes.FileLinkExport Or _taskSettings.TaskType = TaskTypes.FileMultipleExport) Then
            CreateUnavailableFolderCheckBox.Visible = True
            If _folderOptions.CreateUnavailableFolders Then
                CreateUnavailableFolderCheckBox.Checked = True
            Else
                CreateUnavailableFolderCheckBox.Checked = False
            End If
        Else
            CreateUnavailableFolderCheckBox.Visible = False
        End If

        ' On a reimport the controls still show the loaded values but cannot be changed, so Update
        ' writes back the same choices.
        If (_taskSettings.IsTaskReimport) Then
            CreateTopLevelFolderLabel.Enabled = False
            YesToCreateOption.Enabled = False
            NoToCreateOption.Enabled = False
            FolderContentsGroupBox.Enabled = False
            DescriptionLabel.Enabled = False
            CreateUnavailableFolderCheckBox.Enabled = False
        End If

    End Sub

    Overrides Sub Update()
        MyBase.Update()
        _folderOptions.CreateRootFolder = YesToCreateOption.Checked
        ' Each branch sets all four flags so that UpdateView reads back the same option.
        If ImportTopLevelOnlyOption.Checked Then
            _folderOptions.ImportTopLevelOnly = True
            _folderOptions.ImportWithFolderStructure = False
            _folderOptions.ImportFolderStructureOnly = False
            _folderOptions.DoNotImportAnyContent = False
        ElseIf ImportFullStructureOption.Checked Then
            _folderOptions.ImportTopLevelOnly = False
            _folderOptions.ImportWithFolderStructure = True
            _folderOptions.ImportFolderStructureOnly = False
            _folderOptions.DoNotImportAnyContent = False
        ElseIf IgnoreStructureOption.Checked Then
            _folderOptions.ImportTopLevelOnly = False
            _folderOptions.ImportWithFolderStructure = False
            _folderOptions.ImportFolderStructureOnly = False
            _folderOptions.DoNotImportAnyContent = False
        ElseIf ImportSubFoldersOnlyOption.Checked Then
            _folderOptions.ImportTopLevelOnly = False
            _folderOptions.ImportWithFolderStructure = True
            _folderOptions.ImportFolderStructureOnly = True
            _folderOptions.DoNotImportAnyContent = False
        Else
            _folderOptions.ImportTopLevelOnly = False
            _folderOptions.ImportWithFolderStructure = False
            _folderOptions.ImportFolderStructureOnly = False
            _folderOptions.DoNotImportAnyContent = True
        End If
        If (_taskSettings.TaskType = TaskTypes.FileLinkExport Or _taskSettings.TaskType = TaskTypes.FileMultipleExport) Then
            If CreateUnavailableFolderCheckBox.Checked Then
                _folderOptions.CreateUnavailableFolders = True
            Else
                _folderOptions.CreateUnavailableFolders = False
            End If
        End If
    End Sub

    Private Sub Option_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            ImportTopLevelOnlyOption.CheckedChanged, ImportFullStructureOption.CheckedChanged, _
            IgnoreStructureOption.CheckedChanged, NoToCreateOption.CheckedChanged, _
            YesToCreateOption.CheckedChanged, DoNotImportFolderContentOption.CheckedChanged, _
            ImportSubFoldersOnlyOption.CheckedChanged, CreateUnavailableFolderCheckBox.CheckedChanged
        ' Setting Checked in code also raises CheckedChanged when the value changes, so UpdateView
        ' itself can mark the page dirty.
        MyBase.IsDirty = True
    End Sub

End Class
End Namespace
