' The search export page's (App.Export.Forms.SearchExportPage) members that it calls and no file holds: its texts
' (ResourceManager: placeholders that return their own names), the Add work, its message and product name.
Namespace App.Export.Forms

Friend NotInheritable Class ResourceManager

    Private Sub New()
    End Sub

    Friend Shared ReadOnly Property AddToolTipMessage As String = NameOf(AddToolTipMessage)
    Friend Shared ReadOnly Property Attention As String = NameOf(Attention)
    Friend Shared ReadOnly Property BrowseButtonToolTipMessage As String = NameOf(BrowseButtonToolTipMessage)
    Friend Shared ReadOnly Property ColumnExceptionMessage As String = NameOf(ColumnExceptionMessage)
    Friend Shared ReadOnly Property ConfigurationFailureMessage As String = NameOf(ConfigurationFailureMessage)
    Friend Shared ReadOnly Property DataErrorMessage As String = NameOf(DataErrorMessage)
    Friend Shared ReadOnly Property DataGridMouseEnterEvent As String = NameOf(DataGridMouseEnterEvent)
    Friend Shared ReadOnly Property DatagridEditFailureMessage As String = NameOf(DatagridEditFailureMessage)
    Friend Shared ReadOnly Property DefaultDestinationPath As String = NameOf(DefaultDestinationPath)
    Friend Shared ReadOnly Property DestinationPathDatagridColumn As String = NameOf(DestinationPathDatagridColumn)
    Friend Shared ReadOnly Property FavoriteSettingsFileName As String = NameOf(FavoriteSettingsFileName)
    Friend Shared ReadOnly Property GridCellClickFailureMessage As String = NameOf(GridCellClickFailureMessage)
    Friend Shared ReadOnly Property HelpFileName As String = NameOf(HelpFileName)
    Friend Shared ReadOnly Property InAppextractorManager As String = NameOf(InAppextractorManager)
    Friend Shared ReadOnly Property InfoCaption As String = NameOf(InfoCaption)
    Friend Shared ReadOnly Property InvalidDestination As String = NameOf(InvalidDestination)
    Friend Shared ReadOnly Property InvalidLocation As String = NameOf(InvalidLocation)
    Friend Shared ReadOnly Property LoadFailedMessage As String = NameOf(LoadFailedMessage)
    Friend Shared ReadOnly Property LoadFaultMessage As String = NameOf(LoadFaultMessage)
    Friend Shared ReadOnly Property LoadFavoriteFaultMessage As String = NameOf(LoadFavoriteFaultMessage)
    Friend Shared ReadOnly Property RemoveOneToolTip As String = NameOf(RemoveOneToolTip)
    Friend Shared ReadOnly Property RemoveOperationFailureMessage As String = NameOf(RemoveOperationFailureMessage)
    Friend Shared ReadOnly Property RemovingItemsMessage As String = NameOf(RemovingItemsMessage)
    Friend Shared ReadOnly Property SNo As String = NameOf(SNo)
    Friend Shared ReadOnly Property SaveFavoriteSettings As String = NameOf(SaveFavoriteSettings)
    Friend Shared ReadOnly Property SavingChangesMessage As String = NameOf(SavingChangesMessage)
    Friend Shared ReadOnly Property SelectDestinationAndSourceMessage As String = NameOf(SelectDestinationAndSourceMessage)
    Friend Shared ReadOnly Property SelectDestinationMessage As String = NameOf(SelectDestinationMessage)
    Friend Shared ReadOnly Property SelectSharePointObjectsMessage As String = NameOf(SelectSharePointObjectsMessage)
    Friend Shared ReadOnly Property SharePointfileExtractorName As String = NameOf(SharePointfileExtractorName)
    Friend Shared ReadOnly Property SourceValidationFailureMessage As String = NameOf(SourceValidationFailureMessage)
    Friend Shared ReadOnly Property UserGuideUrl As String = NameOf(UserGuideUrl)

End Class
Partial Friend Class SearchExportPage

    Private Delegate Sub AddItemDelegate()

    ''' <summary>
    ''' The Add work (run behind the status dialog): the typed SharePoint address goes into the task's items to export,
    ''' with the destination folder chosen for it and the full folder structure, on the window's thread (the grid is
    ''' bound to the table).
    ''' </summary>
    Private Sub AddToGrid()
        If InvokeRequired Then
            Invoke(New AddItemDelegate(AddressOf AddToGrid))
            Return
        End If
        Dim url As String = URLTextBox.Text.Trim()
        TaskSettings.GetContent().AddRow(url, url, destinationPath, App.Strings.StringTable.DecodeAt48654Len42(), 0, String.Empty)
        ItemsToImportGrid.DataSource = TaskSettings.GetContent().ContentTable
    End Sub

    ''' <summary>Marks the control with the page's error icon and shows the message (FormView.ShowErrorMessage).</summary>
    Private Sub ShowModal(ByVal targetControl As Control, ByVal message As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
        ShowErrorMessage(targetControl, message, caption, buttons, icon)
    End Sub

    Private Function GetProductName() As String
        Return ApplicationInfo.ProductName
    End Function

End Class

End Namespace
