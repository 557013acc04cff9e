' Wizard page where the user picks a column mapping template, optional user, domain and permission
' mapping entries, and a metadata option for a lookup task. Load takes the task settings from the
' navigator and asks the status updater to run two named processes. The ProcessStart handler
' answers them by filling the combo boxes from folders and files under the application folder.
' Load then selects the saved names, and Save writes the current selections back into the lookup
' settings. Selection changes mark the view dirty, and the manage-templates button reloads both
' lists after its dialog closes.
Imports System.IO
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.Controls

Namespace AllListUpdatingWizard
Partial Public Class LookupSettingsView
    Inherits FormView
    Implements IWizardViewTransition

#Region "Constructor"
    Public Sub New(ByVal MyTitle As String, ByVal MyTaskSettings As TaskSettings)
        MyBase.New(MyTitle)

        ' Kept until Load replaces it with the navigator's settings object; Save writes into
        ' whichever object is held at that time.
        Me._TaskSettings = MyTaskSettings

        InitializeComponent()

    End Sub
#End Region

#Region "Fields"
    ''' <summary>
    ''' Lookup settings read by Load and written by Save; the combo boxes are the only place the
    ''' user's choices live between those two calls.
    ''' </summary>
    Private _TaskSettings As TaskSettings
    Private _MetadataSettings As Pelvera.DocKIT.AllList.Updating.Model.MetadataSettings
    Private _FolderOptions As FolderOptions
    Private _NewMappingTable As DataTable
    Private _TaskType As String
    Dim _LookupDataFile As LookupDataFile
    Private m_ColumnDataset As List(Of String) = New List(Of String)()
    Private FileColumns As List(Of String) = New List(Of String)()
    ''' <summary>
    ''' Scratch slot reused in Save for the selected index of the user list and then the domain
    ''' list.
    ''' </summary>
    Private IndexCusrsor As Integer
    Private ObjMappingSettings As MappingSettings
    Private IsTemplateRefresh As Boolean = False
    Private m_List As List(Of String) = New List(Of String)()
    ''' <summary>
    ''' Declared WithEvents so that each StartProcess call on it raises ProcessStart, which the
    ''' StartProcess handler below answers by filling the lists.
    ''' </summary>
    Private WithEvents StatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(False)

#End Region

#Region "Properties"
    Public ReadOnly Property SupportsCancel As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' With no next view this is the last page, so Finish is offered here and Next is not.
            If Navigator.NextViewName = String.Empty Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property SupportsBack As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            If Navigator.PreviousViewName = String.Empty Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property SupportsNext As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            If Navigator.NextViewName = String.Empty Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returning False means moving back does not run Validate, so the user can leave the page with
    ''' any selection.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Private m_IsDirty As Boolean = False
    Private m_ProcessCount As Long = 0

    ''' <summary>
    ''' Gets or sets the task type (Export,Move,Upload,Update)
    ''' </summary>
    Public Property TaskType() As String
        Get
            Return Me._TaskType
        End Get
        Set(ByVal value As String)
            Me._TaskType = value
        End Set
    End Property
#End Region

#Region "Methods"

#End Region

    Private Sub btnManageTemplates_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnManageTemplates.Click
        ' The dialog is modal, so the lines after ShowDialog run only once the user closes it.
        Dim ObjTemplateManagerDialog As New PipeServices.TemplateManagerDialog(True)
        CType(ObjTemplateManagerDialog, Form).ShowDialog(CType(Me, IWin32Window))
        CType(ObjTemplateManagerDialog, Form).Dispose()
        ' Both lists are rebuilt so that templates added or removed in the dialog appear. After
        ' the rebuild the user, domain and permission lists sit on their first entry, and the
        ' column list sits on the create-new entry, so earlier picks on this page are replaced.
        StatusUpdater.StartProcess(Me, ResourceStrings.ProcessGetTemplateData(), Nothing)
        StatusUpdater.StartProcess(Me, ResourceStrings.ProcessGetUserTemplateData(), Nothing)
    End Sub


    ''' <summary>
    ''' Shared by both option buttons; checking one unchecks the other, so a single click can raise
    ''' this twice, and either call marks the view dirty.
    ''' </summary>
    Private Sub optYes_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optYes.CheckedChanged, optNo.CheckedChanged
        '' To handle change
        Me.IsDirty = True
        Return
    End Sub

    ''' <summary>
    ''' Template Changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cbocolumnMapping_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbocolumnMapping.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Handling Change event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub IsFormViewDirty(ByVal sender As Object, ByVal e As EventArgs) Handles cboDomainMapping.SelectedIndexChanged, cboFileOptions.SelectedIndexChanged, cboFolderOptions.SelectedIndexChanged, cboPermissionMapping.SelectedIndexChanged, cboUserMapping.SelectedIndexChanged
        ' Also fires when Load or the list rebuild sets SelectedIndex in code, so loading the page
        ' can leave it marked dirty.
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' Loading data
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Load()
        Try
            ' The wait cursor is reset in Finally with IntPtr.Zero, so it is cleared even when
            ' loading fails.
            CredentialHelpers.ControlInvoker.SetWaitCursor(Me.Handle)
            ' If the navigator does not implement this interface, the cast throws and the Catch
            ' only logs it. The lists are then left unfilled and nothing is selected.
            _TaskSettings = CType(Navigator, BdcRecordLookup.ITaskWizardNavigator).TaskSettings
            ' The searches below find saved names only if the ProcessStart handler has already
            ' filled the lists by the time these calls return.
            StatusUpdater.StartProcess(Me, ResourceStrings.ProcessGetTemplateData(), Nothing)
            StatusUpdater.StartProcess(Me, ResourceStrings.ProcessGetUserTemplateData(), Nothing)
            If (_TaskSettings.Lookup.MetadataOption = MetadataOptions.First) Then
                optYes.Checked = True
            Else
                optNo.Checked = True
            End If
            Dim index As Integer
            ' An empty name means no mapping, which is index 0, the no-mapping entry the handler
            ' always adds first. This matches Save, which stores an empty string for index 0.
            If _TaskSettings.Lookup.UserTemplateName = "" Then
                index = 0
            Else

                ' FindStringExact ignores case and returns -1 when no entry matches. For example,
                ' a saved name whose file has since been deleted gives -1, and the list falls back
                ' to the no-mapping entry.
                index = cboUserMapping.FindStringExact(_TaskSettings.Lookup.UserTemplateName)
                If index = -1 Then
                    index = 0
                End If
            End If

            cboUserMapping.SelectedIndex = index

            If _TaskSettings.Lookup.DomainTemplateName = "" Then
                index = 0
            Else
                index = cboDomainMapping.FindStringExact(_TaskSettings.Lookup.DomainTemplateName)
                If index = -1 Then
                    index = 0
                End If
            End If
            cboDomainMapping.SelectedIndex = index

            ' With no saved column template, the create-new entry is the default choice. If it is
            ' also missing, index 0 is the first template folder listed.
            If _TaskSettings.Lookup.TemplateName = "" Then
                index = cbocolumnMapping.FindStringExact(ResourceStrings.CreateNewMapping())
                If index = -1 Then
                    index = 0
                End If
            Else
                index = cbocolumnMapping.FindStringExact(_TaskSettings.Lookup.TemplateName)
                If index = -1 Then
                    index = 0
                End If
            End If
            ' Any index set here raises SelectedIndexChanged, but the handler for this list is
            ' empty.
            cbocolumnMapping.SelectedIndex = index


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LookupSettingsModuleName(), ResourceStrings.MethodLoad(), ex.Message)
        Finally
            CredentialHelpers.ControlInvoker.SetWaitCursor(IntPtr.Zero)
            ' Runs even after an exception, so the base view always completes its load step.
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Validating the page
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Validate() As Boolean
        ' No checks are made; any combination of selections is accepted.
        Return True
    End Function

    ''' <summary>
    ''' Saving setting
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Save()
        Try
            Dim sSelected As String
            ' If no column template is selected, the column settings keep their previous values,
            ' and the user, domain and metadata settings below are still stored.
            If cbocolumnMapping.SelectedItem IsNot Nothing Then
            sSelected = cbocolumnMapping.SelectedItem.ToString()
            ' The comparison ignores case, so an existing folder whose name differs from the
            ' create-new text only in case is still treated as a new mapping.
            If (String.Equals(sSelected, ResourceStrings.CreateNewMapping(), StringComparison.InvariantCultureIgnoreCase)) Then
                _TaskSettings.Lookup.MappingOption = MappingOptions.New1
                ' The create-new text is stored as the template name, so Load finds that same
                ' entry again on the next visit.
                _TaskSettings.Lookup.TemplateName = ResourceStrings.CreateNewMapping()
            Else
                _TaskSettings.Lookup.MappingOption = MappingOptions.Existing
                _TaskSettings.Lookup.TemplateName = sSelected

            End If
            End If
            IndexCusrsor = cboUserMapping.SelectedIndex
            ' Index 0 is the no-mapping entry, stored as an empty string. For example, items [no
            ' mapping, A, B] with index 2 store "B", and Load later finds "B" at index 2. An index
            ' of -1 falls into the Else branch, where Items(-1) throws and the Catch logs it.
            If (IndexCusrsor = 0) Then
                _TaskSettings.Lookup.UserTemplateName = ""
            Else
                _TaskSettings.Lookup.UserTemplateName = CStr(cboUserMapping.Items(IndexCusrsor))
            End If

            IndexCusrsor = cboDomainMapping.SelectedIndex
            If (IndexCusrsor = 0) Then
                _TaskSettings.Lookup.DomainTemplateName = ""
            Else
                _TaskSettings.Lookup.DomainTemplateName = CStr(cboDomainMapping.Items(IndexCusrsor))
            End If

            ' Only the two option buttons decide this: Yes gives First, and anything else gives
            ' None.
            If optYes.Checked Then
                _TaskSettings.Lookup.MetadataOption = MetadataOptions.First
            Else
                _TaskSettings.Lookup.MetadataOption = MetadataOptions.None
            End If

            If optYes.Checked Then
                _TaskSettings.Lookup.MetadataOption = MetadataOptions.First
            Else
                _TaskSettings.Lookup.MetadataOption = MetadataOptions.None
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LookupSettingsModuleName(), ResourceStrings.MethodSave(), ex.Message)
        Finally
            ' Set in Finally, so the navigator is told the settings changed even when saving threw
            ' part way through.
            Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub


#Region "Loading Column Infor"

    ''' <summary>
    ''' Starting process
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub StartProcess(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles StatusUpdater.ProcessStart


        ' Cases are matched by the process name passed to StartProcess. A name that matches
        ' neither case does nothing.
        Select Case e.ProcessName
            Case ResourceStrings.ProcessGetTemplateData()
                Try
                    StatusUpdater.OnProcessStatusUpdate(ResourceStrings.RetrievingInfo())
                    StatusUpdater.MarqueeStyle = True

                    ' Each subfolder of the template data folder is one column template, listed
                    ' under its folder name. The list is cleared only when the folder exists.
                    If IO.Directory.Exists(AppPaths.GetApplicationFolder() & ResourceStrings.TemplateDataFolder()) Then
                        Dim ObjectArray As String() = System.IO.Directory.GetDirectories(AppPaths.GetApplicationFolder() & ResourceStrings.TemplateDataFolder())
                        cbocolumnMapping.Items.Clear()
                        If (ObjectArray.Length > 0) Then
                            For Each File As String In ObjectArray
                                Dim folderInfo As DirectoryInfo = New DirectoryInfo(File)
                                cbocolumnMapping.Items.Add(folderInfo.Name)
                            Next
                            ' Gives -1, which clears the selection, when no folder carries the
                            ' create-new name. The block below then adds that entry and selects
                            ' it.
                            cbocolumnMapping.SelectedIndex = cbocolumnMapping.FindStringExact(ResourceStrings.CreateNewMapping())
                        End If
                    End If

                    ' Or evaluates both tests. The block runs when the folder is missing, or when
                    ' it exists but has no create-new subfolder.
                    If Not IO.Directory.Exists(AppPaths.GetApplicationFolder() & ResourceStrings.TemplateDataFolder()) Or Not cbocolumnMapping.Items.Contains(ResourceStrings.CreateNewMapping()) Then
                        Try
                            If Not cbocolumnMapping.Items.Contains(ResourceStrings.CreateNewMapping()) Then
                                'Create New
                                ObjMappingSettings = MappingSettings.Create(ResourceStrings.CreateNewMapping())
                                ' A create-new mapping is made on disk before its entry is added
                                ' to the list, so the entry refers to a mapping that exists.
                                ObjMappingSettings.CreateMapping()
                                cbocolumnMapping.Items.Add(ResourceStrings.CreateNewMapping())
                            End If
                            cbocolumnMapping.SelectedIndex = cbocolumnMapping.FindStringExact(ResourceStrings.CreateNewMapping())
                        Catch ex As Exception
                            ' A failure here is logged on its own, and the outer handling still
                            ' resets the marquee.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LookupProcessModuleName(), ResourceStrings.MethodUpdateColumn(), ex.Message)
                        End Try
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LookupProcessModuleName(), ResourceStrings.ProcessGetObjectsForUpdate(), ex.Message)
                Finally
                    StatusUpdater.MarqueeStyle = False
                End Try

            Case ResourceStrings.ProcessGetUserTemplateData()
                Try
                    StatusUpdater.OnProcessStatusUpdate(ResourceStrings.RetrievingInfo())
                    StatusUpdater.MarqueeStyle = True
                    ' Each list starts with the no-mapping entry, so index 0 always means no
                    ' mapping. Load and Save both rely on this.
                    cboDomainMapping.Items.Clear()
                    cboDomainMapping.Items.Add(ResourceStrings.NoMapping())
                    cboUserMapping.Items.Clear()
                    cboUserMapping.Items.Add(ResourceStrings.NoMapping())
                    cboPermissionMapping.Items.Clear()
                    cboPermissionMapping.Items.Add(ResourceStrings.NoMapping())

                    If IO.Directory.Exists(AppPaths.GetApplicationFolder() & ResourceStrings.DomainDataFolder()) Then
                        Dim ObjectArray As String() = System.IO.Directory.GetFiles(AppPaths.GetApplicationFolder() & ResourceStrings.DomainDataFolder())
                        If (ObjectArray.Length > 0) Then
                            For Each File As String In ObjectArray
                                Dim mappingFileInfo As FileInfo = New FileInfo(File)
                                ' Replace removes the extension text wherever it occurs in the
                                ' file name, not only at its end.
                                cboDomainMapping.Items.Add(mappingFileInfo.Name.Replace(ResourceStrings.FileExtension(), ""))
                            Next
                        End If
                    End If
                    If IO.Directory.Exists(AppPaths.GetApplicationFolder() & ResourceStrings.UserDataFolder()) Then
                        Dim ObjectArray As String() = System.IO.Directory.GetFiles(AppPaths.GetApplicationFolder() & ResourceStrings.UserDataFolder())
                        If (ObjectArray.Length > 0) Then
                            For Each File As String In ObjectArray
                                Dim mappingFileInfo As FileInfo = New FileInfo(File)
                                cboUserMapping.Items.Add(mappingFileInfo.Name.Replace(ResourceStrings.FileExtension(), ""))
                            Next
                        End If
                    End If
                    If IO.Directory.Exists(AppPaths.GetApplicationFolder() & ResourceStrings.PermissionDataFolder()) Then
                        Dim ObjectArray As String() = System.IO.Directory.GetFiles(AppPaths.GetApplicationFolder() & ResourceStrings.PermissionDataFolder())
                        If (ObjectArray.Length > 0) Then
                            For Each File As String In ObjectArray
                                Dim mappingFileInfo As FileInfo = New FileInfo(File)
                                cboPermissionMapping.Items.Add(mappingFileInfo.Name.Replace(ResourceStrings.FileExtension(), ""))
                            Next
                        End If
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LookupProcessModuleName(), ResourceStrings.ProcessGetObjectsForUpdate(), ex.Message)
                Finally
                    ' Index 0 is the no-mapping entry added above, so after a rebuild or an error
                    ' all three lists show no mapping until Load selects saved names.
                    cboDomainMapping.SelectedIndex = 0
                    cboUserMapping.SelectedIndex = 0
                    cboPermissionMapping.SelectedIndex = 0
                    StatusUpdater.MarqueeStyle = False
                End Try
        End Select

    End Sub


#End Region

    Private Delegate Sub TextBoxValidationHandler(ByVal textBoxObject As Control, ByVal errorMessage As String)
    Private Delegate Sub TextBoxErrorHandler(ByVal textBoxObject As Control, ByVal errorMessage As String)

End Class
End Namespace
