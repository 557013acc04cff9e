' Licence, evaluation and usage information of the list-exporter windows, written from their callers.
' Stand-ins for the licensing component (not to be had here): no licence is ever found, so the
' windows always take their evaluation/registration path.
Imports System.IO

''' <summary>Product and licence information of the program (no licence: evaluation).</summary>
Public NotInheritable Class AppInfo
    Private Sub New()
    End Sub

    Public Shared ReadOnly Property ApplicationName As String
        Get
            Return Pelvera.Windows.Application.Usage.Product.ApplicationName
        End Get
    End Property
    Public Shared ReadOnly Property MainApplicationName As String
        Get
            Return Pelvera.Windows.Application.Usage.Product.FullName
        End Get
    End Property
    Public Shared ReadOnly Property ApplicationNameAttribute As String
        Get
            Return Pelvera.Windows.Application.Usage.Product.ShortName
        End Get
    End Property
    Public Shared ReadOnly Property ProductName As String
        Get
            Return Pelvera.Windows.Application.Usage.Product.Name
        End Get
    End Property
    Public Shared Function ProductTitle() As String
        Return Pelvera.Windows.Application.Usage.Product.ApplicationName
    End Function

    ''' <summary>The licensed product name; empty, since no licence is installed.</summary>
    Public Shared ReadOnly Property Product As String = ""
    Public Shared ReadOnly Property IsEvaluation As Boolean = True
    Public Shared ReadOnly Property LicenseType As Pelvera.Windows.Application.Usage.EvalTypeEnum = Pelvera.Windows.Application.Usage.EvalTypeEnum.Invalid
    Public Shared ReadOnly Property EvaluationType As Pelvera.Windows.Application.Usage.EvalTypeEnum = Pelvera.Windows.Application.Usage.EvalTypeEnum.Unregistered
    Public Shared ReadOnly Property EvalType As Pelvera.Windows.Application.Usage.EvalTypeEnum
        Get
            Return Pelvera.Windows.Application.Usage.Product.EvalType
        End Get
    End Property
    Public Shared ReadOnly Property PlanType As String = ""
    Public Shared ReadOnly Property CountDaysFromStart As Boolean = True
    Public Shared ReadOnly Property ActivationDate As String = ""
    Public Shared ReadOnly Property DaysUsed As Integer = 0
    Public Shared ReadOnly Property PeriodDays As Integer = 0
End Class

''' <summary>Data-transfer counter of the licence: nothing licensed, nothing counted.</summary>
Public NotInheritable Class DataCounter
    Private Sub New()
    End Sub
    Public Shared ReadOnly Property IsLicensed As Boolean = False
    Public Shared Function UsedMegabytes() As Double
        Return 0
    End Function
End Class

''' <summary>Usage service of the licence (not to be had here): no limit, no usage, started today.</summary>
Public NotInheritable Class UsageService
    Private Sub New()
    End Sub
    Public Shared Sub Refresh()
    End Sub
    Public Shared Function SizeLimitBytes() As String
        Return ""
    End Function
    Public Shared Function UsedBytes() As Double
        Return 0
    End Function
    Public Shared Function StartDate() As String
        Return DateTime.Today.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

''' <summary>Task-history settings of the task manager: the history of a task and whether it loads at start-up.</summary>
Public NotInheritable Class LicenseChecker
    Private Sub New()
    End Sub

    Private Shared history As New DataTable("TaskHistory")
    Private Shared showOnStartup As Boolean = True

    Private Shared ReadOnly Property SettingsFile As String
        Get
            Return Path.Combine(AppPaths.SettingsFolder(), "TaskManager.xml")
        End Get
    End Property

    ''' <summary>Reads the history of the task's runs from the task-history folder.</summary>
    Public Shared Sub LoadHistory(ByVal taskName As String)
        Dim data As New DataSet()
        Dim file As String = Path.Combine(AppPaths.GetTaskHistoryFolder(), taskName & ".xml")
        If IO.File.Exists(file) Then data.ReadXml(file)
        history = If(data.Tables.Count > 0, data.Tables(0), New DataTable("TaskHistory"))
    End Sub

    Public Shared Function GetHistoryTable() As DataTable
        Return history
    End Function

    Public Shared Function GetShowOnStartup() As Boolean
        If File.Exists(SettingsFile) Then Boolean.TryParse(File.ReadAllText(SettingsFile).Trim(), showOnStartup)
        Return showOnStartup
    End Function

    Public Shared Sub SetShowOnStartup(ByVal value As Boolean)
        showOnStartup = value
    End Sub

    Public Shared Sub SaveSettings()
        Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile))
        File.WriteAllText(SettingsFile, showOnStartup.ToString())
    End Sub

    ''' <summary>Stand-in for the licensing component: the licence never changes (there is none).</summary>
    Public Shared Function IsLicenseChanged() As Boolean
        Return False
    End Function
End Class
