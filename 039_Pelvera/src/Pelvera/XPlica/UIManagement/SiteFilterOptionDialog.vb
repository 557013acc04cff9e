' Presents a dialog where the user picks how sites are traversed during a SharePoint migration,
' and carries the related settings between the caller and the form through properties. The caller
' sets values such as SiteTraversalOption, TargetURL and RequestManager before showing the form.
' The Shown handler turns the stored option string into a checked radio button, and the OK handler
' turns the checked button back into the option string for the caller to read. The target's web
' templates are loaded when a process-start event for template retrieval arrives, and the dialog
' first connects to the target if no web has been assigned.
Imports System.Windows.Forms
Imports Pelvera.Common.CommonUtils
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.XPlica.SharePoint
Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica.ServerInstallation
Imports Pelvera.XPlica.Exporting.ProcessManagement
Imports Pelvera.XPlica
' The target web and its request manager under this dialog's names (032's SPWeb and HttpRequestManager).
Imports Web = Pelvera.SharePoint.Remoting.SPWeb
Imports RequestManager = Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager

Namespace Pelvera.XPlica.UIManagement

    Public Class SiteFilterOptionDialog
        Inherits System.Windows.Forms.Form
        ''' <summary>
        ''' Form height right after the designer layout. Only the parameterized constructor records
        ''' it, so with the default constructor it stays 0.
        ''' </summary>
        Dim _originalHeight As Integer = 0
        Dim _modifiedHeight As Integer = 0
        Dim _sourceWebTemplate As String = ""
        Dim _targetWebTemplate As String = ""
        ''' <summary>
        ''' Holds one of the four SharePointConstants traversal option strings, or empty. The Shown
        ''' handler reads it and OKButton_Click rewrites it.
        ''' </summary>
        Private _siteTraversalOption As String = String.Empty
        Private _existingOption As String = String.Empty
        Private _traversalOptions As String = String.Empty
        Private _isSiteUrl As Boolean = True
        Private _enableOptions As Boolean = True
        Private _applyAll As Boolean = False
        Private _replace As Boolean = False
        Private _createTopSite As Boolean = True
        Private _activateFeatures As Boolean = True
        Private _siteTemplateName As String = String.Empty
        ''' <summary>
        ''' Backing list for AvailableTemplates. Fetching templates replaces this whole reference
        ''' rather than appending to it.
        ''' </summary>
        Private templateList As New List(Of String)
        ''' <summary>
        ''' Connected target web. When it is Nothing, GetAvailableWebTemplates connects through
        ''' _requestManager to _targetURL to fill it.
        ''' </summary>
        Private _web As Web = Nothing
        Private _requestManager As RequestManager = Nothing
        Private _targetURL As String = String.Empty
        Private _sourceURL As String = String.Empty
        Private _updateTemplate As Boolean = False

        Private _family As SPVersionFamily
        Private _siteHandler As StructureHandler = StructureHandler.Existing
        Private _listHandler As StructureHandler = StructureHandler.Existing
        ''' <summary>
        ''' Declared WithEvents so the Handles clause on processStatusUpdater_ProcessStart can
        ''' receive its ProcessStart event. ConnectTarget also reports progress through it.
        ''' </summary>
        Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)


        Public Sub New()
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
        End Sub

        Public Sub New(ByVal isSiteUrl As Boolean, ByVal createTopSite As Boolean, ByVal sourceWebTemplate As String, ByVal targetWebTemplate As String, ByVal isSCCreation As Boolean)

            ' This call is required by the Windows Form Designer.

            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            _isSiteUrl = isSiteUrl
            _createTopSite = createTopSite
            _sourceWebTemplate = sourceWebTemplate
            _targetWebTemplate = targetWebTemplate
            ' Read after InitializeComponent, so the value is the height from the designer layout.
            _originalHeight = Me.Height
        End Sub

        Public Property SiteTraversalOption() As String
            Get
                Return _siteTraversalOption
            End Get
            Set(ByVal Value As String)
                _siteTraversalOption = Value
            End Set
        End Property

        Public Property ExistingOption() As String
            Get
                Return _existingOption
            End Get
            Set(ByVal Value As String)
                _existingOption = Value
            End Set
        End Property

        Public Property SiteTemplateName() As String
            Get
                Return _siteTemplateName
            End Get
            Set(ByVal Value As String)
                _siteTemplateName = Value
            End Set
        End Property

        Public Property UpdateTemplate() As Boolean
            Get
                Return _updateTemplate
            End Get
            Set(ByVal Value As Boolean)
                _updateTemplate = Value
            End Set
        End Property

        Public Property Web() As Web
            Get
                Return _web
            End Get
            Set(ByVal Value As Web)
                ' Assigning a web here lets template retrieval skip the connection step.
                _web = Value
            End Set
        End Property

        Public Property RequestManager() As RequestManager
            Get
                Return _requestManager
            End Get
            Set(ByVal Value As RequestManager)
                _requestManager = Value
            End Set
        End Property

        Public Property TargetURL() As String
            Get
                Return _targetURL
            End Get
            Set(ByVal Value As String)
                _targetURL = Value
            End Set
        End Property

        Public Property SourceURL() As String
            Get
                Return _sourceURL
            End Get
            Set(ByVal Value As String)
                _sourceURL = Value
            End Set
        End Property

        Private Sub GetAvailableWebTemplates()
            ' Populate the web template list
            Try
                ' Connects lazily, so RequestManager and TargetURL only need to be set by the
                ' caller when no Web was supplied.
                If _web Is Nothing Then
                    ConnectTarget()
                End If
                ' If ConnectTarget failed, _web is still Nothing and this line throws. The Catch
                ' then logs the message and leaves AvailableTemplates holding its previous list.
                Me.AvailableTemplates = _web.ListAllTemplates
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SiteFilterOptionDialog", "GetAvailableWebTemplates()", ex.Message)
            End Try
        End Sub

        Public Property AvailableTemplates() As List(Of String)
            Get
                Return templateList
            End Get
            Set(ByVal Value As List(Of String))
                templateList = Value
            End Set
        End Property

        Public Property CreateTopSite() As Boolean
            Get
                Return _createTopSite
            End Get
            Set(ByVal Value As Boolean)
                _createTopSite = Value
            End Set
        End Property

        Public Property ActivateFeatures() As Boolean
            Get
                Return _activateFeatures
            End Get
            Set(ByVal Value As Boolean)
                _activateFeatures = Value
            End Set
        End Property

        Public Property ApplyAll() As Boolean
            Get
                Return _applyAll
            End Get
            Set(ByVal Value As Boolean)
                _applyAll = Value
            End Set
        End Property

        Public Property Replace() As Boolean
            Get
                Return _replace
            End Get
            Set(ByVal Value As Boolean)
                _replace = Value
            End Set
        End Property

        Public Property SourceFamily() As SPVersionFamily
            Get
                Return _family
            End Get
            Set(ByVal Value As SPVersionFamily)
                _family = Value
            End Set
        End Property

        ''' <summary>
        ''' Runs on Shown, after the caller has set SiteTraversalOption. A value matching none of
        ''' the four constants, such as the empty default, checks nothing and leaves the radio
        ''' buttons as the designer set them.
        ''' </summary>
        Private Sub SiteTraversalOptionDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
            Select Case _siteTraversalOption
                Case SharePointConstants.OPTION_TRAVERSE_ALL_SITES
                    MigrateAllSitesRadioButton.Checked = True
                Case SharePointConstants.OPTION_TRAVERSE_TOP_LEVEL_SITE
                    MigrateTopLevelSiteRadioButton.Checked = True
                Case SharePointConstants.OPTION_TRAVERSE_ALL_SITE_STRUCTURE
                    MigrateAllSiteStructureRadioButton.Checked = True
                Case SharePointConstants.OPTION_TRAVERSE_TOP_LEVEL_SITE_STRUCTURE
                    MigrateTopSiteStructureRadioButton.Checked = True
            End Select
            ' Forces a repaint so the newly checked button shows at once.
            Me.Refresh()
        End Sub

        ''' <summary>
        ''' Maps the checked radio button back to its constant in the same order the Shown handler
        ''' uses. If none of the four buttons is checked, _siteTraversalOption keeps its earlier
        ''' value.
        ''' </summary>
        Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
            If MigrateAllSitesRadioButton.Checked Then
                _siteTraversalOption = SharePointConstants.OPTION_TRAVERSE_ALL_SITES
            ElseIf MigrateTopLevelSiteRadioButton.Checked Then
                _siteTraversalOption = SharePointConstants.OPTION_TRAVERSE_TOP_LEVEL_SITE
            ElseIf MigrateAllSiteStructureRadioButton.Checked Then
                _siteTraversalOption = SharePointConstants.OPTION_TRAVERSE_ALL_SITE_STRUCTURE
            ElseIf MigrateTopSiteStructureRadioButton.Checked Then
                _siteTraversalOption = SharePointConstants.OPTION_TRAVERSE_TOP_LEVEL_SITE_STRUCTURE
            End If
        End Sub

#Region " Map Properties to Controls "
#Region " ProcessStatusUpdater "
        ''' <summary>
        ''' Acts only on the template-retrieval task name and ignores every other process name.
        ''' </summary>
        Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
            Select Case e.ProcessName
                Case GETWEBTEMPLATES_TASK_SC_CREATION
                    GetAvailableWebTemplates()
            End Select
        End Sub
#End Region
#End Region

        Private Sub ConnectTarget()
            Try
                ' Status is reported before the GetWeb call so that listeners on
                ' processStatusUpdater can show the connection is in progress.
                processStatusUpdater.OnProcessStatusUpdate(UIMessageConstants.CONNECTION_INPROGRESS_TARGET)
                ' Needs _requestManager set beforehand; if it is Nothing this throws and lands in
                ' the Catch below.
                _web = _requestManager.GetWeb(_targetURL, "", Nothing)
            Catch ex As Exception
                ' Shows the exception message in a warning box with an OK button. _web keeps its
                ' prior value, so GetAvailableWebTemplates continues and handles the missing web
                ' in its own Catch.
                MessageBox.Show(ex.Message, rm.GetStringSIR("EXPORT_MIGRATION_FAILURE"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' The Load handler does no work; the initial radio button selection happens in the Shown
        ''' handler instead.
        ''' </summary>
        Private Sub SiteFilterOptionDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        End Sub
    End Class
End Namespace
