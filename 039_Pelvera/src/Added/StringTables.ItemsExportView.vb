' The item page's (Wizards/Views/ItemsExportView) texts and the names of the export item table's columns, which no file
' holds: placeholders, each its own name; a column name is the name 018's ExportItems table gives that column.
Namespace Pelvera.XPlica.UIManagement.Wizards

    Partial Friend NotInheritable Class Resources
        Public Const [_ApplyAll] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.ApplyAll
        Public Const [_ApplyAllFilterOptions] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.ApplyAllFilters
        Public Const [_ApplyAllMetadataOptions] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.IsVersionFetchDateNotUpdate
        Public Const [_ApplyAllOption] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.ApplyAll
        Public Const [_BackSlash] As String = NameOf([_BackSlash])
        Public Const [_CalculateAllItemCount] As String = NameOf([_CalculateAllItemCount])
        Public Const [_CalculateAllSiteCount] As String = NameOf([_CalculateAllSiteCount])
        Public Const [_CalculateAllSubsiteCount] As String = NameOf([_CalculateAllSubsiteCount])
        Public Const [_CalculatingCount] As String = NameOf([_CalculatingCount])
        Public Const [_ConnectSourceList] As String = NameOf([_ConnectSourceList])
        Public Const [_ConnectTargetList] As String = NameOf([_ConnectTargetList])
        Public Const [_ConnectToSpList] As String = NameOf([_ConnectToSpList])
        Public Const [_Connecting] As String = NameOf([_Connecting])
        Public Const [_CreateRootFolder] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.CreateRootFolder
        Public Const [_CreateTopLevelSite] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.CreateSite
        Public Const [_CreateUnavailableFolder] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.CreateUnAvailableFolder
        Public Const [_DFMDateFormat] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.DateFormat
        Public Const [_DFMTimeFormat] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.TimeFormat
        Public Const [_Deleted] As String = NameOf(DataRowState.Deleted)
        Public Const [_ExistingOption] As String = NameOf([_ExistingOption])
        Public Const [_FilterGroupId] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.GroupID
        Public Const [_FilterItemId] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.ItemID
        Public Const [_Filters] As String = NameOf([_Filters])
        Public Const [_Folders] As String = NameOf([_Folders]) & " {0} {1}"
        Public Const [_GetAvailableWebTemplates] As String = NameOf([_GetAvailableWebTemplates])
        Public Const [_Ignore] As String = NameOf([_Ignore])
        Public Const [_ItemsAvailable] As String = NameOf([_ItemsAvailable])
        Public Const [_ItemsExportViewName] As String = NameOf([_ItemsExportViewName])
        Public Const [_Lists] As String = NameOf([_Lists]) & " {0} {1} {2}"
        Public Const [_LoadItemsExportView] As String = NameOf([_LoadItemsExportView])
        Public Const [_LoadTemplates] As String = NameOf([_LoadTemplates])
        Public Const [_LoadingTemplates] As String = NameOf([_LoadingTemplates])
        Public Const [_MetadataFile] As String = NameOf([_MetadataFile])
        Public Const [_MetadataFileName] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.MetadataFile
        Public Const [_MetadataSheetName] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.SheetName
        Public Const [_Migrate] As String = NameOf([_Migrate])
        Public Const [_RefreshItems] As String = NameOf([_RefreshItems])
        Public Const [_Replace] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.Replace
        Public Const [_ResourceRoot] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.BaseType
        Public Const [_ResourceRootImageIndex] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.ItemType
        Public Const [_SelectListWarning] As String = NameOf([_SelectListWarning])
        Public Const [_Settings] As String = NameOf([_Settings])
        Public Const [_ShowSites] As String = NameOf([_ShowSites])
        Public Const [_SiteOption] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.SourceWebTemplate
        Public Const [_SiteProperty] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.TargetWebTemplate
        Public Const [_SiteTemplateName] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.SiteTemplate
        Public Const [_SiteUrlEmpty] As String = NameOf([_SiteUrlEmpty])
        Public Const [_Source] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.SourcePath
        Public Const [_SourceURL] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.AdminCenterURL
        Public Const [_Subsites] As String = NameOf([_Subsites]) & " {0}"
        Public Const [_Target] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.DestinationPath
        Public Const [_TheMetadataFileDoesNotExist] As String = NameOf([_TheMetadataFileDoesNotExist]) & " {0}"
        Public Const [_Traversal] As String = NameOf([_Traversal])
        Public Const [_TraversalOption] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.TraversalOption
        Public Const [_UniquePropertyName] As String = NameOf([_UniquePropertyName])
        Public Const [_UpdateTemplate] As String = Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportTable.UpdateTemplate
        Public Const [_UpdateTraversalSettings] As String = NameOf([_UpdateTraversalSettings])
        Public Const [_ValidationError] As String = NameOf([_ValidationError])
        Public Const [_ViewAllFolders] As String = NameOf([_ViewAllFolders])
        Public Const [_ViewAllItems] As String = NameOf([_ViewAllItems])
        Public Const [_ViewAllSites] As String = NameOf([_ViewAllSites])
        Public Const [_ViewAllSubsites] As String = NameOf([_ViewAllSubsites])
        Public Const [_ViewSettings] As String = NameOf([_ViewSettings])
        Public Const [_XPlica] As String = NameOf([_XPlica])
        Public Const [_XPlicaTitle] As String = NameOf([_XPlicaTitle])
        Public Const [_processStatusUpdater__RequestThread] As String = NameOf([_processStatusUpdater__RequestThread])
    End Class

End Namespace
Namespace Pelvera.XPlica.UIManagement.Dialogs

    ''' <summary>The item-selection dialog's resource texts (a string table no file holds): each key returns itself.</summary>
    Friend NotInheritable Class ResourceUtils
        Public Shared Function GetString(ByVal key As String, Optional ByVal receivedString As Boolean = False) As String
            Return key
        End Function
    End Class

End Namespace
