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
