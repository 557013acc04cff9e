' Holds a search service's reachability flag and error text, set once by the constructor and
' exposed through read-only properties.
Imports Pelvera.SharePoint.Remoting.Search

Namespace App.SharePointSync

    Public Class SearchServiceStatus
        Inherits ISearchResult
        Dim connection As SharePointConnection
        Dim serviceUrl As String
        ''' <summary>
        ''' The constructor always overwrites this default with its serviceType argument.
        ''' </summary>
        Dim serviceType As SearchServiceType = SearchServiceType.EnterpriseSearch
        Dim isAccessible As Boolean
        Dim errorMessage As String
        Dim searchItems As SearchQueries.SearchItemCollection
        Dim simpleItems As SearchQueries.SimpleItemCollection
        ''' <summary>
        ''' Stores each argument as given without checks, so a null URL or message passes straight
        ''' through to the properties.
        ''' </summary>
        Public Sub New(ByVal connection As SharePointConnection, ByVal serviceUrl As String, ByVal serviceType As SearchServiceType, ByVal isAccessible As Boolean, ByVal errorMessage As String)
            Me.connection = connection
            Me.serviceUrl = serviceUrl
            Me.serviceType = serviceType
            Me.isAccessible = isAccessible
            Me.errorMessage = errorMessage
        End Sub

        Public ReadOnly Property IsServiceAccessible() As Boolean
            Get
                Return isAccessible
            End Get
        End Property

        ''' <summary>
        ''' Reads the same field as IsServiceAccessible, so the two properties never disagree.
        ''' </summary>
        Public ReadOnly Property IsServiceAvailable() As Boolean
            Get
                Return isAccessible
            End Get
        End Property


        ''' <summary>
        ''' Returns whatever message the constructor received, which may be null.
        ''' </summary>
        Public ReadOnly Property ServiceErrorMessage() As String
            Get
                Return errorMessage
            End Get
        End Property

    End Class

End Namespace
