' Shows SharePoint export options as check boxes and radio buttons, and copies them to and from
' the TaskSettings object the page was built with. Load reads the web page, web part, workflow and
' alert settings into the controls. Save writes the controls back into the same object in the
' reverse mapping. Both methods log and swallow any exception and call the base Load or Save from
' a Finally block. The wizard properties offer Back, Next and Finish from the navigator's view
' names, and three CheckedChanged handlers keep each option panel enabled only while its check box
' is checked.
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.Exporting

Namespace ExportWizard
''' <summary>
''' Implements the SharePointOptionsPage.
''' </summary>
''' <remarks></remarks>
Partial Friend Class SharePointOptionsPage
    Implements WizardViews.IWizardPage

    ''' <summary>
    ''' Holds the task settings.
    ''' </summary>
    ''' <remarks></remarks>
    Private Settings As TaskSettings
    ''' <summary>
    ''' Initializes a new instance of the <see cref="SharePointOptionsPage"/> class.
    ''' </summary>
    ''' <param name="fieldName">Name of the field.</param>
    ''' <param name="Setting">The settings.</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal fieldName As String, ByVal Setting As TaskSettings)
        ' The field name goes to the base constructor. Load and Save both read and write through
        ' the stored settings, and both return early when it is Nothing.
        MyBase.New(fieldName)
        Settings = Setting
        'Initialize the page.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Load contents of the screen.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Load()
        Try
            ' The page's window handle is registered as active for the whole of Load. The Finally
            ' block resets it to IntPtr.Zero, so it is cleared even on the early return or after
            ' an exception.
            AppHost.GridHelper.SetActiveHandle(Handle)
            'Check if settings is nothing return from the method.
            If Settings Is Nothing Then Return
            ' Web page options are inverted: a check box is checked when its option is DoNothing
            ' and cleared for any other value. This matches Save, which writes DoNothing for
            ' checked and Add for unchecked.
            If Settings.WebPageOption.MasterPageOption = WebPageOptions.MasterPageOptions.DoNothing Then
                MasterPageCheck.Checked = True
            Else
                MasterPageCheck.Checked = False
            End If
            If Settings.WebPageOption.ThemeOption = WebPageOptions.ThemeOptions.DoNothing Then
                ThemeCheck.Checked = True
            Else
                ThemeCheck.Checked = False
            End If
            If Settings.WebPageOption.HomePageOption = WebPageOptions.HomePageOptions.DoNothing Then
                HomePageCheck.Checked = True
            Else
                HomePageCheck.Checked = False
            End If
            ' The four sub-option boxes and the existing-web-part radios are read only when the
            ' overall web part option is DoNothing. Any other value clears every box and selects
            ' Skip, which Save maps back to Override.
            If Settings.Webparts.option = WebParts.WebpartOptions.DoNothing Then
                WebPartsCheck.Checked = True
                If Settings.Webparts.landingPage = WebParts.WebpartOptions.DoNothing Then
                    LandingPageCheck.Checked = True
                Else
                    LandingPageCheck.Checked = False
                End If
                If Settings.Webparts.listViewWebparts = WebParts.WebpartOptions.DoNothing Then
                    ListViewWebpartsCheck.Checked = True
                Else
                    ListViewWebpartsCheck.Checked = False
                End If
                If Settings.Webparts.formWebparts = WebParts.WebpartOptions.DoNothing Then
                    FormWebpartsCheck.Checked = True
                Else
                    FormWebpartsCheck.Checked = False
                End If
                If Settings.Webparts.pageWebparts = WebParts.WebpartOptions.DoNothing Then
                    PageWebpartsCheck.Checked = True
                Else
                    PageWebpartsCheck.Checked = False
                End If
                ' This mirrors Save: DoNothing selects Keep, Update selects Replace, and any other
                ' value, such as Override, selects Skip.
                Select Case Settings.Webparts.webPartAction
                    Case WebParts.ExistingWebpartSettings.DoNothing
                        KeepWebpartsRadio.Checked = True
                    Case WebParts.ExistingWebpartSettings.Update
                        ReplaceWebpartsRadio.Checked = True
                    Case Else
                        SkipWebpartsRadio.Checked = True
                End Select
            Else
                WebPartsCheck.Checked = False
                LandingPageCheck.Checked = False
                ListViewWebpartsCheck.Checked = False
                FormWebpartsCheck.Checked = False
                PageWebpartsCheck.Checked = False
                SkipWebpartsRadio.Checked = True
            End If

            ' WorkflowsPanel.Enabled is set here as well as in the handler because CheckedChanged
            ' fires only when Checked actually changes. A WorkflowOption that is neither Do nor
            ' DoNothing leaves every workflow control untouched.
            If Settings.SharePointContentOptions.WorkflowOption = SPContentOptions.WorkflowSettings.Do Then
                WorkflowsCheck.Checked = True
                WorkflowsPanel.Enabled = True
                ' A WorkflowType outside these three values selects no radio, and Save then leaves
                ' WorkflowType unchanged.
                If Settings.SharePointContentOptions.WorkflowType = SPContentOptions.WorkflowTypes.SharePoint2007 Then
                    WorkflowTypeFirstRadio.Checked = True
                ElseIf Settings.SharePointContentOptions.WorkflowType = SPContentOptions.WorkflowTypes.SharePoint2010 Then
                    WorkflowTypeSecondRadio.Checked = True
                ElseIf Settings.SharePointContentOptions.WorkflowType = SPContentOptions.WorkflowTypes.DoNothing Then
                    WorkflowTypeThirdRadio.Checked = True
                End If
                ' Update selects Keep, and every other value selects Replace, which Save writes as
                ' Copy.
                If Settings.SharePointContentOptions.ExistingWorkflows = SPContentOptions.WorkflowsConflict.Update Then
                    KeepWorkflowsRadio.Checked = True
                Else
                    ReplaceWorkflowsRadio.Checked = True
                End If
            ElseIf Settings.SharePointContentOptions.WorkflowOption = SPContentOptions.WorkflowSettings.DoNothing Then
                WorkflowsCheck.Checked = False
                WorkflowsPanel.Enabled = False
            End If

            ' The conflict mapping is Update to Keep, Copy to Replace and anything else to Skip,
            ' the inverse of Save. AlertsPanel is not set here; it follows the check box only
            ' through its CheckedChanged handler.
            If Settings.SharePointContentOptions.AlertOption = SPContentOptions.AlertOptions.Do Then
                ExportAlertsCheck.Checked = True
                If Settings.SharePointContentOptions.ExistingAlerts = SPContentOptions.AlertsConflict.Update Then
                    AlertsKeepRadio.Checked = True
                ElseIf Settings.SharePointContentOptions.ExistingAlerts = SPContentOptions.AlertsConflict.Copy Then
                    AlertsReplaceRadio.Checked = True
                Else
                    AlertsSkipRadio.Checked = True
                End If
            Else
                ' The alert radios keep whatever state they had when alerts are off.
                ExportAlertsCheck.Checked = False
            End If

        Catch ex As Exception
            'Exception is handled and logged.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.ªλ(), Strings2.GetLogSource(), ex.Message)
        Finally
            ' MyBase.Load runs after the handle is cleared on every path, including when Settings
            ' is Nothing or an exception was logged.
            AppHost.GridHelper.SetActiveHandle(IntPtr.Zero)
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Save the settings.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Save()
        'Check if settings is nothing return from the method.
        Try
            ' Nothing is written when Settings is Nothing, but Finally still calls MyBase.Save. An
            ' exception part way through is only logged, so fields written before it keep their
            ' new values.
            If Settings Is Nothing Then Return
            'check if checkbox is checked.
            If MasterPageCheck.Checked Then
                Settings.WebPageOption.MasterPageOption = WebPageOptions.MasterPageOptions.DoNothing
            Else
                Settings.WebPageOption.MasterPageOption = WebPageOptions.MasterPageOptions.Add
            End If
            'check if checkbox is checked.
            If ThemeCheck.Checked Then
                Settings.WebPageOption.ThemeOption = WebPageOptions.ThemeOptions.DoNothing
            Else
                Settings.WebPageOption.ThemeOption = WebPageOptions.ThemeOptions.Add
            End If
            'check if checkbox is checked.
            If HomePageCheck.Checked Then
                Settings.WebPageOption.HomePageOption = WebPageOptions.HomePageOptions.DoNothing
            Else
                Settings.WebPageOption.HomePageOption = WebPageOptions.HomePageOptions.Add
            End If
            ' Each checked sub-option becomes DoNothing and each cleared one becomes Add. The
            ' radios map Keep to DoNothing, Replace to Update, and Skip or no selection to
            ' Override.
            If WebPartsCheck.Checked Then
                Settings.Webparts.option = WebParts.WebpartOptions.DoNothing
                If LandingPageCheck.Checked Then
                    Settings.Webparts.landingPage = WebParts.WebpartOptions.DoNothing
                Else
                    Settings.Webparts.landingPage = WebParts.WebpartOptions.Add
                End If
                If FormWebpartsCheck.Checked Then
                    Settings.Webparts.formWebparts = WebParts.WebpartOptions.DoNothing
                Else
                    Settings.Webparts.formWebparts = WebParts.WebpartOptions.Add
                End If
                If PageWebpartsCheck.Checked Then
                    Settings.Webparts.pageWebparts = WebParts.WebpartOptions.DoNothing
                Else
                    Settings.Webparts.pageWebparts = WebParts.WebpartOptions.Add
                End If
                If ListViewWebpartsCheck.Checked Then
                    Settings.Webparts.listViewWebparts = WebParts.WebpartOptions.DoNothing
                Else
                    Settings.Webparts.listViewWebparts = WebParts.WebpartOptions.Add
                End If

                If KeepWebpartsRadio.Checked Then
                    Settings.Webparts.webPartAction = WebParts.ExistingWebpartSettings.DoNothing
                ElseIf ReplaceWebpartsRadio.Checked Then
                    Settings.Webparts.webPartAction = WebParts.ExistingWebpartSettings.Update
                Else
                    Settings.Webparts.webPartAction = WebParts.ExistingWebpartSettings.Override
                End If
            Else
                ' With web parts cleared, every web part option resets to Add and the action to
                ' Override, whatever the disabled sub-controls show. Load turns this back into all
                ' boxes cleared with Skip selected.
                Settings.Webparts.option = WebParts.WebpartOptions.Add
                Settings.Webparts.landingPage = WebParts.WebpartOptions.Add
                Settings.Webparts.formWebparts = WebParts.WebpartOptions.Add
                Settings.Webparts.pageWebparts = WebParts.WebpartOptions.Add
                Settings.Webparts.listViewWebparts = WebParts.WebpartOptions.Add
                Settings.Webparts.webPartAction = WebParts.ExistingWebpartSettings.Override
            End If


            ' The three type radios map to SharePoint2007, SharePoint2010 and DoNothing; with none
            ' selected, WorkflowType keeps its previous value. Keep writes Update and anything
            ' else writes Copy.
            If WorkflowsCheck.Checked Then
                Settings.SharePointContentOptions.WorkflowOption = SPContentOptions.WorkflowSettings.Do
                If WorkflowTypeFirstRadio.Checked Then
                    Settings.SharePointContentOptions.WorkflowType = SPContentOptions.WorkflowTypes.SharePoint2007
                ElseIf WorkflowTypeSecondRadio.Checked Then
                    Settings.SharePointContentOptions.WorkflowType = SPContentOptions.WorkflowTypes.SharePoint2010
                ElseIf WorkflowTypeThirdRadio.Checked Then
                    Settings.SharePointContentOptions.WorkflowType = SPContentOptions.WorkflowTypes.DoNothing
                End If
                If KeepWorkflowsRadio.Checked Then
                    Settings.SharePointContentOptions.ExistingWorkflows = SPContentOptions.WorkflowsConflict.Update
                Else
                    Settings.SharePointContentOptions.ExistingWorkflows = SPContentOptions.WorkflowsConflict.Copy
                End If
            Else
                ' Clearing workflows resets all three workflow settings. A later Load then clears
                ' the box and disables the panel, leaving the type and conflict radios as they
                ' were.
                Settings.SharePointContentOptions.WorkflowType = SPContentOptions.WorkflowTypes.DoNothing
                Settings.SharePointContentOptions.WorkflowOption = SPContentOptions.WorkflowSettings.DoNothing
                Settings.SharePointContentOptions.ExistingWorkflows = SPContentOptions.WorkflowsConflict.Update
            End If

            ' Keep writes Update, Replace writes Copy, and Skip or no selection writes Override.
            If ExportAlertsCheck.Checked Then
                Settings.SharePointContentOptions.AlertOption = SPContentOptions.AlertOptions.Do
                If AlertsKeepRadio.Checked Then
                    Settings.SharePointContentOptions.ExistingAlerts = SPContentOptions.AlertsConflict.Update
                ElseIf AlertsReplaceRadio.Checked Then
                    Settings.SharePointContentOptions.ExistingAlerts = SPContentOptions.AlertsConflict.Copy
                Else
                    Settings.SharePointContentOptions.ExistingAlerts = SPContentOptions.AlertsConflict.Override
                End If
            Else
                ' ExistingAlerts falls back to Update while alerts are off. Load does not read it
                ' in that case, because it only clears the check box.
                Settings.SharePointContentOptions.AlertOption = SPContentOptions.AlertOptions.DoNothing
                Settings.SharePointContentOptions.ExistingAlerts = SPContentOptions.AlertsConflict.Update
            End If
        Catch ex As Exception
            'Exception is handled and logged.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.ªλ(), Strings2.ehz(), ex.Message)
        Finally
            ' MyBase.Save runs on every path, including the early return and a logged exception.
            MyBase.Save()
        End Try
    End Sub

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPage.SupportsBack
        Get
            ' Back is offered whenever the navigator has a previous view name.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
        Get
            ' Finish and Next are exclusive: Finish is offered only when NextViewName is empty,
            ' and Next whenever it is not.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPage.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Returns False, so moving back from this page asks for no validation.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Each handler ties a panel's Enabled state to its check box. The event fires only when
    ''' Checked changes, which is why Load also sets WorkflowsPanel itself.
    ''' </summary>
    Private Sub ExportAlertsCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportAlertsCheck.CheckedChanged
        AlertsPanel.Enabled = ExportAlertsCheck.Checked
    End Sub

    ''' <summary>
    ''' WebPartsPanel is enabled only while web parts are checked. Load never sets this panel
    ''' directly, so it depends on this event firing.
    ''' </summary>
    Private Sub WebPartsCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebPartsCheck.CheckedChanged
        WebPartsPanel.Enabled = WebPartsCheck.Checked
    End Sub

    Private Sub WorkflowsCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WorkflowsCheck.CheckedChanged
        WorkflowsPanel.Enabled = WorkflowsCheck.Checked
    End Sub
End Class
End Namespace
