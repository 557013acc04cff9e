' String table of this part. Its texts are not in the first commit: each member is a placeholder
' that returns its own name, written as the callers call it.

Namespace SharePointDefinition

    Public NotInheritable Class ResourceStrings

        Public Shared Function ATT_DESCRIPTION() As String
            Return NameOf(ATT_DESCRIPTION)
        End Function

        Public Shared Function ATT_EMAIL() As String
            Return NameOf(ATT_EMAIL)
        End Function

        Public Shared Function ATT_ID() As String
            Return NameOf(ATT_ID)
        End Function

        Public Shared Function ATT_ISSITEADMIN() As String
            Return NameOf(ATT_ISSITEADMIN)
        End Function

        Public Shared Function ATT_ISSITEOWNER() As String
            Return NameOf(ATT_ISSITEOWNER)
        End Function

        Public Shared Function ATT_LOGINNAME() As String
            Return NameOf(ATT_LOGINNAME)
        End Function

        Public Shared Function ATT_NAME() As String
            Return NameOf(ATT_NAME)
        End Function

        Public Shared Function ATT_OWNER() As String
            Return NameOf(ATT_OWNER)
        End Function

        Public Shared Function ATT_USER_EMAIL() As String
            Return NameOf(ATT_USER_EMAIL)
        End Function

        Public Shared Function ATT_USER_ISSITEADMIN() As String
            Return NameOf(ATT_USER_ISSITEADMIN)
        End Function

        Public Shared Function AccessDeniedCode() As String
            Return NameOf(AccessDeniedCode)
        End Function

        Public Shared Function Account() As String
            Return NameOf(Account)
        End Function

        Public Shared Function AccountNameSeparator() As String
            Return NameOf(AccountNameSeparator)
        End Function

        Public Shared Function AccountSeparator() As String
            Return NameOf(AccountSeparator)
        End Function

        Public Shared Function AccountTypeAttribute() As String
            Return NameOf(AccountTypeAttribute)
        End Function

        Public Shared Function ActionAttribute() As String
            Return NameOf(ActionAttribute)
        End Function

        Public Shared Function AdSyncAccountType() As String
            Return NameOf(AdSyncAccountType)
        End Function

        Public Shared Function Add() As String
            Return NameOf(Add)
        End Function

        Public Shared Function AddAttachmentMethod() As String
            Return NameOf(AddAttachmentMethod)
        End Function

        Public Shared Function AddButton() As String
            Return NameOf(AddButton)
        End Function

        Public Shared Function AddGroupToRoleLogSource() As String
            Return NameOf(AddGroupToRoleLogSource)
        End Function

        Public Shared Function AddPeopleProcess() As String
            Return NameOf(AddPeopleProcess)
        End Function

        Public Shared Function AddSelectedPeople() As String
            Return NameOf(AddSelectedPeople)
        End Function

        Public Shared Function AddUsersFailed() As String
            Return NameOf(AddUsersFailed)
        End Function

        Public Shared Function AddUsersRootName() As String
            Return NameOf(AddUsersRootName)
        End Function

        Public Shared Function AddViewMethod() As String
            Return NameOf(AddViewMethod)
        End Function

        Public Shared Function AddWebPartError() As String
            Return NameOf(AddWebPartError)
        End Function

        Public Shared Function AddWebPartErrorSubject() As String
            Return NameOf(AddWebPartErrorSubject)
        End Function

        Public Shared Function AddWebPartSoapError() As String
            Return NameOf(AddWebPartSoapError)
        End Function

        Public Shared Function AddWebPartSoapErrorSubject() As String
            Return NameOf(AddWebPartSoapErrorSubject)
        End Function

        Public Shared Function AddingPeopleStatus() As String
            Return NameOf(AddingPeopleStatus)
        End Function

        Public Shared Function AggregationsElement() As String
            Return NameOf(AggregationsElement)
        End Function

        Public Shared Function AllDocumentsType() As String
            Return NameOf(AllDocumentsType)
        End Function

        Public Shared Function AllWebPartPages() As String
            Return NameOf(AllWebPartPages)
        End Function

        Public Shared Function AlternateTypeAttribute() As String
            Return NameOf(AlternateTypeAttribute)
        End Function

        Public Shared Function AlternateTypeValue() As String
            Return NameOf(AlternateTypeValue)
        End Function

        Public Shared Function AnnotationAttribute() As String
            Return NameOf(AnnotationAttribute)
        End Function

        Public Shared Function AnnouncementsType() As String
            Return NameOf(AnnouncementsType)
        End Function

        Public Shared Function AppendXmlRecordFailedMessage() As String
            Return NameOf(AppendXmlRecordFailedMessage)
        End Function

        Public Shared Function ApplyError() As String
            Return NameOf(ApplyError)
        End Function

        Public Shared Function ApplyFieldError() As String
            Return NameOf(ApplyFieldError)
        End Function

        Public Shared Function ApprovalTextInvalidValue() As String
            Return NameOf(ApprovalTextInvalidValue)
        End Function

        Public Shared Function AreaIdFailed() As String
            Return NameOf(AreaIdFailed)
        End Function

        Public Shared Function ArticleImageField() As String
            Return NameOf(ArticleImageField)
        End Function

        Public Shared Function AspxExtension() As String
            Return NameOf(AspxExtension)
        End Function

        Public Shared Function AttributePrefix() As String
            Return NameOf(AttributePrefix)
        End Function

        Public Shared Function AuthorField() As String
            Return NameOf(AuthorField)
        End Function

        Public Shared Function AuthorFieldName() As String
            Return NameOf(AuthorFieldName)
        End Function

        Public Shared Function AuthorKey() As String
            Return NameOf(AuthorKey)
        End Function

        Public Shared Function AuthorPropertyKey() As String
            Return NameOf(AuthorPropertyKey)
        End Function

        Public Shared Function AuthorUpdateErrorMessage() As String
            Return NameOf(AuthorUpdateErrorMessage)
        End Function

        Public Shared Function BannerLabel() As String
            Return NameOf(BannerLabel)
        End Function

        Public Shared Function BannerMessage() As String
            Return NameOf(BannerMessage)
        End Function

        Public Shared Function BaseTypeAttribute() As String
            Return NameOf(BaseTypeAttribute)
        End Function

        Public Shared Function BaseTypeKey() As String
            Return NameOf(BaseTypeKey)
        End Function

        Public Shared Function BindingName() As String
            Return NameOf(BindingName)
        End Function

        Public Shared Function Books() As String
            Return NameOf(Books)
        End Function

        Public Shared Function BoolAttributeError() As String
            Return NameOf(BoolAttributeError)
        End Function

        Public Shared Function BooleanFieldType() As String
            Return NameOf(BooleanFieldType)
        End Function

        Public Shared Function BottomPanel() As String
            Return NameOf(BottomPanel)
        End Function

        Public Shared Function BuildRowError() As String
            Return NameOf(BuildRowError)
        End Function

        Public Shared Function BuiltInFieldTypeName() As String
            Return NameOf(BuiltInFieldTypeName)
        End Function

        Public Shared Function BuiltInSourceType() As String
            Return NameOf(BuiltInSourceType)
        End Function

        Public Shared Function CLASS_NAME() As String
            Return NameOf(CLASS_NAME)
        End Function

        Public Shared Function CLASS_NAME_GROUP() As String
            Return NameOf(CLASS_NAME_GROUP)
        End Function

        Public Shared Function CLASS_NAME_USER() As String
            Return NameOf(CLASS_NAME_USER)
        End Function

        Public Shared Function CacheFileName() As String
            Return NameOf(CacheFileName)
        End Function

        Public Shared Function CalculatedFieldType() As String
            Return NameOf(CalculatedFieldType)
        End Function

        Public Shared Function Cancel() As String
            Return NameOf(Cancel)
        End Function

        Public Shared Function CheckInCommentAttribute() As String
            Return NameOf(CheckInCommentAttribute)
        End Function

        Public Shared Function CheckInError() As String
            Return NameOf(CheckInError)
        End Function

        Public Shared Function CheckInErrorMessage() As String
            Return NameOf(CheckInErrorMessage)
        End Function

        Public Shared Function CheckInErrorSubject() As String
            Return NameOf(CheckInErrorSubject)
        End Function

        Public Shared Function CheckInFailed() As String
            Return NameOf(CheckInFailed)
        End Function

        Public Shared Function CheckInFailedSubject() As String
            Return NameOf(CheckInFailedSubject)
        End Function

        Public Shared Function CheckInTypeFormat() As String
            Return NameOf(CheckInTypeFormat)
        End Function

        Public Shared Function CheckListAccessLogMethod() As String
            Return NameOf(CheckListAccessLogMethod)
        End Function

        Public Shared Function CheckOutErrorLabel() As String
            Return NameOf(CheckOutErrorLabel)
        End Function

        Public Shared Function CheckOutErrorSubject() As String
            Return NameOf(CheckOutErrorSubject)
        End Function

        Public Shared Function CheckOutFailed() As String
            Return NameOf(CheckOutFailed)
        End Function

        Public Shared Function CheckOutLogSource() As String
            Return NameOf(CheckOutLogSource)
        End Function

        Public Shared Function CheckOutLogSubject() As String
            Return NameOf(CheckOutLogSubject)
        End Function

        Public Shared Function CheckOutSucceeded() As String
            Return NameOf(CheckOutSucceeded)
        End Function

        Public Shared Function CheckOutTitle() As String
            Return NameOf(CheckOutTitle)
        End Function

        Public Shared Function ChoiceFieldType() As String
            Return NameOf(ChoiceFieldType)
        End Function

        Public Shared Function ChoiceFieldType1() As String
            Return NameOf(ChoiceFieldType1)
        End Function

        Public Shared Function ChoiceFieldType2() As String
            Return NameOf(ChoiceFieldType2)
        End Function

        Public Shared Function ChoiceType() As String
            Return NameOf(ChoiceType)
        End Function

        Public Shared Function ClientTimeStamps() As String
            Return NameOf(ClientTimeStamps)
        End Function

        Public Shared Function ClientVersions() As String
            Return NameOf(ClientVersions)
        End Function

        Public Shared Function CloseBracket() As String
            Return NameOf(CloseBracket)
        End Function

        Public Shared Function ClosingBrace() As String
            Return NameOf(ClosingBrace)
        End Function

        Public Shared Function CollectError() As String
            Return NameOf(CollectError)
        End Function

        Public Shared Function CollectListsFailed() As String
            Return NameOf(CollectListsFailed)
        End Function

        Public Shared Function CollectMembersFailed() As String
            Return NameOf(CollectMembersFailed)
        End Function

        Public Shared Function CollectPeople() As String
            Return NameOf(CollectPeople)
        End Function

        Public Shared Function CollectSearchMetadataFailed() As String
            Return NameOf(CollectSearchMetadataFailed)
        End Function

        Public Shared Function CollectSearchScopesFailed() As String
            Return NameOf(CollectSearchScopesFailed)
        End Function

        Public Shared Function CollectingPeopleStatus() As String
            Return NameOf(CollectingPeopleStatus)
        End Function

        Public Shared Function CollectionCancelled() As String
            Return NameOf(CollectionCancelled)
        End Function

        Public Shared Function ColumnClick() As String
            Return NameOf(ColumnClick)
        End Function

        Public Shared Function ColumnError() As String
            Return NameOf(ColumnError)
        End Function

        Public Shared Function ColumnMessageSeparator() As String
            Return NameOf(ColumnMessageSeparator)
        End Function

        Public Shared Function ColumnServiceError() As String
            Return NameOf(ColumnServiceError)
        End Function

        Public Shared Function Comma() As String
            Return NameOf(Comma)
        End Function

        Public Shared Function CommentField() As String
            Return NameOf(CommentField)
        End Function

        Public Shared Function CommentKey() As String
            Return NameOf(CommentKey)
        End Function

        Public Shared Function Contact_ico() As String
            Return NameOf(Contact_ico)
        End Function

        Public Shared Function ContactsType() As String
            Return NameOf(ContactsType)
        End Function

        Public Shared Function ContainerPanel() As String
            Return NameOf(ContainerPanel)
        End Function

        Public Shared Function ContentEditorMarker() As String
            Return NameOf(ContentEditorMarker)
        End Function

        Public Shared Function ContentLinkElement() As String
            Return NameOf(ContentLinkElement)
        End Function

        Public Shared Function ContentLinkKey() As String
            Return NameOf(ContentLinkKey)
        End Function

        Public Shared Function ContentLinkMarker() As String
            Return NameOf(ContentLinkMarker)
        End Function

        Public Shared Function ContentLinkUpdated() As String
            Return NameOf(ContentLinkUpdated)
        End Function

        Public Shared Function ContentLinkUrlKey() As String
            Return NameOf(ContentLinkUrlKey)
        End Function

        Public Shared Function ContentType() As String
            Return NameOf(ContentType)
        End Function

        Public Shared Function ContentTypeField() As String
            Return NameOf(ContentTypeField)
        End Function

        Public Shared Function ContentTypeFieldsElement() As String
            Return NameOf(ContentTypeFieldsElement)
        End Function

        Public Shared Function ContentTypeIdKey() As String
            Return NameOf(ContentTypeIdKey)
        End Function

        Public Shared Function ContentTypeKey() As String
            Return NameOf(ContentTypeKey)
        End Function

        Public Shared Function ContentTypePropertiesElement() As String
            Return NameOf(ContentTypePropertiesElement)
        End Function

        Public Shared Function ContentTypeValue() As String
            Return NameOf(ContentTypeValue)
        End Function

        Public Shared Function CoordinateSeparator() As String
            Return NameOf(CoordinateSeparator)
        End Function

        Public Shared Function CopyColumn() As String
            Return NameOf(CopyColumn)
        End Function

        Public Shared Function CopyError() As String
            Return NameOf(CopyError)
        End Function

        Public Shared Function CopySoapError() As String
            Return NameOf(CopySoapError)
        End Function

        Public Shared Function CopySuffix() As String
            Return NameOf(CopySuffix)
        End Function

        Public Shared Function CoreNamespace() As String
            Return NameOf(CoreNamespace)
        End Function

        Public Shared Function CouldNotAddText() As String
            Return NameOf(CouldNotAddText)
        End Function

        Public Shared Function CreateContentTypeMethod() As String
            Return NameOf(CreateContentTypeMethod)
        End Function

        Public Shared Function CreateTermsFailed() As String
            Return NameOf(CreateTermsFailed)
        End Function

        Public Shared Function CreateWebContentTypeMethod() As String
            Return NameOf(CreateWebContentTypeMethod)
        End Function

        Public Shared Function CreatedAttribute() As String
            Return NameOf(CreatedAttribute)
        End Function

        Public Shared Function CreatedByAttribute() As String
            Return NameOf(CreatedByAttribute)
        End Function

        Public Shared Function CreatedByReadError() As String
            Return NameOf(CreatedByReadError)
        End Function

        Public Shared Function CreatedField() As String
            Return NameOf(CreatedField)
        End Function

        Public Shared Function CreatedFieldName() As String
            Return NameOf(CreatedFieldName)
        End Function

        Public Shared Function CreatedFieldNameAlt() As String
            Return NameOf(CreatedFieldNameAlt)
        End Function

        Public Shared Function CreatedKey() As String
            Return NameOf(CreatedKey)
        End Function

        Public Shared Function CurrencyFieldType() As String
            Return NameOf(CurrencyFieldType)
        End Function

        Public Shared Function CurrentSequenceError() As String
            Return NameOf(CurrentSequenceError)
        End Function

        Public Shared Function CurrentVersionDateMissing() As String
            Return NameOf(CurrentVersionDateMissing)
        End Function

        Public Shared Function CurrentVersionPrefix() As String
            Return NameOf(CurrentVersionPrefix)
        End Function

        Public Shared Function DL_ICO() As String
            Return NameOf(DL_ICO)
        End Function

        Public Shared Function DataConnectionLibraryType() As String
            Return NameOf(DataConnectionLibraryType)
        End Function

        Public Shared Function DataElement() As String
            Return NameOf(DataElement)
        End Function

        Public Shared Function DateFieldType() As String
            Return NameOf(DateFieldType)
        End Function

        Public Shared Function DateOnlyFieldName() As String
            Return NameOf(DateOnlyFieldName)
        End Function

        Public Shared Function DateOnlyStaticName() As String
            Return NameOf(DateOnlyStaticName)
        End Function

        Public Shared Function DateTimeFieldType() As String
            Return NameOf(DateTimeFieldType)
        End Function

        Public Shared Function DateTimeFieldType1() As String
            Return NameOf(DateTimeFieldType1)
        End Function

        Public Shared Function DateTimeFieldType2() As String
            Return NameOf(DateTimeFieldType2)
        End Function

        Public Shared Function DateTimeFieldType3() As String
            Return NameOf(DateTimeFieldType3)
        End Function

        Public Shared Function DateTimeSeparator() As String
            Return NameOf(DateTimeSeparator)
        End Function

        Public Shared Function DateTimeTypeName() As String
            Return NameOf(DateTimeTypeName)
        End Function

        Public Shared Function DebugCategory() As String
            Return NameOf(DebugCategory)
        End Function

        Public Shared Function DefaultFieldGroup() As String
            Return NameOf(DefaultFieldGroup)
        End Function

        Public Shared Function DefaultListName() As String
            Return NameOf(DefaultListName)
        End Function

        Public Shared Function DefaultRowLimit() As String
            Return NameOf(DefaultRowLimit)
        End Function

        Public Shared Function DefaultTypeAsText() As String
            Return NameOf(DefaultTypeAsText)
        End Function

        Public Shared Function DefaultTypeValue() As String
            Return NameOf(DefaultTypeValue)
        End Function

        Public Shared Function DefaultUserId() As String
            Return NameOf(DefaultUserId)
        End Function

        Public Shared Function DefaultValidationField() As String
            Return NameOf(DefaultValidationField)
        End Function

        Public Shared Function DefaultZoneId() As String
            Return NameOf(DefaultZoneId)
        End Function

        Public Shared Function DefaultZoneName() As String
            Return NameOf(DefaultZoneName)
        End Function

        Public Shared Function DeleteVersionsMethod() As String
            Return NameOf(DeleteVersionsMethod)
        End Function

        Public Shared Function DelimitedFieldType() As String
            Return NameOf(DelimitedFieldType)
        End Function

        Public Shared Function DelimiterEnd() As String
            Return NameOf(DelimiterEnd)
        End Function

        Public Shared Function DelimiterMiddle() As String
            Return NameOf(DelimiterMiddle)
        End Function

        Public Shared Function DelimiterPrefix() As String
            Return NameOf(DelimiterPrefix)
        End Function

        Public Shared Function DelimiterReplacement() As String
            Return NameOf(DelimiterReplacement)
        End Function

        Public Shared Function DelimiterStart() As String
            Return NameOf(DelimiterStart)
        End Function

        Public Shared Function Department() As String
            Return NameOf(Department)
        End Function

        Public Shared Function DetectSearchServiceFailed() As String
            Return NameOf(DetectSearchServiceFailed)
        End Function

        Public Shared Function DiscardButton() As String
            Return NameOf(DiscardButton)
        End Function

        Public Shared Function DiscussionBoardType() As String
            Return NameOf(DiscussionBoardType)
        End Function

        Public Shared Function DisplayName() As String
            Return NameOf(DisplayName)
        End Function

        Public Shared Function DisplayNameKey() As String
            Return NameOf(DisplayNameKey)
        End Function

        Public Shared Function DisplayNameReplaceText() As String
            Return NameOf(DisplayNameReplaceText)
        End Function

        Public Shared Function DisplayNameSearchText() As String
            Return NameOf(DisplayNameSearchText)
        End Function

        Public Shared Function DocumentLibraryType() As String
            Return NameOf(DocumentLibraryType)
        End Function

        Public Shared Function DoubleOptionInvalidValue() As String
            Return NameOf(DoubleOptionInvalidValue)
        End Function

        Public Shared Function EditorField() As String
            Return NameOf(EditorField)
        End Function

        Public Shared Function EditorFieldName() As String
            Return NameOf(EditorFieldName)
        End Function

        Public Shared Function EditorKey() As String
            Return NameOf(EditorKey)
        End Function

        Public Shared Function Email() As String
            Return NameOf(Email)
        End Function

        Public Shared Function EmptyText() As String
            Return NameOf(EmptyText)
        End Function

        Public Shared Function EnableBestBetsEnd() As String
            Return NameOf(EnableBestBetsEnd)
        End Function

        Public Shared Function EnableBestBetsStart() As String
            Return NameOf(EnableBestBetsStart)
        End Function

        Public Shared Function EnableHighlightingEnd() As String
            Return NameOf(EnableHighlightingEnd)
        End Function

        Public Shared Function EnableHighlightingStart() As String
            Return NameOf(EnableHighlightingStart)
        End Function

        Public Shared Function EnablePersonalizationEnd() As String
            Return NameOf(EnablePersonalizationEnd)
        End Function

        Public Shared Function EnablePersonalizationStart() As String
            Return NameOf(EnablePersonalizationStart)
        End Function

        Public Shared Function EnableQueryRulesEnd() As String
            Return NameOf(EnableQueryRulesEnd)
        End Function

        Public Shared Function EnableQueryRulesStart() As String
            Return NameOf(EnableQueryRulesStart)
        End Function

        Public Shared Function EnableStemmingEnd() As String
            Return NameOf(EnableStemmingEnd)
        End Function

        Public Shared Function EnableStemmingStart() As String
            Return NameOf(EnableStemmingStart)
        End Function

        Public Shared Function EncodedPathSeparator() As String
            Return NameOf(EncodedPathSeparator)
        End Function

        Public Shared Function EndDateFieldName() As String
            Return NameOf(EndDateFieldName)
        End Function

        Public Shared Function EnsureRoleDefinitionFailed() As String
            Return NameOf(EnsureRoleDefinitionFailed)
        End Function

        Public Shared Function EnterSearchTextMessage() As String
            Return NameOf(EnterSearchTextMessage)
        End Function

        Public Shared Function EnterpriseSearchProbe() As String
            Return NameOf(EnterpriseSearchProbe)
        End Function

        Public Shared Function EntityIdAttribute() As String
            Return NameOf(EntityIdAttribute)
        End Function

        Public Shared Function EquivalentFieldCheckFailed() As String
            Return NameOf(EquivalentFieldCheckFailed)
        End Function

        Public Shared Function ErrorCategory() As String
            Return NameOf(ErrorCategory)
        End Function

        Public Shared Function ErrorDetailFormat() As String
            Return NameOf(ErrorDetailFormat)
        End Function

        Public Shared Function ErrorMessageEnd() As String
            Return NameOf(ErrorMessageEnd)
        End Function

        Public Shared Function ErrorSeparator() As String
            Return NameOf(ErrorSeparator)
        End Function

        Public Shared Function ErrorWhileAddingList() As String
            Return NameOf(ErrorWhileAddingList)
        End Function

        Public Shared Function ErrorWhileDeletingAttachment() As String
            Return NameOf(ErrorWhileDeletingAttachment)
        End Function

        Public Shared Function ErrorWhileDeletingList() As String
            Return NameOf(ErrorWhileDeletingList)
        End Function

        Public Shared Function ErrorWhileDeletingView() As String
            Return NameOf(ErrorWhileDeletingView)
        End Function

        Public Shared Function ErrorWhileUpdatingList() As String
            Return NameOf(ErrorWhileUpdatingList)
        End Function

        Public Shared Function ErrorWhileUpdatingView() As String
            Return NameOf(ErrorWhileUpdatingView)
        End Function

        Public Shared Function EventsType() As String
            Return NameOf(EventsType)
        End Function

        Public Shared Function ExactFilter() As String
            Return NameOf(ExactFilter)
        End Function

        Public Shared Function ExactSort() As String
            Return NameOf(ExactSort)
        End Function

        Public Shared Function ExampleLabel() As String
            Return NameOf(ExampleLabel)
        End Function

        Public Shared Function Example_eg() As String
            Return NameOf(Example_eg)
        End Function

        Public Shared Function ExcelDocumentsType() As String
            Return NameOf(ExcelDocumentsType)
        End Function

        Public Shared Function ExcludedField1() As String
            Return NameOf(ExcludedField1)
        End Function

        Public Shared Function ExcludedField10() As String
            Return NameOf(ExcludedField10)
        End Function

        Public Shared Function ExcludedField11() As String
            Return NameOf(ExcludedField11)
        End Function

        Public Shared Function ExcludedField2() As String
            Return NameOf(ExcludedField2)
        End Function

        Public Shared Function ExcludedField3() As String
            Return NameOf(ExcludedField3)
        End Function

        Public Shared Function ExcludedField4() As String
            Return NameOf(ExcludedField4)
        End Function

        Public Shared Function ExcludedField5() As String
            Return NameOf(ExcludedField5)
        End Function

        Public Shared Function ExcludedField6() As String
            Return NameOf(ExcludedField6)
        End Function

        Public Shared Function ExcludedField7() As String
            Return NameOf(ExcludedField7)
        End Function

        Public Shared Function ExcludedField8() As String
            Return NameOf(ExcludedField8)
        End Function

        Public Shared Function ExcludedField9() As String
            Return NameOf(ExcludedField9)
        End Function

        Public Shared Function ExportFieldsError() As String
            Return NameOf(ExportFieldsError)
        End Function

        Public Shared Function FailedWebPartTitle() As String
            Return NameOf(FailedWebPartTitle)
        End Function

        Public Shared Function FalseText1() As String
            Return NameOf(FalseText1)
        End Function

        Public Shared Function FalseText2() As String
            Return NameOf(FalseText2)
        End Function

        Public Shared Function FalseValue() As String
            Return NameOf(FalseValue)
        End Function

        Public Shared Function FeatureId() As String
            Return NameOf(FeatureId)
        End Function

        Public Shared Function FetchListItemsLogMethod() As String
            Return NameOf(FetchListItemsLogMethod)
        End Function

        Public Shared Function FieldCollectionOnWeb() As String
            Return NameOf(FieldCollectionOnWeb)
        End Function

        Public Shared Function FieldCompareFailed() As String
            Return NameOf(FieldCompareFailed)
        End Function

        Public Shared Function FieldInvalidValue() As String
            Return NameOf(FieldInvalidValue)
        End Function

        Public Shared Function FieldLogTitle() As String
            Return NameOf(FieldLogTitle)
        End Function

        Public Shared Function FieldNameProperty() As String
            Return NameOf(FieldNameProperty)
        End Function

        Public Shared Function FieldQueryStart() As String
            Return NameOf(FieldQueryStart)
        End Function

        Public Shared Function FieldQueryValue() As String
            Return NameOf(FieldQueryValue)
        End Function

        Public Shared Function FieldRefClosing() As String
            Return NameOf(FieldRefClosing)
        End Function

        Public Shared Function FieldRefEnd() As String
            Return NameOf(FieldRefEnd)
        End Function

        Public Shared Function FieldRefStart() As String
            Return NameOf(FieldRefStart)
        End Function

        Public Shared Function FieldValueLabel() As String
            Return NameOf(FieldValueLabel)
        End Function

        Public Shared Function FieldValueMessage() As String
            Return NameOf(FieldValueMessage)
        End Function

        Public Shared Function FieldValueProperty() As String
            Return NameOf(FieldValueProperty)
        End Function

        Public Shared Function FieldsTag() As String
            Return NameOf(FieldsTag)
        End Function

        Public Shared Function FieldsXPath() As String
            Return NameOf(FieldsXPath)
        End Function

        Public Shared Function FieldsXmlEnd() As String
            Return NameOf(FieldsXmlEnd)
        End Function

        Public Shared Function FieldsXmlStart() As String
            Return NameOf(FieldsXmlStart)
        End Function

        Public Shared Function FileNameFieldName1() As String
            Return NameOf(FileNameFieldName1)
        End Function

        Public Shared Function FileNameFieldName2() As String
            Return NameOf(FileNameFieldName2)
        End Function

        Public Shared Function FileNameFieldName3() As String
            Return NameOf(FileNameFieldName3)
        End Function

        Public Shared Function FileRefAttribute() As String
            Return NameOf(FileRefAttribute)
        End Function

        Public Shared Function FileVersionLogSource() As String
            Return NameOf(FileVersionLogSource)
        End Function

        Public Shared Function FilesOnlyScopeXml() As String
            Return NameOf(FilesOnlyScopeXml)
        End Function

        Public Shared Function FillTableError() As String
            Return NameOf(FillTableError)
        End Function

        Public Shared Function FilterEnd() As String
            Return NameOf(FilterEnd)
        End Function

        Public Shared Function Find() As String
            Return NameOf(Find)
        End Function

        Public Shared Function FindLabel() As String
            Return NameOf(FindLabel)
        End Function

        Public Shared Function FindObjectError() As String
            Return NameOf(FindObjectError)
        End Function

        Public Shared Function FindPeopleTextBox() As String
            Return NameOf(FindPeopleTextBox)
        End Function

        Public Shared Function FindPrincipalDetail() As String
            Return NameOf(FindPrincipalDetail)
        End Function

        Public Shared Function FindPrincipalMessage() As String
            Return NameOf(FindPrincipalMessage)
        End Function

        Public Shared Function FindPrincipalsFailed() As String
            Return NameOf(FindPrincipalsFailed)
        End Function

        Public Shared Function FindRootFailedMessage() As String
            Return NameOf(FindRootFailedMessage)
        End Function

        Public Shared Function FindUsersByIdLabel() As String
            Return NameOf(FindUsersByIdLabel)
        End Function

        Public Shared Function FindUsersMessage() As String
            Return NameOf(FindUsersMessage)
        End Function

        Public Shared Function FindValueContext() As String
            Return NameOf(FindValueContext)
        End Function

        Public Shared Function FindValueError() As String
            Return NameOf(FindValueError)
        End Function

        Public Shared Function FindXmlEntryFailedMessage() As String
            Return NameOf(FindXmlEntryFailedMessage)
        End Function

        Public Shared Function FirstResultField() As String
            Return NameOf(FirstResultField)
        End Function

        Public Shared Function FolderKey() As String
            Return NameOf(FolderKey)
        End Function

        Public Shared Function FolderLinkMarker() As String
            Return NameOf(FolderLinkMarker)
        End Function

        Public Shared Function FolderOptionEnd() As String
            Return NameOf(FolderOptionEnd)
        End Function

        Public Shared Function FolderOptionStart() As String
            Return NameOf(FolderOptionStart)
        End Function

        Public Shared Function FolderSuffix() As String
            Return NameOf(FolderSuffix)
        End Function

        Public Shared Function FolderTypeSuffix() As String
            Return NameOf(FolderTypeSuffix)
        End Function

        Public Shared Function FolderUrlAttribute() As String
            Return NameOf(FolderUrlAttribute)
        End Function

        Public Shared Function FolderUrlProperty() As String
            Return NameOf(FolderUrlProperty)
        End Function

        Public Shared Function FormLibraryType() As String
            Return NameOf(FormLibraryType)
        End Function

        Public Shared Function FormTitle() As String
            Return NameOf(FormTitle)
        End Function

        Public Shared Function FormattedEnableStemming() As String
            Return NameOf(FormattedEnableStemming)
        End Function

        Public Shared Function FormattedQuerySeparator() As String
            Return NameOf(FormattedQuerySeparator)
        End Function

        Public Shared Function FormattedRowLimitPrefix() As String
            Return NameOf(FormattedRowLimitPrefix)
        End Function

        Public Shared Function FormattedSearchQueryError() As String
            Return NameOf(FormattedSearchQueryError)
        End Function

        Public Shared Function FormattedSortByRelevance() As String
            Return NameOf(FormattedSortByRelevance)
        End Function

        Public Shared Function FormattedStartRowPrefix() As String
            Return NameOf(FormattedStartRowPrefix)
        End Function

        Public Shared Function FormattedTrimDuplicates() As String
            Return NameOf(FormattedTrimDuplicates)
        End Function

        Public Shared Function FrameLinkElement() As String
            Return NameOf(FrameLinkElement)
        End Function

        Public Shared Function FrameLinkMarker() As String
            Return NameOf(FrameLinkMarker)
        End Function

        Public Shared Function GenericListType() As String
            Return NameOf(GenericListType)
        End Function

        Public Shared Function GeolocationFieldType() As String
            Return NameOf(GeolocationFieldType)
        End Function

        Public Shared Function GetFileError() As String
            Return NameOf(GetFileError)
        End Function

        Public Shared Function GetFolderError() As String
            Return NameOf(GetFolderError)
        End Function

        Public Shared Function GetListByIdCompleted() As String
            Return NameOf(GetListByIdCompleted)
        End Function

        Public Shared Function GetListByIdError() As String
            Return NameOf(GetListByIdError)
        End Function

        Public Shared Function GetListByNameCompleted() As String
            Return NameOf(GetListByNameCompleted)
        End Function

        Public Shared Function GetListItemError() As String
            Return NameOf(GetListItemError)
        End Function

        Public Shared Function GetPermissionsFailed() As String
            Return NameOf(GetPermissionsFailed)
        End Function

        Public Shared Function GetRemoteObjectError() As String
            Return NameOf(GetRemoteObjectError)
        End Function

        Public Shared Function GetRemoteObjectLabel() As String
            Return NameOf(GetRemoteObjectLabel)
        End Function

        Public Shared Function GetSiteInfoMethod() As String
            Return NameOf(GetSiteInfoMethod)
        End Function

        Public Shared Function GetTermSetsFailed() As String
            Return NameOf(GetTermSetsFailed)
        End Function

        Public Shared Function GetTermsByLabelFailed() As String
            Return NameOf(GetTermsByLabelFailed)
        End Function

        Public Shared Function GetWebFailed() As String
            Return NameOf(GetWebFailed)
        End Function

        Public Shared Function GroupCollectionContext() As String
            Return NameOf(GroupCollectionContext)
        End Function

        Public Shared Function GroupError() As String
            Return NameOf(GroupError)
        End Function

        Public Shared Function GroupLogSource() As String
            Return NameOf(GroupLogSource)
        End Function

        Public Shared Function GroupOwnerType() As String
            Return NameOf(GroupOwnerType)
        End Function

        Public Shared Function GroupPropertyKey1() As String
            Return NameOf(GroupPropertyKey1)
        End Function

        Public Shared Function GroupPropertyKey10() As String
            Return NameOf(GroupPropertyKey10)
        End Function

        Public Shared Function GroupPropertyKey11() As String
            Return NameOf(GroupPropertyKey11)
        End Function

        Public Shared Function GroupPropertyKey12() As String
            Return NameOf(GroupPropertyKey12)
        End Function

        Public Shared Function GroupPropertyKey2() As String
            Return NameOf(GroupPropertyKey2)
        End Function

        Public Shared Function GroupPropertyKey3() As String
            Return NameOf(GroupPropertyKey3)
        End Function

        Public Shared Function GroupPropertyKey4() As String
            Return NameOf(GroupPropertyKey4)
        End Function

        Public Shared Function GroupPropertyKey5() As String
            Return NameOf(GroupPropertyKey5)
        End Function

        Public Shared Function GroupPropertyKey6() As String
            Return NameOf(GroupPropertyKey6)
        End Function

        Public Shared Function GroupPropertyKey7() As String
            Return NameOf(GroupPropertyKey7)
        End Function

        Public Shared Function GroupPropertyKey8() As String
            Return NameOf(GroupPropertyKey8)
        End Function

        Public Shared Function GroupPropertyKey9() As String
            Return NameOf(GroupPropertyKey9)
        End Function

        Public Shared Function GroupPropertyValue1() As String
            Return NameOf(GroupPropertyValue1)
        End Function

        Public Shared Function GroupPropertyValue10() As String
            Return NameOf(GroupPropertyValue10)
        End Function

        Public Shared Function GroupPropertyValue11() As String
            Return NameOf(GroupPropertyValue11)
        End Function

        Public Shared Function GroupPropertyValue12() As String
            Return NameOf(GroupPropertyValue12)
        End Function

        Public Shared Function GroupPropertyValue2() As String
            Return NameOf(GroupPropertyValue2)
        End Function

        Public Shared Function GroupPropertyValue3() As String
            Return NameOf(GroupPropertyValue3)
        End Function

        Public Shared Function GroupPropertyValue4() As String
            Return NameOf(GroupPropertyValue4)
        End Function

        Public Shared Function GroupPropertyValue5() As String
            Return NameOf(GroupPropertyValue5)
        End Function

        Public Shared Function GroupPropertyValue6() As String
            Return NameOf(GroupPropertyValue6)
        End Function

        Public Shared Function GroupPropertyValue7() As String
            Return NameOf(GroupPropertyValue7)
        End Function

        Public Shared Function GroupPropertyValue8() As String
            Return NameOf(GroupPropertyValue8)
        End Function

        Public Shared Function GroupPropertyValue9() As String
            Return NameOf(GroupPropertyValue9)
        End Function

        Public Shared Function GroupUpdateFailed() As String
            Return NameOf(GroupUpdateFailed)
        End Function

        Public Shared Function Group_ico() As String
            Return NameOf(Group_ico)
        End Function

        Public Shared Function GuidPrefix() As String
            Return NameOf(GuidPrefix)
        End Function

        Public Shared Function GuidSuffix() As String
            Return NameOf(GuidSuffix)
        End Function

        Public Shared Function HiddenAttribute() As String
            Return NameOf(HiddenAttribute)
        End Function

        Public Shared Function HiddenFromFormAttribute() As String
            Return NameOf(HiddenFromFormAttribute)
        End Function

        Public Shared Function HomePageSuffix() As String
            Return NameOf(HomePageSuffix)
        End Function

        Public Shared Function Icon() As String
            Return NameOf(Icon)
        End Function

        Public Shared Function IdAttribute() As String
            Return NameOf(IdAttribute)
        End Function

        Public Shared Function IdDecoration() As String
            Return NameOf(IdDecoration)
        End Function

        Public Shared Function IdDecorationReplacement() As String
            Return NameOf(IdDecorationReplacement)
        End Function

        Public Shared Function IdField() As String
            Return NameOf(IdField)
        End Function

        Public Shared Function IdQueryStart() As String
            Return NameOf(IdQueryStart)
        End Function

        Public Shared Function IdSeparator() As String
            Return NameOf(IdSeparator)
        End Function

        Public Shared Function IdViewFieldsXml() As String
            Return NameOf(IdViewFieldsXml)
        End Function

        Public Shared Function IgnoredServerError() As String
            Return NameOf(IgnoredServerError)
        End Function

        Public Shared Function ImageLinkKey() As String
            Return NameOf(ImageLinkKey)
        End Function

        Public Shared Function ImageLinkUpdated() As String
            Return NameOf(ImageLinkUpdated)
        End Function

        Public Shared Function ImageWebPartMarker() As String
            Return NameOf(ImageWebPartMarker)
        End Function

        Public Shared Function ImportPrefix() As String
            Return NameOf(ImportPrefix)
        End Function

        Public Shared Function ImportSucceededSuffix() As String
            Return NameOf(ImportSucceededSuffix)
        End Function

        Public Shared Function IndentCharacter() As String
            Return NameOf(IndentCharacter)
        End Function

        Public Shared Function InnerErrorLabel() As String
            Return NameOf(InnerErrorLabel)
        End Function

        Public Shared Function IntegerFieldType() As String
            Return NameOf(IntegerFieldType)
        End Function

        Public Shared Function InvalidChoiceMessage1() As String
            Return NameOf(InvalidChoiceMessage1)
        End Function

        Public Shared Function InvalidChoiceMessage2() As String
            Return NameOf(InvalidChoiceMessage2)
        End Function

        Public Shared Function InvalidChoiceMessage3() As String
            Return NameOf(InvalidChoiceMessage3)
        End Function

        Public Shared Function InvalidChoicesMessage1() As String
            Return NameOf(InvalidChoicesMessage1)
        End Function

        Public Shared Function InvalidChoicesMessage2() As String
            Return NameOf(InvalidChoicesMessage2)
        End Function

        Public Shared Function InvalidDateMessage() As String
            Return NameOf(InvalidDateMessage)
        End Function

        Public Shared Function InvalidGeolocationMessage1() As String
            Return NameOf(InvalidGeolocationMessage1)
        End Function

        Public Shared Function InvalidGeolocationMessage2() As String
            Return NameOf(InvalidGeolocationMessage2)
        End Function

        Public Shared Function InvalidLatitudeMessage() As String
            Return NameOf(InvalidLatitudeMessage)
        End Function

        Public Shared Function InvalidLongitudeMessage() As String
            Return NameOf(InvalidLongitudeMessage)
        End Function

        Public Shared Function InvalidNumberMessage() As String
            Return NameOf(InvalidNumberMessage)
        End Function

        Public Shared Function InvalidUrlMessage() As String
            Return NameOf(InvalidUrlMessage)
        End Function

        Public Shared Function InvalidValueSeparator() As String
            Return NameOf(InvalidValueSeparator)
        End Function

        Public Shared Function IsActiveAttribute() As String
            Return NameOf(IsActiveAttribute)
        End Function

        Public Shared Function IsRootAttribute() As String
            Return NameOf(IsRootAttribute)
        End Function

        Public Shared Function IssuesType() As String
            Return NameOf(IssuesType)
        End Function

        Public Shared Function ItemExistsStatus() As String
            Return NameOf(ItemExistsStatus)
        End Function

        Public Shared Function ItemIdFieldName() As String
            Return NameOf(ItemIdFieldName)
        End Function

        Public Shared Function ItemIdKey() As String
            Return NameOf(ItemIdKey)
        End Function

        Public Shared Function ItemValueMessage() As String
            Return NameOf(ItemValueMessage)
        End Function

        Public Shared Function ItemViewFieldsXml() As String
            Return NameOf(ItemViewFieldsXml)
        End Function

        Public Shared Function ItemsFoundSuffix() As String
            Return NameOf(ItemsFoundSuffix)
        End Function

        Public Shared Function KPIListType() As String
            Return NameOf(KPIListType)
        End Function

        Public Shared Function KeywordEnd() As String
            Return NameOf(KeywordEnd)
        End Function

        Public Shared Function KeywordIgnored() As String
            Return NameOf(KeywordIgnored)
        End Function

        Public Shared Function KeywordPrefix() As String
            Return NameOf(KeywordPrefix)
        End Function

        Public Shared Function KeywordSeparator() As String
            Return NameOf(KeywordSeparator)
        End Function

        Public Shared Function KeywordSourceField() As String
            Return NameOf(KeywordSourceField)
        End Function

        Public Shared Function KeywordSourceLabel() As String
            Return NameOf(KeywordSourceLabel)
        End Function

        Public Shared Function KeywordStart() As String
            Return NameOf(KeywordStart)
        End Function

        Public Shared Function KeywordTargetField() As String
            Return NameOf(KeywordTargetField)
        End Function

        Public Shared Function KeywordTargetLabel() As String
            Return NameOf(KeywordTargetLabel)
        End Function

        Public Shared Function LabelAttribute() As String
            Return NameOf(LabelAttribute)
        End Function

        Public Shared Function LabelError() As String
            Return NameOf(LabelError)
        End Function

        Public Shared Function LabelFieldKey() As String
            Return NameOf(LabelFieldKey)
        End Function

        Public Shared Function LabelMatchesXPathFormat() As String
            Return NameOf(LabelMatchesXPathFormat)
        End Function

        Public Shared Function LabelServiceError() As String
            Return NameOf(LabelServiceError)
        End Function

        Public Shared Function LabelXPathFormat() As String
            Return NameOf(LabelXPathFormat)
        End Function

        Public Shared Function LanguageCheckFailedMessage() As String
            Return NameOf(LanguageCheckFailedMessage)
        End Function

        Public Shared Function LeftSlash() As String
            Return NameOf(LeftSlash)
        End Function

        Public Shared Function LegacyCreatedAttribute() As String
            Return NameOf(LegacyCreatedAttribute)
        End Function

        Public Shared Function LegacyFieldName1() As String
            Return NameOf(LegacyFieldName1)
        End Function

        Public Shared Function LegacyFieldName2() As String
            Return NameOf(LegacyFieldName2)
        End Function

        Public Shared Function LegacyFieldName3() As String
            Return NameOf(LegacyFieldName3)
        End Function

        Public Shared Function LegacyFieldName4() As String
            Return NameOf(LegacyFieldName4)
        End Function

        Public Shared Function LegacyFieldName5() As String
            Return NameOf(LegacyFieldName5)
        End Function

        Public Shared Function LibraryCheckInMessage() As String
            Return NameOf(LibraryCheckInMessage)
        End Function

        Public Shared Function LibraryCheckOutMessage() As String
            Return NameOf(LibraryCheckOutMessage)
        End Function

        Public Shared Function LibraryDeleteItem() As String
            Return NameOf(LibraryDeleteItem)
        End Function

        Public Shared Function LibraryException() As String
            Return NameOf(LibraryException)
        End Function

        Public Shared Function LibraryExceptionCustomMessage() As String
            Return NameOf(LibraryExceptionCustomMessage)
        End Function

        Public Shared Function LibraryServerException() As String
            Return NameOf(LibraryServerException)
        End Function

        Public Shared Function LibraryServerExceptionCustomMessage() As String
            Return NameOf(LibraryServerExceptionCustomMessage)
        End Function

        Public Shared Function LibraryUndoCheckOutMessage() As String
            Return NameOf(LibraryUndoCheckOutMessage)
        End Function

        Public Shared Function LicenseErrorReplacement() As String
            Return NameOf(LicenseErrorReplacement)
        End Function

        Public Shared Function LicenseErrorText() As String
            Return NameOf(LicenseErrorText)
        End Function

        Public Shared Function LineEnd() As String
            Return NameOf(LineEnd)
        End Function

        Public Shared Function LineEndToken() As String
            Return NameOf(LineEndToken)
        End Function

        Public Shared Function LinkErrorMessage() As String
            Return NameOf(LinkErrorMessage)
        End Function

        Public Shared Function LinkLabel() As String
            Return NameOf(LinkLabel)
        End Function

        Public Shared Function LinkMappingError() As String
            Return NameOf(LinkMappingError)
        End Function

        Public Shared Function LinkModeValue() As String
            Return NameOf(LinkModeValue)
        End Function

        Public Shared Function LinkUrlLabel() As String
            Return NameOf(LinkUrlLabel)
        End Function

        Public Shared Function LinkedItemJson1() As String
            Return NameOf(LinkedItemJson1)
        End Function

        Public Shared Function LinkedItemJson2() As String
            Return NameOf(LinkedItemJson2)
        End Function

        Public Shared Function LinkedItemJson3() As String
            Return NameOf(LinkedItemJson3)
        End Function

        Public Shared Function LinkedItemJson4() As String
            Return NameOf(LinkedItemJson4)
        End Function

        Public Shared Function LinkedItemNotFoundMessage() As String
            Return NameOf(LinkedItemNotFoundMessage)
        End Function

        Public Shared Function LinkedItemOtherSiteMessage() As String
            Return NameOf(LinkedItemOtherSiteMessage)
        End Function

        Public Shared Function LinkedItemsFieldType() As String
            Return NameOf(LinkedItemsFieldType)
        End Function

        Public Shared Function LinkedItemsSplitPattern() As String
            Return NameOf(LinkedItemsSplitPattern)
        End Function

        Public Shared Function LinksType() As String
            Return NameOf(LinksType)
        End Function

        Public Shared Function ListByIdLabel() As String
            Return NameOf(ListByIdLabel)
        End Function

        Public Shared Function ListByNameLabel() As String
            Return NameOf(ListByNameLabel)
        End Function

        Public Shared Function ListCollectionError() As String
            Return NameOf(ListCollectionError)
        End Function

        Public Shared Function ListCompareLabel() As String
            Return NameOf(ListCompareLabel)
        End Function

        Public Shared Function ListEntryFailed() As String
            Return NameOf(ListEntryFailed)
        End Function

        Public Shared Function ListEntryPrefix() As String
            Return NameOf(ListEntryPrefix)
        End Function

        Public Shared Function ListFolderKey() As String
            Return NameOf(ListFolderKey)
        End Function

        Public Shared Function ListFolderMarker() As String
            Return NameOf(ListFolderMarker)
        End Function

        Public Shared Function ListFoundMessage() As String
            Return NameOf(ListFoundMessage)
        End Function

        Public Shared Function ListGuidProperty() As String
            Return NameOf(ListGuidProperty)
        End Function

        Public Shared Function ListIdElement() As String
            Return NameOf(ListIdElement)
        End Function

        Public Shared Function ListIdKey() As String
            Return NameOf(ListIdKey)
        End Function

        Public Shared Function ListIdPrefix() As String
            Return NameOf(ListIdPrefix)
        End Function

        Public Shared Function ListIdSuffix() As String
            Return NameOf(ListIdSuffix)
        End Function

        Public Shared Function ListItemCommand() As String
            Return NameOf(ListItemCommand)
        End Function

        Public Shared Function ListItemCommandMethod() As String
            Return NameOf(ListItemCommandMethod)
        End Function

        Public Shared Function ListItemQuery() As String
            Return NameOf(ListItemQuery)
        End Function

        Public Shared Function ListLinkLabel() As String
            Return NameOf(ListLinkLabel)
        End Function

        Public Shared Function ListLinkLogMessage() As String
            Return NameOf(ListLinkLogMessage)
        End Function

        Public Shared Function ListLinkMarker() As String
            Return NameOf(ListLinkMarker)
        End Function

        Public Shared Function ListLocationFailed() As String
            Return NameOf(ListLocationFailed)
        End Function

        Public Shared Function ListLocationPrefix() As String
            Return NameOf(ListLocationPrefix)
        End Function

        Public Shared Function ListMappingTitle() As String
            Return NameOf(ListMappingTitle)
        End Function

        Public Shared Function ListMetadataFailed() As String
            Return NameOf(ListMetadataFailed)
        End Function

        Public Shared Function ListMissingPrefix() As String
            Return NameOf(ListMissingPrefix)
        End Function

        Public Shared Function ListMissingSuffix() As String
            Return NameOf(ListMissingSuffix)
        End Function

        Public Shared Function ListNameElement() As String
            Return NameOf(ListNameElement)
        End Function

        Public Shared Function ListNameKey() As String
            Return NameOf(ListNameKey)
        End Function

        Public Shared Function ListNotFoundMessage() As String
            Return NameOf(ListNotFoundMessage)
        End Function

        Public Shared Function ListNotMappedPrefix() As String
            Return NameOf(ListNotMappedPrefix)
        End Function

        Public Shared Function ListNotMappedSuffix() As String
            Return NameOf(ListNotMappedSuffix)
        End Function

        Public Shared Function ListProcessPrefix() As String
            Return NameOf(ListProcessPrefix)
        End Function

        Public Shared Function ListPropertiesKey() As String
            Return NameOf(ListPropertiesKey)
        End Function

        Public Shared Function ListPropertyErrorMessage() As String
            Return NameOf(ListPropertyErrorMessage)
        End Function

        Public Shared Function ListPropertyLabel() As String
            Return NameOf(ListPropertyLabel)
        End Function

        Public Shared Function ListReferenceKey() As String
            Return NameOf(ListReferenceKey)
        End Function

        Public Shared Function ListReferenceLabel() As String
            Return NameOf(ListReferenceLabel)
        End Function

        Public Shared Function ListReferenceUpdated() As String
            Return NameOf(ListReferenceUpdated)
        End Function

        Public Shared Function ListSchemaMessage() As String
            Return NameOf(ListSchemaMessage)
        End Function

        Public Shared Function ListSeparator() As String
            Return NameOf(ListSeparator)
        End Function

        Public Shared Function ListUrlAttribute() As String
            Return NameOf(ListUrlAttribute)
        End Function

        Public Shared Function ListUrlProperty() As String
            Return NameOf(ListUrlProperty)
        End Function

        Public Shared Function ListViewKeyDown() As String
            Return NameOf(ListViewKeyDown)
        End Function

        Public Shared Function ListViewXmlProperty() As String
            Return NameOf(ListViewXmlProperty)
        End Function

        Public Shared Function ListsServicePath() As String
            Return NameOf(ListsServicePath)
        End Function

        Public Shared Function LoadSelectedItems() As String
            Return NameOf(LoadSelectedItems)
        End Function

        Public Shared Function LoadSettingsError() As String
            Return NameOf(LoadSettingsError)
        End Function

        Public Shared Function LoadTermMatchesFailed() As String
            Return NameOf(LoadTermMatchesFailed)
        End Function

        Public Shared Function LocationAttribute() As String
            Return NameOf(LocationAttribute)
        End Function

        Public Shared Function LogCategory() As String
            Return NameOf(LogCategory)
        End Function

        Public Shared Function LogChoiceDelimiterFound() As String
            Return NameOf(LogChoiceDelimiterFound)
        End Function

        Public Shared Function LogChoiceResult() As String
            Return NameOf(LogChoiceResult)
        End Function

        Public Shared Function LogChoiceSplitError() As String
            Return NameOf(LogChoiceSplitError)
        End Function

        Public Shared Function LogChoiceValue() As String
            Return NameOf(LogChoiceValue)
        End Function

        Public Shared Function LogLookupValue() As String
            Return NameOf(LogLookupValue)
        End Function

        Public Shared Function LogMessageCollectError() As String
            Return NameOf(LogMessageCollectError)
        End Function

        Public Shared Function LogMessageFieldError() As String
            Return NameOf(LogMessageFieldError)
        End Function

        Public Shared Function LogMessageMappingError() As String
            Return NameOf(LogMessageMappingError)
        End Function

        Public Shared Function LogMultiChoiceDelimiterFound() As String
            Return NameOf(LogMultiChoiceDelimiterFound)
        End Function

        Public Shared Function LogSource() As String
            Return NameOf(LogSource)
        End Function

        Public Shared Function LogSourceAddRecord() As String
            Return NameOf(LogSourceAddRecord)
        End Function

        Public Shared Function LogSourceCollector() As String
            Return NameOf(LogSourceCollector)
        End Function

        Public Shared Function LogTruncateMessage() As String
            Return NameOf(LogTruncateMessage)
        End Function

        Public Shared Function LogUserSource() As String
            Return NameOf(LogUserSource)
        End Function

        Public Shared Function LoginNameAttribute() As String
            Return NameOf(LoginNameAttribute)
        End Function

        Public Shared Function LookupFieldMissingDetail() As String
            Return NameOf(LookupFieldMissingDetail)
        End Function

        Public Shared Function LookupFieldMissingText() As String
            Return NameOf(LookupFieldMissingText)
        End Function

        Public Shared Function LookupFieldType() As String
            Return NameOf(LookupFieldType)
        End Function

        Public Shared Function LookupMultiFieldType() As String
            Return NameOf(LookupMultiFieldType)
        End Function

        Public Shared Function LookupMultiType() As String
            Return NameOf(LookupMultiType)
        End Function

        Public Shared Function LookupMultiTypeName() As String
            Return NameOf(LookupMultiTypeName)
        End Function

        Public Shared Function LookupNotFoundMessage() As String
            Return NameOf(LookupNotFoundMessage)
        End Function

        Public Shared Function LookupQueryOptionsXml() As String
            Return NameOf(LookupQueryOptionsXml)
        End Function

        Public Shared Function LookupTermValueFailed() As String
            Return NameOf(LookupTermValueFailed)
        End Function

        Public Shared Function LookupType() As String
            Return NameOf(LookupType)
        End Function

        Public Shared Function LookupTypeName() As String
            Return NameOf(LookupTypeName)
        End Function

        Public Shared Function LookupUserGroupEndLog() As String
            Return NameOf(LookupUserGroupEndLog)
        End Function

        Public Shared Function LookupUserGroupErrorLog() As String
            Return NameOf(LookupUserGroupErrorLog)
        End Function

        Public Shared Function LookupUserGroupLogMethod() As String
            Return NameOf(LookupUserGroupLogMethod)
        End Function

        Public Shared Function LookupUserGroupStartLog() As String
            Return NameOf(LookupUserGroupStartLog)
        End Function

        Public Shared Function METHOD_NAME_GETPERMCOLL() As String
            Return NameOf(METHOD_NAME_GETPERMCOLL)
        End Function

        Public Shared Function METHOD_NAME_GRP_GETUSERCOLL() As String
            Return NameOf(METHOD_NAME_GRP_GETUSERCOLL)
        End Function

        Public Shared Function METHOD_NAME_LOAD() As String
            Return NameOf(METHOD_NAME_LOAD)
        End Function

        Public Shared Function METHOD_NAME_SITE_GETROLECOLL() As String
            Return NameOf(METHOD_NAME_SITE_GETROLECOLL)
        End Function

        Public Shared Function MSG_GroupPermCollError() As String
            Return NameOf(MSG_GroupPermCollError)
        End Function

        Public Shared Function MSG_SecurityError() As String
            Return NameOf(MSG_SecurityError)
        End Function

        Public Shared Function MSG_USERCOLLERROR() As String
            Return NameOf(MSG_USERCOLLERROR)
        End Function

        Public Shared Function MSG_UserPermCollError() As String
            Return NameOf(MSG_UserPermCollError)
        End Function

        Public Shared Function MapSettingsError() As String
            Return NameOf(MapSettingsError)
        End Function

        Public Shared Function MappingError() As String
            Return NameOf(MappingError)
        End Function

        Public Shared Function MappingTitle() As String
            Return NameOf(MappingTitle)
        End Function

        Public Shared Function MatchingFieldFailed() As String
            Return NameOf(MatchingFieldFailed)
        End Function

        Public Shared Function MembershipSyncFailed() As String
            Return NameOf(MembershipSyncFailed)
        End Function

        Public Shared Function MessageEnd() As String
            Return NameOf(MessageEnd)
        End Function

        Public Shared Function MessagePrefix() As String
            Return NameOf(MessagePrefix)
        End Function

        Public Shared Function MetaDataElement() As String
            Return NameOf(MetaDataElement)
        End Function

        Public Shared Function MetadataFieldName() As String
            Return NameOf(MetadataFieldName)
        End Function

        Public Shared Function MissingDateMessage() As String
            Return NameOf(MissingDateMessage)
        End Function

        Public Shared Function MissingFieldsFailed() As String
            Return NameOf(MissingFieldsFailed)
        End Function

        Public Shared Function MissingLookupFieldMessage() As String
            Return NameOf(MissingLookupFieldMessage)
        End Function

        Public Shared Function MissingLookupListMessage() As String
            Return NameOf(MissingLookupListMessage)
        End Function

        Public Shared Function MissingUserMessage() As String
            Return NameOf(MissingUserMessage)
        End Function

        Public Shared Function ModerationCommentsField() As String
            Return NameOf(ModerationCommentsField)
        End Function

        Public Shared Function ModerationCommentsLabel() As String
            Return NameOf(ModerationCommentsLabel)
        End Function

        Public Shared Function ModerationStatusField() As String
            Return NameOf(ModerationStatusField)
        End Function

        Public Shared Function ModifiedAttribute() As String
            Return NameOf(ModifiedAttribute)
        End Function

        Public Shared Function ModifiedByFieldName() As String
            Return NameOf(ModifiedByFieldName)
        End Function

        Public Shared Function ModifiedByPropertyKey() As String
            Return NameOf(ModifiedByPropertyKey)
        End Function

        Public Shared Function ModifiedField() As String
            Return NameOf(ModifiedField)
        End Function

        Public Shared Function ModifiedFieldName() As String
            Return NameOf(ModifiedFieldName)
        End Function

        Public Shared Function ModifiedFieldNameAlt() As String
            Return NameOf(ModifiedFieldNameAlt)
        End Function

        Public Shared Function ModifiedKey() As String
            Return NameOf(ModifiedKey)
        End Function

        Public Shared Function ModuleName() As String
            Return NameOf(ModuleName)
        End Function

        Public Shared Function MultiChoiceFieldType() As String
            Return NameOf(MultiChoiceFieldType)
        End Function

        Public Shared Function MultiChoiceInvalidValue() As String
            Return NameOf(MultiChoiceInvalidValue)
        End Function

        Public Shared Function MultiChoiceType() As String
            Return NameOf(MultiChoiceType)
        End Function

        Public Shared Function MultiLookupFieldType() As String
            Return NameOf(MultiLookupFieldType)
        End Function

        Public Shared Function MultiLookupNotFoundMessage() As String
            Return NameOf(MultiLookupNotFoundMessage)
        End Function

        Public Shared Function MultiUserFieldType() As String
            Return NameOf(MultiUserFieldType)
        End Function

        Public Shared Function MultiUserNotFoundMessage() As String
            Return NameOf(MultiUserNotFoundMessage)
        End Function

        Public Shared Function MultiValueDelimiter() As String
            Return NameOf(MultiValueDelimiter)
        End Function

        Public Shared Function MultipleChoicesMessage() As String
            Return NameOf(MultipleChoicesMessage)
        End Function

        Public Shared Function MultipleUsersResolved() As String
            Return NameOf(MultipleUsersResolved)
        End Function

        Public Shared Function NameAttribute() As String
            Return NameOf(NameAttribute)
        End Function

        Public Shared Function NamePrefix() As String
            Return NameOf(NamePrefix)
        End Function

        Public Shared Function NameSeparator() As String
            Return NameOf(NameSeparator)
        End Function

        Public Shared Function NamespacePrefix() As String
            Return NameOf(NamespacePrefix)
        End Function

        Public Shared Function NamespaceUri() As String
            Return NameOf(NamespaceUri)
        End Function

        Public Shared Function NewFieldsElement() As String
            Return NameOf(NewFieldsElement)
        End Function

        Public Shared Function NewTermElement() As String
            Return NameOf(NewTermElement)
        End Function

        Public Shared Function NewTermIdAttribute() As String
            Return NameOf(NewTermIdAttribute)
        End Function

        Public Shared Function NewTermLabelAttribute() As String
            Return NameOf(NewTermLabelAttribute)
        End Function

        Public Shared Function NewTermParentIdAttribute() As String
            Return NameOf(NewTermParentIdAttribute)
        End Function

        Public Shared Function NewTermsElement() As String
            Return NameOf(NewTermsElement)
        End Function

        Public Shared Function NoLookupSchemaTypeName() As String
            Return NameOf(NoLookupSchemaTypeName)
        End Function

        Public Shared Function NoPermissionLevel() As String
            Return NameOf(NoPermissionLevel)
        End Function

        Public Shared Function NoVersionGapMessage() As String
            Return NameOf(NoVersionGapMessage)
        End Function

        Public Shared Function NoWebPartsRemoved() As String
            Return NameOf(NoWebPartsRemoved)
        End Function

        Public Shared Function NormalizeLookupError() As String
            Return NameOf(NormalizeLookupError)
        End Function

        Public Shared Function NotFoundValue() As String
            Return NameOf(NotFoundValue)
        End Function

        Public Shared Function NotMappedSuffix() As String
            Return NameOf(NotMappedSuffix)
        End Function

        Public Shared Function NoteFieldType() As String
            Return NameOf(NoteFieldType)
        End Function

        Public Shared Function NoteType() As String
            Return NameOf(NoteType)
        End Function

        Public Shared Function NumberFieldType() As String
            Return NameOf(NumberFieldType)
        End Function

        Public Shared Function OK() As String
            Return NameOf(OK)
        End Function

        Public Shared Function OKButton() As String
            Return NameOf(OKButton)
        End Function

        Public Shared Function ObjectTypeAttribute() As String
            Return NameOf(ObjectTypeAttribute)
        End Function

        Public Shared Function OnCollect() As String
            Return NameOf(OnCollect)
        End Function

        Public Shared Function OnOrBeforeFilter() As String
            Return NameOf(OnOrBeforeFilter)
        End Function

        Public Shared Function OnOrBeforeSort() As String
            Return NameOf(OnOrBeforeSort)
        End Function

        Public Shared Function OnlineStatus() As String
            Return NameOf(OnlineStatus)
        End Function

        Public Shared Function OpenBracket() As String
            Return NameOf(OpenBracket)
        End Function

        Public Shared Function OtherSiteLabel() As String
            Return NameOf(OtherSiteLabel)
        End Function

        Public Shared Function PageContentField() As String
            Return NameOf(PageContentField)
        End Function

        Public Shared Function PageContentFormat() As String
            Return NameOf(PageContentFormat)
        End Function

        Public Shared Function PageErrorSubject() As String
            Return NameOf(PageErrorSubject)
        End Function

        Public Shared Function PageExtension() As String
            Return NameOf(PageExtension)
        End Function

        Public Shared Function PageLabel() As String
            Return NameOf(PageLabel)
        End Function

        Public Shared Function PageSoapErrorSubject() As String
            Return NameOf(PageSoapErrorSubject)
        End Function

        Public Shared Function PageUrlCoreMarker() As String
            Return NameOf(PageUrlCoreMarker)
        End Function

        Public Shared Function PageUrlKey() As String
            Return NameOf(PageUrlKey)
        End Function

        Public Shared Function PageUrlLabel() As String
            Return NameOf(PageUrlLabel)
        End Function

        Public Shared Function PageUrlParserMarker() As String
            Return NameOf(PageUrlParserMarker)
        End Function

        Public Shared Function ParallelError() As String
            Return NameOf(ParallelError)
        End Function

        Public Shared Function ParallelServiceError() As String
            Return NameOf(ParallelServiceError)
        End Function

        Public Shared Function ParameterBindingsKey() As String
            Return NameOf(ParameterBindingsKey)
        End Function

        Public Shared Function ParentContentTypeId() As String
            Return NameOf(ParentContentTypeId)
        End Function

        Public Shared Function ParentListLocationFailed() As String
            Return NameOf(ParentListLocationFailed)
        End Function

        Public Shared Function ParentListLocationInnerFailed() As String
            Return NameOf(ParentListLocationInnerFailed)
        End Function

        Public Shared Function ParseTermFailed() As String
            Return NameOf(ParseTermFailed)
        End Function

        Public Shared Function ParseWidthsError() As String
            Return NameOf(ParseWidthsError)
        End Function

        Public Shared Function ParserNamespace() As String
            Return NameOf(ParserNamespace)
        End Function

        Public Shared Function PartTypeElement() As String
            Return NameOf(PartTypeElement)
        End Function

        Public Shared Function PartialColumnError() As String
            Return NameOf(PartialColumnError)
        End Function

        Public Shared Function PathAttribute() As String
            Return NameOf(PathAttribute)
        End Function

        Public Shared Function PathJoinFormat() As String
            Return NameOf(PathJoinFormat)
        End Function

        Public Shared Function PathSeparator() As String
            Return NameOf(PathSeparator)
        End Function

        Public Shared Function PeopleCollector() As String
            Return NameOf(PeopleCollector)
        End Function

        Public Shared Function PeopleImageList_ImageStream() As String
            Return NameOf(PeopleImageList_ImageStream)
        End Function

        Public Shared Function PeopleListView() As String
            Return NameOf(PeopleListView)
        End Function

        Public Shared Function PeoplePickerCaption() As String
            Return NameOf(PeoplePickerCaption)
        End Function

        Public Shared Function PeoplePickerFormName() As String
            Return NameOf(PeoplePickerFormName)
        End Function

        Public Shared Function PeopleServicePath() As String
            Return NameOf(PeopleServicePath)
        End Function

        Public Shared Function PermissionLevelPrefix() As String
            Return NameOf(PermissionLevelPrefix)
        End Function

        Public Shared Function PermissionObjectType() As String
            Return NameOf(PermissionObjectType)
        End Function

        Public Shared Function PickerListView() As String
            Return NameOf(PickerListView)
        End Function

        Public Shared Function PickerMenuStrip() As String
            Return NameOf(PickerMenuStrip)
        End Function

        Public Shared Function PictureLibraryType() As String
            Return NameOf(PictureLibraryType)
        End Function

        Public Shared Function PointFormat() As String
            Return NameOf(PointFormat)
        End Function

        Public Shared Function PointKeyword() As String
            Return NameOf(PointKeyword)
        End Function

        Public Shared Function PostHeader() As String
            Return NameOf(PostHeader)
        End Function

        Public Shared Function PostTitleDisplayName() As String
            Return NameOf(PostTitleDisplayName)
        End Function

        Public Shared Function PostTitleExcludedName() As String
            Return NameOf(PostTitleExcludedName)
        End Function

        Public Shared Function PowerPointPresentationType() As String
            Return NameOf(PowerPointPresentationType)
        End Function

        Public Shared Function PrimaryFieldName() As String
            Return NameOf(PrimaryFieldName)
        End Function

        Public Shared Function PrimaryPropertyKey() As String
            Return NameOf(PrimaryPropertyKey)
        End Function

        Public Shared Function PrimaryUserFieldKey() As String
            Return NameOf(PrimaryUserFieldKey)
        End Function

        Public Shared Function ProjectTasksType() As String
            Return NameOf(ProjectTasksType)
        End Function

        Public Shared Function PropertiesCopyError() As String
            Return NameOf(PropertiesCopyError)
        End Function

        Public Shared Function PropertiesElement() As String
            Return NameOf(PropertiesElement)
        End Function

        Public Shared Function PropertiesFound() As String
            Return NameOf(PropertiesFound)
        End Function

        Public Shared Function PropertiesKey() As String
            Return NameOf(PropertiesKey)
        End Function

        Public Shared Function PropertyElement() As String
            Return NameOf(PropertyElement)
        End Function

        Public Shared Function PropertyErrorMessage() As String
            Return NameOf(PropertyErrorMessage)
        End Function

        Public Shared Function PropertyLabel() As String
            Return NameOf(PropertyLabel)
        End Function

        Public Shared Function PropertyLogSubject() As String
            Return NameOf(PropertyLogSubject)
        End Function

        Public Shared Function PropertyMappingError() As String
            Return NameOf(PropertyMappingError)
        End Function

        Public Shared Function PropertyNameLabel() As String
            Return NameOf(PropertyNameLabel)
        End Function

        Public Shared Function PushError() As String
            Return NameOf(PushError)
        End Function

        Public Shared Function PushSoapError() As String
            Return NameOf(PushSoapError)
        End Function

        Public Shared Function QueryContextEnd() As String
            Return NameOf(QueryContextEnd)
        End Function

        Public Shared Function QueryElement() As String
            Return NameOf(QueryElement)
        End Function

        Public Shared Function QueryEnd() As String
            Return NameOf(QueryEnd)
        End Function

        Public Shared Function QueryKey() As String
            Return NameOf(QueryKey)
        End Function

        Public Shared Function QueryListItemValueLogMethod() As String
            Return NameOf(QueryListItemValueLogMethod)
        End Function

        Public Shared Function QueryOptionsElement() As String
            Return NameOf(QueryOptionsElement)
        End Function

        Public Shared Function QueryPacketEnd() As String
            Return NameOf(QueryPacketEnd)
        End Function

        Public Shared Function QueryPacketStart() As String
            Return NameOf(QueryPacketStart)
        End Function

        Public Shared Function QueryServicePath() As String
            Return NameOf(QueryServicePath)
        End Function

        Public Shared Function QueryStart() As String
            Return NameOf(QueryStart)
        End Function

        Public Shared Function QueryTextEnd() As String
            Return NameOf(QueryTextEnd)
        End Function

        Public Shared Function QueryTextStart() As String
            Return NameOf(QueryTextStart)
        End Function

        Public Shared Function QuoteSeparator() As String
            Return NameOf(QuoteSeparator)
        End Function

        Public Shared Function QuotedFieldType() As String
            Return NameOf(QuotedFieldType)
        End Function

        Public Shared Function QuotedPrefix() As String
            Return NameOf(QuotedPrefix)
        End Function

        Public Shared Function QuotedStart() As String
            Return NameOf(QuotedStart)
        End Function

        Public Shared Function QuotedSuffix() As String
            Return NameOf(QuotedSuffix)
        End Function

        Public Shared Function RankedAllDocumentsType() As String
            Return NameOf(RankedAllDocumentsType)
        End Function

        Public Shared Function RankedExcelDocumentsType() As String
            Return NameOf(RankedExcelDocumentsType)
        End Function

        Public Shared Function RankedPowerPointPresentationType() As String
            Return NameOf(RankedPowerPointPresentationType)
        End Function

        Public Shared Function RankedProperty1() As String
            Return NameOf(RankedProperty1)
        End Function

        Public Shared Function RankedProperty10() As String
            Return NameOf(RankedProperty10)
        End Function

        Public Shared Function RankedProperty11() As String
            Return NameOf(RankedProperty11)
        End Function

        Public Shared Function RankedProperty12() As String
            Return NameOf(RankedProperty12)
        End Function

        Public Shared Function RankedProperty13() As String
            Return NameOf(RankedProperty13)
        End Function

        Public Shared Function RankedProperty14() As String
            Return NameOf(RankedProperty14)
        End Function

        Public Shared Function RankedProperty15() As String
            Return NameOf(RankedProperty15)
        End Function

        Public Shared Function RankedProperty16() As String
            Return NameOf(RankedProperty16)
        End Function

        Public Shared Function RankedProperty17() As String
            Return NameOf(RankedProperty17)
        End Function

        Public Shared Function RankedProperty2() As String
            Return NameOf(RankedProperty2)
        End Function

        Public Shared Function RankedProperty3() As String
            Return NameOf(RankedProperty3)
        End Function

        Public Shared Function RankedProperty4() As String
            Return NameOf(RankedProperty4)
        End Function

        Public Shared Function RankedProperty5() As String
            Return NameOf(RankedProperty5)
        End Function

        Public Shared Function RankedProperty6() As String
            Return NameOf(RankedProperty6)
        End Function

        Public Shared Function RankedProperty7() As String
            Return NameOf(RankedProperty7)
        End Function

        Public Shared Function RankedProperty8() As String
            Return NameOf(RankedProperty8)
        End Function

        Public Shared Function RankedProperty9() As String
            Return NameOf(RankedProperty9)
        End Function

        Public Shared Function RankedQueryOptions() As String
            Return NameOf(RankedQueryOptions)
        End Function

        Public Shared Function RankedQueryStart() As String
            Return NameOf(RankedQueryStart)
        End Function

        Public Shared Function RankedQueryTextStart() As String
            Return NameOf(RankedQueryTextStart)
        End Function

        Public Shared Function RankedSearchQueryError() As String
            Return NameOf(RankedSearchQueryError)
        End Function

        Public Shared Function RankedWordDocumentsType() As String
            Return NameOf(RankedWordDocumentsType)
        End Function

        Public Shared Function ReadAttributeFailed() As String
            Return NameOf(ReadAttributeFailed)
        End Function

        Public Shared Function ReadByEmailCompleted() As String
            Return NameOf(ReadByEmailCompleted)
        End Function

        Public Shared Function ReadByEmailStarted() As String
            Return NameOf(ReadByEmailStarted)
        End Function

        Public Shared Function ReadByNameCompleted() As String
            Return NameOf(ReadByNameCompleted)
        End Function

        Public Shared Function ReadByNameStarted() As String
            Return NameOf(ReadByNameStarted)
        End Function

        Public Shared Function ReadByTitleCompleted() As String
            Return NameOf(ReadByTitleCompleted)
        End Function

        Public Shared Function ReadByTitleStarted() As String
            Return NameOf(ReadByTitleStarted)
        End Function

        Public Shared Function ReadVersionDateError() As String
            Return NameOf(ReadVersionDateError)
        End Function

        Public Shared Function ReadVersionsError() As String
            Return NameOf(ReadVersionsError)
        End Function

        Public Shared Function ReaderLogTitle() As String
            Return NameOf(ReaderLogTitle)
        End Function

        Public Shared Function RecordElementName() As String
            Return NameOf(RecordElementName)
        End Function

        Public Shared Function RecursiveAllScopeXml() As String
            Return NameOf(RecursiveAllScopeXml)
        End Function

        Public Shared Function RecursiveScopeXml() As String
            Return NameOf(RecursiveScopeXml)
        End Function

        Public Shared Function ReferenceMiddle() As String
            Return NameOf(ReferenceMiddle)
        End Function

        Public Shared Function ReferencePrefix() As String
            Return NameOf(ReferencePrefix)
        End Function

        Public Shared Function ReferenceSuffix() As String
            Return NameOf(ReferenceSuffix)
        End Function

        Public Shared Function RelativeUrlPrefix() As String
            Return NameOf(RelativeUrlPrefix)
        End Function

        Public Shared Function ReleaseSessionsError() As String
            Return NameOf(ReleaseSessionsError)
        End Function

        Public Shared Function ReleasingCopySession() As String
            Return NameOf(ReleasingCopySession)
        End Function

        Public Shared Function ReleasingSchemaSession() As String
            Return NameOf(ReleasingSchemaSession)
        End Function

        Public Shared Function Remove() As String
            Return NameOf(Remove)
        End Function

        Public Shared Function RemoveRoleDefinitionFailed() As String
            Return NameOf(RemoveRoleDefinitionFailed)
        End Function

        Public Shared Function RemoveSelectedPeople() As String
            Return NameOf(RemoveSelectedPeople)
        End Function

        Public Shared Function RemoveToolStripMenuItem() As String
            Return NameOf(RemoveToolStripMenuItem)
        End Function

        Public Shared Function RemovingPeopleStatus() As String
            Return NameOf(RemovingPeopleStatus)
        End Function

        Public Shared Function ReplacedTitleFormat() As String
            Return NameOf(ReplacedTitleFormat)
        End Function

        Public Shared Function ReportType() As String
            Return NameOf(ReportType)
        End Function

        Public Shared Function ResolveListItemFailed() As String
            Return NameOf(ResolveListItemFailed)
        End Function

        Public Shared Function ResolveObjectFailed() As String
            Return NameOf(ResolveObjectFailed)
        End Function

        Public Shared Function ResolveTermFailed() As String
            Return NameOf(ResolveTermFailed)
        End Function

        Public Shared Function ResolveUserFailedLabel() As String
            Return NameOf(ResolveUserFailedLabel)
        End Function

        Public Shared Function ResolveUserFromNameError() As String
            Return NameOf(ResolveUserFromNameError)
        End Function

        Public Shared Function ResolveUserIdError() As String
            Return NameOf(ResolveUserIdError)
        End Function

        Public Shared Function ResolveUserIdLabel() As String
            Return NameOf(ResolveUserIdLabel)
        End Function

        Public Shared Function ResolveUserResult() As String
            Return NameOf(ResolveUserResult)
        End Function

        Public Shared Function ResolveUserStarted() As String
            Return NameOf(ResolveUserStarted)
        End Function

        Public Shared Function ResolveUsersError() As String
            Return NameOf(ResolveUsersError)
        End Function

        Public Shared Function RetryZoneMessage() As String
            Return NameOf(RetryZoneMessage)
        End Function

        Public Shared Function RetryZoneSubject() As String
            Return NameOf(RetryZoneSubject)
        End Function

        Public Shared Function RoleDefinitionFailed() As String
            Return NameOf(RoleDefinitionFailed)
        End Function

        Public Shared Function RoleInfoLogSource() As String
            Return NameOf(RoleInfoLogSource)
        End Function

        Public Shared Function RolePropertyKey1() As String
            Return NameOf(RolePropertyKey1)
        End Function

        Public Shared Function RolePropertyKey10() As String
            Return NameOf(RolePropertyKey10)
        End Function

        Public Shared Function RolePropertyKey11() As String
            Return NameOf(RolePropertyKey11)
        End Function

        Public Shared Function RolePropertyKey12() As String
            Return NameOf(RolePropertyKey12)
        End Function

        Public Shared Function RolePropertyKey2() As String
            Return NameOf(RolePropertyKey2)
        End Function

        Public Shared Function RolePropertyKey3() As String
            Return NameOf(RolePropertyKey3)
        End Function

        Public Shared Function RolePropertyKey4() As String
            Return NameOf(RolePropertyKey4)
        End Function

        Public Shared Function RolePropertyKey5() As String
            Return NameOf(RolePropertyKey5)
        End Function

        Public Shared Function RolePropertyKey6() As String
            Return NameOf(RolePropertyKey6)
        End Function

        Public Shared Function RolePropertyKey7() As String
            Return NameOf(RolePropertyKey7)
        End Function

        Public Shared Function RolePropertyKey8() As String
            Return NameOf(RolePropertyKey8)
        End Function

        Public Shared Function RolePropertyKey9() As String
            Return NameOf(RolePropertyKey9)
        End Function

        Public Shared Function RolePropertyValue1() As String
            Return NameOf(RolePropertyValue1)
        End Function

        Public Shared Function RolePropertyValue10() As String
            Return NameOf(RolePropertyValue10)
        End Function

        Public Shared Function RolePropertyValue11() As String
            Return NameOf(RolePropertyValue11)
        End Function

        Public Shared Function RolePropertyValue12() As String
            Return NameOf(RolePropertyValue12)
        End Function

        Public Shared Function RolePropertyValue2() As String
            Return NameOf(RolePropertyValue2)
        End Function

        Public Shared Function RolePropertyValue3() As String
            Return NameOf(RolePropertyValue3)
        End Function

        Public Shared Function RolePropertyValue4() As String
            Return NameOf(RolePropertyValue4)
        End Function

        Public Shared Function RolePropertyValue5() As String
            Return NameOf(RolePropertyValue5)
        End Function

        Public Shared Function RolePropertyValue6() As String
            Return NameOf(RolePropertyValue6)
        End Function

        Public Shared Function RolePropertyValue7() As String
            Return NameOf(RolePropertyValue7)
        End Function

        Public Shared Function RolePropertyValue8() As String
            Return NameOf(RolePropertyValue8)
        End Function

        Public Shared Function RolePropertyValue9() As String
            Return NameOf(RolePropertyValue9)
        End Function

        Public Shared Function RollbackError() As String
            Return NameOf(RollbackError)
        End Function

        Public Shared Function RootElementName() As String
            Return NameOf(RootElementName)
        End Function

        Public Shared Function RootEndTag() As String
            Return NameOf(RootEndTag)
        End Function

        Public Shared Function RootFolderElement() As String
            Return NameOf(RootFolderElement)
        End Function

        Public Shared Function RootFolderOptionXml() As String
            Return NameOf(RootFolderOptionXml)
        End Function

        Public Shared Function RootFolderProperty() As String
            Return NameOf(RootFolderProperty)
        End Function

        Public Shared Function RowCountLabel1() As String
            Return NameOf(RowCountLabel1)
        End Function

        Public Shared Function RowCountLabel2() As String
            Return NameOf(RowCountLabel2)
        End Function

        Public Shared Function RowLimitElement() As String
            Return NameOf(RowLimitElement)
        End Function

        Public Shared Function RowLimitEnd() As String
            Return NameOf(RowLimitEnd)
        End Function

        Public Shared Function RowLimitKey() As String
            Return NameOf(RowLimitKey)
        End Function

        Public Shared Function RowLimitStart() As String
            Return NameOf(RowLimitStart)
        End Function

        Public Shared Function RpcFieldName1() As String
            Return NameOf(RpcFieldName1)
        End Function

        Public Shared Function RpcFieldName2() As String
            Return NameOf(RpcFieldName2)
        End Function

        Public Shared Function RpcFieldName3() As String
            Return NameOf(RpcFieldName3)
        End Function

        Public Shared Function RpcFieldName4() As String
            Return NameOf(RpcFieldName4)
        End Function

        Public Shared Function RpcFieldName5() As String
            Return NameOf(RpcFieldName5)
        End Function

        Public Shared Function RpcSeparator() As String
            Return NameOf(RpcSeparator)
        End Function

        Public Shared Function RpcValueFormat() As String
            Return NameOf(RpcValueFormat)
        End Function

        Public Shared Function SG_ICO() As String
            Return NameOf(SG_ICO)
        End Function

        Public Shared Function SPAuthor() As String
            Return NameOf(SPAuthor)
        End Function

        Public Shared Function SPCreatedBy() As String
            Return NameOf(SPCreatedBy)
        End Function

        Public Shared Function SPDateCreated() As String
            Return NameOf(SPDateCreated)
        End Function

        Public Shared Function SPDateModified() As String
            Return NameOf(SPDateModified)
        End Function

        Public Shared Function SPDoubleOption() As String
            Return NameOf(SPDoubleOption)
        End Function

        Public Shared Function SPDoubleOption0() As String
            Return NameOf(SPDoubleOption0)
        End Function

        Public Shared Function SPDoublePipe() As String
            Return NameOf(SPDoublePipe)
        End Function

        Public Shared Function SPDoublePipeText() As String
            Return NameOf(SPDoublePipeText)
        End Function

        Public Shared Function SPDtExpire() As String
            Return NameOf(SPDtExpire)
        End Function

        Public Shared Function SPDtStart() As String
            Return NameOf(SPDtStart)
        End Function

        Public Shared Function SPEffectiveEndDate() As String
            Return NameOf(SPEffectiveEndDate)
        End Function

        Public Shared Function SPEffectiveStartDate() As String
            Return NameOf(SPEffectiveStartDate)
        End Function

        Public Shared Function SPEncodedAbsPath() As String
            Return NameOf(SPEncodedAbsPath)
        End Function

        Public Shared Function SPExcludedField() As String
            Return NameOf(SPExcludedField)
        End Function

        Public Shared Function SPModifiedBy() As String
            Return NameOf(SPModifiedBy)
        End Function

        Public Shared Function SPMultiChoice() As String
            Return NameOf(SPMultiChoice)
        End Function

        Public Shared Function SPMultiChoicePrefix() As String
            Return NameOf(SPMultiChoicePrefix)
        End Function

        Public Shared Function SPPath() As String
            Return NameOf(SPPath)
        End Function

        Public Shared Function SPPublishingExpirationDate() As String
            Return NameOf(SPPublishingExpirationDate)
        End Function

        Public Shared Function SPRecordLockedDate() As String
            Return NameOf(SPRecordLockedDate)
        End Function

        Public Shared Function SPSingleOption() As String
            Return NameOf(SPSingleOption)
        End Function

        Public Shared Function SameSiteLabel() As String
            Return NameOf(SameSiteLabel)
        End Function

        Public Shared Function ScopedAllDocumentsType() As String
            Return NameOf(ScopedAllDocumentsType)
        End Function

        Public Shared Function ScopedAnnouncementsType() As String
            Return NameOf(ScopedAnnouncementsType)
        End Function

        Public Shared Function ScopedContactsType() As String
            Return NameOf(ScopedContactsType)
        End Function

        Public Shared Function ScopedDataConnectionLibraryType() As String
            Return NameOf(ScopedDataConnectionLibraryType)
        End Function

        Public Shared Function ScopedDiscussionBoardType() As String
            Return NameOf(ScopedDiscussionBoardType)
        End Function

        Public Shared Function ScopedDocumentLibraryType() As String
            Return NameOf(ScopedDocumentLibraryType)
        End Function

        Public Shared Function ScopedEmptySearchText() As String
            Return NameOf(ScopedEmptySearchText)
        End Function

        Public Shared Function ScopedEventsType() As String
            Return NameOf(ScopedEventsType)
        End Function

        Public Shared Function ScopedExcelDocumentsType() As String
            Return NameOf(ScopedExcelDocumentsType)
        End Function

        Public Shared Function ScopedGenericListType() As String
            Return NameOf(ScopedGenericListType)
        End Function

        Public Shared Function ScopedIssuesType() As String
            Return NameOf(ScopedIssuesType)
        End Function

        Public Shared Function ScopedKPIListType() As String
            Return NameOf(ScopedKPIListType)
        End Function

        Public Shared Function ScopedLinksType() As String
            Return NameOf(ScopedLinksType)
        End Function

        Public Shared Function ScopedPictureLibraryType() As String
            Return NameOf(ScopedPictureLibraryType)
        End Function

        Public Shared Function ScopedPowerPointPresentationType() As String
            Return NameOf(ScopedPowerPointPresentationType)
        End Function

        Public Shared Function ScopedProjectTasksType() As String
            Return NameOf(ScopedProjectTasksType)
        End Function

        Public Shared Function ScopedQueryContextEnd() As String
            Return NameOf(ScopedQueryContextEnd)
        End Function

        Public Shared Function ScopedQueryTextEnd() As String
            Return NameOf(ScopedQueryTextEnd)
        End Function

        Public Shared Function ScopedQueryTextStart() As String
            Return NameOf(ScopedQueryTextStart)
        End Function

        Public Shared Function ScopedReportType() As String
            Return NameOf(ScopedReportType)
        End Function

        Public Shared Function ScopedResultTypeAndStart() As String
            Return NameOf(ScopedResultTypeAndStart)
        End Function

        Public Shared Function ScopedResultTypeStart() As String
            Return NameOf(ScopedResultTypeStart)
        End Function

        Public Shared Function ScopedSearchQueryError() As String
            Return NameOf(ScopedSearchQueryError)
        End Function

        Public Shared Function ScopedSearchTextStart() As String
            Return NameOf(ScopedSearchTextStart)
        End Function

        Public Shared Function ScopedSurveyType() As String
            Return NameOf(ScopedSurveyType)
        End Function

        Public Shared Function ScopedTasksType() As String
            Return NameOf(ScopedTasksType)
        End Function

        Public Shared Function ScopedTermEnd() As String
            Return NameOf(ScopedTermEnd)
        End Function

        Public Shared Function ScopedWikiPageLibraryType() As String
            Return NameOf(ScopedWikiPageLibraryType)
        End Function

        Public Shared Function ScopedWordDocumentsType() As String
            Return NameOf(ScopedWordDocumentsType)
        End Function

        Public Shared Function SearchButton() As String
            Return NameOf(SearchButton)
        End Function

        Public Shared Function SearchPeople() As String
            Return NameOf(SearchPeople)
        End Function

        Public Shared Function SearchPeopleProcess() As String
            Return NameOf(SearchPeopleProcess)
        End Function

        Public Shared Function SearchStarted() As String
            Return NameOf(SearchStarted)
        End Function

        Public Shared Function SearchingPeopleStatus() As String
            Return NameOf(SearchingPeopleStatus)
        End Function

        Public Shared Function SecondResultField() As String
            Return NameOf(SecondResultField)
        End Function

        Public Shared Function SecondaryFieldName() As String
            Return NameOf(SecondaryFieldName)
        End Function

        Public Shared Function SecondaryPropertyKey() As String
            Return NameOf(SecondaryPropertyKey)
        End Function

        Public Shared Function SecondaryUserFieldKey() As String
            Return NameOf(SecondaryUserFieldKey)
        End Function

        Public Shared Function Segoe_UI() As String
            Return NameOf(Segoe_UI)
        End Function

        Public Shared Function SelectAllItems() As String
            Return NameOf(SelectAllItems)
        End Function

        Public Shared Function SequenceError() As String
            Return NameOf(SequenceError)
        End Function

        Public Shared Function SequenceFilter() As String
            Return NameOf(SequenceFilter)
        End Function

        Public Shared Function SequenceServiceError() As String
            Return NameOf(SequenceServiceError)
        End Function

        Public Shared Function ServerErrorFormat() As String
            Return NameOf(ServerErrorFormat)
        End Function

        Public Shared Function ServerErrorLabel() As String
            Return NameOf(ServerErrorLabel)
        End Function

        Public Shared Function ServerLogSource() As String
            Return NameOf(ServerLogSource)
        End Function

        Public Shared Function ServerTemplateAttribute() As String
            Return NameOf(ServerTemplateAttribute)
        End Function

        Public Shared Function ServiceCallContext() As String
            Return NameOf(ServiceCallContext)
        End Function

        Public Shared Function SetNodeValueError() As String
            Return NameOf(SetNodeValueError)
        End Function

        Public Shared Function SetPendingCopyError() As String
            Return NameOf(SetPendingCopyError)
        End Function

        Public Shared Function SetPendingSchemaError() As String
            Return NameOf(SetPendingSchemaError)
        End Function

        Public Shared Function SharePointWebServiceModule() As String
            Return NameOf(SharePointWebServiceModule)
        End Function

        Public Shared Function SharedServiceIdsFormat() As String
            Return NameOf(SharedServiceIdsFormat)
        End Function

        Public Shared Function SingleLookupMessage() As String
            Return NameOf(SingleLookupMessage)
        End Function

        Public Shared Function SingleUserMessage() As String
            Return NameOf(SingleUserMessage)
        End Function

        Public Shared Function SiteCollectionPattern() As String
            Return NameOf(SiteCollectionPattern)
        End Function

        Public Shared Function SiteCollectionSuffix() As String
            Return NameOf(SiteCollectionSuffix)
        End Function

        Public Shared Function SiteIdKey() As String
            Return NameOf(SiteIdKey)
        End Function

        Public Shared Function SiteMetadataFailed() As String
            Return NameOf(SiteMetadataFailed)
        End Function

        Public Shared Function SitePagesPath() As String
            Return NameOf(SitePagesPath)
        End Function

        Public Shared Function SizeAttribute() As String
            Return NameOf(SizeAttribute)
        End Function

        Public Shared Function SkippedFieldType() As String
            Return NameOf(SkippedFieldType)
        End Function

        Public Shared Function SlashText() As String
            Return NameOf(SlashText)
        End Function

        Public Shared Function SoapFaultDetailsMessage() As String
            Return NameOf(SoapFaultDetailsMessage)
        End Function

        Public Shared Function SoapFaultLogFailedMessage() As String
            Return NameOf(SoapFaultLogFailedMessage)
        End Function

        Public Shared Function SortByRelevanceEnd() As String
            Return NameOf(SortByRelevanceEnd)
        End Function

        Public Shared Function SortByRelevanceStart() As String
            Return NameOf(SortByRelevanceStart)
        End Function

        Public Shared Function SourceLinkElement() As String
            Return NameOf(SourceLinkElement)
        End Function

        Public Shared Function SourceLinkMarker() As String
            Return NameOf(SourceLinkMarker)
        End Function

        Public Shared Function SourceModeElement() As String
            Return NameOf(SourceModeElement)
        End Function

        Public Shared Function SpApprovalStatus() As String
            Return NameOf(SpApprovalStatus)
        End Function

        Public Shared Function SpApprovalStatusText() As String
            Return NameOf(SpApprovalStatusText)
        End Function

        Public Shared Function SpItemId() As String
            Return NameOf(SpItemId)
        End Function

        Public Shared Function StackTraceLabel() As String
            Return NameOf(StackTraceLabel)
        End Function

        Public Shared Function StandardQueryServicePath() As String
            Return NameOf(StandardQueryServicePath)
        End Function

        Public Shared Function StandardSearchProbe() As String
            Return NameOf(StandardSearchProbe)
        End Function

        Public Shared Function StartRowEnd() As String
            Return NameOf(StartRowEnd)
        End Function

        Public Shared Function StartRowStart() As String
            Return NameOf(StartRowStart)
        End Function

        Public Shared Function StateAttribute() As String
            Return NameOf(StateAttribute)
        End Function

        Public Shared Function StatusFieldName() As String
            Return NameOf(StatusFieldName)
        End Function

        Public Shared Function StatusLabel0() As String
            Return NameOf(StatusLabel0)
        End Function

        Public Shared Function StatusLabel1() As String
            Return NameOf(StatusLabel1)
        End Function

        Public Shared Function StatusLabel2() As String
            Return NameOf(StatusLabel2)
        End Function

        Public Shared Function StatusLabel3() As String
            Return NameOf(StatusLabel3)
        End Function

        Public Shared Function StatusLabel4() As String
            Return NameOf(StatusLabel4)
        End Function

        Public Shared Function StatusValue0() As String
            Return NameOf(StatusValue0)
        End Function

        Public Shared Function StatusValue1() As String
            Return NameOf(StatusValue1)
        End Function

        Public Shared Function StatusValue2() As String
            Return NameOf(StatusValue2)
        End Function

        Public Shared Function StatusValue3() As String
            Return NameOf(StatusValue3)
        End Function

        Public Shared Function StatusValue4() As String
            Return NameOf(StatusValue4)
        End Function

        Public Shared Function SubAreasError() As String
            Return NameOf(SubAreasError)
        End Function

        Public Shared Function SubAreasFailed() As String
            Return NameOf(SubAreasFailed)
        End Function

        Public Shared Function SubmitFieldsFailed() As String
            Return NameOf(SubmitFieldsFailed)
        End Function

        Public Shared Function SummaryLinkKey() As String
            Return NameOf(SummaryLinkKey)
        End Function

        Public Shared Function SummaryLinkMarker() As String
            Return NameOf(SummaryLinkMarker)
        End Function

        Public Shared Function SummaryLinkUpdated() As String
            Return NameOf(SummaryLinkUpdated)
        End Function

        Public Shared Function SurveyType() As String
            Return NameOf(SurveyType)
        End Function

        Public Shared Function SyncError() As String
            Return NameOf(SyncError)
        End Function

        Public Shared Function SyncServiceError() As String
            Return NameOf(SyncServiceError)
        End Function

        Public Shared Function TAG_GRP_ROLE() As String
            Return NameOf(TAG_GRP_ROLE)
        End Function

        Public Shared Function TAG_ST_USER() As String
            Return NameOf(TAG_ST_USER)
        End Function

        Public Shared Function Tahoma() As String
            Return NameOf(Tahoma)
        End Function

        Public Shared Function TasksType() As String
            Return NameOf(TasksType)
        End Function

        Public Shared Function TaxonomyFieldType() As String
            Return NameOf(TaxonomyFieldType)
        End Function

        Public Shared Function TaxonomyLogSource() As String
            Return NameOf(TaxonomyLogSource)
        End Function

        Public Shared Function TemplateDetailsDefaultLanguageMessage() As String
            Return NameOf(TemplateDetailsDefaultLanguageMessage)
        End Function

        Public Shared Function TemplateDetailsFailedMessage() As String
            Return NameOf(TemplateDetailsFailedMessage)
        End Function

        Public Shared Function TemplateDetailsFallbackMessage() As String
            Return NameOf(TemplateDetailsFallbackMessage)
        End Function

        Public Shared Function TemplateDetailsLanguageMessage() As String
            Return NameOf(TemplateDetailsLanguageMessage)
        End Function

        Public Shared Function TemplateDetailsSoapFaultMessage() As String
            Return NameOf(TemplateDetailsSoapFaultMessage)
        End Function

        Public Shared Function TemplateDetailsSoapLogFailedMessage() As String
            Return NameOf(TemplateDetailsSoapLogFailedMessage)
        End Function

        Public Shared Function TemplateFileErrorFormat() As String
            Return NameOf(TemplateFileErrorFormat)
        End Function

        Public Shared Function TemplateNamesFailedMessage() As String
            Return NameOf(TemplateNamesFailedMessage)
        End Function

        Public Shared Function TemplateTargetField() As String
            Return NameOf(TemplateTargetField)
        End Function

        Public Shared Function TemplatesDefaultLanguageMessage() As String
            Return NameOf(TemplatesDefaultLanguageMessage)
        End Function

        Public Shared Function TemplatesFallbackMessage() As String
            Return NameOf(TemplatesFallbackMessage)
        End Function

        Public Shared Function TemplatesLanguageMessage() As String
            Return NameOf(TemplatesLanguageMessage)
        End Function

        Public Shared Function TemplatesRetrievalFailedMessage() As String
            Return NameOf(TemplatesRetrievalFailedMessage)
        End Function

        Public Shared Function TermCreationLogSource() As String
            Return NameOf(TermCreationLogSource)
        End Function

        Public Shared Function TermIdAttribute() As String
            Return NameOf(TermIdAttribute)
        End Function

        Public Shared Function TermIdsFormat() As String
            Return NameOf(TermIdsFormat)
        End Function

        Public Shared Function TermPathFormat() As String
            Return NameOf(TermPathFormat)
        End Function

        Public Shared Function TermSeparator() As String
            Return NameOf(TermSeparator)
        End Function

        Public Shared Function TermSetIdsFormat() As String
            Return NameOf(TermSetIdsFormat)
        End Function

        Public Shared Function TermSetXPathFormat() As String
            Return NameOf(TermSetXPathFormat)
        End Function

        Public Shared Function TermSetsXPathRoot() As String
            Return NameOf(TermSetsXPathRoot)
        End Function

        Public Shared Function TermStoreElement() As String
            Return NameOf(TermStoreElement)
        End Function

        Public Shared Function TermStoreXPathRoot() As String
            Return NameOf(TermStoreXPathRoot)
        End Function

        Public Shared Function TermWithPathXPathFormat() As String
            Return NameOf(TermWithPathXPathFormat)
        End Function

        Public Shared Function TermXPathFormat() As String
            Return NameOf(TermXPathFormat)
        End Function

        Public Shared Function TextFieldType() As String
            Return NameOf(TextFieldType)
        End Function

        Public Shared Function TextType() As String
            Return NameOf(TextType)
        End Function

        Public Shared Function ThumbnailColumn() As String
            Return NameOf(ThumbnailColumn)
        End Function

        Public Shared Function ThumbnailKey() As String
            Return NameOf(ThumbnailKey)
        End Function

        Public Shared Function ThumbnailMarker() As String
            Return NameOf(ThumbnailMarker)
        End Function

        Public Shared Function TimeStampPropertyKey() As String
            Return NameOf(TimeStampPropertyKey)
        End Function

        Public Shared Function TimestampFormat() As String
            Return NameOf(TimestampFormat)
        End Function

        Public Shared Function Title() As String
            Return NameOf(Title)
        End Function

        Public Shared Function TitleAttribute() As String
            Return NameOf(TitleAttribute)
        End Function

        Public Shared Function TitleColumn() As String
            Return NameOf(TitleColumn)
        End Function

        Public Shared Function TitleElement() As String
            Return NameOf(TitleElement)
        End Function

        Public Shared Function TitleFieldKey() As String
            Return NameOf(TitleFieldKey)
        End Function

        Public Shared Function TitleFormat() As String
            Return NameOf(TitleFormat)
        End Function

        Public Shared Function TitleKey() As String
            Return NameOf(TitleKey)
        End Function

        Public Shared Function TitleReadError() As String
            Return NameOf(TitleReadError)
        End Function

        Public Shared Function TraceCategory() As String
            Return NameOf(TraceCategory)
        End Function

        Public Shared Function TraceSource() As String
            Return NameOf(TraceSource)
        End Function

        Public Shared Function TrimDuplicatesEnd() As String
            Return NameOf(TrimDuplicatesEnd)
        End Function

        Public Shared Function TrimDuplicatesStart() As String
            Return NameOf(TrimDuplicatesStart)
        End Function

        Public Shared Function TrueText1() As String
            Return NameOf(TrueText1)
        End Function

        Public Shared Function TrueText2() As String
            Return NameOf(TrueText2)
        End Function

        Public Shared Function TrueValue() As String
            Return NameOf(TrueValue)
        End Function

        Public Shared Function TypeAttribute() As String
            Return NameOf(TypeAttribute)
        End Function

        Public Shared Function UnknownUserId() As String
            Return NameOf(UnknownUserId)
        End Function

        Public Shared Function UnmappedWebPartTitle() As String
            Return NameOf(UnmappedWebPartTitle)
        End Function

        Public Shared Function UnresolvedLookupColumn() As String
            Return NameOf(UnresolvedLookupColumn)
        End Function

        Public Shared Function UnresolvedValue() As String
            Return NameOf(UnresolvedValue)
        End Function

        Public Shared Function UnsupportedVersionMessage() As String
            Return NameOf(UnsupportedVersionMessage)
        End Function

        Public Shared Function UpdateColumnsMethod() As String
            Return NameOf(UpdateColumnsMethod)
        End Function

        Public Shared Function UpdateContextError() As String
            Return NameOf(UpdateContextError)
        End Function

        Public Shared Function UpdateError() As String
            Return NameOf(UpdateError)
        End Function

        Public Shared Function UpdateFieldError() As String
            Return NameOf(UpdateFieldError)
        End Function

        Public Shared Function UpdateFieldSchemaFailed() As String
            Return NameOf(UpdateFieldSchemaFailed)
        End Function

        Public Shared Function UpdateFieldsElement() As String
            Return NameOf(UpdateFieldsElement)
        End Function

        Public Shared Function UpdateListFieldsMethod() As String
            Return NameOf(UpdateListFieldsMethod)
        End Function

        Public Shared Function UpdateListFromXmlMethod() As String
            Return NameOf(UpdateListFromXmlMethod)
        End Function

        Public Shared Function UpdateListItemBatchMethod() As String
            Return NameOf(UpdateListItemBatchMethod)
        End Function

        Public Shared Function UpdateListItemMethod() As String
            Return NameOf(UpdateListItemMethod)
        End Function

        Public Shared Function UpdateListMethod() As String
            Return NameOf(UpdateListMethod)
        End Function

        Public Shared Function UpdateServiceError() As String
            Return NameOf(UpdateServiceError)
        End Function

        Public Shared Function UpdateWebError() As String
            Return NameOf(UpdateWebError)
        End Function

        Public Shared Function UploadErrorFormat() As String
            Return NameOf(UploadErrorFormat)
        End Function

        Public Shared Function UploadFailedFormat() As String
            Return NameOf(UploadFailedFormat)
        End Function

        Public Shared Function UploadHeader() As String
            Return NameOf(UploadHeader)
        End Function

        Public Shared Function UploadServerErrorFormat() As String
            Return NameOf(UploadServerErrorFormat)
        End Function

        Public Shared Function UploadWebErrorFormat() As String
            Return NameOf(UploadWebErrorFormat)
        End Function

        Public Shared Function UrlAttribute() As String
            Return NameOf(UrlAttribute)
        End Function

        Public Shared Function UrlCommaMarker() As String
            Return NameOf(UrlCommaMarker)
        End Function

        Public Shared Function UrlDescriptionMarker() As String
            Return NameOf(UrlDescriptionMarker)
        End Function

        Public Shared Function UrlFieldErrorLabel() As String
            Return NameOf(UrlFieldErrorLabel)
        End Function

        Public Shared Function UrlFieldKey() As String
            Return NameOf(UrlFieldKey)
        End Function

        Public Shared Function UrlFieldType() As String
            Return NameOf(UrlFieldType)
        End Function

        Public Shared Function UrlReadError() As String
            Return NameOf(UrlReadError)
        End Function

        Public Shared Function UrlScheme1() As String
            Return NameOf(UrlScheme1)
        End Function

        Public Shared Function UrlScheme10() As String
            Return NameOf(UrlScheme10)
        End Function

        Public Shared Function UrlScheme11() As String
            Return NameOf(UrlScheme11)
        End Function

        Public Shared Function UrlScheme12() As String
            Return NameOf(UrlScheme12)
        End Function

        Public Shared Function UrlScheme2() As String
            Return NameOf(UrlScheme2)
        End Function

        Public Shared Function UrlScheme3() As String
            Return NameOf(UrlScheme3)
        End Function

        Public Shared Function UrlScheme4() As String
            Return NameOf(UrlScheme4)
        End Function

        Public Shared Function UrlScheme5() As String
            Return NameOf(UrlScheme5)
        End Function

        Public Shared Function UrlScheme6() As String
            Return NameOf(UrlScheme6)
        End Function

        Public Shared Function UrlScheme7() As String
            Return NameOf(UrlScheme7)
        End Function

        Public Shared Function UrlScheme8() As String
            Return NameOf(UrlScheme8)
        End Function

        Public Shared Function UrlScheme9() As String
            Return NameOf(UrlScheme9)
        End Function

        Public Shared Function UrlSeparator() As String
            Return NameOf(UrlSeparator)
        End Function

        Public Shared Function UrlSplitErrorFormat() As String
            Return NameOf(UrlSplitErrorFormat)
        End Function

        Public Shared Function UrlSplitErrorLabel() As String
            Return NameOf(UrlSplitErrorLabel)
        End Function

        Public Shared Function UserCollectionContext() As String
            Return NameOf(UserCollectionContext)
        End Function

        Public Shared Function UserFieldType() As String
            Return NameOf(UserFieldType)
        End Function

        Public Shared Function UserGroupErrorMessage() As String
            Return NameOf(UserGroupErrorMessage)
        End Function

        Public Shared Function UserGroupNotFoundMessage() As String
            Return NameOf(UserGroupNotFoundMessage)
        End Function

        Public Shared Function UserGroupUnresolvedMessage() As String
            Return NameOf(UserGroupUnresolvedMessage)
        End Function

        Public Shared Function UserIdAttribute() As String
            Return NameOf(UserIdAttribute)
        End Function

        Public Shared Function UserIdKey() As String
            Return NameOf(UserIdKey)
        End Function

        Public Shared Function UserMultiFieldType() As String
            Return NameOf(UserMultiFieldType)
        End Function

        Public Shared Function UserNamePattern() As String
            Return NameOf(UserNamePattern)
        End Function

        Public Shared Function UserOwnerType() As String
            Return NameOf(UserOwnerType)
        End Function

        Public Shared Function UserResolvedMessage() As String
            Return NameOf(UserResolvedMessage)
        End Function

        Public Shared Function UserTypeAttribute() As String
            Return NameOf(UserTypeAttribute)
        End Function

        Public Shared Function UtcDateField() As String
            Return NameOf(UtcDateField)
        End Function

        Public Shared Function UtcDateTimeFormat() As String
            Return NameOf(UtcDateTimeFormat)
        End Function

        Public Shared Function UtcSuffix() As String
            Return NameOf(UtcSuffix)
        End Function

        Public Shared Function ValidationFieldMessage() As String
            Return NameOf(ValidationFieldMessage)
        End Function

        Public Shared Function ValueAttribute() As String
            Return NameOf(ValueAttribute)
        End Function

        Public Shared Function ValueAttributeName() As String
            Return NameOf(ValueAttributeName)
        End Function

        Public Shared Function ValueColumn() As String
            Return NameOf(ValueColumn)
        End Function

        Public Shared Function ValueSeparator() As String
            Return NameOf(ValueSeparator)
        End Function

        Public Shared Function ValueSuffix() As String
            Return NameOf(ValueSuffix)
        End Function

        Public Shared Function ValueTerminator() As String
            Return NameOf(ValueTerminator)
        End Function

        Public Shared Function VerificationEndpoint() As String
            Return NameOf(VerificationEndpoint)
        End Function

        Public Shared Function VerifyEntitlementError() As String
            Return NameOf(VerifyEntitlementError)
        End Function

        Public Shared Function VersionAttribute() As String
            Return NameOf(VersionAttribute)
        End Function

        Public Shared Function VersionDateMissing() As String
            Return NameOf(VersionDateMissing)
        End Function

        Public Shared Function VersionDateText() As String
            Return NameOf(VersionDateText)
        End Function

        Public Shared Function VersionDateTrace() As String
            Return NameOf(VersionDateTrace)
        End Function

        Public Shared Function VersionEntryError() As String
            Return NameOf(VersionEntryError)
        End Function

        Public Shared Function VersionEntryFormat() As String
            Return NameOf(VersionEntryFormat)
        End Function

        Public Shared Function VersionField() As String
            Return NameOf(VersionField)
        End Function

        Public Shared Function VersionFilterPrefix() As String
            Return NameOf(VersionFilterPrefix)
        End Function

        Public Shared Function VersionFilterSuffix() As String
            Return NameOf(VersionFilterSuffix)
        End Function

        Public Shared Function VersionGapCheckMessage() As String
            Return NameOf(VersionGapCheckMessage)
        End Function

        Public Shared Function VersionItemError() As String
            Return NameOf(VersionItemError)
        End Function

        Public Shared Function VersionLabelAttribute() As String
            Return NameOf(VersionLabelAttribute)
        End Function

        Public Shared Function VersionLabelField() As String
            Return NameOf(VersionLabelField)
        End Function

        Public Shared Function VersionLabelKey() As String
            Return NameOf(VersionLabelKey)
        End Function

        Public Shared Function VersionLabelPrefix() As String
            Return NameOf(VersionLabelPrefix)
        End Function

        Public Shared Function VersionLoadError() As String
            Return NameOf(VersionLoadError)
        End Function

        Public Shared Function VersionLogSource() As String
            Return NameOf(VersionLogSource)
        End Function

        Public Shared Function VersionNumberFieldName() As String
            Return NameOf(VersionNumberFieldName)
        End Function

        Public Shared Function VersionNumberPropertyKey() As String
            Return NameOf(VersionNumberPropertyKey)
        End Function

        Public Shared Function VersionSuffix() As String
            Return NameOf(VersionSuffix)
        End Function

        Public Shared Function VersionSyncError() As String
            Return NameOf(VersionSyncError)
        End Function

        Public Shared Function VersioningCheckMessage() As String
            Return NameOf(VersioningCheckMessage)
        End Function

        Public Shared Function ViewElement() As String
            Return NameOf(ViewElement)
        End Function

        Public Shared Function ViewFieldsElement() As String
            Return NameOf(ViewFieldsElement)
        End Function

        Public Shared Function ViewFieldsKey() As String
            Return NameOf(ViewFieldsKey)
        End Function

        Public Shared Function ViewFoundMessage() As String
            Return NameOf(ViewFoundMessage)
        End Function

        Public Shared Function ViewIdProperty() As String
            Return NameOf(ViewIdProperty)
        End Function

        Public Shared Function ViewMappedLabel() As String
            Return NameOf(ViewMappedLabel)
        End Function

        Public Shared Function ViewNameAttribute() As String
            Return NameOf(ViewNameAttribute)
        End Function

        Public Shared Function ViewNameMessage() As String
            Return NameOf(ViewNameMessage)
        End Function

        Public Shared Function ViewQueryFieldsRef() As String
            Return NameOf(ViewQueryFieldsRef)
        End Function

        Public Shared Function ViewSyncErrorMessage() As String
            Return NameOf(ViewSyncErrorMessage)
        End Function

        Public Shared Function ViewSyncLogSubject() As String
            Return NameOf(ViewSyncLogSubject)
        End Function

        Public Shared Function ViewSyncMessage() As String
            Return NameOf(ViewSyncMessage)
        End Function

        Public Shared Function ViewSyncStarting() As String
            Return NameOf(ViewSyncStarting)
        End Function

        Public Shared Function ViewSyncSubject() As String
            Return NameOf(ViewSyncSubject)
        End Function

        Public Shared Function ViewTitleProperty() As String
            Return NameOf(ViewTitleProperty)
        End Function

        Public Shared Function ViewXmlElement() As String
            Return NameOf(ViewXmlElement)
        End Function

        Public Shared Function ViewXmlFoundMessage() As String
            Return NameOf(ViewXmlFoundMessage)
        End Function

        Public Shared Function ViewXmlKey() As String
            Return NameOf(ViewXmlKey)
        End Function

        Public Shared Function ViewXmlLabel() As String
            Return NameOf(ViewXmlLabel)
        End Function

        Public Shared Function ViewXmlZoneId() As String
            Return NameOf(ViewXmlZoneId)
        End Function

        Public Shared Function ViewsSyncErrorMessage() As String
            Return NameOf(ViewsSyncErrorMessage)
        End Function

        Public Shared Function WebCollectionError() As String
            Return NameOf(WebCollectionError)
        End Function

        Public Shared Function WebCollectionFailed() As String
            Return NameOf(WebCollectionFailed)
        End Function

        Public Shared Function WebEntryFailed() As String
            Return NameOf(WebEntryFailed)
        End Function

        Public Shared Function WebErrorDetail() As String
            Return NameOf(WebErrorDetail)
        End Function

        Public Shared Function WebErrorFormat() As String
            Return NameOf(WebErrorFormat)
        End Function

        Public Shared Function WebIdKey() As String
            Return NameOf(WebIdKey)
        End Function

        Public Shared Function WebIdProperty() As String
            Return NameOf(WebIdProperty)
        End Function

        Public Shared Function WebLinkAltMarker() As String
            Return NameOf(WebLinkAltMarker)
        End Function

        Public Shared Function WebLinkMarker() As String
            Return NameOf(WebLinkMarker)
        End Function

        Public Shared Function WebPartIdKey() As String
            Return NameOf(WebPartIdKey)
        End Function

        Public Shared Function WebPartMarkupFormat() As String
            Return NameOf(WebPartMarkupFormat)
        End Function

        Public Shared Function WebPartNotFoundMessage() As String
            Return NameOf(WebPartNotFoundMessage)
        End Function

        Public Shared Function WebPartPagesContaining() As String
            Return NameOf(WebPartPagesContaining)
        End Function

        Public Shared Function WebPartPagesHaving() As String
            Return NameOf(WebPartPagesHaving)
        End Function

        Public Shared Function WebPartPagesTemplate() As String
            Return NameOf(WebPartPagesTemplate)
        End Function

        Public Shared Function WebPartPrefix() As String
            Return NameOf(WebPartPrefix)
        End Function

        Public Shared Function WebPartSyncLogTitle() As String
            Return NameOf(WebPartSyncLogTitle)
        End Function

        Public Shared Function WebPartV2Namespace() As String
            Return NameOf(WebPartV2Namespace)
        End Function

        Public Shared Function WebPartV3Namespace() As String
            Return NameOf(WebPartV3Namespace)
        End Function

        Public Shared Function WebPartsRemovedPrefix() As String
            Return NameOf(WebPartsRemovedPrefix)
        End Function

        Public Shared Function WebQuery() As String
            Return NameOf(WebQuery)
        End Function

        Public Shared Function WebServiceCategory() As String
            Return NameOf(WebServiceCategory)
        End Function

        Public Shared Function WebUrlAttribute() As String
            Return NameOf(WebUrlAttribute)
        End Function

        Public Shared Function WebUrlProperty() As String
            Return NameOf(WebUrlProperty)
        End Function

        Public Shared Function WidthSeparator() As String
            Return NameOf(WidthSeparator)
        End Function

        Public Shared Function WikiPageLibraryType() As String
            Return NameOf(WikiPageLibraryType)
        End Function

        Public Shared Function WordDocumentsType() As String
            Return NameOf(WordDocumentsType)
        End Function

        Public Shared Function Workflow() As String
            Return NameOf(Workflow)
        End Function

        Public Shared Function WrapDelimitersError() As String
            Return NameOf(WrapDelimitersError)
        End Function

        Public Shared Function WrapQuotedError() As String
            Return NameOf(WrapQuotedError)
        End Function

        Public Shared Function XmlDeclaration() As String
            Return NameOf(XmlDeclaration)
        End Function

        Public Shared Function XmlDefinitionFound() As String
            Return NameOf(XmlDefinitionFound)
        End Function

        Public Shared Function XmlDefinitionKey() As String
            Return NameOf(XmlDefinitionKey)
        End Function

        Public Shared Function XmlDefinitionZoneId() As String
            Return NameOf(XmlDefinitionZoneId)
        End Function

        Public Shared Function XmlEntryFoundMessage() As String
            Return NameOf(XmlEntryFoundMessage)
        End Function

        Public Shared Function XmlModuleName() As String
            Return NameOf(XmlModuleName)
        End Function

        Public Shared Function XmlQueryProperty1() As String
            Return NameOf(XmlQueryProperty1)
        End Function

        Public Shared Function XmlQueryProperty2() As String
            Return NameOf(XmlQueryProperty2)
        End Function

        Public Shared Function XmlQueryProperty3() As String
            Return NameOf(XmlQueryProperty3)
        End Function

        Public Shared Function XmlQueryProperty4() As String
            Return NameOf(XmlQueryProperty4)
        End Function

        Public Shared Function XmlQueryProperty5() As String
            Return NameOf(XmlQueryProperty5)
        End Function

        Public Shared Function XmlSearchQueryError() As String
            Return NameOf(XmlSearchQueryError)
        End Function

        Public Shared Function ZeroValue() As String
            Return NameOf(ZeroValue)
        End Function

        Public Shared Function ZoneIdAlternateKey() As String
            Return NameOf(ZoneIdAlternateKey)
        End Function

        Public Shared Function ZoneIdKey() As String
            Return NameOf(ZoneIdKey)
        End Function

        Public Shared Function ZoneIdLabel() As String
            Return NameOf(ZoneIdLabel)
        End Function

        Public Shared Function ZoneLabel() As String
            Return NameOf(ZoneLabel)
        End Function

        Public Shared Function ZoneListLabel() As String
            Return NameOf(ZoneListLabel)
        End Function

        Public Shared Function ZoneMappedLabel() As String
            Return NameOf(ZoneMappedLabel)
        End Function

        Public Shared Function ZoneMappingError() As String
            Return NameOf(ZoneMappingError)
        End Function

        Public Shared Function ZoneMappingStart() As String
            Return NameOf(ZoneMappingStart)
        End Function

        Public Shared Function ZoneMappingTitle() As String
            Return NameOf(ZoneMappingTitle)
        End Function

        Public Shared Function ZonePropertyLabel() As String
            Return NameOf(ZonePropertyLabel)
        End Function

        Public Shared Function ZoneWebPartError() As String
            Return NameOf(ZoneWebPartError)
        End Function

        Public Shared Function ZoneWebPartLabel() As String
            Return NameOf(ZoneWebPartLabel)
        End Function

        Public Shared Function applicationTask() As String
            Return NameOf(applicationTask)
        End Function

        Public Shared Function dxz() As String
            Return NameOf(dxz)
        End Function

        Public Shared Function dyc() As String
            Return NameOf(dyc)
        End Function

        Public Shared Function dyf() As String
            Return NameOf(dyf)
        End Function

        Public Shared Function dyg() As String
            Return NameOf(dyg)
        End Function

        Public Shared Function dyh() As String
            Return NameOf(dyh)
        End Function

        Public Shared Function dyi() As String
            Return NameOf(dyi)
        End Function

        Public Shared Function dyj() As String
            Return NameOf(dyj)
        End Function

        Public Shared Function dyk() As String
            Return NameOf(dyk)
        End Function

        Public Shared Function dym() As String
            Return NameOf(dym)
        End Function

        Public Shared Function dyn() As String
            Return NameOf(dyn)
        End Function

        Public Shared Function dyo() As String
            Return NameOf(dyo)
        End Function

        Public Shared Function dyp() As String
            Return NameOf(dyp)
        End Function

        Public Shared Function dyw() As String
            Return NameOf(dyw)
        End Function

        Public Shared Function dyx() As String
            Return NameOf(dyx)
        End Function

        Public Shared Function dzf() As String
            Return NameOf(dzf)
        End Function

        Public Shared Function dzg() As String
            Return NameOf(dzg)
        End Function

        Public Shared Function dzi() As String
            Return NameOf(dzi)
        End Function

        Public Shared Function dzr() As String
            Return NameOf(dzr)
        End Function

        Public Shared Function dzv() As String
            Return NameOf(dzv)
        End Function

        Public Shared Function dzw() As String
            Return NameOf(dzw)
        End Function

        Public Shared Function dzx() As String
            Return NameOf(dzx)
        End Function

        Public Shared Function dzy() As String
            Return NameOf(dzy)
        End Function

        Public Shared Function dzz() As String
            Return NameOf(dzz)
        End Function

        Public Shared Function eaa() As String
            Return NameOf(eaa)
        End Function

        Public Shared Function eab() As String
            Return NameOf(eab)
        End Function

        Public Shared Function ead() As String
            Return NameOf(ead)
        End Function

        Public Shared Function eaf() As String
            Return NameOf(eaf)
        End Function

        Public Shared Function eam() As String
            Return NameOf(eam)
        End Function

        Public Shared Function eap() As String
            Return NameOf(eap)
        End Function

        Public Shared Function eaq() As String
            Return NameOf(eaq)
        End Function

        Public Shared Function eas() As String
            Return NameOf(eas)
        End Function

        Public Shared Function eat() As String
            Return NameOf(eat)
        End Function

        Public Shared Function eau() As String
            Return NameOf(eau)
        End Function

        Public Shared Function eav() As String
            Return NameOf(eav)
        End Function

        Public Shared Function eax() As String
            Return NameOf(eax)
        End Function

        Public Shared Function ebj() As String
            Return NameOf(ebj)
        End Function

        Public Shared Function ebl() As String
            Return NameOf(ebl)
        End Function

        Public Shared Function ebm() As String
            Return NameOf(ebm)
        End Function

        Public Shared Function ebn() As String
            Return NameOf(ebn)
        End Function

        Public Shared Function ebo() As String
            Return NameOf(ebo)
        End Function

        Public Shared Function ebp() As String
            Return NameOf(ebp)
        End Function

        Public Shared Function ebq() As String
            Return NameOf(ebq)
        End Function

        Public Shared Function ebr() As String
            Return NameOf(ebr)
        End Function

        Public Shared Function ebs() As String
            Return NameOf(ebs)
        End Function

        Public Shared Function ebt() As String
            Return NameOf(ebt)
        End Function

        Public Shared Function ecc() As String
            Return NameOf(ecc)
        End Function

        Public Shared Function ece() As String
            Return NameOf(ece)
        End Function

        Public Shared Function ecm() As String
            Return NameOf(ecm)
        End Function

        Public Shared Function eco() As String
            Return NameOf(eco)
        End Function

        Public Shared Function ecp() As String
            Return NameOf(ecp)
        End Function

        Public Shared Function ecy() As String
            Return NameOf(ecy)
        End Function

        Public Shared Function eda() As String
            Return NameOf(eda)
        End Function

        Public Shared Function edc() As String
            Return NameOf(edc)
        End Function

        Public Shared Function edd() As String
            Return NameOf(edd)
        End Function

        Public Shared Function edf() As String
            Return NameOf(edf)
        End Function

        Public Shared Function edr() As String
            Return NameOf(edr)
        End Function

        Public Shared Function eds() As String
            Return NameOf(eds)
        End Function

        Public Shared Function edz() As String
            Return NameOf(edz)
        End Function

        Public Shared Function eec() As String
            Return NameOf(eec)
        End Function

        Public Shared Function eed() As String
            Return NameOf(eed)
        End Function

        Public Shared Function eef() As String
            Return NameOf(eef)
        End Function

        Public Shared Function eeg() As String
            Return NameOf(eeg)
        End Function

        Public Shared Function eei() As String
            Return NameOf(eei)
        End Function

        Public Shared Function eel() As String
            Return NameOf(eel)
        End Function

        Public Shared Function een() As String
            Return NameOf(een)
        End Function

        Public Shared Function eeo() As String
            Return NameOf(eeo)
        End Function

        Public Shared Function eeq() As String
            Return NameOf(eeq)
        End Function

        Public Shared Function efi() As String
            Return NameOf(efi)
        End Function

        Public Shared Function efj() As String
            Return NameOf(efj)
        End Function

        Public Shared Function efl() As String
            Return NameOf(efl)
        End Function

        Public Shared Function efm() As String
            Return NameOf(efm)
        End Function

        Public Shared Function efn() As String
            Return NameOf(efn)
        End Function

        Public Shared Function efo() As String
            Return NameOf(efo)
        End Function

        Public Shared Function efp() As String
            Return NameOf(efp)
        End Function

        Public Shared Function efq() As String
            Return NameOf(efq)
        End Function

        Public Shared Function efr() As String
            Return NameOf(efr)
        End Function

        Public Shared Function efs() As String
            Return NameOf(efs)
        End Function

        Public Shared Function eft() As String
            Return NameOf(eft)
        End Function

        Public Shared Function efu() As String
            Return NameOf(efu)
        End Function

        Public Shared Function efv() As String
            Return NameOf(efv)
        End Function

        Public Shared Function efw() As String
            Return NameOf(efw)
        End Function

        Public Shared Function efx() As String
            Return NameOf(efx)
        End Function

        Public Shared Function efy() As String
            Return NameOf(efy)
        End Function

        Public Shared Function efz() As String
            Return NameOf(efz)
        End Function

        Public Shared Function ega() As String
            Return NameOf(ega)
        End Function

        Public Shared Function egb() As String
            Return NameOf(egb)
        End Function

        Public Shared Function egc() As String
            Return NameOf(egc)
        End Function

        Public Shared Function egd() As String
            Return NameOf(egd)
        End Function

        Public Shared Function egi() As String
            Return NameOf(egi)
        End Function

        Public Shared Function egv() As String
            Return NameOf(egv)
        End Function

        Public Shared Function egw() As String
            Return NameOf(egw)
        End Function

        Public Shared Function egy() As String
            Return NameOf(egy)
        End Function

        Public Shared Function egz() As String
            Return NameOf(egz)
        End Function

        Public Shared Function eha() As String
            Return NameOf(eha)
        End Function

        Public Shared Function eht() As String
            Return NameOf(eht)
        End Function

        Public Shared Function ehu() As String
            Return NameOf(ehu)
        End Function

        Public Shared Function ehv() As String
            Return NameOf(ehv)
        End Function

        Public Shared Function eib() As String
            Return NameOf(eib)
        End Function

        Public Shared Function eim() As String
            Return NameOf(eim)
        End Function

        Public Shared Function ejp() As String
            Return NameOf(ejp)
        End Function

        Public Shared Function ekn() As String
            Return NameOf(ekn)
        End Function

        Public Shared Function eko() As String
            Return NameOf(eko)
        End Function

        Public Shared Function ekp() As String
            Return NameOf(ekp)
        End Function

        Public Shared Function ekt() As String
            Return NameOf(ekt)
        End Function

        Public Shared Function ekx() As String
            Return NameOf(ekx)
        End Function

        Public Shared Function eld() As String
            Return NameOf(eld)
        End Function

        Public Shared Function ele() As String
            Return NameOf(ele)
        End Function

        Public Shared Function elm() As String
            Return NameOf(elm)
        End Function

        Public Shared Function elp() As String
            Return NameOf(elp)
        End Function

        Public Shared Function elq() As String
            Return NameOf(elq)
        End Function

        Public Shared Function elr() As String
            Return NameOf(elr)
        End Function

        Public Shared Function els() As String
            Return NameOf(els)
        End Function

        Public Shared Function elt() As String
            Return NameOf(elt)
        End Function

        Public Shared Function elu() As String
            Return NameOf(elu)
        End Function

        Public Shared Function elv() As String
            Return NameOf(elv)
        End Function

        Public Shared Function elw() As String
            Return NameOf(elw)
        End Function

        Public Shared Function elx() As String
            Return NameOf(elx)
        End Function

        Public Shared Function ely() As String
            Return NameOf(ely)
        End Function

        Public Shared Function elz() As String
            Return NameOf(elz)
        End Function

        Public Shared Function ema() As String
            Return NameOf(ema)
        End Function

        Public Shared Function emb() As String
            Return NameOf(emb)
        End Function

        Public Shared Function emv() As String
            Return NameOf(emv)
        End Function

        Public Shared Function enl() As String
            Return NameOf(enl)
        End Function

        Public Shared Function enr() As String
            Return NameOf(enr)
        End Function

        Public Shared Function ent() As String
            Return NameOf(ent)
        End Function

        Public Shared Function env() As String
            Return NameOf(env)
        End Function

        Public Shared Function eoa() As String
            Return NameOf(eoa)
        End Function

        Public Shared Function eod() As String
            Return NameOf(eod)
        End Function

        Public Shared Function eof() As String
            Return NameOf(eof)
        End Function

        Public Shared Function eqg() As String
            Return NameOf(eqg)
        End Function

        Public Shared Function eqq() As String
            Return NameOf(eqq)
        End Function

        Public Shared Function era() As String
            Return NameOf(era)
        End Function

        Public Shared Function erb() As String
            Return NameOf(erb)
        End Function

        Public Shared Function erc() As String
            Return NameOf(erc)
        End Function

        Public Shared Function erd() As String
            Return NameOf(erd)
        End Function

        Public Shared Function ere() As String
            Return NameOf(ere)
        End Function

        Public Shared Function erf() As String
            Return NameOf(erf)
        End Function

        Public Shared Function erg() As String
            Return NameOf(erg)
        End Function

        Public Shared Function erh() As String
            Return NameOf(erh)
        End Function

        Public Shared Function eri() As String
            Return NameOf(eri)
        End Function

        Public Shared Function erj() As String
            Return NameOf(erj)
        End Function

        Public Shared Function erk() As String
            Return NameOf(erk)
        End Function

        Public Shared Function erl() As String
            Return NameOf(erl)
        End Function

        Public Shared Function erm() As String
            Return NameOf(erm)
        End Function

        Public Shared Function ern() As String
            Return NameOf(ern)
        End Function

        Public Shared Function ero() As String
            Return NameOf(ero)
        End Function

        Public Shared Function erp() As String
            Return NameOf(erp)
        End Function

        Public Shared Function erq() As String
            Return NameOf(erq)
        End Function

        Public Shared Function err() As String
            Return NameOf(err)
        End Function

        Public Shared Function ers() As String
            Return NameOf(ers)
        End Function

        Public Shared Function ert() As String
            Return NameOf(ert)
        End Function

        Public Shared Function eru() As String
            Return NameOf(eru)
        End Function

        Public Shared Function erv() As String
            Return NameOf(erv)
        End Function

        Public Shared Function erw() As String
            Return NameOf(erw)
        End Function

        Public Shared Function ery() As String
            Return NameOf(ery)
        End Function

        Public Shared Function erz() As String
            Return NameOf(erz)
        End Function

        Public Shared Function eta() As String
            Return NameOf(eta)
        End Function

        Public Shared Function etj() As String
            Return NameOf(etj)
        End Function

        Public Shared Function ewk() As String
            Return NameOf(ewk)
        End Function

        Public Shared Function ewl() As String
            Return NameOf(ewl)
        End Function

        Public Shared Function ewm() As String
            Return NameOf(ewm)
        End Function

        Public Shared Function ewn() As String
            Return NameOf(ewn)
        End Function

        Public Shared Function ewo() As String
            Return NameOf(ewo)
        End Function

        Public Shared Function ewp() As String
            Return NameOf(ewp)
        End Function

        Public Shared Function ewq() As String
            Return NameOf(ewq)
        End Function

        Public Shared Function ewr() As String
            Return NameOf(ewr)
        End Function

        Public Shared Function ews() As String
            Return NameOf(ews)
        End Function

        Public Shared Function ewt() As String
            Return NameOf(ewt)
        End Function

        Public Shared Function ewu() As String
            Return NameOf(ewu)
        End Function

        Public Shared Function ewv() As String
            Return NameOf(ewv)
        End Function

        Public Shared Function eww() As String
            Return NameOf(eww)
        End Function

        Public Shared Function ewx() As String
            Return NameOf(ewx)
        End Function

        Public Shared Function ewy() As String
            Return NameOf(ewy)
        End Function

        Public Shared Function ewz() As String
            Return NameOf(ewz)
        End Function

        Public Shared Function exa() As String
            Return NameOf(exa)
        End Function

        Public Shared Function exb() As String
            Return NameOf(exb)
        End Function

        Public Shared Function exc() As String
            Return NameOf(exc)
        End Function

        Public Shared Function exd() As String
            Return NameOf(exd)
        End Function

        Public Shared Function exe() As String
            Return NameOf(exe)
        End Function

        Public Shared Function exf() As String
            Return NameOf(exf)
        End Function

        Public Shared Function exg() As String
            Return NameOf(exg)
        End Function

        Public Shared Function exh() As String
            Return NameOf(exh)
        End Function

        Public Shared Function exi() As String
            Return NameOf(exi)
        End Function

        Public Shared Function exj() As String
            Return NameOf(exj)
        End Function

        Public Shared Function exk() As String
            Return NameOf(exk)
        End Function

        Public Shared Function exl() As String
            Return NameOf(exl)
        End Function

        Public Shared Function exm() As String
            Return NameOf(exm)
        End Function

        Public Shared Function exn() As String
            Return NameOf(exn)
        End Function

        Public Shared Function exo() As String
            Return NameOf(exo)
        End Function

        Public Shared Function exp() As String
            Return NameOf(exp)
        End Function

        Public Shared Function exq() As String
            Return NameOf(exq)
        End Function

        Public Shared Function exr() As String
            Return NameOf(exr)
        End Function

        Public Shared Function exs() As String
            Return NameOf(exs)
        End Function

        Public Shared Function ext() As String
            Return NameOf(ext)
        End Function

        Public Shared Function exu() As String
            Return NameOf(exu)
        End Function

        Public Shared Function exv() As String
            Return NameOf(exv)
        End Function

        Public Shared Function exw() As String
            Return NameOf(exw)
        End Function

        Public Shared Function exx() As String
            Return NameOf(exx)
        End Function

        Public Shared Function exy() As String
            Return NameOf(exy)
        End Function

        Public Shared Function exz() As String
            Return NameOf(exz)
        End Function

        Public Shared Function eya() As String
            Return NameOf(eya)
        End Function

        Public Shared Function eyb() As String
            Return NameOf(eyb)
        End Function

        Public Shared Function eyc() As String
            Return NameOf(eyc)
        End Function

        Public Shared Function eyd() As String
            Return NameOf(eyd)
        End Function

        Public Shared Function eye() As String
            Return NameOf(eye)
        End Function

        Public Shared Function eyf() As String
            Return NameOf(eyf)
        End Function

        Public Shared Function eyg() As String
            Return NameOf(eyg)
        End Function

        Public Shared Function eyh() As String
            Return NameOf(eyh)
        End Function

        Public Shared Function eyi() As String
            Return NameOf(eyi)
        End Function

        Public Shared Function eyj() As String
            Return NameOf(eyj)
        End Function

        Public Shared Function eyk() As String
            Return NameOf(eyk)
        End Function

        Public Shared Function eyl() As String
            Return NameOf(eyl)
        End Function

        Public Shared Function eym() As String
            Return NameOf(eym)
        End Function

        Public Shared Function eyn() As String
            Return NameOf(eyn)
        End Function

        Public Shared Function eyo() As String
            Return NameOf(eyo)
        End Function

        Public Shared Function eyp() As String
            Return NameOf(eyp)
        End Function

        Public Shared Function eyq() As String
            Return NameOf(eyq)
        End Function

        Public Shared Function eyr() As String
            Return NameOf(eyr)
        End Function

        Public Shared Function eys() As String
            Return NameOf(eys)
        End Function

        Public Shared Function eyt() As String
            Return NameOf(eyt)
        End Function

        Public Shared Function eyu() As String
            Return NameOf(eyu)
        End Function

        Public Shared Function eyv() As String
            Return NameOf(eyv)
        End Function

        Public Shared Function eyw() As String
            Return NameOf(eyw)
        End Function

        Public Shared Function eyx() As String
            Return NameOf(eyx)
        End Function

        Public Shared Function eyy() As String
            Return NameOf(eyy)
        End Function

        Public Shared Function eyz() As String
            Return NameOf(eyz)
        End Function

        Public Shared Function eza() As String
            Return NameOf(eza)
        End Function

        Public Shared Function ezb() As String
            Return NameOf(ezb)
        End Function

        Public Shared Function ezc() As String
            Return NameOf(ezc)
        End Function

        Public Shared Function ezd() As String
            Return NameOf(ezd)
        End Function

        Public Shared Function eze() As String
            Return NameOf(eze)
        End Function

        Public Shared Function ezf() As String
            Return NameOf(ezf)
        End Function

        Public Shared Function ezg() As String
            Return NameOf(ezg)
        End Function

        Public Shared Function ezh() As String
            Return NameOf(ezh)
        End Function

        Public Shared Function ezi() As String
            Return NameOf(ezi)
        End Function

        Public Shared Function ezj() As String
            Return NameOf(ezj)
        End Function

        Public Shared Function ezk() As String
            Return NameOf(ezk)
        End Function

        Public Shared Function ezl() As String
            Return NameOf(ezl)
        End Function

        Public Shared Function ezm() As String
            Return NameOf(ezm)
        End Function

        Public Shared Function ezn() As String
            Return NameOf(ezn)
        End Function

        Public Shared Function ezo() As String
            Return NameOf(ezo)
        End Function

        Public Shared Function ezp() As String
            Return NameOf(ezp)
        End Function

        Public Shared Function ezq() As String
            Return NameOf(ezq)
        End Function

        Public Shared Function ezr() As String
            Return NameOf(ezr)
        End Function

        Public Shared Function ezs() As String
            Return NameOf(ezs)
        End Function

        Public Shared Function ezt() As String
            Return NameOf(ezt)
        End Function

        Public Shared Function ezu() As String
            Return NameOf(ezu)
        End Function

        Public Shared Function ezv() As String
            Return NameOf(ezv)
        End Function

        Public Shared Function ezw() As String
            Return NameOf(ezw)
        End Function

        Public Shared Function ezx() As String
            Return NameOf(ezx)
        End Function

        Public Shared Function ezy() As String
            Return NameOf(ezy)
        End Function

        Public Shared Function ezz() As String
            Return NameOf(ezz)
        End Function

        Public Shared Function faa() As String
            Return NameOf(faa)
        End Function

        Public Shared Function fab() As String
            Return NameOf(fab)
        End Function

        Public Shared Function fac() As String
            Return NameOf(fac)
        End Function

        Public Shared Function fad() As String
            Return NameOf(fad)
        End Function

        Public Shared Function fae() As String
            Return NameOf(fae)
        End Function

        Public Shared Function faf() As String
            Return NameOf(faf)
        End Function

        Public Shared Function fag() As String
            Return NameOf(fag)
        End Function

        Public Shared Function fah() As String
            Return NameOf(fah)
        End Function

        Public Shared Function fai() As String
            Return NameOf(fai)
        End Function

        Public Shared Function faj() As String
            Return NameOf(faj)
        End Function

        Public Shared Function fak() As String
            Return NameOf(fak)
        End Function

        Public Shared Function fal() As String
            Return NameOf(fal)
        End Function

        Public Shared Function fam() As String
            Return NameOf(fam)
        End Function

        Public Shared Function fan() As String
            Return NameOf(fan)
        End Function

        Public Shared Function fao() As String
            Return NameOf(fao)
        End Function

        Public Shared Function fap() As String
            Return NameOf(fap)
        End Function

        Public Shared Function faq() As String
            Return NameOf(faq)
        End Function

        Public Shared Function far() As String
            Return NameOf(far)
        End Function

        Public Shared Function fas() As String
            Return NameOf(fas)
        End Function

        Public Shared Function fat() As String
            Return NameOf(fat)
        End Function

        Public Shared Function fau() As String
            Return NameOf(fau)
        End Function

        Public Shared Function fav() As String
            Return NameOf(fav)
        End Function

        Public Shared Function faw() As String
            Return NameOf(faw)
        End Function

        Public Shared Function fax() As String
            Return NameOf(fax)
        End Function

        Public Shared Function fay() As String
            Return NameOf(fay)
        End Function

        Public Shared Function faz() As String
            Return NameOf(faz)
        End Function

        Public Shared Function fba() As String
            Return NameOf(fba)
        End Function

        Public Shared Function fbb() As String
            Return NameOf(fbb)
        End Function

        Public Shared Function fbc() As String
            Return NameOf(fbc)
        End Function

        Public Shared Function fbd() As String
            Return NameOf(fbd)
        End Function

        Public Shared Function fbe() As String
            Return NameOf(fbe)
        End Function

        Public Shared Function fbf() As String
            Return NameOf(fbf)
        End Function

        Public Shared Function fbg() As String
            Return NameOf(fbg)
        End Function

        Public Shared Function fbh() As String
            Return NameOf(fbh)
        End Function

        Public Shared Function fbi() As String
            Return NameOf(fbi)
        End Function

        Public Shared Function fbj() As String
            Return NameOf(fbj)
        End Function

        Public Shared Function fbk() As String
            Return NameOf(fbk)
        End Function

        Public Shared Function fbl() As String
            Return NameOf(fbl)
        End Function

        Public Shared Function fbm() As String
            Return NameOf(fbm)
        End Function

        Public Shared Function fbn() As String
            Return NameOf(fbn)
        End Function

        Public Shared Function fbo() As String
            Return NameOf(fbo)
        End Function

        Public Shared Function fbp() As String
            Return NameOf(fbp)
        End Function

        Public Shared Function fbq() As String
            Return NameOf(fbq)
        End Function

        Public Shared Function fbr() As String
            Return NameOf(fbr)
        End Function

        Public Shared Function fbs() As String
            Return NameOf(fbs)
        End Function

        Public Shared Function fbt() As String
            Return NameOf(fbt)
        End Function

        Public Shared Function fbu() As String
            Return NameOf(fbu)
        End Function

        Public Shared Function fbv() As String
            Return NameOf(fbv)
        End Function

        Public Shared Function fbw() As String
            Return NameOf(fbw)
        End Function

        Public Shared Function fbx() As String
            Return NameOf(fbx)
        End Function

        Public Shared Function fby() As String
            Return NameOf(fby)
        End Function

        Public Shared Function fbz() As String
            Return NameOf(fbz)
        End Function

        Public Shared Function fca() As String
            Return NameOf(fca)
        End Function

        Public Shared Function fcb() As String
            Return NameOf(fcb)
        End Function

        Public Shared Function fcc() As String
            Return NameOf(fcc)
        End Function

        Public Shared Function fcd() As String
            Return NameOf(fcd)
        End Function

        Public Shared Function fce() As String
            Return NameOf(fce)
        End Function

        Public Shared Function fcf() As String
            Return NameOf(fcf)
        End Function

        Public Shared Function fcg() As String
            Return NameOf(fcg)
        End Function

        Public Shared Function fch() As String
            Return NameOf(fch)
        End Function

        Public Shared Function fci() As String
            Return NameOf(fci)
        End Function

        Public Shared Function fcj() As String
            Return NameOf(fcj)
        End Function

        Public Shared Function fck() As String
            Return NameOf(fck)
        End Function

        Public Shared Function fcl() As String
            Return NameOf(fcl)
        End Function

        Public Shared Function fcm() As String
            Return NameOf(fcm)
        End Function

        Public Shared Function fcn() As String
            Return NameOf(fcn)
        End Function

        Public Shared Function fco() As String
            Return NameOf(fco)
        End Function

        Public Shared Function fcp() As String
            Return NameOf(fcp)
        End Function

        Public Shared Function fcq() As String
            Return NameOf(fcq)
        End Function

        Public Shared Function fcr() As String
            Return NameOf(fcr)
        End Function

        Public Shared Function fcs() As String
            Return NameOf(fcs)
        End Function

        Public Shared Function fct() As String
            Return NameOf(fct)
        End Function

        Public Shared Function fcu() As String
            Return NameOf(fcu)
        End Function

        Public Shared Function fcv() As String
            Return NameOf(fcv)
        End Function

        Public Shared Function fcw() As String
            Return NameOf(fcw)
        End Function

        Public Shared Function fcx() As String
            Return NameOf(fcx)
        End Function

        Public Shared Function fcy() As String
            Return NameOf(fcy)
        End Function

        Public Shared Function fcz() As String
            Return NameOf(fcz)
        End Function

        Public Shared Function fda() As String
            Return NameOf(fda)
        End Function

        Public Shared Function fdb() As String
            Return NameOf(fdb)
        End Function

        Public Shared Function fdc() As String
            Return NameOf(fdc)
        End Function

        Public Shared Function fdd() As String
            Return NameOf(fdd)
        End Function

        Public Shared Function fde() As String
            Return NameOf(fde)
        End Function

        Public Shared Function fdf() As String
            Return NameOf(fdf)
        End Function

        Public Shared Function fdg() As String
            Return NameOf(fdg)
        End Function

        Public Shared Function fdh() As String
            Return NameOf(fdh)
        End Function

        Public Shared Function fdi() As String
            Return NameOf(fdi)
        End Function

        Public Shared Function fdj() As String
            Return NameOf(fdj)
        End Function

        Public Shared Function fdk() As String
            Return NameOf(fdk)
        End Function

        Public Shared Function fdl() As String
            Return NameOf(fdl)
        End Function

        Public Shared Function fdm() As String
            Return NameOf(fdm)
        End Function

        Public Shared Function fdn() As String
            Return NameOf(fdn)
        End Function

        Public Shared Function fdo() As String
            Return NameOf(fdo)
        End Function

        Public Shared Function fdp() As String
            Return NameOf(fdp)
        End Function

        Public Shared Function fdq() As String
            Return NameOf(fdq)
        End Function

        Public Shared Function fdy() As String
            Return NameOf(fdy)
        End Function

        Public Shared Function fdz() As String
            Return NameOf(fdz)
        End Function

        Public Shared Function fea() As String
            Return NameOf(fea)
        End Function

        Public Shared Function feb() As String
            Return NameOf(feb)
        End Function

        Public Shared Function fee() As String
            Return NameOf(fee)
        End Function

        Public Shared Function fes() As String
            Return NameOf(fes)
        End Function

        Public Shared Function fev() As String
            Return NameOf(fev)
        End Function

        Public Shared Function few() As String
            Return NameOf(few)
        End Function

        Public Shared Function fex() As String
            Return NameOf(fex)
        End Function

        Public Shared Function ffd() As String
            Return NameOf(ffd)
        End Function

        Public Shared Function ffe() As String
            Return NameOf(ffe)
        End Function

        Public Shared Function fff() As String
            Return NameOf(fff)
        End Function

        Public Shared Function ffg() As String
            Return NameOf(ffg)
        End Function

        Public Shared Function ffh() As String
            Return NameOf(ffh)
        End Function

        Public Shared Function fga() As String
            Return NameOf(fga)
        End Function

        Public Shared Function fgd() As String
            Return NameOf(fgd)
        End Function

        Public Shared Function fgh() As String
            Return NameOf(fgh)
        End Function

        Public Shared Function fhb() As String
            Return NameOf(fhb)
        End Function

        Public Shared Function fhc() As String
            Return NameOf(fhc)
        End Function

        Public Shared Function fhf() As String
            Return NameOf(fhf)
        End Function

        Public Shared Function fhj() As String
            Return NameOf(fhj)
        End Function

        Public Shared Function fhl() As String
            Return NameOf(fhl)
        End Function

        Public Shared Function fhm() As String
            Return NameOf(fhm)
        End Function

        Public Shared Function fhn() As String
            Return NameOf(fhn)
        End Function

        Public Shared Function fho() As String
            Return NameOf(fho)
        End Function

        Public Shared Function fhp() As String
            Return NameOf(fhp)
        End Function

        Public Shared Function fhq() As String
            Return NameOf(fhq)
        End Function

        Public Shared Function fhr() As String
            Return NameOf(fhr)
        End Function

        Public Shared Function fhs() As String
            Return NameOf(fhs)
        End Function

        Public Shared Function fht() As String
            Return NameOf(fht)
        End Function

        Public Shared Function fhu() As String
            Return NameOf(fhu)
        End Function

        Public Shared Function fhv() As String
            Return NameOf(fhv)
        End Function

        Public Shared Function fhw() As String
            Return NameOf(fhw)
        End Function

        Public Shared Function fhx() As String
            Return NameOf(fhx)
        End Function

        Public Shared Function fhy() As String
            Return NameOf(fhy)
        End Function

        Public Shared Function fhz() As String
            Return NameOf(fhz)
        End Function

        Public Shared Function fia() As String
            Return NameOf(fia)
        End Function

        Public Shared Function fib() As String
            Return NameOf(fib)
        End Function

        Public Shared Function fic() As String
            Return NameOf(fic)
        End Function

        Public Shared Function fid() As String
            Return NameOf(fid)
        End Function

        Public Shared Function fie() As String
            Return NameOf(fie)
        End Function

        Public Shared Function fif() As String
            Return NameOf(fif)
        End Function

        Public Shared Function fig() As String
            Return NameOf(fig)
        End Function

        Public Shared Function fir() As String
            Return NameOf(fir)
        End Function

        Public Shared Function fit() As String
            Return NameOf(fit)
        End Function

        Public Shared Function fiv() As String
            Return NameOf(fiv)
        End Function

        Public Shared Function fiy() As String
            Return NameOf(fiy)
        End Function

        Public Shared Function fiz() As String
            Return NameOf(fiz)
        End Function

        Public Shared Function fja() As String
            Return NameOf(fja)
        End Function

        Public Shared Function fjc() As String
            Return NameOf(fjc)
        End Function

        Public Shared Function fjf() As String
            Return NameOf(fjf)
        End Function

        Public Shared Function fjh() As String
            Return NameOf(fjh)
        End Function

        Public Shared Function fji() As String
            Return NameOf(fji)
        End Function

        Public Shared Function fjj() As String
            Return NameOf(fjj)
        End Function

        Public Shared Function fjm() As String
            Return NameOf(fjm)
        End Function

        Public Shared Function fjn() As String
            Return NameOf(fjn)
        End Function

        Public Shared Function fjp() As String
            Return NameOf(fjp)
        End Function

        Public Shared Function fjt() As String
            Return NameOf(fjt)
        End Function

        Public Shared Function fky() As String
            Return NameOf(fky)
        End Function

        Public Shared Function fkz() As String
            Return NameOf(fkz)
        End Function

        Public Shared Function fla() As String
            Return NameOf(fla)
        End Function

        Public Shared Function flb() As String
            Return NameOf(flb)
        End Function

        Public Shared Function flc() As String
            Return NameOf(flc)
        End Function

        Public Shared Function fld() As String
            Return NameOf(fld)
        End Function

        Public Shared Function fle() As String
            Return NameOf(fle)
        End Function

        Public Shared Function flf() As String
            Return NameOf(flf)
        End Function

        Public Shared Function flg() As String
            Return NameOf(flg)
        End Function

        Public Shared Function flh() As String
            Return NameOf(flh)
        End Function

        Public Shared Function fli() As String
            Return NameOf(fli)
        End Function

        Public Shared Function flj() As String
            Return NameOf(flj)
        End Function

        Public Shared Function flk() As String
            Return NameOf(flk)
        End Function

        Public Shared Function fll() As String
            Return NameOf(fll)
        End Function

        Public Shared Function flm() As String
            Return NameOf(flm)
        End Function

        Public Shared Function fln() As String
            Return NameOf(fln)
        End Function

        Public Shared Function flo() As String
            Return NameOf(flo)
        End Function

        Public Shared Function flp() As String
            Return NameOf(flp)
        End Function

        Public Shared Function flq() As String
            Return NameOf(flq)
        End Function

        Public Shared Function flr() As String
            Return NameOf(flr)
        End Function

        Public Shared Function fls() As String
            Return NameOf(fls)
        End Function

        Public Shared Function flt() As String
            Return NameOf(flt)
        End Function

        Public Shared Function flu() As String
            Return NameOf(flu)
        End Function

        Public Shared Function flv() As String
            Return NameOf(flv)
        End Function

        Public Shared Function flw() As String
            Return NameOf(flw)
        End Function

        Public Shared Function fly() As String
            Return NameOf(fly)
        End Function

        Public Shared Function flz() As String
            Return NameOf(flz)
        End Function

        Public Shared Function fma() As String
            Return NameOf(fma)
        End Function

        Public Shared Function fmj() As String
            Return NameOf(fmj)
        End Function

        Public Shared Function fmk() As String
            Return NameOf(fmk)
        End Function

        Public Shared Function fml() As String
            Return NameOf(fml)
        End Function

        Public Shared Function fmm() As String
            Return NameOf(fmm)
        End Function

        Public Shared Function fmn() As String
            Return NameOf(fmn)
        End Function

        Public Shared Function fmo() As String
            Return NameOf(fmo)
        End Function

        Public Shared Function fmp() As String
            Return NameOf(fmp)
        End Function

        Public Shared Function fmq() As String
            Return NameOf(fmq)
        End Function

        Public Shared Function fmr() As String
            Return NameOf(fmr)
        End Function

        Public Shared Function fms() As String
            Return NameOf(fms)
        End Function

        Public Shared Function fmt() As String
            Return NameOf(fmt)
        End Function

        Public Shared Function fmu() As String
            Return NameOf(fmu)
        End Function

        Public Shared Function fmv() As String
            Return NameOf(fmv)
        End Function

        Public Shared Function fmw() As String
            Return NameOf(fmw)
        End Function

        Public Shared Function fmx() As String
            Return NameOf(fmx)
        End Function

        Public Shared Function fmy() As String
            Return NameOf(fmy)
        End Function

        Public Shared Function fmz() As String
            Return NameOf(fmz)
        End Function

        Public Shared Function fna() As String
            Return NameOf(fna)
        End Function

        Public Shared Function fnb() As String
            Return NameOf(fnb)
        End Function

        Public Shared Function fnc() As String
            Return NameOf(fnc)
        End Function

        Public Shared Function fnd() As String
            Return NameOf(fnd)
        End Function

        Public Shared Function fne() As String
            Return NameOf(fne)
        End Function

        Public Shared Function fnf() As String
            Return NameOf(fnf)
        End Function

        Public Shared Function fng() As String
            Return NameOf(fng)
        End Function

        Public Shared Function fnh() As String
            Return NameOf(fnh)
        End Function

        Public Shared Function fni() As String
            Return NameOf(fni)
        End Function

        Public Shared Function fnj() As String
            Return NameOf(fnj)
        End Function

        Public Shared Function fnk() As String
            Return NameOf(fnk)
        End Function

        Public Shared Function fnl() As String
            Return NameOf(fnl)
        End Function

        Public Shared Function fnm() As String
            Return NameOf(fnm)
        End Function

        Public Shared Function fnn() As String
            Return NameOf(fnn)
        End Function

        Public Shared Function fno() As String
            Return NameOf(fno)
        End Function

        Public Shared Function fnp() As String
            Return NameOf(fnp)
        End Function

        Public Shared Function fnq() As String
            Return NameOf(fnq)
        End Function

        Public Shared Function fnr() As String
            Return NameOf(fnr)
        End Function

        Public Shared Function fns() As String
            Return NameOf(fns)
        End Function

        Public Shared Function fnt() As String
            Return NameOf(fnt)
        End Function

        Public Shared Function fnu() As String
            Return NameOf(fnu)
        End Function

        Public Shared Function fnv() As String
            Return NameOf(fnv)
        End Function

        Public Shared Function fnw() As String
            Return NameOf(fnw)
        End Function

        Public Shared Function fnx() As String
            Return NameOf(fnx)
        End Function

        Public Shared Function fny() As String
            Return NameOf(fny)
        End Function

        Public Shared Function fnz() As String
            Return NameOf(fnz)
        End Function

        Public Shared Function foa() As String
            Return NameOf(foa)
        End Function

        Public Shared Function fob() As String
            Return NameOf(fob)
        End Function

        Public Shared Function foc() As String
            Return NameOf(foc)
        End Function

        Public Shared Function fod() As String
            Return NameOf(fod)
        End Function

        Public Shared Function foe() As String
            Return NameOf(foe)
        End Function

        Public Shared Function fof() As String
            Return NameOf(fof)
        End Function

        Public Shared Function fog() As String
            Return NameOf(fog)
        End Function

        Public Shared Function foh() As String
            Return NameOf(foh)
        End Function

        Public Shared Function foi() As String
            Return NameOf(foi)
        End Function

        Public Shared Function fop() As String
            Return NameOf(fop)
        End Function

        Public Shared Function foq() As String
            Return NameOf(foq)
        End Function

        Public Shared Function fos() As String
            Return NameOf(fos)
        End Function

        Public Shared Function fot() As String
            Return NameOf(fot)
        End Function

        Public Shared Function fov() As String
            Return NameOf(fov)
        End Function

        Public Shared Function fqe() As String
            Return NameOf(fqe)
        End Function

        Public Shared Function fqf() As String
            Return NameOf(fqf)
        End Function

        Public Shared Function fqw() As String
            Return NameOf(fqw)
        End Function

        Public Shared Function frd() As String
            Return NameOf(frd)
        End Function

        Public Shared Function fre() As String
            Return NameOf(fre)
        End Function

        Public Shared Function frf() As String
            Return NameOf(frf)
        End Function

        Public Shared Function frg() As String
            Return NameOf(frg)
        End Function

        Public Shared Function frh() As String
            Return NameOf(frh)
        End Function

        Public Shared Function fri() As String
            Return NameOf(fri)
        End Function

        Public Shared Function frj() As String
            Return NameOf(frj)
        End Function

        Public Shared Function frk() As String
            Return NameOf(frk)
        End Function

        Public Shared Function frl() As String
            Return NameOf(frl)
        End Function

        Public Shared Function frm() As String
            Return NameOf(frm)
        End Function

        Public Shared Function frn() As String
            Return NameOf(frn)
        End Function

        Public Shared Function fro() As String
            Return NameOf(fro)
        End Function

        Public Shared Function frp() As String
            Return NameOf(frp)
        End Function

        Public Shared Function frq() As String
            Return NameOf(frq)
        End Function

        Public Shared Function frr() As String
            Return NameOf(frr)
        End Function

        Public Shared Function frs() As String
            Return NameOf(frs)
        End Function

        Public Shared Function frt() As String
            Return NameOf(frt)
        End Function

        Public Shared Function fru() As String
            Return NameOf(fru)
        End Function

        Public Shared Function frv() As String
            Return NameOf(frv)
        End Function

        Public Shared Function frw() As String
            Return NameOf(frw)
        End Function

        Public Shared Function frx() As String
            Return NameOf(frx)
        End Function

        Public Shared Function fry() As String
            Return NameOf(fry)
        End Function

        Public Shared Function frz() As String
            Return NameOf(frz)
        End Function

        Public Shared Function fsa() As String
            Return NameOf(fsa)
        End Function

        Public Shared Function fsb() As String
            Return NameOf(fsb)
        End Function

        Public Shared Function fsc() As String
            Return NameOf(fsc)
        End Function

        Public Shared Function fsd() As String
            Return NameOf(fsd)
        End Function

        Public Shared Function fse() As String
            Return NameOf(fse)
        End Function

        Public Shared Function fsf() As String
            Return NameOf(fsf)
        End Function

        Public Shared Function fsg() As String
            Return NameOf(fsg)
        End Function

        Public Shared Function fsh() As String
            Return NameOf(fsh)
        End Function

        Public Shared Function fsi() As String
            Return NameOf(fsi)
        End Function

        Public Shared Function fsj() As String
            Return NameOf(fsj)
        End Function

        Public Shared Function fsk() As String
            Return NameOf(fsk)
        End Function

        Public Shared Function fsl() As String
            Return NameOf(fsl)
        End Function

        Public Shared Function fsm() As String
            Return NameOf(fsm)
        End Function

        Public Shared Function fsn() As String
            Return NameOf(fsn)
        End Function

        Public Shared Function fso() As String
            Return NameOf(fso)
        End Function

        Public Shared Function fsp() As String
            Return NameOf(fsp)
        End Function

        Public Shared Function fsq() As String
            Return NameOf(fsq)
        End Function

        Public Shared Function fsr() As String
            Return NameOf(fsr)
        End Function

        Public Shared Function fss() As String
            Return NameOf(fss)
        End Function

        Public Shared Function fst() As String
            Return NameOf(fst)
        End Function

        Public Shared Function fsu() As String
            Return NameOf(fsu)
        End Function

        Public Shared Function fsv() As String
            Return NameOf(fsv)
        End Function

        Public Shared Function fsw() As String
            Return NameOf(fsw)
        End Function

        Public Shared Function fsx() As String
            Return NameOf(fsx)
        End Function

        Public Shared Function fsy() As String
            Return NameOf(fsy)
        End Function

        Public Shared Function fsz() As String
            Return NameOf(fsz)
        End Function

        Public Shared Function fta() As String
            Return NameOf(fta)
        End Function

        Public Shared Function ftb() As String
            Return NameOf(ftb)
        End Function

        Public Shared Function ftc() As String
            Return NameOf(ftc)
        End Function

        Public Shared Function ftd() As String
            Return NameOf(ftd)
        End Function

        Public Shared Function fte() As String
            Return NameOf(fte)
        End Function

        Public Shared Function fug() As String
            Return NameOf(fug)
        End Function

        Public Shared Function fvy() As String
            Return NameOf(fvy)
        End Function

        Public Shared Function fvz() As String
            Return NameOf(fvz)
        End Function

        Public Shared Function fyw() As String
            Return NameOf(fyw)
        End Function

        Public Shared Function fzv() As String
            Return NameOf(fzv)
        End Function

        Public Shared Function gab() As String
            Return NameOf(gab)
        End Function

        Public Shared Function gcd() As String
            Return NameOf(gcd)
        End Function

        Public Shared Function gce() As String
            Return NameOf(gce)
        End Function

        Public Shared Function gch() As String
            Return NameOf(gch)
        End Function

        Public Shared Function gcj() As String
            Return NameOf(gcj)
        End Function

        Public Shared Function gcn() As String
            Return NameOf(gcn)
        End Function

        Public Shared Function gel() As String
            Return NameOf(gel)
        End Function

        Public Shared Function geq() As String
            Return NameOf(geq)
        End Function

        Public Shared Function ger() As String
            Return NameOf(ger)
        End Function

        Public Shared Function ges() As String
            Return NameOf(ges)
        End Function

        Public Shared Function geu() As String
            Return NameOf(geu)
        End Function

        Public Shared Function gev() As String
            Return NameOf(gev)
        End Function

        Public Shared Function gew() As String
            Return NameOf(gew)
        End Function

        Public Shared Function gex() As String
            Return NameOf(gex)
        End Function

        Public Shared Function gey() As String
            Return NameOf(gey)
        End Function

        Public Shared Function gez() As String
            Return NameOf(gez)
        End Function

        Public Shared Function gfa() As String
            Return NameOf(gfa)
        End Function

        Public Shared Function gfb() As String
            Return NameOf(gfb)
        End Function

        Public Shared Function gfc() As String
            Return NameOf(gfc)
        End Function

        Public Shared Function gfd() As String
            Return NameOf(gfd)
        End Function

        Public Shared Function ggc() As String
            Return NameOf(ggc)
        End Function

        Public Shared Function ggn() As String
            Return NameOf(ggn)
        End Function

        Public Shared Function ggo() As String
            Return NameOf(ggo)
        End Function

        Public Shared Function ggp() As String
            Return NameOf(ggp)
        End Function

        Public Shared Function ggw() As String
            Return NameOf(ggw)
        End Function

        Public Shared Function ggx() As String
            Return NameOf(ggx)
        End Function

        Public Shared Function ggy() As String
            Return NameOf(ggy)
        End Function

        Public Shared Function ggz() As String
            Return NameOf(ggz)
        End Function

        Public Shared Function gha() As String
            Return NameOf(gha)
        End Function

        Public Shared Function ghb() As String
            Return NameOf(ghb)
        End Function

        Public Shared Function ghm() As String
            Return NameOf(ghm)
        End Function

        Public Shared Function ghn() As String
            Return NameOf(ghn)
        End Function

        Public Shared Function gho() As String
            Return NameOf(gho)
        End Function

        Public Shared Function ghq() As String
            Return NameOf(ghq)
        End Function

        Public Shared Function gkp() As String
            Return NameOf(gkp)
        End Function

        Public Shared Function gks() As String
            Return NameOf(gks)
        End Function

        Public Shared Function gkx() As String
            Return NameOf(gkx)
        End Function

        Public Shared Function glm() As String
            Return NameOf(glm)
        End Function

        Public Shared Function gln() As String
            Return NameOf(gln)
        End Function

        Public Shared Function glp() As String
            Return NameOf(glp)
        End Function

        Public Shared Function gly() As String
            Return NameOf(gly)
        End Function

        Public Shared Function glz() As String
            Return NameOf(glz)
        End Function

        Public Shared Function gmb() As String
            Return NameOf(gmb)
        End Function

        Public Shared Function gmd() As String
            Return NameOf(gmd)
        End Function

        Public Shared Function gmg() As String
            Return NameOf(gmg)
        End Function

        Public Shared Function gmh() As String
            Return NameOf(gmh)
        End Function

        Public Shared Function gmi() As String
            Return NameOf(gmi)
        End Function

        Public Shared Function gnd() As String
            Return NameOf(gnd)
        End Function

        Public Shared Function goh() As String
            Return NameOf(goh)
        End Function

        Public Shared Function goo() As String
            Return NameOf(goo)
        End Function

        Public Shared Function gos() As String
            Return NameOf(gos)
        End Function

        Public Shared Function got() As String
            Return NameOf(got)
        End Function

        Public Shared Function guj() As String
            Return NameOf(guj)
        End Function

        Public Shared Function guk() As String
            Return NameOf(guk)
        End Function

        Public Shared Function gul() As String
            Return NameOf(gul)
        End Function

        Public Shared Function gum() As String
            Return NameOf(gum)
        End Function

        Public Shared Function gun() As String
            Return NameOf(gun)
        End Function

        Public Shared Function guo() As String
            Return NameOf(guo)
        End Function

        Public Shared Function gup() As String
            Return NameOf(gup)
        End Function

        Public Shared Function guq() As String
            Return NameOf(guq)
        End Function

        Public Shared Function gve() As String
            Return NameOf(gve)
        End Function

        Public Shared Function gvj() As String
            Return NameOf(gvj)
        End Function

        Public Shared Function gwb() As String
            Return NameOf(gwb)
        End Function

        Public Shared Function gwd() As String
            Return NameOf(gwd)
        End Function

        Public Shared Function gwe() As String
            Return NameOf(gwe)
        End Function

        Public Shared Function gwf() As String
            Return NameOf(gwf)
        End Function

        Public Shared Function gwg() As String
            Return NameOf(gwg)
        End Function

        Public Shared Function gwh() As String
            Return NameOf(gwh)
        End Function

        Public Shared Function gwk() As String
            Return NameOf(gwk)
        End Function

        Public Shared Function gwm() As String
            Return NameOf(gwm)
        End Function

        Public Shared Function gwp() As String
            Return NameOf(gwp)
        End Function

        Public Shared Function gwq() As String
            Return NameOf(gwq)
        End Function

        Public Shared Function gwr() As String
            Return NameOf(gwr)
        End Function

        Public Shared Function gws() As String
            Return NameOf(gws)
        End Function

        Public Shared Function gwy() As String
            Return NameOf(gwy)
        End Function

        Public Shared Function gwz() As String
            Return NameOf(gwz)
        End Function

        Public Shared Function gxa() As String
            Return NameOf(gxa)
        End Function

        Public Shared Function gxb() As String
            Return NameOf(gxb)
        End Function

        Public Shared Function gxc() As String
            Return NameOf(gxc)
        End Function

        Public Shared Function gxd() As String
            Return NameOf(gxd)
        End Function

        Public Shared Function gxl() As String
            Return NameOf(gxl)
        End Function

        Public Shared Function gxm() As String
            Return NameOf(gxm)
        End Function

        Public Shared Function gxn() As String
            Return NameOf(gxn)
        End Function

        Public Shared Function gxo() As String
            Return NameOf(gxo)
        End Function

        Public Shared Function gxp() As String
            Return NameOf(gxp)
        End Function

        Public Shared Function gxq() As String
            Return NameOf(gxq)
        End Function

        Public Shared Function gxt() As String
            Return NameOf(gxt)
        End Function

        Public Shared Function gxu() As String
            Return NameOf(gxu)
        End Function

        Public Shared Function gxv() As String
            Return NameOf(gxv)
        End Function

        Public Shared Function gxw() As String
            Return NameOf(gxw)
        End Function

        Public Shared Function gxy() As String
            Return NameOf(gxy)
        End Function

        Public Shared Function gyb() As String
            Return NameOf(gyb)
        End Function

        Public Shared Function gyh() As String
            Return NameOf(gyh)
        End Function

        Public Shared Function gyi() As String
            Return NameOf(gyi)
        End Function

        Public Shared Function gyj() As String
            Return NameOf(gyj)
        End Function

        Public Shared Function gyk() As String
            Return NameOf(gyk)
        End Function

        Public Shared Function gyu() As String
            Return NameOf(gyu)
        End Function

        Public Shared Function gyv() As String
            Return NameOf(gyv)
        End Function

        Public Shared Function gyw() As String
            Return NameOf(gyw)
        End Function

        Public Shared Function gyx() As String
            Return NameOf(gyx)
        End Function

        Public Shared Function gyy() As String
            Return NameOf(gyy)
        End Function

        Public Shared Function gza() As String
            Return NameOf(gza)
        End Function

        Public Shared Function gzc() As String
            Return NameOf(gzc)
        End Function

        Public Shared Function gzd() As String
            Return NameOf(gzd)
        End Function

        Public Shared Function gzh() As String
            Return NameOf(gzh)
        End Function

        Public Shared Function gzj() As String
            Return NameOf(gzj)
        End Function

        Public Shared Function gzt() As String
            Return NameOf(gzt)
        End Function

        Public Shared Function gzx() As String
            Return NameOf(gzx)
        End Function

        Public Shared Function had() As String
            Return NameOf(had)
        End Function

        Public Shared Function hae() As String
            Return NameOf(hae)
        End Function

        Public Shared Function ham() As String
            Return NameOf(ham)
        End Function

        Public Shared Function han() As String
            Return NameOf(han)
        End Function

        Public Shared Function hao() As String
            Return NameOf(hao)
        End Function

        Public Shared Function hbe() As String
            Return NameOf(hbe)
        End Function

        Public Shared Function hbf() As String
            Return NameOf(hbf)
        End Function

        Public Shared Function hbg() As String
            Return NameOf(hbg)
        End Function

        Public Shared Function hbh() As String
            Return NameOf(hbh)
        End Function

        Public Shared Function hbi() As String
            Return NameOf(hbi)
        End Function

        Public Shared Function hbj() As String
            Return NameOf(hbj)
        End Function

        Public Shared Function hbk() As String
            Return NameOf(hbk)
        End Function

        Public Shared Function hbl() As String
            Return NameOf(hbl)
        End Function

        Public Shared Function hbm() As String
            Return NameOf(hbm)
        End Function

        Public Shared Function hbn() As String
            Return NameOf(hbn)
        End Function

        Public Shared Function hbo() As String
            Return NameOf(hbo)
        End Function

        Public Shared Function hbp() As String
            Return NameOf(hbp)
        End Function

        Public Shared Function hbq() As String
            Return NameOf(hbq)
        End Function

        Public Shared Function hbr() As String
            Return NameOf(hbr)
        End Function

        Public Shared Function hbs() As String
            Return NameOf(hbs)
        End Function

        Public Shared Function hbt() As String
            Return NameOf(hbt)
        End Function

        Public Shared Function hbu() As String
            Return NameOf(hbu)
        End Function

        Public Shared Function hbv() As String
            Return NameOf(hbv)
        End Function

        Public Shared Function hbw() As String
            Return NameOf(hbw)
        End Function

        Public Shared Function hbx() As String
            Return NameOf(hbx)
        End Function

        Public Shared Function hby() As String
            Return NameOf(hby)
        End Function

        Public Shared Function hbz() As String
            Return NameOf(hbz)
        End Function

        Public Shared Function hca() As String
            Return NameOf(hca)
        End Function

        Public Shared Function hcb() As String
            Return NameOf(hcb)
        End Function

        Public Shared Function hcc() As String
            Return NameOf(hcc)
        End Function

        Public Shared Function hcd() As String
            Return NameOf(hcd)
        End Function

        Public Shared Function hce() As String
            Return NameOf(hce)
        End Function

        Public Shared Function hcf() As String
            Return NameOf(hcf)
        End Function

        Public Shared Function hcg() As String
            Return NameOf(hcg)
        End Function

        Public Shared Function hch() As String
            Return NameOf(hch)
        End Function

        Public Shared Function hci() As String
            Return NameOf(hci)
        End Function

        Public Shared Function hcj() As String
            Return NameOf(hcj)
        End Function

        Public Shared Function hck() As String
            Return NameOf(hck)
        End Function

        Public Shared Function hcl() As String
            Return NameOf(hcl)
        End Function

        Public Shared Function hcm() As String
            Return NameOf(hcm)
        End Function

        Public Shared Function hcn() As String
            Return NameOf(hcn)
        End Function

        Public Shared Function hco() As String
            Return NameOf(hco)
        End Function

        Public Shared Function hcp() As String
            Return NameOf(hcp)
        End Function

        Public Shared Function hcq() As String
            Return NameOf(hcq)
        End Function

        Public Shared Function hcr() As String
            Return NameOf(hcr)
        End Function

        Public Shared Function hcs() As String
            Return NameOf(hcs)
        End Function

        Public Shared Function hct() As String
            Return NameOf(hct)
        End Function

        Public Shared Function hcu() As String
            Return NameOf(hcu)
        End Function

        Public Shared Function hcv() As String
            Return NameOf(hcv)
        End Function

        Public Shared Function hcw() As String
            Return NameOf(hcw)
        End Function

        Public Shared Function hcx() As String
            Return NameOf(hcx)
        End Function

        Public Shared Function hcy() As String
            Return NameOf(hcy)
        End Function

        Public Shared Function hcz() As String
            Return NameOf(hcz)
        End Function

        Public Shared Function hda() As String
            Return NameOf(hda)
        End Function

        Public Shared Function hdb() As String
            Return NameOf(hdb)
        End Function

        Public Shared Function hdc() As String
            Return NameOf(hdc)
        End Function

        Public Shared Function hdd() As String
            Return NameOf(hdd)
        End Function

        Public Shared Function hde() As String
            Return NameOf(hde)
        End Function

        Public Shared Function hdf() As String
            Return NameOf(hdf)
        End Function

        Public Shared Function hdh() As String
            Return NameOf(hdh)
        End Function

        Public Shared Function hee() As String
            Return NameOf(hee)
        End Function

        Public Shared Function hef() As String
            Return NameOf(hef)
        End Function

        Public Shared Function hen() As String
            Return NameOf(hen)
        End Function

        Public Shared Function heo() As String
            Return NameOf(heo)
        End Function

        Public Shared Function hep() As String
            Return NameOf(hep)
        End Function

        Public Shared Function hes() As String
            Return NameOf(hes)
        End Function

        Public Shared Function het() As String
            Return NameOf(het)
        End Function

        Public Shared Function hew() As String
            Return NameOf(hew)
        End Function

        Public Shared Function hex() As String
            Return NameOf(hex)
        End Function

        Public Shared Function hey() As String
            Return NameOf(hey)
        End Function

        Public Shared Function hez() As String
            Return NameOf(hez)
        End Function

        Public Shared Function hfa() As String
            Return NameOf(hfa)
        End Function

        Public Shared Function hfb() As String
            Return NameOf(hfb)
        End Function

        Public Shared Function hfc() As String
            Return NameOf(hfc)
        End Function

        Public Shared Function hfd() As String
            Return NameOf(hfd)
        End Function

        Public Shared Function hff() As String
            Return NameOf(hff)
        End Function

        Public Shared Function hfg() As String
            Return NameOf(hfg)
        End Function

        Public Shared Function hfh() As String
            Return NameOf(hfh)
        End Function

        Public Shared Function hfi() As String
            Return NameOf(hfi)
        End Function

        Public Shared Function hfj() As String
            Return NameOf(hfj)
        End Function

        Public Shared Function hfk() As String
            Return NameOf(hfk)
        End Function

        Public Shared Function hfl() As String
            Return NameOf(hfl)
        End Function

        Public Shared Function hfm() As String
            Return NameOf(hfm)
        End Function

        Public Shared Function hfn() As String
            Return NameOf(hfn)
        End Function

        Public Shared Function hfo() As String
            Return NameOf(hfo)
        End Function

        Public Shared Function hfp() As String
            Return NameOf(hfp)
        End Function

        Public Shared Function hfq() As String
            Return NameOf(hfq)
        End Function

        Public Shared Function hfr() As String
            Return NameOf(hfr)
        End Function

        Public Shared Function hfs() As String
            Return NameOf(hfs)
        End Function

        Public Shared Function hft() As String
            Return NameOf(hft)
        End Function

        Public Shared Function hfu() As String
            Return NameOf(hfu)
        End Function

        Public Shared Function hfv() As String
            Return NameOf(hfv)
        End Function

        Public Shared Function hfw() As String
            Return NameOf(hfw)
        End Function

        Public Shared Function hfx() As String
            Return NameOf(hfx)
        End Function

        Public Shared Function hfy() As String
            Return NameOf(hfy)
        End Function

        Public Shared Function hfz() As String
            Return NameOf(hfz)
        End Function

        Public Shared Function hga() As String
            Return NameOf(hga)
        End Function

        Public Shared Function hgb() As String
            Return NameOf(hgb)
        End Function

        Public Shared Function hgc() As String
            Return NameOf(hgc)
        End Function

        Public Shared Function hgd() As String
            Return NameOf(hgd)
        End Function

        Public Shared Function hge() As String
            Return NameOf(hge)
        End Function

        Public Shared Function hgf() As String
            Return NameOf(hgf)
        End Function

        Public Shared Function hgg() As String
            Return NameOf(hgg)
        End Function

        Public Shared Function hgh() As String
            Return NameOf(hgh)
        End Function

        Public Shared Function hgi() As String
            Return NameOf(hgi)
        End Function

        Public Shared Function hgj() As String
            Return NameOf(hgj)
        End Function

        Public Shared Function hgk() As String
            Return NameOf(hgk)
        End Function

        Public Shared Function hgl() As String
            Return NameOf(hgl)
        End Function

        Public Shared Function hgm() As String
            Return NameOf(hgm)
        End Function

        Public Shared Function hgn() As String
            Return NameOf(hgn)
        End Function

        Public Shared Function hgo() As String
            Return NameOf(hgo)
        End Function

        Public Shared Function hgp() As String
            Return NameOf(hgp)
        End Function

        Public Shared Function hgq() As String
            Return NameOf(hgq)
        End Function

        Public Shared Function hgr() As String
            Return NameOf(hgr)
        End Function

        Public Shared Function hgs() As String
            Return NameOf(hgs)
        End Function

        Public Shared Function hgt() As String
            Return NameOf(hgt)
        End Function

        Public Shared Function hgu() As String
            Return NameOf(hgu)
        End Function

        Public Shared Function hgv() As String
            Return NameOf(hgv)
        End Function

        Public Shared Function hgw() As String
            Return NameOf(hgw)
        End Function

        Public Shared Function hgx() As String
            Return NameOf(hgx)
        End Function

        Public Shared Function hgy() As String
            Return NameOf(hgy)
        End Function

        Public Shared Function hgz() As String
            Return NameOf(hgz)
        End Function

        Public Shared Function hha() As String
            Return NameOf(hha)
        End Function

        Public Shared Function hhb() As String
            Return NameOf(hhb)
        End Function

        Public Shared Function hhc() As String
            Return NameOf(hhc)
        End Function

        Public Shared Function hhd() As String
            Return NameOf(hhd)
        End Function

        Public Shared Function hhe() As String
            Return NameOf(hhe)
        End Function

        Public Shared Function hhf() As String
            Return NameOf(hhf)
        End Function

        Public Shared Function hhg() As String
            Return NameOf(hhg)
        End Function

        Public Shared Function hhj() As String
            Return NameOf(hhj)
        End Function

        Public Shared Function hhk() As String
            Return NameOf(hhk)
        End Function

        Public Shared Function hhl() As String
            Return NameOf(hhl)
        End Function

        Public Shared Function hhy() As String
            Return NameOf(hhy)
        End Function

        Public Shared Function hhz() As String
            Return NameOf(hhz)
        End Function

        Public Shared Function hia() As String
            Return NameOf(hia)
        End Function

        Public Shared Function hib() As String
            Return NameOf(hib)
        End Function

        Public Shared Function hic() As String
            Return NameOf(hic)
        End Function

        Public Shared Function hid() As String
            Return NameOf(hid)
        End Function

        Public Shared Function hif() As String
            Return NameOf(hif)
        End Function

        Public Shared Function hig() As String
            Return NameOf(hig)
        End Function

        Public Shared Function hih() As String
            Return NameOf(hih)
        End Function

        Public Shared Function hii() As String
            Return NameOf(hii)
        End Function

        Public Shared Function hij() As String
            Return NameOf(hij)
        End Function

        Public Shared Function hip() As String
            Return NameOf(hip)
        End Function

        Public Shared Function hit() As String
            Return NameOf(hit)
        End Function

        Public Shared Function hiu() As String
            Return NameOf(hiu)
        End Function

        Public Shared Function hiv() As String
            Return NameOf(hiv)
        End Function

        Public Shared Function hiw() As String
            Return NameOf(hiw)
        End Function

        Public Shared Function hix() As String
            Return NameOf(hix)
        End Function

        Public Shared Function hiy() As String
            Return NameOf(hiy)
        End Function

        Public Shared Function hkg() As String
            Return NameOf(hkg)
        End Function

        Public Shared Function hkh() As String
            Return NameOf(hkh)
        End Function

        Public Shared Function hki() As String
            Return NameOf(hki)
        End Function

        Public Shared Function hkj() As String
            Return NameOf(hkj)
        End Function

        Public Shared Function hkk() As String
            Return NameOf(hkk)
        End Function

        Public Shared Function hkl() As String
            Return NameOf(hkl)
        End Function

        Public Shared Function hkm() As String
            Return NameOf(hkm)
        End Function

        Public Shared Function hkn() As String
            Return NameOf(hkn)
        End Function

        Public Shared Function hko() As String
            Return NameOf(hko)
        End Function

        Public Shared Function hkp() As String
            Return NameOf(hkp)
        End Function

        Public Shared Function hkq() As String
            Return NameOf(hkq)
        End Function

        Public Shared Function hkr() As String
            Return NameOf(hkr)
        End Function

        Public Shared Function hks() As String
            Return NameOf(hks)
        End Function

        Public Shared Function hkt() As String
            Return NameOf(hkt)
        End Function

        Public Shared Function hku() As String
            Return NameOf(hku)
        End Function

        Public Shared Function hkv() As String
            Return NameOf(hkv)
        End Function

        Public Shared Function hkw() As String
            Return NameOf(hkw)
        End Function

        Public Shared Function hkx() As String
            Return NameOf(hkx)
        End Function

        Public Shared Function hky() As String
            Return NameOf(hky)
        End Function

        Public Shared Function hkz() As String
            Return NameOf(hkz)
        End Function

        Public Shared Function hla() As String
            Return NameOf(hla)
        End Function

        Public Shared Function hlb() As String
            Return NameOf(hlb)
        End Function

        Public Shared Function hlc() As String
            Return NameOf(hlc)
        End Function

        Public Shared Function hld() As String
            Return NameOf(hld)
        End Function

        Public Shared Function hle() As String
            Return NameOf(hle)
        End Function

        Public Shared Function hlf() As String
            Return NameOf(hlf)
        End Function

        Public Shared Function hlg() As String
            Return NameOf(hlg)
        End Function

        Public Shared Function hlh() As String
            Return NameOf(hlh)
        End Function

        Public Shared Function hli() As String
            Return NameOf(hli)
        End Function

        Public Shared Function hlj() As String
            Return NameOf(hlj)
        End Function

        Public Shared Function hlk() As String
            Return NameOf(hlk)
        End Function

        Public Shared Function hll() As String
            Return NameOf(hll)
        End Function

        Public Shared Function hlm() As String
            Return NameOf(hlm)
        End Function

        Public Shared Function hln() As String
            Return NameOf(hln)
        End Function

        Public Shared Function hlo() As String
            Return NameOf(hlo)
        End Function

        Public Shared Function hlp() As String
            Return NameOf(hlp)
        End Function

        Public Shared Function hlq() As String
            Return NameOf(hlq)
        End Function

        Public Shared Function hlr() As String
            Return NameOf(hlr)
        End Function

        Public Shared Function hls() As String
            Return NameOf(hls)
        End Function

        Public Shared Function hlt() As String
            Return NameOf(hlt)
        End Function

        Public Shared Function hlu() As String
            Return NameOf(hlu)
        End Function

        Public Shared Function hlv() As String
            Return NameOf(hlv)
        End Function

        Public Shared Function hlw() As String
            Return NameOf(hlw)
        End Function

        Public Shared Function hlx() As String
            Return NameOf(hlx)
        End Function

        Public Shared Function hly() As String
            Return NameOf(hly)
        End Function

        Public Shared Function hlz() As String
            Return NameOf(hlz)
        End Function

        Public Shared Function hma() As String
            Return NameOf(hma)
        End Function

        Public Shared Function hmb() As String
            Return NameOf(hmb)
        End Function

        Public Shared Function hmc() As String
            Return NameOf(hmc)
        End Function

        Public Shared Function hmd() As String
            Return NameOf(hmd)
        End Function

        Public Shared Function hme() As String
            Return NameOf(hme)
        End Function

        Public Shared Function hmf() As String
            Return NameOf(hmf)
        End Function

        Public Shared Function hmg() As String
            Return NameOf(hmg)
        End Function

        Public Shared Function hmh() As String
            Return NameOf(hmh)
        End Function

        Public Shared Function hmi() As String
            Return NameOf(hmi)
        End Function

        Public Shared Function hmj() As String
            Return NameOf(hmj)
        End Function

        Public Shared Function hmk() As String
            Return NameOf(hmk)
        End Function

        Public Shared Function hml() As String
            Return NameOf(hml)
        End Function

        Public Shared Function hmm() As String
            Return NameOf(hmm)
        End Function

        Public Shared Function hmn() As String
            Return NameOf(hmn)
        End Function

        Public Shared Function hmo() As String
            Return NameOf(hmo)
        End Function

        Public Shared Function hmp() As String
            Return NameOf(hmp)
        End Function

        Public Shared Function hmq() As String
            Return NameOf(hmq)
        End Function

        Public Shared Function hmr() As String
            Return NameOf(hmr)
        End Function

        Public Shared Function hms() As String
            Return NameOf(hms)
        End Function

        Public Shared Function hmt() As String
            Return NameOf(hmt)
        End Function

        Public Shared Function hmu() As String
            Return NameOf(hmu)
        End Function

        Public Shared Function hmv() As String
            Return NameOf(hmv)
        End Function

        Public Shared Function hmw() As String
            Return NameOf(hmw)
        End Function

        Public Shared Function hmx() As String
            Return NameOf(hmx)
        End Function

        Public Shared Function hmy() As String
            Return NameOf(hmy)
        End Function

        Public Shared Function hmz() As String
            Return NameOf(hmz)
        End Function

        Public Shared Function hna() As String
            Return NameOf(hna)
        End Function

        Public Shared Function hnb() As String
            Return NameOf(hnb)
        End Function

        Public Shared Function hnc() As String
            Return NameOf(hnc)
        End Function

        Public Shared Function hnd() As String
            Return NameOf(hnd)
        End Function

        Public Shared Function hne() As String
            Return NameOf(hne)
        End Function

        Public Shared Function hnf() As String
            Return NameOf(hnf)
        End Function

        Public Shared Function hnl() As String
            Return NameOf(hnl)
        End Function

        Public Shared Function hnm() As String
            Return NameOf(hnm)
        End Function

        Public Shared Function hnn() As String
            Return NameOf(hnn)
        End Function

        Public Shared Function hno() As String
            Return NameOf(hno)
        End Function

        Public Shared Function hnp() As String
            Return NameOf(hnp)
        End Function

        Public Shared Function hnq() As String
            Return NameOf(hnq)
        End Function

        Public Shared Function hpb() As String
            Return NameOf(hpb)
        End Function

        Public Shared Function hpc() As String
            Return NameOf(hpc)
        End Function

        Public Shared Function hpd() As String
            Return NameOf(hpd)
        End Function

        Public Shared Function hpe() As String
            Return NameOf(hpe)
        End Function

        Public Shared Function hpf() As String
            Return NameOf(hpf)
        End Function

        Public Shared Function hpg() As String
            Return NameOf(hpg)
        End Function

        Public Shared Function hph() As String
            Return NameOf(hph)
        End Function

        Public Shared Function hpi() As String
            Return NameOf(hpi)
        End Function

        Public Shared Function hpj() As String
            Return NameOf(hpj)
        End Function

        Public Shared Function hpk() As String
            Return NameOf(hpk)
        End Function

        Public Shared Function hpl() As String
            Return NameOf(hpl)
        End Function

        Public Shared Function hpm() As String
            Return NameOf(hpm)
        End Function

        Public Shared Function hpn() As String
            Return NameOf(hpn)
        End Function

        Public Shared Function hpo() As String
            Return NameOf(hpo)
        End Function

        Public Shared Function hpp() As String
            Return NameOf(hpp)
        End Function

        Public Shared Function hpq() As String
            Return NameOf(hpq)
        End Function

        Public Shared Function hpr() As String
            Return NameOf(hpr)
        End Function

        Public Shared Function hps() As String
            Return NameOf(hps)
        End Function

        Public Shared Function hpt() As String
            Return NameOf(hpt)
        End Function

        Public Shared Function hpu() As String
            Return NameOf(hpu)
        End Function

        Public Shared Function hpv() As String
            Return NameOf(hpv)
        End Function

        Public Shared Function hpw() As String
            Return NameOf(hpw)
        End Function

        Public Shared Function hpx() As String
            Return NameOf(hpx)
        End Function

        Public Shared Function hpy() As String
            Return NameOf(hpy)
        End Function

        Public Shared Function hpz() As String
            Return NameOf(hpz)
        End Function

        Public Shared Function hqa() As String
            Return NameOf(hqa)
        End Function

        Public Shared Function hqb() As String
            Return NameOf(hqb)
        End Function

        Public Shared Function hqc() As String
            Return NameOf(hqc)
        End Function

        Public Shared Function hqd() As String
            Return NameOf(hqd)
        End Function

        Public Shared Function hqe() As String
            Return NameOf(hqe)
        End Function

        Public Shared Function hqf() As String
            Return NameOf(hqf)
        End Function

        Public Shared Function hqg() As String
            Return NameOf(hqg)
        End Function

        Public Shared Function hqh() As String
            Return NameOf(hqh)
        End Function

        Public Shared Function hqi() As String
            Return NameOf(hqi)
        End Function

        Public Shared Function hqj() As String
            Return NameOf(hqj)
        End Function

        Public Shared Function hqk() As String
            Return NameOf(hqk)
        End Function

        Public Shared Function hql() As String
            Return NameOf(hql)
        End Function

        Public Shared Function hqm() As String
            Return NameOf(hqm)
        End Function

        Public Shared Function hqn() As String
            Return NameOf(hqn)
        End Function

        Public Shared Function hqo() As String
            Return NameOf(hqo)
        End Function

        Public Shared Function hqp() As String
            Return NameOf(hqp)
        End Function

        Public Shared Function hux() As String
            Return NameOf(hux)
        End Function

        Public Shared Function huy() As String
            Return NameOf(huy)
        End Function

        Public Shared Function hxb() As String
            Return NameOf(hxb)
        End Function

        Public Shared Function hxc() As String
            Return NameOf(hxc)
        End Function

        Public Shared Function hxd() As String
            Return NameOf(hxd)
        End Function

        Public Shared Function hxe() As String
            Return NameOf(hxe)
        End Function

        Public Shared Function hxf() As String
            Return NameOf(hxf)
        End Function

        Public Shared Function hxg() As String
            Return NameOf(hxg)
        End Function

        Public Shared Function hxh() As String
            Return NameOf(hxh)
        End Function

        Public Shared Function hxi() As String
            Return NameOf(hxi)
        End Function

        Public Shared Function hxj() As String
            Return NameOf(hxj)
        End Function

        Public Shared Function hxk() As String
            Return NameOf(hxk)
        End Function

        Public Shared Function hxl() As String
            Return NameOf(hxl)
        End Function

        Public Shared Function hxm() As String
            Return NameOf(hxm)
        End Function

        Public Shared Function hxn() As String
            Return NameOf(hxn)
        End Function

        Public Shared Function hxo() As String
            Return NameOf(hxo)
        End Function

        Public Shared Function hxp() As String
            Return NameOf(hxp)
        End Function

        Public Shared Function hxq() As String
            Return NameOf(hxq)
        End Function

        Public Shared Function hxr() As String
            Return NameOf(hxr)
        End Function

        Public Shared Function hxs() As String
            Return NameOf(hxs)
        End Function

        Public Shared Function hxt() As String
            Return NameOf(hxt)
        End Function

        Public Shared Function iea() As String
            Return NameOf(iea)
        End Function

        Public Shared Function igx() As String
            Return NameOf(igx)
        End Function

        Public Shared Function iha() As String
            Return NameOf(iha)
        End Function

        Public Shared Function ihd() As String
            Return NameOf(ihd)
        End Function

        Public Shared Function ihe() As String
            Return NameOf(ihe)
        End Function

        Public Shared Function ihf() As String
            Return NameOf(ihf)
        End Function

        Public Shared Function ihs() As String
            Return NameOf(ihs)
        End Function

        Public Shared Function iht() As String
            Return NameOf(iht)
        End Function

        Public Shared Function ihu() As String
            Return NameOf(ihu)
        End Function

        Public Shared Function ihv() As String
            Return NameOf(ihv)
        End Function

        Public Shared Function ihw() As String
            Return NameOf(ihw)
        End Function

        Public Shared Function ihx() As String
            Return NameOf(ihx)
        End Function

        Public Shared Function ihy() As String
            Return NameOf(ihy)
        End Function

        Public Shared Function ihz() As String
            Return NameOf(ihz)
        End Function

        Public Shared Function iia() As String
            Return NameOf(iia)
        End Function

        Public Shared Function iib() As String
            Return NameOf(iib)
        End Function

        Public Shared Function iic() As String
            Return NameOf(iic)
        End Function

        Public Shared Function iid() As String
            Return NameOf(iid)
        End Function

        Public Shared Function iie() As String
            Return NameOf(iie)
        End Function

        Public Shared Function iif() As String
            Return NameOf(iif)
        End Function

        Public Shared Function iig() As String
            Return NameOf(iig)
        End Function

        Public Shared Function iih() As String
            Return NameOf(iih)
        End Function

        Public Shared Function iii() As String
            Return NameOf(iii)
        End Function

        Public Shared Function iij() As String
            Return NameOf(iij)
        End Function

        Public Shared Function iik() As String
            Return NameOf(iik)
        End Function

        Public Shared Function iil() As String
            Return NameOf(iil)
        End Function

        Public Shared Function iim() As String
            Return NameOf(iim)
        End Function

        Public Shared Function ikj() As String
            Return NameOf(ikj)
        End Function

        Public Shared Function ikk() As String
            Return NameOf(ikk)
        End Function

        Public Shared Function ikl() As String
            Return NameOf(ikl)
        End Function

        Public Shared Function ikm() As String
            Return NameOf(ikm)
        End Function

        Public Shared Function ikn() As String
            Return NameOf(ikn)
        End Function

        Public Shared Function iko() As String
            Return NameOf(iko)
        End Function

        Public Shared Function ikp() As String
            Return NameOf(ikp)
        End Function

        Public Shared Function ikq() As String
            Return NameOf(ikq)
        End Function

        Public Shared Function ikr() As String
            Return NameOf(ikr)
        End Function

        Public Shared Function iks() As String
            Return NameOf(iks)
        End Function

        Public Shared Function ikt() As String
            Return NameOf(ikt)
        End Function

        Public Shared Function iku() As String
            Return NameOf(iku)
        End Function

        Public Shared Function ikv() As String
            Return NameOf(ikv)
        End Function

        Public Shared Function ikw() As String
            Return NameOf(ikw)
        End Function

        Public Shared Function ikx() As String
            Return NameOf(ikx)
        End Function

        Public Shared Function iky() As String
            Return NameOf(iky)
        End Function

        Public Shared Function ikz() As String
            Return NameOf(ikz)
        End Function

        Public Shared Function ila() As String
            Return NameOf(ila)
        End Function

        Public Shared Function ilb() As String
            Return NameOf(ilb)
        End Function

        Public Shared Function ilc() As String
            Return NameOf(ilc)
        End Function

        Public Shared Function ild() As String
            Return NameOf(ild)
        End Function

        Public Shared Function ile() As String
            Return NameOf(ile)
        End Function

        Public Shared Function ilf() As String
            Return NameOf(ilf)
        End Function

        Public Shared Function ilg() As String
            Return NameOf(ilg)
        End Function

        Public Shared Function ilh() As String
            Return NameOf(ilh)
        End Function

        Public Shared Function ili() As String
            Return NameOf(ili)
        End Function

        Public Shared Function ilj() As String
            Return NameOf(ilj)
        End Function

        Public Shared Function ilk() As String
            Return NameOf(ilk)
        End Function

        Public Shared Function ill() As String
            Return NameOf(ill)
        End Function

        Public Shared Function ilm() As String
            Return NameOf(ilm)
        End Function

        Public Shared Function iln() As String
            Return NameOf(iln)
        End Function

        Public Shared Function ilo() As String
            Return NameOf(ilo)
        End Function

        Public Shared Function iom() As String
            Return NameOf(iom)
        End Function

        Public Shared Function ion() As String
            Return NameOf(ion)
        End Function

        Public Shared Function ioo() As String
            Return NameOf(ioo)
        End Function

        Public Shared Function iop() As String
            Return NameOf(iop)
        End Function

        Public Shared Function ioq() As String
            Return NameOf(ioq)
        End Function

        Public Shared Function iss() As String
            Return NameOf(iss)
        End Function

        Public Shared Function ist() As String
            Return NameOf(ist)
        End Function

        Public Shared Function isu() As String
            Return NameOf(isu)
        End Function

        Public Shared Function isv() As String
            Return NameOf(isv)
        End Function

        Public Shared Function isw() As String
            Return NameOf(isw)
        End Function

        Public Shared Function isx() As String
            Return NameOf(isx)
        End Function

        Public Shared Function isy() As String
            Return NameOf(isy)
        End Function

        Public Shared Function isz() As String
            Return NameOf(isz)
        End Function

        Public Shared Function ita() As String
            Return NameOf(ita)
        End Function

        Public Shared Function itb() As String
            Return NameOf(itb)
        End Function

        Public Shared Function itc() As String
            Return NameOf(itc)
        End Function

        Public Shared Function itd() As String
            Return NameOf(itd)
        End Function

        Public Shared Function ite() As String
            Return NameOf(ite)
        End Function

        Public Shared Function itf() As String
            Return NameOf(itf)
        End Function

        Public Shared Function itg() As String
            Return NameOf(itg)
        End Function

        Public Shared Function ith() As String
            Return NameOf(ith)
        End Function

        Public Shared Function iti() As String
            Return NameOf(iti)
        End Function

        Public Shared Function itj() As String
            Return NameOf(itj)
        End Function

        Public Shared Function itk() As String
            Return NameOf(itk)
        End Function

        Public Shared Function itl() As String
            Return NameOf(itl)
        End Function

        Public Shared Function itm() As String
            Return NameOf(itm)
        End Function

        Public Shared Function itn() As String
            Return NameOf(itn)
        End Function

        Public Shared Function ito() As String
            Return NameOf(ito)
        End Function

        Public Shared Function itp() As String
            Return NameOf(itp)
        End Function

        Public Shared Function itq() As String
            Return NameOf(itq)
        End Function

        Public Shared Function itr() As String
            Return NameOf(itr)
        End Function

        Public Shared Function its() As String
            Return NameOf(its)
        End Function

        Public Shared Function itt() As String
            Return NameOf(itt)
        End Function

        Public Shared Function itu() As String
            Return NameOf(itu)
        End Function

        Public Shared Function jwe() As String
            Return NameOf(jwe)
        End Function

        Public Shared Function jwh() As String
            Return NameOf(jwh)
        End Function

        Public Shared Function jwi() As String
            Return NameOf(jwi)
        End Function

        Public Shared Function jwj() As String
            Return NameOf(jwj)
        End Function

        Public Shared Function jwk() As String
            Return NameOf(jwk)
        End Function

        Public Shared Function jwl() As String
            Return NameOf(jwl)
        End Function

        Public Shared Function jws() As String
            Return NameOf(jws)
        End Function

        Public Shared Function jww() As String
            Return NameOf(jww)
        End Function

        Public Shared Function jwx() As String
            Return NameOf(jwx)
        End Function

        Public Shared Function jwz() As String
            Return NameOf(jwz)
        End Function

        Public Shared Function jxe() As String
            Return NameOf(jxe)
        End Function

        Public Shared Function jxi() As String
            Return NameOf(jxi)
        End Function

        Public Shared Function ªª() As String
            Return NameOf(ªª)
        End Function

        Public Shared Function ªΐ() As String
            Return NameOf(ªΐ)
        End Function

        Public Shared Function ªΓ() As String
            Return NameOf(ªΓ)
        End Function

        Public Shared Function ªΖ() As String
            Return NameOf(ªΖ)
        End Function

        Public Shared Function ªΘ() As String
            Return NameOf(ªΘ)
        End Function

        Public Shared Function ªΣ() As String
            Return NameOf(ªΣ)
        End Function

        Public Shared Function ªδ() As String
            Return NameOf(ªδ)
        End Function

        Public Shared Function ªε() As String
            Return NameOf(ªε)
        End Function

        Public Shared Function ªη() As String
            Return NameOf(ªη)
        End Function

        Public Shared Function ªκ() As String
            Return NameOf(ªκ)
        End Function

        Public Shared Function ªλ() As String
            Return NameOf(ªλ)
        End Function

        Public Shared Function ªμ() As String
            Return NameOf(ªμ)
        End Function

        Public Shared Function ªν() As String
            Return NameOf(ªν)
        End Function

        Public Shared Function ªξ() As String
            Return NameOf(ªξ)
        End Function

        Public Shared Function ªο() As String
            Return NameOf(ªο)
        End Function

        Public Shared Function ªπ() As String
            Return NameOf(ªπ)
        End Function

        Public Shared Function ªρ() As String
            Return NameOf(ªρ)
        End Function

        Public Shared Function ªτ() As String
            Return NameOf(ªτ)
        End Function

        Public Shared Function ªυ() As String
            Return NameOf(ªυ)
        End Function

        Public Shared Function ªφ() As String
            Return NameOf(ªφ)
        End Function

        Public Shared Function ªχ() As String
            Return NameOf(ªχ)
        End Function

        Public Shared Function ªψ() As String
            Return NameOf(ªψ)
        End Function

        Public Shared Function ªω() As String
            Return NameOf(ªω)
        End Function

        Public Shared Function ªϊ() As String
            Return NameOf(ªϊ)
        End Function

        Public Shared Function ªϋ() As String
            Return NameOf(ªϋ)
        End Function

        Public Shared Function ªό() As String
            Return NameOf(ªό)
        End Function

        Public Shared Function ªύ() As String
            Return NameOf(ªύ)
        End Function

        Public Shared Function ªώ() As String
            Return NameOf(ªώ)
        End Function

        Public Shared Function ªЁ() As String
            Return NameOf(ªЁ)
        End Function

        Public Shared Function ªЂ() As String
            Return NameOf(ªЂ)
        End Function

        Public Shared Function ªЃ() As String
            Return NameOf(ªЃ)
        End Function

        Public Shared Function ªЄ() As String
            Return NameOf(ªЄ)
        End Function

        Public Shared Function ªЅ() As String
            Return NameOf(ªЅ)
        End Function

        Public Shared Function ªІ() As String
            Return NameOf(ªІ)
        End Function

        Public Shared Function ªЇ() As String
            Return NameOf(ªЇ)
        End Function

        Public Shared Function ªЈ() As String
            Return NameOf(ªЈ)
        End Function

        Public Shared Function ªЌ() As String
            Return NameOf(ªЌ)
        End Function

        Public Shared Function ªЎ() As String
            Return NameOf(ªЎ)
        End Function

        Public Shared Function ªБ() As String
            Return NameOf(ªБ)
        End Function

        Public Shared Function ªЙ() As String
            Return NameOf(ªЙ)
        End Function

        Public Shared Function ªК() As String
            Return NameOf(ªК)
        End Function

        Public Shared Function ªЛ() As String
            Return NameOf(ªЛ)
        End Function

        Public Shared Function ªМ() As String
            Return NameOf(ªМ)
        End Function

        Public Shared Function ªН() As String
            Return NameOf(ªН)
        End Function

        Public Shared Function ªО() As String
            Return NameOf(ªО)
        End Function

        Public Shared Function ªП() As String
            Return NameOf(ªП)
        End Function

        Public Shared Function ªР() As String
            Return NameOf(ªР)
        End Function

        Public Shared Function ªС() As String
            Return NameOf(ªС)
        End Function

        Public Shared Function ªТ() As String
            Return NameOf(ªТ)
        End Function

        Public Shared Function ªУ() As String
            Return NameOf(ªУ)
        End Function

        Public Shared Function ªЧ() As String
            Return NameOf(ªЧ)
        End Function

        Public Shared Function µг() As String
            Return NameOf(µг)
        End Function

        Public Shared Function µд() As String
            Return NameOf(µд)
        End Function

        Public Shared Function µе() As String
            Return NameOf(µе)
        End Function

        Public Shared Function µж() As String
            Return NameOf(µж)
        End Function

        Public Shared Function µз() As String
            Return NameOf(µз)
        End Function

        Public Shared Function µи() As String
            Return NameOf(µи)
        End Function

        Public Shared Function µй() As String
            Return NameOf(µй)
        End Function

        Public Shared Function µк() As String
            Return NameOf(µк)
        End Function

        Public Shared Function µл() As String
            Return NameOf(µл)
        End Function

        Public Shared Function µм() As String
            Return NameOf(µм)
        End Function

        Public Shared Function µн() As String
            Return NameOf(µн)
        End Function

        Public Shared Function µо() As String
            Return NameOf(µо)
        End Function

        Public Shared Function µп() As String
            Return NameOf(µп)
        End Function

        Public Shared Function µр() As String
            Return NameOf(µр)
        End Function

        Public Shared Function µс() As String
            Return NameOf(µс)
        End Function

        Public Shared Function µт() As String
            Return NameOf(µт)
        End Function

        Public Shared Function µу() As String
            Return NameOf(µу)
        End Function

        Public Shared Function µф() As String
            Return NameOf(µф)
        End Function

        Public Shared Function µц() As String
            Return NameOf(µц)
        End Function

        Public Shared Function µч() As String
            Return NameOf(µч)
        End Function

        Public Shared Function µш() As String
            Return NameOf(µш)
        End Function

        Public Shared Function µщ() As String
            Return NameOf(µщ)
        End Function

        Public Shared Function µъ() As String
            Return NameOf(µъ)
        End Function

        Public Shared Function µы() As String
            Return NameOf(µы)
        End Function

        Public Shared Function µь() As String
            Return NameOf(µь)
        End Function

        Public Shared Function µэ() As String
            Return NameOf(µэ)
        End Function

        Public Shared Function µю() As String
            Return NameOf(µю)
        End Function

        Public Shared Function µя() As String
            Return NameOf(µя)
        End Function

        Public Shared Function µё() As String
            Return NameOf(µё)
        End Function

        Public Shared Function µђ() As String
            Return NameOf(µђ)
        End Function

        Public Shared Function µѓ() As String
            Return NameOf(µѓ)
        End Function

        Public Shared Function µє() As String
            Return NameOf(µє)
        End Function

        Public Shared Function µѕ() As String
            Return NameOf(µѕ)
        End Function

        Public Shared Function µі() As String
            Return NameOf(µі)
        End Function

        Public Shared Function µї() As String
            Return NameOf(µї)
        End Function

        Public Shared Function µј() As String
            Return NameOf(µј)
        End Function

        Public Shared Function µљ() As String
            Return NameOf(µљ)
        End Function

        Public Shared Function µњ() As String
            Return NameOf(µњ)
        End Function

        Public Shared Function µћ() As String
            Return NameOf(µћ)
        End Function

        Public Shared Function µќ() As String
            Return NameOf(µќ)
        End Function

        Public Shared Function µў() As String
            Return NameOf(µў)
        End Function

        Public Shared Function µџ() As String
            Return NameOf(µџ)
        End Function

        Public Shared Function µҐ() As String
            Return NameOf(µҐ)
        End Function

        Public Shared Function µҒ() As String
            Return NameOf(µҒ)
        End Function

        Public Shared Function µҖ() As String
            Return NameOf(µҖ)
        End Function

        Public Shared Function µҚ() As String
            Return NameOf(µҚ)
        End Function

        Public Shared Function µҜ() As String
            Return NameOf(µҜ)
        End Function

        Public Shared Function µҢ() As String
            Return NameOf(µҢ)
        End Function

        Public Shared Function µү() As String
            Return NameOf(µү)
        End Function

        Public Shared Function µҰ() As String
            Return NameOf(µҰ)
        End Function

        Public Shared Function µҲ() As String
            Return NameOf(µҲ)
        End Function

        Public Shared Function µҸ() As String
            Return NameOf(µҸ)
        End Function

        Public Shared Function µҺ() As String
            Return NameOf(µҺ)
        End Function

        Public Shared Function µә() As String
            Return NameOf(µә)
        End Function

        Public Shared Function µө() As String
            Return NameOf(µө)
        End Function

        Public Shared Function Έ() As String
            Return NameOf(Έ)
        End Function

        Public Shared Function Ί() As String
            Return NameOf(Ί)
        End Function

        Public Shared Function Ό() As String
            Return NameOf(Ό)
        End Function

        Public Shared Function Ύ() As String
            Return NameOf(Ύ)
        End Function

        Public Shared Function Ώ() As String
            Return NameOf(Ώ)
        End Function

        Public Shared Function ΐ() As String
            Return NameOf(ΐ)
        End Function

        Public Shared Function Α() As String
            Return NameOf(Α)
        End Function

        Public Shared Function Π() As String
            Return NameOf(Π)
        End Function

        Public Shared Function Τ() As String
            Return NameOf(Τ)
        End Function

        Public Shared Function Ψ() As String
            Return NameOf(Ψ)
        End Function

        Public Shared Function ή() As String
            Return NameOf(ή)
        End Function

        Public Shared Function λ() As String
            Return NameOf(λ)
        End Function

        Public Shared Function ϊ() As String
            Return NameOf(ϊ)
        End Function

        Public Shared Function Ѕ() As String
            Return NameOf(Ѕ)
        End Function

        Public Shared Function Ћ() As String
            Return NameOf(Ћ)
        End Function

        Public Shared Function А() As String
            Return NameOf(А)
        End Function

        Public Shared Function Л() As String
            Return NameOf(Л)
        End Function

        Public Shared Function П() As String
            Return NameOf(П)
        End Function

        Public Shared Function Ы() As String
            Return NameOf(Ы)
        End Function

        Public Shared Function ц() As String
            Return NameOf(ц)
        End Function

        Public Shared Function э() As String
            Return NameOf(э)
        End Function

        Public Shared Function џ() As String
            Return NameOf(џ)
        End Function

        Public Shared Function ғ() As String
            Return NameOf(ғ)
        End Function

        Public Shared Function Җ() As String
            Return NameOf(Җ)
        End Function

        Public Shared Function Ҝ() As String
            Return NameOf(Ҝ)
        End Function

        Public NotInheritable Class LogMessages

            Public Shared Function AppendSimpleXmlLog() As String
                Return NameOf(AppendSimpleXmlLog)
            End Function

            Public Shared Function ApplicationName() As String
                Return NameOf(ApplicationName)
            End Function

            Public Shared Function ApplicationTitle() As String
                Return NameOf(ApplicationTitle)
            End Function

            Public Shared Function AsyncPropertyError() As String
                Return NameOf(AsyncPropertyError)
            End Function

            Public Shared Function AttachmentMarker() As String
                Return NameOf(AttachmentMarker)
            End Function

            Public Shared Function AuthorKey() As String
                Return NameOf(AuthorKey)
            End Function

            Public Shared Function BatchDetailPrefix() As String
                Return NameOf(BatchDetailPrefix)
            End Function

            Public Shared Function BatchDetailSuffix() As String
                Return NameOf(BatchDetailSuffix)
            End Function

            Public Shared Function BooleanAttributeSource() As String
                Return NameOf(BooleanAttributeSource)
            End Function

            Public Shared Function CalculatedXPath() As String
                Return NameOf(CalculatedXPath)
            End Function

            Public Shared Function CancelComponentName() As String
                Return NameOf(CancelComponentName)
            End Function

            Public Shared Function CancelMessage() As String
                Return NameOf(CancelMessage)
            End Function

            Public Shared Function CancelOperation() As String
                Return NameOf(CancelOperation)
            End Function

            Public Shared Function CancelSearchErrorSource() As String
                Return NameOf(CancelSearchErrorSource)
            End Function

            Public Shared Function Cancelled() As String
                Return NameOf(Cancelled)
            End Function

            Public Shared Function ChildValueFailed() As String
                Return NameOf(ChildValueFailed)
            End Function

            Public Shared Function ChildValuesFailed() As String
                Return NameOf(ChildValuesFailed)
            End Function

            Public Shared Function ChildValuesSource() As String
                Return NameOf(ChildValuesSource)
            End Function

            Public Shared Function CollectAttributeValuesLog() As String
                Return NameOf(CollectAttributeValuesLog)
            End Function

            Public Shared Function CollectChildValuesLog() As String
                Return NameOf(CollectChildValuesLog)
            End Function

            Public Shared Function CollectErrorSource() As String
                Return NameOf(CollectErrorSource)
            End Function

            Public Shared Function CollectItemsErrorSource() As String
                Return NameOf(CollectItemsErrorSource)
            End Function

            Public Shared Function CollectItemsMethodName() As String
                Return NameOf(CollectItemsMethodName)
            End Function

            Public Shared Function CollectWarningSource() As String
                Return NameOf(CollectWarningSource)
            End Function

            Public Shared Function CollectionStopped() As String
                Return NameOf(CollectionStopped)
            End Function

            Public Shared Function CollectorCategory() As String
                Return NameOf(CollectorCategory)
            End Function

            Public Shared Function CommonResultNode() As String
                Return NameOf(CommonResultNode)
            End Function

            Public Shared Function ComponentName() As String
                Return NameOf(ComponentName)
            End Function

            Public Shared Function ConsolidatedResults() As String
                Return NameOf(ConsolidatedResults)
            End Function

            Public Shared Function ContentSynchronizerSource() As String
                Return NameOf(ContentSynchronizerSource)
            End Function

            Public Shared Function ContextCategory() As String
                Return NameOf(ContextCategory)
            End Function

            Public Shared Function CreatedDateTimeError() As String
                Return NameOf(CreatedDateTimeError)
            End Function

            Public Shared Function CreatedDateTimeKey() As String
                Return NameOf(CreatedDateTimeKey)
            End Function

            Public Shared Function CreatedError() As String
                Return NameOf(CreatedError)
            End Function

            Public Shared Function CreatedKey() As String
                Return NameOf(CreatedKey)
            End Function

            Public Shared Function CurrentVersionMarker() As String
                Return NameOf(CurrentVersionMarker)
            End Function

            Public Shared Function DataRowErrorSource() As String
                Return NameOf(DataRowErrorSource)
            End Function

            Public Shared Function DateFormat() As String
                Return NameOf(DateFormat)
            End Function

            Public Shared Function DateTimeFieldType() As String
                Return NameOf(DateTimeFieldType)
            End Function

            Public Shared Function DefaultLanguage() As String
                Return NameOf(DefaultLanguage)
            End Function

            Public Shared Function DeleteViewOperation() As String
                Return NameOf(DeleteViewOperation)
            End Function

            Public Shared Function DisposeErrorSource() As String
                Return NameOf(DisposeErrorSource)
            End Function

            Public Shared Function DocIdAttribute() As String
                Return NameOf(DocIdAttribute)
            End Function

            Public Shared Function DownloadFileFailed() As String
                Return NameOf(DownloadFileFailed)
            End Function

            Public Shared Function EditorAttribute() As String
                Return NameOf(EditorAttribute)
            End Function

            Public Shared Function EditorKey() As String
                Return NameOf(EditorKey)
            End Function

            Public Shared Function EditorParseFailed() As String
                Return NameOf(EditorParseFailed)
            End Function

            Public Shared Function EncodedUrlAttribute() As String
                Return NameOf(EncodedUrlAttribute)
            End Function

            Public Shared Function EndCollectFailedMessage() As String
                Return NameOf(EndCollectFailedMessage)
            End Function

            Public Shared Function EnrichVersionsLog() As String
                Return NameOf(EnrichVersionsLog)
            End Function

            Public Shared Function EnterpriseQueryErrorSource() As String
                Return NameOf(EnterpriseQueryErrorSource)
            End Function

            Public Shared Function EnterpriseSearchQueryCompleted() As String
                Return NameOf(EnterpriseSearchQueryCompleted)
            End Function

            Public Shared Function EnterpriseSearchServicePath() As String
                Return NameOf(EnterpriseSearchServicePath)
            End Function

            Public Shared Function ErrorPrefix() As String
                Return NameOf(ErrorPrefix)
            End Function

            Public Shared Function ErrorSource() As String
                Return NameOf(ErrorSource)
            End Function

            Public Shared Function ExcludedPostFieldName() As String
                Return NameOf(ExcludedPostFieldName)
            End Function

            Public Shared Function FieldAttributePrefix() As String
                Return NameOf(FieldAttributePrefix)
            End Function

            Public Shared Function FieldNameAttribute() As String
                Return NameOf(FieldNameAttribute)
            End Function

            Public Shared Function FieldRefXPath() As String
                Return NameOf(FieldRefXPath)
            End Function

            Public Shared Function FieldValueErrorSource() As String
                Return NameOf(FieldValueErrorSource)
            End Function

            Public Shared Function FieldXPath() As String
                Return NameOf(FieldXPath)
            End Function

            Public Shared Function FieldsElement() As String
                Return NameOf(FieldsElement)
            End Function

            Public Shared Function FileLeafRefAttribute() As String
                Return NameOf(FileLeafRefAttribute)
            End Function

            Public Shared Function FileRefAttribute() As String
                Return NameOf(FileRefAttribute)
            End Function

            Public Shared Function FolderFlagAttribute() As String
                Return NameOf(FolderFlagAttribute)
            End Function

            Public Shared Function FolderTypeSuffix() As String
                Return NameOf(FolderTypeSuffix)
            End Function

            Public Shared Function FolderUrlSuffix() As String
                Return NameOf(FolderUrlSuffix)
            End Function

            Public Shared Function GetFileInfoFailed() As String
                Return NameOf(GetFileInfoFailed)
            End Function

            Public Shared Function GetViewSchemaOperation() As String
                Return NameOf(GetViewSchemaOperation)
            End Function

            Public Shared Function GuidAttribute() As String
                Return NameOf(GuidAttribute)
            End Function

            Public Shared Function HiddenAttribute() As String
                Return NameOf(HiddenAttribute)
            End Function

            Public Shared Function InitializeResults() As String
                Return NameOf(InitializeResults)
            End Function

            Public Shared Function ItemCountAttribute() As String
                Return NameOf(ItemCountAttribute)
            End Function

            Public Shared Function ItemIdAttribute() As String
                Return NameOf(ItemIdAttribute)
            End Function

            Public Shared Function ItemPathSuffix() As String
                Return NameOf(ItemPathSuffix)
            End Function

            Public Shared Function LegacyFieldName1() As String
                Return NameOf(LegacyFieldName1)
            End Function

            Public Shared Function LegacyFieldName2() As String
                Return NameOf(LegacyFieldName2)
            End Function

            Public Shared Function LegacyFieldReplacement1() As String
                Return NameOf(LegacyFieldReplacement1)
            End Function

            Public Shared Function LegacyFieldReplacement2() As String
                Return NameOf(LegacyFieldReplacement2)
            End Function

            Public Shared Function LinkAttribute() As String
                Return NameOf(LinkAttribute)
            End Function

            Public Shared Function ListItemsCategory() As String
                Return NameOf(ListItemsCategory)
            End Function

            Public Shared Function ListItemsElementName() As String
                Return NameOf(ListItemsElementName)
            End Function

            Public Shared Function LoadWebOperation() As String
                Return NameOf(LoadWebOperation)
            End Function

            Public Shared Function LogModuleName() As String
                Return NameOf(LogModuleName)
            End Function

            Public Shared Function LogSource() As String
                Return NameOf(LogSource)
            End Function

            Public Shared Function LookupFieldType() As String
                Return NameOf(LookupFieldType)
            End Function

            Public Shared Function LookupMultiFieldType() As String
                Return NameOf(LookupMultiFieldType)
            End Function

            Public Shared Function LookupValueSeparator() As String
                Return NameOf(LookupValueSeparator)
            End Function

            Public Shared Function MapFieldNamesOperation() As String
                Return NameOf(MapFieldNamesOperation)
            End Function

            Public Shared Function MatchErrorSource() As String
                Return NameOf(MatchErrorSource)
            End Function

            Public Shared Function MissingFolderUrlMessage() As String
                Return NameOf(MissingFolderUrlMessage)
            End Function

            Public Shared Function ModifiedAttribute() As String
                Return NameOf(ModifiedAttribute)
            End Function

            Public Shared Function ModifiedDateTimeError() As String
                Return NameOf(ModifiedDateTimeError)
            End Function

            Public Shared Function ModifiedDateTimeKey() As String
                Return NameOf(ModifiedDateTimeKey)
            End Function

            Public Shared Function ModifiedKey() As String
                Return NameOf(ModifiedKey)
            End Function

            Public Shared Function NameAttribute() As String
                Return NameOf(NameAttribute)
            End Function

            Public Shared Function NamespaceAttribute() As String
                Return NameOf(NamespaceAttribute)
            End Function

            Public Shared Function NamespacePrefix() As String
                Return NameOf(NamespacePrefix)
            End Function

            Public Shared Function NoResults() As String
                Return NameOf(NoResults)
            End Function

            Public Shared Function NullListMessage() As String
                Return NameOf(NullListMessage)
            End Function

            Public Shared Function ObjectTypeAttribute() As String
                Return NameOf(ObjectTypeAttribute)
            End Function

            Public Shared Function PagingPrefix() As String
                Return NameOf(PagingPrefix)
            End Function

            Public Shared Function PagingSuffix() As String
                Return NameOf(PagingSuffix)
            End Function

            Public Shared Function PathKey() As String
                Return NameOf(PathKey)
            End Function

            Public Shared Function PathSeparator() As String
                Return NameOf(PathSeparator)
            End Function

            Public Shared Function PositionNextAttribute() As String
                Return NameOf(PositionNextAttribute)
            End Function

            Public Shared Function PostFieldDisplayName() As String
                Return NameOf(PostFieldDisplayName)
            End Function

            Public Shared Function PrefixedCalculatedXPath() As String
                Return NameOf(PrefixedCalculatedXPath)
            End Function

            Public Shared Function PrefixedFieldRefXPath() As String
                Return NameOf(PrefixedFieldRefXPath)
            End Function

            Public Shared Function PrefixedFieldXPath() As String
                Return NameOf(PrefixedFieldXPath)
            End Function

            Public Shared Function PropertiesMissing() As String
                Return NameOf(PropertiesMissing)
            End Function

            Public Shared Function QueryDetailSuffix() As String
                Return NameOf(QueryDetailSuffix)
            End Function

            Public Shared Function QueryOptionsClosing() As String
                Return NameOf(QueryOptionsClosing)
            End Function

            Public Shared Function QueryOptionsSeparator() As String
                Return NameOf(QueryOptionsSeparator)
            End Function

            Public Shared Function QueryWrapperEnd() As String
                Return NameOf(QueryWrapperEnd)
            End Function

            Public Shared Function QueryWrapperStart() As String
                Return NameOf(QueryWrapperStart)
            End Function

            Public Shared Function ReadBooleanAttributeLog() As String
                Return NameOf(ReadBooleanAttributeLog)
            End Function

            Public Shared Function RebuildItemXmlLog() As String
                Return NameOf(RebuildItemXmlLog)
            End Function

            Public Shared Function RefinersKey() As String
                Return NameOf(RefinersKey)
            End Function

            Public Shared Function ResolveWebUrlOperation() As String
                Return NameOf(ResolveWebUrlOperation)
            End Function

            Public Shared Function ResultNode() As String
                Return NameOf(ResultNode)
            End Function

            Public Shared Function ResultsNoRowsReturned() As String
                Return NameOf(ResultsNoRowsReturned)
            End Function

            Public Shared Function ResultsServiceUnavailable() As String
                Return NameOf(ResultsServiceUnavailable)
            End Function

            Public Shared Function ResultsSoapBody() As String
                Return NameOf(ResultsSoapBody)
            End Function

            Public Shared Function ResultsSuspend() As String
                Return NameOf(ResultsSuspend)
            End Function

            Public Shared Function RetryingWithRefreshedCredentials() As String
                Return NameOf(RetryingWithRefreshedCredentials)
            End Function

            Public Shared Function RowElement() As String
                Return NameOf(RowElement)
            End Function

            Public Shared Function RowValueError() As String
                Return NameOf(RowValueError)
            End Function

            Public Shared Function RowsElement() As String
                Return NameOf(RowsElement)
            End Function

            Public Shared Function SearchCategory() As String
                Return NameOf(SearchCategory)
            End Function

            Public Shared Function ServerUrlAttribute() As String
                Return NameOf(ServerUrlAttribute)
            End Function

            Public Shared Function SetViewQueryOperation() As String
                Return NameOf(SetViewQueryOperation)
            End Function

            Public Shared Function SimpleVersionRowFormat() As String
                Return NameOf(SimpleVersionRowFormat)
            End Function

            Public Shared Function StandardQueryErrorSource() As String
                Return NameOf(StandardQueryErrorSource)
            End Function

            Public Shared Function StandardSearchQueryCompleted() As String
                Return NameOf(StandardSearchQueryCompleted)
            End Function

            Public Shared Function StandardSearchServicePath() As String
                Return NameOf(StandardSearchServicePath)
            End Function

            Public Shared Function StartSearchErrorSource() As String
                Return NameOf(StartSearchErrorSource)
            End Function

            Public Shared Function TempCreatedDateTimeError() As String
                Return NameOf(TempCreatedDateTimeError)
            End Function

            Public Shared Function TempCreatedError() As String
                Return NameOf(TempCreatedError)
            End Function

            Public Shared Function TempModifiedDateTimeError() As String
                Return NameOf(TempModifiedDateTimeError)
            End Function

            Public Shared Function TitleAttribute() As String
                Return NameOf(TitleAttribute)
            End Function

            Public Shared Function TitleKey() As String
                Return NameOf(TitleKey)
            End Function

            Public Shared Function TitleSeparator() As String
                Return NameOf(TitleSeparator)
            End Function

            Public Shared Function TotalRowsNode() As String
                Return NameOf(TotalRowsNode)
            End Function

            Public Shared Function TotalRowsReturnedError() As String
                Return NameOf(TotalRowsReturnedError)
            End Function

            Public Shared Function UniqueIdAttribute() As String
                Return NameOf(UniqueIdAttribute)
            End Function

            Public Shared Function UpdateViewOperation() As String
                Return NameOf(UpdateViewOperation)
            End Function

            Public Shared Function UploadFileFailed() As String
                Return NameOf(UploadFileFailed)
            End Function

            Public Shared Function UrlFieldAttribute() As String
                Return NameOf(UrlFieldAttribute)
            End Function

            Public Shared Function UrlSeparator() As String
                Return NameOf(UrlSeparator)
            End Function

            Public Shared Function UrlTokenToRemove() As String
                Return NameOf(UrlTokenToRemove)
            End Function

            Public Shared Function UserFieldType() As String
                Return NameOf(UserFieldType)
            End Function

            Public Shared Function UserMultiFieldType() As String
                Return NameOf(UserMultiFieldType)
            End Function

            Public Shared Function ValueNode() As String
                Return NameOf(ValueNode)
            End Function

            Public Shared Function VersionAttribute() As String
                Return NameOf(VersionAttribute)
            End Function

            Public Shared Function VersionCollectionFailed() As String
                Return NameOf(VersionCollectionFailed)
            End Function

            Public Shared Function VersionCountMismatch() As String
                Return NameOf(VersionCountMismatch)
            End Function

            Public Shared Function VersionDateAttribute() As String
                Return NameOf(VersionDateAttribute)
            End Function

            Public Shared Function VersionDocumentXml() As String
                Return NameOf(VersionDocumentXml)
            End Function

            Public Shared Function VersionEditorAttribute() As String
                Return NameOf(VersionEditorAttribute)
            End Function

            Public Shared Function VersionElement() As String
                Return NameOf(VersionElement)
            End Function

            Public Shared Function VersionKey() As String
                Return NameOf(VersionKey)
            End Function

            Public Shared Function VersionKeyPrefix() As String
                Return NameOf(VersionKeyPrefix)
            End Function

            Public Shared Function VersionLabelField() As String
                Return NameOf(VersionLabelField)
            End Function

            Public Shared Function VersionRetrievalFailed() As String
                Return NameOf(VersionRetrievalFailed)
            End Function

            Public Shared Function VersionRowFormat() As String
                Return NameOf(VersionRowFormat)
            End Function

            Public Shared Function VersionTag() As String
                Return NameOf(VersionTag)
            End Function

            Public Shared Function VersionUpdateFailed() As String
                Return NameOf(VersionUpdateFailed)
            End Function

            Public Shared Function ViewFieldsError() As String
                Return NameOf(ViewFieldsError)
            End Function

            Public Shared Function ViewQueryCleanupPattern() As String
                Return NameOf(ViewQueryCleanupPattern)
            End Function

            Public Shared Function ViewQueryError() As String
                Return NameOf(ViewQueryError)
            End Function

            Public Shared Function WebErrorSource() As String
                Return NameOf(WebErrorSource)
            End Function

            Public Shared Function XmlDeclaration() As String
                Return NameOf(XmlDeclaration)
            End Function

            Public Shared Function XmlHeader() As String
                Return NameOf(XmlHeader)
            End Function

            Public Shared Function dyp() As String
                Return NameOf(dyp)
            End Function

            Public Shared Function ead() As String
                Return NameOf(ead)
            End Function

            Public Shared Function ecc() As String
                Return NameOf(ecc)
            End Function

            Public Shared Function eei() As String
                Return NameOf(eei)
            End Function

            Public Shared Function efj() As String
                Return NameOf(efj)
            End Function

            Public Shared Function efn() As String
                Return NameOf(efn)
            End Function

            Public Shared Function egy() As String
                Return NameOf(egy)
            End Function

            Public Shared Function ejq() As String
                Return NameOf(ejq)
            End Function

            Public Shared Function ejr() As String
                Return NameOf(ejr)
            End Function

            Public Shared Function ejs() As String
                Return NameOf(ejs)
            End Function

            Public Shared Function eju() As String
                Return NameOf(eju)
            End Function

            Public Shared Function ejw() As String
                Return NameOf(ejw)
            End Function

            Public Shared Function ejx() As String
                Return NameOf(ejx)
            End Function

            Public Shared Function ejy() As String
                Return NameOf(ejy)
            End Function

            Public Shared Function ejz() As String
                Return NameOf(ejz)
            End Function

            Public Shared Function eka() As String
                Return NameOf(eka)
            End Function

            Public Shared Function ekb() As String
                Return NameOf(ekb)
            End Function

            Public Shared Function ekc() As String
                Return NameOf(ekc)
            End Function

            Public Shared Function ekd() As String
                Return NameOf(ekd)
            End Function

            Public Shared Function ekt() As String
                Return NameOf(ekt)
            End Function

            Public Shared Function eld() As String
                Return NameOf(eld)
            End Function

            Public Shared Function ely() As String
                Return NameOf(ely)
            End Function

            Public Shared Function esd() As String
                Return NameOf(esd)
            End Function

            Public Shared Function fjt() As String
                Return NameOf(fjt)
            End Function

            Public Shared Function fly() As String
                Return NameOf(fly)
            End Function

            Public Shared Function flz() As String
                Return NameOf(flz)
            End Function

            Public Shared Function ghq() As String
                Return NameOf(ghq)
            End Function

            Public Shared Function gkx() As String
                Return NameOf(gkx)
            End Function

            Public Shared Function goo() As String
                Return NameOf(goo)
            End Function

            Public Shared Function gos() As String
                Return NameOf(gos)
            End Function

            Public Shared Function got() As String
                Return NameOf(got)
            End Function

            Public Shared Function gxm() As String
                Return NameOf(gxm)
            End Function

            Public Shared Function hee() As String
                Return NameOf(hee)
            End Function

            Public Shared Function hen() As String
                Return NameOf(hen)
            End Function

            Public Shared Function heo() As String
                Return NameOf(heo)
            End Function

            Public Shared Function hep() As String
                Return NameOf(hep)
            End Function

            Public Shared Function hes() As String
                Return NameOf(hes)
            End Function

            Public Shared Function het() As String
                Return NameOf(het)
            End Function

            Public Shared Function hew() As String
                Return NameOf(hew)
            End Function

            Public Shared Function hft() As String
                Return NameOf(hft)
            End Function

            Public Shared Function hfu() As String
                Return NameOf(hfu)
            End Function

            Public Shared Function hfw() As String
                Return NameOf(hfw)
            End Function

            Public Shared Function hfx() As String
                Return NameOf(hfx)
            End Function

            Public Shared Function hgb() As String
                Return NameOf(hgb)
            End Function

            Public Shared Function hge() As String
                Return NameOf(hge)
            End Function

            Public Shared Function hqp() As String
                Return NameOf(hqp)
            End Function

            Public Shared Function hzc() As String
                Return NameOf(hzc)
            End Function

            Public Shared Function hzd() As String
                Return NameOf(hzd)
            End Function

            Public Shared Function hze() As String
                Return NameOf(hze)
            End Function

            Public Shared Function hzf() As String
                Return NameOf(hzf)
            End Function

            Public Shared Function hzh() As String
                Return NameOf(hzh)
            End Function

            Public Shared Function ifq() As String
                Return NameOf(ifq)
            End Function

            Public Shared Function ifr() As String
                Return NameOf(ifr)
            End Function

            Public Shared Function ifs() As String
                Return NameOf(ifs)
            End Function

            Public Shared Function ift() As String
                Return NameOf(ift)
            End Function

            Public Shared Function ifu() As String
                Return NameOf(ifu)
            End Function

            Public Shared Function ifv() As String
                Return NameOf(ifv)
            End Function

            Public Shared Function ifw() As String
                Return NameOf(ifw)
            End Function

            Public Shared Function ifx() As String
                Return NameOf(ifx)
            End Function

            Public Shared Function ify() As String
                Return NameOf(ify)
            End Function

            Public Shared Function ifz() As String
                Return NameOf(ifz)
            End Function

            Public Shared Function iga() As String
                Return NameOf(iga)
            End Function

            Public Shared Function igb() As String
                Return NameOf(igb)
            End Function

            Public Shared Function igc() As String
                Return NameOf(igc)
            End Function

            Public Shared Function igd() As String
                Return NameOf(igd)
            End Function

            Public Shared Function ige() As String
                Return NameOf(ige)
            End Function

            Public Shared Function igf() As String
                Return NameOf(igf)
            End Function

            Public Shared Function igg() As String
                Return NameOf(igg)
            End Function

            Public Shared Function igh() As String
                Return NameOf(igh)
            End Function

            Public Shared Function igi() As String
                Return NameOf(igi)
            End Function

            Public Shared Function igj() As String
                Return NameOf(igj)
            End Function

            Public Shared Function igk() As String
                Return NameOf(igk)
            End Function

            Public Shared Function igr() As String
                Return NameOf(igr)
            End Function

            Public Shared Function iha() As String
                Return NameOf(iha)
            End Function

            Public Shared Function ihc() As String
                Return NameOf(ihc)
            End Function

            Public Shared Function ihd() As String
                Return NameOf(ihd)
            End Function

            Public Shared Function ihe() As String
                Return NameOf(ihe)
            End Function

            Public Shared Function ihf() As String
                Return NameOf(ihf)
            End Function

            Public Shared Function ihl() As String
                Return NameOf(ihl)
            End Function

            Public Shared Function ihq() As String
                Return NameOf(ihq)
            End Function

            Public Shared Function ihr() As String
                Return NameOf(ihr)
            End Function

            Public Shared Function ihs() As String
                Return NameOf(ihs)
            End Function

            Public Shared Function iht() As String
                Return NameOf(iht)
            End Function

            Public Shared Function ihu() As String
                Return NameOf(ihu)
            End Function

            Public Shared Function ihv() As String
                Return NameOf(ihv)
            End Function

            Public Shared Function ihw() As String
                Return NameOf(ihw)
            End Function

            Public Shared Function ihx() As String
                Return NameOf(ihx)
            End Function

            Public Shared Function ihy() As String
                Return NameOf(ihy)
            End Function

            Public Shared Function ihz() As String
                Return NameOf(ihz)
            End Function

            Public Shared Function iia() As String
                Return NameOf(iia)
            End Function

            Public Shared Function iib() As String
                Return NameOf(iib)
            End Function

            Public Shared Function iic() As String
                Return NameOf(iic)
            End Function

            Public Shared Function iid() As String
                Return NameOf(iid)
            End Function

            Public Shared Function iie() As String
                Return NameOf(iie)
            End Function

            Public Shared Function iif() As String
                Return NameOf(iif)
            End Function

            Public Shared Function iig() As String
                Return NameOf(iig)
            End Function

            Public Shared Function iih() As String
                Return NameOf(iih)
            End Function

            Public Shared Function iii() As String
                Return NameOf(iii)
            End Function

            Public Shared Function iij() As String
                Return NameOf(iij)
            End Function

            Public Shared Function iik() As String
                Return NameOf(iik)
            End Function

            Public Shared Function iil() As String
                Return NameOf(iil)
            End Function

            Public Shared Function iim() As String
                Return NameOf(iim)
            End Function

            Public Shared Function iip() As String
                Return NameOf(iip)
            End Function

            Public Shared Function iiq() As String
                Return NameOf(iiq)
            End Function

            Public Shared Function iir() As String
                Return NameOf(iir)
            End Function

            Public Shared Function iis() As String
                Return NameOf(iis)
            End Function

            Public Shared Function iit() As String
                Return NameOf(iit)
            End Function

            Public Shared Function iiu() As String
                Return NameOf(iiu)
            End Function

            Public Shared Function iiv() As String
                Return NameOf(iiv)
            End Function

            Public Shared Function iiw() As String
                Return NameOf(iiw)
            End Function

            Public Shared Function iix() As String
                Return NameOf(iix)
            End Function

            Public Shared Function iiy() As String
                Return NameOf(iiy)
            End Function

            Public Shared Function iiz() As String
                Return NameOf(iiz)
            End Function

            Public Shared Function ija() As String
                Return NameOf(ija)
            End Function

            Public Shared Function ijb() As String
                Return NameOf(ijb)
            End Function

            Public Shared Function ijc() As String
                Return NameOf(ijc)
            End Function

            Public Shared Function ijd() As String
                Return NameOf(ijd)
            End Function

            Public Shared Function ije() As String
                Return NameOf(ije)
            End Function

            Public Shared Function ijf() As String
                Return NameOf(ijf)
            End Function

            Public Shared Function ijg() As String
                Return NameOf(ijg)
            End Function

            Public Shared Function ijh() As String
                Return NameOf(ijh)
            End Function

            Public Shared Function iji() As String
                Return NameOf(iji)
            End Function

            Public Shared Function ijj() As String
                Return NameOf(ijj)
            End Function

            Public Shared Function ijk() As String
                Return NameOf(ijk)
            End Function

            Public Shared Function ijl() As String
                Return NameOf(ijl)
            End Function

            Public Shared Function ijm() As String
                Return NameOf(ijm)
            End Function

            Public Shared Function ijn() As String
                Return NameOf(ijn)
            End Function

            Public Shared Function ijo() As String
                Return NameOf(ijo)
            End Function

            Public Shared Function jxe() As String
                Return NameOf(jxe)
            End Function

            Public Shared Function ªΘ() As String
                Return NameOf(ªΘ)
            End Function

            Public Shared Function Ψ() As String
                Return NameOf(Ψ)
            End Function

            Public Shared Function џ() As String
                Return NameOf(џ)
            End Function

        End Class

    End Class

End Namespace
