' Gathers the displayed values of a lookup column's source list as a flat list of strings. The
' constructor derives the target from the lookup field: the lookup list's GUID, the URL of its
' first folder, and the name of the column to read. Each result passed to OnCollect is an XML row
' element. OnCollect appends that row's attribute for the column to LookupValues when the
' attribute is present. Unlike the dialog's nested handler of the same name, values are not keyed
' by ID and duplicates are kept.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.WebManagement
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports System.Collections.Generic
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Dockit.AllList.UIManagement
    Public Class FieldRequestHandler
        Implements ListItemCollectRequestHandler
        Private _itemIndex As Integer = 0
        Private _itemCount As Integer = 0
        Public ReadOnly Property ItemCount() As Integer
            Get
                Return _itemCount
            End Get
        End Property
        Private _progressIndex As Double = 0
        Private _processIndex As Double = 0
        Private _innerProcessIndex As Double = 0
        Private _destinationFolder As FolderClient = Nothing
        Private _destinationWeb As WebClient = Nothing
        Private _query As ViewQuery = Nothing
        Private _sourceList As ListMetadataClient = Nothing

        ''' <summary>
        ''' Requires lookup metadata with at least one folder and a LookupListID the Guid
        ''' constructor can parse; either failure throws out of the constructor. _processIndex and
        ''' _innerProcessIndex both start from the same argument.
        ''' </summary>
        Public Sub New(ByVal destinationField As FieldClient, ByVal innerProcessIndex As Double)
            _url = destinationField.LookupListMetadata.FolderCollection(0).Url
            _listGuid = New Guid(destinationField.LookupListID)
            _processIndex = innerProcessIndex
            _innerProcessIndex = innerProcessIndex
            _query = New ViewQuery()
            _lookUpShowField = destinationField.LookupField
            ' Builds a single-field view definition, such as <FieldRef Name='Title'/> for a Title
            ' lookup, with an empty Where clause.
            _query.ViewFields = "<FieldRef Name='" & destinationField.LookupField & "'/>"
            _query.Where = String.Empty
        End Sub

        ''' <summary>
        ''' Name of the lookup list column whose values are gathered; OnCollect reads it as the
        ''' attribute ows_ followed by this name.
        ''' </summary>
        Private _lookUpShowField As String = Nothing

        ''' <summary>
        ''' Values are kept in the order OnCollect received them; a value seen twice appears twice,
        ''' and this class never sorts or clears the list.
        ''' </summary>
        Private _lookUpValues As New List(Of String)
        ''' <summary>
        ''' Hands out the live list itself, so a caller sees values added by later OnCollect calls.
        ''' </summary>
        Public ReadOnly Property LookupValues() As List(Of String)
            Get
                Return _lookUpValues
            End Get
        End Property


        Public Sub OnCollect(ByVal result As Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectResult) Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.OnCollect
            Try
                ' The cast requires an InternalListItemCollectResult; any other result type throws
                ' and is only logged below.
                Dim node As System.Xml.XmlElement = CType(result, Pelvera.SharePoint.Remoting.RequestManagement.InternalListItemCollectResult).Node
                ' Row attributes carry the SharePoint ows_ prefix, so a LookupField of Title is
                ' read from ows_Title. A row lacking that attribute is skipped without logging.
                If node.HasAttribute("ows_" & _lookUpShowField) Then
                    ' Each call adds at most one value, taken as the attribute's text exactly as
                    ' it appears in the row.
                    _lookUpValues.Add(node.GetAttribute("ows_" & _lookUpShowField).ToString)
                End If

            Catch ex As Exception
                ' Only the message is logged and the exception is not rethrown, so a bad row never
                ' raises an error out of this handler.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("FieldRequestHandler.OnCollect", String.Empty, ex.Message)
            End Try

        End Sub

#Region ""
        'Property Bag Values

        Public Sub OnEndCollect() Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.OnEndCollect

        End Sub

        Public Sub OnPrepareCollect(ByVal index As Integer) Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.OnPrepareCollect

        End Sub

        Public ReadOnly Property CollectFolderOnly() As Boolean Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.CollectFolderOnly
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property CollectResultType() As Pelvera.SharePoint.Remoting.RequestManagement.RequestResultType Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.CollectResultType
            Get
                ' Asks for XML results, the form OnCollect reads as an XmlElement node.
                Return RequestResultType.ReturningXml
            End Get
        End Property

        Public Sub OnPrepareCollect() Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.OnPrepareCollect

        End Sub

        Public ReadOnly Property RelativeUrl() As String Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.RelativeUrl
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property ViewGuid() As System.Guid Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.ViewGuid
            Get
                ' Nothing converts to Guid.Empty here, so no view is named.
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property ViewQuery() As Pelvera.SharePoint.Remoting.ListManagement.ViewQuery Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.ViewQuery
            Get
                Return Nothing
            End Get
        End Property
#End Region

        Private _listGuid As Guid = Nothing
        Public ReadOnly Property ListGuid() As Guid Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.ListGuid
            Get
                Return _listGuid
            End Get
        End Property

        Private _url As String = Nothing
        Public ReadOnly Property Url() As String Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.Url
            Get
                Return _url
            End Get
        End Property

        Public Sub OnEndCollect(ByVal state As Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectState) Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.OnEndCollect

        End Sub

        Public Sub OnIgnore(ByVal result As Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectResult) Implements Pelvera.SharePoint.Remoting.RequestManagement.RequestHandler.OnIgnore

        End Sub

        Public Sub OnNotify(notificationEventType As Pelvera.SharePoint.Remoting.RequestManagement.NotificationEventType) Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.OnNotify

        End Sub
    End Class
End Namespace
