' Collects a set of yes/no copy options for a site and its lists from checkboxes, which callers
' read through the read-only properties once the dialog has run. The checkboxes fall into a site
' group and a list group, and each group has a select-all box. Ticking a select-all box pushes its
' state to every box in the group. Changing any single box recomputes whether that group's
' select-all box should be ticked. One shared flag stops these two directions from setting each
' other off in a loop.
Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class WebSettings
    ''' <summary>
    ''' Shared by both groups: while it is True, all four group handlers return at once, so changes
    ''' made by code are not handled as user clicks.
    ''' </summary>
    Dim _isTriggered As Boolean = False 'To track user actions

    Public Sub New(ByVal isSiteEntry As Boolean)
        MyBase.New()
        InitializeComponent()

        ' When the dialog is not opened for a site entry, the site options panel is hidden and the
        ' form is made shorter by a fixed amount, so these two steps must stay together.
        If isSiteEntry = False Then
            SitePanel.Visible = False
            Me.Height = Me.Height - 219
        End If

        'Assign icon for image
        imgSelectedSite.Image = New Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap
        ListRootPictureBox.Image = New Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap
    End Sub

	''' <summary>
	''' Each property below returns the Checked state of one checkbox as it is at the moment of
	''' reading, so callers get the user's final choices after the dialog closes.
	''' </summary>
	Public ReadOnly Property MasterPages() As Boolean
		Get
			Return chkMasterPages.Checked
		End Get
	End Property

	Public ReadOnly Property HomePage() As Boolean
		Get
			Return chkHomePage.Checked
		End Get
	End Property

	Public ReadOnly Property Themes() As Boolean
		Get
			Return chkThemes.Checked
		End Get
	End Property

	Public ReadOnly Property SiteWebParts() As Boolean
		Get
			Return chkWebparts.Checked
		End Get
	End Property

	Public ReadOnly Property SiteWorkflows() As Boolean
		Get
			Return chkWorkflows.Checked
		End Get
	End Property

	Public ReadOnly Property UserAlerts() As Boolean
		Get
			Return chkAlerts.Checked
		End Get
	End Property

	Public ReadOnly Property SitePermissions() As Boolean
		Get
			Return chkPermissions.Checked
		End Get
	End Property

	Public ReadOnly Property Features() As Boolean
		Get
			Return ChkFeatures.Checked
		End Get
	End Property

	Public ReadOnly Property SiteContentTypes() As Boolean
		Get
			Return ChkSiteContentTypes.Checked
		End Get
	End Property

	Public ReadOnly Property SiteRootDocuments() As Boolean
		Get
			Return chkSiteRootDocuments.Checked
		End Get
	End Property

	Public ReadOnly Property TopLinks() As Boolean
		Get
			Return TopLinksCheckBox.Checked
		End Get
	End Property

	Public ReadOnly Property QuickLaunch() As Boolean
		Get
			Return QuickLaunchCheckBox.Checked
		End Get
	End Property

	Public ReadOnly Property ListViews() As Boolean
		Get
			Return chkViews.Checked
		End Get
	End Property

	Public ReadOnly Property ListPermission() As Boolean
		Get
			Return chkListPermission.Checked
		End Get
	End Property

	Public ReadOnly Property ListColumns() As Boolean
		Get
			Return ChkColumns.Checked
		End Get
	End Property

	Public ReadOnly Property ListWebParts() As Boolean
		Get
			Return chkListWebPart.Checked
		End Get
	End Property

	Public ReadOnly Property ListWorkflows() As Boolean
		Get
			Return chkListWorkflows.Checked
		End Get
	End Property

	Public ReadOnly Property RetainListItemID() As Boolean
		Get
			Return chkRetainListItemID.Checked
		End Get
	End Property

	Public ReadOnly Property ListContentTypes() As Boolean
		Get
			Return ChkContentTypes.Checked
		End Get
	End Property

	Public ReadOnly Property ListRootDocuments() As Boolean
		Get
			Return chkListRootDocuments.Checked
		End Get
	End Property

	Public ReadOnly Property RetainDocumentID() As Boolean
		Get
			Return chkRetainDocumentID.Checked
		End Get
	End Property

	Public ReadOnly Property ListQuickLaunch() As Boolean
		Get
			Return ListQuickCheckBox.Checked
		End Get
	End Property

	Public ReadOnly Property ListWorkflowHistory() As Boolean
		Get
			Return chkListWorkflowHistory.Checked
		End Get
	End Property

	Public ReadOnly Property WorkflowHistory() As Boolean
		Get
			Return chkWorkflowHistory.Checked
		End Get
	End Property

    Private Sub chkListWorkflows_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkListWorkflows.CheckedChanged
        ' The history box is enabled only while list workflows is ticked. Disabling it does not
        ' change its Checked value.
        chkListWorkflowHistory.Enabled = chkListWorkflows.Checked
    End Sub

    Private Sub chkWorkflows_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWorkflows.CheckedChanged
        ' Same rule for the site group: the workflow history box is enabled only while site
        ' workflows is ticked.
        chkWorkflowHistory.Enabled = chkWorkflows.Checked
    End Sub

    ''' <summary>
    ''' Ticks the site select-all box only when all twelve site boxes are ticked. If select-all goes
    ''' from unticked to ticked, its handler sets every site box to True, and they are already True,
    ''' so nothing else changes.
    ''' </summary>
    Private Sub DoCheckSelectAll()
        If (chkMasterPages.Checked = True AndAlso chkHomePage.Checked = True AndAlso chkThemes.Checked = True AndAlso chkWebparts.Checked = True AndAlso chkAlerts.Checked AndAlso chkPermissions.Checked AndAlso ChkFeatures.Checked AndAlso ChkSiteContentTypes.Checked AndAlso chkSiteRootDocuments.Checked AndAlso TopLinksCheckBox.Checked AndAlso QuickLaunchCheckBox.Checked AndAlso chkWorkflows.Checked) Then
            SiteSelectAllCheckBox.Checked = True
        Else
            ' The flag must be raised before unticking select-all. Without it, unticking one site
            ' box would make the select-all handler untick all the others too.
            _isTriggered = True
            SiteSelectAllCheckBox.Checked = False
            _isTriggered = False
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the list group, over its ten boxes. The list workflow history box is not
    ''' counted here and is not set by select-all.
    ''' </summary>
    Private Sub DoCheckListSelectAll()
        If (chkListWebPart.Checked AndAlso chkViews.Checked AndAlso chkListPermission.Checked AndAlso ChkColumns.Checked AndAlso ChkContentTypes.Checked AndAlso chkRetainListItemID.Checked AndAlso chkListRootDocuments.Checked AndAlso chkRetainDocumentID.Checked AndAlso ListQuickCheckBox.Checked AndAlso chkListWorkflows.Checked) Then
            ListSelectAllCheckBox.Checked = True
        Else
            _isTriggered = True
            ListSelectAllCheckBox.Checked = False
            _isTriggered = False
        End If
    End Sub

    ''' <summary>
    ''' Returns early when the change came from DoCheckSelectAll. Otherwise it copies the select-all
    ''' state to each site box, with the flag raised so that each resulting Site_CheckedChanged call
    ''' exits without recomputing select-all.
    ''' </summary>
    Private Sub SiteSelectAllCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteSelectAllCheckBox.CheckedChanged
        If (_isTriggered) Then Exit Sub
        _isTriggered = True
        chkMasterPages.Checked = SiteSelectAllCheckBox.Checked
        chkHomePage.Checked = SiteSelectAllCheckBox.Checked
        chkThemes.Checked = SiteSelectAllCheckBox.Checked
        chkWebparts.Checked = SiteSelectAllCheckBox.Checked
        chkAlerts.Checked = SiteSelectAllCheckBox.Checked
        chkPermissions.Checked = SiteSelectAllCheckBox.Checked
        ChkFeatures.Checked = SiteSelectAllCheckBox.Checked
        ChkSiteContentTypes.Checked = SiteSelectAllCheckBox.Checked
        chkSiteRootDocuments.Checked = SiteSelectAllCheckBox.Checked
        TopLinksCheckBox.Checked = SiteSelectAllCheckBox.Checked
        QuickLaunchCheckBox.Checked = SiteSelectAllCheckBox.Checked
        chkWorkflows.Checked = SiteSelectAllCheckBox.Checked
        _isTriggered = False
    End Sub

    ''' <summary>
    ''' Same as the site handler, for the ten list boxes. Neither workflow history box is touched,
    ''' so they keep their state.
    ''' </summary>
    Private Sub ListSelectAllCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListSelectAllCheckBox.CheckedChanged
        If (_isTriggered) Then Exit Sub
        _isTriggered = True
        chkListWebPart.Checked = ListSelectAllCheckBox.Checked
        chkViews.Checked = ListSelectAllCheckBox.Checked
        chkListPermission.Checked = ListSelectAllCheckBox.Checked
        ChkColumns.Checked = ListSelectAllCheckBox.Checked
        ChkContentTypes.Checked = ListSelectAllCheckBox.Checked
        chkRetainListItemID.Checked = ListSelectAllCheckBox.Checked
        chkListRootDocuments.Checked = ListSelectAllCheckBox.Checked
        chkRetainDocumentID.Checked = ListSelectAllCheckBox.Checked
        ListQuickCheckBox.Checked = ListSelectAllCheckBox.Checked
        chkListWorkflows.Checked = ListSelectAllCheckBox.Checked
        _isTriggered = False
    End Sub

    ''' <summary>
    ''' A single handler for all twelve site boxes. It runs the select-all check only for changes
    ''' made by the user, not for those made while select-all is copying its state.
    ''' </summary>
    Private Sub Site_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPermissions.CheckedChanged, chkAlerts.CheckedChanged, ChkSiteContentTypes.CheckedChanged, chkSiteRootDocuments.CheckedChanged, TopLinksCheckBox.CheckedChanged, QuickLaunchCheckBox.CheckedChanged, chkHomePage.CheckedChanged, chkThemes.CheckedChanged, chkMasterPages.CheckedChanged, ChkFeatures.CheckedChanged, chkWebparts.CheckedChanged, chkWorkflows.CheckedChanged
        If (_isTriggered) Then Exit Sub
        DoCheckSelectAll()
    End Sub

    ''' <summary>
    ''' A single handler for all ten list boxes. For example, if every list box is ticked and the
    ''' user unticks Views, DoCheckListSelectAll unticks list select-all quietly and leaves the
    ''' other nine boxes ticked.
    ''' </summary>
    Private Sub List_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkListPermission.CheckedChanged, chkListRootDocuments.CheckedChanged, chkListWorkflows.CheckedChanged, chkListWebPart.CheckedChanged, chkViews.CheckedChanged, chkRetainListItemID.CheckedChanged, chkRetainDocumentID.CheckedChanged, ListQuickCheckBox.CheckedChanged, ChkColumns.CheckedChanged, ChkContentTypes.CheckedChanged
        If (_isTriggered) Then Exit Sub
        DoCheckListSelectAll()
    End Sub
End Class
End Namespace
