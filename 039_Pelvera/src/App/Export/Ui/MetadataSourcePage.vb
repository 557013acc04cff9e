' A wizard page where the user picks an .xls or .xlsx workbook and one of its sheets as the export
' metadata source, validates that sheet, and stores the choice in the shared task settings.
' Changing the path loads the workbook's sheet names into the sheet combo. Picking a sheet,
' browsing or adding a sheet name then calls ValidateMetadata, which runs validationTask. Its
' DoWork handler sets isValid and metadataRowCount, and ValidateMetadata turns those into the
' Configure button state and the row-count status. Validate lets the user move on only after such
' a successful validation, and Load and Save copy the page state to and from taskSettings.
Imports System.IO

Namespace App.Export.Ui
Public Class MetadataSourcePage : Implements WizardFramework.IWizardPage

    Private taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
    Private isBrowsing As Boolean = False

    ''' <summary>
    ''' SheetPanel is disabled first, so an empty or non-Excel path leaves it off, and Save then
    ''' stores an empty sheet name. For example, "data.csv" clears the sheet list and stops here,
    ''' while "Book.XLSX" matches ".xlsx" once lowercased and goes on to load its sheets.
    ''' </summary>
    Private Sub FilePathTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilePathTextBox.TextChanged
        SheetPanel.Enabled = False

        ResetState()

        IsDirty = True

        ' A blank path exits before the sheet list is cleared, so the earlier names stay in the
        ' disabled combo.
        If Trim(FilePathTextBox.Text) = "" Then
            Exit Sub
        ElseIf Not FilePathTextBox.Text.ToLower.EndsWith(".xls") AndAlso Not FilePathTextBox.Text.ToLower.EndsWith(".xlsx") Then
            SheetComboBox.Items.Clear()
            Exit Sub
        End If
        SheetPanel.Enabled = True

        ' The wait cursor covers the synchronous workbook read in LoadSheetNames.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        LoadSheetNames()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' The combo is enabled only when at least one sheet name was read. Setting SelectedIndex
        ' in code does not raise SelectionChangeCommitted, so no validation runs here.
        SheetComboBox.Enabled = (SheetComboBox.Items.Count > 0)
        If SheetComboBox.Enabled Then
            SheetComboBox.SelectedIndex = 0
            ResetState()
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all five radios, and whichever raised it, both panels are recomputed from
    ''' AlternateModeRadio and AlternateSecondRadio alone.
    ''' </summary>
    Private Sub ModeRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AlternateModeRadio.CheckedChanged, DefaultModeRadio.CheckedChanged, AlternateSecondRadio.CheckedChanged, SecondaryModeRadio.CheckedChanged, PrimaryModeRadio.CheckedChanged

        ' Update the status of panels accordingly
        FirstOptionsPanel.Enabled = AlternateModeRadio.Checked
        SecondOptionsPanel.Enabled = AlternateSecondRadio.Checked
        IsDirty = True
    End Sub


    Private Sub OptionComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstSheetComboBox.SelectionChangeCommitted, SecondSheetComboBox.SelectionChangeCommitted
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Runs only for a sheet picked by the user. Validation is skipped while BrowseButton_Click is
    ''' in progress, and any failure is logged rather than shown.
    ''' </summary>
    Private Sub SheetComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles SheetComboBox.SelectionChangeCommitted

        IsDirty = True
        ResetState()

        If Not isBrowsing Then
            Try
                ClearButton.Enabled = True
                StatusLabel.Text = ""
                ValidateMetadata()
            Catch ex As Exception
                ApplicationServices.AppHost.GetInstance().WriteToLog(ResourceStrings.SelectionLogSource(), ResourceStrings.SheetChangedLogMethod(), ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' isBrowsing stays true for the whole handler and is reset in Finally, together with IsDirty,
    ''' even when the dialog is cancelled. The current directory is set back to the application
    ''' directory on both the cancel and the accept path.
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Try
            isBrowsing = True
            If SourceFileDialog.ShowDialog() = DialogResult.Cancel Then
                System.Environment.CurrentDirectory = ControlHost.CredentialParser.GetApplicationDirectory()
                Exit Sub
            End If

            System.Environment.CurrentDirectory = ControlHost.CredentialParser.GetApplicationDirectory()

            ResetState()
            Me.Refresh()
            ' Setting the text raises TextChanged at once, which loads the sheet names and selects
            ' the first one before validation below.
            FilePathTextBox.Text = SourceFileDialog.FileName
            ClearButton.Enabled = True
            StatusLabel.Text = ""
            ' Validation runs only when GetError returns an empty string for the path box.
            If GetError(FilePathTextBox) = "" Then
                ValidateMetadata()
            End If
        Catch ex As Exception
            ApplicationServices.AppHost.GetInstance().WriteToLog(ResourceStrings.SelectionLogSource(), ResourceStrings.BrowseLogMethod(), ex.Message)
        Finally
            IsDirty = True
            isBrowsing = False
        End Try
    End Sub

    ''' <summary>
    ''' Writes the lowercased path and the sheet name into BatchOptions before opening the dialog,
    ''' so the dialog sees the current choice. Save later overwrites the path with the text as
    ''' typed. The row count comes from the last validation.
    ''' </summary>
    Private Sub ConfigureButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConfigureButton.Click
        Dim previewDialog As New App.Levels.ConfigureDialog()

        taskSettings.BatchOptions.BatchFileName = FilePathTextBox.Text.ToLower
        taskSettings.BatchOptions.BatchSheetName = SheetComboBox.Text.ToString()
        previewDialog.RowCount = metadataRowCount
        previewDialog.ExportItems = taskSettings.ExportItems
        previewDialog.Text = ResourceStrings.ConfigureDialogTitle()
        previewDialog.ShowDialog()
        previewDialog.Dispose()
        previewDialog = Nothing

        FindForm.Refresh()
    End Sub

    ''' <summary>
    ''' Blanking the path raises TextChanged, which disables SheetPanel. The sheet list is cleared
    ''' here because the blank-path branch there does not clear it. With Configure and Clear
    ''' disabled, Validate fails until a new source is validated.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearButton.Click

        FilePathTextBox.Text = ""

        ConfigureButton.Enabled = False
        ClearButton.Enabled = False
        SheetComboBox.Items.Clear()
        StatusLabel.Text = ""

        IsDirty = True
    End Sub

    ''' <summary>
    ''' Both Manage buttons share this handler, and after the modal dialog closes both credential
    ''' lists are reloaded.
    ''' </summary>
    Private Sub ManageButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ManageFirstButton.Click, ManageSecondaryButton.Click

        Dim helpDialog As New App.Levels.HelpDialog()

        helpDialog.ShowDialog(Me)
        helpDialog.Dispose()
        LoadCredentialLists()

        IsDirty = True
    End Sub

    Private Sub RefreshButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshFirstButton.Click, RefreshSecondaryButton.Click

        LoadCredentialLists()

        IsDirty = True
    End Sub

    ''' <summary>
    ''' DialogOwner holds the page handle during loading and is reset to IntPtr.Zero in Finally.
    ''' MyBase.Load runs even when loading fails, for example when Navigator is not an
    ''' ExportWizardContext and the cast throws.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            ControlHost.DialogOwner.SetHandle(Handle)
            taskSettings = CType(Navigator, ReferenceSelection.ExportWizardContext).TaskSettings
            ' This assignment raises TextChanged, which fills SheetComboBox, so the Items.Count
            ' check below sees the workbook's sheets.
            FilePathTextBox.Text = taskSettings.BatchOptions.BatchFileName

            If Not taskSettings.BatchOptions.BatchSheetName = "" Then
                If ((SheetComboBox.Items.Count > 0)) Then
                    ' FindStringExact is a case-insensitive whole-name match. No match (-1) takes
                    ' the first branch, which selects the first item.
                    If Not SheetComboBox.FindStringExact(taskSettings.BatchOptions.BatchSheetName) >= 0 Then
                        SheetComboBox.SelectedIndex = 0
                    Else
                        SheetComboBox.Text = taskSettings.BatchOptions.BatchSheetName
                    End If
                End If
            End If
            ' The flat radio mirrors CreateRootFolder inverted, while Save reads
            ' CreateRootFolderRadio.
            FlatFolderRadio.Checked = Not taskSettings.FolderOptions.CreateRootFolder
            CreateUnavailableFoldersCheckBox.Checked = taskSettings.FolderOptions.CreateUnavailableFolders
            If FilePathTextBox.Text.Trim() <> String.Empty Then ValidateMetadata()
        Catch ex As Exception
            ApplicationServices.AppHost.GetInstance().WriteToLog(ResourceStrings.PageLogSource(), ResourceStrings.LoadLogMethod(), ex.Message)
        Finally
            ControlHost.DialogOwner.SetHandle(IntPtr.Zero)
            MyBase.Load()
            IsDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' Uses Or, so all three tests are evaluated. Configure is enabled only by a successful
    ''' ValidateMetadata, so the page cannot pass until its current source has validated.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If Trim(FilePathTextBox.Text) = "" Or Not ClearButton.Enabled Or Not ConfigureButton.Enabled Then
            ShowMessage(FilePathTextBox, ResourceStrings.SourceRequiredMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        Return True
    End Function

    Public Overrides Sub Save()
        Try
            taskSettings.BatchOptions.BatchFileName = FilePathTextBox.Text

            ' SheetPanel is enabled only for an .xls or .xlsx path, so for any other path the
            ' saved sheet name is empty.
            If SheetPanel.Enabled Then
                taskSettings.BatchOptions.BatchSheetName = SheetComboBox.Text
            Else
                taskSettings.BatchOptions.BatchSheetName = String.Empty
            End If

            taskSettings.FolderOptions.CreateRootFolder = CreateRootFolderRadio.Checked
            taskSettings.FolderOptions.CreateUnavailableFolders = CreateUnavailableFoldersCheckBox.Checked

        Catch ex As Exception
            ApplicationServices.AppHost.GetInstance().WriteToLog(ResourceStrings.PageLogSource(), ResourceStrings.SaveLogMethod(), ex.Message)
        Finally
            ' Marking the navigator dirty and calling the base Save both happen even if copying
            ' the values failed.
            Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' The list is cleared before reading, so a failed read leaves it empty. TextChanged then keeps
    ''' the combo disabled, and the error message is shown against the path box.
    ''' </summary>
    Private Sub LoadSheetNames()
        SheetComboBox.Items.Clear()
        Try
            ' Load selected file sheets names to combobox 
            SheetComboBox.Items.AddRange(ControlHost.SheetListLoader.GetSheetNames(FilePathTextBox.Text).ToArray())
        Catch ex As Exception
            ShowMessage(FilePathTextBox, ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' The local Boolean named Navigator hides the Navigator property inside this method. isValid
    ''' is read right after Run returns. DialogOwner is cleared while the task runs, set to the page
    ''' handle for the redraw, and cleared again at the end.
    ''' </summary>
    Private Sub ValidateMetadata()
        Dim Navigator As Boolean = False
        Cursor = Cursors.WaitCursor
        ControlHost.DialogOwner.SetHandle(IntPtr.Zero)
        Refresh()
        validationTask.Run(Me, "", Nothing)
        Navigator = isValid
        Refresh()
        ControlHost.DialogOwner.SetHandle(Handle)
        ConfigureButton.Enabled = Navigator
        ClearButton.Enabled = True

        If Navigator Then
            ' For example, 42 rows gives "42" followed by the RowsFoundSuffix text.
            StatusLabel.Text = CStr(metadataRowCount) & ResourceStrings.RowsFoundSuffix()
        Else
            StatusLabel.Text = ""
        End If
        Cursor = Cursors.Default
        ControlHost.DialogOwner.SetHandle(IntPtr.Zero)
        Refresh()
    End Sub

    ''' <summary>
    ''' Each combo is cleared before filling, so repeated reloads do not duplicate names.
    ''' </summary>
    Private Sub LoadCredentialLists()

        FirstSheetComboBox.Items.Clear()
        FirstSheetComboBox.Items.AddRange(ControlHost.CredentialStore.GetNames())

        SecondSheetComboBox.Items.Clear()
        SecondSheetComboBox.Items.AddRange(ControlHost.CredentialStore.GetNames())

    End Sub

    ''' <summary>
    ''' An unmatched value selects the first item, and an empty list is left untouched. For example,
    ''' "B" against {"A", "C"} selects "A".
    ''' </summary>
    Private Sub SelectComboValue(ByVal combo As ComboBox, ByVal value As String)
        Try
            Dim i As Integer = combo.FindStringExact(value)

            If i < 0 Then
                i = 0
            End If

            If (combo.Items.Count > 0) Then
                combo.SelectedIndex = i
            End If

        Catch ex As Exception
            ApplicationServices.AppHost.GetInstance().WriteToLog(ResourceStrings.ComboLogSource(), ResourceStrings.SelectComboLogMethod(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' isValid and metadataRowCount are written by ValidationTask_DoWork and read by
    ''' ValidateMetadata and ConfigureButton_Click. metadataRowCount is passed into
    ''' IsValidMetadataTable and later shown in the status label.
    ''' </summary>
    Private WithEvents validationTask As New WizardViews.BackgroundTask(False)
    Private isValid As Boolean = False
    Private metadataRowCount As Long = 0L

    ''' <summary>
    ''' isValid is cleared first, so an exception leaves it False. The busy flag is turned off in
    ''' Finally, and errors are shown owned by the task's PopupOwner.
    ''' </summary>
    Private Sub ValidationTask_DoWork(ByVal sender As Object, ByVal e As WizardViews.ProgressEventArgs) Handles validationTask.DoWork
        isValid = False
        Try
            validationTask.SetStatusText(ResourceStrings.ValidatingStatus())
            validationTask.SetBusy(True)

            isValid = taskSettings.ExportItems.IsValidMetadataTable(FilePathTextBox.Text.ToLower, SheetComboBox.Text.ToString(), metadataRowCount)

        Catch ex As Exception
            isValid = False
            MessageBox.Show(validationTask.PopupOwner(), ex.Message, GetTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            validationTask.SetBusy(False)
        End Try
    End Sub

    ''' <summary>
    ''' GetManifestResourceStream returns Nothing when no resource has that name, and the Finally
    ''' guard closes the stream only when one was obtained.
    ''' </summary>
    Private Sub SaveSampleMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveSampleMenuItem.Click

        Dim oMemoryStream As Stream = Nothing

        Try

            ' Gets the embedded metadata xml
            oMemoryStream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(ResourceStrings.MetadataSampleResource())
            f.FileExporter.SaveToFile(ResourceStrings.MetadataSampleFileName(), oMemoryStream)

        Catch ex As Exception
            MessageBox.Show(ex.Message, GetTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If Not oMemoryStream Is Nothing Then
                oMemoryStream.Close()
                oMemoryStream.Dispose()
                oMemoryStream = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the metadata sample, using the content sample resource and file name.
    ''' </summary>
    Private Sub SaveAltSampleMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAltSampleMenuItem.Click
        Dim oMemoryStream As Stream = Nothing

        Try

            ' Gets the embedded data content xml
            oMemoryStream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(ResourceStrings.ContentSampleResource())
            f.FileExporter.SaveToFile(ResourceStrings.ContentSampleFileName(), oMemoryStream)
        Catch ex As Exception
            MessageBox.Show(ex.Message, GetTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If Not oMemoryStream Is Nothing Then
                oMemoryStream.Close()
                oMemoryStream.Dispose()
                oMemoryStream = Nothing
            End If
        End Try
    End Sub

    Private Sub SampleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SampleButton.Click
        ' The point (0, Height) is in button coordinates, so the menu opens just below the
        ' button's left edge.
        SampleMenu.Show(SampleButton, New Point(0, SampleButton.Height))
    End Sub

    ''' <summary>
    ''' InputBox returns an empty string on cancel, so nothing happens then. A name already in the
    ''' list is ignored without validation. Items.Add returns the index the new name landed at,
    ''' which is then selected and validated.
    ''' </summary>
    Private Sub AddSheetButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddSheetButton.Click
        Dim target As String = String.Empty
        Dim caption As String = ResourceStrings.AddSheetTitle()
        target = InputBox(ResourceStrings.AddSheetPrompt(), caption)
        If Not String.IsNullOrEmpty(target) Then
            Try
                If Not SheetComboBox.Items.Contains(target) Then
                    Dim idx As Integer = SheetComboBox.Items.Add(target)
                    SheetComboBox.SelectedIndex = idx
                    ValidateMetadata()
                End If
            Catch ex As Exception

                ApplicationServices.AppHost.GetInstance().WriteToLog("MetadataSourcePage", ResourceStrings.AddSheetLogMethod(), ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The settings given here are replaced in Load by those of the navigator's
    ''' ExportWizardContext.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(viewName)
        taskSettings = settings
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.         
        InfoIcon.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap()
    End Sub
    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardFramework.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Finish is offered only on the last view, when the navigator has no next view name.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardFramework.IWizardPage.SupportsFinish
        Get
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property
    Public ReadOnly Property SupportsBack() As Boolean Implements WizardFramework.IWizardPage.SupportsBack
        Get
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property
    Public ReadOnly Property SupportsNext() As Boolean Implements WizardFramework.IWizardPage.SupportsNext
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property
    ''' <summary>
    ''' Returning False lets the user go Back without the source check in Validate.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardFramework.IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Private pageNameValue As String

    Public Property PageName() As String
        Get
            Return pageNameValue
        End Get
        Set(ByVal value As String)
            pageNameValue = value
        End Set
    End Property

End Class
End Namespace
