Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.DocKIT.Controls
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' The importer's task wizard (TaskConfigurator.ShowWizard → TaskWizardForm with its TaskWizard2 navigator) on its mapping
''' page (App/Filters/ColumnMappingPage) and the page's validator (SharePointConnection.MappingValidationDialog), driven by
''' timers as a user would; the saved task is read back.
''' </summary>
Public Class ImporterMappingRunTests
    Implements IDisposable

    Private Const ServerTaskType As String = "SourceADMutiple"
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "importer-mapping-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _metadataFile As String

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
        _metadataFile = Path.Combine(_root, "metadata.csv")
        File.WriteAllText(_metadataFile, "FileName,Name,Title" & vbCrLf & Path.Combine(_root, "q1.txt") & ",Alpha,Report" & vbCrLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Dim found As Control() = parent.Controls.Find(name, True)
        Return If(found.Length = 0, Nothing, CType(found(0), T))
    End Function

    ''' <summary>
    ''' Opens the wizard as the task manager does and drives it: each page shown gets its values from onPage, then Next
    ''' (Finish once Next is off); another window the program opens goes to onDialog. Stuck for a minute: all close.
    ''' </summary>
    Private Shared Function DriveWizard(ByVal configurator As TaskWizard.TaskConfigurator, ByVal onPage As Action(Of Control),
                                        ByVal onDialog As Action(Of Form), ByVal pages As List(Of String)) As DialogResult
        Dim started As DateTime = DateTime.Now
        Dim busy As Boolean = False
        Dim dialogTimer As New Timer With {.Interval = 200}
        AddHandler dialogTimer.Tick,
            Sub()
                For Each open As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                    If open.Visible AndAlso (open.GetType().Namespace = "SharePointConnection" OrElse open.GetType().Namespace = "MappingWizard" OrElse open.GetType().Namespace = "ActivityExport") Then onDialog(open)
                Next
            End Sub
        Dim wizardTimer As New Timer With {.Interval = 200}
        AddHandler wizardTimer.Tick,
            Sub()
                If DateTime.Now - started > TimeSpan.FromSeconds(60) Then
                    wizardTimer.Stop()
                    For Each open As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                        open.DialogResult = DialogResult.Abort
                    Next
                    Return
                End If
                Dim wizard As Form = Nothing
                For Each open As Form In Application.OpenForms
                    If open.Visible AndAlso open.GetType().FullName = "TaskWizard.TaskWizardForm" Then wizard = open
                Next
                If busy OrElse wizard Is Nothing Then Return
                ' A page's progress dialog (modal) is up: wait until the page is back.
                If Application.OpenForms.Cast(Of Form)().Any(Function(open) open IsNot wizard AndAlso open.Visible AndAlso open.Modal) Then Return
                Dim page As Control = Find(Of Panel)(wizard, "WizardPageContainerPanel").Controls(0)
                If pages.Count > 0 AndAlso pages(pages.Count - 1) = page.GetType().Name Then Return
                pages.Add(page.GetType().Name)
                busy = True
                Try
                    onPage(page)
                Finally
                    busy = False
                End Try
                If wizard.IsDisposed OrElse Not wizard.Visible Then Return
                Dim nextButton As Button = Find(Of Button)(wizard, "Next_Button")
                If nextButton.Enabled Then
                    nextButton.PerformClick()
                Else
                    wizardTimer.Stop()
                    Find(Of Button)(wizard, "Finish_Button").PerformClick()
                End If
            End Sub
        ' Messages an earlier test's windows left in the queue (a close of the active window) are handled first.
        Dim settled As DateTime = DateTime.Now.AddMilliseconds(500)
        While DateTime.Now < settled
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        dialogTimer.Start()
        wizardTimer.Start()
        Try
            Return configurator.ShowWizard()
        Finally
            wizardTimer.Dispose()
            dialogTimer.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Job 6: the mapping page of an edited task lists the permission mapping templates; the one chosen, metadata "no" and
    ''' a maximum file name length are saved with the task. Its Validate button opens the validator on the task's metadata
    ''' file: the file's items are listed, and the file name and the formula column of the chosen column mapping template
    ''' are offered. Its manage-templates button opens the mapping templates window (MetadataMappingForm).
    ''' </summary>
    <Fact>
    Public Sub MappingPageSavesTheChosenTemplatesAndValidatesTheTemplatesFormulas()
        Dim permissionFolder As String = AppEnvironmentHost.CredentialLookup.TemplatesFolder & TaskWizard.UiText.UserPermissionFolder
        Directory.CreateDirectory(permissionFolder)
        File.WriteAllText(Path.Combine(permissionFolder, "Editors" & TaskWizard.UiText.txt), "")
        ' The page's column mapping template (its default name): file names from the metadata, and a formula column.
        Dim template As MappingSettings = MappingSettings.LoadTemplate(TaskWizard.UiText.columnMapping)
        template.MetadataSettings.FileNameOption = NameOptions.Metadata
        template.MetadataSettings.FileName = "%%Name%%.txt"
        template.ColumnMapping.Columns.Add(New MappingColumns("Subject", Pelvera.Dockit.UIManagement.Wizard.Pages.mappedcolumns.grp_FunctionalColumns, "%%Name%% report", ""))
        template.Save()
        Dim task As New ImportModel.ContentSource(String.Empty, ServerTaskType)
        task.TaskName = "Contracts"
        task.MetadataFileName = _metadataFile.ToLower()
        task.Save()
        Dim configurator As New TaskWizard.TaskConfigurator With {.TaskName = "Contracts", .TaskType = ServerTaskType, .ApplicationPath = _root}
        Dim pages As New List(Of String)
        Dim validatorItems As New List(Of String)
        Dim validatorColumns As New List(Of String)
        Dim templatesWindowShown As Boolean = False

        Dim result As DialogResult = DriveWizard(configurator,
            Sub(page)
                If page.GetType().Name <> "ColumnMappingPage" Then Return
                Dim permissions As ComboBox = Find(Of ComboBox)(page, "cboPermissionMapping")
                permissions.SelectedItem = "Editors"
                Find(Of RadioButton)(page, "optNo").Checked = True
                Find(Of CheckBox)(page, "MaxFileNameLengthCheckBox").Checked = True
                Find(Of TextBox)(page, "MaxFileNameLengthTextBox").Text = "64"
                Find(Of Button)(page, "ValidateButton").PerformClick()
                Find(Of Button)(page, "btnManageTemplates").PerformClick()
            End Sub,
            Sub(dialog)
                If dialog.GetType().Name = "MetadataMappingForm" Then
                    templatesWindowShown = True
                    dialog.Close()
                    Return
                End If
                If dialog.GetType().Name <> "MappingValidationDialog" Then Return
                validatorItems.AddRange(Find(Of CheckedListBox)(dialog, "ItemsListBox").Items.Cast(Of Object)().Select(Function(item) item.ToString()))
                validatorColumns.AddRange(Find(Of ComboBox)(dialog, "ColumnsComboBox").Items.Cast(Of Object)().Select(Function(item) item.ToString()))
                dialog.DialogResult = DialogResult.OK
            End Sub, pages)

        Assert.Equal(DialogResult.OK, result)
        Assert.Contains("ColumnMappingPage", pages)
        Assert.Equal(New String() {Path.Combine(_root, "q1.txt")}, validatorItems)
        Assert.Equal(2, validatorColumns.Count)
        Assert.Equal("Subject", validatorColumns(1))
        Assert.True(templatesWindowShown)
        Dim saved As New ImportModel.ContentSource("Contracts", ServerTaskType)
        Assert.Equal("Editors", saved.PermissionsMappingOptions.PermissionsTemplateName)
        Assert.Equal(MetadataOptions.DoNotImport, saved.MappingMetadata.MetadataOption)
        Assert.Equal(TaskWizard.UiText.columnMapping, saved.MappingMetadata.TemplateName)
        Assert.Equal(64, saved.FileOptions.MaxAllowedFileNameLength)
    End Sub

End Class
