' What the other version's re-import items page (App/Scheduling/MoveFilesPage: the items of a re-import and the move of
' the source files after it) calls and no file holds, joined as its built twins read the same settings of 010's model:
' ReimportFilterPage/ReImportFilter (the items grid) and PostMigrationSettingsPage (the move options):
' - TaskSettings2.ProduceListItems(): the task's re-import items (010's ReimportItems: ItemsTable = ReimportTable,
'   ChangeCheckValue = Update);
' - TaskSettings2.DocumentLibrarySettings(): the task's move settings (010's SourceMoveItem: MoveOptions = MoveOption,
'   TargetLocation, WaitForAllDependent = CreateTimeStampFolder, which the twin reads from the same check box);
' - IsReImport = IsTaskReimport, ITaskSettings.GetTaskFilePath = the task's settings folder, GetAppUserName = the task's
'   SharePoint user; MoveSettings.MoveOptions.Create_New_Folder = the first move option (the page's default, as the
'   twin's); AppPaths.GetDefaultMoveFolder = the backup folder (the twin's fallback);
' - ClientDeploymentTaskSettings: the navigator as the page casts it (holder of the task's settings and of the wizard's
'   application environment, 020's ITaskWizard); the page's GetUIBuilder (its navigator) and AllowToSort;
' - the SharedControls page base's SetPageTitle/SetPageDescription (as ReportData's page base has them).
Namespace App.Scheduling

    Public Interface ClientDeploymentTaskSettings
        Inherits App2.ITaskSettingsHost
        Function GetApplicationEnvironment() As DocumentTools.ITaskWizard
    End Interface

    Partial Class MoveFilesPage
        ''' <summary>The wizard that shows the page (its navigator).</summary>
        Private Function GetUIBuilder() As ClientDeploymentTaskSettings
            Return CType(Navigator, ClientDeploymentTaskSettings)
        End Function

        ''' <summary>Lets the user sort the items grid by its columns (or not).</summary>
        Private Sub AllowToSort(ByVal allow As Boolean)
            For Each column As DataGridViewColumn In ItemsDataGridView.Columns
                column.SortMode = If(allow, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
            Next
        End Sub
    End Class

End Namespace

Namespace SharedControls

    Partial Public Class WizardPageBase
        ''' <summary>The page's banner title (ViewTitle).</summary>
        Protected Sub SetPageTitle(ByVal title As String)
            ViewTitle = title
        End Sub

        ''' <summary>The page's banner description (PageDescription).</summary>
        Protected Sub SetPageDescription(ByVal description As String)
            PageDescription = description
        End Sub
    End Class

End Namespace

Namespace Contracts

    Partial Public Interface ITaskSettings
        Function GetTaskFilePath() As String
        Function GetAppUserName() As String
    End Interface

End Namespace

Namespace App2

    Partial Public Class TaskSettings2

        Public Function ProduceListItems() As ReimportListItems
            Return New ReimportListItems(ReimportItems)
        End Function

        Public Function DocumentLibrarySettings() As DocumentLibraryMoveSettings
            Return New DocumentLibraryMoveSettings(SourceMoveItem)
        End Function

        Public Function IsReImport() As Boolean
            Return IsTaskReimport
        End Function

        Public Function GetTaskFilePath() As String Implements Contracts.ITaskSettings.GetTaskFilePath
            Return TaskSettingsFolderPath
        End Function

        Public Function GetAppUserName() As String Implements Contracts.ITaskSettings.GetAppUserName
            Return Site.DomainUserName
        End Function

    End Class

    Public Class ReimportListItems
        Private ReadOnly _items As Pelvera.Dockit.Importing.Model.ItemsToReimport

        Public Sub New(ByVal items As Pelvera.Dockit.Importing.Model.ItemsToReimport)
            _items = items
        End Sub

        Public Function ItemsTable() As DataTable
            Return _items.ReimportTable
        End Function

        Public Sub ChangeCheckValue(ByVal include As Boolean, ByVal sourceIndex As String, ByVal destination As String, ByVal source As String)
            _items.Update(include, sourceIndex, destination, source)
        End Sub
    End Class

    Public Class DocumentLibraryMoveSettings
        Private ReadOnly _move As Pelvera.Dockit.Importing.Model.SourceMoveItem

        Public Sub New(ByVal move As Pelvera.Dockit.Importing.Model.SourceMoveItem)
            _move = move
        End Sub

        Public Function GetMoveOptions() As MoveSettings.MoveOptions
            Return CType(_move.MoveOption, MoveSettings.MoveOptions)
        End Function

        Public Sub SetMoveOptions(ByVal value As MoveSettings.MoveOptions)
            _move.MoveOption = CType(value, Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions)
        End Sub

        Public Function GetTargetLocation() As String
            Return _move.TargetLocation
        End Function

        Public Sub SetTargetLocation(ByVal value As String)
            _move.TargetLocation = value
        End Sub

        Public Function GetWaitForAllDependent() As Boolean
            Return _move.CreateTimeStampFolder
        End Function

        Public Sub SetWaitForAllDependent(ByVal value As Boolean)
            _move.CreateTimeStampFolder = value
        End Sub
    End Class

End Namespace
