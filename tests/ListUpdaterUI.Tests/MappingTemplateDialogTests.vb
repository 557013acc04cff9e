Imports Pelvera.DMS.Controls
Imports Pelvera.Dockit.AllList.UIManagement.Dialogs
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Job 5, mapping templates: the name under which the column mapping page saves a template
''' (Dialogs.SaveAsNewTemplete, which it opens with the saved templates' names).
''' </summary>
Public Class MappingTemplateDialogTests

    <Fact>
    Public Sub ASavedTemplateNameAsksBeforeItIsReplacedAndANewNameIsTaken()
        Dim root As String = Path.Combine(Path.GetTempPath(), "allListUI_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", root)
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = root
        Try
            MappingSettings.CreateInstance("Invoices", False).Save()

            Using dialog As New SaveAsNewTemplete(String.Empty, New List(Of String) From {"Invoices"}, True)
                dialog.Show()
                dialog.cboDestination.Text = "Invoices"
                Dim asked As List(Of String) = CloseMessageBoxesDuring(Sub() OkButtonOf(dialog).PerformClick())
                Assert.Single(asked)
                Assert.Null(dialog.DestinationName)

                dialog.cboDestination.Text = "  Contracts "
                Assert.Empty(CloseMessageBoxesDuring(Sub() OkButtonOf(dialog).PerformClick()))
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

    Private Shared Function OkButtonOf(ByVal dialog As Form) As Button
        Return DirectCast(dialog.Controls.Find("cmdOK", True).Single(), Button)
    End Function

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
