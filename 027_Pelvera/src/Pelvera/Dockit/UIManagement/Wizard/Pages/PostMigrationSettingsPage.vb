Imports Pelvera.Dockit.Importing.Model.SourceMoveItem
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Dockit.Importing.Model

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Friend Class PostMigrationSettingsPage
    Inherits FormView
    Implements IWizardViewTransition
    Dim m_TaskSettings As TaskSettings
    Dim m_TaskType As String

#Region " Properties"


    ''' <summary> 
    ''' Gets the indication whether the back command is supported by
    ''' the view or not.
    ''' </summary> 
    ''' <value> 
    ''' True if the back command is supported, otherwise False.
    ''' </value> 
    Public ReadOnly Property SupportsBack() As Boolean _
     Implements IWizardViewTransition.SupportsBack
        Get
            '' Back is supported when the previous view is available.
            Return Me.Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    ''' <summary> 
    ''' Gets the indication whether the cancel command is supported by
    ''' the view or not.
    ''' </summary> 
    ''' <value> 
    ''' True if the cancel command is supported, otherwise False.
    ''' </value> 
    Public ReadOnly Property SupportsCancel() As Boolean _
     Implements IWizardViewTransition.SupportsCancel
        Get
            '' Cancel is always supported by the view.
            Return True
        End Get
    End Property

    ''' <summary> 
    ''' Gets the indication whether the finish command is supported by
    ''' the view or not.
    ''' </summary> 
    ''' <value> 
    ''' True if the finish command is supported, otherwise False.
    ''' </value> 
    Public ReadOnly Property SupportsFinish() As Boolean _
     Implements IWizardViewTransition.SupportsFinish
        Get
            '' Finish is supported when the next view is not available or the wizard object is not new.
            Return (Me.Navigator.NextViewName = String.Empty) Or
             Not WizardContainer.GetWizardObjectIsNewValue(Me.ParentForm)
        End Get
    End Property

    ''' <summary> 
    ''' Gets the indication whether the next command is supported by
    ''' the view or not.
    ''' </summary> 
    ''' <value> 
    ''' True if the next command is supported, otherwise False.
    ''' </value> 
    Public ReadOnly Property SupportsNext() As Boolean _
     Implements IWizardViewTransition.SupportsNext
        Get
            '' Next is supported when the next view is available.
            Return Me.Navigator.NextViewName <> String.Empty
        End Get
    End Property

    ''' <summary> 
    ''' Gets a to indicate whether the current view should be validated on 
    ''' back command.
    ''' </summary> 
    Public ReadOnly Property ValidateOnBack() As Boolean _
     Implements IWizardViewTransition.ValidateOnBack
        Get
            ' Going back skips validation, so unfinished input does not block leaving the page.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the type of task this view would work on.
    ''' </summary>
    Public Property TaskType() As String
        Get
            Return m_TaskType
        End Get
        Set(ByVal value As String)
            m_TaskType = value
        End Set
    End Property

#End Region 

    ''' <summary> 
    ''' Override to load the view members on load.
    ''' </summary> 
    Public Overrides Sub Load()
        MyBase.Load()
        DMS.GridView.LockWindowUpdate(Me.Handle)
        ' The navigator's settings replace the ones passed to the constructor, and Save writes
        ' into this object. A navigator that does not implement IFilesystemImporttoLibrary makes
        ' the cast throw.
        m_TaskSettings = CType(Me.Navigator, IFilesystemImporttoLibrary).Tasksettings
        DMS.GridView.LockWindowUpdate(IntPtr.Zero)
        ' A MoveOption of 0 means source files are not handled after migration.
        _isEnabled = m_TaskSettings.SourceMoveItem.MoveOption <> 0
        _isTimeStampFolderCreation = m_TaskSettings.SourceMoveItem.CreateTimeStampFolder
        _isCreateTargerDoesNotExist = m_TaskSettings.SourceMoveItem.CreateUnavailableFolders
        _targetLocation = m_TaskSettings.SourceMoveItem.TargetLocation
        _moveOption = m_TaskSettings.SourceMoveItem.MoveOption
        If _isEnabled Then
            MoveYes.Checked = True
            ' Combo index 0 corresponds to MoveOptions value 1, because value 0 means no move. For
            ' example, a stored MoveOption of 2 selects index 1. This relies on the combo item
            ' order staying aligned with the enum values.
            cboFileOption.SelectedIndex = CInt(_moveOption) - 1
        Else
            MoveNo.Checked = True
            cboFileOption.SelectedIndex = 0
        End If

        txtTargetLocation.Text = _targetLocation
        DeleteTheFileAlreadyExistsCheckbox.Checked = _isTimeStampFolderCreation
        DMS.GridView.LockWindowUpdate(IntPtr.Zero)
        ' Setting the controls above raises their change handlers, which mark the page dirty. The
        ' flag is cleared here so that loading alone does not count as an edit.
        Me.IsDirty = False
    End Sub

    ''' <summary>
    ''' Override to validate the form controls in the form.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If Not MyBase.Validate() Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Override to save the post migration options information.
    ''' </summary>
    Public Overrides Sub Save()
        MyBase.Save()
        _isEnabled = MoveYes.Checked
        If _isEnabled Then
            ' This is the inverse of the Load mapping: index 0 is saved as option 1 and index 2 as
            ' option 3. Reordering the combo items changes the saved option.
            _moveOption = (CType(cboFileOption.SelectedIndex + 1, MoveOptions))
            _targetLocation = txtTargetLocation.Text
            _isTimeStampFolderCreation = DeleteTheFileAlreadyExistsCheckbox.Checked
        Else
            ' When No is selected, any target text or checkbox state the user entered is
            ' discarded. Option 0 is stored with the backup folder path and timestamp folder
            ' creation switched on.
            _moveOption = MoveOptions.None
            _targetLocation = DMS.TaskManager.BackupFolderPath
            _isTimeStampFolderCreation = True
        End If
        m_TaskSettings.SourceMoveItem.MoveOption = _moveOption
        m_TaskSettings.SourceMoveItem.TargetLocation = _targetLocation
        ' This page has no control for this value, so the value read in Load is written back
        ' unchanged.
        m_TaskSettings.SourceMoveItem.CreateUnavailableFolders = _isCreateTargerDoesNotExist
        m_TaskSettings.SourceMoveItem.CreateTimeStampFolder = _isTimeStampFolderCreation
        ' The navigator is flagged as changed so the wizard knows the task settings were modified.
        Me.Navigator.IsDirty = True
    End Sub

#Region " Events "

    Private Sub MoveYes_CheckedChanged(sender As Object, e As EventArgs) Handles MoveYes.CheckedChanged
        ' The designer starts MovePanel disabled, so the move settings can only be edited after
        ' Yes is chosen.
        MovePanel.Enabled = True : Me.IsDirty = True
    End Sub

    Private Sub MoveNo_CheckedChanged(sender As Object, e As EventArgs) Handles MoveNo.CheckedChanged
        MovePanel.Enabled = False : Me.IsDirty = True
    End Sub

    Private Sub FolderBrowserButton_Click(sender As Object, e As EventArgs) Handles FolderBrowserButton.Click
        MoveFolderBrowserDialog.SelectedPath = txtTargetLocation.Text
        Dim result As DialogResult = MoveFolderBrowserDialog.ShowDialog()
        If result = DialogResult.OK Then
            txtTargetLocation.Text = MoveFolderBrowserDialog.SelectedPath
        End If
        ' The page is marked dirty even when the dialog is cancelled.
        Me.IsDirty = True
    End Sub

    Private Sub cboFileOption_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFileOption.SelectedIndexChanged
        Me.IsDirty = True
    End Sub

    Private Sub txtTargetLocation_TextChanged(sender As Object, e As EventArgs) Handles txtTargetLocation.TextChanged
        Me.IsDirty = True
    End Sub

    Private Sub DeleteTheFileAlreadyExistsCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles DeleteTheFileAlreadyExistsCheckbox.CheckedChanged
        Me.IsDirty = True
    End Sub

#End Region

#Region "Variables"
    Private _isCreateTargerDoesNotExist As Boolean = False
    Private _isTimeStampFolderCreation As Boolean = False
    Private _targetLocation As String = String.Empty
    Private _moveOption As MoveOptions = MoveOptions.MoveAfterImport
    Private _isEnabled As Boolean = False
    Private _extractionCompleted As Boolean = False
    Private _totalRecordCount As Long = 0
#End Region

    Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        Me.m_TaskSettings = settings
        Me.Name = My.Resources.ОбСтраницаПодключения
        InitializeComponent()
    End Sub

End Class

End Namespace
