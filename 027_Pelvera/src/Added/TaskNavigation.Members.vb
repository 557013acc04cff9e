' What the other version's task navigators (TaskNavigation/PublishResultRelId.vb: MainTaskNavigator, ReportTaskNavigator,
' SimpleTaskNavigator; TaskNavigation/ExtendedTaskNavigator.vb) name and no file holds, written from their calls and
' from what their pages (App/Scheduling) ask of them:
' - MappingWizard.IDeactivatable: the navigators' marker (no caller reads a member of it);
' - TaskSettings2.GetSourceOptions().SkipFileOptions(): the file options step is left out of an incremental task (as
'   the Wizard/Navigators wizards do: IncrementalMigrationDetails.PerformIncrementalMigration);
' - the navigator as its pages cast it: each App/Scheduling page names the holder of the task under another name
'   (TaskWizardNavigator, App2.TaskNavigator, SingleTask, ImportWizardNavigator, CopyToFolderWizard, App2.TaskWizardForm:
'   all ITaskSettingsHost), and the written pages FileImportView/ImportSourceView (Wizard/Navigators' ItemsSelectionPage
'   and BatchFilePage, App.vbproj) read it as 010's IFilesystemImporttoLibrary.
Imports System.Runtime.CompilerServices

Namespace MappingWizard

    Public Interface IDeactivatable
    End Interface

End Namespace

Namespace App2

    Partial Public Class TaskSettings2

        Public Function GetSourceOptions() As Pelvera.Dockit.Importing.Model.IncrementalMigrationDetails
            Return IncrementalMigrationDetails
        End Function

    End Class

End Namespace

Namespace TaskNavigation

    Friend Module SourceOptionsExtensions

        <Extension()>
        Public Function SkipFileOptions(ByVal options As Pelvera.Dockit.Importing.Model.IncrementalMigrationDetails) As Boolean
            Return options.PerformIncrementalMigration
        End Function

    End Module

    Partial Friend Class MainTaskNavigator
        Implements App2.TaskWizardNavigator, App2.TaskNavigator, App2.SingleTask, App2.ImportWizardNavigator,
            App2.CopyToFolderWizard, App2.TaskWizardForm, Pelvera.Dockit.Importing.Model.IFilesystemImporttoLibrary

        Private Property ImporterTask As Pelvera.Dockit.Importing.Model.TaskSettings Implements Pelvera.Dockit.Importing.Model.IFilesystemImporttoLibrary.Tasksettings
            Get
                Return Tasksettings
            End Get
            Set(ByVal value As Pelvera.Dockit.Importing.Model.TaskSettings)
                Tasksettings = CType(value, App2.TaskSettings2)
            End Set
        End Property
    End Class

    Partial Public Class ReportTaskNavigator
        Implements App2.TaskWizardNavigator, App2.TaskNavigator, App2.SingleTask, App2.ImportWizardNavigator,
            App2.CopyToFolderWizard, App2.TaskWizardForm, Pelvera.Dockit.Importing.Model.IFilesystemImporttoLibrary

        Private Property ImporterTask As Pelvera.Dockit.Importing.Model.TaskSettings Implements Pelvera.Dockit.Importing.Model.IFilesystemImporttoLibrary.Tasksettings
            Get
                Return Tasksettings
            End Get
            Set(ByVal value As Pelvera.Dockit.Importing.Model.TaskSettings)
                Tasksettings = CType(value, App2.TaskSettings2)
            End Set
        End Property
    End Class

    Partial Friend Class SimpleTaskNavigator
        Implements App2.TaskWizardNavigator, App2.TaskNavigator, App2.SingleTask, App2.ImportWizardNavigator,
            App2.CopyToFolderWizard, App2.TaskWizardForm, Pelvera.Dockit.Importing.Model.IFilesystemImporttoLibrary

        Private Property ImporterTask As Pelvera.Dockit.Importing.Model.TaskSettings Implements Pelvera.Dockit.Importing.Model.IFilesystemImporttoLibrary.Tasksettings
            Get
                Return Tasksettings
            End Get
            Set(ByVal value As Pelvera.Dockit.Importing.Model.TaskSettings)
                Tasksettings = CType(value, App2.TaskSettings2)
            End Set
        End Property
    End Class

    Partial Friend Class ExtendedTaskNavigator
        Implements App2.TaskWizardNavigator, App2.TaskNavigator, App2.SingleTask, App2.ImportWizardNavigator,
            App2.CopyToFolderWizard, App2.TaskWizardForm, Pelvera.Dockit.Importing.Model.IFilesystemImporttoLibrary

        Private Property ImporterTask As Pelvera.Dockit.Importing.Model.TaskSettings Implements Pelvera.Dockit.Importing.Model.IFilesystemImporttoLibrary.Tasksettings
            Get
                Return Tasksettings
            End Get
            Set(ByVal value As Pelvera.Dockit.Importing.Model.TaskSettings)
                Tasksettings = CType(value, App2.TaskSettings2)
            End Set
        End Property
    End Class

End Namespace
