' ActivityReports.ColumnPickerDialog(task, arrange): the export rules page's Add Fields dialog (it then lists the task's
' FieldNameCollection). It is App.ImportOptions.FieldMappingForm, which the export condition form opens for the same
' work with the same arguments (ExportConditionForm.vb:1243), under the name the page calls.
Imports Pelvera.SPListX.Exporting.Model

Namespace ActivityReports

    Public Class ColumnPickerDialog
        Inherits App.ImportOptions.FieldMappingForm

        Public Sub New(ByVal settings As TaskSettings, ByVal arrange As Boolean)
            MyBase.New(settings, arrange)
        End Sub

    End Class

End Namespace
