' Supplies a list-collection request with its target and turns each collected result into one
' title-to-value lookup entry. The request machinery reads the target from Url, ListGuid and
' ViewQuery, which return the fields m_Url, m_ListGuid and m_ViewQuery, and reports back through
' OnPrepareCollect and OnCollect. Afterwards callers read LookupValues and ItemCount. Entries pile
' up in m_LookupValues across OnCollect calls, because nothing here clears that dictionary.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Namespace ActivityLogExport
    <Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Friend Class CollectorForm
        Inherits System.Windows.Forms.Form

        Partial Private Class ListItemCollector

            Implements RequestHandling.IListItemCollectCallback

            ''' <summary>
            ''' Every failure in here is logged and not rethrown to the caller. That includes a
            ''' result that is not a ListItemCollectResult, where CType throws InvalidCastException,
            ''' a missing column, and a title already present, where Dictionary.Add throws
            ''' ArgumentException.
            ''' </summary>
            Public Sub OnCollect(ByVal result As RequestHandling.CollectResult) Implements RequestHandling.IListItemCollectCallback.OnCollect
                Dim collectResult As RequestHandling.ListItemCollectResult
                Dim itemsTable As DataTable
                Dim canAllow As Boolean = False

                Try

                    collectResult = CType(result, RequestHandling.ListItemCollectResult)

                    itemsTable = collectResult.GetItems()
                    ' Only the first row of each result is used, and an empty table adds nothing.
                    ' For example, if the title column holds "Open" and the m_ValueColumn column
                    ' holds "3", the key "Open" maps to "3".
                    If (itemsTable.Rows.Count > 0) Then

                        Dim itemRow As DataRow = itemsTable.Rows(0)

                        ' A DBNull cell becomes an empty string through ToString, so a missing
                        ' title still adds the key "" once; a second empty title then fails on
                        ' Add.
                        m_LookupValues.Add(itemRow(AppResources.ResourceStrings.TitleColumnName()).ToString(), itemRow(m_ValueColumn).ToString())

                    End If

                Catch ex As Exception
                    canAllow = False
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.ResourceStrings.CollectorLogSource(), AppResources.ResourceStrings.CollectorLogMethod(), ex.Message)
                End Try
            End Sub

            Public ReadOnly Property CollectFolderOnly() As Boolean Implements RequestHandling.IListItemCollectCallback.CollectFolderOnly
                Get
                    Return False
                End Get
            End Property

            Public ReadOnly Property CollectResultType() As RequestResultType Implements RequestHandling.IListItemCollectCallback.CollectResultType
                Get
                    Return RequestResultType.ListItemCollection
                End Get
            End Property

            ''' <summary>
            ''' Sets m_CollectedCount back to zero before a collection, so counts from an earlier
            ''' run do not carry over.
            ''' </summary>
            Public Sub OnPrepareCollect() Implements RequestHandling.IListItemCollectCallback.OnPrepareCollect
                m_CollectedCount = 0
            End Sub

            Public ReadOnly Property RelativeUrl() As String Implements RequestHandling.IListItemCollectCallback.RelativeUrl
                Get
                    Return String.Empty
                End Get
            End Property

            Public ReadOnly Property ViewGuid() As System.Guid Implements RequestHandling.IListItemCollectCallback.ViewGuid
                Get
                    ' Nothing for a Guid property yields Guid.Empty, and RelativeUrl above gives
                    ' an empty string, so Url, ListGuid and ViewQuery carry the target.
                    Return Nothing
                End Get
            End Property

            Public ReadOnly Property ViewQuery() As Querying.ListViewQuery Implements RequestHandling.IListItemCollectCallback.ViewQuery
                Get
                    Return m_ViewQuery
                End Get
            End Property

            Public ReadOnly Property ListGuid() As System.Guid Implements RequestHandling.IListItemCollectCallback.ListGuid
                Get
                    Return m_ListGuid
                End Get
            End Property

            Public ReadOnly Property Url() As String Implements RequestHandling.IListItemCollectCallback.Url
                Get
                    Return m_Url
                End Get
            End Property

            ''' <summary>
            ''' End, ignore and notification events are accepted to satisfy the callback interface
            ''' and have no effect here.
            ''' </summary>
            Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements RequestHandling.IListItemCollectCallback.OnEndCollect

            End Sub

            Public Sub OnIgnore(ByVal result As RequestHandling.CollectResult) Implements RequestHandling.IListItemCollectCallback.OnIgnore

            End Sub

            Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements RequestHandling.IListItemCollectCallback.OnNotify

            End Sub

            Public ReadOnly Property LookupValues() As Dictionary(Of String, String)

                Get
                    Return m_LookupValues
                End Get

            End Property

            ''' <summary>
            ''' Gets the itemCount.
            ''' </summary>
            Public ReadOnly Property ItemCount() As Integer
                Get
                    Return m_ItemCount
                End Get
            End Property

        End Class

    End Class
End Namespace
