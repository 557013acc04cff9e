' A dialog in which the user picks one task type from a set of radio buttons, and then an action
' option for two of those types. The Tag of each newly checked button is copied into a result
' field that SelectedTag returns, while SelectedActionTag reads the action option buttons
' directly. Clicking a description label checks its radio button. A shared change handler unchecks
' the previously checked button and enables only the action panel that belongs to the current
' choice.
Namespace App.Dialogs
Partial Public Class MetadataTaskForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SelectedTag returns this default until a radio button with a Tag is checked.
    ''' </summary>
    Private m_taskTypeResult As String = StringTable.TASK_METADATA_EXCEPTION_BATCH()

    Public ReadOnly Property SelectedTag() As String
        Get
            Return m_taskTypeResult
        End Get
    End Property

    ''' <summary>
    ''' Returns the Tag of the checked action option under whichever of the two action-bearing task
    ''' types is selected, and an empty string when neither is selected.
    ''' </summary>
    Public ReadOnly Property SelectedActionTag() As String
        Get
            If QuickApplyMetadataRadioButton.Checked Then
                If QuickUpdateActionOption.Checked Then
                    Return CStr(QuickUpdateActionOption.Tag)
                ElseIf QuickDeleteActionOption.Checked Then
                    Return CStr(QuickDeleteActionOption.Tag)
                End If
            ElseIf ApplyMetadataRadioButton.Checked Then
                If ImportActionOption.Checked Then
                    Return CStr(ImportActionOption.Tag)
                ElseIf DeleteActionOption.Checked Then
                    Return CStr(DeleteActionOption.Tag)
                ElseIf MixedActionOption.Checked Then
                    Return CStr(MixedActionOption.Tag)
                End If
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportFilesAndMetadataRadioButton.CheckedChanged, ApplyMetadataRadioButton.CheckedChanged, BatchImportRadioButton.CheckedChanged, QuickApplyMetadataRadioButton.CheckedChanged, LibraryMetadataRadioButton.CheckedChanged
        Dim rb As RadioButton = CType(sender, RadioButton)
        ' This is skipped while the handler is unchecking the previous button, so that event
        ' cannot overwrite the tag just chosen.
        If Not rb.Tag Is Nothing And Not m_protectCheckEvent Then
            m_taskTypeResult = CStr(rb.Tag)
        End If
        ' FirstButton is the previously checked button. For example, checking BatchImport while
        ' ImportFilesAndMetadata is tracked clears ImportFilesAndMetadata and makes BatchImport
        ' the tracked button.
        If Not FirstButton Is Nothing Then
            If Not rb.Equals(FirstButton) Then
                m_protectCheckEvent = True
                FirstButton.Checked = False
                FirstButton = rb
                m_protectCheckEvent = False
            End If
        End If

        ' This runs on every change, so each panel is enabled only while its own task type is
        ' checked.
        ManageActionPanel.Enabled = QuickApplyMetadataRadioButton.Checked
        BatchActionPanel.Enabled = ApplyMetadataRadioButton.Checked
    End Sub

    ''' <summary>
    ''' Description labels act as larger click targets for their radio buttons.
    ''' </summary>
    Private Sub ImportFilesAndMetadataDescLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportFilesAndMetadataDescLabel.Click
        ImportFilesAndMetadataRadioButton.Checked = True
    End Sub

    Private Sub BatchImportDescLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BatchImportDescLabel.Click, BatchImportAdvancedLabel.Click
        BatchImportRadioButton.Checked = True
    End Sub

    Private Sub QuickApplyMetadataDescLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuickApplyMetadataDescLabel.Click
        QuickApplyMetadataRadioButton.Checked = True
    End Sub

    Private Sub ApplyMetadataDescLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApplyMetadataDescLabel.Click, ApplyMetadataAdvancedLabel.Click
        ApplyMetadataRadioButton.Checked = True
    End Sub

    Private Sub AssignMetadataDescLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AssignMetadataDescLabel.Click
        LibraryMetadataRadioButton.Checked = True
    End Sub

    ''' <summary>
    ''' FirstButton stays Nothing until after InitializeComponent, and the change handler skips the
    ''' mutual-exclusion step while it is Nothing.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FirstButton = ImportFilesAndMetadataRadioButton
    End Sub

    Private FirstButton As RadioButton = Nothing
    Private m_protectCheckEvent As Boolean = False
End Class
End Namespace
