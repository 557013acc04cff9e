' Lets the user choose which file versions an export includes, and keeps that choice in the
' FileOptions of the TaskSettings passed to the constructor. Load copies the stored VersionType,
' range labels and count into the radio buttons and text boxes. Validate parses and checks
' whichever input is enabled and caches the result in the startVersion, endVersion and numberValue
' fields. Save then writes those cached values back to the options, so Validate must run before
' Save for newly typed values to be stored. The CheckedChanged and TextChanged handlers mark the
' page dirty and enable the panel that belongs to each radio choice.
Imports Pelvera.XPlica.Exporting.Model

Namespace ExportWizard
Partial Public Class ExportVersionPage
    Inherits WizardViews.WizardPageBase
    Implements WizardViews.IWizardPageView

    ''' <summary>
    ''' Parsed range bounds, set by Load or Validate and read by Save; a bound equal to the label
    ''' parsed from Strings2.ªЬ() counts as not entered.
    ''' </summary>
    Private startVersion As RemoteSiteModel.VersionLabelValue
    Private endVersion As RemoteSiteModel.VersionLabelValue
    ''' <summary>
    ''' Held by reference from the task settings, so Save changes the options the rest of the wizard
    ''' sees.
    ''' </summary>
    Private exportFileOptions As FileOptions
    Private exportTaskSettings As TaskSettings
    ''' <summary>
    ''' Shared by the NVersion and NDaysOld modes; only the mode chosen at Save decides which
    ''' VersionType it is saved under.
    ''' </summary>
    Private numberValue As Integer

    Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        Me.exportTaskSettings = settings
        exportFileOptions = Me.exportTaskSettings.FileOptions
        InitializeComponent()
    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPageView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPageView.SupportsFinish
        Get
            ' Finish is offered only on the last page, when the navigator has no next view name.
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPageView.SupportsBack
        Get
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPageView.SupportsNext
        Get
            Return (Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPageView.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub Load()
        Try
            ' Both range boxes are cleared first, so text from an earlier load does not remain
            ' when the stored mode is not Range.
            StartRangeTextBox.Text = String.Empty
            EndRangeTextBox.Text = String.Empty

            Select Case exportFileOptions.VersionType
                Case FileOptions.ExportVersionType.All
                    AllVersionsRadio.Checked = True

                Case FileOptions.ExportVersionType.LastVersion
                    CurrentVersionRadio.Checked = True

                ' LastVersion selects CurrentVersionRadio and FirstVersion selects
                ' LatestVersionRadio; Save uses the same pairing in reverse, so a load followed by
                ' a save keeps the type unchanged.
                Case FileOptions.ExportVersionType.FirstVersion
                    LatestVersionRadio.Checked = True

                Case FileOptions.ExportVersionType.Range
                    SpecificRadio.Checked = True
                    RangeRadio.Checked = True

                    startVersion = RemoteSiteModel.VersionLabelValue.ParseLabel(exportFileOptions.VersionStartRange)
                    endVersion = RemoteSiteModel.VersionLabelValue.ParseLabel(exportFileOptions.VersionEndRange)

                    ' A bound equal to the "not entered" label is shown as an empty box rather
                    ' than as that label's text.
                    StartRangeTextBox.Text = CStr(IIf(startVersion = RemoteSiteModel.VersionLabelValue.ParseLabel(Strings2.ªЬ()), "", startVersion.ToString))
                    EndRangeTextBox.Text = CStr(IIf(endVersion = RemoteSiteModel.VersionLabelValue.ParseLabel(Strings2.ªЬ()), "", endVersion.ToString))

                Case FileOptions.ExportVersionType.NVersion
                    SpecificRadio.Checked = True
                    NumberRadio.Checked = True
                    numberValue = exportFileOptions.VersionNRange
                    NumberTextBox.Text = CStr(exportFileOptions.VersionNRange)

                Case FileOptions.ExportVersionType.NDaysOld
                    SpecificRadio.Checked = True
                    ListedRadio.Checked = True

                    numberValue = exportFileOptions.VersionNRange
                    ListedNumberTextBox.Text = CStr(exportFileOptions.VersionNRange)
            End Select
        Catch ex As Exception
            ' Errors are logged and not rethrown, and the Finally block always runs the base Load.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.ªЭ(), Strings2.GetLogSource(), ex.Message)
        Finally
            MyBase.Load()
        End Try
    End Sub

    Public Overrides Function Validate() As Boolean
        Dim isValid As Boolean = True
        ' The branch is picked by which text boxes are enabled, and that state follows the radio
        ' buttons through the panels that UpdateRangePanels enables; at most one branch runs.
        If StartRangeTextBox.Enabled And EndRangeTextBox.Enabled Then
            startVersion = RemoteSiteModel.VersionLabelValue.ParseLabel(StartRangeTextBox.Text.Trim)
            endVersion = RemoteSiteModel.VersionLabelValue.ParseLabel(EndRangeTextBox.Text.Trim)

            ' A range with neither bound entered is rejected and focus goes to the start box. A
            ' range with only one bound entered passes, because the next check needs both bounds.
            If startVersion = RemoteSiteModel.VersionLabelValue.ParseLabel(Strings2.ªЬ()) AndAlso endVersion = RemoteSiteModel.VersionLabelValue.ParseLabel(Strings2.ªЬ()) Then
                ShowFieldError(StartRangeTextBox, Strings2.ªЮ(), Strings2.ªЯ(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                isValid = False
                StartRangeTextBox.Focus()
                StartRangeTextBox.SelectAll()
            ElseIf Not (startVersion = RemoteSiteModel.VersionLabelValue.ParseLabel(Strings2.ªЬ())) AndAlso Not (endVersion = RemoteSiteModel.VersionLabelValue.ParseLabel(Strings2.ªЬ())) AndAlso startVersion > endVersion Then
                ShowFieldError(EndRangeTextBox, Strings2.ªа(), Strings2.ªЯ(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                isValid = False
                EndRangeTextBox.Focus()
                EndRangeTextBox.SelectAll()
            End If
        ElseIf NumberTextBox.Enabled Then
            ' `Or` evaluates both sides, which is harmless because a failed TryParse leaves
            ' numberValue at 0. So "abc" fails on the parse, "-3" fails the sign check, and "7"
            ' passes with numberValue = 7.
            If Not Integer.TryParse(NumberTextBox.Text.Trim(), numberValue) Or numberValue < 0 Then
                ShowFieldError(NumberTextBox, Strings2.ªЮ(), Strings2.ªЯ(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                isValid = False
                NumberTextBox.Focus()
                NumberTextBox.SelectAll()
            End If
        ElseIf ListedNumberTextBox.Enabled Then
            ' Same check as the number box, but it shows the Strings2.ªб() message.
            If Not Integer.TryParse(ListedNumberTextBox.Text.Trim(), numberValue) Or numberValue < 0 Then
                ShowFieldError(ListedNumberTextBox, Strings2.ªб(), Strings2.ªЯ(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                isValid = False
                ListedNumberTextBox.Focus()
                ListedNumberTextBox.SelectAll()
            End If
        End If

        Return isValid
    End Function

    Public Overrides Sub Save()
        Try
            ' Each fixed mode writes "0" to both range fields and 0 to the count, so values left
            ' over from another mode are not kept.
            If AllVersionsRadio.Checked = True Then
                exportFileOptions.VersionType = FileOptions.ExportVersionType.All
                exportFileOptions.VersionStartRange = CStr(0)
                exportFileOptions.VersionEndRange = CStr(0)
                exportFileOptions.VersionNRange = 0
            ElseIf CurrentVersionRadio.Checked = True Then
                exportFileOptions.VersionType = FileOptions.ExportVersionType.LastVersion
                exportFileOptions.VersionStartRange = CStr(0)
                exportFileOptions.VersionEndRange = CStr(0)
                exportFileOptions.VersionNRange = 0
            ElseIf LatestVersionRadio.Checked = True Then
                exportFileOptions.VersionType = FileOptions.ExportVersionType.FirstVersion
                exportFileOptions.VersionStartRange = CStr(0)
                exportFileOptions.VersionEndRange = CStr(0)
                exportFileOptions.VersionNRange = 0
            ElseIf SpecificRadio.Checked = True Then
                If RangeRadio.Checked = True Then
                    exportFileOptions.VersionType = FileOptions.ExportVersionType.Range
                    ' Uses the bounds cached by Validate or Load, not the current text in the
                    ' boxes.
                    exportFileOptions.VersionStartRange = startVersion.ToString
                    exportFileOptions.VersionEndRange = endVersion.ToString
                    exportFileOptions.VersionNRange = 0

                    ' The boxes are written back in their normalized form, with an unentered bound
                    ' shown as empty.
                    StartRangeTextBox.Text = CStr(IIf(startVersion = RemoteSiteModel.VersionLabelValue.ParseLabel(Strings2.ªЬ()), "", startVersion.ToString))
                    EndRangeTextBox.Text = CStr(IIf(endVersion = RemoteSiteModel.VersionLabelValue.ParseLabel(Strings2.ªЬ()), "", endVersion.ToString))
                ElseIf NumberRadio.Checked = True Then
                    exportFileOptions.VersionType = FileOptions.ExportVersionType.NVersion
                    exportFileOptions.VersionStartRange = CStr(0)
                    exportFileOptions.VersionEndRange = CStr(0)
                    ' numberValue comes from the last Validate, or from Load when the mode was
                    ' unchanged.
                    exportFileOptions.VersionNRange = numberValue
                ElseIf ListedRadio.Checked = True Then
                    exportFileOptions.VersionType = FileOptions.ExportVersionType.NDaysOld
                    exportFileOptions.VersionStartRange = CStr(0)
                    exportFileOptions.VersionEndRange = CStr(0)
                    exportFileOptions.VersionNRange = numberValue
                End If
            End If
        Catch ex As Exception
            ' Save errors are logged and swallowed, and the base Save still runs in Finally.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.ªЭ(), Strings2.ehz(), ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub

    Private Sub Radiobuttons_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpecificRadio.CheckedChanged, AllVersionsRadio.CheckedChanged, LatestVersionRadio.CheckedChanged, CurrentVersionRadio.CheckedChanged
        ' Every selection change marks the page dirty and clears any field error shown by Validate
        ' before the panels are re-enabled.
        IsDirty = True
        ClearError()
        UpdateVersionOptionsPanel()
    End Sub

    Private Sub RadiobuttonsForRange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListedRadio.CheckedChanged, NumberRadio.CheckedChanged, RangeRadio.CheckedChanged
        IsDirty = True
        ClearError()
        UpdateRangePanels()
    End Sub

    ''' <summary>
    ''' Typing into any box also re-runs UpdateRangePanels, so panel state stays tied to the current
    ''' radio selection.
    ''' </summary>
    Private Sub Txtboxes_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EndRangeTextBox.TextChanged, StartRangeTextBox.TextChanged, ListedNumberTextBox.TextChanged, NumberTextBox.TextChanged
        IsDirty = True
        ClearError()
        UpdateRangePanels()
    End Sub

    Private Sub UpdateVersionOptionsPanel()
        ' The sub-choice panel is usable only while SpecificRadio is checked.
        VersionOptionsPanel.Enabled = SpecificRadio.Checked
    End Sub

    Private Sub UpdateRangePanels()
        ' Each panel is enabled only while its own radio button is checked. Validate reads this
        ' enabled state to pick which input to check.
        RangePanel.Enabled = RangeRadio.Checked
        NumberPanel.Enabled = NumberRadio.Checked
        ListedPanel.Enabled = ListedRadio.Checked
    End Sub

End Class
End Namespace
