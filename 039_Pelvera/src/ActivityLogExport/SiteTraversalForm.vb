' A modal dialog where the caller presets, and later reads back, the site traversal option,
' whether to create a top site, whether to activate features and a site template name. The caller
' sets the public properties before showing the form. On Shown, LoadEventHandler copies them into
' the radio buttons, fills the template combo through the progress reporter's StatusChanged
' handler and preselects the default template. On OK, OKButtonClickEventHandler checks the
' template choice and writes the results back into the same fields, resetting DialogResult to keep
' the dialog open when input is missing.
Imports ExportWizard
Imports Pelvera.XPlica.Exporting.ProcessManagement

Namespace ActivityLogExport
Public Class SiteTraversalForm

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Sub New(ByVal Multiple_Site_Collection_Optimization As Boolean, ByVal source_site_collection_upgraded As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Multiple_Site_Collection_Optimization_enabled = Multiple_Site_Collection_Optimization

        ' The second argument seeds the create-top-site radios, because CreateTopSite reads and
        ' writes this same field.
        Source_Server_2007 = source_site_collection_upgraded

    End Sub

    'Stores the selected traversal option

    Private _modalTraversalOption As String = String.Empty

    Private _modalTemplateAdded As String = String.Empty

    Private Multiple_Site_Collection_Optimization_enabled As Boolean = True

    Private activate_source_features As Boolean = True

    Private Source_Server_2007 As Boolean = False

    Private _activateFeature As Boolean = False

    Private _modalTemplateDefault As String = String.Empty

    ''' <summary>
    ''' Starts empty and is replaced through TemplateNames; each name in it is added to the template
    ''' combo when the form is shown.
    ''' </summary>
    Private _availableTemplateNames As List(Of String) = New List(Of String)()

    Private _destVersion As Pelvera.SharePoint.Remoting.SPVersionFamily

    Private uiStructureMessage As StructureHandler = StructureHandler.Template

    Private _sourceStructMsg As StructureHandler = StructureHandler.Template

    ''' <summary>
    ''' Created with False; this form handles its StatusChanged event, and that handler is what adds
    ''' the template names to the combo.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProgressReporter = New ProgressReporter(False)

    Public Property SelectedTraversal() As String
        Get
            Return _modalTraversalOption
        End Get
        Set(ByVal value As String)
            _modalTraversalOption = value
        End Set
    End Property

    Public Property TopSiteTemplate() As String
        Get
            Return _modalTemplateDefault
        End Get
        Set(ByVal value As String)
            _modalTemplateDefault = value
        End Set
    End Property

    Public Property TemplateNames() As List(Of String)
        Get
            Return _availableTemplateNames
        End Get
        Set(ByVal value As List(Of String))
            _availableTemplateNames = value
        End Set
    End Property


    ''' <summary>
    ''' Backed by Source_Server_2007, so the constructor's second argument and this property share
    ''' one value, which OK overwrites from the Yes/No radios.
    ''' </summary>
    Public Property CreateTopSite() As Boolean
        Get
            Return Source_Server_2007
        End Get
        Set(ByVal value As Boolean)
            Source_Server_2007 = value
        End Set
    End Property

    Public Property ActivateFeature() As Boolean
        Get
            Return _activateFeature
        End Get
        Set(ByVal value As Boolean)
            _activateFeature = value
        End Set
    End Property

    Public Property VersionFamily() As Pelvera.SharePoint.Remoting.SPVersionFamily
        Get
            Return _destVersion
        End Get
        Set(ByVal value As Pelvera.SharePoint.Remoting.SPVersionFamily)
            _destVersion = value
        End Set
    End Property

    Private Sub LoadEventHandler(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' Only the two known option strings check a radio; any other value, including the empty
        ' default, leaves the traversal radios as designed.
        Select Case _modalTraversalOption
            Case Strings2.GetAllSitesTraversalOption()
                MigrateAllRadio.Checked = True
            Case Strings2.GetSiteCollectionTraversalOption()
                MigrateTopLevelRadio.Checked = True
        End Select
        If Source_Server_2007 Then
            CreateTopSiteYesButton.Checked = True
        Else
            CreateTopSiteNoButton.Checked = True
        End If

        If _activateFeature Then
            ActivateFeatureYesRadio.Checked = True
        Else
            ActivateFeatureNoRadio.Checked = True
        End If


        ' When VersionFamily holds a value other than Nothing, the enter-custom-name entry is
        ' added first, ahead of the template names added next.
        If Not _destVersion = Nothing Then
            SiteTemplateCombo.Items.Add(Strings2.GetEnterCustomName())
        End If

        ' The StatusChanged handler reacts to exactly this status string by adding every name from
        ' TemplateNames to the combo, and Refresh repaints the form before the default is looked
        ' up.
        processStatusUpdater.SetProcessStatus(Me, Strings2.GetPopulateTemplatesStatus(), Nothing)
        Me.Refresh()

        ' Check whether Default Template name Exist in Combo
        If Not _modalTemplateDefault = String.Empty Then

            Dim strValue As String = _modalTemplateDefault

            ' A saved custom name is stored as the display string, so it is mapped back to the
            ' combo's enter-custom-name entry before searching.
            If strValue = Strings2.GetCustomNameDisplay() Then

                strValue = Strings2.GetEnterCustomName()

            End If

            Dim intIndex As Int32 = 0

            ' FindStringExact returns -1 when no item matches, so an unknown default leaves the
            ' combo without a selection.
            intIndex = SiteTemplateCombo.FindStringExact(strValue)

            If intIndex >= 0 Then

                SiteTemplateCombo.SelectedIndex = intIndex

            End If

        End If

    End Sub

    ' Set the traversal option

    Private Sub OKButtonClickEventHandler(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' The all-sites case stores the string from GetAllSitesTraversalValue, while the other
        ' case stores the same option string that LoadEventHandler compares against.
        If MigrateAllRadio.Checked = True Then

            _modalTraversalOption = Strings2.GetAllSitesTraversalValue()

        Else

            _modalTraversalOption = Strings2.GetSiteCollectionTraversalOption()

        End If

        'Set the boolean variable to activate the source features

        If ActivateFeatureYesRadio.Checked Then

            _activateFeature = True

        Else

            _activateFeature = False

        End If


        If CreateTopSiteYesButton.Checked Then
            ' Set the createTopSite to true
            Source_Server_2007 = True

            If (Not (SiteTemplateCombo.SelectedItem Is Nothing)) OrElse (Not (SiteTemplateCombo.Text Is Nothing)) Then

                If Not String.Equals(SiteTemplateCombo.Text, String.Empty) Then

                    ' A picked list item takes priority over typed text; otherwise the free text
                    ' becomes the template name.
                    If (Not SiteTemplateCombo.SelectedItem Is Nothing) Then

                        _modalTemplateDefault = SiteTemplateCombo.SelectedItem.ToString()

                    Else

                        _modalTemplateDefault = SiteTemplateCombo.Text

                    End If
                    ' Any entry containing the custom-name marker, such as the enter-custom-name
                    ' item, is saved as the custom display string, which LoadEventHandler maps
                    ' back the next time the form is shown.
                    If _modalTemplateDefault.Contains(Strings2.GetCustomNameMarker()) Then
                        _modalTemplateDefault = Strings2.GetCustomNameDisplay()
                    End If

                Else

                    ' Setting DialogResult to None keeps the modal dialog open so the user can
                    ' enter a template, since creating a top site requires one.
                    Me.DialogResult = Windows.Forms.DialogResult.None

                    MessageBox.Show(Strings2.GetEnterTemplateMessage(), Strings2.GetErrorCaption(), MessageBoxButtons.OK)

                End If

            Else

                Me.DialogResult = Windows.Forms.DialogResult.None

                MessageBox.Show(Strings2.GetEnterTemplateMessage(), Strings2.GetErrorCaption(), MessageBoxButtons.OK)

            End If
        Else
            ' Answering No to creating a top site still records a template if one is given, using
            ' the same item-over-text rule.
            Source_Server_2007 = False

            If (Not (SiteTemplateCombo.SelectedItem Is Nothing)) OrElse (Not (SiteTemplateCombo.Text Is Nothing)) Then

                If Not String.Equals(SiteTemplateCombo.Text, String.Empty) Then

                    If (Not SiteTemplateCombo.SelectedItem Is Nothing) Then

                        _modalTemplateDefault = SiteTemplateCombo.SelectedItem.ToString()

                    Else

                        _modalTemplateDefault = SiteTemplateCombo.Text

                    End If
                    If _modalTemplateDefault.Contains(Strings2.GetCustomNameMarker()) Then

                        _modalTemplateDefault = Strings2.GetCustomNameDisplay()

                    End If

                ElseIf Not MigrateTopLevelRadio.Checked = True Then


                    ' Without a top site, an empty template is accepted only when the
                    ' site-collection radio is checked; with all sites the user is asked for one.
                    Me.DialogResult = Windows.Forms.DialogResult.None

                    MessageBox.Show(Strings2.GetEnterTemplateMessage(), Strings2.GetErrorCaption(), MessageBoxButtons.OK)

                End If
            Else
                If MigrateAllRadio.Checked = True Then
                    Dim resultTemplate As Windows.Forms.DialogResult

                    ' Yes means the user wants to supply a template, so the dialog stays open; No
                    ' closes it with OK and keeps the previous template value.
                    resultTemplate = MessageBox.Show(Strings2.GetEnterTemplateSubsitesMessage(), Strings2.GetErrorCaption(), MessageBoxButtons.YesNo)

                    If resultTemplate = Windows.Forms.DialogResult.Yes Then

                        Me.DialogResult = Windows.Forms.DialogResult.None

                    Else

                        Me.DialogResult = Windows.Forms.DialogResult.OK

                    End If
                Else
                    ' With site-collection traversal and no top site, the template is cleared.
                    _modalTemplateDefault = ""
                End If

            End If

        End If

    End Sub

    Private Sub processStatusUpdater_StatusChanged(ByVal sender As Object, ByVal e As StatusEventArgs) Handles processStatusUpdater.StatusChanged
        Dim tempName As String
        Dim MessageOfState As String = e.GetStateString

        ' Other status strings are ignored, so the combo is filled only in response to the
        ' populate-templates status.
        If MessageOfState = Strings2.GetPopulateTemplatesStatus() Then

            For Each tempName In _availableTemplateNames

                SiteTemplateCombo.Items.Add(tempName)

            Next

        End If

    End Sub

    Private Sub SelectedIndexChangedEventhandler(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteTemplateCombo.SelectedIndexChanged

        If (Not SiteTemplateCombo.SelectedItem Is Nothing) AndAlso SiteTemplateCombo.SelectedItem.ToString() = Strings2.GetEnterCustomName() Then

            ' Shows the hint for 3000 ms, placed 30 pixels to the right of the combo's left edge,
            ' only when the custom-name entry is selected.
            TemplateToolTip.Show(Strings2.GetToolTipMessage(), Me, SiteTemplateCombo.Location.X + 30, SiteTemplateCombo.Location.Y, 3000)
            ' The label gets the same text in both branches, so only the tooltip depends on the
            ' selection.
            TemplateLabel.Text = Strings2.GetTemplateLabelText()

        Else

            TemplateLabel.Text = Strings2.GetTemplateLabelText()

        End If

    End Sub

End Class
End Namespace
