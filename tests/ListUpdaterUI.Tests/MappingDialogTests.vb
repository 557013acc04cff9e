Imports ActivityLogExport
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Job 5, the formula builder of the updater's other version (ActivityLogExport.FormulaDialog): OK checks the formula
''' as the dialog closes and keeps the dialog open with the problems listed; Cancel closes it without a check.
''' </summary>
Public Class FormulaDialogTests

    <Fact>
    Public Sub AFormulaWithoutBracketsIsRefusedOnOkAndCancelClosesUnchecked()
        Dim root As String = Path.Combine(Path.GetTempPath(), "formulaDialog_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = root
        Try
            Dim shown As New List(Of String)
            Dim stayedOpen As Boolean = False
            Using dialog As New FormulaDialog("Title", "Title")
                AddHandler dialog.Shown, Sub()
                                             shown.AddRange(CloseMessageBoxesDuring(Sub() dialog.OKButton.PerformClick()))
                                             stayedOpen = dialog.Visible
                                             dialog.CancelButton.PerformClick()
                                         End Sub
                Assert.Equal(DialogResult.Cancel, dialog.ShowDialog())
            End Using
            Assert.True(stayedOpen)
            Assert.Single(shown)
        Finally
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
            ErrorLog.ActiveErrorLogWriter = Nothing
            Try
                Directory.Delete(root, True)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>Closes each message box shown while the action runs, as a user pressing its close button, and keeps its text.</summary>
    Private Shared Function CloseMessageBoxesDuring(ByVal action As Action) As List(Of String)
        Dim shown As New List(Of String)
        Using timer As New Timer()
            timer.Interval = 100
            AddHandler timer.Tick, Sub()
                                       For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If open.GetType().Name.Contains("MessageBox") Then
                                               shown.Add(open.Text)
                                               open.Close()
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
            timer.Stop()
        End Using
        Return shown
    End Function

End Class
