' Drives the upgrade wizard by naming its steps and building a view for each. Initialize registers
' four step names in order, and CreateFormView maps a name to a new view. Every view gets the
' shared AppOptions, and the progress and report views also get the callback handler. The progress
' view is kept in a field so RefreshActiveView can start the upgrade on it later.
Namespace Navigation
    Friend Class MainNavigator
        Inherits Pelvera.Windows.Application.UI.NavigatorBase

        Private _options As Global.Options.AppOptions
        Private _progressView As Global.Upgrade.UpgradeProgressView
        Private _callbackHandler As Global.Callbacks.ICallbackHandler

        Sub New(ByVal mainPanel As System.Windows.Forms.Panel, ByVal app As Global.Options.AppOptions, ByVal unexecutedTaskManager As Global.Callbacks.ICallbackHandler)
            MyBase.New(mainPanel)
            MyBase.IsWelcomeViewAttached = True
            Me._options = app
            Me._callbackHandler = unexecutedTaskManager
        End Sub

        Protected Overrides Sub Initialize()
            MyBase.ViewNames.AddLast(Global.Upgrade.StringTable.Ї)
            MyBase.ViewNames.AddLast(Global.Upgrade.StringTable.Ј)
            MyBase.ViewNames.AddLast(Global.Upgrade.StringTable.Љ)
            MyBase.ViewNames.AddLast(Global.Upgrade.StringTable.Њ)
        End Sub

        Protected Overrides Function CreateFormView(ByVal viewName As String) As Pelvera.Windows.Application.UI.FormView
            Dim navigatorForm As Pelvera.Windows.Application.UI.FormView = Nothing

            Select Case viewName
                Case Global.Upgrade.StringTable.Ї
                    navigatorForm = New Global.Upgrade.UpgradeLocationView(viewName, Me._options)
                Case Global.Upgrade.StringTable.Ј
                    navigatorForm = New Global.Upgrade.OverviewView(viewName, Me._options)
                Case Global.Upgrade.StringTable.Љ
                    navigatorForm = New Global.Upgrade.UpgradeSelectionView(viewName, Me._options)
                Case Global.Upgrade.StringTable.Њ
                    Me._progressView = New Global.Upgrade.UpgradeProgressView(viewName, Me._options, Me._callbackHandler)
                    navigatorForm = Me._progressView
                Case Global.Upgrade.StringTable.Ћ
                    navigatorForm = New Global.Upgrade.UpgradeReportView(viewName, Me._options, Me._callbackHandler)
                ' An unknown name yields Nothing. Ћ is matched here although Initialize does not
                ' register it.
                Case Else

            End Select

            Return navigatorForm
        End Function

        ''' <summary>
        ''' Until the Њ view has been created, _progressView is Nothing, so the call throws. That
        ''' exception and any failure inside StartUpgrade are logged rather than passed to the
        ''' caller.
        ''' </summary>
        Public Sub RefreshActiveView()
            Try
                Me._progressView.StartUpgrade()
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.Upgrade.StringTable.Ѕ, Global.Upgrade.StringTable.І, ex.Message)
            End Try
        End Sub
    End Class
End Namespace
