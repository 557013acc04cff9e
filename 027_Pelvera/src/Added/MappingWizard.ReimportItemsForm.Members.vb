' What the other version's re-import selection (MappingWizard.ReimportItemsForm) calls and no file holds, each joined as
' its built twin ReImportFilter does the same work on 010's model:
' - its task field MySub (its constructor sets it from a TaskSettings2);
' - TaskSettings2.GetReimportItem(): the task's re-import items (010's ReimportItems: GetItemsTable = ReimportTable,
'   UpdateItemSelection = Update, ResetReport(path) = ReimportItemPath, as the twin sets it before saving, SaveChanges
'   = Save);
' - Contracts.ITaskSettings: GetCurrentLogFolderPath = the task's settings folder (where the twin copies the activity
'   file), ItemReimportInAction = CreatedThroughReimportFeature, GetCurrentReportFilename = TaskSettingsReimportCSVFile,
'   GetSelectionMode = the task type (the twin tells the error re-import by it);
' - ActivityDialogs.ItemDetailsDialog (in no file): the built ReimportActivityForm (its twin ReImportFilter opens
'   SelectFailedItemsDialog with the same eight arguments at the same place), on the task as a content source;
' - Contracts.GridHelper.LockWindowUpdate = LockWindowPainting (the painting lock).
Namespace MappingWizard
    Partial Class ReimportItemsForm
        Private MySub As App2.TaskSettings2
    End Class
End Namespace

Namespace ActivityDialogs
    Friend Class ItemDetailsDialog
        Inherits SharePointConnection.ReimportActivityForm

        Public Sub New(ByVal selectionMode As String, ByVal task As App2.TaskSettings2, ByVal itemUrl As String, ByVal lineStatus As String, _
                       ByVal destinationUrl As String, ByVal layoutLevel As String, ByVal destinationStatus As String, ByVal itemStatus As String)
            MyBase.New(selectionMode, New ImportModel.ContentSource(task.TaskName, task.TaskType), itemUrl, lineStatus, destinationUrl, layoutLevel, destinationStatus, itemStatus)
        End Sub
    End Class
End Namespace

Namespace Contracts

    Partial Public Interface ITaskSettings
        Function GetCurrentLogFolderPath() As String
        Sub ItemReimportInAction(ByVal value As Boolean)
        Function GetCurrentReportFilename() As String
        Function GetSelectionMode() As String
    End Interface

    Partial Public NotInheritable Class GridHelper
        ''' <summary>Locks painting of a window; IntPtr.Zero ends the lock (020's GridView: no user32 off Windows).</summary>
        Public Shared Sub LockWindowUpdate(ByVal handle As IntPtr)
            Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Sub
    End Class

End Namespace

Namespace App2

    Partial Public Class TaskSettings2

        Public Function GetReimportItem() As ReimportItemsView
            Return New ReimportItemsView(ReimportItems)
        End Function

        Public Function GetCurrentLogFolderPath() As String Implements Contracts.ITaskSettings.GetCurrentLogFolderPath
            Return TaskSettingsFolderPath
        End Function

        Public Sub ItemReimportInAction(ByVal value As Boolean) Implements Contracts.ITaskSettings.ItemReimportInAction
            CreatedThroughReimportFeature = value
        End Sub

        Public Function GetCurrentReportFilename() As String Implements Contracts.ITaskSettings.GetCurrentReportFilename
            Return TaskSettingsReimportCSVFile
        End Function

        Public Function GetSelectionMode() As String Implements Contracts.ITaskSettings.GetSelectionMode
            Return TaskType
        End Function

    End Class

    Public Class ReimportItemsView
        Private ReadOnly _items As Pelvera.Dockit.Importing.Model.ItemsToReimport

        Public Sub New(ByVal items As Pelvera.Dockit.Importing.Model.ItemsToReimport)
            _items = items
        End Sub

        Public Function GetItemsTable() As DataTable
            Return _items.ReimportTable
        End Function

        Public Sub UpdateItemSelection(ByVal include As Boolean, ByVal sourceIndex As String, ByVal destination As String, ByVal source As String)
            _items.Update(include, sourceIndex, destination, source)
        End Sub

        Public Sub UpdateItemSelection(ByVal include As Boolean, ByVal sourceIndex As String, ByVal destination As String)
            _items.Update(include, sourceIndex, destination)
        End Sub

        ''' <summary>The file the items are saved to.</summary>
        Public Sub ResetReport(ByVal reportFileName As String)
            _items.ReimportItemPath = reportFileName
        End Sub

        Public Sub SaveChanges()
            _items.Save()
        End Sub
    End Class

End Namespace
