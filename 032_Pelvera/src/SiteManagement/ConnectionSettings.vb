' Holds the options for one site connection as plain mutable fields behind get/set properties,
' with defaults applied in the constructor. No property validates, converts or reacts to the value
' it is given, so callers own any range or null checks.
Imports SharePointDefinition

Namespace SiteManagement
Public Class ConnectionSettings

    ''' <summary>
    ''' Only the site URL has a field initialiser, so it starts as an empty string while UserName
    ''' stays Nothing until it is set.
    ''' </summary>
    Private m_sSiteUrl As String = ""
    Private m_sUserName As String
    Private m_sDomain As String
    Private m_sLogFileName As String
    Private m_iTimeoutMs As Integer
    Private m_bIsEnabled As Boolean
    Private m_bRetryOnError As Boolean
    Private m_bVerboseLogging As Boolean
    ''' <summary>
    ''' The constructor never touches this field, so SkipExisting starts as the Boolean default
    ''' False.
    ''' </summary>
    Private m_bSkipExisting As Boolean
    Private m_sExportFolder As String
    Private m_bIncludeHidden As Boolean

    ''' <summary>
    ''' The defaults turn retry and enabled on and verbose logging and hidden items off. They also
    ''' set the timeout to 1000 ms, leave the domain and export folder empty, and take the log file
    ''' name from the resource strings.
    ''' </summary>
    Public Sub New()
        m_bRetryOnError = True
        m_bIsEnabled = True
        m_iTimeoutMs = 1000
        m_sDomain = String.Empty
        m_sLogFileName = ResourceStrings.ggo()
        m_bVerboseLogging = False
        m_sExportFolder = String.Empty
        m_bIncludeHidden = False
    End Sub


    Public Property SiteUrl() As String
        Get
            Return m_sSiteUrl
        End Get
        Set(ByVal Value As String)
            m_sSiteUrl = Value
        End Set
    End Property


    Public Property UserName() As String
        Get
            Return m_sUserName
        End Get
        Set(ByVal Value As String)
            m_sUserName = Value
        End Set
    End Property

    ''' <summary>
    ''' This starts as an empty string rather than Nothing, so callers can test its length without a
    ''' null check.
    ''' </summary>
    Public Property Domain() As String
        Get
            Return Me.m_sDomain
        End Get
        Set(ByVal Value As String)
            m_sDomain = Value
        End Set
    End Property

    Public Property LogFileName() As String
        Get
            Return m_sLogFileName
        End Get
        Set(ByVal Value As String)
            m_sLogFileName = Value
        End Set
    End Property

    ''' <summary>
    ''' The value is stored as given, with nothing stopping zero or negative values, so every
    ''' consumer of TimeoutMs must cope with them.
    ''' </summary>
    Public Property TimeoutMs() As Integer
        Get
            Return m_iTimeoutMs
        End Get
        Set(ByVal Value As Integer)
            m_iTimeoutMs = Value
        End Set
    End Property

    Public Property IsEnabled() As Boolean
        Get
            Return m_bIsEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_bIsEnabled = Value
        End Set
    End Property

    Public Property RetryOnError() As Boolean
        Get
            Return m_bRetryOnError
        End Get
        Set(ByVal Value As Boolean)
            m_bRetryOnError = Value
        End Set
    End Property

    Public Property VerboseLogging() As Boolean
        Get
            Return m_bVerboseLogging
        End Get
        Set(ByVal Value As Boolean)
            m_bVerboseLogging = Value
        End Set
    End Property

    Public Property SkipExisting() As Boolean
        Get
            Return m_bSkipExisting
        End Get
        Set(ByVal Value As Boolean)
            m_bSkipExisting = Value
        End Set
    End Property

    Public Property ExportFolder() As String
        Get
            Return m_sExportFolder
        End Get
        Set(ByVal Value As String)
            m_sExportFolder = Value
        End Set
    End Property

    Public Property IncludeHidden() As Boolean
        Get
            Return m_bIncludeHidden
        End Get
        Set(ByVal value As Boolean)
            m_bIncludeHidden = value
        End Set
    End Property

End Class
End Namespace
