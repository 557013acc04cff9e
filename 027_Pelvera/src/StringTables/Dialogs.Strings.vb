' String table of 027's import-condition dialog (Pelvera/Dockit/UIManagement/Dialogs/ImportConditionDialog) and the wizard's
' FileOptionsPage (which imports the Dialogs namespace): the first commit leaves it out. Per BUILD.md each member returns its own name (placeholder).
Namespace Pelvera.Dockit.UIManagement.Dialogs
    Friend NotInheritable Class Strings
        Private Sub New()
        End Sub
        Public Shared Function [ADD_CONDITION](ParamArray args As Object()) As String
            Return NameOf([ADD_CONDITION])
        End Function
        Public Shared Function [ALL_LEVEL](ParamArray args As Object()) As String
            Return NameOf([ALL_LEVEL])
        End Function
        Public Shared Function [ANDOp](ParamArray args As Object()) As String
            Return NameOf([ANDOp])
        End Function
        Public Shared Function [AND_CONDITION](ParamArray args As Object()) As String
            Return NameOf([AND_CONDITION])
        End Function
        Public Shared Function [APPLY_IMPORT_CONDITION_RULES_TOOLTIP](ParamArray args As Object()) As String
            Return NameOf([APPLY_IMPORT_CONDITION_RULES_TOOLTIP])
        End Function
        Public Shared Function [AUTHOR](ParamArray args As Object()) As String
            Return NameOf([AUTHOR])
        End Function
        Public Shared Function [AUTHORID](ParamArray args As Object()) As String
            Return NameOf([AUTHORID])
        End Function
        Public Shared Function [BEGIN_WITH](ParamArray args As Object()) As String
            Return NameOf([BEGIN_WITH])
        End Function
        Public Shared Function [BIRTHLOCATIONID](ParamArray args As Object()) As String
            Return NameOf([BIRTHLOCATIONID])
        End Function
        Public NotInheritable Class [Boolean]
            Public Shared Function [TRUE](ParamArray args As Object()) As String
                Return NameOf([TRUE])
            End Function
            Public Shared Function [FALSE](ParamArray args As Object()) As String
                Return NameOf([FALSE])
            End Function
            Public Shared Function [YES](ParamArray args As Object()) As String
                Return NameOf([YES])
            End Function
            Public Shared Function [NO](ParamArray args As Object()) As String
                Return NameOf([NO])
            End Function
        End Class
        Public Shared Function [CHECKEDOUTDATE](ParamArray args As Object()) As String
            Return NameOf([CHECKEDOUTDATE])
        End Function
        Public Shared Function [CHECKEDOUTID](ParamArray args As Object()) As String
            Return NameOf([CHECKEDOUTID])
        End Function
        Public Shared Function [CHECKEDOUTUSERID](ParamArray args As Object()) As String
            Return NameOf([CHECKEDOUTUSERID])
        End Function
        Public Shared Function [COMBO_SOURCE_GROUP](ParamArray args As Object()) As String
            Return NameOf([COMBO_SOURCE_GROUP])
        End Function
        Public Shared Function [COMPANYID](ParamArray args As Object()) As String
            Return NameOf([COMPANYID])
        End Function
        Public Shared Function [CONTAINS_FOLLOWING](ParamArray args As Object()) As String
            Return NameOf([CONTAINS_FOLLOWING])
        End Function
        Public Shared Function [CREATED](ParamArray args As Object()) As String
            Return NameOf([CREATED])
        End Function
        Public Shared Function [CREATOR](ParamArray args As Object()) As String
            Return NameOf([CREATOR])
        End Function
        Public Shared Function [CREATORID](ParamArray args As Object()) As String
            Return NameOf([CREATORID])
        End Function
        Public Shared Function [Close_Bracket](ParamArray args As Object()) As String
            Return NameOf([Close_Bracket])
        End Function
        Public Shared Function [Comma](ParamArray args As Object()) As String
            Return NameOf([Comma])
        End Function
        Public Shared Function [CompanyId_Column](ParamArray args As Object()) As String
            Return NameOf([CompanyId_Column])
        End Function
        Public Shared Function [Crawled](ParamArray args As Object()) As String
            Return NameOf([Crawled])
        End Function
        Public Shared Function [DISPLAY_MEMBER](ParamArray args As Object()) As String
            Return NameOf([DISPLAY_MEMBER])
        End Function
        Public Shared Function [DOESNOT_BEGINWITH](ParamArray args As Object()) As String
            Return NameOf([DOESNOT_BEGINWITH])
        End Function
        Public Shared Function [DOESNOT_ENDSWITH](ParamArray args As Object()) As String
            Return NameOf([DOESNOT_ENDSWITH])
        End Function
        Public Shared Function [DateFormatString_yyyyMMdd](ParamArray args As Object()) As String
            Return NameOf([DateFormatString_yyyyMMdd])
        End Function
        Public Shared Function [DisplayIsEqualEnd](ParamArray args As Object()) As String
            Return NameOf([DisplayIsEqualEnd])
        End Function
        Public Shared Function [DisplayIsEqualStart](ParamArray args As Object()) As String
            Return NameOf([DisplayIsEqualStart])
        End Function
        Public Shared Function [DisplayIsNot](ParamArray args As Object()) As String
            Return NameOf([DisplayIsNot])
        End Function
        Public Shared Function [ENDS_WITH](ParamArray args As Object()) As String
            Return NameOf([ENDS_WITH])
        End Function
        Public Shared Function [ERRORMSG_ENTERINVALIDSIZE](ParamArray args As Object()) As String
            Return NameOf([ERRORMSG_ENTERINVALIDSIZE])
        End Function
        Public Shared Function [ERROR_DISPLAYING_VALUECOMBO](ParamArray args As Object()) As String
            Return NameOf([ERROR_DISPLAYING_VALUECOMBO])
        End Function
        Public Shared Function [ERROR_GETTING_COLUMN_IN_IMPORTCONDITION](ParamArray args As Object()) As String
            Return NameOf([ERROR_GETTING_COLUMN_IN_IMPORTCONDITION])
        End Function
        Public Shared Function [ERROR_IMPORT_EXPORT_LOG](ParamArray args As Object()) As String
            Return NameOf([ERROR_IMPORT_EXPORT_LOG])
        End Function
        Public Shared Function [ERROR_REMOVING_SELECTED_ITEMS](ParamArray args As Object()) As String
            Return NameOf([ERROR_REMOVING_SELECTED_ITEMS])
        End Function
        Public Shared Function [ERROR_VALIDATING_CRITERIA](ParamArray args As Object()) As String
            Return NameOf([ERROR_VALIDATING_CRITERIA])
        End Function
        Public Shared Function [ERROR_VALIDATING_FILETER_CRITERIA](ParamArray args As Object()) As String
            Return NameOf([ERROR_VALIDATING_FILETER_CRITERIA])
        End Function
        Public Shared Function [ERROR_WHILE_REMOVING_LEFTRIGHTPARENTHESIS](ParamArray args As Object()) As String
            Return NameOf([ERROR_WHILE_REMOVING_LEFTRIGHTPARENTHESIS])
        End Function
        Public Shared Function [Error_Add_Filter_operator](ParamArray args As Object()) As String
            Return NameOf([Error_Add_Filter_operator])
        End Function
        Public Shared Function [Error_While_Adding_LeftRightParaenthesis](ParamArray args As Object()) As String
            Return NameOf([Error_While_Adding_LeftRightParaenthesis])
        End Function
        Public Shared Function [FIELD_IS_REQUIRED](ParamArray args As Object()) As String
            Return NameOf([FIELD_IS_REQUIRED])
        End Function
        Public Shared Function [FILE_NOT_IMPORTED](ParamArray args As Object()) As String
            Return NameOf([FILE_NOT_IMPORTED])
        End Function
        Public Shared Function [FILTER_RULES_ALERT](ParamArray args As Object()) As String
            Return NameOf([FILTER_RULES_ALERT])
        End Function
        Public Shared Function [FOR](ParamArray args As Object()) As String
            Return NameOf([FOR])
        End Function
        Public Shared Function [FOR_YES](ParamArray args As Object()) As String
            Return NameOf([FOR_YES])
        End Function
        Public Shared Function [FileId_Column](ParamArray args As Object()) As String
            Return NameOf([FileId_Column])
        End Function
        Public Shared Function [FileProperty_Creation_Column](ParamArray args As Object()) As String
            Return NameOf([FileProperty_Creation_Column])
        End Function
        Public Shared Function [FileProperty_Directory_Column](ParamArray args As Object()) As String
            Return NameOf([FileProperty_Directory_Column])
        End Function
        Public Shared Function [FileProperty_Extension_Column](ParamArray args As Object()) As String
            Return NameOf([FileProperty_Extension_Column])
        End Function
        Public Shared Function [FileProperty_FileSize](ParamArray args As Object()) As String
            Return NameOf([FileProperty_FileSize])
        End Function
        Public Shared Function [FileProperty_FileTitle](ParamArray args As Object()) As String
            Return NameOf([FileProperty_FileTitle])
        End Function
        Public Shared Function [FileProperty_Hash_Column](ParamArray args As Object()) As String
            Return NameOf([FileProperty_Hash_Column])
        End Function
        Public Shared Function [FileProperty_Modified_Column](ParamArray args As Object()) As String
            Return NameOf([FileProperty_Modified_Column])
        End Function
        Public Shared Function [FileProperty_Name_Column](ParamArray args As Object()) As String
            Return NameOf([FileProperty_Name_Column])
        End Function
        Public Shared Function [FileProperty_PartitionPath](ParamArray args As Object()) As String
            Return NameOf([FileProperty_PartitionPath])
        End Function
        Public Shared Function [FileProperty_Path_Column](ParamArray args As Object()) As String
            Return NameOf([FileProperty_Path_Column])
        End Function
        Public Shared Function [FileProperty_Versioning](ParamArray args As Object()) As String
            Return NameOf([FileProperty_Versioning])
        End Function
        Public Shared Function [ID](ParamArray args As Object()) As String
            Return NameOf([ID])
        End Function
        Public Shared Function [INFORMATIONOWNER](ParamArray args As Object()) As String
            Return NameOf([INFORMATIONOWNER])
        End Function
        Public Shared Function [IS](ParamArray args As Object()) As String
            Return NameOf([IS])
        End Function
        Public Shared Function [IS_EMPTY](ParamArray args As Object()) As String
            Return NameOf([IS_EMPTY])
        End Function
        Public Shared Function [IS_EQUAL_TO](ParamArray args As Object()) As String
            Return NameOf([IS_EQUAL_TO])
        End Function
        Public Shared Function [IS_GREATER_THAN](ParamArray args As Object()) As String
            Return NameOf([IS_GREATER_THAN])
        End Function
        Public Shared Function [IS_GREATER_THAN_OR_EQUAL_TO](ParamArray args As Object()) As String
            Return NameOf([IS_GREATER_THAN_OR_EQUAL_TO])
        End Function
        Public Shared Function [IS_LESSER_THAN](ParamArray args As Object()) As String
            Return NameOf([IS_LESSER_THAN])
        End Function
        Public Shared Function [IS_LESSER_THAN_OR_EQUAL_TO](ParamArray args As Object()) As String
            Return NameOf([IS_LESSER_THAN_OR_EQUAL_TO])
        End Function
        Public Shared Function [IS_NOT_EMPTY](ParamArray args As Object()) As String
            Return NameOf([IS_NOT_EMPTY])
        End Function
        Public Shared Function [IS_NOT_EQUAL_TO](ParamArray args As Object()) As String
            Return NameOf([IS_NOT_EQUAL_TO])
        End Function
        Public Shared Function [ImportCondition_FormTitle](ParamArray args As Object()) As String
            Return NameOf([ImportCondition_FormTitle])
        End Function
        Public Shared Function [InformationOwner_DisplayName_Column](ParamArray args As Object()) As String
            Return NameOf([InformationOwner_DisplayName_Column])
        End Function
        Public Shared Function [IsEqual](ParamArray args As Object()) As String
            Return NameOf([IsEqual])
        End Function
        Public Shared Function [IsFor](ParamArray args As Object()) As String
            Return NameOf([IsFor])
        End Function
        Public Shared Function [LBLENTERVALUE](ParamArray args As Object()) As String
            Return NameOf([LBLENTERVALUE])
        End Function
        Public Shared Function [LBLVALUE](ParamArray args As Object()) As String
            Return NameOf([LBLVALUE])
        End Function
        Public Shared Function [LEVELALERT](ParamArray args As Object()) As String
            Return NameOf([LEVELALERT])
        End Function
        Public Shared Function [LEVELTITLE](ParamArray args As Object()) As String
            Return NameOf([LEVELTITLE])
        End Function
        Public Shared Function [LOCALPATH](ParamArray args As Object()) As String
            Return NameOf([LOCALPATH])
        End Function
        Public Shared Function [MIMEID](ParamArray args As Object()) As String
            Return NameOf([MIMEID])
        End Function
        Public Shared Function [MINORVERSION](ParamArray args As Object()) As String
            Return NameOf([MINORVERSION])
        End Function
        Public Shared Function [MODIFIED](ParamArray args As Object()) As String
            Return NameOf([MODIFIED])
        End Function
        Public Shared Function [MODIFIER](ParamArray args As Object()) As String
            Return NameOf([MODIFIER])
        End Function
        Public Shared Function [MajorVersion_Column](ParamArray args As Object()) As String
            Return NameOf([MajorVersion_Column])
        End Function
        Public Shared Function [MimeType_Column](ParamArray args As Object()) As String
            Return NameOf([MimeType_Column])
        End Function
        Public Shared Function [NOT](ParamArray args As Object()) As String
            Return NameOf([NOT])
        End Function
        Public Shared Function [NOT_FOR](ParamArray args As Object()) As String
            Return NameOf([NOT_FOR])
        End Function
        Public Shared Function [NULL](ParamArray args As Object()) As String
            Return NameOf([NULL])
        End Function
        Public Shared Function [OPERATOR_IS_REQUIRED](ParamArray args As Object()) As String
            Return NameOf([OPERATOR_IS_REQUIRED])
        End Function
        Public Shared Function [OROp](ParamArray args As Object()) As String
            Return NameOf([OROp])
        End Function
        Public Shared Function [OWNERID](ParamArray args As Object()) As String
            Return NameOf([OWNERID])
        End Function
        Public Shared Function [Open_Bracket](ParamArray args As Object()) As String
            Return NameOf([Open_Bracket])
        End Function
        Public Shared Function [PARENTID](ParamArray args As Object()) As String
            Return NameOf([PARENTID])
        End Function
        Public Shared Function [Quote_Character](ParamArray args As Object()) As String
            Return NameOf([Quote_Character])
        End Function
        Public Shared Function [RANGE](ParamArray args As Object()) As String
            Return NameOf([RANGE])
        End Function
        Public Shared Function [SERVER_URL](ParamArray args As Object()) As String
            Return NameOf([SERVER_URL])
        End Function
        Public Shared Function [Space](ParamArray args As Object()) As String
            Return NameOf([Space])
        End Function
        Public Shared Function [SpaceBeforeField](ParamArray args As Object()) As String
            Return NameOf([SpaceBeforeField])
        End Function
        Public Shared Function [SpaceBeforeOperator](ParamArray args As Object()) As String
            Return NameOf([SpaceBeforeOperator])
        End Function
        Public Shared Function [SpaceIs](ParamArray args As Object()) As String
            Return NameOf([SpaceIs])
        End Function
        Public Shared Function [SpaceIsNOT](ParamArray args As Object()) As String
            Return NameOf([SpaceIsNOT])
        End Function
        Public Shared Function [SpaceLike](ParamArray args As Object()) As String
            Return NameOf([SpaceLike])
        End Function
        Public Shared Function [SpaceNotLike](ParamArray args As Object()) As String
            Return NameOf([SpaceNotLike])
        End Function
        Public Shared Function [SpaceQuote](ParamArray args As Object()) As String
            Return NameOf([SpaceQuote])
        End Function
        Public Shared Function [TITLE](ParamArray args As Object()) As String
            Return NameOf([TITLE])
        End Function
        Public Shared Function [TargetColumn](ParamArray args As Object()) As String
            Return NameOf([TargetColumn])
        End Function
        Public Shared Function [UNCPATH](ParamArray args As Object()) As String
            Return NameOf([UNCPATH])
        End Function
        Public Shared Function [URL](ParamArray args As Object()) As String
            Return NameOf([URL])
        End Function
        Public Shared Function [VERSIONCOMMENT](ParamArray args As Object()) As String
            Return NameOf([VERSIONCOMMENT])
        End Function
        Public Shared Function [ViewURL](ParamArray args As Object()) As String
            Return NameOf([ViewURL])
        End Function
        Public Shared Function [WADCARDCHARACTER](ParamArray args As Object()) As String
            Return NameOf([WADCARDCHARACTER])
        End Function
        Public Shared Function [Taskbase](ParamArray args As Object()) As String
            Return NameOf([Taskbase])
        End Function
        Public Shared Function [SpecifyAtLeastOneUniqueTokenNameForPrependOrAppend](ParamArray args As Object()) As String
            Return NameOf([SpecifyAtLeastOneUniqueTokenNameForPrependOrAppend])
        End Function
        Public Shared Function [SpecifyValidFileNameForPrependOrAppend](ParamArray args As Object()) As String
            Return NameOf([SpecifyValidFileNameForPrependOrAppend])
        End Function
        Public Shared Function [DisallowedCharacters](ParamArray args As Object()) As String
            Return NameOf([DisallowedCharacters])
        End Function
    End Class
End Namespace
