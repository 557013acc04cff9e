' Lets the user enter a site URL, load it into a SharePoint tree view and pick a node whose URL
' becomes the dialog's result. The Go button or Enter in the text box calls PerformUpdate, which
' creates a new ProcessStatusReporter and asks it to run the "Search" action. The reporter raises
' DoSomeProcess back on this form, and that handler calls PerformSearch to connect with the chosen
' credentials and fill the tree. OK, or Enter on a selected tree node, stores that node's URL and
' closes the dialog with OK. Callers read the stored URL through SelectedSearchUrl.
Imports System.Windows.Forms
Imports System.Net
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.UI
Imports ExportItems
Imports ConfigHelpers
Imports Logging
Imports App.ImportOptions
Imports App.Strings

Namespace ItemImport
Public Class SearchUrlForm


    ''' <summary>
    ''' Starts as the URL passed to the constructor, which the Load handler shows in the text box.
    ''' Each search overwrites it with the text box contents.
    ''' </summary>
    Dim link As String = String.Empty
    Dim task As TaskSettings = Nothing
    ''' <summary>
    ''' Stays empty unless a tree node was selected when OK or Enter on the tree was used.
    ''' </summary>
    Private searchUrl As String = String.Empty
    ''' <summary>
    ''' Declared WithEvents so the DoSomeProcess event raised during PerformTask reaches the handler
    ''' below. It is non-Nothing only while PerformUpdate runs.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusReporter

    Sub New(ByVal link_ As String, ByVal task_ As TaskSettings)
        InitializeComponent()
        link = link_
        task = task_
        Me.tbUrl.Select()
    End Sub

    ''' <summary>
    ''' If no node is selected the dialog still closes with OK, and SelectedSearchUrl then stays
    ''' empty.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim selectedNode = CType(Me.SourceTreeView.SelectedNode, SPTreeNode)

        If selectedNode IsNot Nothing Then
            ' Trailing slashes are removed, so ".../site/" is returned as ".../site".
            searchUrl = selectedNode.NodeUrl.TrimEnd("/"c)

        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the "Search" action does any work. Exceptions are logged with the action name rather
    ''' than shown, and the Finally block always clears DatasInProcess.
    ''' </summary>
    Private Sub processStatusUpdater_DoSomeProcess(ByVal sender As Object, ByVal e As ActionEventArgs) Handles processStatusUpdater.DoSomeProcess
        Try
            processStatusUpdater.DatasInProcess = True
            Select Case e.ActionName
                Case "Search"
                    processStatusUpdater.DatasInProcess = True
                    processStatusUpdater.ProcessText = "Retrieving information from the server..."
                    PerformSearch()
            End Select
        Catch ex As Exception
            ErrorLogger.Instance.WriteToLog(Me.Name, StringTable.GetTableText384(), e.ActionName, ex.Message)
        Finally
            processStatusUpdater.DatasInProcess = False
        End Try
    End Sub

    ''' <summary>
    ''' Refresh repaints the form before the task runs. The reporter is released afterwards, so
    ''' every search gets a new one. Both callers pass Nothing for the node.
    ''' </summary>
    Private Sub PerformUpdate(ByVal nodeToUpdated As TreeNode, ByVal ActionName As String)
        processStatusUpdater = New ProcessStatusReporter(True)
        Me.Refresh()
        processStatusUpdater.PerformTask(Me, ActionName, nodeToUpdated)
        processStatusUpdater = Nothing
    End Sub

    Private Sub PerformSearch()
        Try
            link = Me.tbUrl.Text
            processStatusUpdater.ProgressAreaVisible = True
            ' The process's default credentials are kept unless the provider is not ADFS and a
            ' trial-search domain user is configured. In that case a stored credential for that
            ' user is preferred. Otherwise the current credential is used if its user string
            ' matches that user.
            Dim objCredentials As System.Net.NetworkCredential = CredentialCache.DefaultCredentials
            If task.SourceSite.Provider <> StsProvider.ADFS And Not String.IsNullOrEmpty(task.SourceSite.DomainUserNameToPerformTrialSearch) Then
                If CredentialStore.IsExistDomainUserName(task.SourceSite.DomainUserNameToPerformTrialSearch) Then
                    objCredentials = CredentialStore.GetCredential(task.SourceSite.DomainUserNameToPerformTrialSearch)
                ElseIf CredentialStore.GetCurrentCredentialUserString().Equals(task.SourceSite.DomainUserNameToPerformTrialSearch) Then
                    objCredentials = CredentialStore.GetCurrentCredential
                End If
            End If
            ' The tree is cleared before connecting, so a failed or empty connection leaves it
            ' empty.
            Me.SourceTreeView.Nodes.Clear()
            oProvider = New ITreeViewEventHandler(objCredentials, AppConfiguration.GetCurrentSTSCredentials(), task.SourceSite.AuthenticationMode, task.SourceSite.Provider, Me)
            PSearchcriteria = oProvider.ConnectToSPSite(link, "", processStatusUpdater)


            ' A Nothing result leaves the tree empty, and the Go and Enter handlers then return
            ' focus to the text box.
            If PSearchcriteria IsNot Nothing Then
                ' The tree needs the connection's request manager and root web id before
                ' ReadOptimizedLoadData can load nodes.
                Me.SourceTreeView.RequestManager = PSearchcriteria.RequestManager
                Me.SourceTreeView.RootWebId = PSearchcriteria.WebId
                Me.SourceTreeView.FilterFields = SPTreeNodeType.WebApplication
                Me.SourceTreeView.ReadOptimizedLoadData()
                Me.SourceTreeView.Select()
                ExpandFirstNode(Me.SourceTreeView)
            End If
        Catch ex As Exception
            ' Connection errors are shown to the user as a warning instead of being logged.
            MessageBox.Show(ex.Message, StringTable.DecodeAt446Len14(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub ExpandFirstNode(ByVal oSPTree As SharePointTreeView)
        If oSPTree IsNot Nothing Then
            Dim sptn As SPTreeNode = Nothing
            Try
                ' Nodes(0) throws when the tree is empty; that exception is caught and logged, not
                ' shown.
                sptn = oSPTree.Nodes(0)
                If sptn IsNot Nothing Then
                    sptn.Expand()
                End If
            Catch ex As Exception
                ErrorLogger.Instance.WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt30016Len30(), ex.Message)
            End Try
        End If
    End Sub

    Public ReadOnly Property SelectedSearchUrl() As String
        Get
            Return searchUrl
        End Get
    End Property

    Private Sub GoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoButton.Click
        ' An empty URL shows a warning and no search is run.
        If String.IsNullOrEmpty(Me.tbUrl.Text) Then
            MessageBox.Show(StringTable.DecodeAt29648Len50(), StringTable.DecodeAt119714Len46(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.tbUrl.Focus()
        Else
            PerformUpdate(Nothing, "Search")
            ' Focus moves to the tree only when the search produced a result.
            If PSearchcriteria IsNot Nothing Then
                Me.SourceTreeView.Focus()
            Else
                Me.tbUrl.Focus()
            End If
        End If
    End Sub

    Private Sub OpenListConfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.tbUrl.Text = link
    End Sub

    Private Sub tbUrl_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbUrl.KeyDown
        ' Enter repeats the Go button's behaviour, except that focus is not reset when the text is
        ' empty.
        If e.KeyCode = Keys.Enter Then
            If String.IsNullOrEmpty(Me.tbUrl.Text) Then
                MessageBox.Show(StringTable.DecodeAt29648Len50(), StringTable.DecodeAt119714Len46(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                PerformUpdate(Nothing, "Search")
                If PSearchcriteria IsNot Nothing Then
                    Me.SourceTreeView.Focus()
                Else
                    Me.tbUrl.Focus()
                End If
            End If

        End If
    End Sub

    Private Sub SourceTreeView_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SourceTreeView.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim selectedNode = CType(Me.SourceTreeView.SelectedNode, SPTreeNode)

            ' With no node selected, Enter does nothing and the dialog stays open.
            If selectedNode IsNot Nothing Then
                searchUrl = selectedNode.NodeUrl.TrimEnd("/"c)
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If

        End If
    End Sub
End Class
End Namespace
