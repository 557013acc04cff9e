' Collects list items in one of two modes picked by the constructor: a listener-driven mode
' holding an ICollectListener, or a paging mode holding an IListItemPaging source. Both
' constructors give each instance a fresh operation id and an unsignaled AutoResetEvent. The
' parameterless ExecuteAndWait starts Collect and then blocks until that event is set.
' RetryAndWait turns collecting back on, requests the next batch and blocks the same way.
Imports System.Threading
Imports System.Xml
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.SiteDataManagement

Namespace App.SharePointSync
    Partial Public Class ListCollector
        Partial Private Class ListItemCollector
            Implements IDisposable

#Region "Fields for Worker class"

            Private _sourceTarget As IListItemPaging
            Private _operationId As Guid = Nothing
            Private _bindingTarget As Object = New XmlDocument
            Private _errorMessage As String
            Private _failedCount As Integer = 0

            'Site data related variables
            Friend _pendingItems As List(Of String) = New List(Of String)
            Friend _columnAliases As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Friend _queryBatches As List(Of String) = New List(Of String)
            Private _batchIndex As Integer = 0
            Private _batchCount As Integer = 0
            Private _isCollecting2 As Boolean = False
            Private _closingTag As String = String.Empty
            Private _collecting As Boolean = True
            Private _includeAll As Boolean = False
            Private _syncRoot As Object = New Object
            Private _isDisposed As Boolean = False
#End Region '// Fields for Worker class

            ''' <summary>
            ''' Listener mode. The event starts unsignaled, so ExecuteAndWait stays blocked until
            ''' something sets _completedEvent.
            ''' </summary>
            Public Sub New(ByVal connection As SharePointConnection, ByVal listener As ICollectListener, Optional ByVal collectAll As Boolean = True, Optional ByVal cache As ClientContext2 = Nothing)
                'Creating Unique ID
                _operationId = Guid.NewGuid
                Me._context = connection
                Me._request = listener
                Me._collectAll = collectAll
                Me._cache = cache
                _completedEvent = New AutoResetEvent(False)
            End Sub


            ''' <summary>
            ''' Paging mode. _request is left unset here; the Boolean ExecuteAndWait overload is the
            ''' one that reads _sourceTarget.
            ''' </summary>
            Public Sub New(ByVal connection As SharePointConnection, ByVal paging As IListItemPaging, Optional ByVal collectAll As Boolean = True, Optional ByVal cache As ClientContext2 = Nothing)
                'Creating Unique ID
                _operationId = Guid.NewGuid
                Me._context = connection
                Me._sourceTarget = paging
                Me._collectAll = collectAll
                Me._cache = cache
                _completedEvent = New AutoResetEvent(False)
            End Sub

            Public ReadOnly Property OperationId As System.Guid
                Get
                    Return Me._operationId
                End Get
            End Property


            ''' <summary>
            ''' Collect must return before WaitOne is reached, and the caller's thread then waits on
            ''' _completedEvent.
            ''' </summary>
            Public Sub ExecuteAndWait()
                Collect(Me._request, Me._collectAll)
                _completedEvent.WaitOne()
            End Sub

            ''' <summary>
            ''' The Boolean argument is never read and only selects this overload. It returns as
            ''' soon as CollectListItems returns, without waiting on _completedEvent.
            ''' </summary>
            Public Sub ExecuteAndWait(ByVal nonExtensie20 As Boolean)
                CollectListItems(_sourceTarget)
            End Sub


            Public Sub Cancel()
                _listsService.CancelAsync(Nothing)
            End Sub

            ''' <summary>
            ''' _collecting is set back to True before the next batch is requested, and the call
            ''' then blocks like ExecuteAndWait.
            ''' </summary>
            Public Sub RetryAndWait()
                _collecting = True
                RequestNextBatch()
                _completedEvent.WaitOne()
            End Sub
        End Class


    End Class
End Namespace
