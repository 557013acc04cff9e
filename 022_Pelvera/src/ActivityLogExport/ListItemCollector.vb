' Gathers the values of one attribute from list item rows returned by a GetListItems request. The
' collector framework hands each result to OnCollect. When the row carries the attribute
' (ResourceStrings.AttributePrefix plus _AttributeName), its value is appended to LookupValues in
' arrival order, and duplicates are kept. The remaining properties describe the request: the list
' ListGuid at site Url, with no relative URL and no view query. The prepare, end, ignore and
' notify hooks do nothing.
Imports System.Xml
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.DataManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement.ListCollectors
Imports Pelvera.DocKIT.AllList

Namespace ActivityLogExport
Public Class ListItemCollector
    Inherits CollectionClientSpecifications

    Public ReadOnly Property LookupValues() As List(Of String)
        Get
            Return _LookupValues
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer
        Get
            Return _ItemCount
        End Get
    End Property

    ''' <summary>
    ''' Rows without the attribute are skipped silently. Any failure is written to the error log
    ''' with only the exception message and then swallowed, so the exception never reaches the
    ''' caller. This includes a result that is not an SPResultGetListItems.
    ''' </summary>
    Public Sub OnCollect(ByVal result As SPResultBase)
        Dim newRow As XmlElement
        Dim coll As SPResultGetListItems
        Dim raiseRowChanged As Boolean = False

        Try

            'Get the result object
            coll = CType(result, SPResultGetListItems)

            'Get the newly added Row
            newRow = coll.Row

            If newRow.HasAttribute(ResourceStrings.AttributePrefix & _AttributeName) Then

                _LookupValues.Add(newRow.GetAttribute(ResourceStrings.AttributePrefix & _AttributeName).ToString)

            End If

        Catch ex As Exception
            raiseRowChanged = False
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.CollectMethodName, ResourceStrings.CollectorSourceFileName, ex.Message)
        Finally

        End Try
    End Sub

    Public ReadOnly Property CollectFolderOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' This must stay in step with the cast in OnCollect. With any other result type, every
    ''' OnCollect call would fail the cast and only log.
    ''' </summary>
    Public ReadOnly Property CollectResultType As Pelvera.SharePoint.Remoting.RequestManagement.RequestResultType
        Get
            Return Pelvera.SharePoint.Remoting.RequestManagement.RequestResultType.GetListItems
        End Get
    End Property

    Public Sub OnPrepareCollect()

    End Sub

    Public ReadOnly Property RelativeUrl() As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property ViewGuid() As System.Guid
        Get
            Dim emptyGuid As System.Guid
            Return emptyGuid
        End Get
    End Property

    Public ReadOnly Property ViewQuery() As Pelvera.SharePoint.Remoting.DataManagement.QueryNode
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ListGuid() As System.Guid
        Get
            Return _ListID
        End Get
    End Property

    Public ReadOnly Property Url() As String
        Get
            Return _SiteUrl
        End Get
    End Property

    Public Sub OnEndCollect(ByVal state As Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectState)

    End Sub

    Public Sub OnIgnore(ByVal result As Pelvera.SharePoint.Remoting.RequestManagement.SPResultBase)

    End Sub

    Public Sub OnNotify(ByVal notificationEventType As Pelvera.SharePoint.Remoting.RequestManagement.NotificationEventType)

    End Sub
End Class
End Namespace
