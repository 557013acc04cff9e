' A wizard page that shows and edits the move-after-copy options of a copy-to-folder task. Load
' takes the task settings from the navigator, copies them into private fields and then into the
' radio buttons, combo box, target text box and checkbox. Save reads the controls back, writes the
' fields into the settings and marks the navigator dirty. The IWizardViewTransition properties
' tell the wizard which of back, next, finish and cancel to offer. Each control's change handler
' marks the view dirty.
Imports Pelvera.Windows.Application.UI
Imports TaskWizard
Imports App2
Imports Contracts

Namespace App.Scheduling
Friend Class MoveOptionsView
    Inherits FormView 'Pelvera.Windows.Application.UI.FormView
    Implements IWizardViewTransition

    Public Sub New(ByVal viewName As String, ByVal taskSettings As TaskSettings2)
        MyBase.New(viewName)

        m_TaskSettings = taskSettings

        Me.Name = ResourceStrings.VIEW_NAME

        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            ' Back is offered only when the navigator has a non-empty previous view name.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property
    ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last page, or on any page when the parent form is not
            ' creating a new task.
            Return Navigator.NextViewName = String.Empty Or Not WizardForm.IsTaskCreation(ParentForm)
        End Get
    End Property
    ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Private m_TaskType As String
    Private m_TaskSettings As TaskSettings2

    ''' <summary>
    ''' These fields hold the setting values between Load and Save.
    ''' </summary>
    Private deleteTheFileAfterMoveOption As Boolean = False
    Private overWriteExistingFileOption As Boolean = False
    Private targetLocation As String = String.Empty
    Private moveTheFileAfterCopyOption As MoveSettings.MoveOptions = MoveSettings.MoveOptions.LeaveFileIfExists
    Private moveTheFileAfterCopyValue As Boolean = False
    Private deleteTheFileAfterMoveValue As Boolean = False
    Private targetLocationFromSettings As Long = 0

    Public Property TaskType() As String
        Get
            Return m_TaskType
        End Get
        Set(ByVal Value As String)
            m_TaskType = Value
        End Set
    End Property

    Public Overrides Sub Load()
        MyBase.Load()
        GridHelper.DisplayProgressDialog(Me.Handle)
        ' This replaces the settings given to the constructor with the navigator's own. The
        ' navigator must be a CopyToFolderWizard, or the cast throws.
        m_TaskSettings = CType(Navigator, CopyToFolderWizard).Tasksettings

        GridHelper.DisplayProgressDialog(IntPtr.Zero)
        ' Any option other than DontMove counts as moving the file.
        moveTheFileAfterCopyValue = m_TaskSettings.CopytoFolderTaskSettings.MoveFileOptions <> MoveSettings.MoveOptions.DontMove
        overWriteExistingFileOption = m_TaskSettings.CopytoFolderTaskSettings.DeleteTheFileAlreadyExists()
        deleteTheFileAfterMoveOption = m_TaskSettings.CopytoFolderTaskSettings.DeleteTheSourceFileAfterMove()
        targetLocation = m_TaskSettings.CopytoFolderTaskSettings.TargetDirectory()
        moveTheFileAfterCopyOption = m_TaskSettings.CopytoFolderTaskSettings.MoveFileOptions()
        If moveTheFileAfterCopyValue Then
            MoveYes.Checked = True
            ' The combo index is the enum value minus one. For example, an option with value 2
            ' selects index 1, and Save adds the one back.
            cboFileOption.SelectedIndex = moveTheFileAfterCopyOption - 1
        Else
            MoveNo.Checked = True
            ' When the file is not moved, the combo falls back to its first entry.
            cboFileOption.SelectedIndex = 0
        End If
        txtTargetLocation.Text = targetLocation
        DeleteTheFileAlreadyExistsCheckbox.Checked = overWriteExistingFileOption
        GridHelper.DisplayProgressDialog(IntPtr.Zero)

        ' Setting the controls above raises their change handlers, which set IsDirty. Clearing it
        ' here leaves a freshly loaded view clean.
        IsDirty = False

    End Sub

    Public Overloads Overrides Function Validate() As Boolean

        If Not (MyBase.Validate()) Then Return False

        Return True
    End Function

    Public Overrides Sub Save()
        MyBase.Save()
        moveTheFileAfterCopyValue = MoveYes.Checked
        If moveTheFileAfterCopyValue Then
            ' This reverses Load's mapping: index 1 is stored as option value 2.
            moveTheFileAfterCopyOption = CType(cboFileOption.SelectedIndex + 1, MoveSettings.MoveOptions)
            targetLocation = txtTargetLocation.Text
            overWriteExistingFileOption = DeleteTheFileAlreadyExistsCheckbox.Checked
        Else
            ' Without a move, 0 is stored as the option. The target and overwrite flag are reset
            ' to defaults and the controls' contents are ignored.
            moveTheFileAfterCopyOption = 0
            targetLocation = AppPaths.DefaultTargetLocation()
            overWriteExistingFileOption = True
        End If
        m_TaskSettings.CopytoFolderTaskSettings.MoveFileOptions = moveTheFileAfterCopyOption
        m_TaskSettings.CopytoFolderTaskSettings.TargetDirectory = targetLocation
        ' No control feeds this field, so the value read in Load is written back unchanged.
        m_TaskSettings.CopytoFolderTaskSettings.DeleteTheSourceFileAfterMove = deleteTheFileAfterMoveOption
        m_TaskSettings.CopytoFolderTaskSettings.DeleteTheFileAlreadyExists = overWriteExistingFileOption
        ' The navigator is flagged dirty on every save, whether or not a value changed.
        Navigator.IsDirty = True
    End Sub

    Private Sub MoveYes_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MoveYes.CheckedChanged
        ' Enabling the panel makes the move details editable only while "move" is chosen.
        MovePanel.Enabled = True
        IsDirty = True
    End Sub

    Private Sub MoveNo_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MoveNo.CheckedChanged
        MovePanel.Enabled = False
        IsDirty = True
    End Sub

    Private Sub FolderBrowserButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FolderBrowserButton.Click

        ' The dialog starts at the current text. Cancelling keeps the text but still marks the
        ' view dirty.
        MoveFolderBrowserDialog.SelectedPath = txtTargetLocation.Text
        If MoveFolderBrowserDialog.ShowDialog = DialogResult.OK Then
            txtTargetLocation.Text = MoveFolderBrowserDialog.SelectedPath
        End If
        IsDirty = True
    End Sub

    Private Sub cboFileOption_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFileOption.SelectedIndexChanged
        IsDirty = True
    End Sub
    Private Sub txtTargetLocation_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTargetLocation.TextChanged
        IsDirty = True
    End Sub

    Private Sub DeleteTheFileAlreadyExistsCheckbox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteTheFileAlreadyExistsCheckbox.CheckedChanged
        IsDirty = True
    End Sub

End Class
End Namespace
