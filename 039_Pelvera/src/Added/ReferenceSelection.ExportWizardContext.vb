' The export wizard's context as the pages in App\Export\Ui read it from their navigator (the task's settings),
' declared nowhere; and the sample file writer they save their embedded samples through (f.FileExporter), which is
' the task wizard manager's sample file display: the file is written to the temporary folder and opened.
Namespace ReferenceSelection

    Partial Public Interface ExportWizardContext
        Property TaskSettings() As Pelvera.XPlica.Exporting.Model.TaskSettings
    End Interface

End Namespace

Namespace f

    Public NotInheritable Class FileExporter

        Private Sub New()
        End Sub

        Public Shared Sub SaveToFile(ByVal fileName As String, ByVal stream As System.IO.Stream)
            Pelvera.XPlica.UIManagement.TaskWizardManager.ShowFileStream(fileName, stream)
        End Sub

    End Class

End Namespace
