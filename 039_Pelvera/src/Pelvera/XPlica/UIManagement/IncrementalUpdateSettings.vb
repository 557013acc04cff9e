' A dialog for the incremental-update settings of a task: which reference template to use, and
' whether updates follow the task scheduler or a "what's changed" rule with a change type and, for
' one type, a day count. The constructor keeps the caller's TaskSettings, Load copies them into
' the controls, and OK validates the input and copies the choices into fields exposed by read-only
' properties. The template list is filled only inside the ProcessStart handler, which runs when
' StartProcess is called with the name ba.bly(). Load calls it, and so does the manage-templates
' button, which also needs SetLaunch to have been called first.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.XPlica.Exporting

Namespace Pelvera.XPlica.UIManagement
Public Class IncrementalUpdateSettings
    ''' <summary>
    ''' Rebuilt on each list refresh; its Profiles supply every combo entry after the fixed first
    ''' one.
    ''' </summary>
    Dim _defaultReferenceMapping As DefaultReferenceMapping
    ''' <summary>
    ''' Raises ProcessStart, which this form handles to fill the template combo.
    ''' </summary>
    WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.Custom)
    Dim _tmp As Pelvera.DMS.ITemplateManager

    ''' <summary>
    ''' Acts only on the process name ba.bly() and ignores any other. It clears the combo, adds a
    ''' fixed first entry and each profile name, then selects the ba.bfw() entry. If that entry is
    ''' missing, FindStringExact gives -1 and the selection is cleared.
    ''' </summary>
    Private Sub processStatusUpdater_ProccessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Select Case e.ProcessName
            Case ba.bly()
                cmbReferenceTemplates.Items.Clear()
                cmbReferenceTemplates.Items.Add(ba.cji())
                _defaultReferenceMapping = New DefaultReferenceMapping(False)
                For Each t As String In _defaultReferenceMapping.Profiles()
                    cmbReferenceTemplates.Items.Add(t)
                Next
                cmbReferenceTemplates.SelectedIndex = cmbReferenceTemplates.FindStringExact(ba.bfw())
        End Select
    End Sub

    Private Sub btnManageTemplates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnManageTemplates.Click
        ' The text is saved before the list is rebuilt, so the user's choice can be restored
        ' afterwards.
        Dim selectedName As String = cmbReferenceTemplates.Text
        _tmp.Launch(1, 0, "")
        processStatusUpdater.StartProcess(Me, ba.bly(), Nothing)
        ' If the saved name is gone after templates were managed, index 0 (the fixed first entry)
        ' is selected instead.
        cmbReferenceTemplates.SelectedIndex = cmbReferenceTemplates.FindStringExact(selectedName)
        If cmbReferenceTemplates.SelectedIndex = -1 Then
            cmbReferenceTemplates.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Must be called before the manage-templates button is clicked, because the click uses _tmp
    ''' directly.
    ''' </summary>
    Public Sub SetLaunch(ByVal temp As Pelvera.DMS.ITemplateManager)
        _tmp = temp
    End Sub
    Private Sub IncrementalUpdateSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Window redraw is suspended while the controls are filled, and the Finally block
            ' always releases it with IntPtr.Zero, even after an error.
            GridView.LockWindowUpdate(Me.Handle)
            Dim i As Integer = -1
            processStatusUpdater.StartProcess(Me, ba.bly(), Nothing)
            ' Selects the default entry first, then replaces it with the saved template name only
            ' if that name is found.
            i = cmbReferenceTemplates.FindStringExact(ba.bfw())
            cmbReferenceTemplates.SelectedIndex = i
            If Not String.IsNullOrEmpty(_taskSettings.ItemOptions.ReferenceTemplateName.Trim()) Then
                i = cmbReferenceTemplates.FindStringExact(_taskSettings.ItemOptions.ReferenceTemplateName.Trim())
                If i <> -1 Then
                    cmbReferenceTemplates.SelectedIndex = i
                End If
            End If
            ' Day controls start hidden and the combo starts disabled. Checking ChangedRadioButton
            ' below raises CheckedChanged, which enables the combo again.
            nDaysTxtBox.Visible = False
            daysLabel.Visible = False
            ChangedComboBox.Enabled = False
            XPlicaRadioButton.Checked = IIf(_taskSettings.IncrementalMode = Model.IncrementalModes.TaskScheduler, True, False)
            ChangedRadioButton.Checked = IIf(_taskSettings.IncrementalMode = Model.IncrementalModes.WhatsChanged, True, False)
            ' A saved mode that matches neither value falls back to the scheduler option.
            If XPlicaRadioButton.Checked = False And ChangedRadioButton.Checked = False Then
                XPlicaRadioButton.Checked = True
            End If
            ' Setting SelectedIndex raises SelectedIndexChanged, which shows or hides the day
            ' controls. The index order here must match the Select Case in cmdOK_Click, e.g.
            ' Document_Checked_In is 6 and Last_Modified_Before is 8.
            ChangedComboBox.SelectedIndex = 0
            If ChangedRadioButton.Checked Then
                Select Case _taskSettings.ChangedType
                    Case Model.ChangedTypes.Document_Arrived
                        ChangedComboBox.SelectedIndex = 0
                    Case Model.ChangedTypes.Document_Moved
                        ChangedComboBox.SelectedIndex = 1
                    Case Model.ChangedTypes.Document_Updated
                        ChangedComboBox.SelectedIndex = 2
                    Case Model.ChangedTypes.Document_Metadata_Changed
                        ChangedComboBox.SelectedIndex = 3
                    Case Model.ChangedTypes.Document_Approval_Changed
                        ChangedComboBox.SelectedIndex = 4
                    Case Model.ChangedTypes.Document_In_Use
                        ChangedComboBox.SelectedIndex = 5
                    Case Model.ChangedTypes.Document_Checked_In
                        ChangedComboBox.SelectedIndex = 6
                    Case Model.ChangedTypes.Document_Rendition_Created
                        ChangedComboBox.SelectedIndex = 7
                    Case Model.ChangedTypes.Last_Modified_Before
                        ChangedComboBox.SelectedIndex = 8
                    Case Else
                        ChangedComboBox.SelectedIndex = 0
                End Select
                ChangedComboBox.Enabled = True
            End If
            ' NDays is loaded whenever the type is Last_Modified_Before, regardless of mode, so
            ' the box is already filled if the user switches to that type.
            If _taskSettings.ChangedType = Model.ChangedTypes.Last_Modified_Before Then
                nDaysTxtBox.Text = _taskSettings.NDays
            End If
        Catch ex As Exception
            ' Errors are only logged. The dialog stays open with whatever was loaded before the
            ' failure.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.bmf(), ba.Д(), ex.Message)
        Finally
            GridView.LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim Validate As Boolean = True
        ' Validation runs only while the day box is visible, i.e. "what's changed" with index 8.
        ' The checks run in order, and the first failure shows the warning and refocuses the box.
        ' For example, "0" passes the parse but fails the <= 0 test.
        If nDaysTxtBox.Visible Then
            Dim validationCount As Integer
            If String.IsNullOrEmpty(nDaysTxtBox.Text) OrElse String.IsNullOrWhiteSpace(nDaysTxtBox.Text) OrElse String.Equals(ba.aru(), nDaysTxtBox.Text) Then
                MessageBox.Show(ba.dei(), ba.dej(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                nDaysTxtBox.Focus()
                Validate = False
            ElseIf Not System.Text.RegularExpressions.Regex.IsMatch(nDaysTxtBox.Text, ba.dek()) Then
                MessageBox.Show(ba.dei(), ba.dej(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                nDaysTxtBox.Focus()
                Validate = False
            ElseIf Not Integer.TryParse(nDaysTxtBox.Text, validationCount) Then
                MessageBox.Show(ba.dei(), ba.dej(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                nDaysTxtBox.Focus()
                Validate = False
            ElseIf Int32.MaxValue < validationCount OrElse validationCount <= 0 Then
                MessageBox.Show(ba.dei(), ba.dej(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                nDaysTxtBox.Focus()
                Validate = False
            End If
        End If
        If Validate = True Then
            ' The template is taken from the combo text, not the index.
            _templateName = cmbReferenceTemplates.Text
            If XPlicaRadioButton.Checked = True Then
                _incrementalOption = Model.IncrementalModes.TaskScheduler
            ElseIf ChangedRadioButton.Checked = True Then
                _incrementalOption = Model.IncrementalModes.WhatsChanged
                ' This mapping mirrors the one in Load. An index outside 0 to 8 leaves
                ' _changedType at its previous value.
                Select Case ChangedComboBox.SelectedIndex
                    Case 0
                        _changedType = Model.ChangedTypes.Document_Arrived
                    Case 1
                        _changedType = Model.ChangedTypes.Document_Moved
                    Case 2
                        _changedType = Model.ChangedTypes.Document_Updated
                    Case 3
                        _changedType = Model.ChangedTypes.Document_Metadata_Changed
                    Case 4
                        _changedType = Model.ChangedTypes.Document_Approval_Changed
                    Case 5
                        _changedType = Model.ChangedTypes.Document_In_Use
                    Case 6
                        _changedType = Model.ChangedTypes.Document_Checked_In
                    Case 7
                        _changedType = Model.ChangedTypes.Document_Rendition_Created
                    Case 8
                        _changedType = Model.ChangedTypes.Last_Modified_Before
                End Select
                ' NDays is written straight into the caller's settings object, while the other
                ' choices are read back through the properties.
                If ChangedComboBox.SelectedIndex = 8 Then
                    _taskSettings.NDays = nDaysTxtBox.Text
                End If
            End If
            ' Setting DialogResult on a modal form closes it and returns OK to ShowDialog.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closing a modal form without a result makes ShowDialog return Cancel, so none of the
        ' fields are updated.
        Close()
    End Sub
    ''' <summary>
    ''' Keeps a reference to the caller's settings: Load reads it and OK writes NDays into it.
    ''' </summary>
    Public Sub New(ByVal settings As Model.TaskSettings)
        InitializeComponent()
        _taskSettings = settings
    End Sub

    Dim _taskSettings As Model.TaskSettings
    ''' <summary>
    ''' Holds the enum's default until OK succeeds, so callers should read the properties only after
    ''' an OK result.
    ''' </summary>
    Dim _incrementalOption As Model.IncrementalModes
    Public ReadOnly Property IncrementalMode() As Model.IncrementalModes
        Get
            Return _incrementalOption
        End Get
    End Property
    Dim _changedType As Model.ChangedTypes
    Public ReadOnly Property ChangedTypes() As Model.ChangedTypes
        Get
            Return _changedType
        End Get
    End Property
    Dim _templateName As String
    Public ReadOnly Property TemplateName() As String
        Get
            Return _templateName
        End Get
    End Property

    Private Sub ChangedComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangedComboBox.SelectedIndexChanged
        ' Index 8 (Last_Modified_Before) is the only change type that needs a day count.
        If (ChangedComboBox.SelectedIndex = 8) Then
            nDaysTxtBox.Visible = True
            daysLabel.Visible = True
        Else
            nDaysTxtBox.Visible = False
            daysLabel.Visible = False
        End If
    End Sub

    Private Sub ChangedRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangedRadioButton.CheckedChanged
        ' Unchecking hides the day box, which makes cmdOK skip the day validation. Checking it
        ' again shows the box only if index 8 is still selected.
        If (ChangedRadioButton.Checked) Then
            ChangedComboBox.Enabled = True
            If (ChangedComboBox.SelectedIndex = 8) Then
                nDaysTxtBox.Visible = True
                daysLabel.Visible = True
            End If
        Else
            ChangedComboBox.Enabled = False
            nDaysTxtBox.Visible = False
            daysLabel.Visible = False
        End If
    End Sub
End Class
End Namespace
