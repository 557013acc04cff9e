' The rule page's (Wizards/UpdateViews/UpdateRulesPageView) resource strings, which it reads as Resources.<name> and
' no file declares (the bare name otherwise meets System.Resources): each returns its own name as a placeholder.
Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews

    Friend NotInheritable Class Resources
        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property [AddCriteriaForEditTask]() As String
            Get
                Return NameOf([AddCriteriaForEditTask])
            End Get
        End Property
        Friend Shared ReadOnly Property [AddCriteriaText]() As String
            Get
                Return NameOf([AddCriteriaText])
            End Get
        End Property
        Friend Shared ReadOnly Property [AndButtonText]() As String
            Get
                Return NameOf([AndButtonText])
            End Get
        End Property
        Friend Shared ReadOnly Property [AndText]() As String
            Get
                Return NameOf([AndText])
            End Get
        End Property
        Friend Shared ReadOnly Property [AnnouncementContentType]() As String
            Get
                Return NameOf([AnnouncementContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [BracketEndText]() As String
            Get
                Return NameOf([BracketEndText])
            End Get
        End Property
        Friend Shared ReadOnly Property [BracketStartText]() As String
            Get
                Return NameOf([BracketStartText])
            End Get
        End Property
        Friend Shared ReadOnly Property [CalendarContentType]() As String
            Get
                Return NameOf([CalendarContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [ContactContentType]() As String
            Get
                Return NameOf([ContactContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [ContainsEndText]() As String
            Get
                Return NameOf([ContainsEndText])
            End Get
        End Property
        Friend Shared ReadOnly Property [ContainsOperator]() As String
            Get
                Return NameOf([ContainsOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [ContainsRuleOperator]() As String
            Get
                Return NameOf([ContainsRuleOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [ContainsStartText]() As String
            Get
                Return NameOf([ContainsStartText])
            End Get
        End Property
        Friend Shared ReadOnly Property [ContainsTextOperator]() As String
            Get
                Return NameOf([ContainsTextOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [CriteriaOptionText]() As String
            Get
                Return NameOf([CriteriaOptionText])
            End Get
        End Property
        Friend Shared ReadOnly Property [DateFormat]() As String
            Get
                Return NameOf([DateFormat])
            End Get
        End Property
        Friend Shared ReadOnly Property [DiscusionBoardTypeMessage]() As String
            Get
                Return NameOf([DiscusionBoardTypeMessage])
            End Get
        End Property
        Friend Shared ReadOnly Property [DisplayMember]() As String
            Get
                Return NameOf([DisplayMember])
            End Get
        End Property
        Friend Shared ReadOnly Property [DockitText]() As String
            Get
                Return NameOf([DockitText])
            End Get
        End Property
        Friend Shared ReadOnly Property [DocumentContentType]() As String
            Get
                Return NameOf([DocumentContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [DocumentLibraryContentType]() As String
            Get
                Return NameOf([DocumentLibraryContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [DocumentSetContentType]() As String
            Get
                Return NameOf([DocumentSetContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [DoesNotEndWithOperator]() As String
            Get
                Return NameOf([DoesNotEndWithOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [DoesNotStartWithOperator]() As String
            Get
                Return NameOf([DoesNotStartWithOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [Empty]() As String
            Get
                Return NameOf([Empty])
            End Get
        End Property
        Friend Shared ReadOnly Property [EmptyFieldNameError]() As String
            Get
                Return NameOf([EmptyFieldNameError])
            End Get
        End Property
        Friend Shared ReadOnly Property [EmptyOperatorError]() As String
            Get
                Return NameOf([EmptyOperatorError])
            End Get
        End Property
        Friend Shared ReadOnly Property [EmptyText]() As String
            Get
                Return NameOf([EmptyText])
            End Get
        End Property
        Friend Shared ReadOnly Property [EndsWithOperator]() As String
            Get
                Return NameOf([EndsWithOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [EqualToOperator]() As String
            Get
                Return NameOf([EqualToOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [ErrorAddText]() As String
            Get
                Return NameOf([ErrorAddText])
            End Get
        End Property
        Friend Shared ReadOnly Property [ExportWebContentType]() As String
            Get
                Return NameOf([ExportWebContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [FieldMappingText]() As String
            Get
                Return NameOf([FieldMappingText])
            End Get
        End Property
        Friend Shared ReadOnly Property [FieldTypeValueErrroText]() As String
            Get
                Return NameOf([FieldTypeValueErrroText])
            End Get
        End Property
        Friend Shared ReadOnly Property [FileContentType]() As String
            Get
                Return NameOf([FileContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [FilterControlContains]() As String
            Get
                Return NameOf([FilterControlContains])
            End Get
        End Property
        Friend Shared ReadOnly Property [FilterControlLike]() As String
            Get
                Return NameOf([FilterControlLike])
            End Get
        End Property
        Friend Shared ReadOnly Property [FilterControlOr]() As String
            Get
                Return NameOf([FilterControlOr])
            End Get
        End Property
        Friend Shared ReadOnly Property [FilterControlWhiteSpace]() As String
            Get
                Return NameOf([FilterControlWhiteSpace])
            End Get
        End Property
        Friend Shared ReadOnly Property [FilterCriteriaInvalidText]() As String
            Get
                Return NameOf([FilterCriteriaInvalidText])
            End Get
        End Property
        Friend Shared ReadOnly Property [Folder]() As String
            Get
                Return NameOf([Folder])
            End Get
        End Property
        Friend Shared ReadOnly Property [GreaterthanAndEqualToOperator]() As String
            Get
                Return NameOf([GreaterthanAndEqualToOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [GreaterthanOperator]() As String
            Get
                Return NameOf([GreaterthanOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [GroupMember]() As String
            Get
                Return NameOf([GroupMember])
            End Get
        End Property
        Friend Shared ReadOnly Property [GroupWorkRoomContentType]() As String
            Get
                Return NameOf([GroupWorkRoomContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [GroupingCombo]() As String
            Get
                Return NameOf([GroupingCombo])
            End Get
        End Property
        Friend Shared ReadOnly Property [HashEndOperator]() As String
            Get
                Return NameOf([HashEndOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [HashOperator]() As String
            Get
                Return NameOf([HashOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [IPatternsContentTypeDocumentMapDetail]() As String
            Get
                Return NameOf([IPatternsContentTypeDocumentMapDetail])
            End Get
        End Property
        Friend Shared ReadOnly Property [IPatternsContentTypeSurveyDetail]() As String
            Get
                Return NameOf([IPatternsContentTypeSurveyDetail])
            End Get
        End Property
        Friend Shared ReadOnly Property [IntegerRequiredText]() As String
            Get
                Return NameOf([IntegerRequiredText])
            End Get
        End Property
        Friend Shared ReadOnly Property [IsNotequalToOperator]() As String
            Get
                Return NameOf([IsNotequalToOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [IsNullOperator]() As String
            Get
                Return NameOf([IsNullOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [IssueListContentType]() As String
            Get
                Return NameOf([IssueListContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [ItemContentType]() As String
            Get
                Return NameOf([ItemContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [LastModifiedByText]() As String
            Get
                Return NameOf([LastModifiedByText])
            End Get
        End Property
        Friend Shared ReadOnly Property [LeftParenthesisText]() As String
            Get
                Return NameOf([LeftParenthesisText])
            End Get
        End Property
        Friend Shared ReadOnly Property [LessthanAndEqualToOperator]() As String
            Get
                Return NameOf([LessthanAndEqualToOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [LessthanOperator]() As String
            Get
                Return NameOf([LessthanOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [LikeOperator]() As String
            Get
                Return NameOf([LikeOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [LinkListContentType]() As String
            Get
                Return NameOf([LinkListContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [LinkToDocumentContentType]() As String
            Get
                Return NameOf([LinkToDocumentContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [ListContentType]() As String
            Get
                Return NameOf([ListContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [MassegeContentType]() As String
            Get
                Return NameOf([MassegeContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [MeetingAgendaContentType]() As String
            Get
                Return NameOf([MeetingAgendaContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [MeetingAttendeesContentType]() As String
            Get
                Return NameOf([MeetingAttendeesContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [MeetingContentType]() As String
            Get
                Return NameOf([MeetingContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [MetaMinersCMSContentTypeWebPage]() As String
            Get
                Return NameOf([MetaMinersCMSContentTypeWebPage])
            End Get
        End Property
        Friend Shared ReadOnly Property [MultilineContainsOperator]() As String
            Get
                Return NameOf([MultilineContainsOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [NotAvailableText]() As String
            Get
                Return NameOf([NotAvailableText])
            End Get
        End Property
        Friend Shared ReadOnly Property [NotLikeOperator]() As String
            Get
                Return NameOf([NotLikeOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [OperatorWhiteSpace]() As String
            Get
                Return NameOf([OperatorWhiteSpace])
            End Get
        End Property
        Friend Shared ReadOnly Property [OrText]() As String
            Get
                Return NameOf([OrText])
            End Get
        End Property
        Friend Shared ReadOnly Property [OutcomeContentType]() As String
            Get
                Return NameOf([OutcomeContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [ParenthesisText]() As String
            Get
                Return NameOf([ParenthesisText])
            End Get
        End Property
        Friend Shared ReadOnly Property [Percentage]() As String
            Get
                Return NameOf([Percentage])
            End Get
        End Property
        Friend Shared ReadOnly Property [PictureContentType]() As String
            Get
                Return NameOf([PictureContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [PictureLibraryContentType]() As String
            Get
                Return NameOf([PictureLibraryContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [ReadLookUpColumnsText]() As String
            Get
                Return NameOf([ReadLookUpColumnsText])
            End Get
        End Property
        Friend Shared ReadOnly Property [ReadLookUpValuesText]() As String
            Get
                Return NameOf([ReadLookUpValuesText])
            End Get
        End Property
        Friend Shared ReadOnly Property [ResponseTypeMessage]() As String
            Get
                Return NameOf([ResponseTypeMessage])
            End Get
        End Property
        Friend Shared ReadOnly Property [RightParenthesisText]() As String
            Get
                Return NameOf([RightParenthesisText])
            End Get
        End Property
        Friend Shared ReadOnly Property [RoutingResponseContentType]() As String
            Get
                Return NameOf([RoutingResponseContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [RssFeedContentType]() As String
            Get
                Return NameOf([RssFeedContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [SharePointListContentType]() As String
            Get
                Return NameOf([SharePointListContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [SharedServicesColumnText]() As String
            Get
                Return NameOf([SharedServicesColumnText])
            End Get
        End Property
        Friend Shared ReadOnly Property [Singleline]() As String
            Get
                Return NameOf([Singleline])
            End Get
        End Property
        Friend Shared ReadOnly Property [SlideInContentType]() As String
            Get
                Return NameOf([SlideInContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [SourceUrl]() As String
            Get
                Return NameOf([SourceUrl])
            End Get
        End Property
        Friend Shared ReadOnly Property [StartsWithOperator]() As String
            Get
                Return NameOf([StartsWithOperator])
            End Get
        End Property
        Friend Shared ReadOnly Property [SubmitTestRunErrorText]() As String
            Get
                Return NameOf([SubmitTestRunErrorText])
            End Get
        End Property
        Friend Shared ReadOnly Property [SurveyContentType]() As String
            Get
                Return NameOf([SurveyContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [THOHaasContentTypeStartDocumentProcessingInstance]() As String
            Get
                Return NameOf([THOHaasContentTypeStartDocumentProcessingInstance])
            End Get
        End Property
        Friend Shared ReadOnly Property [TaskContentType]() As String
            Get
                Return NameOf([TaskContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [ToDoContentType]() As String
            Get
                Return NameOf([ToDoContentType])
            End Get
        End Property
        Friend Shared ReadOnly Property [ValidateCriteria]() As String
            Get
                Return NameOf([ValidateCriteria])
            End Get
        End Property
        Friend Shared ReadOnly Property [ValidateErrorText]() As String
            Get
                Return NameOf([ValidateErrorText])
            End Get
        End Property
        Friend Shared ReadOnly Property [Value]() As String
            Get
                Return NameOf([Value])
            End Get
        End Property
        Friend Shared ReadOnly Property [ValueWhiteSpace]() As String
            Get
                Return NameOf([ValueWhiteSpace])
            End Get
        End Property
        Friend Shared ReadOnly Property [WhereText]() As String
            Get
                Return NameOf([WhereText])
            End Get
        End Property
        Friend Shared ReadOnly Property [WhiteSpace]() As String
            Get
                Return NameOf([WhiteSpace])
            End Get
        End Property
        Friend Shared ReadOnly Property [WorkflowHistoryContentType]() As String
            Get
                Return NameOf([WorkflowHistoryContentType])
            End Get
        End Property
    End Class
End Namespace
