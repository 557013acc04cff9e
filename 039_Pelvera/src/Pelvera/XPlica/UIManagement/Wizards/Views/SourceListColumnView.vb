' Binds one page of the library-export wizard to a TaskSettings object: Load copies the metadata
' column choice, the column-creation template name and the fill-in option into the controls, and
' Save writes them back. The template combo is filled by the ProcessStart handler for the
' "ColumnCreationOptions" process, which Load and the template manager button start before they
' look up a template name by text. The selected-columns textbox can hold placeholder text, marked
' by a non-empty Tag and shown in gray. The focus, text and option handlers clear that placeholder
' and keep the box enabled only for the "export selected" option.
Imports Pelvera.XPlica.UIManagement.Wizards.Views
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
Friend Class SourceListColumnView
    Inherits FormView
    Implements IWizardViewTransition

#Region " Fields "
    Private _metadata As MetadataSettings
    Private _lookup As LookupDataFile
    ''' <summary>
    ''' Settings object shared with the wizard; Load reads it and Save writes it in place.
    ''' </summary>
    Private _taskSettings As TaskSettings
#End Region

#Region " Constructor "

    Friend Sub New(ByVal viewName As String, _
                   ByVal settings As TaskSettings)

        MyBase.New(viewName)
        _taskSettings = settings
        _lookup = _taskSettings.Lookup

        InitializeComponent()

        ' The system information icon is scaled to 16x16, and each picture box gets its own bitmap
        ' from it, so the icon can be disposed when the Using block ends.
        Using informationIcon As New System.Drawing.Icon(SystemIcons.Information, 16, 16)
            UserDefinedColumnsPictureBox.Image = informationIcon.ToBitmap()
            SelectedColumnsPictureBox.Image = informationIcon.ToBitmap()
        End Using
    End Sub
#End Region

    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardView.SupportsFinish
        Get
            ' Finish is offered on the last view, or on any view when GetWizardObjectIsNewValue
            ' returns False for the parent form.
            Return (Me.Navigator.NextViewName = String.Empty) Or Not (TaskWizardManager.GetWizardObjectIsNewValue(ParentForm))
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardView.SupportsBack
        Get
            Return (Me.Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardView.SupportsNext
        Get
            Return (Me.Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardView.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub Load()
        Try
            Label5.Enabled = False
            ' Starting this process refills the template combo, which the FindStringExact lookup
            ' further down searches.
            processStatusUpdater.StartProcess(Me, "ColumnCreationOptions", Nothing)

            Select Case _taskSettings.Metadata.ExportSharePointColumns

                Case ExportSharePointColumnsOptions.DoNotExport
                    DoNotExportColumnsOption.Checked = True
                Case ExportSharePointColumnsOptions.ExportAllExceptSystemColumns
                    ExportAllUserDefinedColumnsOption.Checked = True

                Case ExportSharePointColumnsOptions.ExportSelectedColumns
                    ExportSelectedOption.Checked = True
                    Me.SelectedColumnsTextBox.Text = ""

                    ' Names are trimmed and blank ones skipped, so the textbox gets one name per
                    ' line with no empty lines.
                    For Each columnName As String In _taskSettings.Metadata.Columns
                        columnName = columnName.Trim
                        If columnName <> String.Empty Then
                            Me.SelectedColumnsTextBox.AppendText(columnName & Environment.NewLine)
                        End If
                    Next

                    ' Puts the caret back at the start of the text after the appends moved it to
                    ' the end.
                    SelectedColumnsTextBox.SelectionStart = 0
            End Select

            Dim cmbItemIndex As Integer

            ' Item 0 is "Default"; an empty saved name, or one with no matching file in the list,
            ' falls back to it.
            If String.IsNullOrEmpty(_taskSettings.Lookup.ColumnCreationOptionTemplateName) Then
                cmbItemIndex = 0
            Else
                cmbItemIndex = cmbColumnCreationSettings.FindStringExact(_taskSettings.Lookup.ColumnCreationOptionTemplateName)
                If cmbItemIndex = -1 Then
                    cmbItemIndex = 0
                End If
            End If

            cmbColumnCreationSettings.SelectedIndex = cmbItemIndex

            ' Load fill-in choice option
            Select Case _taskSettings.Metadata.FillInFieldAppendType

                Case FillInFieldAppendType.None
                    DoNotAddNewValuesOption.Checked = True
                    AddNewValuesRegardlessOption.Checked = False
                    AddNewValuesOnlyFillInChoiceEnabled.Checked = False

                Case FillInFieldAppendType.AllowFillIn
                    DoNotAddNewValuesOption.Checked = False
                    AddNewValuesRegardlessOption.Checked = True
                    AddNewValuesOnlyFillInChoiceEnabled.Checked = False
                Case FillInFieldAppendType.PreserveAllSettings

                    DoNotAddNewValuesOption.Checked = False
                    AddNewValuesRegardlessOption.Checked = False
                    AddNewValuesOnlyFillInChoiceEnabled.Checked = True
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointConstants.SharePointApplicationName, "Load", ex.Message)
        Finally

            ' Runs even when reading the settings throws, so the base Load always completes.
            MyBase.Load()

            ' Draws a black vertical line at x=140 from y=50 to y=80 on the view, then disposes
            ' the pen and the graphics object.
            Dim linePen As New Pen(Color.Black)

            Dim gr As Graphics = Me.CreateGraphics()

            gr.DrawLine(linePen, 140, 50, 140, 80)
            linePen.Dispose()
            gr.Dispose()

        End Try
    End Sub

    Public Overrides Function Validate() As Boolean

        ' Only checked when the "export selected" option is on, since InvalidateColumnTextBox
        ' enables the textbox only then.
        If Me.SelectedColumnsTextBox.Enabled Then
            ' Placeholder text is cleared first so that it never counts as a column selection.
            If SelectedColumnsTextBox.Tag <> String.Empty Then
                SelectedColumnsTextBox.Text = String.Empty
            End If

            If SelectedColumnsTextBox.Text.Trim = String.Empty Then
                Me.ShowErrorMessage(Me.SelectedColumnsTextBox, "Error", "No columns have been selected for export", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Me.SelectedColumnsTextBox.Focus()
                Return False
            End If
        End If

        Return True
    End Function

    Public Overrides Sub Save()

        Try
            Dim columnValue As String

            If Me.DoNotExportColumnsOption.Checked Then
                _taskSettings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.DoNotExport
                _taskSettings.Metadata.Columns.Clear()

            ElseIf Me.ExportAllUserDefinedColumnsOption.Checked Then
                _taskSettings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.ExportAllExceptSystemColumns
                _taskSettings.Metadata.Columns.Clear()

            ElseIf Me.ExportSelectedOption.Checked Then
                _taskSettings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.ExportSelectedColumns
                _taskSettings.Metadata.Columns.Clear()

                ' The text is trimmed and split on carriage returns, and each piece is trimmed
                ' again to drop the line feed. For example "Title\r\nAuthor\r\n" becomes
                ' "Title\r\nAuthor", which splits into "Title" and "\nAuthor", stored as "Title"
                ' and "Author".
                Dim columnNames As String() = Me.SelectedColumnsTextBox.Text.Trim.Split(Chr(13))
                Dim columnName As String

                For Each columnValue In columnNames
                    columnName = columnValue
                    _taskSettings.Metadata.Columns.Add(columnName.Trim)
                Next
            Else
                _taskSettings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.DoNotExport
                _taskSettings.Metadata.Columns.Clear()

            End If

            ' Save Column creation template settings
            Dim UseCopyForMaps As Boolean = DoNotExportColumnsOption.Checked
            Dim cmbItemIndex As Integer = cmbColumnCreationSettings.SelectedIndex

            ' Mirrors Load: index 0 ("Default") is stored as an empty name, and any other index
            ' stores the item text, which is a file name without its extension.
            If cmbItemIndex = 0 Then
                _taskSettings.Lookup.ColumnCreationOptionTemplateName = ""
            Else
                _taskSettings.Lookup.ColumnCreationOptionTemplateName = cmbColumnCreationSettings.Items(cmbItemIndex)
            End If

            ' Save fill-choice option
            If Me.DoNotAddNewValuesOption.Checked Then
                _taskSettings.Metadata.FillInFieldAppendType = FillInFieldAppendType.None
            ElseIf Me.AddNewValuesRegardlessOption.Checked Then
                _taskSettings.Metadata.FillInFieldAppendType = FillInFieldAppendType.AllowFillIn
            Else
                ' Any state other than the first two options, including none checked, is stored as
                ' PreserveAllSettings.
                _taskSettings.Metadata.FillInFieldAppendType = FillInFieldAppendType.PreserveAllSettings
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointConstants.SharePointApplicationName, "Save", ex.Message)
        Finally
            ' Runs whether or not writing the settings threw.
            MyBase.Save()
        End Try

    End Sub

    Private Sub SelectedColumnsTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedColumnsTextBox.GotFocus
        Me.ClearExampleText()
    End Sub

    ''' <summary>
    ''' Shared by the three export options: any change marks the view dirty, clears the shown error
    ''' and updates the textbox state.
    ''' </summary>
    Private Sub ExportVersionOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DoNotExportColumnsOption.CheckedChanged, ExportSelectedOption.CheckedChanged, ExportAllUserDefinedColumnsOption.CheckedChanged

        Me.IsDirty = True
        Me.ClearError()
        Me.InvalidateColumnTextBox()

    End Sub

    ''' <summary>
    ''' Typing clears the placeholder before the edit marks the view dirty.
    ''' </summary>
    Private Sub SelectedColumnsTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedColumnsTextBox.TextChanged
        Me.ClearExampleText()
        Me.IsDirty = True
        Me.ClearError()
    End Sub

    ''' <summary>
    ''' A non-empty Tag means the textbox holds placeholder text, drawn in gray; real entries use
    ''' the normal window text color.
    ''' </summary>
    Private Sub InvalidateColumnTextBox()
        If SelectedColumnsTextBox.Tag = String.Empty Then
            SelectedColumnsTextBox.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
        Else
            SelectedColumnsTextBox.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
        End If

        SelectedColumnsTextBox.Enabled = ExportSelectedOption.Checked
        SelectedColumnsDescriptionLabel.Enabled = ExportSelectedOption.Checked
    End Sub

    Private Sub ClearExampleText()
        ' Placeholder text is removed only while the textbox is enabled, so a disabled box keeps
        ' showing it.
        If SelectedColumnsTextBox.Enabled AndAlso _
           SelectedColumnsTextBox.Tag <> String.Empty Then
            Me.SelectedColumnsTextBox.Tag = String.Empty
            Me.SelectedColumnsTextBox.Text = String.Empty
        End If

        Me.InvalidateColumnTextBox()
    End Sub

    Private Sub btnManageTemplates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnManageTemplates.Click
        ' The current template name is kept, because the refill below resets the selection to
        ' "Default".
        Dim prevText As String = cmbColumnCreationSettings.Text
        DirectCast(ParentForm, LibraryTaskWizard).WizardBaseObject.TemplateMgr.Launch(ConfigType.Column_Creation, 0, "")
        processStatusUpdater.StartProcess(Me, "ColumnCreationOptions")

        ' After the template manager closes, the same name is selected again; if it no longer
        ' exists in the list, the combo falls back to "Default".
        cmbColumnCreationSettings.SelectedIndex = _
            cmbColumnCreationSettings.FindStringExact(prevText)
        If cmbColumnCreationSettings.SelectedIndex = -1 Then
            cmbColumnCreationSettings.SelectedIndex = 0
        End If
    End Sub

#Region " ProcessStatus "


    ''' <summary>
    ''' Passed False when created; the ProcessStart handler below does the work of the
    ''' "ColumnCreationOptions" process.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Dim processName As String = e.ProcessName
        ' Other process names are ignored by this view.
        If processName = "ColumnCreationOptions" Then
            Try
                processStatusUpdater.OnProcessStatusUpdate("Retrieving column creation options..")
                processStatusUpdater.MarqueeStyle = True

                ' Rebuilds the list: "Default" always sits at index 0, followed by each file in
                ' the options folder, named without its extension. If the folder is missing, only
                ' "Default" remains.
                cmbColumnCreationSettings.Items.Clear()
                cmbColumnCreationSettings.Items.Add("Default")
                If System.IO.Directory.Exists(TaskManagerBase.ColumnCreationOptionsFolderPath) Then
                    Dim files As String() = System.IO.Directory.GetFiles(TaskManagerBase.ColumnCreationOptionsFolderPath)
                    If files.Length > 0 Then
                        Dim itemName As String
                        For Each file As String In files
                            Dim fileInfo As New System.IO.FileInfo(file)
                            itemName = System.IO.Path.GetFileNameWithoutExtension(fileInfo.Name)
                            cmbColumnCreationSettings.Items.Add(itemName)
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointConstants.SharePointApplicationName, "Fill-in choice option", ex.Message)
            Finally
                ' Leaves "Default" selected even when reading the folder fails; Load and the
                ' template manager button then change the selection by name.
                cmbColumnCreationSettings.SelectedIndex = 0
                processStatusUpdater.MarqueeStyle = False
            End Try
        End If
    End Sub

#End Region

End Class
End Namespace
