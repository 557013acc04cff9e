' Lets the user choose domain, user and permission mapping templates for a task and writes the
' chosen names into the task's PermissionsMappingOptions. Load starts the LoadMappingText process
' on processStatusUpdater, whose ProcessStart handler refills the three combo boxes with a "none"
' entry at index 0 followed by the template files found under the config folder. Load then looks
' up the saved template names in those lists. Save turns index 0 or a "No" radio choice into an
' empty name. The template buttons reload the lists the same way and try to restore the previous
' selections. All of these methods share m_TaskSettings, which Load replaces with the navigator's
' settings.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.Importing.UI.Wizard
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.DMS
Imports Pelvera.Dockit.Importing
Imports System.IO
Imports Pelvera.Dockit.Importing.UI.Tasks
Imports Pelvera.Dockit.Importing.WebServices
Imports Pelvera.Dockit.Utility

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Friend Class MappingPage
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements IWizardViewTransition

#Region " Private Members "
    ''' <summary>
    ''' Settings read by Load and written by Save; first set from the constructor argument, then
    ''' replaced in Load by the navigator's Tasksettings.
    ''' </summary>
    Private m_TaskSettings As TaskSettings
    ''' <summary>
    ''' Declared WithEvents so that StartProcess calls reach processStatusUpdater_ProcessStart,
    ''' which fills the template lists.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    Private _mappingSettings As Pelvera.DocKIT.Controls.MappingSettings
    ''' <summary>
    ''' Decides which branch Save takes: update tasks write only the domain and user template names
    ''' and leave every permission option untouched.
    ''' </summary>
    Private _isUpdateTask As Boolean

#End Region

#Region " Properties "

    ''' <summary>
    ''' Returns true if not on the first page
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is offered whenever the navigator reports a previous view, so the first page
            ' returns False.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Always true since cancel is available on every page
    ''' </summary>
    Public ReadOnly Property SupportsCancel() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' If there isn't a next page supports the wrap-up button
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last page, and on any page when the wizard object is not
            ' new; Or evaluates both sides, so GetWizardObjectIsNewValue is always called.
            Return Navigator.NextViewName = String.Empty Or Not WizardContainer.GetWizardObjectIsNewValue(Me.ParentForm)
        End Get
    End Property

    ''' <summary>
    ''' If there are more pages supports the next button
    ''' </summary>
    Public ReadOnly Property SupportsNext() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    ''' <summary>
    ''' No validation when moving back
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property
#End Region


#Region " Methods "
    ''' <summary>
    ''' The permission panels are hidden for update tasks and for tasks whose TaskType starts with
    ''' RemediatePermissions; Save skips permission settings in both cases to match.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal taskSettings As TaskSettings, ByVal isUpdateTask As Boolean)
        MyBase.New(viewName)
        ' This call is required by the Windows Form Designer.

        m_TaskSettings = taskSettings
        InitializeComponent()
        _isUpdateTask = isUpdateTask
        If isUpdateTask Then
            PermissionHeaderPanel.Visible = False
            PermissionOptionPanel.Visible = False
            PermissionPanel.Visible = False
        End If
        ' DirectCast throws InvalidCastException if the settings object is not a TaskBase.
        If DirectCast(taskSettings, TaskBase).TaskType.StartsWith(TasksNames.RemediatePermissions) Then
            PermissionPanel.Visible = False
            PermissionHeaderPanel.Visible = False
            PermissionOptionPanel.Visible = False
        End If
    End Sub

    Public Overrides Sub Load()
        MyBase.Load()
        Try
            ' Redrawing is suspended while the combo boxes are refilled and reselected; the
            ' Finally block releases it with IntPtr.Zero even when an exception is thrown.
            GridView.LockWindowUpdate(Me.Handle)
            ' The navigator must implement IFilesystemImporttoLibrary; otherwise the cast throws,
            ' the error is logged below and the combo boxes keep whatever they held.
            m_TaskSettings = DirectCast(Navigator, IFilesystemImporttoLibrary).Tasksettings
            Dim oCharMapping As New CharacterMapping(False)
            Dim index As Integer
            ' Raises ProcessStart, which clears the three lists, refills them and resets each to
            ' index 0 before the saved names are looked up below.
            processStatusUpdater.StartProcess(Me, LoadMappingText, Nothing)
            ' An empty saved name means "none", which is index 0. A saved name that is no longer
            ' in the list also falls back to 0, for example "Corp" after its file was deleted
            ' gives -1 and then 0, but the Yes radio button stays checked.
            If m_TaskSettings.PermissionsMappingOptions.DomainTemplateName = "" Then
                index = 0
            Else
                YesToDomainOption.Checked = True
                index = cboDomainMapping.FindStringExact(m_TaskSettings.PermissionsMappingOptions.DomainTemplateName)
                ' If index is -1 then set it to default.
                If index = -1 Then index = 0
            End If
            cboDomainMapping.SelectedIndex = index
            If m_TaskSettings.PermissionsMappingOptions.UserTemplateName = "" Then
                index = 0
            Else
                YestoUser.Checked = True
                index = cboUserMapping.FindStringExact(m_TaskSettings.PermissionsMappingOptions.UserTemplateName)
                ' If index is -1 then set it to default.
                If index = -1 Then index = 0
            End If
            cboUserMapping.SelectedIndex = index
            ' Unlike domain and user, the permission Yes option follows the NTFS mapping option
            ' rather than whether a template name was saved; IIf returns an Object that is
            ' converted to Boolean here.
            YesToPermission.Checked = IIf(m_TaskSettings.PermissionsMappingOptions.NTFSPermissionsMappingOptions = NTFSMappingOptions.MapByNameWithDestSharePermissions, True, False)
            If m_TaskSettings.PermissionsMappingOptions.PermissionsTemplateName = "" Then
                index = 0
            Else
                index = cboPermissionMapping.FindStringExact(m_TaskSettings.PermissionsMappingOptions.PermissionsTemplateName)
                ' If index is -1 then set it to default.
                If index = -1 Then index = 0
            End If
            cboPermissionMapping.SelectedIndex = index
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.Error, ErrorConstants.MappingText, ex.Message)
        Finally
            GridView.LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub

    ''' <summary>
    ''' Adds no checks of its own; the result is whatever the base FormView validation returns.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If Not MyBase.Validate() Then
            Return False
        End If
        Return True
    End Function

    Public Overrides Sub Save()
        Dim index As Integer
        ' Update tasks store only the domain and user choices, matching the permission panels
        ' hidden in the constructor.
        If _isUpdateTask Then
            If YesToDomainOption.Checked Then
                index = cboDomainMapping.SelectedIndex
                ' Index 0 is the "none" entry added by ProcessStart, so it is saved as an empty
                ' name, which Load maps back to index 0. With items {none, A, B}, selecting index
                ' 2 saves "B".
                If index = 0 Then
                    m_TaskSettings.PermissionsMappingOptions.DomainTemplateName = ""
                Else
                    m_TaskSettings.PermissionsMappingOptions.DomainTemplateName = cboDomainMapping.Items(index)
                End If
            Else
                ' Choosing No always clears the name, whatever the disabled combo box still shows.
                m_TaskSettings.PermissionsMappingOptions.DomainTemplateName = ""
            End If
            If YestoUser.Checked Then
                index = cboUserMapping.SelectedIndex
                If index = 0 Then
                    m_TaskSettings.PermissionsMappingOptions.UserTemplateName = ""
                Else
                    m_TaskSettings.PermissionsMappingOptions.UserTemplateName = cboUserMapping.Items(index)
                End If
            Else
                m_TaskSettings.PermissionsMappingOptions.UserTemplateName = ""
            End If
        Else
            If YesToDomainOption.Checked Then
                index = cboDomainMapping.SelectedIndex
                If index = 0 Then
                    m_TaskSettings.PermissionsMappingOptions.DomainTemplateName = ""
                Else
                    m_TaskSettings.PermissionsMappingOptions.DomainTemplateName = cboDomainMapping.Items(index)
                End If
            Else
                m_TaskSettings.PermissionsMappingOptions.DomainTemplateName = ""
            End If
            If YestoUser.Checked Then
                index = cboUserMapping.SelectedIndex
                If index = 0 Then
                    m_TaskSettings.PermissionsMappingOptions.UserTemplateName = ""
                Else
                    m_TaskSettings.PermissionsMappingOptions.UserTemplateName = cboUserMapping.Items(index)
                End If
            Else
                m_TaskSettings.PermissionsMappingOptions.UserTemplateName = ""
            End If

            ' Remediate-permissions tasks hide the permission panel, so their permission template
            ' and NTFS options are left as loaded.
            If Not DirectCast(m_TaskSettings, TaskBase).TaskType.StartsWith(TasksNames.RemediatePermissions) Then
                index = cboPermissionMapping.SelectedIndex
                If index = 0 Then
                    m_TaskSettings.PermissionsMappingOptions.PermissionsTemplateName = ""
                Else
                    m_TaskSettings.PermissionsMappingOptions.PermissionsTemplateName = cboPermissionMapping.Items(index)
                End If

                If YesToPermission.Checked Then
                    ' Yes sets these three options together. No clears the template name and stops
                    ' the mapping; the assignment and share options stay as they were.
                    m_TaskSettings.PermissionsMappingOptions.NTFSPermissionsMappingOptions = NTFSMappingOptions.MapByNameWithDestSharePermissions
                    m_TaskSettings.PermissionsMappingOptions.AssignmentOption = AssignmentOption.DirectFromSource
                    m_TaskSettings.PermissionsMappingOptions.SharePermissionsOptions = SharePermissionsOptions.FromSource
                Else
                    m_TaskSettings.PermissionsMappingOptions.PermissionsTemplateName = ""
                    m_TaskSettings.PermissionsMappingOptions.NTFSPermissionsMappingOptions = NTFSMappingOptions.DoNoMigrateNTFSPermission
                End If
            End If
        End If
        ' The navigator is marked dirty after every save, even when nothing changed.
        MyBase.Save()
        Navigator.IsDirty = True
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As System.Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Dim processName As String = e.ProcessName
        ' Other process names raised through the same updater are ignored.
        If processName = LoadMappingText Then
            Dim domaindirectory, userdirectory, permissiondirectory As String
            Dim fiitem As FileInfo
            Try
                processStatusUpdater.OnProcessStatusUpdate(Resources.LoadingTemplate)
                processStatusUpdater.MarqueeStyle = True
                ' Each list is cleared and given the "none" entry first, so index 0 means "no
                ' template" in Load, Save and the radio handler.
                cboDomainMapping.Items.Clear()
                cboDomainMapping.Items.Add(ResourcesString.sNone)
                cboUserMapping.Items.Clear()
                cboUserMapping.Items.Add(ResourcesString.sNone)
                cboPermissionMapping.Items.Clear()
                cboPermissionMapping.Items.Add(ResourcesString.sNone)

                ' Templates are the files in the Domain, User and Permission subfolders of
                ' TaskManager.ConfigFolderPath. Every file is listed by its name without
                ' extension, whatever its extension. Two files that differ only by extension
                ' produce duplicate entries, and FindStringExact returns the first.
                domaindirectory = TaskManager.ConfigFolderPath + "\" + "Domain"
                userdirectory = TaskManager.ConfigFolderPath + "\" + "User"
                permissiondirectory = TaskManager.ConfigFolderPath + "\" + "Permission"
                Dim files() As String

                If Directory.Exists(domaindirectory) Then
                    files = Directory.GetFiles(domaindirectory)
                    If files.Length > 0 Then
                        For Each file As String In files
                            cboDomainMapping.Items.Add(Path.GetFileNameWithoutExtension(file))
                        Next
                    End If
                End If
                If Directory.Exists(userdirectory) Then
                    files = Directory.GetFiles(userdirectory)
                    If files.Length > 0 Then
                        For Each file As String In files
                            fiitem = New FileInfo(file)
                            cboUserMapping.Items.Add(Path.GetFileNameWithoutExtension(file))
                        Next
                    End If
                End If
                If Directory.Exists(permissiondirectory) Then
                    files = Directory.GetFiles(permissiondirectory)
                    If files.Length > 0 Then
                        For Each file As String In files
                            cboPermissionMapping.Items.Add(Path.GetFileNameWithoutExtension(file))
                        Next
                    End If
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.Error, ErrorConstants.MappingPageText, ex.Message)
            Finally
                ' Every list ends up on "none" even after an error. This is why callers restore
                ' the selections afterwards, and it also fires Mapping_SelectedIndexChanged, which
                ' sets IsDirty.
                cboDomainMapping.SelectedIndex = 0
                cboUserMapping.SelectedIndex = 0
                cboPermissionMapping.SelectedIndex = 0
                processStatusUpdater.MarqueeStyle = False
            End Try
        End If
    End Sub

    Private Sub OptionComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ClearAllErrors()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' One handler serves four buttons. The current texts are captured before the lists are
    ''' rebuilt, because the rebuild resets every selection to index 0.
    ''' </summary>
    Private Sub btnManageTemplates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnManageTemplates.Click, LoadDomainButton.Click, LoadUserButton.Click, LoadPermissionButton.Click
        'Handled a method by order to highlight the latest created template. Otherwise just the index changed event will suffice
        Dim selectedDomainTemplate As String = cboDomainMapping.Text
        Dim selectedUserTemplaye As String = cboUserMapping.Text
        Dim selectedPermissionTemplage As String = cboPermissionMapping.Text
        ' Stays 0 for btnManageTemplates, since only the three Load buttons are matched by name
        ' below.
        Dim templatetype = 0
        ' Buttons are told apart by control name, compared case-insensitively; DirectCast throws
        ' if the sender is not a Button.
        If String.Equals(DirectCast(sender, System.Windows.Forms.Button).Name, LoadDomainButton.Name, StringComparison.InvariantCultureIgnoreCase) Then
            templatetype = TemplateTypeEnumeration.Domain
        ElseIf String.Equals(DirectCast(sender, System.Windows.Forms.Button).Name, LoadUserButton.Name, StringComparison.InvariantCultureIgnoreCase) Then
            templatetype = TemplateTypeEnumeration.User
        ElseIf String.Equals(DirectCast(sender, System.Windows.Forms.Button).Name, LoadPermissionButton.Name, StringComparison.InvariantCultureIgnoreCase) Then
            templatetype = TemplateTypeEnumeration.Permission
        End If
        ' Opens the template manager for the chosen type, then reloads the lists so that added,
        ' renamed or removed template files show up.
        DirectCast(Me.ParentForm, WizardContainer).WizardBaseObject.TemplateMgr.Launch(TemplateModeEnumeration.ManageTemplates, templatetype, "")
        processStatusUpdater.StartProcess(Me, LoadMappingText, Nothing)
        ' FindStringExact returns ListBox.NoMatches (-1) when the template was removed, which
        ' clears the selection; the next line then falls back to "none" at index 0.
        cboDomainMapping.SelectedIndex = cboDomainMapping.FindStringExact(selectedDomainTemplate)
        If cboDomainMapping.SelectedIndex = ListBox.NoMatches Then cboDomainMapping.SelectedIndex = 0
        cboUserMapping.SelectedIndex = cboUserMapping.FindStringExact(selectedUserTemplaye)
        If cboUserMapping.SelectedIndex = ListBox.NoMatches Then cboUserMapping.SelectedIndex = 0
        cboPermissionMapping.SelectedIndex = cboPermissionMapping.FindStringExact(selectedPermissionTemplage)
        If cboPermissionMapping.SelectedIndex = ListBox.NoMatches Then cboPermissionMapping.SelectedIndex = 0
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Any selection change marks the page dirty, including the programmatic ones made by Load,
    ''' ProcessStart and the radio handler.
    ''' </summary>
    Private Sub Mapping_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDomainMapping.SelectedIndexChanged, cboUserMapping.SelectedIndexChanged, cboPermissionMapping.SelectedIndexChanged
        IsDirty = True
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for both the button that becomes checked and the one that becomes
    ''' unchecked, so each test pairs the sender with its Checked state and acts only on the newly
    ''' checked button. No resets the list to "none" and disables its panel; Yes re-enables the
    ''' panel.
    ''' </summary>
    Private Sub NoToDomainOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoToUser.CheckedChanged, YestoUser.CheckedChanged, NoToDomainOption.CheckedChanged, YesToDomainOption.CheckedChanged, NoToPermission.CheckedChanged, YesToPermission.CheckedChanged
        Try
            If sender Is YesToDomainOption And YesToDomainOption.Checked Then
                DomainPanel.Enabled = True
            End If
            If sender Is NoToDomainOption And NoToDomainOption.Checked Then
                ' The Count check avoids setting index 0 on a list that has not been filled yet,
                ' which would throw.
                If cboDomainMapping.Items.Count > 0 Then cboDomainMapping.SelectedIndex = 0
                DomainPanel.Enabled = False
            End If
            If sender Is NoToUser And NoToUser.Checked Then
                If cboUserMapping.Items.Count > 0 Then cboUserMapping.SelectedIndex = 0
                UserPanel.Enabled = False
            End If
            If sender Is YestoUser And YestoUser.Checked Then
                UserPanel.Enabled = True
            End If
            If sender Is NoToPermission And NoToPermission.Checked Then
                If cboPermissionMapping.Items.Count > 0 Then cboPermissionMapping.SelectedIndex = 0
                PermissionPanel.Enabled = False
            End If
            If sender Is YesToPermission And YesToPermission.Checked Then
                PermissionPanel.Enabled = True
            End If
            IsDirty = True
        Catch ex As Exception
        End Try
    End Sub

#Region " Error handling methods "

    ''' <summary>
    ''' Besides placing the error icon to the right of the control, this shows a modal warning box
    ''' titled with the text of the control's form.
    ''' </summary>
    Protected Sub SetError(ByVal control As Control, ByVal Message As String)
        Me.FormViewError.SetIconAlignment(control, ErrorIconAlignment.MiddleRight)
        Me.FormViewError.SetError(control, Message)
        MessageBox.Show(Message, control.FindForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    ''' <summary>
    ''' Setting an empty message removes the error icon from that control.
    ''' </summary>
    Protected Sub ClearError(ByVal control As Control)
        Me.FormViewError.SetError(control, String.Empty)
    End Sub

    Protected Function GetError(ByVal control As Control) As String
        Return Me.FormViewError.GetError(control)
    End Function

    ''' <summary>
    ''' Removes the error icons from all controls on this page's error provider at once.
    ''' </summary>
    Protected Sub ClearAllErrors()
        Me.FormViewError.Clear()
    End Sub

#End Region

#End Region

End Class
End Namespace
