' Shows and edits the export task's document-versioning choice as a set of radio buttons on a
' wizard page. Load selects the radio that matches the task's FileOptions.DocumentVersioning
' value, and Save writes the checked radio back into that same setting. Both log any exception and
' still call the base implementation.
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.Exporting.Utilities

Namespace ExportWizard
Friend Class VersioningPage
    Inherits WizardPageBase
    Implements IWizardPage

    Dim m_lookup As Pelvera.XPlica.Exporting.Model.LookupDataFile
    ''' <summary>
    ''' Shared task settings: Load reads FileOptions.DocumentVersioning from it and Save writes it
    ''' back.
    ''' </summary>
    Private m_task As TaskSettings

    ''' <summary>
    ''' The task and its Lookup are stored before InitializeComponent runs.
    ''' </summary>
    Friend Sub New(ByVal id As String, ByVal task As TaskSettings)
        MyBase.New(id)
        m_task = task
        m_lookup = m_task.Lookup
        InitializeComponent()
    End Sub

    Public ReadOnly Property SupportsCancel As Boolean Implements IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish As Boolean Implements IWizardPage.SupportsFinish
        Get
            ' Finish is offered only when the navigator reports no next view name, so it appears
            ' on the last page alone.
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property
    Public ReadOnly Property SupportsBack As Boolean Implements IWizardPage.SupportsBack
        Get
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext As Boolean Implements IWizardPage.SupportsNext
        Get
            Return (Navigator.NextViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Property ValidateOnBack As Boolean Implements IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property
    Public Overrides Sub Load()
        Try
            ' Each enum value checks one radio, e.g. KeepVersion checks NewVersionRadio; a value
            ' outside these four cases leaves the radios as the designer set them.
            Select Case m_task.FileOptions.DocumentVersioning
                Case FileOptions.DocumentVersioningOptions.KeepVersion
                    NewVersionRadio.Checked = True
                Case FileOptions.DocumentVersioningOptions.MinorMajorVersion
                    KeepBothRadio.Checked = True
                Case FileOptions.DocumentVersioningOptions.NoVersion
                    ReplaceVersionRadio.Checked = True
                Case FileOptions.DocumentVersioningOptions.ModifyExistingVersion
                    NoVersioningRadio.Checked = True
            End Select

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog("InitialPage", "Load", ex.Message)
        Finally
            ' Running the base Load in Finally means it happens even when reading the setting
            ' throws.
            MyBase.Load()
        End Try
    End Sub
    Public Overrides Sub Save()
        Try
            If NewVersionRadio.Checked Then

                m_task.FileOptions.DocumentVersioning = FileOptions.DocumentVersioningOptions.KeepVersion

            ElseIf KeepBothRadio.Checked Then

                m_task.FileOptions.DocumentVersioning = FileOptions.DocumentVersioningOptions.MinorMajorVersion

            ElseIf ReplaceVersionRadio.Checked Then

                m_task.FileOptions.DocumentVersioning = FileOptions.DocumentVersioningOptions.NoVersion

            Else

                m_task.FileOptions.DocumentVersioning = FileOptions.DocumentVersioningOptions.ModifyExistingVersion
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog("InitialPage", "Save", ex.Message)
        Finally
            MyBase.Save()

        End Try
    End Sub

    ''' <summary>
    ''' Any change among the three listed radios marks the page dirty.
    ''' </summary>
    Private Sub UpdateValues(ByVal sender As Object, ByVal e As EventArgs) Handles ReplaceVersionRadio.CheckedChanged, NewVersionRadio.CheckedChanged, KeepBothRadio.CheckedChanged
        IsDirty = True
    End Sub

End Class
End Namespace
