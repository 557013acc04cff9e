' The program's data paths under the name the mapping name dialog (App/CredentialPrompts/MappingDestinationDialog)
' calls, written from it: whether a name can be a template's file name (016's TaskManager.IsValidFileName); the column
' mapping templates' folders under the names App/FieldMapping/ColumnMappingView reads them by (the built mapping page's
' TaskManager.ColumnMappingFolderPath, ConfigFolderPath + COLUMN_MAPPING_TEMPLATE_FOLDER_NAME).
Namespace App

    Friend NotInheritable Class AppDataPaths

        Private Sub New()
        End Sub

        Friend Shared Function CanBeFileName(ByVal name As String) As Boolean
            Return Pelvera.DMS.TaskManager.IsValidFileName(name)
        End Function

        ''' <summary>The column mapping templates' folder (App/FieldMapping/ColumnMappingView lists it; 020's MappingBase
        ''' keeps a template in a folder of its name there).</summary>
        Friend Shared Function GetTemplateRootPath() As String
            Return Pelvera.DMS.TaskManager.ColumnMappingFolderPath
        End Function

        ''' <summary>The settings folder that holds the templates' folder (FolderNames.metaDataMapping).</summary>
        Friend Shared Function GetTemplateFolderPath() As String
            Return Pelvera.DMS.TaskManager.ConfigFolderPath
        End Function

    End Class

    ''' <summary>The settings folder's subfolders by the names App/FieldMapping/ColumnMappingView reads them.</summary>
    Friend NotInheritable Class FolderNames

        Private Sub New()
        End Sub

        Friend Const metaDataMapping As String = Pelvera.DMS.TaskManager.COLUMN_MAPPING_TEMPLATE_FOLDER_NAME

    End Class

End Namespace
