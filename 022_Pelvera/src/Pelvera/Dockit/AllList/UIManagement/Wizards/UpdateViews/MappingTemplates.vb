' Lets the user pick an optional user mapping template and an optional domain mapping template for
' a task inside a wizard. The ProcessLoadTemplate handler fills both combo boxes from the files in
' two configuration folders and puts DomainNamespace first, at index 0, as the no-template entry.
' Load takes TaskSettings from the navigator, fills the lists and then reselects the saved names.
' Save writes the chosen names back to TaskSettings.Lookup and stores an empty string for index 0
' or for a No option. The Yes/No radio buttons enable or disable the panel that holds each combo.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DMS.Controls
Imports Pelvera.Dockit.AllList.Updating.Model
Imports System.Windows.Forms
Imports System.IO
Imports System.Runtime.InteropServices
Imports Pelvera.Dockit.UIManagement

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews
''' <summary>
''' Wizard page; the IWizardViewTransition properties tell the wizard host which navigation buttons
''' this view offers.
''' </summary>
Public Class MappingTemplates
    Inherits FormView
    Implements IWizardViewTransition


    Private _taskSettings As TaskSettings
    Private _metadata As Pelvera.DMS.Controls.MetadataSettings
    Private _folderOptions As FolderOptions
    Private _externalTable As DataTable
    Private _taskType As String
    Private _lookup As LookupDataFile
    Private _tempList As New List(Of String)
    Private _MetadataList As New List(Of String)
    Private index As Integer
    Private _mappingSettings As MappingSettings
    Private m_ItemCheckedByCode As Boolean = False
    Private SystemFieldsList As New List(Of String)

    Private Delegate Sub SetErrorCallBack(ByVal textBoxObject As Control, ByVal errorMessage As String)
    Private Delegate Sub ShowErrorMessageCallBack(ByVal textBoxObject As Control, ByVal errorMessage As String)

#Region " Constructors "

    Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)

        ' This value is replaced in Load by the navigator's TaskSettings, so Save writes to the
        ' navigator's copy.
        _taskSettings = settings
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Or evaluates both sides; Finish is offered on the last view, or whenever
            ' GetWizardObjectIsNewValue returns False for the parent form.
            Return Navigator.NextViewName = String.Empty Or Not TaskWizardManager.GetWizardObjectIsNewValue(ParentForm)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            ' Going back skips validation; Validate returns True in any case.
            Return False
        End Get
    End Property

    Public Property TaskType() As String
        Get
            Return _taskType
        End Get
        Set(ByVal Value As String)
            _taskType = Value
        End Set
    End Property

#Region " UI Preparation "

    Private Sub btnManageTemplates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnManageTemplates.Click
        Dim taskwizardobject As LibraryTaskWizard = ParentForm
        taskwizardobject.WizardBaseObject.TemplateMgr.Launch(0, 0)
        Dim userName As String = cboUserMapping.Text
        Dim domainName As String = cboDomainMapping.Text
        ' The template lists are reloaded after the template manager runs, so added or removed
        ' template files appear in the combos. The earlier choices are selected again if still present.
        processStatusUpdater.StartProcess(Me, ProcessLoadTemplate)
        Dim select_Index As Integer = cboUserMapping.FindStringExact(userName)
        ' The test is > 0 rather than >= 0. Index 0 is the no-template entry, which the reload has
        ' already selected, and -1 means the old name is gone.
        If select_Index > 0 Then
            cboUserMapping.SelectedIndex = select_Index
        End If
        select_Index = cboDomainMapping.FindStringExact(domainName)
        If select_Index > 0 Then
            cboDomainMapping.SelectedIndex = select_Index
        End If
    End Sub

#End Region

    Private Sub optYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsDirty = True
    End Sub

    Private Sub Mapping_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDomainMapping.SelectedIndexChanged, cboUserMapping.SelectedIndexChanged
        IsDirty = True
    End Sub

    ''' <summary>
    ''' One handler serves all four radio buttons, and the sender test picks the branch. Choosing No
    ''' resets the combo to index 0, so re-enabling the panel later starts from no template.
    ''' </summary>
    Private Sub NoToDomainOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoToDomainOption.CheckedChanged, YesToDomainOption.CheckedChanged, NoToUser.CheckedChanged, YestoUser.CheckedChanged
        Try
            If sender Is YesToDomainOption And YesToDomainOption.Checked Then
                DomainPanel.Enabled = True
            End If
            If sender Is NoToDomainOption And NoToDomainOption.Checked Then
                If cboDomainMapping.Items.Count > 0 Then
                    cboDomainMapping.SelectedIndex = 0
                End If
                DomainPanel.Enabled = False
            End If
            If sender Is NoToUser And NoToUser.Checked Then
                If cboUserMapping.Items.Count > 0 Then
                    cboUserMapping.SelectedIndex = 0
                End If
                UserPanel.Enabled = False
            End If
            If sender Is YestoUser And YestoUser.Checked Then
                UserPanel.Enabled = True
            End If
            IsDirty = True
        Catch ex As Exception

        End Try
    End Sub


    Public Overrides Sub Load()
        Try
            ' Window redraw is suspended while the lists are rebuilt and reselected. It is
            ' released in Finally so that an exception cannot leave the view frozen.
            GridView.LockWindowUpdate(Me.Handle)
            _taskSettings = CType(Navigator, ITaskContext).TaskSettings
            ' This must run before the FindStringExact calls below, because it is what fills the
            ' combo items.
            processStatusUpdater.StartProcess(Me, ProcessLoadTemplate, Nothing)
            Dim select_Index As Integer
            ' An empty saved name means no template and maps to index 0. A saved name whose file
            ' no longer exists also ends at 0: FindStringExact returns -1, which is replaced by 0.
            If _taskSettings.Lookup.UserTemplateName = "" Then
                select_Index = 0
            Else
                ' Checking Yes raises the radio handler, which enables UserPanel and marks the
                ' view dirty.
                YestoUser.Checked = True
                select_Index = cboUserMapping.FindStringExact(_taskSettings.Lookup.UserTemplateName)
                If select_Index = -1 Then
                    select_Index = 0
                End If
            End If
            cboUserMapping.SelectedIndex = select_Index

            If _taskSettings.Lookup.DomainTemplateName = "" Then
                select_Index = 0
            Else
                YesToDomainOption.Checked = True
                select_Index = cboDomainMapping.FindStringExact(_taskSettings.Lookup.DomainTemplateName)
                If select_Index = -1 Then
                    select_Index = 0
                End If
            End If
            cboDomainMapping.SelectedIndex = select_Index
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, "Load", ex.Message)
        Finally
            ' This releases the redraw lock taken at the start of Load.
            GridView.LockWindowUpdate(IntPtr.Zero)
            MyBase.Load()
        End Try
    End Sub

    Public Overrides Function Validate() As Boolean

        Return True
    End Function

    Public Overrides Sub Save()
        Try
            ' Index 0 is the DomainNamespace entry and is saved as an empty string. For example,
            ' with items [DomainNamespace, "A", "B"] and index 2, the stored name is "B". When No
            ' is checked, an empty string is stored whatever the combo shows.
            index = cboUserMapping.SelectedIndex
            If YestoUser.Checked Then
                If index = 0 Then
                    _taskSettings.Lookup.UserTemplateName = ""
                Else
                    _taskSettings.Lookup.UserTemplateName = cboUserMapping.Items(index)
                End If
            Else
                _taskSettings.Lookup.UserTemplateName = ""
            End If
            index = cboDomainMapping.SelectedIndex
            If YesToDomainOption.Checked Then
                If index = 0 Then
                    _taskSettings.Lookup.DomainTemplateName = ""
                Else
                    _taskSettings.Lookup.DomainTemplateName = cboDomainMapping.Items(index)
                End If
            Else
                _taskSettings.Lookup.DomainTemplateName = ""
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName, UpdateTaskList_FieldMapping, ex.Message)
        Finally
            ' This runs in Finally, so the navigator is marked dirty even when an exception was
            ' logged.
            Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub

#Region "Process Status Update"

    ''' <summary>
    ''' Declared WithEvents so that processStatusUpdater_ProcessStart below runs when StartProcess
    ''' is called.
    ''' </summary>
    Dim WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    Private _extractionCompleted As Boolean = False
    Private _totalRecordCount As Long = 0

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' Only ProcessLoadTemplate is handled; any other process name does nothing here.
        Select Case e.ProcessName
            Case ProcessLoadTemplate
                Try
                    processStatusUpdater.OnProcessStatusUpdate("Loading templates...")
                    processStatusUpdater.MarqueeStyle = True
                    cboDomainMapping.Items.Clear()
                    ' Both lists, including the user list, start with DomainNamespace at index 0.
                    ' Save and Load rely on that position meaning no template.
                    cboDomainMapping.Items.Add(DomainNamespace)
                    cboUserMapping.Items.Clear()
                    cboUserMapping.Items.Add(DomainNamespace)
                    Dim mPath As String
                    Dim strName As String
                    Dim UserstrName As String
                    Dim mFileList() As String
                    ' A missing folder leaves the list holding only the first entry.
                    If Directory.Exists(Pelvera.DMS.TaskManager.ConfigFolderPath & LookupDomainConfigFolder) Then
                        mFileList = Directory.GetFiles(Pelvera.DMS.TaskManager.ConfigFolderPath & LookupDomainConfigFolder)
                        If mFileList.Length > 0 Then
                            For Each mPath In mFileList
                                Dim mFile As New FileInfo(mPath)
                                ' Replace removes every occurrence of LookupConfigPostFix from the
                                ' file name, not only a trailing one. The result is the display
                                ' name that Save stores and Load matches with FindStringExact.
                                strName = mFile.Name.Replace(LookupConfigPostFix, "")
                                cboDomainMapping.Items.Add(strName)
                            Next
                        End If
                    End If

                    If Directory.Exists(Pelvera.DMS.TaskManager.ConfigFolderPath & UserTemplateFolder) Then
                        mFileList = Directory.GetFiles(Pelvera.DMS.TaskManager.ConfigFolderPath & UserTemplateFolder)
                        If mFileList.Length > 0 Then
                            For Each mPath In mFileList
                                Dim mFile As New FileInfo(mPath)
                                UserstrName = mFile.Name.Replace(LookupConfigPostFix, "")
                                cboUserMapping.Items.Add(UserstrName)
                            Next
                        End If
                    End If

                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ManageTemplateOption, "processStatusUpdater_ProcessStart", ex.Message)
                Finally
                    ' Both combos end at index 0 even after an error, so Load and the template
                    ' button must reselect saved names after this process runs.
                    cboDomainMapping.SelectedIndex = 0
                    cboUserMapping.SelectedIndex = 0
                    processStatusUpdater.MarqueeStyle = False
                End Try
        End Select

    End Sub

#End Region

End Class
End Namespace
