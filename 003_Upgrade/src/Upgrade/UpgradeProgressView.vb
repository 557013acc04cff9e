' Runs a batch upgrade of tasks on a BackgroundWorker and shows its progress on a wizard page.
' StartUpgrade turns off Back and Finish and asks the navigator to redraw. RunUpgradeThread then
' prepares the shared report table and starts the worker, whose DoWork handler calls UpgradeTasks
' on the worker thread. UpgradeTasks walks the option parameters, upgrades eligible tasks and
' reports a percentage after each one. RunWorkerCompleted runs back on the starting thread and
' either shows the error, handles a cancel or hands control to the callback.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging

Namespace Upgrade
    Class UpgradeProgressView
        Implements IWizardViewTransition

#Region "Member Variable"
        Dim mobjOptions As Options.AppOptions
        Dim mobjCallback As Callbacks.ICallbackHandler
        ''' <summary>
        ''' The Supports properties return these flags, and code that changes them then calls
        ''' Navigator.SendInvalidateRequest.
        ''' </summary>
        Dim mblnSupportsCancel As Boolean = True
        Dim mblnSupportsFinish As Boolean = True
        Dim mblnSupportsBack As Boolean = True
        Dim mstrPath(), mstrTemplatePath, mstrDestinationName, mstrTemplateName As String
        Dim mblnProcessing As Boolean
        ''' <summary>
        ''' One table for the life of the view; UpgradeTasks gives it to the upgrader, and the
        ''' resulting report is copied into the options.
        ''' </summary>
        Dim mdtResult As New DataTable

#End Region

#Region "Constructors"

        Friend Sub New(ByVal pstrTitle As String, ByVal pvarArrPropertiesData As Options.AppOptions, ByVal pvarPDKData As Callbacks.ICallbackHandler)
            MyBase.New(pstrTitle)
            mobjOptions = pvarArrPropertiesData
            mobjCallback = pvarPDKData
            InitializeComponent()
        End Sub

#End Region

#Region "Interface Implementation"

        Public ReadOnly Property SupportsCancel As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
            Get
                Return mblnSupportsCancel
            End Get
        End Property

        Public ReadOnly Property SupportsFinish As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
            Get
                Return mblnSupportsFinish
            End Get
        End Property

        Public ReadOnly Property SupportsBack As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
            Get
                Return mblnSupportsBack
            End Get
        End Property

        Public ReadOnly Property SupportsNext As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
            Get
                ' Next is never offered on this page, whatever state the upgrade is in.
                Return False
            End Get
        End Property

        Public ReadOnly Property ValidateOnBack As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property

#End Region

#Region "Methods"

        Public Sub StartUpgrade()
            Try
                UpgradeProgressBar.Visible = True
                mblnSupportsFinish = False
                mblnSupportsBack = False
                ' The navigator is invalidated and the page repainted before the worker starts, so
                ' the locked buttons and the visible bar show right away.
                Navigator.SendInvalidateRequest(Me)
                Me.Refresh()
                RunUpgradeThread()
            Catch ex As Exception
                ' RunUpgradeThread wraps failures in an ApplicationException, so the inner message
                ' holds the real cause and is shown on its own line.
                Dim errMessage As String = String.Empty
                If Not ex.InnerException Is Nothing Then
                    errMessage = vbCrLf + ex.InnerException.Message
                End If
                MessageBox.Show(ex.Message + errMessage, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        Public Sub RunUpgradeThread()
            Try
                CreateDataTable()
                UpgradeWorker.RunWorkerAsync()
            Catch ex As Exception
                Throw New ApplicationException("Error while creating a Folder Page.", ex)
            Finally
                mblnSupportsBack = False
                ' After a successful RunWorkerAsync, IsBusy is True and Finish stays off; if the
                ' start failed, Finish becomes available again.
                mblnSupportsFinish = Not UpgradeWorker.IsBusy
            End Try
        End Sub

        Private Sub UpgradeTasks(ByVal sender As System.ComponentModel.BackgroundWorker)

            Dim mstrErrorMessage As String = String.Empty
            Dim mstrTaskName As String = String.Empty
            ' Counters for items done and the total item count, used only to compute the
            ' percentage.
            Dim lblTotal, lblProgress As Integer
            lblProgress = 0
            lblTotal = 0
            Dim lobjTaskUpgrader As New Pelvera.Dockit.UIManagement.TaskUpgrader()
            Try
                lblProgress = 0
                lblTotal = mobjOptions._parameters.Count
                lobjTaskUpgrader.ReportTable = mdtResult
                For Each taskname As KeyValuePair(Of String, String) In mobjOptions._parameters
                    mstrTaskName = taskname.Key
                    mstrTemplateName = taskname.Value
                    ' When the target path is missing, no task is upgraded, but progress still
                    ' advances for every item.
                    If System.IO.Directory.Exists(mobjOptions._targetPath) Then
                        ' A task is skipped when a folder with its template name already exists
                        ' under the output folder.
                        If Not System.IO.Directory.Exists(System.IO.Path.Combine(mobjOptions._outputFolder, mstrTemplateName)) Then
                            ' _fontSize picks the upgrade method: below 6 calls UpgradeTask, and
                            ' anything else calls UpgradeLatestVersionTask with the display name.
                            If mobjOptions._fontSize < 6 Then
                                lobjTaskUpgrader.UpgradeTask(mstrTaskName, mstrTemplateName, mobjOptions._targetPath)
                            Else
                                lobjTaskUpgrader.UpgradeLatestVersionTask(mstrTaskName, mstrTemplateName, mobjOptions._targetPath, mobjOptions._displayName)
                            End If
                        End If
                    End If
                    lblProgress = lblProgress + 1
                    ' Division with / is floating point. With 3 items the reports are 33 (33.33),
                    ' 67 (66.67) and 100. An empty parameter set never reaches this line, so it
                    ' never divides by zero.
                    sender.ReportProgress(CType(lblProgress / lblTotal * 100, Int32))
                Next
                ' Runs once after the loop, even when every task was skipped.
                lobjTaskUpgrader.UpgradeTaskNamingRule(mobjOptions._targetPath)
            Catch ex As Exception
                ' The log entry names the task being processed when the failure happened; the
                ' rethrow sends the exception to RunWorkerCompleted as e.Error.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Error", "Pelvera.DocKIT.Window", mstrTaskName, ex.Message)
                Throw
            Finally
                ' The table is stored even after a failure; the failure itself reaches
                ' RunWorkerCompleted, which shows it instead of the report.
                mobjOptions._resultTable = lobjTaskUpgrader.ReportTable
            End Try
        End Sub

        Private Sub UpgradeWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles UpgradeWorker.DoWork
            ' Cancellation is checked only once, before any task is processed.
            If UpgradeWorker.CancellationPending Then
                e.Cancel = True
            Else
                UpgradeTasks(UpgradeWorker)
            End If
        End Sub

        Private Sub UpgradeWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles UpgradeWorker.ProgressChanged
            ' ProgressChanged is raised on the thread that started the worker, so setting the bar
            ' directly is allowed.
            UpgradeProgressBar.Value = e.ProgressPercentage
        End Sub

        Private Sub UpgradeWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles UpgradeWorker.RunWorkerCompleted
            ' On failure only Finish comes back; Back stays disabled.
            If Not e.Error Is Nothing Then
                MessageBox.Show(e.Error.Message)
                mblnSupportsFinish = True
                Navigator.SendInvalidateRequest(Me)
            ElseIf e.Cancelled Then
                mblnSupportsCancel = False
                UpgradeProgressBar.Value = 100
                mblnSupportsFinish = True
                Navigator.SendInvalidateRequest(Me)
            Else
                UpgradeProgressBar.Visible = True
                mblnSupportsBack = False
                mblnSupportsFinish = False
                ' On success Back and Finish stay off, and the callback decides what comes next.
                mobjCallback.Perform()
            End If
        End Sub
#End Region

#Region "Create DataTable"

        Private Sub CreateDataTable()
            ' The columns are added only when the table is empty, so starting the upgrade again
            ' does not add them twice.
            If mdtResult.Columns.Count = 0 Then
                mdtResult.Columns.Add(New DataColumn("TaskName", System.Type.GetType("System.String")))
                mdtResult.Columns.Add(New DataColumn("TaskType", System.Type.GetType("System.String"), "", MappingType.Hidden))
                mdtResult.Columns.Add(New DataColumn("DestinationName", System.Type.GetType("System.String")))
                mdtResult.Columns.Add(New DataColumn("TemplateName", System.Type.GetType("System.String"), "", MappingType.Hidden))
                mdtResult.Columns.Add(New DataColumn("Status", System.Type.GetType("System.String"), "", MappingType.Hidden))
                mdtResult.Columns.Add(New DataColumn("Remarks", System.Type.GetType("System.String")))
                ' With TaskName as the key, adding a second row with the same task name throws a
                ' ConstraintException.
                mdtResult.PrimaryKey = New DataColumn() {mdtResult.Columns("TaskName")}
            End If
        End Sub

#End Region

    End Class
End Namespace
