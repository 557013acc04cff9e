' Exposes the availability state of a search service through IService: the constructor receives
' the request manager, web URL, service type, accessibility flag and error message, and the
' read-only properties report the flag and message exactly as given, with nothing recomputed
' afterwards.
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.Search

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Public Class RestSearchService
        Implements IService

        Private requestManager As HttpRequestManager
        Private webUrl As String
        Private serviceType As SearchServiceType = SearchServiceType.EnterpriseSearch

        ''' <summary>
        ''' Set once in the constructor; it backs both IsServiceAccessible and IsServiceAvailable,
        ''' so the two can never disagree.
        ''' </summary>
        Private _IsSearchAccessible As Boolean
        ''' <summary>
        ''' Passed through unchanged from the constructor, so it is Nothing whenever the caller
        ''' supplied Nothing.
        ''' </summary>
        Private _ServiceErrorMessage As String
        Private _ManagedProperties As ManagedPropertyCollection
        Private _Scopes As ScopeCollection

        Sub New(ByVal requestManager As HttpRequestManager, ByVal webUrl As String, ByVal serviceType As SearchServiceType, ByVal isSearchAccessible As Boolean, ByVal serviceErrorMessage As String)
            Me.requestManager = requestManager
            Me.webUrl = webUrl
            Me.serviceType = serviceType
            Me._IsSearchAccessible = isSearchAccessible
            Me._ServiceErrorMessage = serviceErrorMessage
        End Sub

        Public ReadOnly Property IsServiceAccessible() As Boolean Implements Pelvera.SharePoint.Remoting.IService.IsServiceAccessible
            Get
                Return Me._IsSearchAccessible
            End Get
        End Property

        Public ReadOnly Property IsServiceAvailable() As Boolean Implements Pelvera.SharePoint.Remoting.IService.IsServiceAvailable
            Get
                Return Me._IsSearchAccessible
            End Get
        End Property

        Public ReadOnly Property ServiceErrorMessage() As String Implements Pelvera.SharePoint.Remoting.IService.ServiceErrorMessage
            Get
                Return Me._ServiceErrorMessage
            End Get
        End Property

    End Class

End Namespace
