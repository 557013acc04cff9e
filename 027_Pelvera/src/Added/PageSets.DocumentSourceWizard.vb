' What the other version's navigator set PageSets/DocumentSourceWizard (ContactPageSet, ReportPageSet, SummaryPageSet,
' ModePageSet) names and no file holds, written from its calls and joined to its twin, the task wizard's navigators
' (TaskWizard2: MainTaskPage, ServerTaskPage, SimpleTaskPage, DynamicTaskPage), which add the same pages in the same
' places on a task (ImportModel.ContentSource) where the page sets add them on its wizard context:
' - PageSetBase = the navigators' base AppEnvironmentHost.IWizardPageNavigator (AddPage, Initialize, SetDirty; the
'   pages shown one at a time, Next/Back/Finish), with the set's context (IContextOwner.Owner) as the wizard its
'   ReportData pages ask for (GetWizard: GetContext, SetDirty; the source file's import, GetImportManager);
' - ContextPage / OptionsPage = the navigators' SettingsPage / ConfirmPage on the context's task; HeaderPage, PreviewPage,
'   TitlePage, SummaryPage, GridPage = IntroPage, DescriptionPage, DescriptionForm, DescriptionDialog, MoveFilesPage
'   (project aliases, 027 App.vbproj, the page sets' block);
' - MarkDirty(True) = the navigators' Dirty(True) (the page loads its values again when next shown; 017
'   Added/WizardPageBase.Dirty.vb);
' - DocumentWithMacro.GetVersion = the task's type (the twins hand the task page GetTaskType where the sets hand it
'   GetVersion, and DynamicTaskPage chooses its pages on the task type where ModePageSet chooses on GetVersion);
' - ActivityExport.ProjectSettings (the set that holds the connection DatabaseSettingsPage opens, as MainTaskPage holds
'   the web WebProfilePage opens: ActivityExport.IImportView.Web) and the hashed DatabaseConnection it holds.
Namespace PageSets

    ''' <summary>The owner of a page set's wizard context (the context its pages read and write).</summary>
    Public Interface IContextOwner
        Property Owner As SourceModels.WizardContext
    End Interface

    ''' <summary>
    ''' A navigator set of the import wizard: a subclass adds its pages in Initialize and marks the pages that read a
    ''' changed page's choices (SetDirty). Its pages ask it (GetWizard) for the set's context.
    ''' </summary>
    Public MustInherit Class PageSetBase
        Inherits AppEnvironmentHost.IWizardPageNavigator
        Implements SourceModels.ImportWizard

        Private _importManager As SourceModels.ImportManager

        ''' <summary>The page set's context (its IContextOwner.Owner).</summary>
        Public Function GetContext() As SourceModels.WizardContext Implements SourceModels.WizardHost.GetContext
            Dim owner As IContextOwner = TryCast(Me, IContextOwner)
            If owner Is Nothing Then Return Nothing
            Return owner.Owner
        End Function

        ''' <summary>The fill-in page reads its task through the wizard: the set's context.</summary>
        Public Overrides ReadOnly Property SelectedFillInfield As ApplicationHost.Document
            Get
                Return GetContext()
            End Get
        End Property

        ''' <summary>The import of the context's task (its metadata file and sheet).</summary>
        Public Function GetImportManager() As SourceModels.ImportManager Implements SourceModels.ImportWizard.GetImportManager
            If _importManager Is Nothing Then
                Dim context As SourceModels.WizardContext = GetContext()
                _importManager = New SourceModels.ImportManager(If(context Is Nothing, Nothing, context.Task))
            End If
            Return _importManager
        End Function

        ''' <summary>A page of the set changed (the page sets override the ReportData page's overload).</summary>
        Public Overrides Sub SetDirty(ByVal page As WizardFramework.WizardPageBase)
            Dim reportPage As ReportData.WizardPageBase = TryCast(page, ReportData.WizardPageBase)
            If reportPage IsNot Nothing Then
                SetDirty(reportPage)
            Else
                MyBase.SetDirty(page)
            End If
        End Sub

        Public Overridable Overloads Sub SetDirty(ByVal page As ReportData.WizardPageBase)
            MyBase.SetDirty(DirectCast(page, WizardFramework.WizardPageBase))
        End Sub

        Private Sub SetPageDirty(ByVal page As Object) Implements SourceModels.WizardHost.SetDirty
            SetDirty(DirectCast(page, WizardFramework.WizardPageBase))
        End Sub

    End Class

    ''' <summary>The task's settings page (the navigators' SettingsPage) on the context's task.</summary>
    Friend Class ContextPage
        Inherits App.Filters.SettingsPage

        Friend Sub New(ByVal context As SourceModels.WizardContext)
            MyBase.New(context.Task)
        End Sub
    End Class

    ''' <summary>The confirmation page (the navigators' ConfirmPage) on the context's task.</summary>
    Friend Class OptionsPage
        Inherits App.Filters.ConfirmPage

        Friend Sub New(ByVal context As SourceModels.WizardContext)
            MyBase.New(context.Task)
        End Sub
    End Class

End Namespace

Namespace SourceModels

    Partial Public Interface ImportWizard
        Inherits WizardHost
    End Interface

    Partial Public Class WizardContext

        ''' <summary>The wizard's mode: its task's type.</summary>
        Public Overrides Function GetVersion() As String
            If Task Is Nothing Then Return String.Empty
            Return Task.TaskType
        End Function

    End Class

End Namespace

Namespace ApplicationHost

    Partial Public Class DocumentWithMacro

        ''' <summary>The mode the document's wizard shows (a wizard context: its task's type).</summary>
        Public Overridable Function GetVersion() As String
            Return String.Empty
        End Function

    End Class

End Namespace

Namespace ActivityExport

    ''' <summary>A page set holding the connection its database page opened (as MainTaskPage holds the opened web).</summary>
    Partial Public Interface ProjectSettings
        Property Pending As DataConnections.DatabaseConnection
    End Interface

End Namespace
