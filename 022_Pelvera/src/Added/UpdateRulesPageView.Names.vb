' The update-rules page's names (system field names, field type names, its group caption and keys) and its log
' categories, which the page reads bare and no file declares: placeholders, each its own name. Out of the build with
' the page (see App.vbproj).
Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews

    Partial Class UpdateRulesPageView

        Private Shared ReadOnly [CommonText] As String = NameOf([CommonText])
        Private Shared ReadOnly [ContentType] As String = NameOf([ContentType])
        Private Shared ReadOnly [ContentTypeColumn] As String = NameOf([ContentTypeColumn])
        Private Shared ReadOnly [ContentTypeKey] As String = NameOf([ContentTypeKey])
        Private Shared ReadOnly [CreatedOn] As String = NameOf([CreatedOn])
        Private Shared ReadOnly [DateAndTimeType] As String = NameOf([DateAndTimeType])
        Private Shared ReadOnly [FileName] As String = NameOf([FileName])
        Private Shared ReadOnly [FolderPath] As String = NameOf([FolderPath])
        Private Shared ReadOnly [LastModifiedBy] As String = NameOf([LastModifiedBy])
        Private Shared ReadOnly [LastModifiedDate] As String = NameOf([LastModifiedDate])
        Private Shared ReadOnly [MetadataFile] As String = NameOf([MetadataFile])
        Private Shared ReadOnly [Modified] As String = NameOf([Modified])
        Private Shared ReadOnly [ModifiedBy] As String = NameOf([ModifiedBy])
        Private Shared ReadOnly [MultilinecolumnText] As String = NameOf([MultilinecolumnText])
        Private Shared ReadOnly [RichTextBoxType] As String = NameOf([RichTextBoxType])
        Private Shared ReadOnly [TextType] As String = NameOf([TextType])
        Private Shared ReadOnly [UpdatedOn] As String = NameOf([UpdatedOn])
        Private Shared ReadOnly [UpdatedStatus] As String = NameOf([UpdatedStatus])
        Private Shared ReadOnly [UpdatedStatusColumn] As String = NameOf([UpdatedStatusColumn])
        Private Shared ReadOnly [UpdatedStatusKey] As String = NameOf([UpdatedStatusKey])
        Private Shared ReadOnly [lookupType] As String = NameOf([lookupType])

        Private NotInheritable Class MetadataConstants
            Public Shared ReadOnly [CreatedByField] As String = NameOf([CreatedByField])
            Public Shared ReadOnly [CreatedField] As String = NameOf([CreatedField])
            Public Shared ReadOnly [ModifiedByField] As String = NameOf([ModifiedByField])
        End Class

        Private NotInheritable Class LogCategory
            Public Shared ReadOnly [GeneralErrorCategory] As String = NameOf([GeneralErrorCategory])
            Public Shared ReadOnly [TaskErrorCategory] As String = NameOf([TaskErrorCategory])
        End Class
    End Class
End Namespace
