' Declares the state shared by the parts of SoapRequestManager. It covers the HTTP manager and
' credentials used to set up service proxies, caches and counters for list item collection, and
' reusable XML documents and elements for query, view field, query option and batch requests.
Imports System.Net
Imports System.Threading
Imports System.Web.Services.Protocols
Imports System.Xml
Imports Pelvera.Windows.Application.Data
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.EnterpriseSearchManagement
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.PermissionManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.SharePoint.Remoting.SiteDataManagement
Imports Pelvera.SharePoint.Remoting.UserGroupManagement
Imports Pelvera.SharePoint.Remoting.ViewManagement

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1035")> _
    Partial Public Class SoapRequestManager
        Private collectionState As SoapRequestManager.ListItemCollectorCache
        Friend rootElement As XmlElement
        Friend currentListId As Guid
        Friend lastModified As Date
        Private credentialsValue As ICredentials
        ''' <summary>
        ''' Supplies the version family, cancellation state and per-URL credential configuration
        ''' that the search methods of this class rely on.
        ''' </summary>
        Private httpManager As HttpRequestManager
        Private currentListInfo As SoapRequestManager.ListItemCollector
        ''' <summary>
        ''' Set by CollectSearchResult for SharePoint 2010 and earlier, and left pointing at that
        ''' collector after it finishes.
        ''' </summary>
        Private activeSearchCollector As SoapRequestManager.SearchListItemCollector
        ''' <summary>
        ''' Keyed by list Guid, holding one ListItemCollector per list.
        ''' </summary>
        Private listInfoCache As Dictionary(Of Guid, SoapRequestManager.ListItemCollector)
        Private currentCollection As Int32
        Private collectionStack As List(Of String)
        Private listItemRequest As IListItemCollectRequest
        Private itemCount As Int32
        Private pageCount As Int32
        ''' <summary>
        ''' A blocking collection of XML nodes paired with two AutoResetEvents, each of which
        ''' releases one waiting thread per Set.
        ''' </summary>
        Private nodeQueue As System.Collections.Concurrent.BlockingCollection(Of XmlNode)
        Private producerSignal As AutoResetEvent
        Private consumerSignal As AutoResetEvent
        Private listsService As Lists
        Private viewsService As Views
        Private siteDataService As SiteData
        Private queryDocument As XmlDocument
        Private viewFieldsDocument As XmlDocument
        Private queryOptionsDocument As XmlDocument
        Private queryElement As XmlElement
        Private viewFieldsElement As XmlElement
        Private queryOptionsElement As XmlElement
        Private batchElement As XmlElement
        Private methodElement As XmlElement
    End Class
End Namespace
