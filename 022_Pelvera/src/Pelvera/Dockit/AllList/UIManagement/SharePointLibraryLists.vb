' A dialog that connects to a SharePoint site URL, lists what the site holds and lets the user
' tick columns of one list. ConnectUrl starts the ConnectingToSharePointWeb process, and the
' processStatusUpdater handler builds a RequestManager, opens _web and records any failure in
' _connectProcessError, which ConnectUrl reads once StartProcess returns. Clicking a list entry
' looks up its path in _listDetails and runs the LoadingFields process to fetch _remoteObject.
' LoadSelectedList then casts that object and fills LibraryColumnsView. OK copies the checked rows
' into SelectedColumns, keyed by display name with the field type as value.
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports System.IO
Imports System.Web.Services
Imports Pelvera.SharePoint.Remoting.ObjectModel
Imports Pelvera.DMS





Namespace Pelvera.Dockit.AllList.UIManagement
Partial Public Class SharePointLibraryLists


#Region "Definitions"

    ''' <summary>
    ''' Exposes the same credential that the constructor sets and that both sign-in paths replace
    ''' with the default credentials before connecting.
    ''' </summary>
    Public Property credentials() As System.Net.ICredentials
        Get
            Return _credential
        End Get

        Set(ByVal value As System.Net.ICredentials)
            _credential = value
        End Set
    End Property

    Private _credential As System.Net.ICredentials
    Private _isPasswordGiven As String

    ''' <summary>
    ''' Empty string means the last process run succeeded; otherwise it holds the message shown to
    ''' the user by ConnectUrl.
    ''' </summary>
    Private _connectProcessError As String
    Private _objectType As RemoteObjectType = RemoteObjectType.None
    Private _remoteObject As Object = Nothing
    Private _webUrl As String
    Private _listDetails As Dictionary(Of String, String) = Nothing
    Private _destinationURL As String
    Private errorLogWriter As IErrorLogWriter
#End Region

#Region "Connect Button Process"

    ''' <summary>
    ''' A URL that is empty after trimming is rejected with a message and False, without connecting.
    ''' Any exception is logged and also gives False.
    ''' </summary>
    Private Function ConnectUrl() As Boolean
        Try
            If Trim(URLTextBox.Text) = "" Then
                MessageBox.Show(My.Resources.SITEADDRESS_DESTINATIONPATH, Me.Text)
                Return False
            Else
                Cursor.Current = Cursors.WaitCursor
                If URLTextBox.Text <> "" Then
                    _webUrl = URLTextBox.Text

                    ' The handler fills _connectProcessError, so it must run before the check
                    ' below reads that field.
                    Me.processStatusUpdater.StartProcess(Me, ConnectingToSharePointWeb, Nothing)

                    Me.Refresh()
                    If _connectProcessError = String.Empty Then
                        ' On success, the typed address is replaced by the list URL that the
                        ' connected web reports.
                        URLTextBox.Text = _web.GetSharePointListUrl
                    Else
                        MessageBox.Show(_connectProcessError, Me.Text)
                    End If
                    Cursor.Current = Cursors.Default
                End If
                Return URLTextBox.Text <> ""
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ERROR_MODULE, My.Resources.ERROR_CONNECTING_TO_SHAREPOINT, ex.Message)
            Return False
        End Try
    End Function

    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    ''' <summary>
    ''' Every branch reports progress in marquee style, and Finally turns the marquee off even when
    ''' a step throws. Errors are not rethrown; each catch only stores a message in
    ''' _connectProcessError for the caller to show.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        processStatusUpdater.MarqueeStyle = True
        Try
            Select Case e.ProcessName


                Case ConnectingToSharePointWeb
                    ' Cleared first so that a message from an earlier attempt is not reported for
                    ' this one.
                    _connectProcessError = String.Empty

                    processStatusUpdater.OnProcessStatusUpdate(My.Resources.CONNECTION_ESTABLISH)

                    ' The previous web object is disposed before a new one replaces it, so a
                    ' reconnect does not keep two live at once.
                    If _web IsNot Nothing Then
                        _web.Dispose()
                        _web = Nothing
                    End If
                    Dim errorOccurred As String = ""
                    ' Reads DestinationSite.Authentication from the settings passed to the
                    ' constructor, so those settings must be set before a connect. A Nothing there
                    ' ends up in the generic catch as a message.
                    _requestManager = New RequestManager(_credential, RequestParityProvider.GetRequestParity,
                                                         _taskSettings.DestinationSite.Authentication, StsProvider.SiteAuth, Nothing, False)

                    ' The temp folder is created if needed before it is handed to
                    ' SetCustomProxyTempFolder, which runs ahead of the web request.
                    If Not Directory.Exists(TaskManager.TempFolderPath) Then
                        Directory.CreateDirectory(TaskManager.TempFolderPath)
                    End If

                    _requestManager.SetCustomProxyTempFolder(TaskManager.TempFolderPath)
                    _web = _requestManager.GetSharePointWeb(_webUrl, errorOccurred, Nothing)
                    If _web IsNot Nothing Then
                        _remoteObject = _web.GetRemoteObject(_webUrl, _objectType)
                        LibraryList.Enabled = True
                        AddSharePointLists()
                    Else
                        LibraryList.Enabled = False
                        _connectProcessError = errorOccurred
                    End If
                Case ConnectingSharpointList
                    processStatusUpdater.MarqueeStyle = True
                    processStatusUpdater.OnProcessStatusUpdate(My.Resources.LOAD_SHAREPOINT_LIST)
                    AddSharePointLists()
                Case LoadingFields
                    processStatusUpdater.MarqueeStyle = True
                    processStatusUpdater.OnProcessStatusUpdate(My.Resources.LOAD_SHAREPOINT_FIELDS)
                    GetRemoteObject()

            End Select
        Catch exc As SharePointRemotingException
            ' Prefers the inner exception's message when there is one, since that is what gets
            ' shown to the user.
            If exc.InnerException Is Nothing Then
                _connectProcessError = exc.Message
            Else
                _connectProcessError = exc.InnerException.Message
            End If
        Catch argExc As ArgumentException

            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ERROR_MODULE, My.Resources.ERROR_WHILE_CREATING_DIRECTORY, argExc.Message)
            _connectProcessError = argExc.Message

        Catch ex As Exception
            _connectProcessError = ex.Message
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the list chosen in ShowSharePointLists through _destinationURL. On failure it
    ''' leaves _remoteObject as Nothing, so LoadSelectedList later finds nothing to cast.
    ''' </summary>
    Private Sub GetRemoteObject()
        Try
            _remoteObject = _web.GetRemoteObject(_destinationURL, _objectType)
        Catch ex As Exception
            _remoteObject = Nothing
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ERROR_MODULE, My.Resources.ERROR_GET_REMOTE_DATA, ex.Message)
        End Try

    End Sub

#End Region

#Region "Load Sharepoint Lists"
    Private Sub AddSharePointLists()

    End Sub

    Private Sub ShowSharePointLists(ByVal listName As String)
        Dim listPath As String = Nothing
        Try
            ' Names missing from _listDetails, or mapped to an empty path, are ignored without
            ' loading anything.
            If _listDetails IsNot Nothing AndAlso _listDetails.ContainsKey(listName) Then
                _listDetails.TryGetValue(listName, listPath)
                If Not String.IsNullOrEmpty(listPath) Then
                    ' _destinationURL must be set before LoadingFields starts, because that branch
                    ' calls GetRemoteObject, which reads it.
                    _destinationURL = listPath
                    processStatusUpdater.StartProcess(Me, LoadingFields, Nothing)
                    LoadSelectedList(listPath, listName)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ERROR_MODULE, My.Resources.ERROR_SHOWSHAREPOINT_LIST, ex.Message)
        End Try
    End Sub

    Private Sub LoadSelectedList(ByVal listUrl As String, ByVal listName As String)
        Try
            ' Fields load only when the fetched object is a SharePoint list. Any other object type
            ' leaves the column view as it was.
            If _objectType = RemoteObjectType.SharePointList Then
                _destinationList = CType(_remoteObject, SharePointList)
                LoadFields()
            End If

        Catch e As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ERROR_MODULE, My.Resources.ERROR_LOADING_LISTNAME, e.Message)
        End Try
    End Sub

    Private Function LoadFields() As Boolean

        ' Cleared first so that picking another list replaces the rows rather than adding to them.
        LibraryColumnsView.Items.Clear()
        If _destinationList IsNot Nothing Then

            For Each field As SharePointListField In _destinationList.GetSharePointListFields

                ' Only fields whose property is changeable are offered. Each row holds the display
                ' name, and sub-item 1 holds the schema field type, which OKButton_Click reads
                ' back.
                If field.IsPropertyChangeable Then

                    With LibraryColumnsView.Items.Add(field.DisplayName)
                        .SubItems.Add(field.SchemaFieldType)
                    End With

                End If
            Next
        End If
    End Function

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub SignInAsCurrentlyLoggedOnUserToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Click
        _credential = System.Net.CredentialCache.DefaultCredentials
        LoggedOnUserDropDownButton.Text = Environment.UserDomainName & "\" & Environment.UserName
        ConnectUrl()
    End Sub

    Private Sub SignInAsDifferentUserToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SignInAsDifferentUserToolStripMenuItem.Click
    End Sub

    Private Sub URLTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles URLTextBox.KeyDown
        ' Key value 13 is Enter, so pressing Enter in the address box connects as the current
        ' Windows user, the same as the sign-in menu item.
        If e.KeyValue = 13 Then
            _credential = System.Net.CredentialCache.DefaultCredentials
            LoggedOnUserDropDownButton.Text = Environment.UserDomainName & "\" & Environment.UserName
            ConnectUrl()
        End If
    End Sub

#End Region

#Region "SelectedColumns"

    Private _selectedColumns As Dictionary(Of String, String) = Nothing

    Public Property SelectedColumns() As Dictionary(Of String, String)
        Get
            Return _selectedColumns
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            _selectedColumns = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new dictionary on each click, so earlier selections are dropped. Dictionary.Add
    ''' throws if two checked rows share a display name.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
        _selectedColumns = New Dictionary(Of String, String)
        For Each item As ListViewItem In LibraryColumnsView.CheckedItems
            _selectedColumns.Add(item.Text, item.SubItems(1).Text)
        Next
    End Sub

#End Region


    Private _taskSettings As TaskSettings = Nothing

#Region "Form Constructor"

    ''' <summary>
    ''' Builds the request parity string handed to RequestManager. It passes the fixed parity text
    ''' and key settings to Cryptographer.AesEncrypt on every call.
    ''' </summary>
    Friend Class RequestParityProvider
        Private Const parity As String = "cn=Remoting,cn=ObjectModel,ou=ROM,O=Pelvera Software Systems,rt=RPC,rt=SOAP,rp=ManageRequest"
        Private Const PASSPHRASE As String = "<passphrase>"
        Private Const SALTVALUE As String = "<salt>"
        Private Const PARITY_ITERATIONS As Integer = 367
        Private Const INITVECTOR As String = "<init-vector>"
        Private Const KEYSIZE As Short = 256

        Friend Shared Function GetRequestParity() As String
            Return Cryptographer.AesEncrypt(PASSPHRASE, SALTVALUE, INITVECTOR, PARITY_ITERATIONS, parity, KEYSIZE)
        End Function
    End Class


    Private Sub SharePointLibraryLists_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
    End Sub

    ''' <summary>
    ''' Only stores the settings and credential. Nothing connects until the user presses Go or
    ''' Enter, or picks the sign-in menu item.
    ''' </summary>
    Public Sub New(ByVal settings As TaskSettings, ByVal credential As System.Net.ICredentials)
        InitializeComponent()
        _taskSettings = settings
        _credential = credential
    End Sub

#End Region

#Region "Event handlers"

    Private Sub LibraryList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LibraryList.SelectedIndexChanged
    End Sub



    Private Sub LibraryList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LibraryList.MouseClick
        ' Uses the first selected item's text as the key into _listDetails.
        ShowSharePointLists(LibraryList.SelectedItems(0).Text)
    End Sub

    Private Sub LibraryList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LibraryList.KeyUp
        ' Shows the list only when an item is selected, so a key press with no selection does
        ' nothing.
        If LibraryList.SelectedItems.Count > 0 Then
            ShowSharePointLists(LibraryList.SelectedItems(0).Text)
        End If
    End Sub

    Private Sub Gobutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GOButton.Click
        ConnectUrl()
    End Sub

#End Region
End Class
End Namespace
