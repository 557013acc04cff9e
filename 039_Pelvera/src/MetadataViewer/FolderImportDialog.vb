Namespace MetadataViewer
Public Class FolderImportDialog
    Public Sub New(ByVal showCreateOption As Boolean, ByVal enableControls As Boolean)
        MyBase.New()
        InitializeComponent()
        _showCreateOption = showCreateOption
        ' When this is False, the options and OK are disabled on Shown, so the dialog can only be
        ' cancelled.
        AddEnabled = enableControls
        Using infoIcon As New System.Drawing.Icon(SystemIcons.Information, 16, 16)
            FolderDescriptionPictureBox.Image = infoIcon.ToBitmap
        End Using
        CreateTopLevelFolderPanelControl.Visible = False
        YesToCreateOption.Visible = showCreateOption
        NoToCreateOption.Visible = showCreateOption
        If showCreateOption Then
            Me.Text = Resources2.Strings2.GetCreateOptionDialogTitle()
            FolderTraversalLabel.Text = Resources2.Strings2.GetCreateOptionTraversalText()
            Me.Size = New Size(437, 289)
            BannerLabel.Text = Resources2.Strings2.GetCreateOptionBannerText()
        Else
            Me.Text = Resources2.Strings2.GetDialogTitle()
            Me.Size = New Size(437, 244)
            FolderTraversalLabel.Text = Resources2.Strings2.GetTraversalText()
            BannerLabel.Text = Resources2.Strings2.GetBannerText()
            ' The conflict choices are shown only when the create option is hidden.
            ConflictPanel.Visible = True
            ImportFullStructureOption.Text = Resources2.Strings2.GetImportModeFullStructureText()
            ImportTopLevelOnlyOption.Text = Resources2.Strings2.GetImportModeTopLevelOnlyText()
            ImportSubFoldersOnlyOption.Text = Resources2.Strings2.GetImportModeSubFoldersOnlyText()
            IgnoreStructureOption.Text = Resources2.Strings2.GetImportModeIgnoreStructureText()
        End If
    End Sub
    ''' <summary>
    ''' This field backs ImportMode. The caller can set it, and OK overwrites it.
    ''' </summary>
    Private _selectedSource As String = String.Empty
    Private _defaultSource As String = String.Empty
    ''' <summary>
    ''' This field backs SelectedMode. It is set only when OK is clicked, so it stays empty after
    ''' Cancel.
    ''' </summary>
    Private _selectedText As String = String.Empty
    Private _showCreateOption As Boolean = True
    Private AddEnabled As Boolean = True
    Private _createTopLevelFolder As Boolean = True
    Private _importEnabled As Boolean = True
    Private _targetPath As String = ""
    ''' <summary>
    ''' Gets the import mode chosen when the dialog was confirmed.
    ''' </summary>
    ''' <value>The selected import mode.</value>
    Public ReadOnly Property SelectedMode() As String
        Get
            Return _selectedText
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the import mode.
    ''' </summary>
    ''' <value>The import mode.</value>
    Public Property ImportMode() As String
        Get
            Return _selectedSource
        End Get
        Set(ByVal value As String)
            _selectedSource = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the folder name.
    ''' </summary>
    ''' <value>The folder name.</value>
    Public Property FolderName() As String
        Get
            Return _defaultSource
        End Get
        Set(ByVal value As String)
            _defaultSource = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the target path.
    ''' </summary>
    ''' <value>The target path.</value>
    Public Property TargetPath() As String
        Get
            Return _targetPath
        End Get
        Set(ByVal value As String)
            _targetPath = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether a top-level folder is created.
    ''' </summary>
    ''' <value>True to create the top-level folder.</value>
    Public Property CreateTopLevelFolder() As Boolean
        Get
            Return _createTopLevelFolder
        End Get
        Set(ByVal value As Boolean)
            _createTopLevelFolder = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether import is enabled.
    ''' </summary>
    ''' <value>True if import is enabled.</value>
    Public Property ImportEnabled() As Boolean
        Get
            Return _importEnabled
        End Get
        Set(ByVal value As Boolean)
            _importEnabled = value
        End Set
    End Property
    Private Sub FolderImportDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Controls are filled from the properties only when the form is first shown. This lets the
        ' caller set ImportMode and CreateTopLevelFolder after the constructor. Changes made to
        ' those properties after that point never reach the controls.
        ApplySettings()
    End Sub
    ''' <summary>
    ''' Handles the Click event of the OkButton control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' If no traversal option is checked, ImportMode keeps whatever value it had before.
        If ImportFullStructureOption.Checked Then
            _selectedSource = Resources2.Strings2.GetFullStructureMode()
        ElseIf IgnoreStructureOption.Checked Then
            _selectedSource = Resources2.Strings2.GetIgnoreStructureMode()
        ElseIf ImportSubFoldersOnlyOption.Checked Then
            _selectedSource = Resources2.Strings2.GetSubFoldersOnlyMode()
        ElseIf ImportTopLevelOnlyOption.Checked Then
            _selectedSource = Resources2.Strings2.GetTopLevelOnlyMode()
        End If
        _selectedText = _selectedSource
        ' This is read even when the Yes/No buttons are hidden. EnableDisableControls already
        ' copied the property into YesToCreateOption, so in that case the value comes back
        ' unchanged.
        _createTopLevelFolder = YesToCreateOption.Checked
    End Sub

    ''' <summary>
    ''' Enables or disables the controls.
    ''' </summary>
    Private Sub EnableDisableControls()
        FolderTraversalOptionPanel.Enabled = AddEnabled
        CreateTopLevelFolderLabel.Enabled = AddEnabled
        CreateTopLevelFolderPanelControl.Enabled = AddEnabled
        FolderDescriptionPictureBox.Visible = AddEnabled
        ConflictPanel.Enabled = AddEnabled
        OkButton.Enabled = AddEnabled
        BannerLabel.Enabled = AddEnabled
        ' Checking Yes clears No because both share OptionsPanel. Setting Yes to False does not
        ' check No, so No relies on its designer default of Checked.
        YesToCreateOption.Checked = _createTopLevelFolder
    End Sub

    ''' <summary>
    ''' Applies the property settings to the controls.
    ''' </summary>
    Private Sub ApplySettings()
        EnableDisableControls()
        ' An ImportMode that matches none of the mode strings, including the empty default, leaves
        ' every traversal option unchecked.
        Select Case _selectedSource
            Case Resources2.Strings2.GetFullStructureMode()
                ImportFullStructureOption.Checked = True
            Case Resources2.Strings2.GetIgnoreStructureMode()
                IgnoreStructureOption.Checked = True
            Case Resources2.Strings2.GetSubFoldersOnlyMode()
                ImportSubFoldersOnlyOption.Checked = True
            Case Resources2.Strings2.GetTopLevelOnlyMode()
                ImportTopLevelOnlyOption.Checked = True
        End Select
    End Sub

End Class
End Namespace
