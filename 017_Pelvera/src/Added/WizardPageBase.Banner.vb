' The banner setters under the names 039's publish wizard pages (ExportWizard MappingTemplatesPage,
' UI.Export.IncludeMetaData's SharePointColumnsPage) call on WizardViews's page base: its title and description.
Namespace WizardViews

Partial Public Class WizardPageBase

    Public Sub SetPageTitle(ByVal title As String)
        SetHeading(title)
    End Sub

    Public Sub SetPageDescription(ByVal description As String)
        Me.Description = description
    End Sub

End Class

End Namespace

