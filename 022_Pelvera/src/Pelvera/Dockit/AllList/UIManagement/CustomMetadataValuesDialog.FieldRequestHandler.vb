' Fetches the values of a lookup column's source list for the metadata values dialog, keyed by
' item ID. The constructor turns the lookup field into a request target: the lookup list's GUID,
' the URL of its first folder, and an XSL-linked view query that asks only for the displayed
' column. The interface properties expose that target, and OnPrepareCollect resets the item
' counter. Each result passed to OnCollect can add one ID-to-display-value pair to LookupValues,
' which callers read as the handler's own live dictionary.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Collections.Generic
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.WebManagement
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Dockit.AllList.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomMetadataValuesDialog
    Inherits System.Windows.Forms.Form
#Region "Inner Class"
    'For Getting the Values of Lookup Fields based on the View Input
    Private Class FieldRequestHandler
        Implements ListItemCollectRequestHandler

        ''' <summary>
        ''' Requires a lookup field whose lookup list metadata has at least one folder, because the
        ''' first folder's URL becomes the request URL. Its LookupListID must also be a string the
        ''' Guid constructor accepts; otherwise the constructor throws and no handler is created.
        ''' Both process-index fields receive the same innerProcessIndex value.
        ''' </summary>
        Public Sub New(ByVal destinationField As FieldClient, ByVal innerProcessIndex As Double)
            _url = destinationField.LookupListMetadata.FolderCollection(0).Url
            _listGuid = New Guid(destinationField.LookupListID)
            _processIndex = innerProcessIndex
            _innerProcessIndex = innerProcessIndex
            _query = New ViewQuery()
            _lookUpShowField = destinationField.LookupField
            ' The view asks for one field only, so a lookup on Title gives <FieldRef
            ' Name='Title'/>. The same name is kept in _lookUpShowField so OnCollect can find that
            ' column in the returned table.
            _query.ViewFields = "<FieldRef Name='" & destinationField.LookupField & "'/>"
            ' An empty Where clause leaves the query without a filter condition.
            _query.Where = String.Empty
            ' HasXslLink marks the query for the XSL-rendered path, which matches OnCollect
            ' casting each result to XslQueryEntryCollectResult and reading its DataTable.
            _query.HasXslLink = True
        End Sub
        Private _itemIndex As Integer = 0
        Private _itemCount As Integer = 0
        Private _lookUpShowField As String = Nothing

        ''' <summary>
        ''' Maps each lookup item's ID, as text, to its displayed value; a dictionary accepts only
        ''' one entry per ID.
        ''' </summary>
        Private _lookUpValues As New Dictionary(Of String, String)
        ''' <summary>
        ''' Returns the handler's own dictionary rather than a new one, so pairs added by later
        ''' OnCollect calls are visible to a caller already holding this reference.
        ''' </summary>
        Public ReadOnly Property LookupValues() As Dictionary(Of String, String)
            Get
                Return _lookUpValues
            End Get
        End Property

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

        Public Sub OnCollect(ByVal result As Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectResult) Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.OnCollect
            Try
                ' A result of any other type makes this cast throw; the exception is caught below
                ' and only logged, so that result adds nothing.
                Dim dataTable As System.Data.DataTable = CType(result, Pelvera.SharePoint.Remoting.RequestManagement.XslQueryEntryCollectResult).DataTable
                ' Only row 0 of each delivered table is read: a table with three rows adds one
                ' pair, and an empty table adds none.
                If dataTable.Rows.Count > 0 Then
                    Dim dataRow As System.Data.DataRow = dataTable.Rows(0)
                    ' Add throws on an ID already present, so the first display value stored for
                    ' an ID is kept and the repeat is only logged. A missing ID or lookup column
                    ' also throws and is logged, while a DBNull cell becomes an empty string
                    ' through ToString.
                    _lookUpValues.Add(dataRow("ID").ToString, dataRow(_lookUpShowField).ToString)
                End If
            Catch ex As Exception
                ' Only the exception message is written and nothing is rethrown, so no exception
                ' leaves OnCollect.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("FieldRequestHandler.OnCollect", String.Empty, ex.Message)
            End Try
        End Sub


#Region ""
        'Property Bag Values

        Public ReadOnly Property CollectFolderOnly() As Boolean Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.CollectFolderOnly
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property CollectResultType() As Pelvera.SharePoint.Remoting.RequestManagement.RequestResultType Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.CollectResultType
            Get
                Return RequestResultType.ReturningXml
            End Get
        End Property

        Public Sub OnPrepareCollect() Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.OnPrepareCollect
            ' Resets the item counter at the start of a collection pass.
            _itemIndex = 0
        End Sub

        Public ReadOnly Property RelativeUrl() As String Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.RelativeUrl
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property ViewGuid() As System.Guid Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.ViewGuid
            Get
                ' Nothing for a Guid structure yields Guid.Empty, so no view is named.
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property ViewQuery() As Pelvera.SharePoint.Remoting.ListManagement.ViewQuery Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.ViewQuery
            Get
                ' Returns the query instance built in the constructor, the same object on every
                ' read, so changes made through it carry over to later requests.
                Return _query
            End Get
        End Property
#End Region

        Private _listGuid As Guid = Nothing
        Public ReadOnly Property ListGuid() As Guid Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.ListGuid
            Get
                Return _listGuid
            End Get
        End Property

        Public Sub OnEndCollect() Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.OnEndCollect

        End Sub

        Public Sub OnPrepareCollect(ByVal index As Integer) Implements Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectRequestHandler.OnPrepareCollect

        End Sub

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
#End Region
End Class
End Namespace
