' 027's ActivityExport.MetadataMappingForm starts its template-tree load with the start values as separate arguments
' (StartProcess(Me, name, loadOnly, node1, node2, …)); its handler reads them back as e.ProcessStartInfo(0), (1), ….
Namespace Pelvera.Windows.Application.UI
    Partial Public Class ProcessStatusUpdater
        ''' <summary>Starts the process with the values handed on as one array (ProcessStartInfo).</summary>
        Public Sub StartProcess(ByVal parent As Object, ByVal processName As String, ByVal firstValue As Object, ByVal secondValue As Object, ByVal ParamArray otherValues As Object())
            Dim values As New List(Of Object) From {firstValue, secondValue}
            values.AddRange(otherValues)
            StartProcess(parent, processName, CObj(values.ToArray()))
        End Sub
    End Class
End Namespace
