Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DMS
Imports Pelvera.DMS.AllList
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.XPlica.Exporting
Imports Pelvera.Dockit.Importing.Utilities
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports PelveraTaskScheduler
Imports Pelvera.RibbonLibrary
Imports System.Drawing.Imaging


Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Partial Friend Class TaskSettingsPage
    Inherits FormView
    Implements IWizardViewTransition

#Region "Construction"
    Public Sub New(ByVal viewName As String, ByVal taskSettings As TaskSettings)
        MyBase.New(viewName)
        _taskSettings = taskSettings
        InitializeComponent()
        currentGroup = grpScheduleDaily
    End Sub

#End Region
#Region "Fields"

    ''' <summary>
    '''  TasSettings object to be used in this page.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private _taskSettings As TaskSettings

    ''' <summary>
    '''  Flag to indicate whether the task is new.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private _new As Boolean = False

    ''' <summary>
    '''  Original task name before any modifications.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private _originalTaskName As String = ""

    ''' <summary>
    '''  Flag to determine whether the load was initiated.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private _isPartialLoad As Boolean = False

#End Region

#Region "Properties"


    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            Return Navigator.NextViewName = String.Empty Or Not WizardContainer.GetWizardObjectIsNewValue(Me.ParentForm)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property


#End Region

    Friend WithEvents AuthenticationComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ConnectAsLabel As System.Windows.Forms.Label
    Friend WithEvents InteractivePanel As System.Windows.Forms.Panel
    Friend WithEvents InteractiveAuthenticationCombobox As System.Windows.Forms.ComboBox
    Friend WithEvents AuthLabel As System.Windows.Forms.Label
    Private WithEvents UserContextPanel As System.Windows.Forms.Panel
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents InteractiveProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents InteractiveManageProfile As System.Windows.Forms.Button
    Private WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents InteractivePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents WebSsoLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents InteractivePage As System.Windows.Forms.TabPage
    Friend WithEvents SchedulePage As System.Windows.Forms.TabPage
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents AuthenticationPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents ScheduleUserPanel As System.Windows.Forms.Panel
    Friend WithEvents ProfilePictureBox As System.Windows.Forms.PictureBox
    Private WithEvents SchedulePasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents SchedulePasswordLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents ManageProfileButton As System.Windows.Forms.Button
    Private WithEvents ProfileLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCatogory As System.Windows.Forms.Button
    Friend WithEvents lblCategories As System.Windows.Forms.Label
    Friend WithEvents cbColor As System.Windows.Forms.ComboBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label


    'variable added to get the current schedule group
    Private currentGroup As GroupBox

    Public Overrides Sub Load()
        MyBase.Load()

        Me.DeserializeActiveGroups()

        If Not _isPartialLoad Then

            _taskSettings = DirectCast(Me.Navigator, IFilesystemImporttoLibrary).Tasksettings
            _new = DirectCast(Me.ParentForm, WizardContainer).WizardBaseObject.ISNewTask

            SetCategoryColor(_taskSettings)

            InitializeDefaultScheduleSettings()

            If _taskSettings.TaskName <> String.Empty Then

                txtExportTaskName.Text = _taskSettings.TaskName
                _originalTaskName = _taskSettings.TaskName
                txtDescription.Text = _taskSettings.Description

                If _taskSettings.IsTaskReimport And _taskSettings.IsReimportTaskCreation = True Then
                    txtExportTaskName.ReadOnly = False
                Else
                    txtExportTaskName.ReadOnly = True
                End If

            Else
                txtExportTaskName.Text = ""
                _originalTaskName = ""
            End If

            InitializeScheduleSettings()

            _isPartialLoad = True
        End If

        EnableRunAsLabel()

        Me.AuthenticationComboBox.SelectedIndex = 0

        Me.InteractiveAuthenticationCombobox.SelectedIndex = 0


        LoadScheduleTask()
        LoadNonScheduleTask()


        If _taskSettings.ScheduleSettings.EnableSchedule Then
            Me.TabControl.SelectedIndex = 1
        Else
            Me.TabControl.SelectedIndex = 0
        End If

        If Not _taskSettings.ScheduleSettings Is Nothing Then
            If Not _taskSettings.ScheduleSettings.Triggers Is Nothing Then
                If _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                    Dim firstTrigger As Object = _taskSettings.ScheduleSettings.Triggers.FirstOrDefault()
                    If _taskSettings.IncrementalMigrationDetails.PerformIncrementalMigration Then
                        cmbScheduledTask.SelectedIndex = 3
                    ElseIf firstTrigger.RunType > ScheduleTaskRunType.Once Then
                        cmbScheduledTask.SelectedIndex = firstTrigger.RunType - 1
                    Else
                        cmbScheduledTask.SelectedIndex = firstTrigger.RunType
                    End If
                End If
            End If

        End If
    End Sub
End Class
End Namespace
