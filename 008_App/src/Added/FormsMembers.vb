' Classes and members of the launcher window (App.Forms) that its files use and that no file holds.
Imports System.IO
Imports System.ServiceModel
Imports System.Xml.Serialization

Namespace Forms

    ''' <summary>A colour category of the launcher (name, colour, command).</summary>
    Public Class ColorOption
        Public Sub New(ByVal color As Color, ByVal caption As String)
            Me.Color = color
            Me.Caption = caption
        End Sub
        Public ReadOnly Property Color As Color
        Public ReadOnly Property Caption As String
        Public ReadOnly Property ActionName As String
            Get
                Return Caption
            End Get
        End Property
        Public Function GetName() As String
            Return Caption
        End Function
        Public Function GetColor() As Color
            Return Color
        End Function
        Public Overrides Function ToString() As String
            Return Caption
        End Function
    End Class

    ''' <summary>A schedule property of a task (name and value).</summary>
    Public Class TaskProperty
        Public Sub New(ByVal name As String, ByVal value As String)
            Me.Name = name
            Me.Value = value
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As String
    End Class

    ''' <summary>Watches a started task process until it reports that it runs.</summary>
    Public Class RunnerMonitor
        Public ReadOnly Property Started As Boolean
        Public Sub SetStarted(ByVal started As Boolean)
            _Started = started
        End Sub
    End Class

    Public Delegate Sub ProcessExitedHandler(ByVal taskName As String, ByVal taskProcess As Process)

    ''' <summary>Named-pipe service of the scheduled-task host.</summary>
    <ServiceContract()>
    Public Interface IPingService
        <OperationContract(IsOneWay:=True)>
        Sub Close()
    End Interface

    Public Enum ServiceState
        NotInstalled
        Stopped
        Running
    End Enum

    ''' <summary>The splash window of the program, closed once the launcher is up.</summary>
    Public NotInheritable Class AppShell
        Private Sub New()
        End Sub
        Public NotInheritable Class Application
            Private Sub New()
            End Sub
            Public Shared Property SplashForm As Form
        End Class
    End Class

    Public NotInheritable Class FormStyler
        Private Sub New()
        End Sub
        Public Shared Sub ApplyBanner(ByVal target As Form, ByVal banner As Image, ByVal large As Boolean)
            ThemeHelper.ApplyTheme(target, banner, large)
        End Sub
    End Class

    Public NotInheritable Class TextHelper
        Private Sub New()
        End Sub
        ''' <summary>Text as shown in a message: quoted.</summary>
        Public Shared Function ToDisplayText(ByVal value As String) As String
            Return """" & value & """"
        End Function
    End Class

    ''' <summary>Reads a settings object saved as XML.</summary>
    Public NotInheritable Class XmlFileReader(Of T As Class)
        Private Sub New()
        End Sub
        Public Shared Function Read(ByVal filePath As String) As T
            Return ConfigFile(Of T).Load(filePath)
        End Function
    End Class

    Public NotInheritable Class ErrorLogHost
        Private Sub New()
        End Sub
        Public Shared Function GetInstance() As Logger
            Return Logger.Instance
        End Function
        Public Shared Function GetLogger() As Logger
            Return Logger.Instance
        End Function
        Public Shared Function GetLoggerInstance() As Logger
            Return Logger.Instance
        End Function
        Public Shared Function Instance() As Logger
            Return Logger.Instance
        End Function
    End Class

    ' Dialogs of the launcher (their layouts are not in the first commit).
    Public Class OptionsForm
        Inherits ProductDialog
    End Class
    Public Class ReportDialog
        Inherits ProductDialog
    End Class
    ''' <summary>
    ''' Stand-in for the licence activation dialog of the licensing component: it activates
    ''' nothing and the program stays unlicensed.
    ''' </summary>
    Public Class LicenseForm
        Inherits ProductDialog
    End Class

    ' Licence and usage information of the launcher (stand-ins: no licence is ever found).

    Public NotInheritable Class ProductInfo
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property ProductTitle As String
            Get
                Return Pelvera.Windows.Application.Usage.Product.ApplicationName
            End Get
        End Property
        Public Shared ReadOnly Property ProductVersion As String
            Get
                Return Pelvera.Windows.Application.Usage.Product.Version
            End Get
        End Property
        Public Shared ReadOnly Property AssemblyName As String
            Get
                Return Pelvera.Windows.Application.Usage.Product.Name
            End Get
        End Property
        Public Shared ReadOnly Property EvalType As Pelvera.Windows.Application.Usage.EvalTypeEnum
            Get
                Return Pelvera.Windows.Application.Usage.Product.EvalType
            End Get
        End Property
        Public Shared ReadOnly Property EvaluationType As Pelvera.Windows.Application.Usage.EvalTypeEnum = Pelvera.Windows.Application.Usage.EvalTypeEnum.Unregistered
        Public Shared ReadOnly Property IsTrial As Boolean = True
        Public Shared ReadOnly Property LicenseExpired As Boolean = True
        Public Shared ReadOnly Property LicenseKey As String = Nothing
        Public Shared ReadOnly Property LicenseType As String = Nothing
        Public Shared ReadOnly Property InstallDate As String = ""
        Public Shared ReadOnly Property QuotaByWorkbook As Integer = 0
        Public Shared ReadOnly Property QuotaByAttachment As Double = 0
        Public Shared Function GenerateStatusBarText() As String
            Return ProductTitle
        End Function
    End Class

    ''' <summary>Stand-in for the licence validator of the licensing component: always refuses.</summary>
    Public NotInheritable Class LicenseValidator
        Private Sub New()
        End Sub
        Public Shared Function IsValid() As Boolean
            Return False
        End Function
        Public Shared Function QuotaUsage() As Double
            Return 0
        End Function
    End Class

    ''' <summary>Usage counters of the licence: nothing used.</summary>
    Public NotInheritable Class UsageHelper
        Private Sub New()
        End Sub
        Public Shared Sub Load()
        End Sub
        Public Shared Function GetAttachmentSize() As String
            Return ""
        End Function
        Public Shared Function GetDeletedDataSize() As String
            Return "0"
        End Function
        Public Shared Function InstalledDate() As String
            Return ""
        End Function
    End Class

    ''' <summary>Folders of the launcher and its task history.</summary>
    Public Class AppEnvironment
        Private ReadOnly notificationWindow As New Form()
        Private ReadOnly history As New DataTable("TaskHistory")

        Private Shared Function Folder(ByVal ParamArray parts As String()) As String
            Return Path.Combine(AppPaths.GetAllUsersApplicationDataFolderPath(), Path.Combine(parts)) & Path.DirectorySeparatorChar
        End Function

        Public Shared ReadOnly Property ApplicationDirectory As String
            Get
                Return AppPaths.InstallationPath
            End Get
        End Property
        Public Shared Function ApplicationPath() As String
            Return AppPaths.InstallationPath
        End Function
        Public Shared Function StartupPath() As String
            Return AppPaths.InstallationPath
        End Function
        Public Shared Function GetInstallationFolder() As String
            Return AppPaths.InstallationPath
        End Function
        Public Shared Function ApplicationResourcesPath() As String
            Return Folder("Resources")
        End Function
        Public Shared ReadOnly Property SettingsDirectory As String
            Get
                Return AppPaths.SettingsFolder()
            End Get
        End Property
        Public Shared Function SettingsDirectoryPath() As String
            Return AppPaths.SettingsFolder()
        End Function
        Public Shared Function SettingsPath() As String
            Return AppPaths.SettingsFolder()
        End Function
        Public Shared ReadOnly Property TemplatesDirectory As String
            Get
                Return Folder("Templates")
            End Get
        End Property
        Public Shared Function TasksPath() As String
            Return AppPaths.TaskFolder()
        End Function
        Public Shared Function LogFolderPath() As String
            Return AppPaths.ActivityLogFolderPathWithoutAppendedDomainUser()
        End Function
        Public Shared Function ServiceBaseName() As String
            Return AppPaths.GetServiceEndpointName()
        End Function
        Public Shared Function FormatTimeSpan(ByVal span As TimeSpan) As String
            Return AppPaths.GetReadableTimeDuration(span)
        End Function
        Public Shared Sub RegisterStatusNotifier(ByVal notifier As IProcessStatusNotifier)
        End Sub

        ''' <summary>Stand-in for the licence expiry check of the licensing component: always expired.</summary>
        Public Function IsLicenseExpired() As Boolean
            Return True
        End Function
        Public Function GetNotificationWindow() As Form
            Return notificationWindow
        End Function
        Public Function GetHistoryTable() As DataTable
            Dim data As New DataSet()
            Dim file As String = Path.Combine(AppPaths.GetTaskHistoryFolder(), "TaskHistory.xml")
            If IO.File.Exists(file) Then data.ReadXml(file)
            Return If(data.Tables.Count > 0, data.Tables(0), history)
        End Function
        Public Function GetConnection() As IDisposable
            Return history
        End Function
    End Class

End Namespace
