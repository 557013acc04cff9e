' The help topic under the name 039's export template wizard page (ExportTemplateWizard TemplateSettingsPage) sets in
' its designer: the page's help string.
Namespace WizardViews

Partial Public Class WizardPageBase

    <System.ComponentModel.Browsable(False)>
    Public Property HelpTopic() As String
        Get
            Return HelpString
        End Get
        Set(ByVal value As String)
            HelpString = value
        End Set
    End Property

End Class

End Namespace
