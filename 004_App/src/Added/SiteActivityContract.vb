' The site-activity service's WCF contract and data (missing from the first commit), written from
' SiteActivityService: the operations it implements, the entry it keeps per site and the site states.
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace App.SiteActivity

    <ServiceContract()>
    Public Interface ISiteActivityService
        <OperationContract()>
        Function IsMounted() As Boolean
        <OperationContract()>
        Function Greetings() As String
        <OperationContract()>
        Function IsActive(ByVal siteUrl As String) As Boolean
        <OperationContract()>
        Function IsAlive(ByVal siteUrl As String, ByVal loginUrl As String) As Boolean
        <OperationContract()>
        Function GetSiteActivity(ByVal siteUrl As String) As SiteActivityEntry
        <OperationContract()>
        Function GetAllSiteActivities() As Dictionary(Of String, SiteActivityEntry)
        <OperationContract()>
        Function DeleteSiteActivity(ByVal siteUrl As String) As Boolean
        <OperationContract()>
        Function DeleteAllSiteActivities() As Boolean
        <OperationContract()>
        Function Close() As Boolean
    End Interface

    ''' <summary>The last known sign-in state of a site.</summary>
    <DataContract()>
    Public Class SiteActivityEntry
        <DataMember()>
        Public Property Status As SiteStatus
        <DataMember()>
        Public Property LastUpdated As DateTime
        <DataMember()>
        Public Property LoginUrl As String
    End Class

    <DataContract()>
    Public Enum SiteStatus
        <EnumMember()>
        Unknown
        <EnumMember()>
        Active
        <EnumMember()>
        Inactive
    End Enum

    ''' <summary>The service's log writer: the helper's error log.</summary>
    Friend NotInheritable Class Logger
        Public Shared Function GetInstance() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
        End Function
    End Class

    Partial Public Class SiteActivityService
        ''' <summary>Iterations of the key derivation for the sign-in key (the value is not known from the first commit).</summary>
        Private Const DefaultIterations As Integer = 2
    End Class

End Namespace
