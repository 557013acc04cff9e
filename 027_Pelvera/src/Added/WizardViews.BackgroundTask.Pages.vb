' The one BackgroundTask and ProgressEventArgs (WizardViews.BackgroundTask.vb) under the further names the export wizard
' pages of part 039 (App\Export\Ui, ReferenceSelection, App\Levels) and part 015's export-items page call: their own
' written copies (039 WizardFramework.BackgroundTask/ProgressEventArgs, 015 WizardFramework.ProgressEventArgs) are gone.
Imports Pelvera.Windows.Application.UI

Namespace WizardViews

    Partial Public Class BackgroundTask

        ''' <summary>The run: the page does its work in the handler while the status dialog shows.</summary>
        Public Event DoWork(ByVal sender As Object, ByVal e As ProgressEventArgs)
        ''' <summary>Raised when the page sets the task busy or idle.</summary>
        Public Event BusyStateChanged(ByVal sender As Object, ByVal e As ProgressEventArgs)
        Public Event BusyState(ByVal sender As Object, ByVal e As ProgressEventArgs)

        Private Sub OnProcessStartDoWork(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles MyBase.ProcessStart
            RaiseEvent DoWork(sender, New ProgressEventArgs(e.ProcessName, e.ProcessStartInfo))
        End Sub

        Public Sub Run(ByVal parent As Object, ByVal processName As String, ByVal processStartInfo As Object)
            StartProcess(parent, processName, processStartInfo)
        End Sub

        ''' <summary>A running bar while the work goes on (True), none when it is done.</summary>
        Public Sub SetBusy(ByVal busy As Boolean)
            MarqueeStyle = busy
            Dim args As New ProgressEventArgs(String.Empty, busy)
            RaiseEvent BusyStateChanged(Me, args)
            RaiseEvent BusyState(Me, args)
        End Sub

        Public Sub SetStatus(ByVal statusText As String)
            OnProcessStatusUpdate(statusText)
        End Sub

        Public Sub SetStatusText(ByVal statusText As String)
            OnProcessStatusUpdate(statusText)
        End Sub

        Public Sub ReportStatus(ByVal statusText As String)
            OnProcessStatusUpdate(statusText)
        End Sub

        Public Sub SetMessage(ByVal statusText As String)
            OnProcessStatusUpdate(statusText)
        End Sub

        Public Shadows Sub ShowProgressBar(ByVal show As Boolean)
            MyBase.ShowProgressBar = show
        End Sub

        ''' <summary>The status dialog, as the owner of a message shown during the run.</summary>
        Public Function PopupOwner() As System.Windows.Forms.IWin32Window
            Return UpdaterUI
        End Function

        Public Function GetOwnerWindow() As Object
            Return UpdaterUI
        End Function
    End Class

    Partial Public Class ProgressEventArgs

        ''' <summary>The key of the work (its process name), as 015's export-items page reads it.</summary>
        Public ReadOnly Property Status As String
            Get
                Return ProcessName
            End Get
        End Property

        ''' <summary>The argument of the work.</summary>
        Public ReadOnly Property Data As Object
            Get
                Return ProcessStartInfo
            End Get
        End Property
    End Class
End Namespace
