' Collects a SharePoint site URL and credentials, connects to the site, and sorts the names of the
' site's or a library's content into lists that a caller can read after the dialog closes. The OK
' click builds a client connection with the current credentials. It then hands the resulting site
' context to a background task whose name depends on the migration flag set in the constructor.
' The two fetch methods take that same single context argument. They read a name-to-kind
' dictionary, append each name to the list for its kind, and report progress and honour
' cancellation through the shared task. The two credential menu items replace the credentials used
' by the next OK click.
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Net
Imports App.Wizard

Namespace Dialogs
Public Class SharePointConnectForm

    ''' <summary>
    ''' Shared by Validate, SelectOutputFile and both fetch methods. It runs the named work and
    ''' supplies the status display and the cancel check used inside the fetch loops.
    ''' </summary>
    Private WithEvents SummaryTask As New WizardViews.BackgroundTask(False)

    Private resultPath As String
    Private currentWeb As Web
    Private processedCount As Integer
    Private totalCount As Integer
    Private progressPercent As Integer
    Private siteUrl As String
    Private objectType As RemoteObjectType = RemoteObjectType.Unknown
    Private _csomContext As Object = Nothing
    ''' <summary>
    ''' Starts as the process's default credentials. The two credential menu handlers replace it,
    ''' and Validate reads it each time it builds a connection.
    ''' </summary>
    Private spCredentials As ICredentials = System.Net.CredentialCache.DefaultCredentials
    Private newNetworkCredential As System.Net.NetworkCredential = New System.Net.NetworkCredential()
    Private sourcePath As String
    Private targetPath As String
    Private isLoaded As Boolean
    Private isMigrationActivity As Boolean
    Private isCompleted As Boolean
    Private isMigrationLog As Boolean
    Private _pendingNames As New List(Of String)

    ''' <summary>
    ''' The migration flag chooses both the window title and the action label, and it later decides
    ''' which task Validate starts. The log flag is only stored here.
    ''' </summary>
    Public Sub New(Optional ByVal bIsMigrationActivity As Boolean = False, Optional ByVal bIsMigrationLog As Boolean = False)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        isMigrationActivity = bIsMigrationActivity
        isMigrationLog = bIsMigrationLog

        ' Add any initialization after the InitializeComponent() call.
        If bIsMigrationActivity Then
            Me.Text = Strings2.doy()
            lblAction.Text = Strings2.doz()
        Else
            Me.Text = Strings2.dpa()
            lblAction.Text = Strings2.dpb()
        End If
        SpToolStrip.Visible = True
    End Sub

    ''' <summary>
    ''' The fetch methods append to the backing fields directly. A list assigned through a setter
    ''' therefore receives the names added afterwards, and nothing here clears a list between runs.
    ''' </summary>
    Private _folderNames As New List(Of String)
    Public Property FolderNames() As List(Of String)
        Get
            Return _folderNames
        End Get
        Set(ByVal value As List(Of String))
            _folderNames = value
        End Set
    End Property

    Private _fileNames As New List(Of String)
    Public Property FileNames() As List(Of String)
        Get
            Return _fileNames
        End Get
        Set(ByVal value As List(Of String))
            _fileNames = value
        End Set
    End Property

    Private _listNames As New List(Of String)
    Public Property ListNames() As List(Of String)
        Get
            Return _listNames
        End Get
        Set(ByVal value As List(Of String))
            _listNames = value
        End Set
    End Property

    Private _otherNames As New List(Of String)
    Public Property OtherNames() As List(Of String)
        Get
            Return _otherNames
        End Get
        Set(ByVal value As List(Of String))
            _otherNames = value
        End Set
    End Property

    Private _siteFolderNames As New List(Of String)
    Public Property SiteFolderNames() As List(Of String)
        Get
            Return _siteFolderNames
        End Get
        Set(ByVal value As List(Of String))
            _siteFolderNames = value
        End Set
    End Property

    Private _siteFileNames As New List(Of String)
    Public Property SiteFileNames() As List(Of String)
        Get
            Return _siteFileNames
        End Get
        Set(ByVal value As List(Of String))
            _siteFileNames = value
        End Set
    End Property

    ''' <summary>
    ''' On success the dialog result is left for the background work to decide. Every failure path
    ''' sets it to None, which keeps the modal form open so the user can correct the URL or
    ''' credentials.
    ''' </summary>
    Private Sub Validate(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Try
            ' Trimming first means a URL made only of spaces is treated as empty and rejected
            ' before any connection attempt.
            If String.IsNullOrEmpty(SiteUrlBox.Text.Trim()) Then
                Me.DialogResult = Windows.Forms.DialogResult.None
                MessageBox.Show(Strings2.dov(), Strings2.dow(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            Else
                ' Built afresh on every click, so a credential change made through the menu takes
                ' effect on the next attempt.
                aby = New ConnectionTypes.ClientConnection(spCredentials, ActivityExport.bs.ble(), StsProvider.None, Nothing)
                Dim clientContext As ConnectionTypes.SiteContext = aby.ConnectToWeb(SiteUrlBox.Text.Trim(), String.Empty).GetConnection().GetSiteContext()
                ' Assigns the credentials on the context as well, so requests made through it use
                ' the same identity as the connection.
                clientContext.Credentials = spCredentials
                If isMigrationActivity Then
                    ' The one-element array is the argument list for the task; the fetch methods'
                    ' first parameter takes this site context.
                    SummaryTask.RunProcess(Me, Strings2.dot(), New Object() {clientContext})
                Else
                    SummaryTask.RunProcess(Me, Strings2.dou(), New Object() {clientContext})
                End If
            End If
        Catch ex As Exception
            Me.DialogResult = Windows.Forms.DialogResult.None
            MessageBox.Show(ex.Message, Strings2.dow(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            LoggerProvider.LogManager.GetErrorLogWriter().WriteToLog(Strings2.dox(), Strings2.dfq(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the task with no arguments and afterwards returns True when resultPath is null or
    ''' empty, False otherwise.
    ''' </summary>
    Private Function SelectOutputFile() As Boolean

        SummaryTask.RunProcess(Me, Strings2.dor(), Nothing)
        If String.IsNullOrEmpty(resultPath) Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub FetchMoveSummary(ByVal clientContext As ConnectionTypes.SiteContext, Optional ByVal sharePointPath As String = "", Optional ByVal credentials As ICredentials = Nothing)

        Dim errorDescription As String = String.Empty
        Try

            Dim GetListItemResults As Dictionary(Of String, Integer) = SiteContentReader.ReadSiteContent(clientContext, errorDescription)

            ' A non-empty errorDescription after the read means failure, and the names are not
            ' touched.
            If String.IsNullOrEmpty(errorDescription) Then

                ' Set before the loop, so a cancelled run still ends with OK and keeps the names
                ' gathered so far.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK

                processedCount = 0
                ' With an empty dictionary the loop never runs, so the divisions below never see a
                ' zero count.
                totalCount = GetListItemResults.Count

                For Each entry As KeyValuePair(Of String, Integer) In GetListItemResults
                    processedCount += 1
                    ' VB's / gives a Double, which is rounded into the Integer field. For example,
                    ' 1 of 3 gives 33.33, stored as 33, and 3 of 4 gives 75.
                    progressPercent = ((processedCount) / totalCount) * 100

                    ' Kind codes: 0 goes to folders, 1 to files, 2 to lists, and any other value
                    ' to the catch-all list. Dictionary keys are unique, so one read adds a name
                    ' at most once.
                    If (entry.Value = 0) Then
                        _folderNames.Add(entry.Key)
                    ElseIf (entry.Value = 1) Then
                        _fileNames.Add(entry.Key)
                    ElseIf (entry.Value = 2) Then
                        _listNames.Add(entry.Key)
                    Else
                        _otherNames.Add(entry.Key)
                    End If

                    SummaryTask.ShowStatusText(Strings2.dna(), CInt((processedCount / totalCount) * 100))
                    ' Checked after each entry is stored, so the entry in progress when cancel is
                    ' requested is kept.
                    If SummaryTask.CancelRequested() Then
                        Exit For
                    End If
                Next entry
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                System.Windows.Forms.MessageBox.Show(errorDescription, Strings2.doq(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                ' Logs the site URL together with the reader's message so that a failed site can
                ' be identified.
                LoggerProvider.LogManager.GetErrorLogWriter().WriteToLog(Strings2.dmy(), Strings2.dnb(), clientContext.Url, errorDescription)
            End If
        Catch ex As Exception
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            System.Windows.Forms.MessageBox.Show(ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as FetchMoveSummary but over library content, with only two buckets.
    ''' </summary>
    Private Sub FetchMoveFolderSummary(ByVal clientContext As ConnectionTypes.SiteContext, Optional ByVal sharePointPath As String = "", Optional ByVal credentials As ICredentials = Nothing)

        Dim errorDescription As String = String.Empty
        Try

            Dim getfolderResultsummary As Dictionary(Of String, Integer) = SiteContentReader.ReadLibraryContent(clientContext, errorDescription)
            If String.IsNullOrEmpty(errorDescription) Then

                Me.DialogResult = System.Windows.Forms.DialogResult.OK

                processedCount = 0
                totalCount = getfolderResultsummary.Count

                For Each entry As KeyValuePair(Of String, Integer) In getfolderResultsummary
                    processedCount += 1
                    progressPercent = ((processedCount) / totalCount) * 100
                    ' Kind 0 becomes a site folder; every other value, including unknown codes, is
                    ' filed as a site file.
                    If (entry.Value = 0) Then
                        _siteFolderNames.Add(entry.Key)
                    Else
                        _siteFileNames.Add(entry.Key)
                    End If
                    ' Same percentage arithmetic as above; 2 of 8 entries shows 25.
                    SummaryTask.ShowStatusText(Strings2.dmx(), CInt((processedCount / totalCount) * 100))
                    If SummaryTask.CancelRequested() Then
                        Exit For
                    End If
                Next entry
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                System.Windows.Forms.MessageBox.Show(errorDescription, Strings2.doq(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                LoggerProvider.LogManager.GetErrorLogWriter().WriteToLog(Strings2.dmy(), Strings2.dmz(), clientContext.Url, errorDescription)
            End If
        Catch ex As Exception
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            System.Windows.Forms.MessageBox.Show(ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub SpDifferentContext(ByVal sender As Object, ByVal e As EventArgs) Handles DifferentContextItem.Click

        ' Credentials and button text change only when the dialog returns OK; cancelling keeps the
        ' previous identity.
        Dim connectItemUnderMigration As New CredentialDialog(False)
        If connectItemUnderMigration.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            spCredentials = connectItemUnderMigration.Kvmqi
            CredentialButton.Text = connectItemUnderMigration.gim
        End If
    End Sub

    Private Sub SPcurrentcontext(ByVal sender As Object, ByVal e As EventArgs) Handles CurrentContextItem.Click

        ' sender is late-bound, so the clicked menu item's caption is copied to the button.
        CredentialButton.Text = sender.Text
        ' Reverts to the process's default credentials for the next connection.
        spCredentials = System.Net.CredentialCache.DefaultCredentials

    End Sub

End Class
End Namespace
