' A wizard page lets the user pick a mapping template, optional user and domain templates, and
' whether metadata is embedded or kept separate, and it stores those choices in the task settings'
' Lookup. Load takes the current settings from the navigator and asks the background task runner
' to run two named processes. It then restores the stored selections into the lists those
' processes fill. The ActionRaised handler does the work of each process: one lists template
' folders and creates the two default mappings when they are absent, and the other lists files
' from three folders behind a placeholder first entry. Save writes the selections back and turns
' that placeholder into an empty name, so Load and Save round-trip through index 0.
Imports System.IO
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.Controls

Namespace App.MetadataPages
Public Class TemplateSelectionPage
    Implements WizardViews.IWizardPageView

    Private _templateItems As New List(Of String)
    Private _folderItems As New List(Of String)
    Private _loadFlag As Boolean = False
    Private _fileItems As New List(Of String)
    ''' <summary>
    ''' Runs the named list-building processes; each request comes back through ActionRaised, where
    ''' ProcessName selects the work to do.
    ''' </summary>
    Private WithEvents _taskRunner As New WizardViews.BackgroundTaskRunner(False)
    Private _advancedFlag As Boolean = False
    Private _timestamp As Long = 0

    ''' <summary>
    ''' The settings passed here are kept only until Load replaces them with the navigator's current
    ''' settings.
    ''' </summary>
    Sub New(ByVal sName As String, ByVal Settings As TaskSettings)
        MyBase.New(sName)
        ProxyViewSettings = Settings

        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Dim ProxyViewSettings As TaskSettings

    '<summary>
    'Retrieves the Cancel flag
    '</summary>
    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPageView.SupportsCancel
        Get
            Return True
        End Get
    End Property


    '<summary>
    'This readonly property returns a flag that determines whether the Finish button should be enabled or disabled. If set to True, the Finish button is enabled.
    '</summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPageView.SupportsFinish
        Get
            ' SupportsFinish and SupportsNext read the same NextViewName and always return
            ' opposite values, so Finish is offered only when the navigator reports no next view.
            Dim NextView As String = Navigator.NextViewName
            If (NextView = String.Empty) Then
                Return True
            End If
            Return False
        End Get
    End Property

    '<summary>
    'This readonly property can be used to prevent moving to the previous view. When set to True, the Back button is enabled.
    '</summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPageView.SupportsBack
        Get
            ' Back is enabled whenever the navigator names a previous view; when that name is
            ' empty, Back stays disabled.
            Dim PrevView As String = Navigator.PreviousViewName
            If (PrevView = String.Empty) Then
                Return False
            End If
            Return True
        End Get
    End Property

    '<summary>
    'This readonly property can be used to prevent moving to the next view.
    '</summary>
    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPageView.SupportsNext
        Get
            Dim NextView As String = Navigator.NextViewName
            If (NextView = String.Empty) Then
                Return False
            End If
            Return True
        End Get
    End Property

    '<summary>
    'This readonly property can be used to enable validation when the view is navigated back.
    '</summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPageView.ValidateOnBack
        Get
            Return False
        End Get
    End Property


    Private _statusText As String

    Public Property StatusText() As String
        Get
            Return _statusText
        End Get
        Set(ByVal value As String)
            _statusText = value
        End Set
    End Property


    Private Sub AdvancedSettingsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdvancedSettingsButton.Click


        ' The dialog is shown modally, and then both lists are rebuilt so template changes made in
        ' the dialog appear. The rebuild resets the user, domain and metadata lists to their
        ' placeholder entry.
        Dim objAdvancedSettingsDlg As New PipeServices.TemplateManagerDialog(True)
        objAdvancedSettingsDlg.ShowDialog(Me)
        _taskRunner.RunProcess(Me, UiStrings.bhv(), Nothing)
        _taskRunner.RunProcess(Me, UiStrings.bid(), Nothing)

    End Sub
    Private Sub ControlsChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SeparateMetadataRadioButton.CheckedChanged, EmbeddedMetadataRadioButton.CheckedChanged

        ' Any radio change marks the page dirty so the wizard sees that there are unsaved choices.
        Me.IsDirty = True

    End Sub

    '<summary>
    'Show the mapping button when the selected template has fields
    '</summary>

    Private Sub TemplateComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TemplateComboBox.SelectedIndexChanged

        Dim SelectionAD As String
        SelectionAD = TemplateComboBox.SelectedItem.ToString()
        ' The loaded mapping is kept in the shared LockTemplateMapping field, which the
        ' template-listing process also reuses when it creates default mappings.
        LockTemplateMapping = MappingSettings.__n7c6805c69d6f2747d1d935f8(TemplateComboBox.SelectedItem.ToString())
        Dim dttemplate As DataSet = LockTemplateMapping.LoadData()

        ' The button shows only when both conditions hold: a file built from the application
        ' folder, bik(), the template name and bil() exists, and the mapping's data set has at
        ' least one table. And, not AndAlso, evaluates both sides, though LoadData has already run
        ' by this point.
        EditMappingButton.Visible = File.Exists(AppPaths.GetApplicationFolder() & UiStrings.bik() & SelectionAD & UiStrings.bil()) And dttemplate.Tables.Count > 0
        Me.IsDirty = True

    End Sub

    Private Sub ControlsChangedCustom(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserTemplateFolderComboBox.SelectedIndexChanged, DomainTemplateFolderComboBox.SelectedIndexChanged, MetadataComboBox.SelectedIndexChanged, UserTemplateComboBox.SelectedIndexChanged, DomainTemplateComboBox.SelectedIndexChanged

        Me.IsDirty = True

    End Sub

    '<summary>
    'Display the Mapping Window
    '</summary>

    Private Sub EditMappingButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditMappingButton.Click

        ' A fresh mapping is loaded for the current selection instead of reusing
        ' LockTemplateMapping. The dialog opens only when the data set has a table, which matches
        ' part of the button's visibility rule.
        Dim templateMapping As MappingSettings = MappingSettings.__n7c6805c69d6f2747d1d935f8(TemplateComboBox.SelectedItem.ToString())
        Dim dttemplate As DataSet = templateMapping.LoadData()
        If dttemplate.Tables.Count > 0 Then

            ' The dialog receives both the page's settings and the mapping it edits.
            Dim objMappingDlg As New CredentialDialogs.ValidationDialog(ProxyViewSettings, templateMapping)
            objMappingDlg.ShowDialog(Me)

        End If


    End Sub

    Public Overrides Sub Load()

        Try
            ' Painting is suspended while the lists are filled and the selections are set. The
            ' Finally block passes IntPtr.Zero to release it and calls the base Load, so both
            ' steps happen even when something throws.
            AppHost.WindowRedrawLock.LockWindowPainting(Me.Handle)
            ' Replaces the settings given to the constructor; the cast requires the navigator to
            ' be a TaskWizardState.
            ProxyViewSettings = CType(Navigator, ExportTaskViews.TaskWizardState).CurrentSettings

            ' These are the same two processes the advanced-settings button runs: template folders
            ' first, then the user, domain and metadata file lists. The stored names below are
            ' looked up in those lists.
            _taskRunner.RunProcess(Me, UiStrings.bhv(), Nothing)
            _taskRunner.RunProcess(Me, UiStrings.bid(), Nothing)

            ' First selects the embedded option, and every other value selects the separate
            ' option.
            If ProxyViewSettings.Lookup.MetadataOption = MetadataOptions.First Then
                EmbeddedMetadataRadioButton.Checked = True
            Else
                SeparateMetadataRadioButton.Checked = True
            End If


            Dim i As Integer

            ' An empty stored name, or one that is no longer listed, selects index 0, which is the
            ' placeholder the list-building process adds first. For example, a stored user
            ' template whose file was removed gives -1 from FindStringExact and falls back to 0.
            If ProxyViewSettings.Lookup.UserTemplateName = "" Then
                i = 0
            Else
                i = UserTemplateComboBox.FindStringExact(ProxyViewSettings.Lookup.UserTemplateName)

                If i = -1 Then
                    i = 0
                End If
            End If
            UserTemplateComboBox.SelectedIndex = i


            If ProxyViewSettings.Lookup.DomainTemplateName = "" Then
                i = 0
            Else
                i = DomainTemplateComboBox.FindStringExact(ProxyViewSettings.Lookup.DomainTemplateName)

                If i = -1 Then
                    i = 0
                End If
            End If
            DomainTemplateComboBox.SelectedIndex = i

            'Template selection
            If ProxyViewSettings.Lookup.TemplateName = "" Then
                ' With no stored template, the default named by bhy() is preselected. A stored
                ' name that is not found falls back to the first entry, not to the default.
                i = TemplateComboBox.FindStringExact(UiStrings.bhy())
                If i = -1 Then
                    i = 0
                End If
            Else
                i = TemplateComboBox.FindStringExact(ProxyViewSettings.Lookup.TemplateName)
                If i = -1 Then
                    i = 0
                End If
            End If
            TemplateComboBox.SelectedIndex = i

        Catch objError As Exception
            ' Errors are logged, not shown, so a failure leaves whatever selections were already
            ' set.
            Logging.LogHost.GetErrorLogWriter().WriteToLog(UiStrings.bii(), UiStrings.bbl(), objError.Message)
        Finally
            AppHost.WindowRedrawLock.LockWindowPainting(IntPtr.Zero)
            MyBase.Load()
        End Try

    End Sub

    Public Overrides Function Validate() As Boolean
        ' No checks are made here, so this page never blocks navigation.
        Return True
    End Function

    '<summary>
    'Save the Configuration Settings
    '</summary>
    Public Overrides Sub Save()

        Try
            Dim strTemplate As String
            strTemplate = TemplateComboBox.SelectedItem.ToString()
            ' The comparison ignores case. A match is stored with UiStrings.bhy()'s own casing as
            ' New1, and any other name is stored exactly as shown, as Existing.
            If String.Equals(strTemplate, UiStrings.bhy(), StringComparison.InvariantCultureIgnoreCase) Then
                ProxyViewSettings.Lookup.MappingOption = MappingOptions.New1
                ProxyViewSettings.Lookup.TemplateName = UiStrings.bhy()
            Else
                ProxyViewSettings.Lookup.MappingOption = MappingOptions.Existing
                ProxyViewSettings.Lookup.TemplateName = strTemplate
            End If

            ' Index 0 is the placeholder and is saved as an empty name, which Load maps back to
            ' index 0. Any other index saves that entry's text.
            intselectedindex = UserTemplateComboBox.SelectedIndex

            If intselectedindex = 0 Then
                ProxyViewSettings.Lookup.UserTemplateName = ""
            Else
                ProxyViewSettings.Lookup.UserTemplateName = CStr(UserTemplateComboBox.Items(intselectedindex))
            End If


            intselectedindex = DomainTemplateComboBox.SelectedIndex

            If intselectedindex = 0 Then
                ProxyViewSettings.Lookup.DomainTemplateName = ""
            Else
                ProxyViewSettings.Lookup.DomainTemplateName = CStr(DomainTemplateComboBox.Items(intselectedindex))
            End If


            ' Embedded saves First and separate saves None. Load treats every value other than
            ' First as separate, so None restores the separate option.
            If EmbeddedMetadataRadioButton.Checked Then
                ProxyViewSettings.Lookup.MetadataOption = MetadataOptions.First
            Else
                ProxyViewSettings.Lookup.MetadataOption = MetadataOptions.None
            End If
            If EmbeddedMetadataRadioButton.Checked Then
                ProxyViewSettings.Lookup.MetadataOption = MetadataOptions.First
            Else
                ProxyViewSettings.Lookup.MetadataOption = MetadataOptions.None
            End If

        Catch objError As Exception

            ' A failure is logged, and any settings not yet assigned keep their earlier values.
            Logging.LogHost.GetErrorLogWriter().WriteToLog(UiStrings.bii(), UiStrings.bij(), objError.Message)

        Finally
            ' This runs even after an error, so every save marks the navigator dirty before
            ' calling the base Save.
            Navigator.IsDirty = True
            MyBase.Save()
        End Try

    End Sub

    ''' <summary>
    ''' Shared by the template selection handler and the template-listing process; it holds
    ''' whichever mapping was last loaded or created.
    ''' </summary>
    Dim LockTemplateMapping As MappingSettings

    ''' <summary>
    ''' A scratch index used while Save reads the two template lists.
    ''' </summary>
    Dim intselectedindex As Integer

    Private Sub _taskRunner_ActionRaised(ByVal sender As Object, ByVal e As WizardViews.TaskEventArgs) Handles _taskRunner.ActionRaised

        ' Both processes show a status message and a marquee progress style, and each Finally
        ' block turns the marquee off whether or not the work succeeded.
        Select Case e.ProcessName

            Case UiStrings.bhv()

                Try
                    _taskRunner.ShowStatusText(UiStrings.bhw())
                    _taskRunner.SetMarqueeStyle(True)
                    If Directory.Exists(AppPaths.GetApplicationFolder() & UiStrings.bhx()) Then

                        ' Only the immediate subfolders are listed, and each one contributes its
                        ' folder name, so each template is a folder under that path. The list is
                        ' cleared only when that folder exists.
                        Dim arrlist As String() = Directory.GetDirectories(AppPaths.GetApplicationFolder() & UiStrings.bhx())
                        TemplateComboBox.Items.Clear()

                        If arrlist.Length > 0 Then
                            Dim ItemPath As String
                            Dim objDirectory As DirectoryInfo
                            For Each ItemPath In arrlist
                                objDirectory = New DirectoryInfo(ItemPath)
                                TemplateComboBox.Items.Add(objDirectory.Name)
                            Next
                            ' Preselects the default template; FindStringExact gives -1 if no
                            ' folder has that name.
                            TemplateComboBox.SelectedIndex = TemplateComboBox.FindStringExact(UiStrings.bhy())
                        End If
                    End If
                    ' Or, not OrElse, evaluates all three tests. A missing templates folder or a
                    ' missing default template enters the creation block, which adds only the
                    ' defaults that are absent, so running it again adds no duplicates.
                    If Not Directory.Exists(AppPaths.GetApplicationFolder() & UiStrings.bhx()) Or Not TemplateComboBox.Items.Contains(UiStrings.bhy()) Or Not TemplateComboBox.Items.Contains(UiStrings.bhz()) Then
                        Try
                            If Not TemplateComboBox.Items.Contains(UiStrings.bhy()) Then
                                ' The bhy() default is created with the mapping's own initial
                                ' settings and added to the list.
                                LockTemplateMapping = MappingSettings.__n7c6805c69d6f2747d1d935f8(UiStrings.bhy())
                                LockTemplateMapping.CreateMapping()
                                TemplateComboBox.Items.Add(UiStrings.bhy())
                            End If
                            If Not TemplateComboBox.Items.Contains(UiStrings.bhz()) Then

                                ' The second default imports created and modified dates for files
                                ' and folders from the file system. It uses bfq() and bfp() as the
                                ' created and modified values and bhy() as each alternate.
                                LockTemplateMapping = MappingSettings.__n7c6805c69d6f2747d1d935f8(UiStrings.bhz())
                                LockTemplateMapping.MetadataSettings.ImportFileCreatedDate = True
                                LockTemplateMapping.MetadataSettings.ImportFileModifiedDate = True
                                LockTemplateMapping.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.FileSystem
                                LockTemplateMapping.MetadataSettings.FileCreatedDate = UiStrings.bfq()
                                LockTemplateMapping.MetadataSettings.AlternateFileCreatedDate = UiStrings.bhy()

                                LockTemplateMapping.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.FileSystem
                                LockTemplateMapping.MetadataSettings.FileModifiedDate = UiStrings.bfp()
                                LockTemplateMapping.MetadataSettings.AlternateFileModifiedDate = UiStrings.bhy()

                                LockTemplateMapping.MetadataSettings.ImportFolderCreatedDate = True
                                LockTemplateMapping.MetadataSettings.ImportFolderModifiedDate = True
                                LockTemplateMapping.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.FileSystem
                                LockTemplateMapping.MetadataSettings.FolderCreatedDate = UiStrings.bfq()
                                LockTemplateMapping.MetadataSettings.AlternateFolderCreatedDate = UiStrings.bhy()

                                LockTemplateMapping.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.FileSystem
                                LockTemplateMapping.MetadataSettings.FolderModifiedDate = UiStrings.bfp()
                                LockTemplateMapping.MetadataSettings.AlternateFolderModifiedDate = UiStrings.bhy()
                                ' CreateMapping is called only after every setting is assigned, so
                                ' the created mapping carries all of them.
                                LockTemplateMapping.CreateMapping()
                                TemplateComboBox.Items.Add(UiStrings.bhz())

                            End If

                            ' The default is selected again here, because the earlier selection
                            ' ran before the default could be added.
                            TemplateComboBox.SelectedIndex = TemplateComboBox.FindStringExact(UiStrings.bhy())

                        Catch objex As Exception
                            ' Creation errors are logged under their own message and do not reach
                            ' the outer handler, and the Finally block still clears the marquee.
                            Logging.LogHost.GetErrorLogWriter().WriteToLog(UiStrings.bia(), UiStrings.bib(), objex.Message)
                        End Try

                    End If

                Catch objError As Exception

                    Logging.LogHost.GetErrorLogWriter().WriteToLog(UiStrings.bia(), UiStrings.bic(), objError.Message)

                Finally
                    _taskRunner.SetMarqueeStyle(False)
                End Try

            Case UiStrings.bid()

                Try
                    _taskRunner.ShowStatusText(UiStrings.bhw())
                    _taskRunner.SetMarqueeStyle(True)

                    ' Each list is cleared and given the bie() placeholder before any folder is
                    ' read, so index 0 exists when Finally selects it, even if a listing throws.
                    DomainTemplateComboBox.Items.Clear()
                    DomainTemplateComboBox.Items.Add(UiStrings.bie())

                    UserTemplateComboBox.Items.Clear()
                    UserTemplateComboBox.Items.Add(UiStrings.bie())

                    MetadataComboBox.Items.Clear()
                    MetadataComboBox.Items.Add(UiStrings.bie())


                    If Directory.Exists(AppPaths.GetApplicationFolder() & UiStrings.bif()) Then
                        Dim arrlist As String() = Directory.GetFiles(AppPaths.GetApplicationFolder() & UiStrings.bif())
                        Dim ItemPath As String
                        If arrlist.Length > 0 Then
                            Dim objFile As FileInfo
                            For Each ItemPath In arrlist
                                objFile = New FileInfo(ItemPath)
                                ' Every occurrence of ekg() is removed from the file name, so a
                                ' file named X followed by ekg() is listed as X. Only files
                                ' directly in the folder are listed.
                                DomainTemplateComboBox.Items.Add(objFile.Name.Replace(UiStrings.ekg(), ""))
                            Next
                        End If
                    End If


                    ' User templates come from the big() folder the same way; a missing folder
                    ' leaves only the placeholder.
                    If Directory.Exists(AppPaths.GetApplicationFolder() & UiStrings.big()) Then

                        Dim arrlist As String() = Directory.GetFiles(AppPaths.GetApplicationFolder() & UiStrings.big())
                        If arrlist.Length > 0 Then
                            Dim ItemPath As String
                            Dim objFile As FileInfo
                            For Each ItemPath In arrlist
                                objFile = New FileInfo(ItemPath)
                                UserTemplateComboBox.Items.Add(objFile.Name.Replace(UiStrings.ekg(), ""))
                            Next
                        End If

                    End If

                    ' Metadata entries come from the bih() folder in the same manner.
                    If Directory.Exists(AppPaths.GetApplicationFolder() & UiStrings.bih()) Then

                        Dim arrlist As String() = Directory.GetFiles(AppPaths.GetApplicationFolder() & UiStrings.bih())
                        If arrlist.Length > 0 Then

                            Dim ItemPath As String
                            Dim objFile As FileInfo

                            For Each ItemPath In arrlist
                                objFile = New FileInfo(ItemPath)
                                MetadataComboBox.Items.Add(objFile.Name.Replace(UiStrings.ekg(), ""))
                            Next
                        End If
                    End If
                Catch objError As Exception
                    Logging.LogHost.GetErrorLogWriter().WriteToLog(UiStrings.bia(), UiStrings.bic(), objError.Message)
                Finally
                    ' Resetting to the placeholder after every rebuild drops earlier user, domain
                    ' and metadata selections. During Load, the stored user and domain names are
                    ' applied again afterwards.
                    DomainTemplateComboBox.SelectedIndex = 0
                    UserTemplateComboBox.SelectedIndex = 0
                    MetadataComboBox.SelectedIndex = 0
                    _taskRunner.SetMarqueeStyle(False)
                End Try
        End Select

    End Sub

End Class
End Namespace
