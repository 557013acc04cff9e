' A wizard page that lets the user pick which document versions a bulk export includes, using four
' radio buttons tied to the version option held in the task settings. Load copies the stored
' option into the matching radio button and Save writes the checked button back. Both log any
' exception by message and carry on, and both always finish by calling the base implementation.
' The navigator's next and previous view names decide which buttons are enabled.
Namespace ExportWizard
Friend Class BulkExportVersionPage
    Implements Wizard.IWizardPage

    Private taskSettingsValue As Pelvera.XPlica.Exporting.Model.TaskSettings

    Private versionOption As Pelvera.XPlica.Exporting.Model.BulkExportVersionOption

    Friend Sub New(ByVal name As String, ByVal taskSetting As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(name)
        taskSettingsValue = taskSetting
        ' The option is read once here, and both Load and Save work on this same field.
        versionOption = taskSettingsValue.BulkExportVersion
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Indicates whether Cancel button should be enabled or disabled
    ''' </summary>
    Public ReadOnly Property SupportsCancel() As Boolean Implements Wizard.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether Finish button should be enabled or disabled
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements Wizard.IWizardPage.SupportsFinish
        Get
            ' Uses the same test as SupportsNext, inverted, so Finish is enabled exactly when Next
            ' is not, meaning on the last page.
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether Back button should be enabled or disabled
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements Wizard.IWizardPage.SupportsBack
        Get
            ' On the first page there is no previous view name, so Back is disabled.
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether Next button should be enabled or disabled
    ''' </summary>
    Public ReadOnly Property SupportsNext() As Boolean Implements Wizard.IWizardPage.SupportsNext
        Get
            Return (Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether validation should be done before going back to Previous view
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements Wizard.IWizardPage.ValidateOnBack
        Get
            ' Going back never validates the current selection.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Loads data
    ''' </summary>
    Public Overrides Sub Load() Implements Wizard.IWizardPage.Load
        Try
            ' An option value outside these four cases leaves every radio button as it was.
            Select Case versionOption.option
                Case Pelvera.XPlica.Exporting.Model.BulkExportVersionOption.BulkExportVersion.LastMajorAndMinor
                    Me.FirstVersionRadio.Checked = True
                Case Pelvera.XPlica.Exporting.Model.BulkExportVersionOption.BulkExportVersion.AllVersion
                    Me.SecondVersionRadio.Checked = True
                Case Pelvera.XPlica.Exporting.Model.BulkExportVersionOption.BulkExportVersion.LastMajor
                    Me.ThirdVersionRadio.Checked = True
                Case Pelvera.XPlica.Exporting.Model.BulkExportVersionOption.BulkExportVersion.CurrentVersion
                    Me.FourthVersionRadio.Checked = True
            End Select
        Catch ex As Exception
            ' The exception is only logged, so the page still opens.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetLoadLogClassName(), Strings2.GetLogSource(), ex.Message)
        Finally
            ' Runs whether or not the mapping above failed.
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Saves data
    ''' </summary>
    Public Overrides Sub Save() Implements Wizard.IWizardPage.Save
        Try
            ' The button-to-value mapping here must stay the inverse of the one in Load.
            If Me.FirstVersionRadio.Checked Then
                versionOption.option = Pelvera.XPlica.Exporting.Model.BulkExportVersionOption.BulkExportVersion.LastMajorAndMinor
            ElseIf Me.SecondVersionRadio.Checked Then
                versionOption.option = Pelvera.XPlica.Exporting.Model.BulkExportVersionOption.BulkExportVersion.AllVersion
            ElseIf Me.ThirdVersionRadio.Checked Then
                versionOption.option = Pelvera.XPlica.Exporting.Model.BulkExportVersionOption.BulkExportVersion.LastMajor
            Else
                ' This branch is reached whenever none of the first three buttons is checked,
                ' including when no button is checked at all, so CurrentVersion is the fallback.
                versionOption.option = Pelvera.XPlica.Exporting.Model.BulkExportVersionOption.BulkExportVersion.CurrentVersion
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetSaveLogClassName(), Strings2.GetSaveLogMethodName(), ex.Message)
        Finally
            ' Runs even when the save above threw and was logged.
            MyBase.Save()
        End Try
    End Sub
End Class
End Namespace
