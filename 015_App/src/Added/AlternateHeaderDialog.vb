' ActivityExport.AlternateHeaderDialog: the dialog in which the search rule wizard's metadata page renames the
' metadata file's column headers (items and task in, ListViewItems out). It is App.ImportOptions.ColumnRenamingForm,
' which the list export's metadata page opens for the same work, under the name that page calls.
Imports Pelvera.SPListX.Exporting.Model

Namespace ActivityExport

Public Class AlternateHeaderDialog
    Inherits App.ImportOptions.ColumnRenamingForm

    Public Sub New(ByVal value As ListView.ListViewItemCollection, ByVal settingsValue As TaskSettings)
        MyBase.New(value, settingsValue)
    End Sub

End Class

End Namespace
