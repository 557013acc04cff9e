Imports Pelvera.DocKIT.Importing
Imports Pelvera.DocKIT.AllList.Updating

Namespace App.Scheduling
Partial Friend Class FolderImportDialog

    Friend Sub New(ByVal owner As App2.TaskSettings2)
        taskSettings = owner

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private taskSettings As App2.TaskSettings2
    Private importSettings As FolderImportSettings

    Public Overrides Sub UpdateView()
        MyBase.UpdateView()
        importSettings = taskSettings.GetCurrentSettings()

        Me.NoToCreateOption.Checked = Not importSettings.CreateTopLevelFolder

        If importSettings.ImportOnlyTopLevelFolder Then
            Me.DoNotImportFolderContentOption.Checked = True
        ElseIf importSettings.ImportOnlySubFolders Then
            Me.ImportSubFoldersOnlyOption.Checked = True
        ElseIf importSettings.ImportTopOnly Then
            Me.ImportTopLevelOnlyOption.Checked = True
        ElseIf importSettings.ImportAll Then
            Me.ImportFullStructureOption.Checked = True
        Else
            Me.IgnoreStructureOption.Checked = True
        End If

        If CType(taskSettings, Contracts.ITaskSettings).SelectedContentImportOption = ConstantFilePath.ImportDocumentAndFolder Or CType(taskSettings, Contracts.ITaskSettings).SelectedContentImportOption = ConstantFilePath.ImportFolderOnly Then
            Me.CreateUnavailableFolderCheckBox.Visible = true
            If importSettings.BreakRoleInheritance Then
                Me.CreateUnavailableFolderCheckBox.Checked() = true
            Else
                Me.CreateUnavailableFolderCheckBox.Checked() = false
            End If
        Else
            Me.CreateUnavailableFolderCheckBox.Visible() = false
        End If

        If taskSettings.IsSearchDialog Then
            Me.CreateTopLevelFolderLabel.Enabled = False
            Me.YesToCreateOption.Enabled = False
            Me.NoToCreateOption.Enabled = False
            Me.FolderContentsGroupBox.Enabled = False
            Me.DescriptionLabel.Enabled = False
            Me.CreateUnavailableFolderCheckBox.Enabled = False
        End If
    End Sub

    Public Overrides Sub Update()
        MyBase.Update()

        importSettings.CreateTopLevelFolder = Me.YesToCreateOption.Checked

        If Me.ImportTopLevelOnlyOption.Checked Then
            importSettings.ImportTopOnly = True
            importSettings.ImportAll = False
            importSettings.ImportOnlySubFolders = False
            importSettings.ImportOnlyTopLevelFolder = False
        ElseIf Me.ImportFullStructureOption.Checked Then
            importSettings.ImportTopOnly = False
            importSettings.ImportAll = True
            importSettings.ImportOnlySubFolders = False
            importSettings.ImportOnlyTopLevelFolder = False
        ElseIf Me.IgnoreStructureOption.Checked Then
            importSettings.ImportTopOnly = False
            importSettings.ImportAll = False
            importSettings.ImportOnlySubFolders = False
            importSettings.ImportOnlyTopLevelFolder = False
        ElseIf Me.ImportSubFoldersOnlyOption.Checked Then
            importSettings.ImportTopOnly = False
            importSettings.ImportAll = True
            importSettings.ImportOnlySubFolders = True
            importSettings.ImportOnlyTopLevelFolder = False
        Else
            importSettings.ImportTopOnly = False
            importSettings.ImportAll = False
            importSettings.ImportOnlySubFolders = False
            importSettings.ImportOnlyTopLevelFolder = True
        End If

        If CType(taskSettings, Contracts.ITaskSettings).SelectedContentImportOption = ConstantFilePath.ImportDocumentAndFolder Or CType(taskSettings, Contracts.ITaskSettings).SelectedContentImportOption = ConstantFilePath.ImportFolderOnly Then
            If Me.CreateUnavailableFolderCheckBox.Checked Then
                importSettings.BreakRoleInheritance = True
            Else
                importSettings.BreakRoleInheritance = False
            End If
        End If

    End Sub

    Private Sub OptionCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportFullStructureOption.CheckedChanged, IgnoreStructureOption.CheckedChanged, ImportTopLevelOnlyOption.CheckedChanged, YesToCreateOption.CheckedChanged, NoToCreateOption.CheckedChanged, DoNotImportFolderContentOption.CheckedChanged, ImportSubFoldersOnlyOption.CheckedChanged, CreateUnavailableFolderCheckBox.CheckedChanged
        SetModified(True)
    End Sub

End Class
End Namespace
