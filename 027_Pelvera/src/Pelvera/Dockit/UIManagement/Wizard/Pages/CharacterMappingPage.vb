' Shows the import task's character-mapping profiles and name-length limits on one wizard page,
' checks them and writes them back. UpdateView takes the TaskSettings object from the Navigator,
' fills the controls from it and keeps a reference to it. DoesPageContainValidData checks the page
' before Update copies the control values back into that same object, so UpdateView has to run
' before Update. The control event handlers clear shown errors and mark the page dirty so that
' edits are noticed.
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DMS.Controls
Imports Pelvera.DMS

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Friend Class CharacterMappingPage
    Inherits Page

#Region "member variables"

    ''' <summary>
    ''' Set in UpdateView and written through in Update; until UpdateView has run it is Nothing and
    ''' Update would fail on it.
    ''' </summary>
    Dim m_TaskSettings As TaskSettings
    ''' <summary>
    ''' Both length fields hold the last value parsed by ValidateTruncationRule. Each is reset to 0
    ''' before parsing, so a failed conversion leaves 0 rather than an older value.
    ''' </summary>
    Private _maxFileNameLength As Integer = 0
    Private _maxFolderNameLength As Integer = 0

#End Region

    ''' <summary>
    ''' Both combos are rebuilt on each call. Index 0 is a fixed entry from the dialog resources
    ''' that stands for an empty mapping, and the profile names from CharacterMapping follow it in
    ''' the same order in both lists.
    ''' </summary>
    Public Overrides Sub UpdateView()

        MyBase.UpdateView()
        Try
            ' Redrawing is held off while the lists are filled. The Finally block releases it even
            ' when loading throws.
            GridView.LockWindowUpdate(Handle)
            m_TaskSettings = CType(Navigator, IFilesystemImportToLibrary).Tasksettings()
            Dim objCharMapping As New Pelvera.DocKIT.CharacterMapping(False)
            cboFileOptions.Items.Clear()
            cboFolderOptions.Items.Clear()
            cboFileOptions.Items.Add(My.Resources.Dialogs.rh)
            cboFolderOptions.Items.Add(My.Resources.Dialogs.rh)
            For Each profilename As String In objCharMapping.Profiles
                cboFileOptions.Items.Add(profilename)
                cboFolderOptions.Items.Add(profilename)
            Next

            Dim itemIndx As Int32
            ' An empty saved mapping selects index 0, and so does a saved name that no longer
            ' appears in the list. For example, a stored profile that has since been removed makes
            ' FindStringExact return -1, which falls back to 0.
            If (m_TaskSettings.FileOptions.CharacterMapping = "") Then
                itemIndx = 0
            Else
                itemIndx = cboFileOptions.FindStringExact(m_TaskSettings.FileOptions.CharacterMapping)
                If itemIndx = -1 Then
                    itemIndx = 0
                End If
            End If
            cboFileOptions.SelectedIndex = itemIndx
            If (m_TaskSettings.FolderOptions.CharacterMapping = "") Then

                itemIndx = 0
            Else
                itemIndx = cboFolderOptions.FindStringExact(m_TaskSettings.FolderOptions.CharacterMapping)
                If itemIndx = -1 Then
                    itemIndx = 0
                End If
            End If

            cboFolderOptions.SelectedIndex = itemIndx
            ' The radio choice is not stored anywhere; it is derived here. Only when both combos
            ' sit on index 0 does the page show "do not apply".
            If (cboFileOptions.SelectedIndex = 0 And (cboFolderOptions.SelectedIndex = 0)) Then
                optDonotApply.Checked = True

            Else
                optApply.Checked = True
            End If


            ' A stored length of 0 or below means no limit, so the box stays unchecked and its
            ' text box keeps whatever text it had before.
            MaxFileNameLengthCheckBox.Checked = (m_TaskSettings.FileOptions.MaxAllowedFileNameLength > 0)

            If MaxFileNameLengthCheckBox.Checked = True Then
                MaxFileNameLengthTextBox.Text = m_TaskSettings.FileOptions.MaxAllowedFileNameLength
            End If

            MaxFolderNameLengthCheckBox.Checked = (m_TaskSettings.FolderOptions.MaxAllowedFolderNameLength > 0)

            If MaxFolderNameLengthCheckBox.Checked = True Then
                MaxFolderNameLengthTextBox.Text = m_TaskSettings.FolderOptions.MaxAllowedFolderNameLength

            End If

        Catch ex As Exception
            ' Errors are logged and not rethrown, so the page can stay partly filled.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Dialogs.ªџ, My.Resources.Dialogs.Ώ, ex.Message)
        Finally
            GridView.LockWindowUpdate(IntPtr.Zero)
        End Try

    End Sub

    ''' <summary>
    ''' Choosing Apply while both combos are on index 0 is rejected, because Update would then save
    ''' two empty mappings, which is the same as not applying. The length checks run only after this
    ''' passes.
    ''' </summary>
    Public Overrides Function DoesPageContainValidData() As Boolean
        If (Not MyBase.DoesPageContainValidData()) Then Return False
        If optApply.Checked Then
            If (cboFileOptions.SelectedIndex = 0 And (cboFolderOptions.SelectedIndex = 0)) Then
                SetError(optApply, My.Resources.Dialogs.ctb)
                Return False
            End If
        End If

        If Not ValidateTruncationRule() Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' When "do not apply" is chosen, both mappings are cleared whatever the combos show. An
    ''' unchecked length box stores 0.
    ''' </summary>
    Public Overrides Sub Update()
        MyBase.Update()
        Dim itemIndex As Integer
        If optApply.Checked Then
            itemIndex = cboFileOptions.SelectedIndex

            If (itemIndex = 0) Then
                m_TaskSettings.FileOptions.CharacterMapping = ""
            Else
                m_TaskSettings.FileOptions.CharacterMapping = cboFileOptions.Items(itemIndex)
            End If
            itemIndex = cboFolderOptions.SelectedIndex
            If (itemIndex = 0) Then
                m_TaskSettings.FolderOptions.CharacterMapping = ""
            Else
                m_TaskSettings.FolderOptions.CharacterMapping = cboFolderOptions.Items(itemIndex)
            End If
        Else
            m_TaskSettings.FileOptions.CharacterMapping = ""
            m_TaskSettings.FolderOptions.CharacterMapping = ""
        End If
        If MaxFileNameLengthCheckBox.Checked Then
            ' Val reads the leading digits and gives 0 for empty text. This stores the value that
            ' ValidateTruncationRule accepted.
            m_TaskSettings.FileOptions.MaxAllowedFileNameLength = CInt(Val(MaxFileNameLengthTextBox.Text))
        Else
            m_TaskSettings.FileOptions.MaxAllowedFileNameLength = 0
        End If
        If MaxFolderNameLengthCheckBox.Checked Then
            m_TaskSettings.FolderOptions.MaxAllowedFolderNameLength = CInt(Val(MaxFolderNameLengthTextBox.Text))
        Else
            m_TaskSettings.FolderOptions.MaxAllowedFolderNameLength = 0
        End If

    End Sub

    Private Sub ApplyRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optApply.CheckedChanged, optDonotApply.CheckedChanged
        ' Only the Apply option enables the profile panel. Both radio buttons share this handler.
        ApplyOptionsPanel.Enabled = optApply.Checked
        ClearAllErrors()
        Me.IsDirty = True
    End Sub

    Private Sub OptionComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFolderOptions.SelectedIndexChanged, cboFileOptions.SelectedIndexChanged
        ClearAllErrors()
        Me.IsDirty = True
    End Sub

    Private Sub TruncationLengthCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxFileNameLengthCheckBox.CheckedChanged, MaxFolderNameLengthCheckBox.CheckedChanged
        ' Both text boxes are synced from their own check boxes, whichever check box raised the
        ' event.
        MaxFileNameLengthTextBox.Enabled = MaxFileNameLengthCheckBox.Checked
        MaxFolderNameLengthTextBox.Enabled = MaxFolderNameLengthCheckBox.Checked
        ClearAllErrors()
        IsDirty = True
    End Sub

    Private Sub TruncationLengthTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MaxFileNameLengthTextBox.KeyPress, MaxFolderNameLengthTextBox.KeyPress
        ' Only digits and control keys such as backspace are accepted. Text that arrives another
        ' way, such as pasting, does not pass through this handler, so ValidateTruncationRule
        ' still parses the text and checks its range.
        If Not (Char.IsDigit(e.KeyChar)) And (Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TruncationLengthTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaxFileNameLengthTextBox.TextChanged, MaxFolderNameLengthTextBox.TextChanged
        ClearAllErrors()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Each checked length must parse as an Int32 within 1 to 128. For example, "0" fails the lower
    ''' bound, "200" gets the upper-bound message, and "99999999999" throws on conversion and gets
    ''' the same message as a non-positive value. In Finally, the failing box gets focus with its
    ''' text selected.
    ''' </summary>
    Private Function ValidateTruncationRule() As Boolean
        Dim isValid As Boolean = True
        If MaxFileNameLengthCheckBox.Checked Then
            Try
                _maxFileNameLength = 0
                _maxFileNameLength = System.Convert.ToInt32(MaxFileNameLengthTextBox.Text)
                If (_maxFileNameLength <= 0) Then
                    SetError(MaxFileNameLengthTextBox, My.Resources.Dialogs.csy)
                    isValid = False
                ElseIf (_maxFileNameLength > 128) Then
                    SetError(MaxFileNameLengthTextBox, My.Resources.Dialogs.csz)
                    isValid = False
                End If
            Catch ex As Exception
                SetError(MaxFileNameLengthTextBox, My.Resources.Dialogs.csy)
                isValid = False
            Finally
                If Not isValid Then
                    MaxFileNameLengthTextBox.Focus()
                    MaxFileNameLengthTextBox.SelectAll()
                End If
            End Try
        End If
        ' The folder length is checked only if the file length passed. This way at most one error
        ' is set and only one box takes focus.
        If isValid Then
            If MaxFolderNameLengthCheckBox.Checked Then
                Try
                    _maxFolderNameLength = 0
                    _maxFolderNameLength = System.Convert.ToInt32(MaxFolderNameLengthTextBox.Text)
                    If (_maxFolderNameLength <= 0) Then
                        SetError(MaxFolderNameLengthTextBox, My.Resources.Dialogs.cta)
                        isValid = False
                    ElseIf (_maxFolderNameLength > 128) Then
                        SetError(MaxFolderNameLengthTextBox, My.Resources.Dialogs.csz)
                        isValid = False
                    End If
                Catch ex As Exception
                    SetError(MaxFolderNameLengthTextBox, My.Resources.Dialogs.cta)
                    isValid = False
                Finally
                    If Not isValid Then
                        MaxFolderNameLengthTextBox.Focus()
                        MaxFolderNameLengthTextBox.SelectAll()
                    End If
                End Try
            End If
        End If
        Return isValid
    End Function

    Private Function ValidateMaxNameLengthTextBox(ByVal txtSender As System.Windows.Forms.TextBox) As String

    End Function

End Class
End Namespace
