' The batch file pages' (AdvancedSearchRuleWizard.BatchExportPage2 and the older BatchExportPage) and the search rule editor's
' (SearchRuleEditor.SearchRuleForm) names that no file holds: the sign-in the batch page offers for its file
' (IMetadataFileView, which the page implements) and the status dialog both run their work behind (017's status
' dialog controller under the names they call).
Namespace WizardViews

    ''' <summary>The account a metadata/batch file page reads its file with.</summary>
    Public Interface IMetadataFileView
        ReadOnly Property UserName As String
        ReadOnly Property DomainName As String
        ReadOnly Property Password As String
    End Interface

    ''' <summary>The key and argument of the work the batch page's status dialog runs.</summary>
    Public Class ProcessStatusArgs
        Inherits EventArgs

        Public Sub New(ByVal key As String, ByVal argument As Object)
            Me.Key = key
            Me.Argument = argument
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property Argument As Object

        ''' <summary>The key of the work under the older batch page's name.</summary>
        Public ReadOnly Property StatusHeading As String
            Get
                Return Key
            End Get
        End Property

        ''' <summary>The key of the work (the search rule editor's name).</summary>
        Public ReadOnly Property Message As String
            Get
                Return Key
            End Get
        End Property

    End Class

    ''' <summary>Runs the page's work behind the status dialog, raised as UserAction on its worker.</summary>
    Public Class ProcessStatusUpdater
        Inherits StatusDialogController

        Public Event UserAction(ByVal sender As Object, ByVal e As ProcessStatusArgs)
        Public Event StatusChanged(ByVal sender As Object, ByVal e As ProcessStatusArgs)
        Public Event StatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusArgs)

        Public Sub New(ByVal supportsCancel As Boolean)
            MyBase.New(supportsCancel)
        End Sub

        Public Sub ExecuteAsyncAction(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
            Run(owner, key, argument)
        End Sub

        Public Sub SetStatusMessage(ByVal statusText As String)
            UpdateStatus(statusText)
        End Sub

        Public Sub SetCanClose(ByVal canClose As Boolean)
            CancelEnabled = canClose
        End Sub

        ''' <summary>The status dialog, the owner of the messages shown while it runs.</summary>
        ' The older batch page's (BatchExportPage) names.
        Public Sub RunTaskExecution(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
            Run(owner, key, argument)
        End Sub

        Public Sub SetStatusHeading(ByVal statusText As String)
            UpdateStatus(statusText)
        End Sub

        Public Sub SetBusyStatus(ByVal busy As Boolean)
            ProgressMarquee = busy
        End Sub

        Public Function GetStatusWindow() As IWin32Window
            Return Dialog
        End Function

        ' The search rule editor's names.
        Public Sub UpdateLog(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
            Run(owner, key, argument)
        End Sub

        Public Sub HandleLogout(ByVal canClose As Boolean)
            CancelEnabled = canClose
        End Sub

        Public Sub LogStatus(ByVal statusText As String, ByVal percentage As Integer)
            UpdateStatus(statusText, percentage)
        End Sub

        Public ReadOnly Property Owner As IWin32Window
            Get
                Return Dialog
            End Get
        End Property

        Private Sub OnUserAction(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
            Dim args As New ProcessStatusArgs(e.Key, e.Argument)
            RaiseEvent UserAction(sender, args)
            RaiseEvent StatusChanged(sender, args)
            RaiseEvent StatusUpdate(sender, args)
        End Sub

    End Class

End Namespace
