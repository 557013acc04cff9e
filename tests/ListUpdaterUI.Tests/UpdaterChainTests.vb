Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Job 3, copy/move files into a library with metadata from a lookup file: the other version's update task navigator
''' (DocKitTaskNavigation/UpdateTaskNavigator), which its host TaskWizard/TaskWizardForm2 creates for the SPQuery task type
''' (the start's path: UpdaterOtherVersionTests), and which pages the actions CopyAndMove, CopyAndUpdate and Synchronize.
''' </summary>
Public Class UpdaterChainTests

    ''' <summary>
    ''' Each action gets its own page order: the summary page first; CopyAndMove and Synchronize go on to the lookup
    ''' page (five steps after the summary), CopyAndUpdate to the metadata file page under its own title (three). A page that is not
    ''' in the action's order is never shown.
    ''' </summary>
    <Fact>
    Public Sub UpdateNavigatorGivesEachCopyActionItsPages()
        Dim root As String = Path.Combine(Path.GetTempPath(), "allListChain_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = root
        Try
        For Each action As BaseActionType In {BaseActionType.CopyAndMoveFolderFilesToDocLibrary, BaseActionType.SynchronizeFolderFilesToDocLibrary, BaseActionType.CopyAndUpdateFolderFilesToDocLibrary}
            Using host As New Form(), container As New Panel()
                host.Controls.Add(container)
                Dim task As TaskSettings = TaskSettings.CreateInstance("", "AllListUpdatingBatchMode")
                task.BaseActionType = action
                Dim navigator As New DocKitTaskNavigation.UpdateTaskNavigator(container, task)
                Dim shown As New List(Of ViewActivatedEventArgs)
                AddHandler navigator.ViewActivated, Sub(sender, e) shown.Add(e)
                navigator.StartNavigation()
                Assert.IsType(Of AllListUpdatingWizard.TaskSummaryView)(container.Controls.OfType(Of FormView)().Single())

                Dim copyAndUpdate As Boolean = action = BaseActionType.CopyAndUpdateFolderFilesToDocLibrary
                Assert.Equal(If(copyAndUpdate, 3, 5), shown.Last().MaxStep)
                DirectCast(navigator, INavigator).ActivateView("cbo")
                DirectCast(navigator, INavigator).ActivateView("cbj")
                Dim page As FormView = DirectCast(shown.Last().View, FormView)
                If copyAndUpdate Then
                    Assert.IsType(Of AllListUpdatingWizard.MetadataImportView)(page)
                    Assert.Equal("cbr", page.Title)
                Else
                    Assert.IsType(Of AllListUpdatingWizard.MetadataLookupView)(page)
                    Assert.Equal("cbp", page.Title)
                    Assert.Equal(If(action = BaseActionType.CopyAndMoveFolderFilesToDocLibrary, "cbq", "cbt"), page.Description)
                End If
            End Using
        Next
        Finally
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
            ErrorLog.ActiveErrorLogWriter = Nothing
            Directory.Delete(root, True)
        End Try
    End Sub

End Class
