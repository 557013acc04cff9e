' Lets the user choose which metadata columns an export task includes: none, all, all
' user-defined, or a typed list of names. Load copies the task's MetadataOptions into the radio
' buttons and text box, Validate checks that a list was entered when the list is active, and Save
' writes the choice back to the task's settings. The radio and text-box event handlers keep the
' page dirty and notify the wizard. They also enable the list box only for the selected-columns
' option and show it in grey text while its Tag is non-empty.
Imports Pelvera.Windows.Management
Imports Pelvera.Windows.Application
Namespace App.Export.Forms
Friend Class MetadataColumnsPage
    Inherits WizardViews.WizardPageBase

    Implements WizardViews.IWizardPage

#Region "Fields"

    Private ReadOnly metadataOptions As Pelvera.SPListX.Exporting.Model.MetadataOptions
    Private ReadOnly taskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings

#End Region

    ''' <summary>
    ''' Keeps the task settings and their Metadata object so that Load and Save can read and write
    ''' them later.
    ''' </summary>
    Friend Sub New(ByVal pageName As String, ByVal settings As Pelvera.SPListX.Exporting.Model.TaskSettings)
        MyBase.New(pageName)
        taskSettings = settings
        metadataOptions = taskSettings.Metadata
        Me.InitializeComponent()
        ' The 16x16 information icon is disposed once it has been turned into two bitmaps, one for
        ' each picture box.
        Using infoIcon As New Icon(SystemIcons.Information, 16, 16)
            Me.AllColumnsPictureBox.Image = infoIcon.ToBitmap()
            Me.UserDefinedColumnsPictureBox.Image = infoIcon.ToBitmap()
        End Using
    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
        Get
            ' Finish is offered only on the last page, when the navigator reports no next view.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPage.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPage.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub Load()
        Try
            ' Setting a radio button raises CheckedChanged, which enables or disables the list box
            ' to match. An unknown value leaves the radios as they were designed.
            Select Case metadataOptions.ExportMetadataColumns
                Case Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.DoNotExport
                    Me.DoNotExportColumnsOption.Checked = True
                Case Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.ExportAllColumns
                    Me.ExportAllColumnsOption.Checked = True
                Case Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.ExportAllUserDefinedColumns
                    Me.ExportAllUserDefinedColumnsOption.Checked = True
                Case Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.ExportSelectedColumns
                    Me.ExportSelectedOption.Checked = True
                    Me.SelectedColumnsTextBox.Text = ""
                    ' Blank or whitespace-only entries are skipped. Each kept name is trimmed and
                    ' followed by the value returned by ReportStrings.ªз().
                    For Each column As String In Me.taskSettings.Metadata.MetadataColumns
                        column = column.Trim()
                        If column <> String.Empty Then
                            Me.SelectedColumnsTextBox.AppendText(column & ReportStrings.ªз())
                        End If
                    Next
                    Me.SelectedColumnsTextBox.SelectionStart = 0
                Case Else
            End Select
        Catch ex As Exception
            ' Errors are logged and not rethrown. The Finally block still completes the base load
            ' and marks the page dirty.
            Logging.LogManager.Instance.WriteToLog(ReportStrings.gih(), ReportStrings.dhk(), ex.Message)
        Finally
            MyBase.Load()
            Me.IsDirty = True
        End Try
    End Sub

    Public Overrides Function Validate() As Boolean
        If Me.SelectedColumnsTextBox.Enabled Then
            ' While the Tag is non-empty, the grey text in the box is not the user's input.
            ' Clearing it here makes the empty check below reject a list that was never typed.
            If Me.SelectedColumnsTextBox.Tag <> String.Empty Then Me.SelectedColumnsTextBox.Text = String.Empty
            If Me.SelectedColumnsTextBox.Text.Trim() = String.Empty Then
                Me.ShowBalloonMessage(Me.SelectedColumnsTextBox, ReportStrings.ªж(), ReportStrings.ªЦ(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.SelectedColumnsTextBox.Focus()
                Return False
            End If
        End If
        Return True
    End Function

    Public Overrides Sub Save()
        Try
            If Me.ExportAllColumnsOption.Checked Then
                taskSettings.Metadata.ExportMetadataColumns = Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.ExportAllColumns
                taskSettings.Metadata.MetadataColumns.Clear()
            ElseIf Me.ExportAllUserDefinedColumnsOption.Checked Then
                taskSettings.Metadata.ExportMetadataColumns = Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.ExportAllUserDefinedColumns
                taskSettings.Metadata.MetadataColumns.Clear()
            ElseIf Me.ExportSelectedOption.Checked Then
                taskSettings.Metadata.ExportMetadataColumns = Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.ExportSelectedColumns
                taskSettings.Metadata.MetadataColumns.Clear()
                ' The whole text is trimmed before it is split on carriage returns, and each piece
                ' is trimmed again to drop the line feed. For example, "Title\r\nAuthor\r\n" gives
                ' "Title" and "Author". A blank line in the middle still adds an empty entry,
                ' which Load later skips.
                Dim MetadataColumns As String() = Me.SelectedColumnsTextBox.Text.Trim().Split(New Char() {ControlChars.Cr})
                For Each ItemColumn As String In MetadataColumns
                    taskSettings.Metadata.MetadataColumns.Add(ItemColumn.Trim())
                Next
            ElseIf Me.DoNotExportColumnsOption.Checked Then
                taskSettings.Metadata.ExportMetadataColumns = Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.DoNotExport
                taskSettings.Metadata.MetadataColumns.Clear()
            End If
        Catch ex As Exception
            ' Save errors are logged and not rethrown, and MyBase.Save runs in every case.
            Logging.LogManager.Instance.WriteToLog(ReportStrings.gih(), ReportStrings.eta(), ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub

    Private Sub SelectedColumnsTextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles SelectedColumnsTextBox.GotFocus
        Meta()
    End Sub

    ''' <summary>
    ''' One handler serves all four radio buttons, so any change of option marks the page dirty and
    ''' refreshes the list box state.
    ''' </summary>
    Private Sub ExportOptionRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DoNotExportColumnsOption.CheckedChanged, ExportAllColumnsOption.CheckedChanged, ExportSelectedOption.CheckedChanged, ExportAllUserDefinedColumnsOption.CheckedChanged
        Me.IsDirty = True
        NotifyStateChanged()
        SelectedColumnsTextBoxStateChanged()
    End Sub

    ''' <summary>
    ''' Typing first clears any grey Tag text through Meta, then marks the page dirty so the wizard
    ''' can re-evaluate its buttons.
    ''' </summary>
    Private Sub SelectedColumnsTextBox_TextChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles SelectedColumnsTextBox.TextChanged
        Meta()
        Me.IsDirty = True
        NotifyStateChanged()
    End Sub

    Private Sub SelectedColumnsTextBoxStateChanged()
        ' The foreground colour follows the Tag: normal window text when it is empty, grey text
        ' otherwise.
        If Me.SelectedColumnsTextBox.Tag = String.Empty Then
            Me.SelectedColumnsTextBox.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
        Else
            Me.SelectedColumnsTextBox.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
        End If
        Me.SelectedColumnsTextBox.Enabled = ExportSelectedOption.Checked
        Me.DescriptionLabel.Enabled = ExportSelectedOption.Checked
    End Sub

    Private Sub Meta()
        ' The Tag is cleared before the Text is. Setting Text raises TextChanged, which calls Meta
        ' again, and by then the condition is false, so the recursion stops.
        If Me.SelectedColumnsTextBox.Enabled AndAlso Me.SelectedColumnsTextBox.Tag <> String.Empty Then
            Me.SelectedColumnsTextBox.Tag = String.Empty
            Me.SelectedColumnsTextBox.Text = String.Empty
        End If
        SelectedColumnsTextBoxStateChanged()
    End Sub

End Class
End Namespace
