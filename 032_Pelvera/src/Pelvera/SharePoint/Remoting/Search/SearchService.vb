Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.SharePoint.Remoting.Search
    ''' <summary>
    ''' Represents a search service for SharePoint.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SearchService
        Implements IService

        Private _requestManager As HttpRequestManager
        Private _url As String
        Private _serviceType As SearchServiceType
        Private _serviceAccessible As Boolean
        Private _lastError As String
        Private _managedProperties As ManagedPropertyCollection
        Private _scopes As ScopeCollection

        ''' <summary>
        ''' Friend constructor. Accessibility and the last error are fixed here and never refreshed
        ''' by this class.
        ''' </summary>
        Friend Sub New(ByVal requestManager As HttpRequestManager, ByVal url As String, ByVal type As SearchServiceType, ByVal accessible As Boolean, ByVal lastError As String)
            _requestManager = requestManager
            _url = url
            _serviceType = type
            _serviceAccessible = accessible
            _lastError = lastError
        End Sub

        ''' <summary>
        ''' Gets a value indicating the type of search service.
        ''' </summary>
        ''' <value>SearchServiceType</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ServiceType() As SearchServiceType
            Get
                Return _serviceType
            End Get
        End Property

        ''' <summary>
        ''' Gets a value indication whether the web service is accessible using the current credentials.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsServiceAccessible() As Boolean Implements IService.IsServiceAccessible
            Get
                Return _serviceAccessible
            End Get
        End Property

        ''' <summary>
        ''' Gets a value indicating whether the search service is available for SharePoint Online
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsServiceAvailable() As Boolean Implements IService.IsServiceAvailable
            Get
                ' Returns the same flag as IsServiceAccessible. There is no separate availability
                ' check.
                Return _serviceAccessible
            End Get
        End Property

        ''' <summary>
        ''' Collects the search scopes.
        ''' </summary>
        ''' <returns>ScopeCollection</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Scopes() As ScopeCollection
            Get
                ' Every read builds a new collection and sends a new request, replacing the
                ' previous one. Read the property once and keep the result.
                _scopes = New ScopeCollection(_url)
                ' The request manager fills the collection through its OnCollect callback, one
                ' Scope per result.
                _requestManager.SendRequest(RequestType.CollectScope, _scopes, False, String.Empty)
                Return _scopes
            End Get
        End Property

        ''' <summary>
        ''' Collects All Managed Properties.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property AllManagedProperties() As ManagedPropertyCollection
            Get
                ' Same per-read behaviour as Scopes: a new collection and a new request on each
                ' access.
                _managedProperties = New ManagedPropertyCollection(_url)
                _requestManager.SendRequest(RequestType.CollectManagedProperty, _managedProperties, False, String.Empty)
                Return _managedProperties
            End Get
        End Property

        ''' <summary>
        ''' Gives the Error returned by the web service.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ServiceErrorMessage() As String Implements IService.ServiceErrorMessage
            Get
                ' The error given at construction, not one from the scope or property requests.
                Return _lastError
            End Get
        End Property
    End Class

End Namespace
