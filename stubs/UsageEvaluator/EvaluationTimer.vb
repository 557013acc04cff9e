' Stand-in for the evaluation timer and version information of the licence evaluation component
' (EvaluationTimer, ProductVersionInfo), which the list exporter's settings migrator (015) drives
' once the evaluation reports a running trial. Only the called members are here, written from those
' calls. Like the evaluator it refuses: no evaluation time is left and the timer never runs; the
' values handed in are only kept.
Namespace Pelvera.Windows.Application.Usage

    Public NotInheritable Class EvaluationTimer

        Private Shared interval As String = String.Empty
        Private Shared timeLeft As String = String.Empty

        Private Sub New()
        End Sub

        Public Shared Sub Load()
        End Sub

        Public Shared Sub Save()
        End Sub

        ''' <summary>The stored evaluation time left (none).</summary>
        Public Shared Function GetTimeLeft() As String
            Return timeLeft
        End Function

        ''' <summary>The evaluation time of a new trial (none).</summary>
        Public Shared Function GetDefaultTimeLeft() As Double
            Return 0.0
        End Function

        Public Shared Sub SetInterval(ByVal value As String)
            interval = If(value, String.Empty)
        End Sub

        Public Shared Sub SetTimeLeft(ByVal value As String)
            timeLeft = If(value, String.Empty)
        End Sub

        ''' <summary>Starts counting the evaluation down: there is none, so nothing runs.</summary>
        Public Shared Sub Start()
        End Sub

    End Class

    Public NotInheritable Class ProductVersionInfo

        Private Shared currentVersion As Double

        Private Sub New()
        End Sub

        ''' <summary>The share of the evaluation left (none).</summary>
        Public Shared Function GetLeaveRatio() As Double
            Return 0.0
        End Function

        Public Shared Sub SetCurrentVersion(ByVal version As Double)
            currentVersion = version
        End Sub

    End Class

End Namespace
