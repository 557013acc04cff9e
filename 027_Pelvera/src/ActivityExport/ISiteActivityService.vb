Imports System.ServiceModel

Namespace ActivityExport

    ''' <summary>
    ''' WCF contract. Site-specific operations identify the site by its URL string; the whole-set
    ''' operations take no argument.
    ''' </summary>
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
        Function GetSiteActivity(ByVal siteUrl As String) As SiteActivity

        <OperationContract()>
        Function GetAllSiteActivities() As Dictionary(Of String, SiteActivity)

        <OperationContract()>
        Function DeleteSiteActivity(ByVal siteUrl As String) As Boolean

        <OperationContract()>
        Function DeleteAllSiteActivities() As Boolean

        <OperationContract()>
        Function Close() As Boolean

    End Interface

End Namespace
