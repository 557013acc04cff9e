' Lets the user pick a reference either as fields of a remote list or as a site URL with a column
' name. The form is filled from the task settings when shown. Go starts the background task, whose
' busy-state event loads the list's fields into the list box, and Set Reference joins the selected
' fields into the reference text. OK keeps that text as ReferenceUrls for the list option, or
' writes the site URL and column into the task settings for the site option. ListUrlTextBox.Tag
' records the last URL loaded and decides whether Go fetches again.
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.Office.SharePoint.Remoting.RequestManagement
Imports ApplicationServices
Imports SiteServices
Imports WizardFramework
Imports r61hVZ

Namespace ReferenceSelection
Partial Public Class ReferenceSelectionForm

#Region " Private Fields "
    ''' <summary>
    ''' Read by PopulateListFields to choose the starting option and fill the site fields, and
    ''' written by OK when the site option is chosen.
    ''' </summary>
    Private _taskSettings As TaskSettings
    Private _credentials As System.Net.ICredentials
    Private _remoteListResult As RemoteListResultWithFields = Nothing
    ''' <summary>
    ''' Value the caller reads through ReferenceUrls: the field names joined with ';', set by Set
    ''' Reference or by OK under the list option.
    ''' </summary>
    Private _referenceUrls As String = String.Empty
    Private _referenceListUrl As String = String.Empty
    Private _isPropertyChange As Boolean = False
    Private _isInitialLoad As Boolean = True
    Private _currentListUrl As String = String.Empty
    ''' <summary>
    ''' Started by Go; its BusyStateChanged event is where the list's fields are fetched and loaded.
    ''' </summary>
    Private WithEvents listTask As New BackgroundTask(True)
#End Region

#Region " Constructors "
    Public Sub New(ByVal taskSettings As TaskSettings, ByVal referenceListUrl As String)

        InitializeComponent()

        Me._taskSettings = taskSettings
        Me._referenceListUrl = referenceListUrl

    End Sub
#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Fields are loaded only when the event's task name matches the one Go passes to StartTask.
    ''' The URL is read from the text box at this moment, not from when Go was pressed.
    ''' </summary>
    Private Sub ListTask_BusyStateChanged(ByVal sender As Object, ByVal e As ProgressEventArgs) Handles listTask.BusyStateChanged
        Me.listTask.SetStatusText(AppConstants.msg_RetrievingListFields)
        Dim taskName As String = e.GetTaskName()
        If taskName = AppConstants.ListURL_PropertyName Then
            LoadAvailableFields(Me.ListUrlTextBox.Text)
        End If
    End Sub

    Private Sub SelectedUrlButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectedUrlButton.Click
        Dim selectionDialog As ItemSelectionDialog = Nothing
        Try
            ' The dialog is given the current reference text; its result is not read back here,
            ' and any exception is only logged.
            selectionDialog = New ItemSelectionDialog(Me._taskSettings, Me.ReferenceFieldTextBox.Text)
            selectionDialog.ShowDialog()
        Catch ex As Exception
            AppHost.GetInstance().WriteToLog(Me.Name, "SelectedUrlButton_Click", ex.Message)
        Finally
            If selectionDialog IsNot Nothing Then selectionDialog.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler, so each switch shows the matching panel. It enables
    ''' OK whether or not any fields are loaded.
    ''' </summary>
    Private Sub ReferenceOptionChangedHandler(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteUrlRadioButton.CheckedChanged, ListUrlRadioButton.CheckedChanged
        Me.SiteUrlPanel.Visible = Me.SiteUrlRadioButton.Checked
        Me.ListUrlPanel.Visible = Me.ListUrlRadioButton.Checked
        Me.SelectedUrlButton.Visible = Me.ListUrlRadioButton.Checked
        Me.OkButton.Enabled = True
    End Sub

    Private Sub SetReferenceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetReferenceButton.Click
        ' Set Reference with nothing selected shows a warning and leaves the reference text
        ' unchanged.
        If Me.AvailableFieldsListBox.SelectedItems.Count = 0 Then
            MessageBox.Show(AppConstants.msg_RefColRequirement, AppHost.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            SetReferenceColumn()
        End If
    End Sub

    Private Sub GoButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GoButton.Click
        If String.IsNullOrEmpty(Me.ListUrlTextBox.Text.Trim()) Then
            MessageBox.Show(AppConstants.msg_ListURLRequirement, AppHost.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ' Tag holds the URL loaded last, so pressing Go again on the same URL does not fetch
            ' again. Tag starts as Nothing, so the first Go with any text passes this test.
            If Me.ListUrlTextBox.Tag <> Me.ListUrlTextBox.Text AndAlso DoesListExist() Then
                Me.listTask.StartTask(Me, AppConstants.ListURL_PropertyName, Nothing)
            End If
            ' Both buttons stay disabled until the list box holds at least one field name.
            Me.OkButton.Enabled = (Me.AvailableFieldsListBox.Items.Count > 0)
            Me.SetReferenceButton.Enabled = (Me.AvailableFieldsListBox.Items.Count > 0)
        End If
    End Sub

    Private Sub ReferenceSelectionForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        PopulateListFields()
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

        If Me.ListUrlRadioButton.Checked Then
            If String.IsNullOrEmpty(Me.ReferenceFieldTextBox.Text.Trim()) Then
                ' Under the list option an empty reference text blocks closing; the text is
                ' trimmed before it is stored.
                MessageBox.Show(AppConstants.msg_RefColRequirement, AppConstants.Field_Reference, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Setting the result back to None stops this click from closing the form, so the
                ' user can correct the input.
                Me.DialogResult = System.Windows.Forms.DialogResult.None
            Else
                Me._referenceUrls = Me.ReferenceFieldTextBox.Text.Trim()
            End If
        ElseIf Me.SiteUrlRadioButton.Checked Then
            If String.IsNullOrEmpty(Me.SiteReferenceColumnTextBox.Text.Trim()) Then
                MessageBox.Show(AppConstants.msg_SiteReferenceColumnNameRequirement, AppConstants.Field_Reference, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
            Else
                ' The site column and URL go straight into the task settings rather than into
                ' ReferenceUrls.
                Me._taskSettings.ItemOptions.ReferenceColumn = Me.SiteReferenceColumnTextBox.Text.Trim()
                Me._taskSettings.ItemOptions.siteUrl = Me.SiteUrlTextBox.Text.Trim()
            End If
        End If

    End Sub

#End Region

#Region " Private Methods "
    Private Function ValidateReferenceSettings() As Boolean
        If Me.ListUrlRadioButton.Checked Then
            ' Under the list option only the reference text is checked, and it is not trimmed, so
            ' whitespace alone passes.
            If String.IsNullOrEmpty(Me.ReferenceFieldTextBox.Text) Then
                MessageBox.Show(AppConstants.msg_ReferenceFieldRequirement, AppConstants.Field_Reference, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        ElseIf Me.SiteUrlRadioButton.Checked Then

            If String.IsNullOrEmpty(Me.SiteUrlTextBox.Text.Trim()) Then
                MessageBox.Show(AppConstants.msg_SiteURLRequirement, AppConstants.Field_Reference, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            ElseIf IsValidSiteURL() Then
                If String.IsNullOrEmpty(Me.SiteReferenceColumnTextBox.Text.Trim()) Then
                    MessageBox.Show(AppConstants.msg_SiteReferenceColumnMissing, AppConstants.Field_Reference, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If

        End If

        ' True is also returned when neither radio button is checked.
        Return True
    End Function

    Private Function IsValidSiteURL() As Boolean
        Dim siteURI As Uri = Nothing
        Try
            ' A malformed or relative URL throws here and returns False with no message. A path
            ' such as a drive path parses as a file URI and gets the invalid-URL message.
            siteURI = New Uri(Me.SiteUrlTextBox.Text.Trim())
            If siteURI.IsFile Then
                MessageBox.Show(AppConstants.msg_InvalidURL, AppHost.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Sub PopulateListFields()
        ' Any option other than ListUrlOption opens the form on the site option.
        Dim isListUrlOption As Boolean = (Me._taskSettings.ItemOptions.SpecificReferenceOption = SpecificReferenceOptionLevel.ListUrlOption)

        ' Changing the radio buttons can raise ReferenceOptionChangedHandler, which enables OK.
        ' The count checks below run afterwards, so their result wins.
        Me.ListUrlRadioButton.Checked = isListUrlOption
        Me.ListUrlPanel.Visible = isListUrlOption
        ' Only the URL text is filled in; fields load after Go is pressed.
        Me.ListUrlTextBox.Text = Me._referenceListUrl

        Me.SiteUrlPanel.Visible = Not isListUrlOption
        Me.SiteUrlRadioButton.Checked = Not isListUrlOption
        Me.SiteUrlTextBox.Text = Me._taskSettings.ItemOptions.siteUrl
        Me.SiteReferenceColumnTextBox.Text = Me._taskSettings.ItemOptions.ReferenceColumn

        Me.OkButton.Enabled = (Me.AvailableFieldsListBox.Items.Count > 0)
        Me.SetReferenceButton.Enabled = (Me.AvailableFieldsListBox.Items.Count > 0)

    End Sub

    Private Sub SetReferenceColumn()
        Dim sFieldName As String = String.Empty
        ' Each selected name is followed by ';' in the order SelectedItems returns, so selecting
        ' Author and Title builds "Author;Title;" before the trailing ';' is trimmed.
        For Each sName As String In Me.AvailableFieldsListBox.SelectedItems
            sFieldName = sFieldName & sName & ";"
        Next
        Me.ReferenceFieldTextBox.Text = sFieldName.TrimEnd(";"c)
        ' ReferenceUrls reflects the selection right away, even before OK.
        Me._referenceUrls = Me.ReferenceFieldTextBox.Text
    End Sub

    Private Sub LoadAvailableFields(ByVal listUrl As String)
        ' Old names are cleared first, so a failed fetch leaves the list empty and the buttons
        ' disabled on the next Go.
        Me.AvailableFieldsListBox.Items.Clear()

        Try
            Dim response As RemoteResponse = Nothing
            Dim objectType As RemoteObjectType = RemoteObjectType.Unknown
            Dim client As New SiteClient(Me._credentials, ContextFactory.GetBindingName())
            Me.siteBrowser = client.OpenSite(listUrl, "")
            ' GetRemoteObject reports the kind of object through objectType, and the Select below
            ' uses it to pick the cast. A MOSS list yields its list data through the fields
            ' result.
            response = DirectCast(Me.siteBrowser.GetRemoteObject(listUrl, objectType), RemoteResponse)
            Select Case objectType

                Case RemoteObjectType.WSSListType
                    Me.listData = DirectCast(response, ListDataResult)
                Case RemoteObjectType.MOSSListType
                    Me._remoteListResult = DirectCast(response, RemoteListResultWithFields)
                    Me.listData = Me._remoteListResult.GetListData()
                Case Else
                    Me.listData = Nothing
                    ' Any unrecognised object type leaves listData empty and shows a connection
                    ' message.
                    MessageBox.Show(Me.listTask.GetOwnerWindow(), AppConstants.msg_SiteConnection, AppHost.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Select

            ' Tag is set even when the type was unrecognised, so Go on the same URL will not retry
            ' until the text changes.
            Me.ListUrlTextBox.Tag = listUrl
            If Me.listData IsNot Nothing Then
                If Me.listData.GetItems() IsNot Nothing Then
                    For Each item As ReferenceItem In Me.listData.GetItems()
                        Me.AvailableFieldsListBox.Items.Add(item.GetDisplayName())
                    Next
                    ' The first field is preselected so Set Reference has a selection right after
                    ' loading.
                    If Me.AvailableFieldsListBox.Items.Count > 0 Then Me.AvailableFieldsListBox.SelectedIndex = 0
                End If
            End If
        Catch ex As RemoteException
            ' Clearing Tag on failure makes the next Go on the same URL fetch again. Both catch
            ' blocks show the message and log it under the list-URL property name.
            Me.ListUrlTextBox.Tag = ""
            MessageBox.Show(Me.listTask.GetOwnerWindow(), ex.Message, AppHost.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            AppHost.GetInstance().WriteToLog(Me.Name, AppConstants.ListURL_PropertyName, ex.Message)
        Catch ex As Exception
            Me.ListUrlTextBox.Tag = ""
            MessageBox.Show(Me.listTask.GetOwnerWindow(), ex.Message, AppHost.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            AppHost.GetInstance().WriteToLog(Me.Name, AppConstants.ListURL_PropertyName, ex.Message)
        End Try
    End Sub

#End Region

#Region " Public Properties "
    Public Property ReferenceUrls() As String
        Get
            Return Me._referenceUrls
        End Get
        Set(ByVal value As String)
            Me._referenceUrls = value
        End Set
    End Property

#End Region

End Class

End Namespace
