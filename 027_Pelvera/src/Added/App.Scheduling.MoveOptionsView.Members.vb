' What the other version's move page (App/Scheduling/MoveOptionsView: move the source files after the copy/import) calls
' and no file holds, joined as its built twin PostMigrationSettingsPage reads the same settings of 010's model:
' - CopyToFolderWizard: the navigator as the page casts it, the holder of the task's settings (ITaskSettingsHost);
' - TaskSettings2.CopytoFolderTaskSettings: the task's move settings (010's SourceMoveItem): MoveFileOptions =
'   MoveOption, TargetDirectory = TargetLocation, DeleteTheFileAlreadyExists = DeleteExistingFile;
'   DeleteTheSourceFileAfterMove, which the page reads and writes back unchanged, is kept with the task's settings;
' - MoveSettings.MoveOptions: 010's move option values under the page's names (DontMove = none; LeaveFileIfExists =
'   the first move option, the twin's default);
' - GridHelper.DisplayProgressDialog = the painting lock (the twin locks the page there);
' - AppPaths.DefaultTargetLocation (010) and WizardForm.IsTaskCreation (017).
Namespace App2

    Public Interface CopyToFolderWizard
        Inherits ITaskSettingsHost
    End Interface

    Public NotInheritable Class MoveSettings
        Private Sub New()
        End Sub

        Public Enum MoveOptions
            DontMove = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.None
            LeaveFileIfExists = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.MoveAllFiles
            ' MoveFilesPage's default: the same first move option.
            Create_New_Folder = Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions.MoveAllFiles
        End Enum
    End Class

    Partial Public Class TaskSettings2

        Private _deleteTheSourceFileAfterMove As Boolean

        Public ReadOnly Property CopytoFolderTaskSettings As CopyToFolderSettingsView
            Get
                Return New CopyToFolderSettingsView(Me)
            End Get
        End Property

        Friend Property DeleteTheSourceFileAfterMove As Boolean
            Get
                Return _deleteTheSourceFileAfterMove
            End Get
            Set(value As Boolean)
                _deleteTheSourceFileAfterMove = value
            End Set
        End Property

    End Class

    Public Class CopyToFolderSettingsView
        Private ReadOnly _task As TaskSettings2

        Public Sub New(ByVal task As TaskSettings2)
            _task = task
        End Sub

        Public Property MoveFileOptions As MoveSettings.MoveOptions
            Get
                Return CType(_task.SourceMoveItem.MoveOption, MoveSettings.MoveOptions)
            End Get
            Set(value As MoveSettings.MoveOptions)
                _task.SourceMoveItem.MoveOption = CType(value, Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions)
            End Set
        End Property

        Public Property TargetDirectory As String
            Get
                Return _task.SourceMoveItem.TargetLocation
            End Get
            Set(value As String)
                _task.SourceMoveItem.TargetLocation = value
            End Set
        End Property

        Public Property DeleteTheFileAlreadyExists As Boolean
            Get
                Return _task.SourceMoveItem.DeleteExistingFile
            End Get
            Set(value As Boolean)
                _task.SourceMoveItem.DeleteExistingFile = value
            End Set
        End Property

        Public Property DeleteTheSourceFileAfterMove As Boolean
            Get
                Return _task.DeleteTheSourceFileAfterMove
            End Get
            Set(value As Boolean)
                _task.DeleteTheSourceFileAfterMove = value
            End Set
        End Property
    End Class

End Namespace

Namespace Contracts

    Partial Public NotInheritable Class GridHelper
        ''' <summary>Locks painting of a window while the page loads; IntPtr.Zero ends the lock (020's GridView: no user32 off Windows).</summary>
        Public Shared Sub DisplayProgressDialog(ByVal handle As IntPtr)
            Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Sub
    End Class

End Namespace
