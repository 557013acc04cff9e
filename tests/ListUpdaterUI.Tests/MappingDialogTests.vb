Imports ActivityLogExport
Imports App.CredentialPrompts
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Job 5, the column mapping's dialogs of the updater's other version: the formula builder (ActivityLogExport.FormulaDialog)
''' and the name under which a mapping is saved (App.CredentialPrompts.MappingDestinationDialog).
''' </summary>
Public Class MappingDialogTests

    ''' <summary>OK checks the formula as the dialog closes and keeps it open with the problems listed; Cancel closes it unchecked.</summary>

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

    ''' <summary>A saved template's name is taken only after the user agrees to replace it; a new name is taken trimmed.</summary>
    <Fact>
    Public Sub ASavedTemplateNameAsksBeforeItIsReplacedAndANewNameIsTaken()
        Dim root As String = Path.Combine(Path.GetTempPath(), "mappingDestination_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", root)
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = root
        Try
            Directory.CreateDirectory(Pelvera.DocKIT.MappingBase.GetTemplateFolder("Invoices"))

            Using dialog As New MappingDestinationDialog(String.Empty, New List(Of String) From {"Invoices"}, True)
                dialog.Show()
                ' The OK button, under the name its designer gives it.
                Dim ok = DirectCast(dialog.Controls.Find(App.FieldMapping.FormulaStrings.cyz(), True).Single(), Button)
                dialog.cboDestination.Text = "Invoices"
                Assert.Single(CloseMessageBoxesDuring(Sub() ok.PerformClick()))
                Assert.Null(dialog.DestinationName)

                dialog.cboDestination.Text = "  Contracts "
                Assert.Empty(CloseMessageBoxesDuring(Sub() ok.PerformClick()))
                Assert.Equal(DialogResult.OK, dialog.DialogResult)
                Assert.Equal("Contracts", dialog.DestinationName)
            End Using
        Finally
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
            ErrorLog.ActiveErrorLogWriter = Nothing
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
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
