' Implements a modal options dialog for copying a site: the caller sets properties before showing
' it, and the dialog hands the user's choices back through the same properties. On the Shown
' event, the stored values (traversal option, create-top-site, apply-all, replace, template name,
' update-template flag) are pushed into the controls. The OK click reads the controls back into
' the fields. It keeps the form open by resetting DialogResult to None when a required template is
' missing. Templates are loaded on demand: the load button starts a named process on the status
' updater, whose ProcessStart event calls GetAvailableWebTemplates. That method connects to the
' target through RequestManager and TargetURL only when no Web was supplied. The template panel is
' shown only while the source and target template names differ, ignoring case.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica.Exporting.ProcessManagement
' The target web and its request manager under this dialog's names (032's SPWeb and HttpRequestManager).
Imports Web = Pelvera.SharePoint.Remoting.SPWeb
Imports RequestManager = Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager

Namespace Pelvera.XPlica.UIManagement
Public Class SiteTraversalOptionDialog

    ''' <summary>
    ''' Stores the flags and template names, then hides the template panel and shrinks the form when
    ''' both templates match. For example, "Team" and "team" compare equal, so the panel is hidden
    ''' and the height drops by the panel's height.
    ''' </summary>
    Public Sub New(ByVal isSiteUrl As Boolean, ByVal createTopSite As Boolean, ByVal sourceWebTemplate As String, ByVal targetWebTemplate As String)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _isSiteUrl = isSiteUrl
        _createTopSite = createTopSite

        '<task id="N36_T017" date="06-04-2007" workitem="N36_W003"> 
        ' To Display source and target web template	
        _sourceWebTemplate = sourceWebTemplate
        _targetWebTemplate = targetWebTemplate

        Me.SourceTemplateLabel.Text = Me._sourceWebTemplate
        Me.TargetTemplateLabel.Text = Me._targetWebTemplate
        ' Captured before any shrinking, so the Else branch restores the designer height rather
        ' than a reduced one.
        Me._originalHeight = Me.Height

        If String.Equals(Me._sourceWebTemplate, Me._targetWebTemplate, StringComparison.InvariantCultureIgnoreCase) = True Then
            'Hide template panel
            Me.TemplatePanel.Visible = False

            'Reduce the height of the dialog
            Me.Height = Me.Height - Me.TemplatePanel.Height
        Else
            Me.TemplatePanel.Visible = True
            Me.Height = Me._originalHeight
        End If
        '</task>
    End Sub

    ''' <summary>
    ''' Leaves every field at its declared default, for example createTopSite True, and leaves the
    ''' template labels and panel as the designer set them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Property SiteTraversalOption() As String
        Get
            Return _siteTraversalOption
        End Get
        Set(ByVal Value As String)
            _siteTraversalOption = Value
        End Set
    End Property

    Public Property ExistingOption() As String
        Get
            Return _existingOption
        End Get
        Set(ByVal Value As String)
            _existingOption = Value
        End Set
    End Property

    ' <task id="N36_T011"> 
    Public Property SiteTemplateName() As String
        Get
            Return _siteTemplateName
        End Get
        Set(ByVal value As String)
            _siteTemplateName = value
        End Set
    End Property

    Public Property UpdateTemplate() As Boolean
        Get
            Return _updateTemplate
        End Get
        Set(ByVal value As Boolean)
            _updateTemplate = value
        End Set
    End Property


    Public Property Web() As Web
        Get
            Return _web
        End Get
        Set(ByVal Value As Web)
            _web = Value
        End Set
    End Property

    Public Property RequestManager() As RequestManager
        Get
            Return _requestManager
        End Get
        Set(ByVal Value As RequestManager)
            _requestManager = Value
        End Set
    End Property

    Public Property TargetURL() As String
        Get
            Return _targetURL
        End Get
        Set(ByVal Value As String)
            _targetURL = Value
        End Set
    End Property

    Public Property SourceURL() As String
        Get
            Return _sourceURL
        End Get
        Set(ByVal Value As String)
            _sourceURL = Value
        End Set
    End Property

    ''' <summary>
    ''' Fills the template combo with the default-template literal at index 0, followed by the
    ''' target web's templates. Any failure is written to the error log instead of being shown.
    ''' </summary>
    Private Sub GetAvailableWebTemplates()
        Dim template As String


        Try
            ' ConnectTarget reports its own errors in a message box and leaves _web as Nothing.
            ' The call on the next statement then throws, and that exception is logged by the
            ' Catch below.
            If _web Is Nothing Then
                ConnectTarget()
            End If

            '<task id="N36_T051" workitem="N36_W007">
            AvailableTemplates = _web.getAvailableWebTemplates()
            '</task>
            Me.siteTemplateCombo.Items.Clear()
            Me.siteTemplateCombo.Items.Add(BlueprintConstants.USEDEFAULTTEMPLATE_LITERAL)

            ' templateList is the backing field of AvailableTemplates, so it holds the list that
            ' was just assigned.
            For Each template In templateList
                Me.siteTemplateCombo.Items.Add(template)
            Next template
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(BlueprintConstants.LOG_LOCATION_CLS, _
                                                    BlueprintConstants.LOG_SUMMARY_GET_AVAILABLE_WEB_TEMPLATES, _
                                                    ex.Message)
        End Try

    End Sub

    ' </task> 

    Public Property AvailableTemplates() As List(Of String)
        Get
            Return templateList
        End Get
        Set(ByVal Value As List(Of String))
            templateList = Value
        End Set
    End Property

    Public Property CreateTopSite() As Boolean
        Get
            Return _createTopSite
        End Get
        Set(ByVal Value As Boolean)
            _createTopSite = Value
        End Set
    End Property

    Public Property ActivateFeatures() As Boolean
        Get
            Return _activateFeatures
        End Get
        Set(ByVal Value As Boolean)
            _activateFeatures = Value
        End Set
    End Property

    Public Property ApplyAll() As Boolean
        Get
            Return _applyAll
        End Get
        Set(ByVal Value As Boolean)
            _applyAll = Value
        End Set
    End Property

    '<task id="N36_T007_012" date="31-03-2007"> 
    ' To add the replace option
    Public Property Replace() As Boolean
        Get
            Return _replace
        End Get
        Set(ByVal Value As Boolean)
            _replace = Value
        End Set
    End Property
    '</task>

    '<task id="T8_172" datetime="04-03-2009"> 
    Public Property SourceFamily() As SharePoint.Remoting.SPVersionFamily
        Get
            Return _family
        End Get
        Set(ByVal Value As SharePoint.Remoting.SPVersionFamily)
            _family = Value
        End Set
    End Property
    '</task> 

#Region " Field"

    ''' <summary>
    ''' Height taken right after InitializeComponent in the four-argument constructor; the template
    ''' panel toggles are measured against it.
    ''' </summary>
    Private _originalHeight As Integer = 0
    Private _modifiedHeight As Integer = 0

    Private _sourceWebTemplate As String = ""
    Private _targetWebTemplate As String = ""

    ''' <summary>
    ''' Traversal and template-name values are plain strings compared against BlueprintConstants
    ''' members; an empty string means nothing has been chosen.
    ''' </summary>
    Private _siteTraversalOption As String = String.Empty
    Private _existingOption As String = String.Empty
    Private _traversalOptions As String = String.Empty
    Private _isSiteUrl As Boolean = True
    Private _enableOptions As Boolean = True
    Private _applyAll As Boolean = False
    Private _replace As Boolean = False
    Private _createTopSite As Boolean = True
    Private _activateFeatures As Boolean = True
    Private _siteTemplateName As String = String.Empty
    ''' <summary>
    ''' Starts empty and is replaced wholesale through the AvailableTemplates setter.
    ''' </summary>
    Private templateList As New List(Of String)
    Private _web As Web = Nothing
    Private _requestManager As RequestManager = Nothing
    Private _targetURL As String = String.Empty
    Private _sourceURL As String = String.Empty

    ' <task id="N36_T011"> 
    Private _updateTemplate As Boolean = False
    Private _family As SharePoint.Remoting.SPVersionFamily
    ''' <summary>
    ''' Both structure handlers default to Overwrite.
    ''' </summary>
    Private _siteHandler As StructureHandler = StructureHandler.Overwrite
    Private _listHandler As StructureHandler = StructureHandler.Overwrite
    ' </task> 

#End Region


    ''' <summary>
    ''' Runs each time the form is shown. Property values set after construction reach the controls
    ''' here, not in the constructor, so callers must set them before calling Show or ShowDialog.
    ''' </summary>
    Private Sub SiteTraversalOptionDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        '<task id="N36_T008" date="23-04-2007">
        ' To add the icon image
        Using infoIcon As New System.Drawing.Icon(SystemIcons.Information, 16, 16)
            imgSelectedSite.Image = infoIcon.ToBitmap()

            DiffPictureBox.Image = infoIcon.ToBitmap()
        End Using
        '</task>         


        Select Case _siteTraversalOption
            ' An unrecognised or empty traversal string leaves every radio button as the designer
            ' set it. The All Sites button is matched here against TRAVERSAL_ALLSITES_DEFAULT but
            ' written back on OK as TRAVERSAL_ALLSITES, so the value read afterwards can differ
            ' from the one passed in.
            Case BlueprintConstants.TRAVERSAL_ALLSITES_DEFAULT : Me.MigrateAllSitesRadioButton.Checked = True
            Case BlueprintConstants.TRAVERSAL_TOPLEVELSITE_ONE_LEVEL_BELOW : Me.MigrateTopLevelSiteRadioButton.Checked = True
            Case BlueprintConstants.TRAVERSAL_ALLSITES_SITESTRUCTURE : Me.MigrateAllSiteStructureRadioButton.Checked = True
            Case BlueprintConstants.TRAVERSAL_TOPSITE_SITESTRUCTURE : Me.MigrateTopSiteStructureRadioButton.Checked = True
        End Select

        If _createTopSite Then
            Me.createTopSiteYes.Checked = True
        Else
            Me.CreateTopSiteNo.Checked = True
        End If

        If (_applyAll) Then
            Me.chkApplyAll.Checked = True
        Else
            Me.chkApplyAll.Checked = False
        End If

        '<task id="N36_T007_012" date="31-03-2007">
        ' To check whether the replace option is true.
        If (_replace) Then
            Me.chkReplace.Checked = True
        Else
            Me.chkReplace.Checked = False
        End If
        '</task>

        If Not SiteTemplateName Is Nothing Then
            ' EMPTYSITE is shown as the default-template literal, which reverses the mapping the
            ' OK handler applies.
            If SiteTemplateName = BlueprintConstants.EMPTYSITE Then
                Me.siteTemplateCombo.Text = BlueprintConstants.USEDEFAULTTEMPLATE_LITERAL
            Else
                Me.siteTemplateCombo.Text = SiteTemplateName
            End If
        End If

        '<task id="T8_172" datetime="04-03-2009">
        If _family <> SharePoint.Remoting.SPVersionFamily.SPVersionFamilySpServices Then
            ' Unless the source family is SpServices, the default-template literal is appended to
            ' the combo after whatever entries it already holds.
            Me.siteTemplateCombo.Items.Add(BlueprintConstants.USEDEFAULTTEMPLATE_LITERAL)
        End If
        '</task>

        Me.Refresh()

        ' <task id="N36_T011" date="13-04-2007">
        'select the value of update web template  if the site template name has value
        If (_siteTemplateName <> String.Empty) Then

            ' The EMPTYSITE name is mapped to the literal before searching, because the combo
            ' lists the literal rather than EMPTYSITE.
            Dim templateName As String = _siteTemplateName

            'If the template name is empty, change it to use default template
            If templateName = BlueprintConstants.EMPTYSITE Then
                templateName = BlueprintConstants.USEDEFAULTTEMPLATE_LITERAL
            End If

            Dim siteTemplateComboIndex As Integer = 0
            ' FindStringExact returns -1 when no item matches. Selecting a found item raises
            ' SelectedIndexChanged, which decides whether the update-template controls are
            ' visible.
            siteTemplateComboIndex = Me.siteTemplateCombo.FindStringExact(templateName)
            If (siteTemplateComboIndex >= 0) Then
                Me.siteTemplateCombo.SelectedIndex = siteTemplateComboIndex
            Else
                ' When the saved template is not in the list, no item is selected and only the
                ' update-template choice is restored.
                Me.UpdateTemplateYesRadioButton.Checked = UpdateTemplate
            End If
        Else
            ' With no saved template name, the default literal is preselected if present, and the
            ' update-template choice is restored in every case.
            Dim siteTemplateComboIndex As Integer = 0
            siteTemplateComboIndex = Me.siteTemplateCombo.FindStringExact(BlueprintConstants.USEDEFAULTTEMPLATE_LITERAL)
            If (siteTemplateComboIndex >= 0) Then
                Me.siteTemplateCombo.SelectedIndex = siteTemplateComboIndex
            End If

            Me.UpdateTemplateYesRadioButton.Checked = UpdateTemplate
        End If
        ' </task>
    End Sub

    ''' <summary>
    ''' Copies the controls back into the fields. A missing template sets DialogResult to None,
    ''' which keeps the modal form open, but the remaining fields are still updated in that case.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        If Me.MigrateAllSitesRadioButton.Checked Then
            _siteTraversalOption = BlueprintConstants.TRAVERSAL_ALLSITES
        ElseIf Me.MigrateTopLevelSiteRadioButton.Checked Then
            _siteTraversalOption = BlueprintConstants.TRAVERSAL_TOPLEVELSITE_ONE_LEVEL_BELOW
        ElseIf Me.MigrateAllSiteStructureRadioButton.Checked Then
            _siteTraversalOption = BlueprintConstants.TRAVERSAL_ALLSITES_SITESTRUCTURE
        ElseIf Me.MigrateTopSiteStructureRadioButton.Checked Then
            _siteTraversalOption = BlueprintConstants.TRAVERSAL_TOPSITE_SITESTRUCTURE
        End If

        '<task id="T8_031" datetime="24-06-2008"> 
        If (createTopSiteYes.Checked) Then

            _createTopSite = True

            ' The selected item takes priority over typed text. Either one must be present and the
            ' text must be non-empty, otherwise the user is prompted and the dialog stays open.
            If ((Not (Me.siteTemplateCombo.SelectedItem) Is Nothing) OrElse (Not (Me.siteTemplateCombo.Text) Is Nothing)) Then
                If Not (String.Equals(Me.siteTemplateCombo.Text, String.Empty)) Then
                    '</task>

                    If Not (Me.siteTemplateCombo.SelectedItem) Is Nothing Then
                        _siteTemplateName = Me.siteTemplateCombo.SelectedItem.ToString()
                    Else
                        _siteTemplateName = Me.siteTemplateCombo.Text
                    End If

                    ' Any name containing DEFAULT_SITETEMPLATE_EXT is stored as EMPTYSITE, which
                    ' the Shown handler turns back into the default literal.
                    If (_siteTemplateName.Contains(BlueprintConstants.DEFAULT_SITETEMPLATE_EXT)) Then
                        _siteTemplateName = BlueprintConstants.EMPTYSITE
                    End If
                Else
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                    MessageBox.Show(BlueprintConstants.SELECT_TOPSITE_TEMPLATE, BlueprintConstants.DIALOG_TEXT_SELECT_TEMPLATE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                MessageBox.Show(BlueprintConstants.SELECT_TOPSITE_TEMPLATE, BlueprintConstants.DIALOG_TEXT_SELECT_TEMPLATE, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else

            ' Without a top site, an empty template is accepted only for the
            ' top-level-one-level-below and top-site-structure options. The all-sites options
            ' still require one.
            _createTopSite = False

            If (Not (Me.siteTemplateCombo.SelectedItem) Is Nothing) OrElse (Not (Me.siteTemplateCombo.Text) Is Nothing) Then
                If Not (String.Equals(Me.siteTemplateCombo.Text, String.Empty)) Then
                    If Not (Me.siteTemplateCombo.SelectedItem) Is Nothing Then
                        _siteTemplateName = Me.siteTemplateCombo.SelectedItem.ToString()
                    Else
                        _siteTemplateName = Me.siteTemplateCombo.Text
                    End If

                    If (_siteTemplateName.Contains(BlueprintConstants.DEFAULT_SITETEMPLATE_EXT)) Then
                        _siteTemplateName = BlueprintConstants.EMPTYSITE
                    End If
                Else
                    If (Not (Me.MigrateTopLevelSiteRadioButton.Checked) AndAlso Not (Me.MigrateTopSiteStructureRadioButton.Checked)) Then
                        Me.DialogResult = System.Windows.Forms.DialogResult.None
                        MessageBox.Show(BlueprintConstants.SELECT_TOPSITE_TEMPLATE, BlueprintConstants.DIALOG_TEXT_SELECT_TEMPLATE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                ' Reached when both the selected item and the text are Nothing. For all-sites
                ' traversal, answering Yes keeps the dialog open so a template can be chosen, and
                ' answering No closes it with OK. Other options clear the template name.
                If Me.MigrateAllSitesRadioButton.Checked OrElse Me.MigrateAllSiteStructureRadioButton.Checked Then
                    If MessageBox.Show(BlueprintConstants.CREATE_TOP_SITE_NO_TEMPLATE, BlueprintConstants.DIALOG_TEXT_SELECT_TEMPLATE, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then
                        Me.DialogResult = System.Windows.Forms.DialogResult.None
                    Else
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    End If
                Else
                    _siteTemplateName = ""
                End If
            End If
        End If
        '</task> 

        If (chkApplyAll.Checked) Then
            _applyAll = True
        Else
            _applyAll = False
        End If

        '<task id="N36_T007_012" date="30-03-2007" Replace="true"> 
        ' To check whether the replace option is enabled.
        If (chkReplace.Checked) Then
            _replace = True
        Else
            _replace = False
        End If
        '</task>


        ' <task id="N36_T011" date="18-04-2007">
        'Only if the template has changed we need to get the updated option too. 
        ' If the same template is used , we ignore it
        If (Me.UpdateTemplateLabel.Visible) Then
            ' UpdateTemplateLabel is visible only while the default-template literal is selected,
            ' so in every other case the earlier value of _updateTemplate is kept.
            _updateTemplate = Me.UpdateTemplateYesRadioButton.Checked
        End If
        ' </task>
    End Sub


    '<task id="N36_T011" date="12-04-2007">
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    '<task id="N36_T055" workitem="N36_W007">
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

        ' Dispatches on the process name given to StartProcess; names other than PSU_LOADTEMPLATE
        ' are ignored here.
        Select Case e.ProcessName
            Case BlueprintConstants.PSU_LOADTEMPLATE

                Me.GetAvailableWebTemplates()

        End Select
    End Sub
    '</task>

    Private Sub siteTemplateCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles siteTemplateCombo.SelectedIndexChanged
        ' The update-template question is shown only for the default-template literal. Label2 gets
        ' the same text on both branches.
        If (Not Me.siteTemplateCombo.SelectedItem Is Nothing AndAlso Me.siteTemplateCombo.SelectedItem.ToString() = BlueprintConstants.USEDEFAULTTEMPLATE_LITERAL) Then

            Me.Label2.Text = ((BlueprintConstants.SITE_CREATE_TEMPLATE_NO))
            Me.UpdateTemplateLabel.Visible = True
            Me.UpdateTemplatePanel.Visible = True
        Else
            Me.Label2.Text = ((BlueprintConstants.SITE_CREATE_TEMPLATE_NO))
            Me.UpdateTemplateLabel.Visible = False
            Me.UpdateTemplatePanel.Visible = False
        End If
    End Sub

    Private Sub LoadTemplatesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadTemplatesButton.Click
        ' Nothing is passed as the third argument; the template loading itself happens in the
        ' ProcessStart handler.
        processStatusUpdater.StartProcess(Me, BlueprintConstants.PSU_LOADTEMPLATE, Nothing)
    End Sub

    ''' <summary>
    ''' Requires RequestManager and TargetURL to be set beforehand. Any exception, including one
    ''' from a missing request manager, is shown to the user and leaves _web unchanged.
    ''' </summary>
    Private Sub ConnectTarget()
        Try
            processStatusUpdater.OnProcessStatusUpdate(BlueprintConstants.CONNECT_TARGET)

            Me._web = Me._requestManager.Connect(Me._targetURL, "", Nothing)
        Catch ex As Exception
            MessageBox.Show(ex.Message, BlueprintConstants.ERR_TEXT_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both create-top-site radio buttons. The template panel is enabled only when no top
    ''' site is created, and is made visible only if the source and target templates differ.
    ''' </summary>
    Private Sub createTopSiteYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateTopSiteNo.CheckedChanged, createTopSiteYes.CheckedChanged
        If Me.CreateTopSiteNo.Checked Then
            Me.TemplatePanel.Enabled = True
            If Not String.Equals(Me._sourceWebTemplate, Me._targetWebTemplate, StringComparison.InvariantCultureIgnoreCase) Then
                Me.TemplatePanel.Visible = True
            End If
        Else
            Me.TemplatePanel.Enabled = False
        End If
    End Sub

End Class
End Namespace
