Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews

    ''' <summary>
    ''' Written from their callers (LookupFileView, MappingTemplates, MappingOptions; no file of the first commit holds
    ''' them): the log sources, process names and texts that the update pages name bare. Their texts are not known:
    ''' each is a placeholder, its own name. The folder names are formed so that ConfigFolderPath &amp; name is a subfolder.
    ''' </summary>
    Public Module UpdateViewsNames
        Public Const ApplicationKey As String = "ApplicationKey"
        Public Const ApplicationKey_TaskManagers As String = "ApplicationKey_TaskManagers"
        Public Const ModuleName As String = "ModuleName"
        Public Const ManageTemplateOption As String = "ManageTemplateOption"
        Public Const UpdateTaskList_FieldMapping As String = "UpdateTaskList_FieldMapping"
        Public Const ProcessLoadTemplate As String = "ProcessLoadTemplate"
        Public Const DomainNamespace As String = "DomainNamespace"
        Public Const LookupDomainConfigFolder As String = "\LookupDomainConfigFolder"
        Public Const UserTemplateFolder As String = "\UserTemplateFolder"
        Public Const LookupConfigPostFix As String = "LookupConfigPostFix"
        Public Const mlstrPleaseChooseFileName As String = "mlstrPleaseChooseFileName"
        ''' <summary>The endings of the lookup files the page reads (it compares the lower-case file name).</summary>
        Public Const FILE_TYPE_EXCEL As String = ".xlsx"
        Public Const FILE_TYPE_CSV As String = ".csv"
    End Module

    ''' <summary>The update pages' context messages (LookupFileView): placeholders, their own names.</summary>
    Public NotInheritable Class Messages
        Public NotInheritable Class DefaultConstants
            Public Const ContextMessage_UpdateMetadataColumnNotLoaded As String = "ContextMessage_UpdateMetadataColumnNotLoaded"
        End Class
    End Class

    ''' <summary>The columns of the extracted metadata table that are never offered as metadata (MappingLoadOption).</summary>
    Public NotInheritable Class DocumentTableFields
        Public Const UniqueDocumentId As String = "uniquedocumentid"
        Public Const GUID As String = "guid"
    End Class

End Namespace
