' Edits the view-export part of a task's metadata as one page of a wizard. Load copies the export
' mode, the selected view names and the existing-view option from the shared TaskSettings into
' radio buttons and a multi-line text box. Validate requires at least one name while the text box
' is active, and Save writes the controls back into the same settings object. The control event
' handlers mark the page dirty, clear errors and re-run InvalidateViewTextBox, which keeps the
' text box and overwrite options enabled only for the modes that use them. A non-empty Tag on the
' text box marks its content as example text rather than user input.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica.Exporting.Model
Imports System.Windows.Forms
Imports System

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
    Friend Class ListViewsSettingsView
        Inherits FormView
        Implements IWizardViewTransition

        ''' <summary>
        ''' Reference to the caller's settings object; Save writes into its Metadata in place rather
        ''' than returning anything.
        ''' </summary>
        Private _taskSettings As TaskSettings
        Private _metadata As Exporting.Model.MetadataSettings

        Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName)
            _taskSettings = settings
            _metadata = _taskSettings.Metadata
            InitializeComponent()
        End Sub

        Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish

            Get
                ' Finish is offered on the last view (no next view name), or, through a
                ' non-short-circuit Or, whenever the wizard's object is reported as not new.
                Return Navigator.NextViewName = [String].Empty Or Not TaskWizardManager.GetWizardObjectIsNewValue(ParentForm)
            End Get
        End Property

        Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
            Get
                Return Navigator.PreviousViewName <> [String].Empty
            End Get
        End Property

        Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
            Get
                Return Navigator.NextViewName <> [String].Empty
            End Get
        End Property

        Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property

        Public Overrides Sub Load()
            ' Any exception is logged and swallowed, and Finally still runs the base Load, so the
            ' page shows whatever controls were set before the failure.
            Try
                Dim isSharePointView As ExportSharePointViewsOptions
                isSharePointView = _metadata.ExportSharePointViews
                Select Case isSharePointView
                    Case ExportSharePointViewsOptions.NoViews
                        DoNotMigrateViewsOption.Checked = True
                    Case ExportSharePointViewsOptions.AllViews
                        MigrateAllViewsOption.Checked = True
                    Case ExportSharePointViewsOptions.SelectedViews
                        MigrateSelectedViewOption.Checked = True
                        Me.SelectedViewsTextBox.Text = ""
                        ' Names are trimmed, blanks are dropped, and each name is followed by
                        ' vbNewLine (CR+LF), the separator Save splits on. For example, Views {"
                        ' A", "", "B"} becomes "A\r\nB\r\n".
                        For Each view As String In _taskSettings.Metadata.Views
                            view = view.Trim
                            If view <> String.Empty Then
                                Me.SelectedViewsTextBox.AppendText(view & vbNewLine)
                            End If
                        Next
                        ' Puts the caret at the start so the box shows the first name.
                        Me.SelectedViewsTextBox.SelectionStart = 0
                End Select

                ' Any other viewOption value leaves both radio buttons in their designed state.
                Select Case _metadata.viewOption
                    Case Exporting.Model.MetadataSettings.ExistingViewSettingsOptions.Ignore
                        Me.DonotOverwriteOption.Checked = True
                    Case Exporting.Model.MetadataSettings.ExistingViewSettingsOptions.Overwrite
                        Me.OverwriteViewOption.Checked = True
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(ListViewsSettingsView), LogMessages.wfbp, ex.Message)
            Finally
                MyBase.Load()
            End Try
        End Sub

        Public Overrides Function Validate() As Boolean

            If Me.SelectedViewsTextBox.Enabled Then
                ' Example text is emptied first, so the check below rejects it as if nothing had
                ' been typed.
                If Me.SelectedViewsTextBox.Tag <> String.Empty Then
                    Me.SelectedViewsTextBox.Text = [String].Empty
                End If
                If (Me.SelectedViewsTextBox.Text.Trim = String.Empty) Then
                    ShowErrorMessage(Me.SelectedViewsTextBox, LogMessages.wfnpna, SharedResource.taskRequired, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.SelectedViewsTextBox.Focus()
                    Return False
                End If
            End If

            Return True
        End Function

        Public Overrides Sub Save()
            Try
                If DoNotMigrateViewsOption.Checked Then
                    _taskSettings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.NoViews
                    _taskSettings.Metadata.Views.Clear()
                ElseIf MigrateAllViewsOption.Checked Then
                    _taskSettings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.AllViews
                    _taskSettings.Metadata.Views.Clear()
                ElseIf MigrateSelectedViewOption.Checked Then
                    _taskSettings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.SelectedViews
                    _taskSettings.Metadata.Views.Clear()

                    ' Text.Trim drops the trailing line break. Splitting on CR leaves each
                    ' following LF at the start of the next piece, and view.Trim removes it:
                    ' "A\r\nB\r\n" becomes "A\r\nB", then {"A", "\nB"}, then {"A", "B"}.
                    For Each view In Me.SelectedViewsTextBox.Text.Trim.Split(New Char() {ControlChars.Cr})
                        _taskSettings.Metadata.Views.Add(view.Trim)
                    Next

                Else
                    ' With no radio button checked, the settings fall back to exporting no views.
                    _taskSettings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.NoViews
                    _taskSettings.Metadata.Views.Clear()
                End If

                ' The option is only written while the overwrite radio button is enabled;
                ' otherwise the stored viewOption keeps its previous value.
                If Me.OverwriteViewOption.Enabled Then
                    If Me.DonotOverwriteOption.Checked Then
                        _taskSettings.Metadata.viewOption = Exporting.Model.MetadataSettings.ExistingViewSettingsOptions.Ignore
                    Else
                        _taskSettings.Metadata.viewOption = Exporting.Model.MetadataSettings.ExistingViewSettingsOptions.Overwrite
                    End If
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(ListViewsSettingsView), LogMessages.wflg, ex.Message)
            Finally
                ' The base Save runs even when writing the settings failed.
                MyBase.Save()
            End Try
        End Sub

        Private Sub SelectedViewsTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedViewsTextBox.GotFocus
            ClearExampleText()
        End Sub

        ''' <summary>
        ''' Switching export mode re-evaluates which controls are enabled, so the text box is usable
        ''' only in the selected-views mode.
        ''' </summary>
        Private Sub ExportVersionOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MigrateSelectedViewOption.CheckedChanged, DoNotMigrateViewsOption.CheckedChanged, MigrateAllViewsOption.CheckedChanged
            IsDirty = True
            ClearError()
            InvalidateViewTextBox()
        End Sub

        ''' <summary>
        ''' If the box still holds example text, ClearExampleText resets Tag and Text. Setting Text
        ''' raises TextChanged again, and that second pass finds Tag empty and only marks the page
        ''' dirty.
        ''' </summary>
        Private Sub SelectedViewsTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedViewsTextBox.TextChanged
            ClearExampleText()
            IsDirty = True
            ClearError()
        End Sub

        Private Sub InvalidateViewTextBox()
            ' Gray text marks example content; once Tag is cleared, the normal window text color
            ' is used.
            If Me.SelectedViewsTextBox.Tag = String.Empty Then
                Me.SelectedViewsTextBox.ForeColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.WindowText)
            Else
                Me.SelectedViewsTextBox.ForeColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.GrayText)
            End If
            Me.SelectedViewsTextBox.Enabled = Me.MigrateSelectedViewOption.Checked
            Me.SelectedViewsDescriptionLabel.Enabled = Me.MigrateSelectedViewOption.Checked
            ' The overwrite choice applies to both modes that export views.
            Me.ViewOptionLabel.Enabled = Not Me.DoNotMigrateViewsOption.Checked
            Me.OverwriteViewOptionPanel.Enabled = Not Me.DoNotMigrateViewsOption.Checked
        End Sub

        Private Sub ClearExampleText()
            ' Only an enabled box is cleared, so example text survives while another mode is
            ' selected.
            If Me.SelectedViewsTextBox.Enabled Then
                If Me.SelectedViewsTextBox.Tag <> String.Empty Then
                    Me.SelectedViewsTextBox.Tag = String.Empty
                    Me.SelectedViewsTextBox.Text = [String].Empty
                End If
            End If
            InvalidateViewTextBox()
        End Sub
    End Class
End Namespace
