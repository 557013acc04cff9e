' The grouped source list under the names 022's third-version column mapping page (App/FieldMapping/ColumnMappingView)
' calls: the item drawn as chosen when the list opens (SetIndex, after the page sets SelectedItem) and its items
' (BindObservableCollection, the page's shared item collection).
Namespace Controls2

    Partial Public Class MappingComboBox

        Public Sub SetIndex(ByVal index As Integer)
            Me.HighlightIndex = index
        End Sub

        Public Sub BindObservableCollection(ByVal source As BindingSource)
            Me.DataSource = source
        End Sub

    End Class

End Namespace
