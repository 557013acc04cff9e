' The start of the site-activity helper and the log writer that AppHost sets up (missing from the first
' commit): Main runs the application object, as the generated start of a WindowsFormsApplicationBase does.
Imports Pelvera.Windows.Application.Logging

Namespace Launcher
    Partial Friend Class AppHost

        ''' <summary>The helper's error log writer, created in InitializeLogFiles.</summary>
        Private errorLogWriter As IErrorLogWriter

        <STAThread()> _
        Friend Shared Sub Main(ByVal args As String())
            Dim host As New AppHost()
            host.Run(args)
        End Sub

    End Class
End Namespace
