' Declares a WCF service contract for checking sites: callers can confirm the service is up, test
' a site URL (optionally with a login URL), read or delete stored FederatedSiteActivity records
' singly or all at once, and close the service.
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace Pelvera.XPlica.UIManagement

    ''' <summary>
    ''' Each SiteStatus value carries EnumMember, so every value can be serialized across the
    ''' service boundary.
    ''' </summary>
    <DataContract>
    Public Enum SiteStatus

        <EnumMember>
        NotYetVerified = 0

        <EnumMember>
        PersistentConnectivity = 1

        <EnumMember>
        Inactive = 2
    End Enum

    <ServiceContract>
    Public Interface IWebSsoVerifier

        <OperationContract>
        Function IsMounted() As Boolean

        <OperationContract>
        Function Greetings() As String

        <OperationContract>
        Function IsActive(ByVal siteUrl As String) As Boolean

        <OperationContract>
        Function IsAlive(ByVal siteUrl As String, ByVal loginUrl As String) As Boolean

        <OperationContract>
        Function GetSiteActivity(ByVal siteUrl As String) As FederatedSiteActivity

        ''' <summary>
        ''' Returns all records in a single call, keyed by string.
        ''' </summary>
        <OperationContract>
        Function GetAllSiteActivities() As Dictionary(Of String, FederatedSiteActivity)

        <OperationContract>
        Function DeleteSiteActivity(ByVal siteUrl As String) As Boolean

        <OperationContract>
        Function DeleteAllSiteActivities() As Boolean

        <OperationContract>
        Function Close() As Boolean
    End Interface
End Namespace
