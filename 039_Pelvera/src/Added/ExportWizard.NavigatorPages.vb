' Written: the four pages that the publish wizard's navigators create and that no file declares (App\ExportTasks
' ExportTaskView.CreateFormView and WebCopyAndBulkTaskViews.vb's WebCopyTaskView/BulkWebTaskView). No page of the first commit stands at
' their steps under another name (ExportWizard\CredentialsPage, which no navigator creates, edits the source and the
' destination sign-in at once, so it is not the site step WebCopySitePage alone; App\Export\Ui SiteCredentialPage and
' DestinationSitePage hand their sites to a ReferenceSelection.ExportWizardContext, which these navigators are not: they
' are IExportTaskHost; BatchFileStepPage is the batch file step, whose twin Wizards\Views\BatchFileView is a FormView read through
' ITaskContext). The navigators ask only the constructor of
' them (ViewName, SetDirty and the button flags come from WizardViews.WizardPageBase); their controls are in no file.
Imports Pelvera.XPlica.Exporting.Model

Namespace ExportWizard

    ''' <summary>The first page of the three navigators (ExportTaskView's key MigrateDestinationSelectForm).</summary>
    Public Class ExportViewDh
        Inherits WizardViews.WizardPageBase

        Private ReadOnly m_taskSettings As TaskSettings

        Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName)
            m_taskSettings = settings
        End Sub

    End Class

    ''' <summary>ExportTaskView's page under the key MigrateXPlicaSearchSettings (reset when the version or lookup page changes).</summary>
    Public Class ExportViewBmpzuz
        Inherits WizardViews.WizardPageBase

        Private ReadOnly m_taskSettings As TaskSettings

        Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName)
            m_taskSettings = settings
        End Sub

    End Class

    ''' <summary>The second page of the web copy and bulk navigators (WebCopyAndBulkTaskViews.vb).</summary>
    Public Class WebCopySitePage
        Inherits WizardViews.WizardPageBase

        Private ReadOnly m_taskSettings As TaskSettings

        Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName)
            m_taskSettings = settings
        End Sub

    End Class

    ''' <summary>The third page of the web copy and bulk navigators (WebCopyAndBulkTaskViews.vb).</summary>
    Public Class BatchFileStepPage
        Inherits WizardViews.WizardPageBase

        Private ReadOnly m_taskSettings As TaskSettings

        Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName)
            m_taskSettings = settings
        End Sub

    End Class

End Namespace
