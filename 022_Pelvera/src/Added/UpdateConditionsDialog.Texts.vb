' The update-conditions dialog's (UpdateConditionsDialog) string tables, which no file of the first commit declares:
' each member returns its own name as a placeholder (a field type's name is SharePoint's own type name).
Namespace Pelvera.Dockit.AllList.UIManagement

    Friend NotInheritable Class DisplayText
        Public Const [AddFilters] As String = NameOf([AddFilters])
        Public Const [BuiltIn] As String = NameOf([BuiltIn])
        Public Const [CheckedOut] As String = NameOf([CheckedOut])
        Public Const [Choice] As String = NameOf([Choice])
        Public Const [ControlValidation] As String = NameOf([ControlValidation])
        Public Const [Created] As String = NameOf([Created])
        Public Const [DateTime1] As String = NameOf([DateTime1])
        Public Const [DateTime2] As String = NameOf([DateTime2])
        Public Const [Description] As String = NameOf([Description])
        Public Const [FileType] As String = NameOf([FileType])
        Public Const [HasCopySource] As String = NameOf([HasCopySource])
        Public Const [Location] As String = NameOf([Location])
        Public Const [Modified] As String = NameOf([Modified])
        Public Const [Name] As String = NameOf([Name])
        Public Const [NameExe] As String = NameOf([NameExe])
        Public Const [Occurrence] As String = NameOf([Occurrence])
        Public Const [OleDbConnection] As String = NameOf([OleDbConnection])
        Public Const [OperatorSelectedIndexChanged] As String = NameOf([OperatorSelectedIndexChanged])
        Public Const [RemoveItem] As String = NameOf([RemoveItem])
        Public Const [Size] As String = NameOf([Size])
        Public Const [Validation] As String = NameOf([Validation])
        Public Const [Xplica] As String = NameOf([Xplica])
    End Class

    Friend NotInheritable Class OperatorText
        Public Const [Begins] As String = NameOf([Begins])
        Public Const [Blank] As String = NameOf([Blank])
        Public Const [Contains] As String = NameOf([Contains])
        Public Const [Ends] As String = NameOf([Ends])
        Public Const [Equals] As String = NameOf([Equals])
        Public Const [GreaterThan] As String = NameOf([GreaterThan])
        Public Const [GreaterThanOrEquals] As String = NameOf([GreaterThanOrEquals])
        Public Const [LessThan] As String = NameOf([LessThan])
        Public Const [NotContains] As String = NameOf([NotContains])
        Public Const [NotEquals] As String = NameOf([NotEquals])
        Public Const [NotEvos] As String = NameOf([NotEvos])
        Public Const [Notblank] As String = NameOf([Notblank])
        Public Const [SmallerThanOrEquals] As String = NameOf([SmallerThanOrEquals])
    End Class

    Friend NotInheritable Class FieldType
        Public Const [Choice] As String = NameOf([Choice])
        Public Const [DateTime] As String = NameOf([DateTime])
        Public Const [DisplayBoolean] As String = NameOf([DisplayBoolean])
        Public Const [DisplayDateTime] As String = NameOf([DisplayDateTime])
        Public Const [SingleLineText] As String = NameOf([SingleLineText])
    End Class

    Friend NotInheritable Class FieldTypes
        Public Const [Calculated] As String = NameOf([Calculated])
        Public Const [Choice] As String = NameOf([Choice])
        Public Const [Counter] As String = NameOf([Counter])
        Public Const [DateTime] As String = NameOf([DateTime])
        Public Const [External] As String = NameOf([External])
        Public Const [MultiChoice] As String = NameOf([MultiChoice])
        Public Const [User] As String = NameOf([User])
    End Class

    Friend NotInheritable Class ControlTexts
        Public Const [Conditions] As String = NameOf([Conditions])
        Public Const [ConditionsToMetadata] As String = NameOf([ConditionsToMetadata])
        Public Const [FilterTo] As String = NameOf([FilterTo])
        Public Const [ImportToMetadata] As String = NameOf([ImportToMetadata])
        Public Const [UOLFilterItems] As String = NameOf([UOLFilterItems])
        Public Const [UrlLinkTo] As String = NameOf([UrlLinkTo])
    End Class

    Friend NotInheritable Class Warnings
        Public Const [Field] As String = NameOf([Field])
        Public Const [InvalidBrackets] As String = NameOf([InvalidBrackets])
        Public Const [InvalidNumericValue] As String = NameOf([InvalidNumericValue])
        Public Const [InvalidSort] As String = NameOf([InvalidSort])
        Public Const [Operator] As String = NameOf([Operator])
    End Class

    Friend NotInheritable Class DisplayErrors
        Public Const [ComboInitializationError] As String = NameOf([ComboInitializationError])
        Public Const [ErrorLoadDocumentLibrary] As String = NameOf([ErrorLoadDocumentLibrary])
    End Class

    Friend NotInheritable Class ContentTypeText
        Public Const [RichText] As String = NameOf([RichText])
        Public Const [TaxonomyContentField] As String = NameOf([TaxonomyContentField])
    End Class

    Friend NotInheritable Class ProcessText
        Public Const [LoadDialogProcess] As String = NameOf([LoadDialogProcess])
    End Class

End Namespace
