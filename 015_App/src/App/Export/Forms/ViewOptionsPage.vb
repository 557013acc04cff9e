' Lets the user choose how list views are exported: no views, the default view, all views, or a
' typed list of view names. The constructor binds the page to the task's ViewOptions. Load copies
' the stored choice into the radio buttons and text box, Validate requires at least one name while
' the text box is enabled, and Save writes the choice and names back. The text box's Tag acts as a
' placeholder flag: while it is non-empty, the text is drawn gray and is discarded on focus, on
' edit or during validation.
Imports Pelvera.SPListX.Exporting.Model

Namespace App.Export.Forms
Friend Class ViewOptionsPage
    Inherits WizardViews.WizardPageBase

#Region " Friend Variables "
    Friend oTaskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings
    Friend oViewOptions As Pelvera.SPListX.Exporting.Model.ViewOptions
#End Region

#Region " Public Constructors "
    Friend Sub New(ByVal sViewName As String, ByVal oTask As Pelvera.SPListX.Exporting.Model.TaskSettings)
        MyBase.new(sViewName)
        oTaskSettings = oTask
        ' This is the same object as oTaskSettings.ViewOptions, so Save's writes through either
        ' field reach the task settings.
        oViewOptions = oTaskSettings.ViewOptions
        InitializeComponent()
        ' Runs on every construction, whatever value the settings held before.
        oTaskSettings.ViewOptions.IsViewOnly = True
    End Sub
#End Region

#Region " Public Overriden Istance Properties "
    Public Overrides ReadOnly Property SupportsBack() As Boolean
        Get
            ' Back is offered only when the navigator names a previous view, and Finish and Next
            ' split on whether a next view exists.
            Return Me.Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsCancel() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsFinish() As Boolean
        Get
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsNext() As Boolean
        Get
            Return Me.Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public Overrides ReadOnly Property ValidateOnBack() As Boolean
        Get
            Return False
        End Get
    End Property
#End Region

#Region " Public Overriden Methods "
    Public Overrides Sub Load()
        Try
            ' If the stored type matches none of the four cases, no radio button is checked.
            Select Case oViewOptions.ViewOptionType
                Case ViewOptions.ExportViewOption.NoViewOption
                    Me.DoNotExportViewOption.Checked = True
                Case ViewOptions.ExportViewOption.DefaultView
                    Me.DefaultViewOption.Checked = True
                Case ViewOptions.ExportViewOption.AllViews
                    Me.AllViewOption.Checked = True
                Case ViewOptions.ExportViewOption.SpecifyViews
                    Me.SpecifiedViewOption.Checked = True

                    Me.SelectedViewsTextBox.Text = ""
                    ' Blank or whitespace-only names are skipped, and each kept name ends with a
                    ' newline, so {" A ", "", "B"} becomes "A", newline, "B", newline.
                    For Each sViewName As String In Me.oTaskSettings.ViewOptions.ViewNames
                        sViewName = sViewName.Trim()
                        ' remove empty item.
                        If (sViewName <> String.Empty) Then
                            SelectedViewsTextBox.AppendText(sViewName + Environment.NewLine)
                        End If
                    Next

                    SelectedViewsTextBox.SelectionStart = 0
            End Select
        Catch oException As Exception
            Logging.LogManager.Instance.WriteToLog("ViewOptionsPage.Load", CStr(61028), oException.Message)
        Finally
            ' Runs even after a logged failure, so the base load still happens and the page is
            ' still marked dirty.
            MyBase.Load()
            Me.IsDirty = True
        End Try
    End Sub

    Public Overrides Function Validate() As Boolean
        ' Enabled follows SpecifiedViewOption.Checked, so names are checked only for that choice.
        ' Placeholder text counts as no entry: it is cleared so that the empty check below rejects
        ' it.
        If SelectedViewsTextBox.Enabled Then
            If SelectedViewsTextBox.Tag <> String.Empty Then
                SelectedViewsTextBox.Text = String.Empty
            End If

            If SelectedViewsTextBox.Text.Trim() = String.Empty Then
                ShowVisualAssistance(SelectedViewsTextBox, "Error: View Names", "Please enter at least one view name.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                SelectedViewsTextBox.Focus()
                Return False
            End If
        End If
        Return True
    End Function

    Public Overrides Sub Save()
        Try
            Dim stViewNames() As String
            Dim stViewName As String

            ' The mask is reset to Default first, and only the no-views branch changes it to
            ' NameOnly.
            oTaskSettings.Metadata.MetadataFileNameMaskSelection = MetadataOptions.MetadataFileNameConventions.Default

            If DoNotExportViewOption.Checked Then
                oTaskSettings.ViewOptions.ViewOptionType = ViewOptions.ExportViewOption.NoViewOption
                oTaskSettings.Metadata.MetadataFileNameMaskSelection = MetadataOptions.MetadataFileNameConventions.NameOnly
                oTaskSettings.ViewOptions.ViewNames.Clear()

            ElseIf DefaultViewOption.Checked Then
                oViewOptions.ViewOptionType = ViewOptions.ExportViewOption.DefaultView
                oTaskSettings.ViewOptions.ViewNames.Clear()

            ElseIf AllViewOption.Checked Then
                oViewOptions.ViewOptionType = ViewOptions.ExportViewOption.AllViews
                oTaskSettings.ViewOptions.ViewNames.Clear()

            ElseIf SpecifiedViewOption.Checked Then
                oViewOptions.ViewOptionType = ViewOptions.ExportViewOption.SpecifyViews
                oTaskSettings.ViewOptions.ViewNames.Clear()
                ' Trimming the whole text first drops the trailing newline that Load appended.
                ' Each piece is trimmed again below, which strips leftover line-break characters
                ' around the names.
                stViewNames = SelectedViewsTextBox.Text.Trim().Split(Environment.NewLine)
                For Each stViewName In stViewNames
                    oViewOptions.ViewNames.Add(stViewName.Trim())
                Next
            End If
        Catch oException As Exception
            Logging.LogManager.Instance.WriteToLog("ViewOptionsPage.Save", CStr(61035), oException.Message)
        Finally
            ' Runs in Finally so that the navigator is marked dirty and the base save happens even
            ' when an exception was logged.
            Me.Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub
#End Region

#Region " Private Functions "
    ''' <summary>
    ''' Gray text marks placeholder content, shown whenever Tag is non-empty. The box and its label
    ''' are usable only when the specified-views option is checked.
    ''' </summary>
    Private Sub EnableDisableSelectedViews()
        If (SelectedViewsTextBox.Tag = String.Empty) Then
            SelectedViewsTextBox.ForeColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.WindowText)
        Else
            SelectedViewsTextBox.ForeColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.GrayText)
        End If
        SelectedViewsTextBox.Enabled = SpecifiedViewOption.Checked
        DescriptionLabel.Enabled = SpecifiedViewOption.Checked
    End Sub

    ''' <summary>
    ''' Tag is cleared before Text because clearing Text raises TextChanged, which calls this method
    ''' again. With Tag already empty, that nested call only refreshes the colour and enabled state.
    ''' </summary>
    Private Sub RestoreSelectedViews()
        If SelectedViewsTextBox.Enabled = True Then
            If SelectedViewsTextBox.Tag <> String.Empty Then
                SelectedViewsTextBox.Tag = String.Empty
                SelectedViewsTextBox.Text = String.Empty
            End If
        End If
        EnableDisableSelectedViews()
    End Sub
#End Region

#Region " Private Eventhandlers "
    Private Sub FieldOptions_Changed(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles SpecifiedViewOption.CheckedChanged, DoNotExportViewOption.CheckedChanged, AllViewOption.CheckedChanged, DefaultViewOption.CheckedChanged
        ' Any change in the view-option radio buttons marks the page dirty, refreshes the wizard
        ' buttons and re-enables or disables the name box.
        Me.IsDirty = True
        RefreshButtons()
        EnableDisableSelectedViews()
    End Sub

    Private Sub DescriptionTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles SelectedViewsTextBox.GotFocus
        RestoreSelectedViews()
    End Sub

    Private Sub DescriptionTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles SelectedViewsTextBox.TextChanged
        ' Typing into the box also drops placeholder content and marks the page dirty.
        RestoreSelectedViews()
        IsDirty = True
        RefreshButtons()
    End Sub
#End Region


End Class
End Namespace
