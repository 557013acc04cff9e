' The importer's filter condition dialog, as FilterConditionsPage opens it (a task's settings, folder or file level; it reads
' Query). The first commit holds this dialog twice under other versions' models, with the same designer fields: 032's
' Pelvera.SharePoint.Remoting.UI.BuildFilterConditionDialog (rule and field lists) and 039's (the migrator's RulePair). This
' is 032's, the one 027 sees, taking the task: the page keeps only its query, so the dialog's rule and field lists are its own.
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.SharePoint.Remoting.UI

Namespace Pelvera.Dockit.UIManagement.Dialogs
    Public Class BuildFilterConditionDialog
        Inherits Pelvera.SharePoint.Remoting.UI.BuildFilterConditionDialog

        Public Sub New(ByVal isFolderQuery As Boolean, ByVal settings As TaskSettings)
            MyBase.New(isFolderQuery, New List(Of ExportRules), New List(Of FieldNameCollection))
        End Sub
    End Class
End Namespace
