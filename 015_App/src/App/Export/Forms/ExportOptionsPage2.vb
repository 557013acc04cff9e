' Provides a wizard page where the user chooses how an export task picks its metadata. The choice
' is either column-based (all columns, user-defined columns, or a typed list of column names) or
' view-based (default view, all views, or a typed list of view names). Load copies the shared
' TaskSettings into the radio buttons and text boxes. Validate stops the page when the enabled
' list box is blank or holds text the user did not type, and Save writes the controls back into
' the same TaskSettings object. The CheckedChanged, GotFocus and TextChanged handlers keep the
' following in step with the controls: panel visibility, text box enabling and colour, the dirty
' flag, and navigation. A text box whose Tag is non-empty is treated throughout as holding text
' the user did not enter.
Imports Pelvera.SPListX.Exporting.Model


Namespace App.Export.Forms
Friend Class ExportOptionsPage2
    Implements WizardViews.IPage

#Region "Class Level Variables"

    ''' <summary>
    ''' Settings object for the task; Load reads from it and Save writes into it.
    ''' </summary>
    Private m_currentTaskSettings As TaskSettings
    ''' <summary>
    ''' Taken once in the constructor from the task settings; Load and ExportOptionChecked read
    ''' through these fields, while Save goes through m_currentTaskSettings.
    ''' </summary>
    Private m_ViewOptions As ViewOptions
    Private m_Metadata As MetadataOptions

#End Region 'Class Level Variables

#Region "Constructors"

    ''' <summary>
    ''' The fields are assigned before InitializeComponent, so any CheckedChanged handler raised
    ''' while the controls are set up finds m_ViewOptions already in place.
    ''' </summary>
    Friend Sub New(ByVal viewName As String, ByVal taskSettings As TaskSettings)
        MyBase.New(viewName)
        m_currentTaskSettings = taskSettings
        m_ViewOptions = m_currentTaskSettings.ViewOptions
        m_Metadata = m_currentTaskSettings.Metadata
        ' View-only mode is switched off every time this page is constructed, whatever the stored
        ' setting was.
        m_currentTaskSettings.ViewOptions.IsViewOnly = False
        InitializeComponent()
        ' ToBitmap gives each picture box its own bitmap, so the 16x16 icon can be disposed at the
        ' end of the Using block.
        Using infoIcon As New Icon(SystemIcons.Information, 16, 16)
            AllColumnsPictureBox.Image = infoIcon.ToBitmap()
            UserDefinedColumnsPictureBox.Image = infoIcon.ToBitmap()
        End Using
    End Sub

#End Region 'Constructors

#Region "IPage Interface Implementation"

#Region "IPage Properties"

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IPage.SupportsBack
        Get
            ' Back is offered only when the navigator has a previous view name.
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IPage.SupportsFinish
        Get
            ' Finish and Next test the same name with opposite results, so exactly one of them is
            ' offered: Finish when there is no next view, Next otherwise.
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IPage.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IPage.ValidateOnBack
        Get
            ' Going back skips Validate, so the user can leave this page with a blank list.
            Return False
        End Get
    End Property

#End Region 'IPage Properties

#Region "IPage Methods"

    ''' <summary>
    ''' Checking radio buttons here raises their CheckedChanged handlers, which set panel
    ''' visibility, text box enabling and the dirty flag as a side effect.
    ''' </summary>
    Public Overrides Sub Load()

        Try
            If m_Metadata.MetadataType = MetadataOptions.ExportMetadataType.ColumnBased Then
                ExportColumnBased.Checked = True
                Select Case m_Metadata.ExportMetadataColumns
                    Case MetadataOptions.ExportMetadataColumnsOptions.AllColumns
                        ExportAllColumnsOption.Checked = True

                    Case MetadataOptions.ExportMetadataColumnsOptions.ExportUserDefinedColumns
                        ExportAllUserDefinedColumnsOption.Checked = True

                    Case MetadataOptions.ExportMetadataColumnsOptions.ExportSelectedColumns
                        ExportSelectedOption.Checked = True
                        SelectedColumnsTextBox.Text = ""
                        ' Rebuilds the column list from the settings: each trimmed, non-blank name
                        ' followed by ReportStrings.ColumnSeparator(). For example, stored " Title
                        ' ", "" and "Author" give two entries, Title and Author.
                        For Each selColumn As String In m_currentTaskSettings.Metadata.MetadataColumns
                            selColumn = selColumn.Trim()
                            If selColumn <> String.Empty Then
                                SelectedColumnsTextBox.AppendText(selColumn & ReportStrings.ColumnSeparator())
                            End If
                            ' The caret is moved back to the start after each append, so the box
                            ' shows its first entry.
                            SelectedColumnsTextBox.SelectionStart = 0
                        Next

                End Select
            Else
                ExportViewBased.Checked = True
                Select Case m_ViewOptions.ViewColumnOptionType
                    Case ViewOptions.ExportViewOption.DefaultView
                        DefaultViewOption.Checked = True

                    Case ViewOptions.ExportViewOption.AllView
                        AllViewOption.Checked = True

                    Case ViewOptions.ExportViewOption.SpecifiedView
                        SpecifiedViewOption.Checked = True
                        SelectedViewsTextBox.Text = ""
                        ' View names are listed one per line; blank names are skipped as for
                        ' columns.
                        For Each selView As String In m_currentTaskSettings.ViewOptions.ViewNames
                            selView = selView.Trim()
                            If selView <> String.Empty Then
                                SelectedViewsTextBox.AppendText(selView & _
                                    Environment.NewLine)
                            End If
                        Next
                        SelectedViewsTextBox.SelectionStart = 0

                End Select
            End If
        Catch ex As Exception
            ' A failure is only logged. The Finally block still runs the base Load and marks the
            ' page dirty, leaving whatever controls were set before the error.
            Logging.LogManager.Instance.WriteToLog("ExportOptionsPage2", ReportStrings.LoadErrorText(), ex.Message)
        Finally
            MyBase.Load()
            Me.IsDirty = True
        End Try
    End Sub

    Public Overrides Function Validate() As Boolean
        ' Only the list box of the active mode is checked, and only while it is enabled, which
        ' happens only when its typed-list option is checked.
        If ExportColumnBased.Checked Then
            If SelectedColumnsTextBox.Enabled() Then
                ' A non-empty Tag marks text the user did not type, so it is discarded and then
                ' counts as blank. An unset Tag compares equal to the empty string here. Clearing
                ' the text raises TextChanged, which also resets the Tag and colour.
                If SelectedColumnsTextBox.Tag <> String.Empty Then
                    SelectedColumnsTextBox.Text = String.Empty
                End If
                ' Whitespace-only text counts as empty: the message is shown, focus returns to the
                ' box and False is returned.
                If SelectedColumnsTextBox.Text.Trim() = String.Empty Then
                    ShowMessageBox(SelectedColumnsTextBox, ReportStrings.NoColumnsMessage(), ReportStrings.MessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    SelectedColumnsTextBox.Focus()
                    Validate = False
                    Exit Function
                End If
            End If
        Else
            If SelectedViewsTextBox.Enabled() Then
                ' Same rule as for the column box, applied to the view list.
                If SelectedViewsTextBox.Tag <> String.Empty Then
                    SelectedViewsTextBox.Text = String.Empty
                End If
                If SelectedViewsTextBox.Text.Trim() = String.Empty Then
                    ShowMessageBox(SelectedViewsTextBox, ReportStrings.NoViewsMessage(), ReportStrings.MessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    SelectedViewsTextBox.Focus()
                    Validate = False
                    Exit Function
                End If
            End If
        End If
        Return True
    End Function

    Public Overrides Sub Save()
        Try
            If ExportColumnBased.Checked() Then
                m_currentTaskSettings.Metadata.MetadataType = MetadataOptions.ExportMetadataType.ColumnBased
                If Me.ExportAllColumnsOption.Checked Then
                    m_currentTaskSettings.Metadata.ExportMetadataColumns = MetadataOptions.ExportMetadataColumnsOptions.AllColumns
                    ' The name list is cleared for the options that do not use it, so names from
                    ' an earlier typed-list choice are not kept in the settings.
                    m_currentTaskSettings.Metadata.MetadataColumns.Clear()
                ElseIf Me.ExportAllUserDefinedColumnsOption.Checked Then
                    m_currentTaskSettings.Metadata.ExportMetadataColumns = MetadataOptions.ExportMetadataColumnsOptions.ExportUserDefinedColumns
                    m_currentTaskSettings.Metadata.MetadataColumns.Clear()
                ElseIf Me.ExportSelectedOption.Checked Then
                    m_currentTaskSettings.Metadata.ExportMetadataColumns = MetadataOptions.ExportMetadataColumnsOptions.ExportSelectedColumns
                    m_currentTaskSettings.Metadata.MetadataColumns.Clear()
                    ' The whole text is trimmed first, so line breaks at the ends give no empty
                    ' pieces there. Each piece is trimmed again, which removes spaces and any
                    ' leftover line-break characters. Blank lines in the middle are still added as
                    ' empty strings, which Load skips.
                    Dim lines() As String = Me.SelectedColumnsTextBox.Text.Trim().Split(vbCrLf)
                    For Each columnname As String In lines
                        m_currentTaskSettings.Metadata.MetadataColumns.Add(columnname.Trim())
                    Next

                End If
            Else
                m_currentTaskSettings.Metadata.MetadataType = MetadataOptions.ExportMetadataType.ViewBased
                If DefaultViewOption.Checked Then
                    m_currentTaskSettings.ViewOptions.ViewColumnOptionType = ViewOptions.ExportViewOption.DefaultView
                    m_currentTaskSettings.ViewOptions.ViewNames.Clear()
                ElseIf AllViewOption.Checked Then
                    m_currentTaskSettings.ViewOptions.ViewColumnOptionType = ViewOptions.ExportViewOption.AllView
                    m_currentTaskSettings.ViewOptions.ViewNames.Clear()
                ElseIf SpecifiedViewOption.Checked Then
                    m_currentTaskSettings.ViewOptions.ViewColumnOptionType = ViewOptions.ExportViewOption.SpecifiedView
                    m_currentTaskSettings.ViewOptions.ViewNames.Clear()
                    ' View names are split on Environment.NewLine and trimmed in the same way as
                    ' column names.
                    Dim lines() As String = Me.SelectedViewsTextBox.Text.Trim().Split(Environment.NewLine)
                    For Each viewName As String In lines
                        m_currentTaskSettings.ViewOptions.ViewNames.Add(viewName.Trim())

                    Next
                End If
            End If
        Catch ex As Exception
            ' Errors are logged, not rethrown. The Finally block still marks the navigator dirty
            ' and calls the base Save, so settings written before the error are kept.
            Logging.LogManager.Instance.WriteToLog("ExportOptionsPage2", ReportStrings.SaveErrorText(), ex.Message)
        Finally
            Me.Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub 'Save

#End Region 'IPage Methods

#End Region 'IPage Interface Implementation

#Region "Private Methods"

    ''' <summary>
    ''' Text is grey while the Tag is non-empty and normal window text otherwise. The box and its
    ''' label are enabled only when the selected-columns option is checked, which is the condition
    ''' Validate tests through Enabled.
    ''' </summary>
    Private Sub DisableRadioButtonsColumnAll()
        If SelectedColumnsTextBox.Tag = String.Empty Then
            SelectedColumnsTextBox.ForeColor = Color.FromKnownColor(KnownColor.WindowText)

        Else
            SelectedColumnsTextBox.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
        End If
        SelectedColumnsTextBox.Enabled() = ExportSelectedOption.Checked
        DescriptionColumnLabel.Enabled = ExportSelectedOption.Checked
    End Sub

    ''' <summary>
    ''' View-side counterpart: the box and its label are enabled only when the specified-view option
    ''' is checked.
    ''' </summary>
    Private Sub DisableRadioButtonsView()
        If SelectedViewsTextBox.Tag = String.Empty Then
            SelectedViewsTextBox.ForeColor = Color.FromKnownColor(KnownColor.WindowText)

        Else
            SelectedViewsTextBox.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
        End If
        SelectedViewsTextBox.Enabled() = SpecifiedViewOption.Checked
        DescriptionViewLabel.Enabled = SpecifiedViewOption.Checked
    End Sub

    ''' <summary>
    ''' When the enabled box still holds text the user did not type, both Tag and text are cleared
    ''' so typing starts empty; a disabled box keeps its text. Colour and enabling are then
    ''' refreshed.
    ''' </summary>
    Private Sub ColumnSelectedTextBoxGotFocus()
        If SelectedColumnsTextBox.Enabled Then
            If SelectedColumnsTextBox.Tag <> String.Empty Then
                SelectedColumnsTextBox.Tag = String.Empty
                SelectedColumnsTextBox.Text = String.Empty
            End If
        End If
        DisableRadioButtonsColumnAll()
    End Sub

    Private Sub ViewTextBoxGotFocus()
        If SelectedViewsTextBox.Enabled Then
            If SelectedViewsTextBox.Tag <> String.Empty Then
                SelectedViewsTextBox.Tag = String.Empty
                SelectedViewsTextBox.Text = String.Empty
            End If
        End If
        DisableRadioButtonsView()
    End Sub

#End Region 'Private Methods

#Region "Event Handlers"

    ''' <summary>
    ''' Runs for either mode button's CheckedChanged, so it sets both panels' visibility from the
    ''' buttons' current state rather than from the sender.
    ''' </summary>
    Private Sub ExportOptionChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportColumnBased.CheckedChanged, ExportViewBased.CheckedChanged
        ColumnOptionPanel.Visible = ExportColumnBased.Checked
        ViewOptionPanel.Visible = ExportViewBased.Checked

        ' Showing view mode re-reads the view option and names from the settings, which replaces
        ' any unsaved edits in the view controls.
        If ViewOptionPanel.Visible = True Then
            Select Case Me.m_ViewOptions.ViewColumnOptionType
                Case ViewOptions.ExportViewOption.DefaultView
                    DefaultViewOption.Checked = True

                Case ViewOptions.ExportViewOption.AllView
                    AllViewOption.Checked = True

                Case ViewOptions.ExportViewOption.SpecifiedView
                    SpecifiedViewOption.Checked = True
                    SelectedViewsTextBox.Text = ""
                    For Each selView As String In Me.m_currentTaskSettings.ViewOptions.ViewNames
                        selView = selView.Trim()
                        If selView <> String.Empty Then
                            SelectedViewsTextBox.AppendText(selView & _
                                Environment.NewLine)
                        End If
                    Next
                    SelectedViewsTextBox.SelectionStart = 0

            End Select
        End If

    End Sub

    Private Sub ColumnRadioButtonChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportSelectedOption.CheckedChanged, ExportAllUserDefinedColumnsOption.CheckedChanged, ExportAllColumnsOption.CheckedChanged
        'Mark the page as dirty when the radio button is toggled
        Me.IsDirty = True
        ' Navigation is refreshed after the dirty flag is set, and then enabling is updated to
        ' match the new option.
        UpdateNavigation()
        DisableRadioButtonsColumnAll()
    End Sub

    Private Sub ViewSettingsRadioChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DefaultViewOption.CheckedChanged, AllViewOption.CheckedChanged, SpecifiedViewOption.CheckedChanged
        'Mark the page as dirty when the radio button is toggled
        Me.IsDirty = True
        UpdateNavigation()
        DisableRadioButtonsView()
    End Sub

    Private Sub SelectedColumnsTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedColumnsTextBox.GotFocus
        ColumnSelectedTextBoxGotFocus()

    End Sub

    ''' <summary>
    ''' Text changes also run the focus helper. Any change on an enabled box whose Tag is non-empty
    ''' therefore clears both Tag and text at once, so such text stays only while the box is
    ''' disabled.
    ''' </summary>
    Private Sub SelectedColumnsTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedColumnsTextBox.TextChanged
        ColumnSelectedTextBoxGotFocus()
        'Mark the page as dirty when the textbox is changed
        Me.IsDirty = True
        UpdateNavigation()


    End Sub

    Private Sub SelectedViewsTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedViewsTextBox.GotFocus
        ViewTextBoxGotFocus()
    End Sub

    Private Sub SelectedViewsTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedViewsTextBox.TextChanged
        ' Same handling as the column box: the focus helper runs first, then the page is marked
        ' dirty and navigation is refreshed.
        ViewTextBoxGotFocus()
        'Mark the page as dirty when the textbox is changed
        Me.IsDirty = True
        UpdateNavigation()
    End Sub

#End Region 'Event Handlers

End Class
End Namespace
