Imports System.IO

' Both classes point the one error log at the same file; run them one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The list-exporter task manager (008 App.TaskTree.MainForm, the start's "tasks" window) and the
' dialogs of 015 that its commands open, behind the window's licence check (the window is built,
' not shown).
Public Class TaskManagerDialogTests

    Public Sub New()
        ' What the start (App.Program with "tasks") sets up before the window.
        Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(System.Diagnostics.FileVersionInfo.GetVersionInfo(GetType(App.Program).Assembly.Location))
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
        App.Startup.Application.CurrentApplication = New App.Startup.Application()
    End Sub

    ''' <summary>
    ''' Clicks the item and, while the modal dialog it opens runs, hands that dialog to the action.
    ''' </summary>
    Friend Shared Sub ClickAndAnswer(Of T As Form)(ByVal item As ToolStripItem, ByVal answer As Action(Of T))
        Dim answered As Boolean = False
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each openForm As Form In Application.OpenForms
                                           If TypeOf openForm Is T AndAlso openForm.Visible AndAlso Not answered Then
                                               answered = True
                                               timer.Stop()
                                               answer(DirectCast(openForm, T))
                                               Exit For
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            item.PerformClick()
        End Using
        Assert.True(answered)
    End Sub

    Private Shared Function Find(Of TControl As Control)(ByVal owner As Form, ByVal name As String) As TControl
        Return DirectCast(owner.Controls.Find(name, True)(0), TControl)
    End Function

    Private Shared Function SavedWithAddress(ByVal folder As String) As List(Of String)
        Return Directory.GetFiles(folder).Where(Function(f) File.ReadAllText(f).Contains("proxy.test.local")).ToList()
    End Function

    <Fact>
    Public Sub ProxySettingsCommandSavesAManualProxy()
        Dim folder As String = ConfigHelpers.AppDataPaths.ConfigurationFolder()
        Directory.CreateDirectory(folder)
        For Each earlier As String In SavedWithAddress(folder)
            File.Delete(earlier)
        Next

        Using window As New App.TaskTree.MainForm()
            Dim item As ToolStripItem = window.ProxySettingsToolStripMenuItem
            ClickAndAnswer(Of ItemImport.ProxySettingsForm)(item,
                Sub(dialog)
                    Find(Of RadioButton)(dialog, "ManualProxyRadioButton").Checked = True
                    Find(Of TextBox)(dialog, "ProxyAddressTextBox").Text = "proxy.test.local"
                    Find(Of TextBox)(dialog, "ProxyPortTextBox").Text = "3128"
                    Find(Of RadioButton)(dialog, "defaultCredentialRadioButton").Checked = True
                    Find(Of Button)(dialog, "OK_Button").PerformClick()
                End Sub)
        End Using

        Dim saved As List(Of String) = SavedWithAddress(folder)
        Assert.Single(saved)
        Dim settings As Pelvera.SPListX.UIManagement.Common.HttpProxySettings = ExportHostModel.ServiceLocator(Of Pelvera.SPListX.UIManagement.Common.HttpProxySettings).Deserialize(saved(0))
        Assert.Equal("3128", settings.Port)
    End Sub

    <Fact>
    Public Sub ProxySettingsCommandWithNoProxyStopsTheProxyInUse()
        Dim previous As System.Net.IWebProxy = System.Net.WebRequest.DefaultWebProxy
        ' A proxy the session already uses, as a manual choice earlier in it sets.
        System.Net.WebRequest.DefaultWebProxy = New System.Net.WebProxy("http://proxy.test.local:3128")
        Try
            Using window As New App.TaskTree.MainForm()
                ClickAndAnswer(Of ItemImport.ProxySettingsForm)(window.ProxySettingsToolStripMenuItem,
                    Sub(dialog)
                        Find(Of RadioButton)(dialog, "DonotProxyRadioButton").Checked = True
                        Find(Of Button)(dialog, "OK_Button").PerformClick()
                    End Sub)
            End Using
            Assert.Null(System.Net.WebRequest.DefaultWebProxy)
        Finally
            System.Net.WebRequest.DefaultWebProxy = previous
        End Try
    End Sub

End Class
