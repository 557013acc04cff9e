' Holds ResultItem objects for one ItemSource fixed at construction. Only same-assembly code can
' create the list or add to it, so outside callers can read results but not add them.
Namespace App.Search
    Public Class ResultList
        Inherits CollectionBase
#Region "Declarations"
        Private libr_ As ItemSource
#End Region
#Region "Constructor"
        Friend Sub New(ByVal list_ As ItemSource)
            Me.libr_ = list_
        End Sub
#End Region
#Region "Properties And Methods"
        Public ReadOnly Property Source() As ItemSource
            Get
                Return Me.libr_
            End Get
        End Property
        Friend Function AddResult(ByVal contentType_ As ResultItem) As Integer
            Return Me.InnerList.Add(contentType_)
        End Function
#End Region
    End Class
End Namespace
