' Holds ItemSource entries under one parent ItemSource fixed at construction. Only same-assembly
' code can create the list or add entries, and AddSource returns each entry's index.
Namespace App.Search
    Public Class SourceList
        Inherits CollectionBase
#Region "Declarations"
        Private lib_ As ItemSource
#End Region
#Region "Constructor"
        Friend Sub New(ByVal list_ As ItemSource)
            Me.lib_ = list_
        End Sub
#End Region
#Region "Properties And Method"
        Public ReadOnly Property Source() As ItemSource
            Get
                Return Me.lib_
            End Get
        End Property
        Friend Function AddSource(ByVal field_ As ItemSource) As Integer
            Return Me.InnerList.Add(field_)
        End Function
#End Region
    End Class
End Namespace
