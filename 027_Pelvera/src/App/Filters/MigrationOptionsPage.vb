' A wizard page that moves import settings for versioning, checked-out files and error handling
' between the import configuration and its option controls. UpdateView copies the configuration
' held by m_Controller into the radio buttons and checkbox. Update copies the chosen options back
' into that configuration. Any change to an option control calls RefreshBindings(True).
Imports Pelvera.Windows.Application.UI
Imports System.Windows.Forms

Namespace App.Filters
Partial Friend Class MigrationOptionsPage
    Inherits WizardFramework.WizardPageBase

    ''' <summary>
    ''' The given source becomes m_Controller, which every later method reads and writes, so it must
    ''' not be Nothing.
    ''' </summary>
    Friend Sub New(ByVal Container As ImportModel.ContentSource)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_Controller = Container
    End Sub

    Public Overrides Sub UpdateView()

        MyBase.UpdateView()

        ' This DirectCast needs the source to be a ConfigurationSource, or it throws
        ' InvalidCastException. For a SHAREPOINT location, every UpdateView call resets
        ' ExistingFileSettings to IncrementVersion.
        If DirectCast(m_Controller, AppEnvironmentHost.ConfigurationSource).LocationType = Constants.SHAREPOINT Then
            m_Controller.ImportConfiguration.ExistingFileSettings = ImportModel.FileSettingsEnums.ExistingFileSettingsOptions.IncrementVersion
        End If

        ' Exactly one of the two version radio buttons is checked from the flag.
        If Me.m_Controller.ImportConfiguration.UpdateWithoutVersion = True Then
            Me.UpdateWithoutVersionOption.Checked = True
        Else
            Me.UpdateWithVersionOption.Checked = True
        End If

        ' For a value outside these three cases, no radio button is set here.
        Select Case Me.m_Controller.ImportConfiguration.CULeaveAsIs

            Case ImportModel.FileSettingsEnums.CheckedOutUserOptions.LeaveAsIs
                Me.CULeaveAsIsOption.Checked = True

            Case ImportModel.FileSettingsEnums.CheckedOutUserOptions.Overwrite
                Me.CUOverwriteOption.Checked = True

            Case ImportModel.FileSettingsEnums.CheckedOutUserOptions.CheckIn
                Me.CUCheckinOption.Checked = True

        End Select

        ' The mapping is inverted: when the property is True, the checkbox is unchecked.
        If Me.m_Controller.ImportConfiguration.MigrateWithErrorsOrWarningsWithLogging Then
            Me.MigrateWithErrorsOrWaningsCheckbox.Checked = False
        Else
            Me.MigrateWithErrorsOrWaningsCheckbox.Checked = True
        End If

        If DirectCast(m_Controller, AppEnvironmentHost.ConfigurationSource).TemplateName <> String.Empty Then
        End If

        ' Nothing in this code re-enables the two group boxes once a template exists in the
        ' database.
        If Me.m_Controller.TemplateExistsInDatabase() Then
            Me.VersioningGroupBox.Enabled = False
            Me.CurrentUserCheckedOutGroupBox.Enabled = False
        End If

        Me.RefreshBindings(True)
    End Sub

    Public Overrides Sub Update()

        MyBase.Update()

        ' The buttons are tested in a fixed order: leave as is, then overwrite, then check in. If
        ' none is checked, the value is CheckIn.
        If Me.CULeaveAsIsOption.Checked = True Then

            Me.m_Controller.ImportConfiguration.CULeaveAsIs = ImportModel.FileSettingsEnums.CheckedOutUserOptions.LeaveAsIs

        ElseIf Me.CUOverwriteOption.Checked = True Then

            Me.m_Controller.ImportConfiguration.CULeaveAsIs = ImportModel.FileSettingsEnums.CheckedOutUserOptions.Overwrite

        ElseIf Me.CUCheckinOption.Checked = True Then

            Me.m_Controller.ImportConfiguration.CULeaveAsIs = ImportModel.FileSettingsEnums.CheckedOutUserOptions.CheckIn

        Else

            '-- default
            Me.m_Controller.ImportConfiguration.CULeaveAsIs = ImportModel.FileSettingsEnums.CheckedOutUserOptions.CheckIn

        End If

        ' Anything but the with-version button, including neither button checked, stores True.
        If Me.UpdateWithVersionOption.Checked = True Then
            Me.m_Controller.ImportConfiguration.UpdateWithoutVersion = False

        Else
            Me.m_Controller.ImportConfiguration.UpdateWithoutVersion = True

        End If
        ' This inverts the same way as UpdateView. For example, True leaves the box unchecked, and
        ' Update stores True again.
        If Me.MigrateWithErrorsOrWaningsCheckbox.Checked = True Then
            Me.m_Controller.ImportConfiguration.MigrateWithErrorsOrWarningsWithLogging = False

        Else
            Me.m_Controller.ImportConfiguration.MigrateWithErrorsOrWarningsWithLogging = True

        End If

    End Sub

    ''' <summary>
    ''' One handler serves all five radio buttons.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles UpdateWithVersionOption.CheckedChanged, UpdateWithoutVersionOption.CheckedChanged, CUOverwriteOption.CheckedChanged, CUCheckinOption.CheckedChanged, CULeaveAsIsOption.CheckedChanged

        Me.RefreshBindings(True)

    End Sub

    Private Sub CUCheckinOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.RefreshBindings(True)
    End Sub

    Private Sub HelpProvider1_HelpRequested(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim BrowerDialog As MacroBuilderDialog = Nothing

    End Sub

    Private Sub MigrateWithErrorsOrWaningsCheckbox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MigrateWithErrorsOrWaningsCheckbox.CheckedChanged

        Me.RefreshBindings(True)
    End Sub
End Class
End Namespace
