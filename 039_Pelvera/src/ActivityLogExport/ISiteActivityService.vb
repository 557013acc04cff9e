' A WCF service contract for querying and removing site activity records, keyed by site URL.
' Callers can check whether the service is mounted and whether a site is active or alive, then
' read one record or all records. They can delete one record or all of them, and end the session
' with Close.
Imports System.ServiceModel

Namespace ActivityLogExport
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
        Function GetSiteActivity(ByVal siteUrl As String) As SiteRecord
        ''' <summary>
        ''' Returns every record at once, keyed by a string, and by the other operations that key is
        ''' the site URL.
        ''' </summary>
        <OperationContract()>
        Function GetAllSiteActivities() As Dictionary(Of String, SiteRecord)
        <OperationContract()>
        Function DeleteSiteActivity(ByVal siteUrl As String) As Boolean
        <OperationContract()>
        Function DeleteAllSiteActivities() As Boolean
        <OperationContract()>
        Function Close() As Boolean
    End Interface
End Namespace
