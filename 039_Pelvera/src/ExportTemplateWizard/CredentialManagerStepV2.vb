Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Contracts
Imports Logging

Namespace ExportTemplateWizard
    ''' <summary>
    ''' This wizard page holds the sign-in choice for the source and destination sites. It reads the
    ''' choice from the task settings on Load and writes it back on Save, and named-account
    ''' passwords go to the credential store.
    ''' </summary>
    Friend Class CredentialManagerStepV2
        Inherits WizardViews.WizardPageBase
        Implements WizardViews.IWizardView

        Friend Sub New(ByVal fwkctx As String, ByVal taskstngs As Pelvera.XPlica.Exporting.Model.TaskSettings)
            MyBase.New(fwkctx)
            ' This must be assigned before Load runs, because Load reads both sites from it.
            Me.taskSettings = taskstngs
            InitializeComponent()
        End Sub

#Region " Member variables "

        ''' <summary>
        ''' This initial value is replaced in Load by the provider from the task settings.
        ''' </summary>
        Private sourceProvider As StsProvider = StsProvider.Sts0
        Private destinationProvider As StsProvider = StsProvider.Sts0

        Private sourceStoredFlag As Boolean

        Private destinationStoredFlag As Boolean


#End Region

#Region " Overriden members"

        ' Specifies if this view should support "Back" action.
        Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardView.SupportsBack
            Get
                Return Navigator.PreviousViewName <> String.Empty
            End Get
        End Property

        'Specifies if this view should support "Cancel" action.
        Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardView.SupportsCancel
            Get
                Return True
            End Get
        End Property

        'Specifies if this view should support "Finish" action.
        Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardView.SupportsFinish
            Get
                'Finish should be enabled after this view, if there are no views
                'following this view.
                Return Navigator.NextViewName = String.Empty
            End Get
        End Property

        'Specifies if this view should support "Next" action.
        Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardView.SupportsNext
            Get
                Return Navigator.NextViewName <> String.Empty
            End Get
        End Property

        'Specifies if "SaveChanges" method must be called when the "Back" button is
        'clicked.
        Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardView.ValidateOnBack
            Get
                Return False
            End Get
        End Property

        'This method is called when this view is loaded. It initializes the UI
        'elements with values from the task settings and calls the base
        'implementation at the end.
        Public Overrides Sub Load()
            Try
                ' This is paired with the call passing IntPtr.Zero in Finally, so the trust is
                ' withdrawn even when loading throws.
                ComInterop.TrustCurrentApplication(Me.Handle)

                Me.SourceUserComboBox.Text = System.Environment.UserDomainName & ReportStrings.dja() & System.Environment.UserName
                Me.DestinationUserComboBox.Text = System.Environment.UserDomainName & ReportStrings.dja() & System.Environment.UserName

                sourceProvider = taskSettings.SourceSite.Provider
                destinationProvider = taskSettings.DestinationSite.Provider


                ' The lists must be filled before SelectComboItem runs below, because
                ' FindStringExact only searches the current items.
                LoadCredentialNames()

                ' Checking the provider option raises its CheckedChanged handler, which disables
                ' the source user and password controls.
                If sourceProvider = StsProvider.Sts1 Then
                    SourceProviderOption.Checked = True
                    Me.SourceUserComboBox.Text = System.Environment.UserDomainName & ReportStrings.dja() & System.Environment.UserName

                Else
                    SourceProviderOption.Checked = False
                    If taskSettings.SourceSite.UseCurrentlyLoggedOnUser Then
                        Me.SourceUserComboBox.Text = System.Environment.UserDomainName & ReportStrings.dja() & System.Environment.UserName
                        ' The dnr() text stands in for a password that is not shown. Save
                        ' recognises it and does not store it.
                        SourcePasswordBox.Text = ReportStrings.dnr()
                        SourcePasswordBox.Tag = ReportStrings.dns()
                        SourceUseUserContextOption.Checked = True
                    Else

                        ' Both inner branches use the named-account option. They differ only in
                        ' whether the stored password is stood in for by the marker.
                        SourceUseUserContextOption.Checked = True
                        If CredentialStore.IsStored(taskSettings.SourceSite.UserContextName) Then
                            SelectComboItem(Me.SourceUserComboBox, _
                                       taskSettings.SourceSite.UserContextName)
                            SourcePasswordBox.Text = ReportStrings.dnr()
                            SourcePasswordBox.Tag = ReportStrings.dns()
                        Else
                            ' The name is not in the store, so it is shown as free text with no
                            ' marker. Save will then store whatever password the user types.
                            Me.SourceUserComboBox.Text = taskSettings.SourceSite.UserContextName
                            Me.SourcePasswordBox.Focus()

                        End If



                    End If
                End If


                ' The destination is set up the same way as the source, against DestinationSite.
                If destinationProvider = StsProvider.Sts1 Then
                    DestinationProviderOption.Checked = True
                    Me.DestinationUserComboBox.Text = System.Environment.UserDomainName & ReportStrings.dja() & System.Environment.UserName

                Else
                    DestinationProviderOption.Checked = False
                    If taskSettings.DestinationSite.UseCurrentlyLoggedOnUser Then
                        Me.DestinationUserComboBox.Text = System.Environment.UserDomainName & ReportStrings.dja() & System.Environment.UserName
                        DestinationPasswordBox.Text = ReportStrings.dnr()
                        DestinationPasswordBox.Tag = ReportStrings.dns()
                        DestinationUseUserContextOption.Checked = True

                    Else
                        ' This matches the source branch: the stored name is selected with the
                        ' marker, and an unknown name is shown as free text.
                        DestinationUseUserContextOption.Checked = True
                        If CredentialStore.IsStored(taskSettings.DestinationSite.UserContextName) Then
                            SelectComboItem(Me.DestinationUserComboBox, _
                                       taskSettings.DestinationSite.UserContextName)
                            DestinationPasswordBox.Text = ReportStrings.dnr()
                            DestinationPasswordBox.Tag = ReportStrings.dns()
                        Else
                            Me.DestinationUserComboBox.Text = taskSettings.DestinationSite.UserContextName
                            Me.DestinationPasswordBox.Focus()

                        End If

                    End If
                End If

            Catch ex As Exception
                ' The error is logged and loading continues in Finally, so the page is still
                ' shown.
                LogService.Instance.WriteToLog(ReportStrings.gcj(), ReportStrings.dzl(), ex.Message)
            Finally


                'Untrust the current application after configuration.
                ComInterop.TrustCurrentApplication(IntPtr.Zero)
                MyBase.Load()

                ' This is set after the base load, so the page counts as changed even when the
                ' user edits nothing. Setting the texts above has already raised the TextChanged
                ' handlers.
                IsDirty = True
            End Try
        End Sub

        'This method is called when the "save changes" action is invoked. This 
        'method should be used to save the changes that user does in this view. 
        'Always call base implementation of this method from within overriden method.
        Public Overrides Sub Save()
            Try

                Dim username As String
                Dim pwd As String

                username = SourceUserComboBox.Text.Trim

                pwd = SourcePasswordBox.Text
                ' The provider option takes precedence. If neither option is checked, nothing is
                ' written for this site.
                If SourceProviderOption.Checked Then
                    taskSettings.SourceSite.Provider = StsProvider.Sts1
                    taskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                    ' Under the provider option the stored name is always the current domain and
                    ' user, whatever the list shows.
                    taskSettings.SourceSite.UserContextName = System.Environment.UserDomainName & ReportStrings.dja() & System.Environment.UserName
                    taskSettings.SourceSite.SaveCredential = False
                    ' This copies the page's flag field, which is False unless set elsewhere in
                    ' the class.
                    taskSettings.SourceSite.StoredFlag = sourceStoredFlag
                ElseIf SourceUseUserContextOption.Checked Then
                    taskSettings.SourceSite.Provider = StsProvider.Sts0
                    taskSettings.SourceSite.StoredFlag = False
                    ' Current-account sign-in is only inferred when the name equals the domain and
                    ' user name joined by dja(), ignoring case, and the password box still holds
                    ' the dnr() marker. Typing any password turns even the current user's name
                    ' into a named account that is written to the credential store.
                    If String.Equals(SourceUserComboBox.Text, System.Environment.UserDomainName & ReportStrings.dja() & System.Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(ReportStrings.dnr(), SourcePasswordBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then

                        taskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                        taskSettings.SourceSite.UserContextName = System.Environment.UserDomainName & ReportStrings.dja() & System.Environment.UserName
                        taskSettings.SourceSite.SaveCredential = False
                    Else
                        taskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                        taskSettings.SourceSite.UserContextName = SourceUserComboBox.Text
                        username = SourceUserComboBox.Text
                        pwd = SourcePasswordBox.Text
                        ' A password equal to the dnr() marker is never written, so the password
                        ' already in the store for this name is kept. Otherwise Update or Add is
                        ' chosen by whether the name is already stored.
                        If String.Compare(ReportStrings.dnr(), pwd, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                            If CredentialStore.IsStored(username) Then

                                CredentialStore.Update(username, pwd)
                            Else
                                CredentialStore.Add(username, pwd)
                            End If
                        End If

                        taskSettings.SourceSite.SaveCredential = True
                        ' The lists are reloaded so a newly added name appears in both lists.
                        LoadCredentialNames()
                    End If

                End If


                ' The same variables are reused for the destination, so source values do not leak
                ' into it.
                username = DestinationUserComboBox.Text
                pwd = DestinationPasswordBox.Text

                If DestinationProviderOption.Checked Then
                    taskSettings.DestinationSite.Provider = StsProvider.Sts1
                    taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
                    taskSettings.DestinationSite.UserContextName = System.Environment.UserDomainName & ReportStrings.dja() & System.Environment.UserName
                    taskSettings.DestinationSite.SaveCredential = False
                    taskSettings.DestinationSite.StoredFlag = destinationStoredFlag
                ElseIf DestinationUseUserContextOption.Checked Then
                    taskSettings.DestinationSite.Provider = StsProvider.Sts0
                    taskSettings.DestinationSite.StoredFlag = False
                    ' Same rule as for the source: a matching name with the marker means current
                    ' account, and anything else is saved as a named account.
                    If String.Equals(DestinationUserComboBox.Text, System.Environment.UserDomainName & ReportStrings.dja() & System.Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(ReportStrings.dnr(), DestinationPasswordBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = True
                        taskSettings.DestinationSite.UserContextName = System.Environment.UserDomainName & ReportStrings.dja() & System.Environment.UserName
                        taskSettings.DestinationSite.SaveCredential = False
                    Else
                        taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
                        taskSettings.DestinationSite.UserContextName = DestinationUserComboBox.Text
                        username = DestinationUserComboBox.Text
                        pwd = DestinationPasswordBox.Text
                        ' The marker is never stored, so an unchanged password box leaves the
                        ' stored destination password as it was.
                        If String.Compare(ReportStrings.dnr(), pwd, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                            If CredentialStore.IsStored(username) Then

                                CredentialStore.Update(username, pwd)
                            Else
                                CredentialStore.Add(username, pwd)
                            End If
                        End If

                        taskSettings.DestinationSite.SaveCredential = True
                        LoadCredentialNames()

                    End If
                End If

            Catch ex As Exception
                ' Any settings written before the failure stay in place, and MyBase.Save in
                ' Finally still runs.
                LogService.Instance.WriteToLog(ReportStrings.gcj(), ReportStrings.dzj(), ex.Message)
            Finally
                ' The base Save always runs, as the base class requires, even after an exception.
                MyBase.Save()
            End Try
        End Sub

        'This method is called when user presses the Next/Finish button in the Wizard
        'Form. Any validations on data entered in this view can be implemented here.
        Public Overrides Function Validate() As Boolean

            Dim username As String
            Dim pwd As String

            ' In this method pwd holds the trimmed destination user name, not a password.
            username = Me.SourceUserComboBox.Text.Trim
            pwd = Me.DestinationUserComboBox.Text.Trim

            Try
                ' Checks apply only to the named-account option. A site using the provider option
                ' is never checked here.
                If SourceUseUserContextOption.Checked Then
                    If String.IsNullOrEmpty(username) Then
                        ShowMessage(Me.SourceUserComboBox, ReportStrings.err(), LogService.Instance.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If

                    ' Names that start or end with the dja() separator used between domain and
                    ' user, or with ecd(), are rejected. Or evaluates every test, so all four
                    ' checks always run.
                    If username.Trim.StartsWith(ReportStrings.dja()) Or username.Trim.EndsWith(ReportStrings.dja()) Or username.Trim.StartsWith(ReportStrings.ecd()) Or username.Trim.EndsWith(ReportStrings.ecd()) Then
                        ShowMessage(Me.SourceUserComboBox, ReportStrings.fny(), LogService.Instance.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If

                If DestinationUseUserContextOption.Checked Then
                    If String.IsNullOrEmpty(pwd) Then
                        ShowMessage(Me.DestinationUserComboBox, ReportStrings.err(), LogService.Instance.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If

                    ' The destination name gets the same start and end checks as the source name.
                    If pwd.Trim.StartsWith(ReportStrings.dja()) Or pwd.Trim.EndsWith(ReportStrings.dja()) Or pwd.Trim.StartsWith(ReportStrings.ecd()) Or pwd.Trim.EndsWith(ReportStrings.ecd()) Then
                        ShowMessage(Me.DestinationUserComboBox, ReportStrings.fny(), LogService.Instance.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If
            Catch ex As Exception
                ' An exception during the checks is logged, and the page still validates.
                LogService.Instance.WriteToLog(ReportStrings.gcj(), ReportStrings.eku(), ex.Message)
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Handles the TextChanged event of the SourcePasswordBox control.
        ''' </summary>
        ''' <param name="sender">The sender.</param>
        ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub SourcePasswordBox_TextChanged(ByVal sender As System.Object, _
              ByVal e As System.EventArgs) _
              Handles SourcePasswordBox.TextChanged
            NotifySettingsChanged()
            IsDirty = True
        End Sub

        ''' <summary>
        ''' Handles the TextChanged event of the DestinationPasswordBox control.
        ''' </summary>
        ''' <param name="sender">The sender.</param>
        ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub DestinationPasswordBox_TextChanged(ByVal sender As System.Object, _
              ByVal e As System.EventArgs) _
              Handles DestinationPasswordBox.TextChanged
            NotifySettingsChanged()
            IsDirty = True
        End Sub

        ''' <summary>
        ''' Handles the KeyPress event of the SourceUserComboBox control.
        ''' </summary>
        ''' <param name="sender">The sender.</param>
        ''' <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub SourceUserComboBox_KeyPress(ByVal sender As System.Object, _
                ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                Handles SourceUserComboBox.KeyPress
            NotifySettingsChanged()
            ' Typing a new name clears the password so the marker cannot carry over to a different
            ' account. Clearing the text also raises TextChanged, which notifies again.
            SourcePasswordBox.Text = ""
            IsDirty = True
        End Sub
        ''' <summary>
        ''' Handles the SelectedIndexChanged event of the SourceUserComboBox control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub SourceUserComboBox_SelectedIndexChanged(ByVal sender As System.Object, _
               ByVal e As System.EventArgs) _
               Handles SourceUserComboBox.SelectedIndexChanged

            ' Only a stored name gets the marker. Picking an unstored name leaves the password box
            ' as it is.
            If CredentialStore.IsStored(SourceUserComboBox.Text) Then
                SelectComboItem(Me.SourceUserComboBox, SourceUserComboBox.Text)
                SourcePasswordBox.Text = ReportStrings.dnr()
                SourcePasswordBox.Tag = ReportStrings.dns()
            End If
            NotifySettingsChanged()
            IsDirty = True


        End Sub

        ''' <summary>
        ''' Handles the SelectionChangeCommitted event of the SourceUserComboBox control.
        ''' </summary>
        ''' <param name="sender">The sender.</param>
        ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub SourceUserComboBox_SelectionChangeCommitted(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) _
                                                  Handles SourceUserComboBox.SelectionChangeCommitted
            IsDirty = True
            ' The password is cleared whenever the user commits a pick from the list.
            SourcePasswordBox.Text = ""
            NotifySettingsChanged()
        End Sub



        ''' <summary>
        ''' Handles the KeyPress event of the DestinationUserComboBox control.
        ''' </summary>
        ''' <param name="sender">The sender.</param>
        ''' <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub DestinationUserComboBox_KeyPress(ByVal sender As System.Object, _
               ByVal e As System.Windows.Forms.KeyPressEventArgs) _
               Handles DestinationUserComboBox.KeyPress
            NotifySettingsChanged()
            DestinationPasswordBox.Text = ""
            IsDirty = True
        End Sub
        ''' <summary>
        ''' Handles the SelectedIndexChanged event of the DestinationUserComboBox control.
        ''' </summary>
        ''' <param name="sender">The sender.</param>
        ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub DestinationUserComboBox_SelectedIndexChanged(ByVal sender As System.Object, _
              ByVal e As System.EventArgs) _
              Handles DestinationUserComboBox.SelectedIndexChanged
            ' Only a stored name gets the marker. An unstored destination name leaves the password
            ' box unchanged.
            If CredentialStore.IsStored(DestinationUserComboBox.Text) Then
                SelectComboItem(Me.DestinationUserComboBox, DestinationUserComboBox.Text)
                DestinationPasswordBox.Text = ReportStrings.dnr()
                DestinationPasswordBox.Tag = ReportStrings.dns()
            End If
            NotifySettingsChanged()
            IsDirty = True


        End Sub

        ''' <summary>
        ''' Handles the SelectionChangeCommitted event of the DestinationUserComboBox control.
        ''' </summary>
        ''' <param name="sender">The sender.</param>
        ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub DestinationUserComboBox_SelectionChangeCommitted(ByVal sender As System.Object, _
                                               ByVal e As System.EventArgs) _
                                               Handles DestinationUserComboBox.SelectionChangeCommitted
            IsDirty = True
            ' The password is cleared whenever the user commits a destination pick.
            DestinationPasswordBox.Text = ""
            NotifySettingsChanged()
        End Sub

        ''' <summary>
        ''' Handles the Click event of the browse buttons.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub BrowseButton_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles SourceBrowseButton.Click, DestinationBrowseButton.Click

            Dim frm As New CollectRequests.SiteBrowserDialog
            frm.ShowDialog(Me)
            ' The lists are reloaded after the dialog closes, whatever it returned.
            LoadCredentialNames()
            IsDirty = True

        End Sub
        ''' <summary>
        ''' Fills both user name lists with the stored credential names.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LoadCredentialNames()
            ' Both lists are cleared first so repeated loads do not duplicate names. Both get the
            ' same names from GetNames(False).
            SourceUserComboBox.Items.Clear()
            Me.SourceUserComboBox.Items.AddRange(CredentialStore.GetNames(False))
            DestinationUserComboBox.Items.Clear()
            Me.DestinationUserComboBox.Items.AddRange(CredentialStore.GetNames(False))

        End Sub
        ''' <summary>
        ''' Selects the item that exactly matches the given value.
        ''' </summary>
        ''' <param name="objCombo">The combo box.</param>
        ''' <param name="strValue">The value to select.</param>
        ''' <remarks></remarks>
        Private Sub SelectComboItem(ByVal objCombo As ComboBox, _
              ByVal strValue As String)
            Try
                Dim lastIndex As Integer

                ' FindStringExact ignores case and returns -1 when nothing matches. Setting
                ' SelectedIndex to -1 clears the selection.
                lastIndex = objCombo.FindStringExact(strValue)
                ' When the list is empty, the selection is left untouched.
                If objCombo.Items.Count > 0 Then
                    objCombo.SelectedIndex = lastIndex
                End If
            Catch exp As Exception
                LogService.Instance.WriteToLog(ReportStrings.erq(), ReportStrings.dnu(), exp.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Opens the first configuration file.
        ''' </summary>
        ''' <param name="Sender">The sender.</param>
        ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub ConfigFileLink_Click(Sender As Object, e As EventArgs)
            ' The config folder path and fnt() are joined directly, so fnt() must supply any
            ' separator. The result is passed as the argument to the program named by fns().
            System.Diagnostics.Process.Start(ReportStrings.fns(), _
                                        CredentialHelper.GetConfigFolderPath() & ReportStrings.fnt())
        End Sub

        ''' <summary>
        ''' Opens the second configuration file.
        ''' </summary>
        ''' <param name="Sender">The sender.</param>
        ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub SettingsFileLink_Click(Sender As Object, e As EventArgs)
            ' This uses the same path rule as the first file, with gcd() as the file part.
            System.Diagnostics.Process.Start(ReportStrings.fns(), _
                                            CredentialHelper.GetConfigFolderPath() & ReportStrings.gcd())
        End Sub
        ''' <summary>
        ''' Handles the CheckedChanged event of the SourceProviderOption control.
        ''' </summary>
        ''' <param name="Sender">The sender.</param>
        ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub SourceProviderOption_CheckedChanged(Sender As Object, e As EventArgs) Handles SourceProviderOption.CheckedChanged
            ' Only the source controls are disabled here. The UseUserContext option's handler
            ' enables them again.
            sourceProvider = StsProvider.Sts1
            SetCredentialControlsEnabled(True, False)
        End Sub
        ''' <summary>
        ''' Handles the CheckedChanged event of the DestinationProviderOption control.
        ''' </summary>
        ''' <param name="Sender">The sender.</param>
        ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub DestinationProviderOption_CheckedChanged(Sender As Object, e As EventArgs) Handles DestinationProviderOption.CheckedChanged
            ' The destination user and password controls are disabled.
            ' DestinationUseUserContextOption's handler enables them again.
            destinationProvider = StsProvider.Sts1
            SetCredentialControlsEnabled(False, False)
        End Sub

        ''' <summary>
        ''' Enables or disables the credential controls of the source or destination.
        ''' </summary>
        ''' <param name="isSource">if set to <c>true</c> the source controls are changed.</param>
        ''' <param name="blnStatus">if set to <c>true</c> the controls are enabled.</param>
        ''' <remarks></remarks>
        Private Sub SetCredentialControlsEnabled(isSource As Boolean, blnStatus As Boolean)
            If isSource Then
                ' Disabling the panel also disables the user list and browse button it contains.
                SourceUserPanel.Enabled = blnStatus
                SourceUserLabel.Enabled = blnStatus
                SourcePasswordLabel.Enabled = blnStatus
                SourcePasswordBox.Enabled = blnStatus
            Else
                DestinationUserPanel.Enabled = blnStatus
                DestinationUserLabel.Enabled = blnStatus
                DestinationPasswordLabel.Enabled = blnStatus
                DestinationPasswordBox.Enabled = blnStatus
            End If
        End Sub

        ''' <summary>
        ''' Handles the CheckedChanged event of the SourceUseUserContextOption control.
        ''' </summary>
        ''' <param name="Sender">The sender.</param>
        ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub SourceUseUserContextOption_CheckedChanged(Sender As Object, e As EventArgs) Handles SourceUseUserContextOption.CheckedChanged
            ' Choosing the named-account option re-enables the source user and password controls.
            SetCredentialControlsEnabled(True, True)
        End Sub

        ''' <summary>
        ''' Handles the CheckedChanged event of the DestinationUseUserContextOption control.
        ''' </summary>
        ''' <param name="Sender">The sender.</param>
        ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        ''' <remarks></remarks>
        Private Sub DestinationUseUserContextOption_CheckedChanged(Sender As Object, e As EventArgs) Handles DestinationUseUserContextOption.CheckedChanged
            ' Choosing the named-account option re-enables the destination user and password
            ' controls.
            SetCredentialControlsEnabled(False, True)
        End Sub


#End Region

#Region " Member variables "

        Private taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings


#End Region
    End Class

End Namespace
