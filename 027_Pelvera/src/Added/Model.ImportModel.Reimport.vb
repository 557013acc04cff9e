' The task's re-import activity as the other version's re-import screens read it (ReimportActivityForm:
' GetActivityDatas().GetTable(); its twin SelectFailedItemsDialog reads the same rows as ErrorReimportItems.
' ErrorItemsToFixOnReimportTable): 010's error items to fix on re-import.
Namespace ImportModel

    Partial Public Class ContentSource

        Public Function GetActivityDatas() As Pelvera.Dockit.Importing.Model.ErrorItemsToFixOnReimport
            Return ErrorReimportItems
        End Function

    End Class

End Namespace

' The re-import content as ReimportContentDialog reads and marks it, joined as its built twin SelectItemsToReimportDialog
' reads the same rows: GetReimportManager() = 010's ReimportItems (GetReimportContent = ReimportTable,
' UpdateReimportContentItemConfirmation = Update), CanMoveItem = IsTaskReimport and GetSourceName = the task type (the
' twin shows its move button for a re-import task of another type than the export).
Namespace ImportModel

    Partial Public Class ContentSource

        Public Function GetReimportManager() As ReimportManager
            Return New ReimportManager(ReimportItems)
        End Function

        Public Function CanMoveItem() As Boolean
            Return IsTaskReimport
        End Function

    End Class

    Public Class ReimportManager
        Private ReadOnly _items As Pelvera.Dockit.Importing.Model.ItemsToReimport

        Public Sub New(ByVal items As Pelvera.Dockit.Importing.Model.ItemsToReimport)
            _items = items
        End Sub

        Public Function GetReimportContent() As DataTable
            Return _items.ReimportTable
        End Function

        ''' <summary>Marks a row of the re-import content as included or not.</summary>
        Public Sub UpdateReimportContentItemConfirmation(ByVal include As Boolean, ByVal sourceIndex As String, ByVal destination As String, ByVal source As String)
            _items.Update(include, sourceIndex, destination, source)
        End Sub
    End Class

End Namespace

Namespace AppEnvironmentHost

    Partial Public Class ConfigurationSource
        ''' <summary>The task's type (ReimportContentDialog compares it with the metadata-load source).</summary>
        Public Function GetSourceName() As String
            Return TaskType
        End Function
    End Class

End Namespace
