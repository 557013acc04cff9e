' Edits and stores the source and target agent addresses for SharePoint exports, and lets the user
' test either agent before saving. The constructor loads saved HttpProxySettings from the account
' settings folder. The Load handler copies them into the four text boxes, and the save handler
' writes the boxes back to the same file. Each connect link checks its server and port, then
' raises a status string through the progress reporter. OnStatusChanged matches that string and
' probes the matching agent over WCF, using one shared ChannelFactory field.
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Client
Namespace MetadataViewer
Public Class SharePointSettingsForm

    Public Delegate Function ExportResponseCallback(ByVal response As Object) As String
    Private WithEvents processStatusUpdater As New WizardViews.ProgressReporter(False)

    ''' <summary>
    ''' Both connect probes share this one factory. It is aborted before each replacement and again
    ''' when the form closes, so the form holds at most one factory at a time.
    ''' </summary>
    Dim ChannelFactory As System.ServiceModel.ChannelFactory(Of ISharePointAgent) = Nothing

    ''' <summary>
    ''' Channel from the most recent factory. It points at whichever agent, source or target, was
    ''' probed last.
    ''' </summary>
    Dim oProxy As ISharePointAgent = Nothing

    ''' <summary>
    ''' Defaults stay in use when no saved settings file exists. Otherwise the constructor replaces
    ''' them with the loaded copy before Load reads them.
    ''' </summary>
    Private proxySettings As HttpProxySettings = New HttpProxySettings()

    Dim exportRequestMessage As String

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If (System.IO.File.Exists(AppHost.AccountSettingsStore.GetSettingsFolder() & ExportWizard.Strings2.GetProxySettingsFileName())) Then

            ' The folder and file name are joined with no separator added, so one of them must
            ' supply the path separator.
            proxySettings = AppHost.SettingsSerializer(Of HttpProxySettings).Load(AppHost.AccountSettingsStore.GetSettingsFolder() & ExportWizard.Strings2.GetProxySettingsFileName())

        End If

    End Sub


    ''' <summary>
    ''' Copies all four boxes into the settings object, even if no connection test was run, and
    ''' writes it to the same path the constructor reads.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click

        proxySettings.SourceServerName = SourceServerTextBox.Text
        proxySettings.SourceAgentPort = SourcePortTextBox.Text
        proxySettings.TargetServerName = TargetServerTextBox.Text
        proxySettings.TargetAgentPort = TargetPortTextBox.Text

        ' The settings folder may not exist on first use, and saving into a missing directory
        ' would throw.
        If Not System.IO.Directory.Exists(AppHost.AccountSettingsStore.GetSettingsFolder()) Then
            System.IO.Directory.CreateDirectory(AppHost.AccountSettingsStore.GetSettingsFolder())
        End If

        If (System.IO.File.Exists(AppHost.AccountSettingsStore.GetSettingsFolder() & ExportWizard.Strings2.GetProxySettingsFileName())) Then

            AppHost.SettingsSerializer(Of HttpProxySettings).Save(proxySettings, AppHost.AccountSettingsStore.GetSettingsFolder() & ExportWizard.Strings2.GetProxySettingsFileName())

        Else

            AppHost.SettingsSerializer(Of HttpProxySettings).Save(proxySettings, AppHost.AccountSettingsStore.GetSettingsFolder() & ExportWizard.Strings2.GetProxySettingsFileName())

        End If

        ' Setting DialogResult on a modal form closes it and reports OK to the caller. Cancel
        ' closes without saving, so no file is written on that path.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub


    ''' <summary>
    ''' The two branches differ only in which text boxes supply the server and port. Any other
    ''' status string falls through without action.
    ''' </summary>
    Private Sub OnStatusChanged(ByVal sender As Object, ByVal e As WizardViews.StatusEventArgs) Handles processStatusUpdater.StatusChanged


        If e.GetStatus().Equals(ExportWizard.Strings2.GetConnectSourceStatus()) Then

            Try
                processStatusUpdater.SetBusy(True)
                processStatusUpdater.SetStatusMessage(ExportWizard.Strings2.GetConnectingMessage)

                Dim agentUrl As String = String.Format(ExportWizard.Strings2.GetAgentUrlFormat, SourceServerTextBox.Text, SourcePortTextBox.Text)

                ' Abort drops the previous factory at once, without waiting for a graceful close,
                ' before the next agent address replaces it.
                If ChannelFactory IsNot Nothing Then ChannelFactory.Abort()
                ' String.Format puts the server text into the format's first placeholder and the
                ' port text into the second. The service path is then appended to build the
                ' endpoint address.
                ChannelFactory = New System.ServiceModel.ChannelFactory(Of ISharePointAgent)(New System.ServiceModel.BasicHttpBinding(), New System.ServiceModel.EndpointAddress(agentUrl & ExportWizard.Strings2.GetAgentServicePath))

                ' Creating the channel sends nothing over the network. A bad host or port only
                ' surfaces when the call below runs.
                oProxy = ChannelFactory.CreateChannel

                ' This call is the actual reachability probe. Its return value is ignored; success
                ' means only that the agent answered without throwing.
                oProxy.UpdateUserNameAndPassword(ExportWizard.Strings2.GetConnectionTestUser, "", "")

                MessageBox.Show(ExportWizard.Strings2.GetConnectSuccessMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As System.ServiceModel.EndpointNotFoundException
                MessageBox.Show(ExportWizard.Strings2.GetAgentNotFoundMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show(ExportWizard.Strings2.GetConnectErrorMessage & Environment.NewLine & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try


        ElseIf e.GetStatus().Equals(ExportWizard.Strings2.GetConnectTargetStatus) Then

            Try
                processStatusUpdater.SetBusy(True)
                processStatusUpdater.SetStatusMessage(ExportWizard.Strings2.GetConnectingMessage)

                Dim agentUrl As String = String.Format(ExportWizard.Strings2.GetAgentUrlFormat, TargetServerTextBox.Text, TargetPortTextBox.Text)

                If ChannelFactory IsNot Nothing Then ChannelFactory.Abort()
                ChannelFactory = New System.ServiceModel.ChannelFactory(Of ISharePointAgent)(New System.ServiceModel.BasicHttpBinding(), New System.ServiceModel.EndpointAddress(agentUrl & ExportWizard.Strings2.GetAgentServicePath))

                oProxy = ChannelFactory.CreateChannel

                oProxy.UpdateUserNameAndPassword(ExportWizard.Strings2.GetConnectionTestUser, "", "")

                MessageBox.Show(ExportWizard.Strings2.GetConnectSuccessMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As System.ServiceModel.EndpointNotFoundException
                MessageBox.Show(ExportWizard.Strings2.GetAgentNotFoundMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show(ExportWizard.Strings2.GetConnectErrorMessage & Environment.NewLine & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try


        End If

    End Sub

    ''' <summary>
    ''' Checks the server before the port and returns at the first empty one, so at most one message
    ''' appears per click.
    ''' </summary>
    Private Function IsInputValid() As Boolean

        If SourceServerTextBox.Text.Equals("") Then
            MessageBox.Show(ExportWizard.Strings2.GetServerRequiredMessage)
            Return False
        End If

        If SourcePortTextBox.Text.Equals("") Then
            MessageBox.Show(ExportWizard.Strings2.GetPortRequiredMessage)
            Return False
        End If

        Return True

    End Function

    Private Function IsTargetInputValid() As Boolean

        If TargetServerTextBox.Text.Equals("") Then
            MessageBox.Show(ExportWizard.Strings2.GetServerRequiredMessage)
            Return False
        End If

        If TargetPortTextBox.Text.Equals("") Then
            MessageBox.Show(ExportWizard.Strings2.GetPortRequiredMessage)
            Return False
        End If

        Return True

    End Function

    Private Sub xplicaLinkLabel_Connect7(ByVal sender As Object, ByVal e As System.EventArgs)

        processStatusUpdater.RaiseStatus(Me, ExportWizard.Strings2.GetConnectStatus, Nothing)
        processStatusUpdater.SetBusy(False)

    End Sub

    ''' <summary>
    ''' Shows a non-empty response and asks the agent for the next message through oProxy. It then
    ''' recurses on that reply, stopping only when the agent returns null or an empty string. oProxy
    ''' must already exist, so a connect probe has to run first.
    ''' </summary>
    Private Function UpdateHandler(ByVal response As Object) As String

        If Not String.IsNullOrEmpty(response) Then

            processStatusUpdater.SetStatusMessage(response)
            MessageBox.Show(response)

            response = oProxy.GetExportRequestMessage(exportRequestMessage)

            UpdateHandler(response)

            Me.Refresh()

        End If

    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub xplicaLinkLabel_ConnectSource(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SourceLink.LinkClicked

        ' An empty server or port shows a message and raises no status, so no connection attempt
        ' is made.
        If IsInputValid() Then

            processStatusUpdater.RaiseStatus(Me, ExportWizard.Strings2.GetConnectSourceStatus, Nothing)
            ' Runs after RaiseStatus returns, leaving the reporter not busy once the probe has
            ' been handled.
            processStatusUpdater.SetBusy(False)

        End If

    End Sub

    Private Sub xplicaLinkLabel_ConnectTarget(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles TargetLink.LinkClicked

        If IsTargetInputValid() Then

            processStatusUpdater.RaiseStatus(Me, ExportWizard.Strings2.GetConnectTargetStatus, Nothing)
            processStatusUpdater.SetBusy(False)

        End If

    End Sub

    ''' <summary>
    ''' The constructor has already run by now, so the boxes show the saved values when the settings
    ''' file exists, and the defaults otherwise.
    ''' </summary>
    Private Sub SharePoint2010TargetConfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SourceServerTextBox.Text = proxySettings.SourceServerName
        SourcePortTextBox.Text = proxySettings.SourceAgentPort
        TargetServerTextBox.Text = proxySettings.TargetServerName
        TargetPortTextBox.Text = proxySettings.TargetAgentPort

    End Sub

    Private Sub SharePointSettingsForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' Releases the last factory so no channel stays open after the dialog is gone. Nothing
        ' needs releasing if no connect probe ran.
        If ChannelFactory IsNot Nothing Then ChannelFactory.Abort()

    End Sub

End Class
End Namespace
