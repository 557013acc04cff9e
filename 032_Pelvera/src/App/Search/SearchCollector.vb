' Gathers CollectedItem entries for one SourceConfig. Each OnCollect call through
' i.ISearchCollector casts its argument to i.SearchResult and pairs that result's List with the
' stored config in a new CollectedItem appended to the inner list. The CollectLibrariesOnly flag
' and Query string come only from the constructors and are exposed read-only; nothing in this
' class reads them. Entries can be found by position, by Id or by case-insensitive name, and the
' Id and name lookups return Nothing when nothing matches.
Namespace App.Search

    Public Class SearchCollector
        Inherits CollectionBase
        Implements i.ISearchCollector

#Region "Declarations"
        Private web_ As SourceConfig
        ''' <summary>
        ''' Constructors that omit these leave the defaults False and an empty string.
        ''' </summary>
        Private collectLibrariesOnly_ As Boolean = False
        Private query_ As String = String.Empty
#End Region

#Region "Constructors"
        Friend Sub New(ByVal web_ As SourceConfig)
            Me.web_ = web_
        End Sub

        Friend Sub New(ByVal web_ As SourceConfig, ByVal collectLibrariesOnly_ As Boolean)
            Me.web_ = web_
            Me.collectLibrariesOnly_ = collectLibrariesOnly_
        End Sub

        Friend Sub New(ByVal web_ As SourceConfig, ByVal query_ As String)
            Me.web_ = web_
            Me.query_ = query_
        End Sub

        Friend Sub New(ByVal web_ As SourceConfig, ByVal collectLibrariesOnly_ As Boolean, ByVal query_ As String)
            Me.web_ = web_
            Me.collectLibrariesOnly_ = collectLibrariesOnly_
            Me.query_ = query_
        End Sub
#End Region

#Region "Implementations"
        Public Overloads Sub OnCollect(ByVal result As i.CollectResult) Implements i.ISearchCollector.OnCollect
            ' The CType throws InvalidCastException when the argument is not an i.SearchResult,
            ' and nothing is added in that case.
            Dim result_ As i.SearchResult = CType(result, i.SearchResult)
            Me.AddCollected(New CollectedItem(result_.List, Me.web_))
        End Sub
#End Region

#Region "Properties And Methods"
        Public ReadOnly Property Url() As String
            Get
                Return Me.web_.Url
            End Get
        End Property

        Public ReadOnly Property CollectLibrariesOnly() As Boolean
            Get
                Return Me.collectLibrariesOnly_
            End Get
        End Property

        Public ReadOnly Property Query() As String
            Get
                Return Me.query_
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index_ As Integer) As CollectedItem
            Get
                ' Out-of-range indexes throw from the underlying list rather than returning
                ' Nothing.
                Return CType(Me.InnerList.Item(index_), CollectedItem)
            End Get
        End Property

        ''' <summary>
        ''' A linear scan where the first match wins, so with duplicate Ids a later entry is never
        ''' returned. Object.Equals compares the boxed values, so equal Ids match even as separate
        ''' instances.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal id_ As Guid) As CollectedItem
            Get
                Dim iterator_ As IEnumerator = Nothing
                Dim library_ As CollectedItem = Nothing
                Try
                    iterator_ = Me.InnerList.GetEnumerator()
                    While iterator_.MoveNext
                        Dim current_ As CollectedItem = CType(iterator_.Current, CollectedItem)
                        If Object.Equals(current_.Id, id_) Then
                            library_ = current_
                            Exit While
                        End If
                    End While
                Finally
                    ' The enumerator is disposed only if it supports IDisposable.
                    If TypeOf iterator_ Is IDisposable Then
                        TryCast(iterator_, IDisposable).Dispose()
                    End If
                End Try
                Return library_
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name_ As String) As CollectedItem
            Get
                Dim iterator_ As IEnumerator = Nothing
                Dim library_ As CollectedItem = Nothing
                Try
                    iterator_ = Me.InnerList.GetEnumerator()
                    While iterator_.MoveNext
                        Dim current_ As CollectedItem = CType(iterator_.Current, CollectedItem)
                        ' The match ignores case under the invariant culture, so "Docs" finds an
                        ' entry named "docs". A Nothing name matches only an entry whose Name is
                        ' also Nothing.
                        If String.Equals(name_, current_.Name, StringComparison.InvariantCultureIgnoreCase) Then
                            library_ = current_
                            Exit While
                        End If
                    End While
                Finally
                    If TypeOf iterator_ Is IDisposable Then
                        TryCast(iterator_, IDisposable).Dispose()
                    End If
                End Try
                Return library_
            End Get
        End Property

        Public ReadOnly Property Config() As SourceConfig
            Get
                Return Me.web_
            End Get
        End Property

        ''' <summary>
        ''' Unlike the Friend add methods in the sibling list classes, this one is Public. It
        ''' returns the new entry's index.
        ''' </summary>
        Public Function AddCollected(ByVal library_ As CollectedItem) As Integer
            Return Me.InnerList.Add(library_)
        End Function
#End Region

    End Class
End Namespace
