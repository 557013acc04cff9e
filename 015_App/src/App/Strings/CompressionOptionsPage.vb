' A wizard step that shows and edits the packaging choices held in the compression settings of the
' task settings object passed in at construction. Load copies those settings into the radio
' buttons before the base load, and Save writes the radio states back before the base save.
' Toggling the package radio enables or disables the option panel and marks the page dirty. The
' navigation flags come from the navigator's previous and next view names.
Namespace App.Strings
Public Partial Class CompressionOptionsPage
    Inherits WizardViews.FormView
    Implements WizardViews.IWizardStep

    Private ReadOnly taskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings

    Friend Sub New(ByVal name As String, ByVal taskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings)
        MyBase.New(name)
        Me.taskSettings = taskSettings
        InitializeComponent()

        ' The panel starts disabled and is enabled only by Load or by checking the package radio.
        compressionPanel.Enabled = False

    End Sub

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardStep.SupportsBack
        Get
            ' An empty previous view name means this is the first step, so Back is not offered.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardStep.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardStep.SupportsFinish
        Get
            ' Finish is offered only when there is no next view, which is the exact opposite of
            ' SupportsNext.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardStep.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardStep.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub Load()

        If taskSettings.CompressionSettings.EnablePackaging Then
            compressionPanel.Enabled = True
            documentSetRadio.Checked = Not taskSettings.CompressionSettings.EnablePackaging
            packageRadio.Checked = taskSettings.CompressionSettings.EnablePackaging
            documentSetRadio.Checked = taskSettings.CompressionSettings.EnableDocumentSetPackaging
            fileVersionsRadio.Checked = taskSettings.CompressionSettings.EnableFileVersionPackaging
        Else
            documentSetRadio.Checked = Not taskSettings.CompressionSettings.EnablePackaging
        End If

        MyBase.Load()
    End Sub

    Public Overrides Sub Save()
        taskSettings.CompressionSettings.EnablePackaging = packageRadio.Checked
        taskSettings.CompressionSettings.EnableDocumentSetPackaging = documentSetRadio.Checked
        taskSettings.CompressionSettings.EnableFileVersionPackaging = fileVersionsRadio.Checked
        MyBase.Save()
    End Sub

    Private Sub packageRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles packageRadio.CheckedChanged
        ' The panel follows the package radio whether it is checked or cleared, and either change
        ' counts as an edit.
        compressionPanel.Enabled = packageRadio.Checked
        IsDirty = True
    End Sub

End Class
End Namespace
