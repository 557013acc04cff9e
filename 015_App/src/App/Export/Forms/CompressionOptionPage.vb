' Wizard page that edits the export task's packaging options. Load copies the shared task settings
' into the radio button and three checkboxes, and Save writes all four back. Validate rejects
' packaging when no sub-option is selected. Any option change clears the error display and marks
' the page dirty, and the radio button also enables or disables the sub-option panel.
Namespace App.Export.Forms
Partial Public Class CompressionOptionPage
    Inherits WizardViews.WizardPageBase
    Implements WizardViews.IView

    ''' <summary>
    ''' The settings object passed to the constructor; Load reads from it and Save writes to it.
    ''' </summary>
    Private taskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings

    Friend Sub New(ByVal ViewName As String, ByVal settings As Pelvera.SPListX.Exporting.Model.TaskSettings)
        MyBase.New(ViewName)

        taskSettings = settings
        InitializeComponent()

        ' The panel starts disabled and is enabled only by Load or by checking rbPackage.
        PanelCompressionOption.Enabled = False

    End Sub

#Region " IView Implementation "

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IView.SupportsBack
        Get
            ' An empty previous view name marks the first page, so Back is hidden there.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IView.SupportsFinish
        Get
            ' Finish is offered only on the last page, where no next view name exists.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IView.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IView.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub Load()

        ' When packaging is off, the checkboxes keep their designer state and only the panel is
        ' disabled.
        If taskSettings.CompressionSettings.EnablePackaging Then
            PanelCompressionOption.Enabled = True
            rbPackage.Checked = taskSettings.CompressionSettings.EnablePackaging
            chkDocumentSetPackaging.Checked = taskSettings.CompressionSettings.EnableDocumentSetPackaging
            chkFileVersionsCompression.Checked = taskSettings.CompressionSettings.EnableFileVersionPackaging
            chkAttachmentCompression.Checked = taskSettings.CompressionSettings.EnableAttachmentPackaging

        Else
            PanelCompressionOption.Enabled = False
        End If

        MyBase.Load()
    End Sub

    Public Overrides Sub Save()

        ' All four flags are written even when packaging is off, so the sub-option flags keep
        ' their checkbox values.
        taskSettings.CompressionSettings.EnablePackaging = rbPackage.Checked
        taskSettings.CompressionSettings.EnableDocumentSetPackaging = chkDocumentSetPackaging.Checked
        taskSettings.CompressionSettings.EnableFileVersionPackaging = chkFileVersionsCompression.Checked
        taskSettings.CompressionSettings.EnableAttachmentPackaging = chkAttachmentCompression.Checked

        MyBase.Save()
    End Sub

    Public Overrides Function Validate() As Boolean

        Dim valid As Boolean = True
        ' Example: packaging checked with all three boxes clear fails and flags rbPackage;
        ' checking any one box passes.
        If rbPackage.Checked Then
            If Not chkDocumentSetPackaging.Checked And Not chkFileVersionsCompression.Checked And _
            Not chkAttachmentCompression.Checked Then
                valid = False
                FormViewError.SetError(rbPackage, Resources.Messages.ExportCenterSettingImportError)
            End If
        End If
        Return valid
    End Function

#End Region

    Private Sub rbPackage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPackage.CheckedChanged
        ' The sub-options can be edited only while packaging is selected.
        PanelCompressionOption.Enabled = rbPackage.Checked
        IsDirty = True
    End Sub

    Private Sub OptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFileVersionsCompression.CheckedChanged, chkDocumentSetPackaging.CheckedChanged, chkAttachmentCompression.CheckedChanged, rbPackage.CheckedChanged
        ' Clearing here removes any Validate error as soon as the user changes an option.
        FormViewError.Clear()
        IsDirty = True
    End Sub
End Class
End Namespace
