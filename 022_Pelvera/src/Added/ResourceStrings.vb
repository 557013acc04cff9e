' String table of this part (ResourceStrings) that no file of the first commit holds: each member is a
' placeholder that returns its own name, written as the callers call it.

Friend Class ResourceStrings
    Public Shared Function [AccountInfoLabel]() As String
        Return NameOf([AccountInfoLabel])
    End Function
    Public Shared Function [AccountNamePrefix]() As String
        Return NameOf([AccountNamePrefix])
    End Function
    Public Shared Function [AccountNameSuffix]() As String
        Return NameOf([AccountNameSuffix])
    End Function
    Public Shared Function [AccountQuotePrefix]() As String
        Return NameOf([AccountQuotePrefix])
    End Function
    Public Shared Function [AccountQuoteSuffix]() As String
        Return NameOf([AccountQuoteSuffix])
    End Function
    Public Shared Function [ActionColumnLabel]() As String
        Return NameOf([ActionColumnLabel])
    End Function
    Public Shared Function [ActionColumnRequiredMessage]() As String
        Return NameOf([ActionColumnRequiredMessage])
    End Function
    Public Shared Function [ActionComboBoxName]() As String
        Return NameOf([ActionComboBoxName])
    End Function
    Public Shared Function [ActionLabel]() As String
        Return NameOf([ActionLabel])
    End Function
    Public Shared Function [ActionLabelName]() As String
        Return NameOf([ActionLabelName])
    End Function
    Public Shared Function [ActionLabelText]() As String
        Return NameOf([ActionLabelText])
    End Function
    Public Shared Function [ActionPanelName]() As String
        Return NameOf([ActionPanelName])
    End Function
    Public Shared Function [ActionSummaryHeader]() As String
        Return NameOf([ActionSummaryHeader])
    End Function
    Public Shared Function [ActiveLogName]() As String
        Return NameOf([ActiveLogName])
    End Function
    Public Shared Function [Activity_Log_SumPagesExclude]() As String
        Return NameOf([Activity_Log_SumPagesExclude])
    End Function
    Public Shared Function [Activity_Log_SumPagesExclude1]() As String
        Return NameOf([Activity_Log_SumPagesExclude1])
    End Function
    Public Shared Function [ActivityAccessError]() As String
        Return NameOf([ActivityAccessError])
    End Function
    Public Shared Function [ActivityColumn]() As String
        Return NameOf([ActivityColumn])
    End Function
    Public Shared Function [ActivityCountQuery]() As String
        Return NameOf([ActivityCountQuery])
    End Function
    Public Shared Function [ActivityCountSuffix]() As String
        Return NameOf([ActivityCountSuffix])
    End Function
    Public Shared Function [ActivityField]() As String
        Return NameOf([ActivityField])
    End Function
    Public Shared Function [ActivityInsertQuery]() As String
        Return NameOf([ActivityInsertQuery])
    End Function
    Public Shared Function [ActivityLog]() As String
        Return NameOf([ActivityLog])
    End Function
    Public Shared Function [ActivityLogDbPassword]() As String
        Return NameOf([ActivityLogDbPassword])
    End Function
    Public Shared Function [ActivityLogFileName]() As String
        Return NameOf([ActivityLogFileName])
    End Function
    Public Shared Function [ActivityLogFilePath]() As String
        Return NameOf([ActivityLogFilePath])
    End Function
    Public Shared Function [ActivityLogKey]() As String
        Return NameOf([ActivityLogKey])
    End Function
    Public Shared Function [ActivityLogOverviewBanner]() As String
        Return NameOf([ActivityLogOverviewBanner])
    End Function
    Public Shared Function [ActivityLogSheet]() As String
        Return NameOf([ActivityLogSheet])
    End Function
    Public Shared Function [ActivityParameter]() As String
        Return NameOf([ActivityParameter])
    End Function
    Public Shared Function [ActivityProcessText]() As String
        Return NameOf([ActivityProcessText])
    End Function
    Public Shared Function [ActivityRetrievalError]() As String
        Return NameOf([ActivityRetrievalError])
    End Function
    Public Shared Function [ActivitySelectQuery]() As String
        Return NameOf([ActivitySelectQuery])
    End Function
    Public Shared Function [ActivityTableName]() As String
        Return NameOf([ActivityTableName])
    End Function
    Public Shared Function [AddBracketError]() As String
        Return NameOf([AddBracketError])
    End Function
    Public Shared Function [AddButtonText]() As String
        Return NameOf([AddButtonText])
    End Function
    Public Shared Function [AddColumnFailedMessage]() As String
        Return NameOf([AddColumnFailedMessage])
    End Function
    Public Shared Function [AddComboBoxColumnError]() As String
        Return NameOf([AddComboBoxColumnError])
    End Function
    Public Shared Function [AddFilterError]() As String
        Return NameOf([AddFilterError])
    End Function
    Public Shared Function [AdditionalMetadataTitle]() As String
        Return NameOf([AdditionalMetadataTitle])
    End Function
    Public Shared Function [AddListColumnError]() As String
        Return NameOf([AddListColumnError])
    End Function
    Public Shared Function [AddRowFailed]() As String
        Return NameOf([AddRowFailed])
    End Function
    Public Shared Function [AddSheetNameTitle]() As String
        Return NameOf([AddSheetNameTitle])
    End Function
    Public Shared Function [AddWithAndButtonText]() As String
        Return NameOf([AddWithAndButtonText])
    End Function
    Public Shared Function [AllowFillinPanelName]() As String
        Return NameOf([AllowFillinPanelName])
    End Function
    Public Shared Function [AllowFillInSettingsPanelName]() As String
        Return NameOf([AllowFillInSettingsPanelName])
    End Function
    Public Shared Function [AlternateRelativeDateFieldType]() As String
        Return NameOf([AlternateRelativeDateFieldType])
    End Function
    Public Shared Function [AlternateSortColumn]() As String
        Return NameOf([AlternateSortColumn])
    End Function
    Public Shared Function [AlternateThirdSettingLabel]() As String
        Return NameOf([AlternateThirdSettingLabel])
    End Function
    Public Shared Function [AndOperator]() As String
        Return NameOf([AndOperator])
    End Function
    Public Shared Function [AppendOptionsLabel]() As String
        Return NameOf([AppendOptionsLabel])
    End Function
    Public Shared Function [ApplicationCode]() As String
        Return NameOf([ApplicationCode])
    End Function
    Public Shared Function [ApplicationName]() As String
        Return NameOf([ApplicationName])
    End Function
    Public Shared Function [Applied]() As String
        Return NameOf([Applied])
    End Function
    Public Shared Function [ApplyOptionsFailed]() As String
        Return NameOf([ApplyOptionsFailed])
    End Function
    Public Shared Function [ApprovalCopyFromSourceText]() As String
        Return NameOf([ApprovalCopyFromSourceText])
    End Function
    Public Shared Function [ApprovalDoNotChangeOption]() As String
        Return NameOf([ApprovalDoNotChangeOption])
    End Function
    Public Shared Function [ApprovalMapToColumnText]() As String
        Return NameOf([ApprovalMapToColumnText])
    End Function
    Public Shared Function [ApprovalStatusFailed]() As String
        Return NameOf([ApprovalStatusFailed])
    End Function
    Public Shared Function [ApprovalStatusField]() As String
        Return NameOf([ApprovalStatusField])
    End Function
    Public Shared Function [ApprovedOption]() As String
        Return NameOf([ApprovedOption])
    End Function
    Public Shared Function [ApproverCommentCopyFromSourceText]() As String
        Return NameOf([ApproverCommentCopyFromSourceText])
    End Function
    Public Shared Function [ApproverCommentFailed]() As String
        Return NameOf([ApproverCommentFailed])
    End Function
    Public Shared Function [ApproverCommentField]() As String
        Return NameOf([ApproverCommentField])
    End Function
    Public Shared Function [ApproverCommentLabel]() As String
        Return NameOf([ApproverCommentLabel])
    End Function
    Public Shared Function [AssignEvenIfNoPermissionNote]() As String
        Return NameOf([AssignEvenIfNoPermissionNote])
    End Function
    Public Shared Function [AssignToFileFailed]() As String
        Return NameOf([AssignToFileFailed])
    End Function
    Public Shared Function [AssignToFolderFailed]() As String
        Return NameOf([AssignToFolderFailed])
    End Function
    Public Shared Function [AssignUserPermissionsTaskDescription]() As String
        Return NameOf([AssignUserPermissionsTaskDescription])
    End Function
    Public Shared Function [AssociatedColumnGroupHeader]() As String
        Return NameOf([AssociatedColumnGroupHeader])
    End Function
    Public Shared Function [AssociatedColumnSection]() As String
        Return NameOf([AssociatedColumnSection])
    End Function
    Public Shared Function [AttachmentColumnLabel]() As String
        Return NameOf([AttachmentColumnLabel])
    End Function
    Public Shared Function [AttachmentComboBoxItem]() As String
        Return NameOf([AttachmentComboBoxItem])
    End Function
    Public Shared Function [AttachmentComboBoxName]() As String
        Return NameOf([AttachmentComboBoxName])
    End Function
    Public Shared Function [AttachmentLabelName]() As String
        Return NameOf([AttachmentLabelName])
    End Function
    Public Shared Function [AttachmentLabelText]() As String
        Return NameOf([AttachmentLabelText])
    End Function
    Public Shared Function [AttachmentPanelName]() As String
        Return NameOf([AttachmentPanelName])
    End Function
    Public Shared Function [AttributePrefix]() As String
        Return NameOf([AttributePrefix])
    End Function
    Public Shared Function [AuditedResults]() As String
        Return NameOf([AuditedResults])
    End Function
    Public Shared Function [AuditedResultsDetailsXML]() As String
        Return NameOf([AuditedResultsDetailsXML])
    End Function
    Public Shared Function [AuditedResultsFilter]() As String
        Return NameOf([AuditedResultsFilter])
    End Function
    Public Shared Function [AuditedResultsOverview]() As String
        Return NameOf([AuditedResultsOverview])
    End Function
    Public Shared Function [AuditedResultsOverviewBanner]() As String
        Return NameOf([AuditedResultsOverviewBanner])
    End Function
    Public Shared Function [AuthorField]() As String
        Return NameOf([AuthorField])
    End Function
    Public Shared Function [BackColor_]() As String
        Return NameOf([BackColor_])
    End Function
    Public Shared Function [BaseTemplateColumn]() As String
        Return NameOf([BaseTemplateColumn])
    End Function
    Public Shared Function [BatchAlternatePath]() As String
        Return NameOf([BatchAlternatePath])
    End Function
    Public Shared Function [BatchCaption]() As String
        Return NameOf([BatchCaption])
    End Function
    Public Shared Function [BatchPath]() As String
        Return NameOf([BatchPath])
    End Function
    Public Shared Function [BatchReferencePanelName]() As String
        Return NameOf([BatchReferencePanelName])
    End Function
    Public Shared Function [BatchSourceType]() As String
        Return NameOf([BatchSourceType])
    End Function
    Public Shared Function [BatchTaskType]() As String
        Return NameOf([BatchTaskType])
    End Function
    Public Shared Function [bdd]() As String
        Return NameOf([bdd])
    End Function
    Public Shared Function [BeginBold]() As String
        Return NameOf([BeginBold])
    End Function
    Public Shared Function [BeginLabelCell]() As String
        Return NameOf([BeginLabelCell])
    End Function
    Public Shared Function [BeginNote]() As String
        Return NameOf([BeginNote])
    End Function
    Public Shared Function [BeginParagraph]() As String
        Return NameOf([BeginParagraph])
    End Function
    Public Shared Function [BeginRow]() As String
        Return NameOf([BeginRow])
    End Function
    Public Shared Function [BeginsWithOperator]() As String
        Return NameOf([BeginsWithOperator])
    End Function
    Public Shared Function [BeginTable]() As String
        Return NameOf([BeginTable])
    End Function
    Public Shared Function [BeginValueCell]() As String
        Return NameOf([BeginValueCell])
    End Function
    Public Shared Function [BeginWideTable]() As String
        Return NameOf([BeginWideTable])
    End Function
    Public Shared Function [bep]() As String
        Return NameOf([bep])
    End Function
    Public Shared Function [bgo]() As String
        Return NameOf([bgo])
    End Function
    Public Shared Function [bgr]() As String
        Return NameOf([bgr])
    End Function
    Public Shared Function [bgy]() As String
        Return NameOf([bgy])
    End Function
    Public Shared Function [bha]() As String
        Return NameOf([bha])
    End Function
    Public Shared Function [bhb]() As String
        Return NameOf([bhb])
    End Function
    Public Shared Function [bih]() As String
        Return NameOf([bih])
    End Function
    Public Shared Function [bir]() As String
        Return NameOf([bir])
    End Function
    Public Shared Function [bjp]() As String
        Return NameOf([bjp])
    End Function
    Public Shared Function [BlankColumn]() As String
        Return NameOf([BlankColumn])
    End Function
    Public Shared Function [blk]() As String
        Return NameOf([blk])
    End Function
    Public Shared Function [blp]() As String
        Return NameOf([blp])
    End Function
    Public Shared Function [blq]() As String
        Return NameOf([blq])
    End Function
    ' A file dialog's filter: its own name as the description, in the description|pattern form the dialog requires.
    Public Shared Function [blr]() As String
        Return NameOf([blr]) & "|*.*"
    End Function
    Public Shared Function [bls]() As String
        Return NameOf([bls])
    End Function
    Public Shared Function [blt]() As String
        Return NameOf([blt])
    End Function
    Public Shared Function [blu]() As String
        Return NameOf([blu])
    End Function
    Public Shared Function [blv]() As String
        Return NameOf([blv])
    End Function
    Public Shared Function [blw]() As String
        Return NameOf([blw])
    End Function
    Public Shared Function [blx]() As String
        Return NameOf([blx])
    End Function
    Public Shared Function [bnw]() As String
        Return NameOf([bnw])
    End Function
    Public Shared Function [bnx]() As String
        Return NameOf([bnx])
    End Function
    Public Shared Function [bny]() As String
        Return NameOf([bny])
    End Function
    Public Shared Function [bnz]() As String
        Return NameOf([bnz])
    End Function
    Public Shared Function [boa]() As String
        Return NameOf([boa])
    End Function
    Public Shared Function [bob]() As String
        Return NameOf([bob])
    End Function
    Public Shared Function [boc]() As String
        Return NameOf([boc])
    End Function
    Public Shared Function [bod]() As String
        Return NameOf([bod])
    End Function
    Public Shared Function [BodyPanelName]() As String
        Return NameOf([BodyPanelName])
    End Function
    Public Shared Function [boe]() As String
        Return NameOf([boe])
    End Function
    Public Shared Function [bog]() As String
        Return NameOf([bog])
    End Function
    Public Shared Function [boh]() As String
        Return NameOf([boh])
    End Function
    Public Shared Function [boi]() As String
        Return NameOf([boi])
    End Function
    Public Shared Function [bol]() As String
        Return NameOf([bol])
    End Function
    Public Shared Function [BoldTextPrefix]() As String
        Return NameOf([BoldTextPrefix])
    End Function
    Public Shared Function [BoldTextSuffix]() As String
        Return NameOf([BoldTextSuffix])
    End Function
    Public Shared Function [bom]() As String
        Return NameOf([bom])
    End Function
    Public Shared Function [bon]() As String
        Return NameOf([bon])
    End Function
    Public Shared Function [boo]() As String
        Return NameOf([boo])
    End Function
    Public Shared Function [BooleanType]() As String
        Return NameOf([BooleanType])
    End Function
    Public Shared Function [bop]() As String
        Return NameOf([bop])
    End Function
    Public Shared Function [boq]() As String
        Return NameOf([boq])
    End Function
    Public Shared Function [bor]() As String
        Return NameOf([bor])
    End Function
    Public Shared Function [bos]() As String
        Return NameOf([bos])
    End Function
    Public Shared Function [bot]() As String
        Return NameOf([bot])
    End Function
    Public Shared Function [bou]() As String
        Return NameOf([bou])
    End Function
    Public Shared Function [bov]() As String
        Return NameOf([bov])
    End Function
    Public Shared Function [bow]() As String
        Return NameOf([bow])
    End Function
    Public Shared Function [box]() As String
        Return NameOf([box])
    End Function
    Public Shared Function [boy]() As String
        Return NameOf([boy])
    End Function
    Public Shared Function [boz]() As String
        Return NameOf([boz])
    End Function
    Public Shared Function [bpa]() As String
        Return NameOf([bpa])
    End Function
    Public Shared Function [bpb]() As String
        Return NameOf([bpb])
    End Function
    Public Shared Function [bpn]() As String
        Return NameOf([bpn])
    End Function
    Public Shared Function [bpo]() As String
        Return NameOf([bpo])
    End Function
    Public Shared Function [bpp]() As String
        Return NameOf([bpp])
    End Function
    Public Shared Function [bpq]() As String
        Return NameOf([bpq])
    End Function
    Public Shared Function [bpr]() As String
        Return NameOf([bpr])
    End Function
    Public Shared Function [bps]() As String
        Return NameOf([bps])
    End Function
    Public Shared Function [bpt]() As String
        Return NameOf([bpt])
    End Function
    Public Shared Function [bpu]() As String
        Return NameOf([bpu])
    End Function
    Public Shared Function [bpv]() As String
        Return NameOf([bpv])
    End Function
    Public Shared Function [bpw]() As String
        Return NameOf([bpw])
    End Function
    Public Shared Function [bpx]() As String
        Return NameOf([bpx])
    End Function
    Public Shared Function [bpy]() As String
        Return NameOf([bpy])
    End Function
    Public Shared Function [bpz]() As String
        Return NameOf([bpz])
    End Function
    Public Shared Function [bqa]() As String
        Return NameOf([bqa])
    End Function
    Public Shared Function [bqb]() As String
        Return NameOf([bqb])
    End Function
    Public Shared Function [bqc]() As String
        Return NameOf([bqc])
    End Function
    Public Shared Function [bqd]() As String
        Return NameOf([bqd])
    End Function
    Public Shared Function [bqe]() As String
        Return NameOf([bqe])
    End Function
    Public Shared Function [bqf]() As String
        Return NameOf([bqf])
    End Function
    Public Shared Function [bqg]() As String
        Return NameOf([bqg])
    End Function
    Public Shared Function [bqh]() As String
        Return NameOf([bqh])
    End Function
    Public Shared Function [bqi]() As String
        Return NameOf([bqi])
    End Function
    Public Shared Function [bqj]() As String
        Return NameOf([bqj])
    End Function
    Public Shared Function [bqk]() As String
        Return NameOf([bqk])
    End Function
    Public Shared Function [bql]() As String
        Return NameOf([bql])
    End Function
    Public Shared Function [bqm]() As String
        Return NameOf([bqm])
    End Function
    Public Shared Function [bqn]() As String
        Return NameOf([bqn])
    End Function
    Public Shared Function [bqo]() As String
        Return NameOf([bqo])
    End Function
    Public Shared Function [bqp]() As String
        Return NameOf([bqp])
    End Function
    Public Shared Function [bqq]() As String
        Return NameOf([bqq])
    End Function
    Public Shared Function [bqr]() As String
        Return NameOf([bqr])
    End Function
    Public Shared Function [bqs]() As String
        Return NameOf([bqs])
    End Function
    Public Shared Function [bqt]() As String
        Return NameOf([bqt])
    End Function
    Public Shared Function [bqu]() As String
        Return NameOf([bqu])
    End Function
    Public Shared Function [bqv]() As String
        Return NameOf([bqv])
    End Function
    Public Shared Function [bqw]() As String
        Return NameOf([bqw])
    End Function
    Public Shared Function [bqx]() As String
        Return NameOf([bqx])
    End Function
    Public Shared Function [bqy]() As String
        Return NameOf([bqy])
    End Function
    Public Shared Function [bqz]() As String
        Return NameOf([bqz])
    End Function
    Public Shared Function [bra]() As String
        Return NameOf([bra])
    End Function
    Public Shared Function [BracketCheckError]() As String
        Return NameOf([BracketCheckError])
    End Function
    Public Shared Function [brb]() As String
        Return NameOf([brb])
    End Function
    Public Shared Function [brc]() As String
        Return NameOf([brc])
    End Function
    Public Shared Function [brd]() As String
        Return NameOf([brd])
    End Function
    Public Shared Function [bre]() As String
        Return NameOf([bre])
    End Function
    Public Shared Function [brf]() As String
        Return NameOf([brf])
    End Function
    Public Shared Function [brg]() As String
        Return NameOf([brg])
    End Function
    Public Shared Function [brh]() As String
        Return NameOf([brh])
    End Function
    Public Shared Function [bri]() As String
        Return NameOf([bri])
    End Function
    Public Shared Function [brj]() As String
        Return NameOf([brj])
    End Function
    Public Shared Function [brk]() As String
        Return NameOf([brk])
    End Function
    Public Shared Function [brl]() As String
        Return NameOf([brl])
    End Function
    Public Shared Function [brm]() As String
        Return NameOf([brm])
    End Function
    Public Shared Function [BrowseButtonText]() As String
        Return NameOf([BrowseButtonText])
    End Function
    Public Shared Function [BrowseError]() As String
        Return NameOf([BrowseError])
    End Function
    Public Shared Function [BrowseErrorTitle]() As String
        Return NameOf([BrowseErrorTitle])
    End Function
    Public Shared Function [BrowseModule]() As String
        Return NameOf([BrowseModule])
    End Function
    Public Shared Function [brq]() As String
        Return NameOf([brq])
    End Function
    Public Shared Function [brr]() As String
        Return NameOf([brr])
    End Function
    Public Shared Function [brs]() As String
        Return NameOf([brs])
    End Function
    Public Shared Function [brt]() As String
        Return NameOf([brt])
    End Function
    Public Shared Function [bru]() As String
        Return NameOf([bru])
    End Function
    Public Shared Function [brv]() As String
        Return NameOf([brv])
    End Function
    Public Shared Function [brw]() As String
        Return NameOf([brw])
    End Function
    Public Shared Function [brx]() As String
        Return NameOf([brx])
    End Function
    Public Shared Function [bry]() As String
        Return NameOf([bry])
    End Function
    Public Shared Function [brz]() As String
        Return NameOf([brz])
    End Function
    Public Shared Function [bsa]() As String
        Return NameOf([bsa])
    End Function
    Public Shared Function [bsb]() As String
        Return NameOf([bsb])
    End Function
    Public Shared Function [bsc]() As String
        Return NameOf([bsc])
    End Function
    Public Shared Function [bsd]() As String
        Return NameOf([bsd])
    End Function
    Public Shared Function [bse]() As String
        Return NameOf([bse])
    End Function
    Public Shared Function [bsf]() As String
        Return NameOf([bsf])
    End Function
    Public Shared Function [bsg]() As String
        Return NameOf([bsg])
    End Function
    Public Shared Function [bsh]() As String
        Return NameOf([bsh])
    End Function
    Public Shared Function [bsi]() As String
        Return NameOf([bsi])
    End Function
    Public Shared Function [bsl]() As String
        Return NameOf([bsl])
    End Function
    Public Shared Function [bsm]() As String
        Return NameOf([bsm])
    End Function
    Public Shared Function [bso]() As String
        Return NameOf([bso])
    End Function
    Public Shared Function [bsp]() As String
        Return NameOf([bsp])
    End Function
    Public Shared Function [bsq]() As String
        Return NameOf([bsq])
    End Function
    Public Shared Function [bsr]() As String
        Return NameOf([bsr])
    End Function
    Public Shared Function [bss]() As String
        Return NameOf([bss])
    End Function
    Public Shared Function [bst]() As String
        Return NameOf([bst])
    End Function
    Public Shared Function [bsu]() As String
        Return NameOf([bsu])
    End Function
    Public Shared Function [bsv]() As String
        Return NameOf([bsv])
    End Function
    Public Shared Function [bsw]() As String
        Return NameOf([bsw])
    End Function
    Public Shared Function [bsx]() As String
        Return NameOf([bsx])
    End Function
    Public Shared Function [bsy]() As String
        Return NameOf([bsy])
    End Function
    Public Shared Function [bsz]() As String
        Return NameOf([bsz])
    End Function
    Public Shared Function [bta]() As String
        Return NameOf([bta])
    End Function
    Public Shared Function [btb]() As String
        Return NameOf([btb])
    End Function
    Public Shared Function [btc]() As String
        Return NameOf([btc])
    End Function
    Public Shared Function [btd]() As String
        Return NameOf([btd])
    End Function
    Public Shared Function [bte]() As String
        Return NameOf([bte])
    End Function
    Public Shared Function [btf]() As String
        Return NameOf([btf])
    End Function
    Public Shared Function [btg]() As String
        Return NameOf([btg])
    End Function
    Public Shared Function [bth]() As String
        Return NameOf([bth])
    End Function
    Public Shared Function [bti]() As String
        Return NameOf([bti])
    End Function
    Public Shared Function [btj]() As String
        Return NameOf([btj])
    End Function
    Public Shared Function [btk]() As String
        Return NameOf([btk])
    End Function
    Public Shared Function [btl]() As String
        Return NameOf([btl])
    End Function
    Public Shared Function [btm]() As String
        Return NameOf([btm])
    End Function
    Public Shared Function [btn]() As String
        Return NameOf([btn])
    End Function
    Public Shared Function [BtnManageTemplatesName]() As String
        Return NameOf([BtnManageTemplatesName])
    End Function
    Public Shared Function [BtnManageTemplatesText]() As String
        Return NameOf([BtnManageTemplatesText])
    End Function
    Public Shared Function [bto]() As String
        Return NameOf([bto])
    End Function
    Public Shared Function [btp]() As String
        Return NameOf([btp])
    End Function
    Public Shared Function [btq]() As String
        Return NameOf([btq])
    End Function
    Public Shared Function [btr]() As String
        Return NameOf([btr])
    End Function
    Public Shared Function [bts]() As String
        Return NameOf([bts])
    End Function
    Public Shared Function [btt]() As String
        Return NameOf([btt])
    End Function
    Public Shared Function [btu]() As String
        Return NameOf([btu])
    End Function
    Public Shared Function [btv]() As String
        Return NameOf([btv])
    End Function
    Public Shared Function [btw]() As String
        Return NameOf([btw])
    End Function
    Public Shared Function [btx]() As String
        Return NameOf([btx])
    End Function
    Public Shared Function [bty]() As String
        Return NameOf([bty])
    End Function
    Public Shared Function [btz]() As String
        Return NameOf([btz])
    End Function
    Public Shared Function [bua]() As String
        Return NameOf([bua])
    End Function
    Public Shared Function [bub]() As String
        Return NameOf([bub])
    End Function
    Public Shared Function [buc]() As String
        Return NameOf([buc])
    End Function
    Public Shared Function [bud]() As String
        Return NameOf([bud])
    End Function
    Public Shared Function [bue]() As String
        Return NameOf([bue])
    End Function
    Public Shared Function [buf]() As String
        Return NameOf([buf])
    End Function
    Public Shared Function [bug]() As String
        Return NameOf([bug])
    End Function
    Public Shared Function [buh]() As String
        Return NameOf([buh])
    End Function
    Public Shared Function [bui]() As String
        Return NameOf([bui])
    End Function
    Public Shared Function [BuildReportSource]() As String
        Return NameOf([BuildReportSource])
    End Function
    Public Shared Function [buj]() As String
        Return NameOf([buj])
    End Function
    Public Shared Function [buk]() As String
        Return NameOf([buk])
    End Function
    Public Shared Function [bul]() As String
        Return NameOf([bul])
    End Function
    Public Shared Function [BusinessDataType]() As String
        Return NameOf([BusinessDataType])
    End Function
    Public Shared Function [BusinessDataValueRequired]() As String
        Return NameOf([BusinessDataValueRequired])
    End Function
    Public Shared Function [ButtonsPanelName]() As String
        Return NameOf([ButtonsPanelName])
    End Function
    Public Shared Function [ButtonsSeperatorName]() As String
        Return NameOf([ButtonsSeperatorName])
    End Function
    Public Shared Function [bux]() As String
        Return NameOf([bux])
    End Function
    Public Shared Function [bxx]() As String
        Return NameOf([bxx])
    End Function
    Public Shared Function [bxz]() As String
        Return NameOf([bxz])
    End Function
    Public Shared Function [bzp]() As String
        Return NameOf([bzp])
    End Function
    Public Shared Function [bzq]() As String
        Return NameOf([bzq])
    End Function
    Public Shared Function [bzr]() As String
        Return NameOf([bzr])
    End Function
    Public Shared Function [bzs]() As String
        Return NameOf([bzs])
    End Function
    Public Shared Function [bzt]() As String
        Return NameOf([bzt])
    End Function
    Public Shared Function [bzu]() As String
        Return NameOf([bzu])
    End Function
    Public Shared Function [bzv]() As String
        Return NameOf([bzv])
    End Function
    Public Shared Function [bzw]() As String
        Return NameOf([bzw])
    End Function
    Public Shared Function [bzx]() As String
        Return NameOf([bzx])
    End Function
    Public Shared Function [bzy]() As String
        Return NameOf([bzy])
    End Function
    Public Shared Function [bzz]() As String
        Return NameOf([bzz])
    End Function
    Public Shared Function [cai]() As String
        Return NameOf([cai])
    End Function
    Public Shared Function [caq]() As String
        Return NameOf([caq])
    End Function
    Public Shared Function [car]() As String
        Return NameOf([car])
    End Function
    Public Shared Function [cas]() As String
        Return NameOf([cas])
    End Function
    Public Shared Function [cat]() As String
        Return NameOf([cat])
    End Function
    Public Shared Function [cau]() As String
        Return NameOf([cau])
    End Function
    Public Shared Function [cav]() As String
        Return NameOf([cav])
    End Function
    Public Shared Function [caw]() As String
        Return NameOf([caw])
    End Function
    Public Shared Function [cax]() As String
        Return NameOf([cax])
    End Function
    Public Shared Function [cay]() As String
        Return NameOf([cay])
    End Function
    Public Shared Function [caz]() As String
        Return NameOf([caz])
    End Function
    Public Shared Function [cba]() As String
        Return NameOf([cba])
    End Function
    Public Shared Function [cbb]() As String
        Return NameOf([cbb])
    End Function
    Public Shared Function [cbc]() As String
        Return NameOf([cbc])
    End Function
    Public Shared Function [cbd]() As String
        Return NameOf([cbd])
    End Function
    Public Shared Function [cbe]() As String
        Return NameOf([cbe])
    End Function
    Public Shared Function [cbf]() As String
        Return NameOf([cbf])
    End Function
    Public Shared Function [cbg]() As String
        Return NameOf([cbg])
    End Function
    Public Shared Function [cbh]() As String
        Return NameOf([cbh])
    End Function
    Public Shared Function [cbi]() As String
        Return NameOf([cbi])
    End Function
    Public Shared Function [cbj]() As String
        Return NameOf([cbj])
    End Function
    Public Shared Function [cbk]() As String
        Return NameOf([cbk])
    End Function
    Public Shared Function [cbl]() As String
        Return NameOf([cbl])
    End Function
    Public Shared Function [cbm]() As String
        Return NameOf([cbm])
    End Function
    Public Shared Function [cbn]() As String
        Return NameOf([cbn])
    End Function
    Public Shared Function [cbo]() As String
        Return NameOf([cbo])
    End Function
    Public Shared Function [CbocolumnMappingName]() As String
        Return NameOf([CbocolumnMappingName])
    End Function
    Public Shared Function [CboDateFormatName]() As String
        Return NameOf([CboDateFormatName])
    End Function
    Public Shared Function [CboDomainMappingName]() As String
        Return NameOf([CboDomainMappingName])
    End Function
    Public Shared Function [CboFileOptionsName]() As String
        Return NameOf([CboFileOptionsName])
    End Function
    Public Shared Function [CboFolderOptionsName]() As String
        Return NameOf([CboFolderOptionsName])
    End Function
    Public Shared Function [CboPermissionMappingName]() As String
        Return NameOf([CboPermissionMappingName])
    End Function
    Public Shared Function [CboSheetNameName]() As String
        Return NameOf([CboSheetNameName])
    End Function
    Public Shared Function [CboTimeFormatName]() As String
        Return NameOf([CboTimeFormatName])
    End Function
    Public Shared Function [CboUserMappingName]() As String
        Return NameOf([CboUserMappingName])
    End Function
    Public Shared Function [cbp]() As String
        Return NameOf([cbp])
    End Function
    Public Shared Function [cbq]() As String
        Return NameOf([cbq])
    End Function
    Public Shared Function [cbr]() As String
        Return NameOf([cbr])
    End Function
    Public Shared Function [cbs]() As String
        Return NameOf([cbs])
    End Function
    Public Shared Function [cbt]() As String
        Return NameOf([cbt])
    End Function
    Public Shared Function [cbu]() As String
        Return NameOf([cbu])
    End Function
    Public Shared Function [cbv]() As String
        Return NameOf([cbv])
    End Function
    Public Shared Function [cbw]() As String
        Return NameOf([cbw])
    End Function
    Public Shared Function [cbx]() As String
        Return NameOf([cbx])
    End Function
    Public Shared Function [cge]() As String
        Return NameOf([cge])
    End Function
    Public Shared Function [cha]() As String
        Return NameOf([cha])
    End Function
    Public Shared Function [CheckInCommentField]() As String
        Return NameOf([CheckInCommentField])
    End Function
    Public Shared Function [CheckInCommentLabel]() As String
        Return NameOf([CheckInCommentLabel])
    End Function
    Public Shared Function [CheckInCommentsColumn]() As String
        Return NameOf([CheckInCommentsColumn])
    End Function
    Public Shared Function [ChkSelectAllName]() As String
        Return NameOf([ChkSelectAllName])
    End Function
    Public Shared Function [ChkSelectAllText]() As String
        Return NameOf([ChkSelectAllText])
    End Function
    Public Shared Function [Close_Button]() As String
        Return NameOf([Close_Button])
    End Function
    Public Shared Function [CloseBracket]() As String
        Return NameOf([CloseBracket])
    End Function
    Public Shared Function [clx]() As String
        Return NameOf([clx])
    End Function
    Public Shared Function [CmdBrowseName]() As String
        Return NameOf([CmdBrowseName])
    End Function
    Public Shared Function [CmdClearName]() As String
        Return NameOf([CmdClearName])
    End Function
    Public Shared Function [CmdClearText]() As String
        Return NameOf([CmdClearText])
    End Function
    Public Shared Function [CmdViewExtractedMetadataName]() As String
        Return NameOf([CmdViewExtractedMetadataName])
    End Function
    Public Shared Function [CmdViewExtractedMetadataText]() As String
        Return NameOf([CmdViewExtractedMetadataText])
    End Function
    Public Shared Function [coi]() As String
        Return NameOf([coi])
    End Function
    Public Shared Function [cok]() As String
        Return NameOf([cok])
    End Function
    Public Shared Function [CollectMethodName]() As String
        Return NameOf([CollectMethodName])
    End Function
    Public Shared Function [CollectorSourceFileName]() As String
        Return NameOf([CollectorSourceFileName])
    End Function
    Public Shared Function [ColumnMappingTitle]() As String
        Return NameOf([ColumnMappingTitle])
    End Function
    Public Shared Function [ColumnNameHeader]() As String
        Return NameOf([ColumnNameHeader])
    End Function
    Public Shared Function [ColumnsHeader]() As String
        Return NameOf([ColumnsHeader])
    End Function
    Public Shared Function [ColumnsKeyDownError]() As String
        Return NameOf([ColumnsKeyDownError])
    End Function
    Public Shared Function [ColumnsMouseCaptureError]() As String
        Return NameOf([ColumnsMouseCaptureError])
    End Function
    Public Shared Function [ColumnsSelectionError]() As String
        Return NameOf([ColumnsSelectionError])
    End Function
    Public Shared Function [ColumnsToMapLabel]() As String
        Return NameOf([ColumnsToMapLabel])
    End Function
    Public Shared Function [ColumnTypeColumn]() As String
        Return NameOf([ColumnTypeColumn])
    End Function
    Public Shared Function [ColumnTypeSuffix]() As String
        Return NameOf([ColumnTypeSuffix])
    End Function
    Public Shared Function [com]() As String
        Return NameOf([com])
    End Function
    Public Shared Function [ComboBoxErrorMessage]() As String
        Return NameOf([ComboBoxErrorMessage])
    End Function
    Public Shared Function [CommaFormat]() As String
        Return NameOf([CommaFormat])
    End Function
    Public Shared Function [ComputedField]() As String
        Return NameOf([ComputedField])
    End Function
    Public Shared Function [ConnectingStatus]() As String
        Return NameOf([ConnectingStatus])
    End Function
    Public Shared Function [ConnectProcessName]() As String
        Return NameOf([ConnectProcessName])
    End Function
    Public Shared Function [constFolder_VAUCM]() As String
        Return NameOf([constFolder_VAUCM])
    End Function
    Public Shared Function [constMessage]() As String
        Return NameOf([constMessage])
    End Function
    Public Shared Function [constMessage_CollectActivityData]() As String
        Return NameOf([constMessage_CollectActivityData])
    End Function
    Public Shared Function [constMessage_DatamayType]() As String
        Return NameOf([constMessage_DatamayType])
    End Function
    Public Shared Function [constMessage_GetActivityData]() As String
        Return NameOf([constMessage_GetActivityData])
    End Function
    Public Shared Function [constTask_Export]() As String
        Return NameOf([constTask_Export])
    End Function
    Public Shared Function [constTask_Import]() As String
        Return NameOf([constTask_Import])
    End Function
    Public Shared Function [ContainsOperator]() As String
        Return NameOf([ContainsOperator])
    End Function
    Public Shared Function [ContentApprovalStatusLabel]() As String
        Return NameOf([ContentApprovalStatusLabel])
    End Function
    Public Shared Function [ContentTypeColumnIssueFilter]() As String
        Return NameOf([ContentTypeColumnIssueFilter])
    End Function
    Public Shared Function [ContentTypeColumnsNote]() As String
        Return NameOf([ContentTypeColumnsNote])
    End Function
    Public Shared Function [ContentTypeColumnsTitle]() As String
        Return NameOf([ContentTypeColumnsTitle])
    End Function
    Public Shared Function [ContentTypeDefaultOption]() As String
        Return NameOf([ContentTypeDefaultOption])
    End Function
    Public Shared Function [ContentTypeFailed]() As String
        Return NameOf([ContentTypeFailed])
    End Function
    Public Shared Function [ContentTypeField]() As String
        Return NameOf([ContentTypeField])
    End Function
    Public Shared Function [ContentTypeFromSourceOption]() As String
        Return NameOf([ContentTypeFromSourceOption])
    End Function
    Public Shared Function [ContentTypeFromSourceText]() As String
        Return NameOf([ContentTypeFromSourceText])
    End Function
    Public Shared Function [ContentTypeHeader]() As String
        Return NameOf([ContentTypeHeader])
    End Function
    Public Shared Function [ContentTypeLabel]() As String
        Return NameOf([ContentTypeLabel])
    End Function
    Public Shared Function [ContentTypeNameHeader]() As String
        Return NameOf([ContentTypeNameHeader])
    End Function
    Public Shared Function [ContentTypesGroupHeader]() As String
        Return NameOf([ContentTypesGroupHeader])
    End Function
    Public Shared Function [ContentTypeSpecifyOption]() As String
        Return NameOf([ContentTypeSpecifyOption])
    End Function
    Public Shared Function [ContentTypesSection]() As String
        Return NameOf([ContentTypesSection])
    End Function
    Public Shared Function [ContextMenuStrip1Name]() As String
        Return NameOf([ContextMenuStrip1Name])
    End Function
    Public Shared Function [coo]() As String
        Return NameOf([coo])
    End Function
    Public Shared Function [CopyContentTypeFromSourceText]() As String
        Return NameOf([CopyContentTypeFromSourceText])
    End Function
    Public Shared Function [CopyDeleteNote]() As String
        Return NameOf([CopyDeleteNote])
    End Function
    Public Shared Function [CopyDetails]() As String
        Return NameOf([CopyDetails])
    End Function
    Public Shared Function [CopyFromListOption]() As String
        Return NameOf([CopyFromListOption])
    End Function
    Public Shared Function [CopyFromSourceOption]() As String
        Return NameOf([CopyFromSourceOption])
    End Function
    Public Shared Function [CopySelectedColumnsError]() As String
        Return NameOf([CopySelectedColumnsError])
    End Function
    Public Shared Function [CopySummary]() As String
        Return NameOf([CopySummary])
    End Function
    Public Shared Function [coq]() As String
        Return NameOf([coq])
    End Function
    Public Shared Function [cos]() As String
        Return NameOf([cos])
    End Function
    Public Shared Function [cot]() As String
        Return NameOf([cot])
    End Function
    Public Shared Function [CountColumn]() As String
        Return NameOf([CountColumn])
    End Function
    Public Shared Function [CountError2]() As String
        Return NameOf([CountError2])
    End Function
    Public Shared Function [CountOccurrencesError]() As String
        Return NameOf([CountOccurrencesError])
    End Function
    Public Shared Function [CountResume]() As String
        Return NameOf([CountResume])
    End Function
    Public Shared Function [CountSuccess]() As String
        Return NameOf([CountSuccess])
    End Function
    Public Shared Function [CountTotal]() As String
        Return NameOf([CountTotal])
    End Function
    Public Shared Function [CountUpdate]() As String
        Return NameOf([CountUpdate])
    End Function
    Public Shared Function [cpu]() As String
        Return NameOf([cpu])
    End Function
    Public Shared Function [cqa]() As String
        Return NameOf([cqa])
    End Function
    Public Shared Function [cqb]() As String
        Return NameOf([cqb])
    End Function
    Public Shared Function [cql]() As String
        Return NameOf([cql])
    End Function
    Public Shared Function [cqm]() As String
        Return NameOf([cqm])
    End Function
    Public Shared Function [cqn]() As String
        Return NameOf([cqn])
    End Function
    Public Shared Function [cqo]() As String
        Return NameOf([cqo])
    End Function
    Public Shared Function [cqp]() As String
        Return NameOf([cqp])
    End Function
    Public Shared Function [cqq]() As String
        Return NameOf([cqq])
    End Function
    Public Shared Function [cqr]() As String
        Return NameOf([cqr])
    End Function
    Public Shared Function [cqt]() As String
        Return NameOf([cqt])
    End Function
    Public Shared Function [cqw]() As String
        Return NameOf([cqw])
    End Function
    Public Shared Function [cqx]() As String
        Return NameOf([cqx])
    End Function
    Public Shared Function [cqy]() As String
        Return NameOf([cqy])
    End Function
    Public Shared Function [cqz]() As String
        Return NameOf([cqz])
    End Function
    Public Shared Function [cra]() As String
        Return NameOf([cra])
    End Function
    Public Shared Function [crb]() As String
        Return NameOf([crb])
    End Function
    Public Shared Function [crc]() As String
        Return NameOf([crc])
    End Function
    Public Shared Function [crd]() As String
        Return NameOf([crd])
    End Function
    Public Shared Function [cre]() As String
        Return NameOf([cre])
    End Function
    Public Shared Function [CreatedByFailed]() As String
        Return NameOf([CreatedByFailed])
    End Function
    Public Shared Function [CreatedByIdPrefix]() As String
        Return NameOf([CreatedByIdPrefix])
    End Function
    Public Shared Function [CreatedByLabel]() As String
        Return NameOf([CreatedByLabel])
    End Function
    Public Shared Function [CreatedByRowLabel]() As String
        Return NameOf([CreatedByRowLabel])
    End Function
    Public Shared Function [CreatedDateColumn]() As String
        Return NameOf([CreatedDateColumn])
    End Function
    Public Shared Function [CreatedDateFailed]() As String
        Return NameOf([CreatedDateFailed])
    End Function
    Public Shared Function [CreatedDateHeader]() As String
        Return NameOf([CreatedDateHeader])
    End Function
    Public Shared Function [CreatedDateLabel]() As String
        Return NameOf([CreatedDateLabel])
    End Function
    Public Shared Function [CreatedDateParameter]() As String
        Return NameOf([CreatedDateParameter])
    End Function
    Public Shared Function [CreatedDateRowLabel]() As String
        Return NameOf([CreatedDateRowLabel])
    End Function
    Public Shared Function [CreatedField]() As String
        Return NameOf([CreatedField])
    End Function
    Public Shared Function [CreatedInternalName]() As String
        Return NameOf([CreatedInternalName])
    End Function
    Public Shared Function [CreatedOn]() As String
        Return NameOf([CreatedOn])
    End Function
    Public Shared Function [CreatedTimeField]() As String
        Return NameOf([CreatedTimeField])
    End Function
    Public Shared Function [CreateMajorVersionAction]() As String
        Return NameOf([CreateMajorVersionAction])
    End Function
    Public Shared Function [CreateNewMapping]() As String
        Return NameOf([CreateNewMapping])
    End Function
    Public Shared Function [CreateNewVersionAction]() As String
        Return NameOf([CreateNewVersionAction])
    End Function
    Public Shared Function [CreateNewVersionText]() As String
        Return NameOf([CreateNewVersionText])
    End Function
    Public Shared Function [CreateSheetFailed]() As String
        Return NameOf([CreateSheetFailed])
    End Function
    Public Shared Function [CreateSheetPrefix]() As String
        Return NameOf([CreateSheetPrefix])
    End Function
    Public Shared Function [CreateSheetSuffix]() As String
        Return NameOf([CreateSheetSuffix])
    End Function
    Public Shared Function [CredentialControlLogSource]() As String
        Return NameOf([CredentialControlLogSource])
    End Function
    Public Shared Function [CredentialProfileControlName]() As String
        Return NameOf([CredentialProfileControlName])
    End Function
    Public Shared Function [CredentialWarningCaption]() As String
        Return NameOf([CredentialWarningCaption])
    End Function
    Public Shared Function [CredentialWarningHeader]() As String
        Return NameOf([CredentialWarningHeader])
    End Function
    Public Shared Function [CredentialWarningMessage]() As String
        Return NameOf([CredentialWarningMessage])
    End Function
    Public Shared Function [crf]() As String
        Return NameOf([crf])
    End Function
    Public Shared Function [crg]() As String
        Return NameOf([crg])
    End Function
    Public Shared Function [crh]() As String
        Return NameOf([crh])
    End Function
    Public Shared Function [cri]() As String
        Return NameOf([cri])
    End Function
    Public Shared Function [crj]() As String
        Return NameOf([crj])
    End Function
    Public Shared Function [crk]() As String
        Return NameOf([crk])
    End Function
    Public Shared Function [crl]() As String
        Return NameOf([crl])
    End Function
    Public Shared Function [crm]() As String
        Return NameOf([crm])
    End Function
    Public Shared Function [crn]() As String
        Return NameOf([crn])
    End Function
    Public Shared Function [cro]() As String
        Return NameOf([cro])
    End Function
    Public Shared Function [crp]() As String
        Return NameOf([crp])
    End Function
    Public Shared Function [crq]() As String
        Return NameOf([crq])
    End Function
    Public Shared Function [crr]() As String
        Return NameOf([crr])
    End Function
    Public Shared Function [crs]() As String
        Return NameOf([crs])
    End Function
    Public Shared Function [crt]() As String
        Return NameOf([crt])
    End Function
    Public Shared Function [cru]() As String
        Return NameOf([cru])
    End Function
    Public Shared Function [crv]() As String
        Return NameOf([crv])
    End Function
    Public Shared Function [crw]() As String
        Return NameOf([crw])
    End Function
    Public Shared Function [crx]() As String
        Return NameOf([crx])
    End Function
    Public Shared Function [cry]() As String
        Return NameOf([cry])
    End Function
    Public Shared Function [crz]() As String
        Return NameOf([crz])
    End Function
    Public Shared Function [csa]() As String
        Return NameOf([csa])
    End Function
    Public Shared Function [csb]() As String
        Return NameOf([csb])
    End Function
    Public Shared Function [csc]() As String
        Return NameOf([csc])
    End Function
    Public Shared Function [csd]() As String
        Return NameOf([csd])
    End Function
    Public Shared Function [cse]() As String
        Return NameOf([cse])
    End Function
    Public Shared Function [csf]() As String
        Return NameOf([csf])
    End Function
    Public Shared Function [csg]() As String
        Return NameOf([csg])
    End Function
    Public Shared Function [csh]() As String
        Return NameOf([csh])
    End Function
    Public Shared Function [csi]() As String
        Return NameOf([csi])
    End Function
    Public Shared Function [csj]() As String
        Return NameOf([csj])
    End Function
    Public Shared Function [csk]() As String
        Return NameOf([csk])
    End Function
    Public Shared Function [csl]() As String
        Return NameOf([csl])
    End Function
    Public Shared Function [csm]() As String
        Return NameOf([csm])
    End Function
    Public Shared Function [csn]() As String
        Return NameOf([csn])
    End Function
    Public Shared Function [cso]() As String
        Return NameOf([cso])
    End Function
    Public Shared Function [csp]() As String
        Return NameOf([csp])
    End Function
    Public Shared Function [csq]() As String
        Return NameOf([csq])
    End Function
    Public Shared Function [csr]() As String
        Return NameOf([csr])
    End Function
    Public Shared Function [CsvSampleFileName]() As String
        Return NameOf([CsvSampleFileName])
    End Function
    Public Shared Function [CsvSampleResourceName]() As String
        Return NameOf([CsvSampleResourceName])
    End Function
    Public Shared Function [CSVToolStripMenuItemName]() As String
        Return NameOf([CSVToolStripMenuItemName])
    End Function
    Public Shared Function [CSVToolStripMenuItemText]() As String
        Return NameOf([CSVToolStripMenuItemText])
    End Function
    Public Shared Function [ctu]() As String
        Return NameOf([ctu])
    End Function
    Public Shared Function [CurrencyType]() As String
        Return NameOf([CurrencyType])
    End Function
    Public Shared Function [CurrentRunDateTimeText]() As String
        Return NameOf([CurrentRunDateTimeText])
    End Function
    Public Shared Function [CurrentUserAccount]() As String
        Return NameOf([CurrentUserAccount])
    End Function
    Public Shared Function [CurrentUserText]() As String
        Return NameOf([CurrentUserText])
    End Function
    Public Shared Function [CurrentValueOption]() As String
        Return NameOf([CurrentValueOption])
    End Function
    Public Shared Function [cus]() As String
        Return NameOf([cus])
    End Function
    Public Shared Function [cvm]() As String
        Return NameOf([cvm])
    End Function
    Public Shared Function [cvn]() As String
        Return NameOf([cvn])
    End Function
    Public Shared Function [cwb]() As String
        Return NameOf([cwb])
    End Function
    Public Shared Function [cwi]() As String
        Return NameOf([cwi])
    End Function
    Public Shared Function [cwj]() As String
        Return NameOf([cwj])
    End Function
    Public Shared Function [cxj]() As String
        Return NameOf([cxj])
    End Function
    Public Shared Function [cyv]() As String
        Return NameOf([cyv])
    End Function
    Public Shared Function [cyw]() As String
        Return NameOf([cyw])
    End Function
    Public Shared Function [DatabaseCategory]() As String
        Return NameOf([DatabaseCategory])
    End Function
    Public Shared Function [DataRowsFailed]() As String
        Return NameOf([DataRowsFailed])
    End Function
    Public Shared Function [DataRowsSource]() As String
        Return NameOf([DataRowsSource])
    End Function
    Public Shared Function [DateColumn]() As String
        Return NameOf([DateColumn])
    End Function
    Public Shared Function [DateCurrentOption]() As String
        Return NameOf([DateCurrentOption])
    End Function
    Public Shared Function [DateDoNotChangeOption]() As String
        Return NameOf([DateDoNotChangeOption])
    End Function
    Public Shared Function [DateFormat1]() As String
        Return NameOf([DateFormat1])
    End Function
    Public Shared Function [DateFormat10]() As String
        Return NameOf([DateFormat10])
    End Function
    Public Shared Function [DateFormat11]() As String
        Return NameOf([DateFormat11])
    End Function
    Public Shared Function [DateFormat12]() As String
        Return NameOf([DateFormat12])
    End Function
    Public Shared Function [DateFormat13]() As String
        Return NameOf([DateFormat13])
    End Function
    Public Shared Function [DateFormat14]() As String
        Return NameOf([DateFormat14])
    End Function
    Public Shared Function [DateFormat15]() As String
        Return NameOf([DateFormat15])
    End Function
    Public Shared Function [DateFormat16]() As String
        Return NameOf([DateFormat16])
    End Function
    Public Shared Function [DateFormat17]() As String
        Return NameOf([DateFormat17])
    End Function
    Public Shared Function [DateFormat18]() As String
        Return NameOf([DateFormat18])
    End Function
    Public Shared Function [DateFormat19]() As String
        Return NameOf([DateFormat19])
    End Function
    Public Shared Function [DateFormat2]() As String
        Return NameOf([DateFormat2])
    End Function
    Public Shared Function [DateFormat20]() As String
        Return NameOf([DateFormat20])
    End Function
    Public Shared Function [DateFormat21]() As String
        Return NameOf([DateFormat21])
    End Function
    Public Shared Function [DateFormat22]() As String
        Return NameOf([DateFormat22])
    End Function
    Public Shared Function [DateFormat23]() As String
        Return NameOf([DateFormat23])
    End Function
    Public Shared Function [DateFormat3]() As String
        Return NameOf([DateFormat3])
    End Function
    Public Shared Function [DateFormat4]() As String
        Return NameOf([DateFormat4])
    End Function
    Public Shared Function [DateFormat5]() As String
        Return NameOf([DateFormat5])
    End Function
    Public Shared Function [DateFormat6]() As String
        Return NameOf([DateFormat6])
    End Function
    Public Shared Function [DateFormat7]() As String
        Return NameOf([DateFormat7])
    End Function
    Public Shared Function [DateFormat8]() As String
        Return NameOf([DateFormat8])
    End Function
    Public Shared Function [DateFormat9]() As String
        Return NameOf([DateFormat9])
    End Function
    Public Shared Function [DateFormatProcessName]() As String
        Return NameOf([DateFormatProcessName])
    End Function
    Public Shared Function [DateHeader]() As String
        Return NameOf([DateHeader])
    End Function
    Public Shared Function [DateRangeRulePrefix]() As String
        Return NameOf([DateRangeRulePrefix])
    End Function
    Public Shared Function [DateSpecifyOption]() As String
        Return NameOf([DateSpecifyOption])
    End Function
    Public Shared Function [DateTimeFieldType]() As String
        Return NameOf([DateTimeFieldType])
    End Function
    Public Shared Function [DateTimeFormatLabelName]() As String
        Return NameOf([DateTimeFormatLabelName])
    End Function
    Public Shared Function [DateTimeFormatText]() As String
        Return NameOf([DateTimeFormatText])
    End Function
    Public Shared Function [DateTimePanelName]() As String
        Return NameOf([DateTimePanelName])
    End Function
    Public Shared Function [DateTimeSeparator]() As String
        Return NameOf([DateTimeSeparator])
    End Function
    Public Shared Function [DateTimeType]() As String
        Return NameOf([DateTimeType])
    End Function
    Public Shared Function [DateValueClose]() As String
        Return NameOf([DateValueClose])
    End Function
    Public Shared Function [DateValueOpen]() As String
        Return NameOf([DateValueOpen])
    End Function
    Public Shared Function [DaysFromNow]() As String
        Return NameOf([DaysFromNow])
    End Function
    Public Shared Function [DefaultContentTypeMarker]() As String
        Return NameOf([DefaultContentTypeMarker])
    End Function
    Public Shared Function [DefaultDisplayColumn]() As String
        Return NameOf([DefaultDisplayColumn])
    End Function
    Public Shared Function [DefaultExistStatus]() As String
        Return NameOf([DefaultExistStatus])
    End Function
    Public Shared Function [DefaultFontName]() As String
        Return NameOf([DefaultFontName])
    End Function
    Public Shared Function [DefaultPagedSheetName]() As String
        Return NameOf([DefaultPagedSheetName])
    End Function
    Public Shared Function [DefaultSheetName]() As String
        Return NameOf([DefaultSheetName])
    End Function
    Public Shared Function [DefaultSortColumn]() As String
        Return NameOf([DefaultSortColumn])
    End Function
    Public Shared Function [DefineConditionText]() As String
        Return NameOf([DefineConditionText])
    End Function
    Public Shared Function [DefinedValueOption]() As String
        Return NameOf([DefinedValueOption])
    End Function
    Public Shared Function [DeleteDetails]() As String
        Return NameOf([DeleteDetails])
    End Function
    Public Shared Function [DeleteDetailsContinued]() As String
        Return NameOf([DeleteDetailsContinued])
    End Function
    Public Shared Function [DeleteDetailsNote]() As String
        Return NameOf([DeleteDetailsNote])
    End Function
    Public Shared Function [DeleteFilterError]() As String
        Return NameOf([DeleteFilterError])
    End Function
    Public Shared Function [DeleteSummary]() As String
        Return NameOf([DeleteSummary])
    End Function
    Public Shared Function [DescriptionLabelName]() As String
        Return NameOf([DescriptionLabelName])
    End Function
    Public Shared Function [DescriptionLabelTextKey]() As String
        Return NameOf([DescriptionLabelTextKey])
    End Function
    Public Shared Function [Details]() As String
        Return NameOf([Details])
    End Function
    Public Shared Function [DetailsBanner]() As String
        Return NameOf([DetailsBanner])
    End Function
    Public Shared Function [DetailsColumn]() As String
        Return NameOf([DetailsColumn])
    End Function
    Public Shared Function [DetailsOverview]() As String
        Return NameOf([DetailsOverview])
    End Function
    Public Shared Function [DetailsParameter]() As String
        Return NameOf([DetailsParameter])
    End Function
    Public Shared Function [dfw]() As String
        Return NameOf([dfw])
    End Function
    Public Shared Function [dfy]() As String
        Return NameOf([dfy])
    End Function
    Public Shared Function [dfz]() As String
        Return NameOf([dfz])
    End Function
    Public Shared Function [dhy]() As String
        Return NameOf([dhy])
    End Function
    Public Shared Function [DialogCaption]() As String
        Return NameOf([DialogCaption])
    End Function
    Public Shared Function [dij]() As String
        Return NameOf([dij])
    End Function
    Public Shared Function [dik]() As String
        Return NameOf([dik])
    End Function
    Public Shared Function [dil]() As String
        Return NameOf([dil])
    End Function
    Public Shared Function [diz]() As String
        Return NameOf([diz])
    End Function
    Public Shared Function [djk]() As String
        Return NameOf([djk])
    End Function
    Public Shared Function [dlz]() As String
        Return NameOf([dlz])
    End Function
    Public Shared Function [DoesMetadataFileExist]() As String
        Return NameOf([DoesMetadataFileExist])
    End Function
    Public Shared Function [DoesNotHaveAnyValue]() As String
        Return NameOf([DoesNotHaveAnyValue])
    End Function
    Public Shared Function [DomainDataFolder]() As String
        Return NameOf([DomainDataFolder])
    End Function
    Public Shared Function [DomainPanelName]() As String
        Return NameOf([DomainPanelName])
    End Function
    Public Shared Function [DomainSeparator]() As String
        Return NameOf([DomainSeparator])
    End Function
    Public Shared Function [DomainTemplateLabel]() As String
        Return NameOf([DomainTemplateLabel])
    End Function
    Public Shared Function [doy]() As String
        Return NameOf([doy])
    End Function
    Public Shared Function [doz]() As String
        Return NameOf([doz])
    End Function
    Public Shared Function [dpa]() As String
        Return NameOf([dpa])
    End Function
    Public Shared Function [dpb]() As String
        Return NameOf([dpb])
    End Function
    Public Shared Function [dpc]() As String
        Return NameOf([dpc])
    End Function
    Public Shared Function [dpd]() As String
        Return NameOf([dpd])
    End Function
    Public Shared Function [dpe]() As String
        Return NameOf([dpe])
    End Function
    Public Shared Function [dpf]() As String
        Return NameOf([dpf])
    End Function
    Public Shared Function [dpg]() As String
        Return NameOf([dpg])
    End Function
    Public Shared Function [dph]() As String
        Return NameOf([dph])
    End Function
    Public Shared Function [dpi]() As String
        Return NameOf([dpi])
    End Function
    Public Shared Function [dpj]() As String
        Return NameOf([dpj])
    End Function
    Public Shared Function [dpk]() As String
        Return NameOf([dpk])
    End Function
    Public Shared Function [dpl]() As String
        Return NameOf([dpl])
    End Function
    Public Shared Function [dpm]() As String
        Return NameOf([dpm])
    End Function
    Public Shared Function [dpn]() As String
        Return NameOf([dpn])
    End Function
    Public Shared Function [dpo]() As String
        Return NameOf([dpo])
    End Function
    Public Shared Function [dpp]() As String
        Return NameOf([dpp])
    End Function
    Public Shared Function [dpq]() As String
        Return NameOf([dpq])
    End Function
    Public Shared Function [dpr]() As String
        Return NameOf([dpr])
    End Function
    Public Shared Function [dps]() As String
        Return NameOf([dps])
    End Function
    Public Shared Function [dpt]() As String
        Return NameOf([dpt])
    End Function
    Public Shared Function [dpu]() As String
        Return NameOf([dpu])
    End Function
    Public Shared Function [dpv]() As String
        Return NameOf([dpv])
    End Function
    Public Shared Function [dpw]() As String
        Return NameOf([dpw])
    End Function
    Public Shared Function [dqb]() As String
        Return NameOf([dqb])
    End Function
    Public Shared Function [dqc]() As String
        Return NameOf([dqc])
    End Function
    Public Shared Function [dqd]() As String
        Return NameOf([dqd])
    End Function
    Public Shared Function [dqe]() As String
        Return NameOf([dqe])
    End Function
    Public Shared Function [dqf]() As String
        Return NameOf([dqf])
    End Function
    Public Shared Function [dqg]() As String
        Return NameOf([dqg])
    End Function
    Public Shared Function [dqh]() As String
        Return NameOf([dqh])
    End Function
    Public Shared Function [dqi]() As String
        Return NameOf([dqi])
    End Function
    Public Shared Function [dqj]() As String
        Return NameOf([dqj])
    End Function
    Public Shared Function [dqk]() As String
        Return NameOf([dqk])
    End Function
    Public Shared Function [dql]() As String
        Return NameOf([dql])
    End Function
    Public Shared Function [dqm]() As String
        Return NameOf([dqm])
    End Function
    Public Shared Function [dqn]() As String
        Return NameOf([dqn])
    End Function
    Public Shared Function [dqo]() As String
        Return NameOf([dqo])
    End Function
    Public Shared Function [dqp]() As String
        Return NameOf([dqp])
    End Function
    Public Shared Function [dqq]() As String
        Return NameOf([dqq])
    End Function
    Public Shared Function [dqr]() As String
        Return NameOf([dqr])
    End Function
    Public Shared Function [DraftOption]() As String
        Return NameOf([DraftOption])
    End Function
    Public Shared Function [DropDownWidthError]() As String
        Return NameOf([DropDownWidthError])
    End Function
    Public Shared Function [drw]() As String
        Return NameOf([drw])
    End Function
    Public Shared Function [drx]() As String
        Return NameOf([drx])
    End Function
    Public Shared Function [dse]() As String
        Return NameOf([dse])
    End Function
    Public Shared Function [EditorField]() As String
        Return NameOf([EditorField])
    End Function
    Public Shared Function [EmptyParanthesis]() As String
        Return NameOf([EmptyParanthesis])
    End Function
    Public Shared Function [EmptyValue]() As String
        Return NameOf([EmptyValue])
    End Function
    Public Shared Function [End_]() As String
        Return NameOf([End_])
    End Function
    Public Shared Function [EndBold]() As String
        Return NameOf([EndBold])
    End Function
    Public Shared Function [EndLabelCell]() As String
        Return NameOf([EndLabelCell])
    End Function
    Public Shared Function [EndNote]() As String
        Return NameOf([EndNote])
    End Function
    Public Shared Function [EndParagraph]() As String
        Return NameOf([EndParagraph])
    End Function
    Public Shared Function [EndRow]() As String
        Return NameOf([EndRow])
    End Function
    Public Shared Function [EndsWithOperator]() As String
        Return NameOf([EndsWithOperator])
    End Function
    Public Shared Function [EndTable]() As String
        Return NameOf([EndTable])
    End Function
    Public Shared Function [EndValueCell]() As String
        Return NameOf([EndValueCell])
    End Function
    Public Shared Function [EnterSheetNamePrompt]() As String
        Return NameOf([EnterSheetNamePrompt])
    End Function
    Public Shared Function [Error2]() As String
        Return NameOf([Error2])
    End Function
    Public Shared Function [ErrorCaption]() As String
        Return NameOf([ErrorCaption])
    End Function
    Public Shared Function [ErrorExportTitle]() As String
        Return NameOf([ErrorExportTitle])
    End Function
    Public Shared Function [ErrorFilterString]() As String
        Return NameOf([ErrorFilterString])
    End Function
    Public Shared Function [ErrorItemsAlternatePath]() As String
        Return NameOf([ErrorItemsAlternatePath])
    End Function
    Public Shared Function [ErrorItemsPath]() As String
        Return NameOf([ErrorItemsPath])
    End Function
    Public Shared Function [ErrorLogCategoryName]() As String
        Return NameOf([ErrorLogCategoryName])
    End Function
    Public Shared Function [ErrorLogFile]() As String
        Return NameOf([ErrorLogFile])
    End Function
    Public Shared Function [ErrorLogModuleName]() As String
        Return NameOf([ErrorLogModuleName])
    End Function
    Public Shared Function [ErrorLogStatus]() As String
        Return NameOf([ErrorLogStatus])
    End Function
    Public Shared Function [ErrorMessage]() As String
        Return NameOf([ErrorMessage])
    End Function
    Public Shared Function [ErrorPrefix]() As String
        Return NameOf([ErrorPrefix])
    End Function
    Public Shared Function [ErrorSortSource]() As String
        Return NameOf([ErrorSortSource])
    End Function
    Public Shared Function [ErrorTitleColumn]() As String
        Return NameOf([ErrorTitleColumn])
    End Function
    Public Shared Function [ErrorTitleField]() As String
        Return NameOf([ErrorTitleField])
    End Function
    Public Shared Function [ErrorTitleHeader]() As String
        Return NameOf([ErrorTitleHeader])
    End Function
    Public Shared Function [ErrorTitleParameter]() As String
        Return NameOf([ErrorTitleParameter])
    End Function
    Public Shared Function [EscapedPipeSymbol]() As String
        Return NameOf([EscapedPipeSymbol])
    End Function
    Public Shared Function [ExampleLabelName]() As String
        Return NameOf([ExampleLabelName])
    End Function
    Public Shared Function [ExampleLabelText]() As String
        Return NameOf([ExampleLabelText])
    End Function
    Public Shared Function [ExcelFileExtension]() As String
        Return NameOf([ExcelFileExtension])
    End Function
    Public Shared Function [ExcelOpenXmlFileExtension]() As String
        Return NameOf([ExcelOpenXmlFileExtension])
    End Function
    Public Shared Function [ExcelSampleFileName]() As String
        Return NameOf([ExcelSampleFileName])
    End Function
    Public Shared Function [ExcelSampleResourceName]() As String
        Return NameOf([ExcelSampleResourceName])
    End Function
    Public Shared Function [ExcelToolStripMenuItemName]() As String
        Return NameOf([ExcelToolStripMenuItemName])
    End Function
    Public Shared Function [ExcelToolStripMenuItemText]() As String
        Return NameOf([ExcelToolStripMenuItemText])
    End Function
    Public Shared Function [Exception]() As String
        Return NameOf([Exception])
    End Function
    Public Shared Function [ExcludedColumn]() As String
        Return NameOf([ExcludedColumn])
    End Function
    Public Shared Function [ExcludedFieldName]() As String
        Return NameOf([ExcludedFieldName])
    End Function
    Public Shared Function [ExcludedFieldType]() As String
        Return NameOf([ExcludedFieldType])
    End Function
    Public Shared Function [ExcludedListColumn1]() As String
        Return NameOf([ExcludedListColumn1])
    End Function
    Public Shared Function [ExcludedListColumn2]() As String
        Return NameOf([ExcludedListColumn2])
    End Function
    Public Shared Function [ExecutionSettingsTitle]() As String
        Return NameOf([ExecutionSettingsTitle])
    End Function
    Public Shared Function [ExistingFileContentTypeLabel]() As String
        Return NameOf([ExistingFileContentTypeLabel])
    End Function
    Public Shared Function [ExistingFolderContentTypeLabel]() As String
        Return NameOf([ExistingFolderContentTypeLabel])
    End Function
    Public Shared Function [ExistingPermissionNote]() As String
        Return NameOf([ExistingPermissionNote])
    End Function
    Public Shared Function [ExistsHeader]() As String
        Return NameOf([ExistsHeader])
    End Function
    Public Shared Function [ExportErrorLogCategoryDescription]() As String
        Return NameOf([ExportErrorLogCategoryDescription])
    End Function
    Public Shared Function [ExportErrorLogCollectionName]() As String
        Return NameOf([ExportErrorLogCollectionName])
    End Function
    Public Shared Function [ExportIndexEqu]() As String
        Return NameOf([ExportIndexEqu])
    End Function
    Public Shared Function [ExportingStatus]() As String
        Return NameOf([ExportingStatus])
    End Function
    Public Shared Function [ExportReqs]() As String
        Return NameOf([ExportReqs])
    End Function
    Public Shared Function [ExtractMetadataMessage]() As String
        Return NameOf([ExtractMetadataMessage])
    End Function
    Public Shared Function [ExtractProcessName]() As String
        Return NameOf([ExtractProcessName])
    End Function
    Public Shared Function [ExtractStatusMessage]() As String
        Return NameOf([ExtractStatusMessage])
    End Function
    Public Shared Function [FailureRemark]() As String
        Return NameOf([FailureRemark])
    End Function
    Public Shared Function [FalseText]() As String
        Return NameOf([FalseText])
    End Function
    Public Shared Function [FieldDialogErrorPrefix]() As String
        Return NameOf([FieldDialogErrorPrefix])
    End Function
    Public Shared Function [FieldDialogFailed]() As String
        Return NameOf([FieldDialogFailed])
    End Function
    Public Shared Function [FieldLoadErrorPattern]() As String
        Return NameOf([FieldLoadErrorPattern])
    End Function
    Public Shared Function [FieldMappingModule]() As String
        Return NameOf([FieldMappingModule])
    End Function
    Public Shared Function [FieldSelectionFailed]() As String
        Return NameOf([FieldSelectionFailed])
    End Function
    Public Shared Function [FieldSuffix]() As String
        Return NameOf([FieldSuffix])
    End Function
    Public Shared Function [FieldSuffixSeparator]() As String
        Return NameOf([FieldSuffixSeparator])
    End Function
    Public Shared Function [FieldValidationError]() As String
        Return NameOf([FieldValidationError])
    End Function
    Public Shared Function [FifthSettingColumn]() As String
        Return NameOf([FifthSettingColumn])
    End Function
    Public Shared Function [FifthSettingLabel]() As String
        Return NameOf([FifthSettingLabel])
    End Function
    Public Shared Function [FileApprovalColumnLabel]() As String
        Return NameOf([FileApprovalColumnLabel])
    End Function
    Public Shared Function [FileApprovalStatusLabel]() As String
        Return NameOf([FileApprovalStatusLabel])
    End Function
    Public Shared Function [FileApproverCommentColumnLabel]() As String
        Return NameOf([FileApproverCommentColumnLabel])
    End Function
    Public Shared Function [FileApproverCommentDefaultLabel]() As String
        Return NameOf([FileApproverCommentDefaultLabel])
    End Function
    Public Shared Function [FileApproverCommentLabel]() As String
        Return NameOf([FileApproverCommentLabel])
    End Function
    Public Shared Function [FileContentTypeColumn]() As String
        Return NameOf([FileContentTypeColumn])
    End Function
    Public Shared Function [FileContentTypeLabel]() As String
        Return NameOf([FileContentTypeLabel])
    End Function
    Public Shared Function [FileExtension]() As String
        Return NameOf([FileExtension])
    End Function
    Public Shared Function [FileHeaderName]() As String
        Return NameOf([FileHeaderName])
    End Function
    Public Shared Function [FileLocationColumn]() As String
        Return NameOf([FileLocationColumn])
    End Function
    Public Shared Function [FileLocationMacroKey]() As String
        Return NameOf([FileLocationMacroKey])
    End Function
    Public Shared Function [FileMetadataColumnsLabel]() As String
        Return NameOf([FileMetadataColumnsLabel])
    End Function
    Public Shared Function [FileMetadataTitle]() As String
        Return NameOf([FileMetadataTitle])
    End Function
    Public Shared Function [FileModifiedDateValuePanelName]() As String
        Return NameOf([FileModifiedDateValuePanelName])
    End Function
    Public Shared Function [FileNameColumn]() As String
        Return NameOf([FileNameColumn])
    End Function
    Public Shared Function [FileNamePanelName]() As String
        Return NameOf([FileNamePanelName])
    End Function
    Public Shared Function [FileNameRequiredMessage]() As String
        Return NameOf([FileNameRequiredMessage])
    End Function
    Public Shared Function [FileNotFoundFormat]() As String
        Return NameOf([FileNotFoundFormat])
    End Function
    Public Shared Function [FileNotFoundPrefix]() As String
        Return NameOf([FileNotFoundPrefix])
    End Function
    Public Shared Function [FileNotFoundSuffix]() As String
        Return NameOf([FileNotFoundSuffix])
    End Function
    Public Shared Function [FileNotFoundTitle]() As String
        Return NameOf([FileNotFoundTitle])
    End Function
    Public Shared Function [FilePanelName]() As String
        Return NameOf([FilePanelName])
    End Function
    Public Shared Function [Files]() As String
        Return NameOf([Files])
    End Function
    Public Shared Function [FileSaveError]() As String
        Return NameOf([FileSaveError])
    End Function
    Public Shared Function [FileSectionLabel]() As String
        Return NameOf([FileSectionLabel])
    End Function
    Public Shared Function [FilesFilter]() As String
        Return NameOf([FilesFilter])
    End Function
    Public Shared Function [FileSizeField]() As String
        Return NameOf([FileSizeField])
    End Function
    Public Shared Function [FileSizeMBLabel]() As String
        Return NameOf([FileSizeMBLabel])
    End Function
    Public Shared Function [FilesOverview]() As String
        Return NameOf([FilesOverview])
    End Function
    Public Shared Function [FilesOverviewBanner]() As String
        Return NameOf([FilesOverviewBanner])
    End Function
    Public Shared Function [FileSystemAttributeText]() As String
        Return NameOf([FileSystemAttributeText])
    End Function
    Public Shared Function [FilingDateTimeField]() As String
        Return NameOf([FilingDateTimeField])
    End Function
    Public Shared Function [FillColumnError]() As String
        Return NameOf([FillColumnError])
    End Function
    Public Shared Function [FillRulesError]() As String
        Return NameOf([FillRulesError])
    End Function
    Public Shared Function [FillSheetNameError]() As String
        Return NameOf([FillSheetNameError])
    End Function
    Public Shared Function [FillSheetNameModule]() As String
        Return NameOf([FillSheetNameModule])
    End Function
    Public Shared Function [FilterEntriesError]() As String
        Return NameOf([FilterEntriesError])
    End Function
    Public Shared Function [FilterOptionNote]() As String
        Return NameOf([FilterOptionNote])
    End Function
    Public Shared Function [FilterSeparator]() As String
        Return NameOf([FilterSeparator])
    End Function
    Public Shared Function [FirstSettingColumn]() As String
        Return NameOf([FirstSettingColumn])
    End Function
    Public Shared Function [FirstSettingLabel]() As String
        Return NameOf([FirstSettingLabel])
    End Function
    Public Shared Function [FolderApprovalColumnLabel]() As String
        Return NameOf([FolderApprovalColumnLabel])
    End Function
    Public Shared Function [FolderApprovalStatusLabel]() As String
        Return NameOf([FolderApprovalStatusLabel])
    End Function
    Public Shared Function [FolderApproverCommentColumnLabel]() As String
        Return NameOf([FolderApproverCommentColumnLabel])
    End Function
    Public Shared Function [FolderApproverCommentDefaultLabel]() As String
        Return NameOf([FolderApproverCommentDefaultLabel])
    End Function
    Public Shared Function [FolderApproverCommentLabel]() As String
        Return NameOf([FolderApproverCommentLabel])
    End Function
    Public Shared Function [FolderContentTypeColumn]() As String
        Return NameOf([FolderContentTypeColumn])
    End Function
    Public Shared Function [FolderContentTypeLabel]() As String
        Return NameOf([FolderContentTypeLabel])
    End Function
    Public Shared Function [FolderMetadataColumnsLabel]() As String
        Return NameOf([FolderMetadataColumnsLabel])
    End Function
    Public Shared Function [FolderMetadataPrefix]() As String
        Return NameOf([FolderMetadataPrefix])
    End Function
    Public Shared Function [FolderMetadataTitle]() As String
        Return NameOf([FolderMetadataTitle])
    End Function
    Public Shared Function [FolderNameColumn]() As String
        Return NameOf([FolderNameColumn])
    End Function
    Public Shared Function [FolderSectionLabel]() As String
        Return NameOf([FolderSectionLabel])
    End Function
    Public Shared Function [FolderSettingsTitle]() As String
        Return NameOf([FolderSettingsTitle])
    End Function
    Public Shared Function [FontName]() As String
        Return NameOf([FontName])
    End Function
    Public Shared Function [ForeColor_]() As String
        Return NameOf([ForeColor_])
    End Function
    Public Shared Function [FormFontName]() As String
        Return NameOf([FormFontName])
    End Function
    Public Shared Function [FormName]() As String
        Return NameOf([FormName])
    End Function
    Public Shared Function [FormulaMappingType]() As String
        Return NameOf([FormulaMappingType])
    End Function
    Public Shared Function [FourthSettingColumn]() As String
        Return NameOf([FourthSettingColumn])
    End Function
    Public Shared Function [FourthSettingLabel]() As String
        Return NameOf([FourthSettingLabel])
    End Function
    Public Shared Function [Front_SplashHeader]() As String
        Return NameOf([Front_SplashHeader])
    End Function
    Public Shared Function [GetDestinationSiteUrlFunctionName]() As String
        Return NameOf([GetDestinationSiteUrlFunctionName])
    End Function
    Public Shared Function [Group1ContainPrefix]() As String
        Return NameOf([Group1ContainPrefix])
    End Function
    Public Shared Function [Group1Header]() As String
        Return NameOf([Group1Header])
    End Function
    Public Shared Function [Group1Name]() As String
        Return NameOf([Group1Name])
    End Function
    Public Shared Function [Group2ContainPrefix]() As String
        Return NameOf([Group2ContainPrefix])
    End Function
    Public Shared Function [Group2Header]() As String
        Return NameOf([Group2Header])
    End Function
    Public Shared Function [Group2Name]() As String
        Return NameOf([Group2Name])
    End Function
    Public Shared Function [GroupBox1Name]() As String
        Return NameOf([GroupBox1Name])
    End Function
    Public Shared Function [GroupBox2Name]() As String
        Return NameOf([GroupBox2Name])
    End Function
    Public Shared Function [HasAnyValue]() As String
        Return NameOf([HasAnyValue])
    End Function
    Public Shared Function [HeaderAlternateValueCell]() As String
        Return NameOf([HeaderAlternateValueCell])
    End Function
    Public Shared Function [HeaderColumnCell]() As String
        Return NameOf([HeaderColumnCell])
    End Function
    Public Shared Function [HeaderOptionCell]() As String
        Return NameOf([HeaderOptionCell])
    End Function
    Public Shared Function [HeaderRowName]() As String
        Return NameOf([HeaderRowName])
    End Function
    Public Shared Function [HeaderValueCell]() As String
        Return NameOf([HeaderValueCell])
    End Function
    Public Shared Function [HiddenSheetButtonName]() As String
        Return NameOf([HiddenSheetButtonName])
    End Function
    Public Shared Function [HiddenSheetPrompt]() As String
        Return NameOf([HiddenSheetPrompt])
    End Function
    Public Shared Function [HiddenSheetTitle]() As String
        Return NameOf([HiddenSheetTitle])
    End Function
    Public Shared Function [HorizontalLine]() As String
        Return NameOf([HorizontalLine])
    End Function
    Public Shared Function [HtmlFooter]() As String
        Return NameOf([HtmlFooter])
    End Function
    Public Shared Function [HtmlHeaderPart1]() As String
        Return NameOf([HtmlHeaderPart1])
    End Function
    Public Shared Function [HtmlHeaderPart10]() As String
        Return NameOf([HtmlHeaderPart10])
    End Function
    Public Shared Function [HtmlHeaderPart11]() As String
        Return NameOf([HtmlHeaderPart11])
    End Function
    Public Shared Function [HtmlHeaderPart12]() As String
        Return NameOf([HtmlHeaderPart12])
    End Function
    Public Shared Function [HtmlHeaderPart13]() As String
        Return NameOf([HtmlHeaderPart13])
    End Function
    Public Shared Function [HtmlHeaderPart14]() As String
        Return NameOf([HtmlHeaderPart14])
    End Function
    Public Shared Function [HtmlHeaderPart2]() As String
        Return NameOf([HtmlHeaderPart2])
    End Function
    Public Shared Function [HtmlHeaderPart3]() As String
        Return NameOf([HtmlHeaderPart3])
    End Function
    Public Shared Function [HtmlHeaderPart4]() As String
        Return NameOf([HtmlHeaderPart4])
    End Function
    Public Shared Function [HtmlHeaderPart5]() As String
        Return NameOf([HtmlHeaderPart5])
    End Function
    Public Shared Function [HtmlHeaderPart6]() As String
        Return NameOf([HtmlHeaderPart6])
    End Function
    Public Shared Function [HtmlHeaderPart7]() As String
        Return NameOf([HtmlHeaderPart7])
    End Function
    Public Shared Function [HtmlHeaderPart8]() As String
        Return NameOf([HtmlHeaderPart8])
    End Function
    Public Shared Function [HtmlHeaderPart9]() As String
        Return NameOf([HtmlHeaderPart9])
    End Function
    Public Shared Function [HtmlOpenSquareBracket]() As String
        Return NameOf([HtmlOpenSquareBracket])
    End Function
    Public Shared Function [HTName]() As String
        Return NameOf([HTName])
    End Function
    Public Shared Function [IconColumn]() As String
        Return NameOf([IconColumn])
    End Function
    Public Shared Function [IconHeader]() As String
        Return NameOf([IconHeader])
    End Function
    Public Shared Function [IdColumn]() As String
        Return NameOf([IdColumn])
    End Function
    Public Shared Function [IdParameter]() As String
        Return NameOf([IdParameter])
    End Function
    Public Shared Function [IfRuleSatisfiedLabel]() As String
        Return NameOf([IfRuleSatisfiedLabel])
    End Function
    Public Shared Function [IgnorableExceptionLoggingCategory]() As String
        Return NameOf([IgnorableExceptionLoggingCategory])
    End Function
    Public Shared Function [IgnorableExceptionLoggingItem]() As String
        Return NameOf([IgnorableExceptionLoggingItem])
    End Function
    Public Shared Function [IgnoredColumnName]() As String
        Return NameOf([IgnoredColumnName])
    End Function
    Public Shared Function [ImageKey_MaximizeImage]() As String
        Return NameOf([ImageKey_MaximizeImage])
    End Function
    Public Shared Function [ImageKey_RefreshImage]() As String
        Return NameOf([ImageKey_RefreshImage])
    End Function
    Public Shared Function [ImageList]() As String
        Return NameOf([ImageList])
    End Function
    Public Shared Function [ImportDateSettingsTitle]() As String
        Return NameOf([ImportDateSettingsTitle])
    End Function
    Public Shared Function [ImportUserSettingsTitle]() As String
        Return NameOf([ImportUserSettingsTitle])
    End Function
    Public Shared Function [IndexSeparator]() As String
        Return NameOf([IndexSeparator])
    End Function
    Public Shared Function [InfoColumn]() As String
        Return NameOf([InfoColumn])
    End Function
    Public Shared Function [InfoPath]() As String
        Return NameOf([InfoPath])
    End Function
    Public Shared Function [InitializeFieldFailed]() As String
        Return NameOf([InitializeFieldFailed])
    End Function
    Public Shared Function [InsertPrefix]() As String
        Return NameOf([InsertPrefix])
    End Function
    Public Shared Function [IntegerFieldType]() As String
        Return NameOf([IntegerFieldType])
    End Function
    Public Shared Function [InternalDateFormat]() As String
        Return NameOf([InternalDateFormat])
    End Function
    Public Shared Function [InvalidUserNameMessage]() As String
        Return NameOf([InvalidUserNameMessage])
    End Function
    Public Shared Function [IsEqualTo]() As String
        Return NameOf([IsEqualTo])
    End Function
    Public Shared Function [IsGreaterThan]() As String
        Return NameOf([IsGreaterThan])
    End Function
    Public Shared Function [IsGreaterThanOrEqualTo]() As String
        Return NameOf([IsGreaterThanOrEqualTo])
    End Function
    Public Shared Function [IsLessThan]() As String
        Return NameOf([IsLessThan])
    End Function
    Public Shared Function [IsLessThanOrEqualTo]() As String
        Return NameOf([IsLessThanOrEqualTo])
    End Function
    Public Shared Function [IsNotEqualTo]() As String
        Return NameOf([IsNotEqualTo])
    End Function
    Public Shared Function [ItemActionLabel]() As String
        Return NameOf([ItemActionLabel])
    End Function
    Public Shared Function [ItemColumn]() As String
        Return NameOf([ItemColumn])
    End Function
    Public Shared Function [ItemMetadataPrefix]() As String
        Return NameOf([ItemMetadataPrefix])
    End Function
    Public Shared Function [JobDetails]() As String
        Return NameOf([JobDetails])
    End Function
    Public Shared Function [JobID]() As String
        Return NameOf([JobID])
    End Function
    Public Shared Function [JobSection]() As String
        Return NameOf([JobSection])
    End Function
    Public Shared Function [KeepExistingContentTypeText]() As String
        Return NameOf([KeepExistingContentTypeText])
    End Function
    Public Shared Function [KeepVersionAction]() As String
        Return NameOf([KeepVersionAction])
    End Function
    Public Shared Function [Label10Name]() As String
        Return NameOf([Label10Name])
    End Function
    Public Shared Function [Label11Name]() As String
        Return NameOf([Label11Name])
    End Function
    Public Shared Function [Label1Name]() As String
        Return NameOf([Label1Name])
    End Function
    Public Shared Function [Label1Text]() As String
        Return NameOf([Label1Text])
    End Function
    Public Shared Function [Label2Name]() As String
        Return NameOf([Label2Name])
    End Function
    Public Shared Function [Label2Text]() As String
        Return NameOf([Label2Text])
    End Function
    Public Shared Function [Label3Name]() As String
        Return NameOf([Label3Name])
    End Function
    Public Shared Function [Label3Text]() As String
        Return NameOf([Label3Text])
    End Function
    Public Shared Function [Label4Name]() As String
        Return NameOf([Label4Name])
    End Function
    Public Shared Function [Label5Name]() As String
        Return NameOf([Label5Name])
    End Function
    Public Shared Function [Label5Text]() As String
        Return NameOf([Label5Text])
    End Function
    Public Shared Function [Label6Name]() As String
        Return NameOf([Label6Name])
    End Function
    Public Shared Function [Label6Text]() As String
        Return NameOf([Label6Text])
    End Function
    Public Shared Function [Label7Name]() As String
        Return NameOf([Label7Name])
    End Function
    Public Shared Function [Label7Text]() As String
        Return NameOf([Label7Text])
    End Function
    Public Shared Function [Label8Name]() As String
        Return NameOf([Label8Name])
    End Function
    Public Shared Function [Label8Text]() As String
        Return NameOf([Label8Text])
    End Function
    Public Shared Function [Label9Name]() As String
        Return NameOf([Label9Name])
    End Function
    Public Shared Function [Label9Text]() As String
        Return NameOf([Label9Text])
    End Function
    Public Shared Function [LastModifiedOfParentFolderText]() As String
        Return NameOf([LastModifiedOfParentFolderText])
    End Function
    Public Shared Function [LastSettingColumn]() As String
        Return NameOf([LastSettingColumn])
    End Function
    Public Shared Function [LastSettingLabel]() As String
        Return NameOf([LastSettingLabel])
    End Function
    Public Shared Function [LBColumnsName]() As String
        Return NameOf([LBColumnsName])
    End Function
    Public Shared Function [LblCountsName]() As String
        Return NameOf([LblCountsName])
    End Function
    Public Shared Function [LblCountsText]() As String
        Return NameOf([LblCountsText])
    End Function
    Public Shared Function [LblFileNameName]() As String
        Return NameOf([LblFileNameName])
    End Function
    Public Shared Function [LblFileNameText]() As String
        Return NameOf([LblFileNameText])
    End Function
    Public Shared Function [LblMetadataName]() As String
        Return NameOf([LblMetadataName])
    End Function
    Public Shared Function [LblMetadataText]() As String
        Return NameOf([LblMetadataText])
    End Function
    Public Shared Function [LblSheetNameName]() As String
        Return NameOf([LblSheetNameName])
    End Function
    Public Shared Function [LblSheetNameText]() As String
        Return NameOf([LblSheetNameText])
    End Function
    Public Shared Function [LegacyEditorField]() As String
        Return NameOf([LegacyEditorField])
    End Function
    Public Shared Function [LibColName]() As String
        Return NameOf([LibColName])
    End Function
    Public Shared Function [LibColumnNameLibColumnType]() As String
        Return NameOf([LibColumnNameLibColumnType])
    End Function
    Public Shared Function [LibraryBannerTitle]() As String
        Return NameOf([LibraryBannerTitle])
    End Function
    Public Shared Function [LibraryCountQuery]() As String
        Return NameOf([LibraryCountQuery])
    End Function
    Public Shared Function [LibraryCountSuffix]() As String
        Return NameOf([LibraryCountSuffix])
    End Function
    Public Shared Function [LibraryFilter]() As String
        Return NameOf([LibraryFilter])
    End Function
    Public Shared Function [LibraryFilterCaption]() As String
        Return NameOf([LibraryFilterCaption])
    End Function
    Public Shared Function [LibraryImportLabel]() As String
        Return NameOf([LibraryImportLabel])
    End Function
    Public Shared Function [LibraryListKey]() As String
        Return NameOf([LibraryListKey])
    End Function
    Public Shared Function [LibraryListName]() As String
        Return NameOf([LibraryListName])
    End Function
    Public Shared Function [LibrarySettingsFileName]() As String
        Return NameOf([LibrarySettingsFileName])
    End Function
    Public Shared Function [LibraryTitleFilter]() As String
        Return NameOf([LibraryTitleFilter])
    End Function
    Public Shared Function [LikeOperator]() As String
        Return NameOf([LikeOperator])
    End Function
    Public Shared Function [ListBelongsToSite]() As String
        Return NameOf([ListBelongsToSite])
    End Function
    Public Shared Function [ListBelongsToWeb]() As String
        Return NameOf([ListBelongsToWeb])
    End Function
    Public Shared Function [ListImportLabel]() As String
        Return NameOf([ListImportLabel])
    End Function
    Public Shared Function [ListSection]() As String
        Return NameOf([ListSection])
    End Function
    Public Shared Function [ListSection2]() As String
        Return NameOf([ListSection2])
    End Function
    Public Shared Function [ListTitleFilter]() As String
        Return NameOf([ListTitleFilter])
    End Function
    Public Shared Function [LoadAdditionalMetadataFunctionName]() As String
        Return NameOf([LoadAdditionalMetadataFunctionName])
    End Function
    Public Shared Function [LoadContentApprovalFunctionName]() As String
        Return NameOf([LoadContentApprovalFunctionName])
    End Function
    Public Shared Function [LoadContentFunctionName]() As String
        Return NameOf([LoadContentFunctionName])
    End Function
    Public Shared Function [LoadContentTypeColumnsFunctionName]() As String
        Return NameOf([LoadContentTypeColumnsFunctionName])
    End Function
    Public Shared Function [LoadContentTypesFunctionName]() As String
        Return NameOf([LoadContentTypesFunctionName])
    End Function
    Public Shared Function [LoadDeleteRuleFunctionName]() As String
        Return NameOf([LoadDeleteRuleFunctionName])
    End Function
    Public Shared Function [LoadErrorMessage]() As String
        Return NameOf([LoadErrorMessage])
    End Function
    Public Shared Function [LoadEvent]() As String
        Return NameOf([LoadEvent])
    End Function
    Public Shared Function [LoadFolderSettingsFunctionName]() As String
        Return NameOf([LoadFolderSettingsFunctionName])
    End Function
    Public Shared Function [LoadImportDateFunctionName]() As String
        Return NameOf([LoadImportDateFunctionName])
    End Function
    Public Shared Function [LoadImportUserFunctionName]() As String
        Return NameOf([LoadImportUserFunctionName])
    End Function
    Public Shared Function [LoadingConsoleLog]() As String
        Return NameOf([LoadingConsoleLog])
    End Function
    Public Shared Function [LoadingRulesStatus]() As String
        Return NameOf([LoadingRulesStatus])
    End Function
    Public Shared Function [LoadingTermsStatus]() As String
        Return NameOf([LoadingTermsStatus])
    End Function
    Public Shared Function [LoadItemActionFunctionName]() As String
        Return NameOf([LoadItemActionFunctionName])
    End Function
    Public Shared Function [LoadMappingSettingsFunctionName]() As String
        Return NameOf([LoadMappingSettingsFunctionName])
    End Function
    Public Shared Function [LoadMetadataSettingsFunctionName]() As String
        Return NameOf([LoadMetadataSettingsFunctionName])
    End Function
    Public Shared Function [LoadMethodName]() As String
        Return NameOf([LoadMethodName])
    End Function
    Public Shared Function [LoadObjectsFunctionName]() As String
        Return NameOf([LoadObjectsFunctionName])
    End Function
    Public Shared Function [LoadProcessResultSource]() As String
        Return NameOf([LoadProcessResultSource])
    End Function
    Public Shared Function [LoadRulesProcessName]() As String
        Return NameOf([LoadRulesProcessName])
    End Function
    Public Shared Function [LoadSiteColumnsFunctionName]() As String
        Return NameOf([LoadSiteColumnsFunctionName])
    End Function
    Public Shared Function [LoadSiteSettingsFunctionName]() As String
        Return NameOf([LoadSiteSettingsFunctionName])
    End Function
    Public Shared Function [LoadStatus]() As String
        Return NameOf([LoadStatus])
    End Function
    Public Shared Function [LoadTaskRelatedSettingsFunctionName]() As String
        Return NameOf([LoadTaskRelatedSettingsFunctionName])
    End Function
    Public Shared Function [LoadUpdateRuleFunctionName]() As String
        Return NameOf([LoadUpdateRuleFunctionName])
    End Function
    Public Shared Function [LoadVersionSettingsFunctionName]() As String
        Return NameOf([LoadVersionSettingsFunctionName])
    End Function
    Public Shared Function [LocationColumn]() As String
        Return NameOf([LocationColumn])
    End Function
    Public Shared Function [LocationField]() As String
        Return NameOf([LocationField])
    End Function
    Public Shared Function [LogBrowseMethod]() As String
        Return NameOf([LogBrowseMethod])
    End Function
    Public Shared Function [LogBrowseModule]() As String
        Return NameOf([LogBrowseModule])
    End Function
    Public Shared Function [LogCategory]() As String
        Return NameOf([LogCategory])
    End Function
    Public Shared Function [LogCountQuery]() As String
        Return NameOf([LogCountQuery])
    End Function
    Public Shared Function [LogErrorLevel]() As String
        Return NameOf([LogErrorLevel])
    End Function
    Public Shared Function [LogFields]() As String
        Return NameOf([LogFields])
    End Function
    Public Shared Function [Logging_Category_General_102]() As String
        Return NameOf([Logging_Category_General_102])
    End Function
    Public Shared Function [Logging_Category_RecentLog]() As String
        Return NameOf([Logging_Category_RecentLog])
    End Function
    Public Shared Function [Logging_Err01]() As String
        Return NameOf([Logging_Err01])
    End Function
    Public Shared Function [Logging_Err02]() As String
        Return NameOf([Logging_Err02])
    End Function
    Public Shared Function [LogLoadFileNameMethod]() As String
        Return NameOf([LogLoadFileNameMethod])
    End Function
    Public Shared Function [LogLoadMetadataMethod]() As String
        Return NameOf([LogLoadMetadataMethod])
    End Function
    Public Shared Function [LogLoadMethod]() As String
        Return NameOf([LogLoadMethod])
    End Function
    Public Shared Function [LogModuleName]() As String
        Return NameOf([LogModuleName])
    End Function
    Public Shared Function [LogSampleMethod]() As String
        Return NameOf([LogSampleMethod])
    End Function
    Public Shared Function [LogSampleModule]() As String
        Return NameOf([LogSampleModule])
    End Function
    Public Shared Function [LogSaveActionMessage]() As String
        Return NameOf([LogSaveActionMessage])
    End Function
    Public Shared Function [LogSaveMethod]() As String
        Return NameOf([LogSaveMethod])
    End Function
    Public Shared Function [LogSelectItemMethod]() As String
        Return NameOf([LogSelectItemMethod])
    End Function
    Public Shared Function [LogSelectItemModule]() As String
        Return NameOf([LogSelectItemModule])
    End Function
    Public Shared Function [LogSelectQuery]() As String
        Return NameOf([LogSelectQuery])
    End Function
    Public Shared Function [LogSheetChangedMethod]() As String
        Return NameOf([LogSheetChangedMethod])
    End Function
    Public Shared Function [LogSheetName]() As String
        Return NameOf([LogSheetName])
    End Function
    Public Shared Function [LogSheetNamesMethod]() As String
        Return NameOf([LogSheetNamesMethod])
    End Function
    Public Shared Function [LogSheetNamesModule]() As String
        Return NameOf([LogSheetNamesModule])
    End Function
    Public Shared Function [LookupFieldListName]() As String
        Return NameOf([LookupFieldListName])
    End Function
    Public Shared Function [LookupFieldListTitle]() As String
        Return NameOf([LookupFieldListTitle])
    End Function
    Public Shared Function [LookupFileDialogTitle]() As String
        Return NameOf([LookupFileDialogTitle])
    End Function
    Public Shared Function [LookupFileFilter]() As String
        Return NameOf([LookupFileFilter])
    End Function
    Public Shared Function [LookupFileSelectorDialogFilter]() As String
        Return NameOf([LookupFileSelectorDialogFilter])
    End Function
    Public Shared Function [LookupFileSelectorDialogTitle]() As String
        Return NameOf([LookupFileSelectorDialogTitle])
    End Function
    Public Shared Function [LookupLibraryColumnPanel_Label2_Name]() As String
        Return NameOf([LookupLibraryColumnPanel_Label2_Name])
    End Function
    Public Shared Function [LookupMultiType]() As String
        Return NameOf([LookupMultiType])
    End Function
    Public Shared Function [LookupProcessModuleName]() As String
        Return NameOf([LookupProcessModuleName])
    End Function
    Public Shared Function [LookupSettingsModuleName]() As String
        Return NameOf([LookupSettingsModuleName])
    End Function
    Public Shared Function [LookupSettingsViewDescription]() As String
        Return NameOf([LookupSettingsViewDescription])
    End Function
    Public Shared Function [LookupSettingsViewName]() As String
        Return NameOf([LookupSettingsViewName])
    End Function
    Public Shared Function [LookupSettingsViewTitle]() As String
        Return NameOf([LookupSettingsViewTitle])
    End Function
    Public Shared Function [LookupType]() As String
        Return NameOf([LookupType])
    End Function
    Public Shared Function [MacroBuilderFailed]() As String
        Return NameOf([MacroBuilderFailed])
    End Function
    Public Shared Function [MacroBuilderTitle]() As String
        Return NameOf([MacroBuilderTitle])
    End Function
    Public Shared Function [MacroHeaderDescription]() As String
        Return NameOf([MacroHeaderDescription])
    End Function
    Public Shared Function [MacroHeaderTitle]() As String
        Return NameOf([MacroHeaderTitle])
    End Function
    Public Shared Function [MacroInfoKey]() As String
        Return NameOf([MacroInfoKey])
    End Function
    Public Shared Function [MacroPrefix]() As String
        Return NameOf([MacroPrefix])
    End Function
    Public Shared Function [ManageTemplatesHintText]() As String
        Return NameOf([ManageTemplatesHintText])
    End Function
    Public Shared Function [MapMetadataText]() As String
        Return NameOf([MapMetadataText])
    End Function
    Public Shared Function [MappedOption]() As String
        Return NameOf([MappedOption])
    End Function
    Public Shared Function [MappingHintText]() As String
        Return NameOf([MappingHintText])
    End Function
    Public Shared Function [MapToColumnMappingText]() As String
        Return NameOf([MapToColumnMappingText])
    End Function
    Public Shared Function [MaxFileNameLengthCheckBoxName]() As String
        Return NameOf([MaxFileNameLengthCheckBoxName])
    End Function
    Public Shared Function [MaxFileNameLengthCheckBoxText]() As String
        Return NameOf([MaxFileNameLengthCheckBoxText])
    End Function
    Public Shared Function [MaxFileNameLengthTextBoxName]() As String
        Return NameOf([MaxFileNameLengthTextBoxName])
    End Function
    Public Shared Function [MaxFolderNameLengthCheckBoxName]() As String
        Return NameOf([MaxFolderNameLengthCheckBoxName])
    End Function
    Public Shared Function [MaxFolderNameLengthCheckBoxText]() As String
        Return NameOf([MaxFolderNameLengthCheckBoxText])
    End Function
    Public Shared Function [MaxFolderNameLengthTextBoxName]() As String
        Return NameOf([MaxFolderNameLengthTextBoxName])
    End Function
    Public Shared Function [MaxNameLengthDefaultText]() As String
        Return NameOf([MaxNameLengthDefaultText])
    End Function
    Public Shared Function [MergeDetailsContinued]() As String
        Return NameOf([MergeDetailsContinued])
    End Function
    Public Shared Function [MergeDetailsNote]() As String
        Return NameOf([MergeDetailsNote])
    End Function
    Public Shared Function [MessageColumn]() As String
        Return NameOf([MessageColumn])
    End Function
    Public Shared Function [MessageParameter]() As String
        Return NameOf([MessageParameter])
    End Function
    Public Shared Function [MetadataAlternatePath]() As String
        Return NameOf([MetadataAlternatePath])
    End Function
    Public Shared Function [MetadataCaption]() As String
        Return NameOf([MetadataCaption])
    End Function
    Public Shared Function [MetadataColumnsName]() As String
        Return NameOf([MetadataColumnsName])
    End Function
    Public Shared Function [MetadataCountSuffix]() As String
        Return NameOf([MetadataCountSuffix])
    End Function
    Public Shared Function [MetadataFileLabel]() As String
        Return NameOf([MetadataFileLabel])
    End Function
    Public Shared Function [MetadataFileMode]() As String
        Return NameOf([MetadataFileMode])
    End Function
    Public Shared Function [MetadataFilePrefix]() As String
        Return NameOf([MetadataFilePrefix])
    End Function
    Public Shared Function [MetadataFileSuffix]() As String
        Return NameOf([MetadataFileSuffix])
    End Function
    Public Shared Function [MetadataFileTitle]() As String
        Return NameOf([MetadataFileTitle])
    End Function
    Public Shared Function [MetadataForm_Title]() As String
        Return NameOf([MetadataForm_Title])
    End Function
    Public Shared Function [MetadataFormName]() As String
        Return NameOf([MetadataFormName])
    End Function
    Public Shared Function [MetadataGridModule]() As String
        Return NameOf([MetadataGridModule])
    End Function
    Public Shared Function [MetadataGridName]() As String
        Return NameOf([MetadataGridName])
    End Function
    Public Shared Function [MetadataHeaderName]() As String
        Return NameOf([MetadataHeaderName])
    End Function
    Public Shared Function [MetadataLookupView_ActionComboBox_Name]() As String
        Return NameOf([MetadataLookupView_ActionComboBox_Name])
    End Function
    Public Shared Function [MetadataLookupView_ActionLabel_Name]() As String
        Return NameOf([MetadataLookupView_ActionLabel_Name])
    End Function
    Public Shared Function [MetadataLookupView_ActionLabel_Text]() As String
        Return NameOf([MetadataLookupView_ActionLabel_Text])
    End Function
    Public Shared Function [MetadataLookupView_ActionPanel_Name]() As String
        Return NameOf([MetadataLookupView_ActionPanel_Name])
    End Function
    Public Shared Function [MetadataLookupView_AddNewValuesOnlyFillInChoiceEnabled_Name]() As String
        Return NameOf([MetadataLookupView_AddNewValuesOnlyFillInChoiceEnabled_Name])
    End Function
    Public Shared Function [MetadataLookupView_AddNewValuesOnlyFillInChoiceEnabled_Text]() As String
        Return NameOf([MetadataLookupView_AddNewValuesOnlyFillInChoiceEnabled_Text])
    End Function
    Public Shared Function [MetadataLookupView_AddNewValuesRegardlessOption_Name]() As String
        Return NameOf([MetadataLookupView_AddNewValuesRegardlessOption_Name])
    End Function
    Public Shared Function [MetadataLookupView_AddNewValuesRegardlessOption_Text]() As String
        Return NameOf([MetadataLookupView_AddNewValuesRegardlessOption_Text])
    End Function
    Public Shared Function [MetadataLookupView_AllowFillinPanel_Name]() As String
        Return NameOf([MetadataLookupView_AllowFillinPanel_Name])
    End Function
    Public Shared Function [MetadataLookupView_AllowFillInSettingsPanel_Name]() As String
        Return NameOf([MetadataLookupView_AllowFillInSettingsPanel_Name])
    End Function
    Public Shared Function [MetadataLookupView_AttachmentComboBox_Items]() As String
        Return NameOf([MetadataLookupView_AttachmentComboBox_Items])
    End Function
    Public Shared Function [MetadataLookupView_AttachmentComboBox_Name]() As String
        Return NameOf([MetadataLookupView_AttachmentComboBox_Name])
    End Function
    Public Shared Function [MetadataLookupView_AttachmentLabel_Name]() As String
        Return NameOf([MetadataLookupView_AttachmentLabel_Name])
    End Function
    Public Shared Function [MetadataLookupView_AttachmentLabel_Text]() As String
        Return NameOf([MetadataLookupView_AttachmentLabel_Text])
    End Function
    Public Shared Function [MetadataLookupView_AttachmentPanel_Name]() As String
        Return NameOf([MetadataLookupView_AttachmentPanel_Name])
    End Function
    Public Shared Function [MetadataLookupView_BatchReferencePanel_Name]() As String
        Return NameOf([MetadataLookupView_BatchReferencePanel_Name])
    End Function
    Public Shared Function [MetadataLookupView_ButtonsPanel_Name]() As String
        Return NameOf([MetadataLookupView_ButtonsPanel_Name])
    End Function
    Public Shared Function [MetadataLookupView_ButtonsSeperator_Name]() As String
        Return NameOf([MetadataLookupView_ButtonsSeperator_Name])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items1]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items1])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items10]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items10])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items11]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items11])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items12]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items12])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items13]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items13])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items14]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items14])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items15]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items15])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items16]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items16])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items17]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items17])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items18]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items18])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items19]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items19])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items2]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items2])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items20]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items20])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items21]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items21])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items22]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items22])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items3]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items3])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items4]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items4])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items5]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items5])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items6]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items6])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items7]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items7])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items8]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items8])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Items9]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Items9])
    End Function
    Public Shared Function [MetadataLookupView_cboDateFormat_Name]() As String
        Return NameOf([MetadataLookupView_cboDateFormat_Name])
    End Function
    Public Shared Function [MetadataLookupView_cboSheetName_Name]() As String
        Return NameOf([MetadataLookupView_cboSheetName_Name])
    End Function
    Public Shared Function [MetadataLookupView_cboTimeFormat_Items]() As String
        Return NameOf([MetadataLookupView_cboTimeFormat_Items])
    End Function
    Public Shared Function [MetadataLookupView_cboTimeFormat_Items1]() As String
        Return NameOf([MetadataLookupView_cboTimeFormat_Items1])
    End Function
    Public Shared Function [MetadataLookupView_cboTimeFormat_Items10]() As String
        Return NameOf([MetadataLookupView_cboTimeFormat_Items10])
    End Function
    Public Shared Function [MetadataLookupView_cboTimeFormat_Items11]() As String
        Return NameOf([MetadataLookupView_cboTimeFormat_Items11])
    End Function
    Public Shared Function [MetadataLookupView_cboTimeFormat_Items2]() As String
        Return NameOf([MetadataLookupView_cboTimeFormat_Items2])
    End Function
    Public Shared Function [MetadataLookupView_cboTimeFormat_Items3]() As String
        Return NameOf([MetadataLookupView_cboTimeFormat_Items3])
    End Function
    Public Shared Function [MetadataLookupView_cboTimeFormat_Items4]() As String
        Return NameOf([MetadataLookupView_cboTimeFormat_Items4])
    End Function
    Public Shared Function [MetadataLookupView_cboTimeFormat_Items5]() As String
        Return NameOf([MetadataLookupView_cboTimeFormat_Items5])
    End Function
    Public Shared Function [MetadataLookupView_cboTimeFormat_Items6]() As String
        Return NameOf([MetadataLookupView_cboTimeFormat_Items6])
    End Function
    Public Shared Function [MetadataLookupView_cboTimeFormat_Items7]() As String
        Return NameOf([MetadataLookupView_cboTimeFormat_Items7])
    End Function
    Public Shared Function [MetadataLookupView_cboTimeFormat_Items8]() As String
        Return NameOf([MetadataLookupView_cboTimeFormat_Items8])
    End Function
    Public Shared Function [MetadataLookupView_cboTimeFormat_Items9]() As String
        Return NameOf([MetadataLookupView_cboTimeFormat_Items9])
    End Function
    Public Shared Function [MetadataLookupView_cboTimeFormat_Name]() As String
        Return NameOf([MetadataLookupView_cboTimeFormat_Name])
    End Function
    Public Shared Function [MetadataLookupView_cmdBrowse_Name]() As String
        Return NameOf([MetadataLookupView_cmdBrowse_Name])
    End Function
    Public Shared Function [MetadataLookupView_cmdClear_Name]() As String
        Return NameOf([MetadataLookupView_cmdClear_Name])
    End Function
    Public Shared Function [MetadataLookupView_cmdClear_Text]() As String
        Return NameOf([MetadataLookupView_cmdClear_Text])
    End Function
    Public Shared Function [MetadataLookupView_cmdViewExtractedMetadata_Name]() As String
        Return NameOf([MetadataLookupView_cmdViewExtractedMetadata_Name])
    End Function
    Public Shared Function [MetadataLookupView_cmdViewExtractedMetadata_Text]() As String
        Return NameOf([MetadataLookupView_cmdViewExtractedMetadata_Text])
    End Function
    Public Shared Function [MetadataLookupView_ContextMenuStrip1_Name]() As String
        Return NameOf([MetadataLookupView_ContextMenuStrip1_Name])
    End Function
    Public Shared Function [MetadataLookupView_CSVToolStripMenuItem_Name]() As String
        Return NameOf([MetadataLookupView_CSVToolStripMenuItem_Name])
    End Function
    Public Shared Function [MetadataLookupView_CSVToolStripMenuItem_Text]() As String
        Return NameOf([MetadataLookupView_CSVToolStripMenuItem_Text])
    End Function
    Public Shared Function [MetadataLookupView_DateTimeFormatLabel_Name]() As String
        Return NameOf([MetadataLookupView_DateTimeFormatLabel_Name])
    End Function
    Public Shared Function [MetadataLookupView_DateTimeFormatLabel_Text]() As String
        Return NameOf([MetadataLookupView_DateTimeFormatLabel_Text])
    End Function
    Public Shared Function [MetadataLookupView_DateTimePanel_Name]() As String
        Return NameOf([MetadataLookupView_DateTimePanel_Name])
    End Function
    Public Shared Function [MetadataLookupView_Description]() As String
        Return NameOf([MetadataLookupView_Description])
    End Function
    Public Shared Function [MetadataLookupView_DoNotAddNewValuesOption_Name]() As String
        Return NameOf([MetadataLookupView_DoNotAddNewValuesOption_Name])
    End Function
    Public Shared Function [MetadataLookupView_DoNotAddNewValuesOption_Text]() As String
        Return NameOf([MetadataLookupView_DoNotAddNewValuesOption_Text])
    End Function
    Public Shared Function [MetadataLookupView_ExcelToolStripMenuItem_Name]() As String
        Return NameOf([MetadataLookupView_ExcelToolStripMenuItem_Name])
    End Function
    Public Shared Function [MetadataLookupView_ExcelToolStripMenuItem_Text]() As String
        Return NameOf([MetadataLookupView_ExcelToolStripMenuItem_Text])
    End Function
    Public Shared Function [MetadataLookupView_FileNamePanel_Name]() As String
        Return NameOf([MetadataLookupView_FileNamePanel_Name])
    End Function
    Public Shared Function [MetadataLookupView_Fillinheader_Name]() As String
        Return NameOf([MetadataLookupView_Fillinheader_Name])
    End Function
    Public Shared Function [MetadataLookupView_FillinPanel_Name]() As String
        Return NameOf([MetadataLookupView_FillinPanel_Name])
    End Function
    Public Shared Function [MetadataLookupView_GroupBox1_Name]() As String
        Return NameOf([MetadataLookupView_GroupBox1_Name])
    End Function
    Public Shared Function [MetadataLookupView_GroupBox6_Name]() As String
        Return NameOf([MetadataLookupView_GroupBox6_Name])
    End Function
    Public Shared Function [MetadataLookupView_HiddenSheetButton_Name]() As String
        Return NameOf([MetadataLookupView_HiddenSheetButton_Name])
    End Function
    Public Shared Function [MetadataLookupView_Label1_Name]() As String
        Return NameOf([MetadataLookupView_Label1_Name])
    End Function
    Public Shared Function [MetadataLookupView_Label1_Text]() As String
        Return NameOf([MetadataLookupView_Label1_Text])
    End Function
    Public Shared Function [MetadataLookupView_Label2_Text]() As String
        Return NameOf([MetadataLookupView_Label2_Text])
    End Function
    Public Shared Function [MetadataLookupView_Label6_Name]() As String
        Return NameOf([MetadataLookupView_Label6_Name])
    End Function
    Public Shared Function [MetadataLookupView_Label6_Text]() As String
        Return NameOf([MetadataLookupView_Label6_Text])
    End Function
    Public Shared Function [MetadataLookupView_Label9_Name]() As String
        Return NameOf([MetadataLookupView_Label9_Name])
    End Function
    Public Shared Function [MetadataLookupView_Label9_Text]() As String
        Return NameOf([MetadataLookupView_Label9_Text])
    End Function
    Public Shared Function [MetadataLookupView_lblFileName_Name]() As String
        Return NameOf([MetadataLookupView_lblFileName_Name])
    End Function
    Public Shared Function [MetadataLookupView_lblFileName_Text]() As String
        Return NameOf([MetadataLookupView_lblFileName_Text])
    End Function
    Public Shared Function [MetadataLookupView_lblSheetName_Name]() As String
        Return NameOf([MetadataLookupView_lblSheetName_Name])
    End Function
    Public Shared Function [MetadataLookupView_lblSheetName_Text]() As String
        Return NameOf([MetadataLookupView_lblSheetName_Text])
    End Function
    ' A file dialog's filter: its own name as the description, in the description|pattern form the dialog requires.
    Public Shared Function [MetadataLookupView_LookupFileSelectorDialog_Filter]() As String
        Return NameOf([MetadataLookupView_LookupFileSelectorDialog_Filter]) & "|*.*"
    End Function
    Public Shared Function [MetadataLookupView_LookupFileSelectorDialog_Title]() As String
        Return NameOf([MetadataLookupView_LookupFileSelectorDialog_Title])
    End Function
    Public Shared Function [MetadataLookupView_Name]() As String
        Return NameOf([MetadataLookupView_Name])
    End Function
    Public Shared Function [MetadataLookupView_onLineCheckbox_Name]() As String
        Return NameOf([MetadataLookupView_onLineCheckbox_Name])
    End Function
    Public Shared Function [MetadataLookupView_onLineCheckbox_Text]() As String
        Return NameOf([MetadataLookupView_onLineCheckbox_Text])
    End Function
    Public Shared Function [MetadataLookupView_Panel1_Name]() As String
        Return NameOf([MetadataLookupView_Panel1_Name])
    End Function
    Public Shared Function [MetadataLookupView_Panel2_Name]() As String
        Return NameOf([MetadataLookupView_Panel2_Name])
    End Function
    Public Shared Function [MetadataLookupView_Panel6_Name]() As String
        Return NameOf([MetadataLookupView_Panel6_Name])
    End Function
    Public Shared Function [MetadataLookupView_PnlBody_Name]() As String
        Return NameOf([MetadataLookupView_PnlBody_Name])
    End Function
    Public Shared Function [MetadataLookupView_ReferenceComboBox_Name]() As String
        Return NameOf([MetadataLookupView_ReferenceComboBox_Name])
    End Function
    Public Shared Function [MetadataLookupView_ReferenceLabel_Name]() As String
        Return NameOf([MetadataLookupView_ReferenceLabel_Name])
    End Function
    Public Shared Function [MetadataLookupView_ReferenceLabel_Text]() As String
        Return NameOf([MetadataLookupView_ReferenceLabel_Text])
    End Function
    Public Shared Function [MetadataLookupView_ReferencePanel_Name]() As String
        Return NameOf([MetadataLookupView_ReferencePanel_Name])
    End Function
    Public Shared Function [MetadataLookupView_SheetNamePanel_Name]() As String
        Return NameOf([MetadataLookupView_SheetNamePanel_Name])
    End Function
    Public Shared Function [MetadataLookupView_ssoPanel_Name]() As String
        Return NameOf([MetadataLookupView_ssoPanel_Name])
    End Function
    Public Shared Function [MetadataLookupView_StatusLabel_Name]() As String
        Return NameOf([MetadataLookupView_StatusLabel_Name])
    End Function
    Public Shared Function [MetadataLookupView_Title]() As String
        Return NameOf([MetadataLookupView_Title])
    End Function
    Public Shared Function [MetadataLookupView_txtFileName_Name]() As String
        Return NameOf([MetadataLookupView_txtFileName_Name])
    End Function
    Public Shared Function [MetadataLookupView_ViewSampleMetadataButton_Image]() As String
        Return NameOf([MetadataLookupView_ViewSampleMetadataButton_Image])
    End Function
    Public Shared Function [MetadataLookupView_ViewSampleMetadataButton_Name]() As String
        Return NameOf([MetadataLookupView_ViewSampleMetadataButton_Name])
    End Function
    Public Shared Function [MetadataNotExtractedMessage]() As String
        Return NameOf([MetadataNotExtractedMessage])
    End Function
    Public Shared Function [MetadataPath]() As String
        Return NameOf([MetadataPath])
    End Function
    Public Shared Function [MetadataSheetLabel]() As String
        Return NameOf([MetadataSheetLabel])
    End Function
    Public Shared Function [MethodLoad]() As String
        Return NameOf([MethodLoad])
    End Function
    Public Shared Function [MethodSave]() As String
        Return NameOf([MethodSave])
    End Function
    Public Shared Function [MethodUpdateColumn]() As String
        Return NameOf([MethodUpdateColumn])
    End Function
    Public Shared Function [ModifiedByFailed]() As String
        Return NameOf([ModifiedByFailed])
    End Function
    Public Shared Function [ModifiedByIdPrefix]() As String
        Return NameOf([ModifiedByIdPrefix])
    End Function
    Public Shared Function [ModifiedByLabel]() As String
        Return NameOf([ModifiedByLabel])
    End Function
    Public Shared Function [ModifiedByPreviousImportPrefix]() As String
        Return NameOf([ModifiedByPreviousImportPrefix])
    End Function
    Public Shared Function [ModifiedByRowLabel]() As String
        Return NameOf([ModifiedByRowLabel])
    End Function
    Public Shared Function [ModifiedDateFailed]() As String
        Return NameOf([ModifiedDateFailed])
    End Function
    Public Shared Function [ModifiedDateLabel]() As String
        Return NameOf([ModifiedDateLabel])
    End Function
    Public Shared Function [ModifiedDateRowLabel]() As String
        Return NameOf([ModifiedDateRowLabel])
    End Function
    Public Shared Function [ModifiedField]() As String
        Return NameOf([ModifiedField])
    End Function
    Public Shared Function [ModifiedInternalName]() As String
        Return NameOf([ModifiedInternalName])
    End Function
    Public Shared Function [ModifiedOn]() As String
        Return NameOf([ModifiedOn])
    End Function
    Public Shared Function [ModifiedTimeField]() As String
        Return NameOf([ModifiedTimeField])
    End Function
    Public Shared Function [ModifyUserPermissionsTaskDescription]() As String
        Return NameOf([ModifyUserPermissionsTaskDescription])
    End Function
    Public Shared Function [ModuleName]() As String
        Return NameOf([ModuleName])
    End Function
    Public Shared Function [msgCollectTasks]() As String
        Return NameOf([msgCollectTasks])
    End Function
    Public Shared Function [msgDirectories]() As String
        Return NameOf([msgDirectories])
    End Function
    Public Shared Function [msgFilesIgnored]() As String
        Return NameOf([msgFilesIgnored])
    End Function
    Public Shared Function [msgLibraries]() As String
        Return NameOf([msgLibraries])
    End Function
    Public Shared Function [msgLibraryErrors]() As String
        Return NameOf([msgLibraryErrors])
    End Function
    Public Shared Function [msgLibraryName]() As String
        Return NameOf([msgLibraryName])
    End Function
    Public Shared Function [msgNoTasksAvailable]() As String
        Return NameOf([msgNoTasksAvailable])
    End Function
    Public Shared Function [msgOverAllSummary]() As String
        Return NameOf([msgOverAllSummary])
    End Function
    Public Shared Function [msgProcessLibraryErrors]() As String
        Return NameOf([msgProcessLibraryErrors])
    End Function
    Public Shared Function [msgProcessLibraryFiles]() As String
        Return NameOf([msgProcessLibraryFiles])
    End Function
    Public Shared Function [msgProcessLibraryFilesDeleted]() As String
        Return NameOf([msgProcessLibraryFilesDeleted])
    End Function
    Public Shared Function [msgProcessLibraryFileSection]() As String
        Return NameOf([msgProcessLibraryFileSection])
    End Function
    Public Shared Function [msgProcessLibraryFilesExported]() As String
        Return NameOf([msgProcessLibraryFilesExported])
    End Function
    Public Shared Function [msgProcessLibraryFilesIgnored]() As String
        Return NameOf([msgProcessLibraryFilesIgnored])
    End Function
    Public Shared Function [msgProcessLibraryFolders]() As String
        Return NameOf([msgProcessLibraryFolders])
    End Function
    Public Shared Function [msgProcessLibraryFoldersCreated]() As String
        Return NameOf([msgProcessLibraryFoldersCreated])
    End Function
    Public Shared Function [msgProcessLibraryFoldersDeleted]() As String
        Return NameOf([msgProcessLibraryFoldersDeleted])
    End Function
    Public Shared Function [msgProcessLibraryFolderSection]() As String
        Return NameOf([msgProcessLibraryFolderSection])
    End Function
    Public Shared Function [msgReJobLogData]() As String
        Return NameOf([msgReJobLogData])
    End Function
    Public Shared Function [msgState]() As String
        Return NameOf([msgState])
    End Function
    Public Shared Function [msgTasks]() As String
        Return NameOf([msgTasks])
    End Function
    Public Shared Function [msgTotalErrors]() As String
        Return NameOf([msgTotalErrors])
    End Function
    Public Shared Function [msgTotalFilesDeleted]() As String
        Return NameOf([msgTotalFilesDeleted])
    End Function
    Public Shared Function [msgTotalFilesExported]() As String
        Return NameOf([msgTotalFilesExported])
    End Function
    Public Shared Function [msgTotalFoldersCreated]() As String
        Return NameOf([msgTotalFoldersCreated])
    End Function
    Public Shared Function [msgTotalFoldersDeleted]() As String
        Return NameOf([msgTotalFoldersDeleted])
    End Function
    Public Shared Function [msgTotalTasks]() As String
        Return NameOf([msgTotalTasks])
    End Function
    Public Shared Function [MultiLineType]() As String
        Return NameOf([MultiLineType])
    End Function
    Public Shared Function [MultiSelectVersionSuffix]() As String
        Return NameOf([MultiSelectVersionSuffix])
    End Function
    Public Shared Function [MultiValueDelimiter]() As String
        Return NameOf([MultiValueDelimiter])
    End Function
    Public Shared Function [Name1]() As String
        Return NameOf([Name1])
    End Function
    Public Shared Function [Name2]() As String
        Return NameOf([Name2])
    End Function
    Public Shared Function [Name3]() As String
        Return NameOf([Name3])
    End Function
    Public Shared Function [Name4]() As String
        Return NameOf([Name4])
    End Function
    Public Shared Function [NameColumn]() As String
        Return NameOf([NameColumn])
    End Function
    Public Shared Function [NamedInsertSuffix]() As String
        Return NameOf([NamedInsertSuffix])
    End Function
    Public Shared Function [NamedSheetUpdatedStatus]() As String
        Return NameOf([NamedSheetUpdatedStatus])
    End Function
    Public Shared Function [NameField]() As String
        Return NameOf([NameField])
    End Function
    Public Shared Function [NavigatingSource]() As String
        Return NameOf([NavigatingSource])
    End Function
    Public Shared Function [NavigationModuleName]() As String
        Return NameOf([NavigationModuleName])
    End Function
    Public Shared Function [NewAtBeginningText]() As String
        Return NameOf([NewAtBeginningText])
    End Function
    Public Shared Function [NewAtEndText]() As String
        Return NameOf([NewAtEndText])
    End Function
    Public Shared Function [NoDataAvailable]() As String
        Return NameOf([NoDataAvailable])
    End Function
    Public Shared Function [NoErrorLogFile]() As String
        Return NameOf([NoErrorLogFile])
    End Function
    Public Shared Function [NoJobRecordsFound]() As String
        Return NameOf([NoJobRecordsFound])
    End Function
    Public Shared Function [NoMapping]() As String
        Return NameOf([NoMapping])
    End Function
    Public Shared Function [NoneItem]() As String
        Return NameOf([NoneItem])
    End Function
    Public Shared Function [NoneTag]() As String
        Return NameOf([NoneTag])
    End Function
    Public Shared Function [NoneText]() As String
        Return NameOf([NoneText])
    End Function
    Public Shared Function [NoPermissionNote]() As String
        Return NameOf([NoPermissionNote])
    End Function
    Public Shared Function [NoProcessResultMessage]() As String
        Return NameOf([NoProcessResultMessage])
    End Function
    Public Shared Function [NormalModeTitle]() As String
        Return NameOf([NormalModeTitle])
    End Function
    Public Shared Function [NoSortTaskType]() As String
        Return NameOf([NoSortTaskType])
    End Function
    Public Shared Function [NoSortTaskTypeAlternate]() As String
        Return NameOf([NoSortTaskTypeAlternate])
    End Function
    Public Shared Function [NotApplicable]() As String
        Return NameOf([NotApplicable])
    End Function
    Public Shared Function [NotApplied]() As String
        Return NameOf([NotApplied])
    End Function
    Public Shared Function [NotAvailable]() As String
        Return NameOf([NotAvailable])
    End Function
    Public Shared Function [Note]() As String
        Return NameOf([Note])
    End Function
    Public Shared Function [NoTermsFound]() As String
        Return NameOf([NoTermsFound])
    End Function
    Public Shared Function [NoteType]() As String
        Return NameOf([NoteType])
    End Function
    Public Shared Function [NoText]() As String
        Return NameOf([NoText])
    End Function
    Public Shared Function [NumberFieldType]() As String
        Return NameOf([NumberFieldType])
    End Function
    Public Shared Function [NumberType]() As String
        Return NameOf([NumberType])
    End Function
    Public Shared Function [NumericValueMessage]() As String
        Return NameOf([NumericValueMessage])
    End Function
    Public Shared Function [NumericValueRequired]() As String
        Return NameOf([NumericValueRequired])
    End Function
    Public Shared Function [Office365Account]() As String
        Return NameOf([Office365Account])
    End Function
    Public Shared Function [OK_Button]() As String
        Return NameOf([OK_Button])
    End Function
    Public Shared Function [OLECon1]() As String
        Return NameOf([OLECon1])
    End Function
    Public Shared Function [OLECon2]() As String
        Return NameOf([OLECon2])
    End Function
    Public Shared Function [OpenBracket]() As String
        Return NameOf([OpenBracket])
    End Function
    Public Shared Function [OpenFileCategory]() As String
        Return NameOf([OpenFileCategory])
    End Function
    Public Shared Function [OpenFileFailed]() As String
        Return NameOf([OpenFileFailed])
    End Function
    Public Shared Function [OpenSquareBracket]() As String
        Return NameOf([OpenSquareBracket])
    End Function
    Public Shared Function [OperationCode]() As String
        Return NameOf([OperationCode])
    End Function
    Public Shared Function [OptionalMarker]() As String
        Return NameOf([OptionalMarker])
    End Function
    Public Shared Function [OptNoName]() As String
        Return NameOf([OptNoName])
    End Function
    Public Shared Function [OptNoText]() As String
        Return NameOf([OptNoText])
    End Function
    Public Shared Function [OptYesName]() As String
        Return NameOf([OptYesName])
    End Function
    Public Shared Function [OptYesText]() As String
        Return NameOf([OptYesText])
    End Function
    Public Shared Function [OrOperator]() As String
        Return NameOf([OrOperator])
    End Function
    Public Shared Function [OverrideTemplateMetadataText]() As String
        Return NameOf([OverrideTemplateMetadataText])
    End Function
    Public Shared Function [PagedInsertSuffix]() As String
        Return NameOf([PagedInsertSuffix])
    End Function
    Public Shared Function [PagedNamedInsertSuffix]() As String
        Return NameOf([PagedNamedInsertSuffix])
    End Function
    Public Shared Function [PagedNamedTableName]() As String
        Return NameOf([PagedNamedTableName])
    End Function
    Public Shared Function [PagedTableName]() As String
        Return NameOf([PagedTableName])
    End Function
    Public Shared Function [Panel12Name]() As String
        Return NameOf([Panel12Name])
    End Function
    Public Shared Function [Panel14Name]() As String
        Return NameOf([Panel14Name])
    End Function
    Public Shared Function [Panel1Name]() As String
        Return NameOf([Panel1Name])
    End Function
    Public Shared Function [ParagraphEnd]() As String
        Return NameOf([ParagraphEnd])
    End Function
    Public Shared Function [PasswordBoxName]() As String
        Return NameOf([PasswordBoxName])
    End Function
    Public Shared Function [PasswordLabelName]() As String
        Return NameOf([PasswordLabelName])
    End Function
    Public Shared Function [PasswordLabelText]() As String
        Return NameOf([PasswordLabelText])
    End Function
    Public Shared Function [PasswordPlaceholder]() As String
        Return NameOf([PasswordPlaceholder])
    End Function
    Public Shared Function [PathColumn]() As String
        Return NameOf([PathColumn])
    End Function
    Public Shared Function [PathHeader]() As String
        Return NameOf([PathHeader])
    End Function
    Public Shared Function [PendingOption]() As String
        Return NameOf([PendingOption])
    End Function
    Public Shared Function [PendingRecommendationOverview]() As String
        Return NameOf([PendingRecommendationOverview])
    End Function
    Public Shared Function [PendingRecommendationOverviewBanner]() As String
        Return NameOf([PendingRecommendationOverviewBanner])
    End Function
    Public Shared Function [PendingRecommendations]() As String
        Return NameOf([PendingRecommendations])
    End Function
    Public Shared Function [PendingRecommendationsFilter]() As String
        Return NameOf([PendingRecommendationsFilter])
    End Function
    Public Shared Function [PermissionDataFolder]() As String
        Return NameOf([PermissionDataFolder])
    End Function
    Public Shared Function [PermissionPanelName]() As String
        Return NameOf([PermissionPanelName])
    End Function
    Public Shared Function [PersonMultiType]() As String
        Return NameOf([PersonMultiType])
    End Function
    Public Shared Function [PersonType]() As String
        Return NameOf([PersonType])
    End Function
    Public Shared Function [PipeSymbol]() As String
        Return NameOf([PipeSymbol])
    End Function
    Public Shared Function [PName1]() As String
        Return NameOf([PName1])
    End Function
    Public Shared Function [PnlBodyName]() As String
        Return NameOf([PnlBodyName])
    End Function
    Public Shared Function [PopulateOtherLookupDetailsError]() As String
        Return NameOf([PopulateOtherLookupDetailsError])
    End Function
    Public Shared Function [PreExtractionError]() As String
        Return NameOf([PreExtractionError])
    End Function
    Public Shared Function [PreviousImportDateTimePrefix]() As String
        Return NameOf([PreviousImportDateTimePrefix])
    End Function
    Public Shared Function [PreviousImportPrefix]() As String
        Return NameOf([PreviousImportPrefix])
    End Function
    Public Shared Function [ProcessGetObjectsForUpdate]() As String
        Return NameOf([ProcessGetObjectsForUpdate])
    End Function
    Public Shared Function [ProcessGetTemplateData]() As String
        Return NameOf([ProcessGetTemplateData])
    End Function
    Public Shared Function [ProcessGetUserTemplateData]() As String
        Return NameOf([ProcessGetUserTemplateData])
    End Function
    Public Shared Function [ProcessInfoSheetName]() As String
        Return NameOf([ProcessInfoSheetName])
    End Function
    Public Shared Function [ProcessLogSource]() As String
        Return NameOf([ProcessLogSource])
    End Function
    Public Shared Function [ProcessResultFileName]() As String
        Return NameOf([ProcessResultFileName])
    End Function
    Public Shared Function [ProcessStartError]() As String
        Return NameOf([ProcessStartError])
    End Function
    Public Shared Function [ProcessStartFailed]() As String
        Return NameOf([ProcessStartFailed])
    End Function
    Public Shared Function [ProcessTable]() As String
        Return NameOf([ProcessTable])
    End Function
    Public Shared Function [ProfileBrowseButtonImageKey]() As String
        Return NameOf([ProfileBrowseButtonImageKey])
    End Function
    Public Shared Function [ProfileBrowseButtonName]() As String
        Return NameOf([ProfileBrowseButtonName])
    End Function
    Public Shared Function [ProfileBrowseButtonText]() As String
        Return NameOf([ProfileBrowseButtonText])
    End Function
    Public Shared Function [ProfileListComboName]() As String
        Return NameOf([ProfileListComboName])
    End Function
    Public Shared Function [PropertyHeader]() As String
        Return NameOf([PropertyHeader])
    End Function
    Public Shared Function [RangeEndMarker]() As String
        Return NameOf([RangeEndMarker])
    End Function
    Public Shared Function [RangeEqualsOperator]() As String
        Return NameOf([RangeEqualsOperator])
    End Function
    Public Shared Function [RangeFieldSeparator]() As String
        Return NameOf([RangeFieldSeparator])
    End Function
    Public Shared Function [RangeOrSeparator]() As String
        Return NameOf([RangeOrSeparator])
    End Function
    Public Shared Function [RangeStartMarker]() As String
        Return NameOf([RangeStartMarker])
    End Function
    Public Shared Function [ReadingFileStatus]() As String
        Return NameOf([ReadingFileStatus])
    End Function
    Public Shared Function [ReadingOtherLookupDetailsProcess]() As String
        Return NameOf([ReadingOtherLookupDetailsProcess])
    End Function
    Public Shared Function [ReadingSampleRecordProcess]() As String
        Return NameOf([ReadingSampleRecordProcess])
    End Function
    Public Shared Function [RecordsReadSuffix]() As String
        Return NameOf([RecordsReadSuffix])
    End Function
    Public Shared Function [ReferenceColumnLabel]() As String
        Return NameOf([ReferenceColumnLabel])
    End Function
    Public Shared Function [ReferenceColumnRequiredMessage]() As String
        Return NameOf([ReferenceColumnRequiredMessage])
    End Function
    Public Shared Function [ReferenceComboBoxName]() As String
        Return NameOf([ReferenceComboBoxName])
    End Function
    Public Shared Function [ReferenceLabelName]() As String
        Return NameOf([ReferenceLabelName])
    End Function
    Public Shared Function [ReferenceLabelText]() As String
        Return NameOf([ReferenceLabelText])
    End Function
    Public Shared Function [ReferencePanelName]() As String
        Return NameOf([ReferencePanelName])
    End Function
    Public Shared Function [RefreshProcess]() As String
        Return NameOf([RefreshProcess])
    End Function
    Public Shared Function [RefreshStatus]() As String
        Return NameOf([RefreshStatus])
    End Function
    Public Shared Function [RefreshViewFailed]() As String
        Return NameOf([RefreshViewFailed])
    End Function
    Public Shared Function [RejectedOption]() As String
        Return NameOf([RejectedOption])
    End Function
    Public Shared Function [RelativeDateFieldType]() As String
        Return NameOf([RelativeDateFieldType])
    End Function
    Public Shared Function [RemoveBracketError]() As String
        Return NameOf([RemoveBracketError])
    End Function
    Public Shared Function [RemoveRowFailed]() As String
        Return NameOf([RemoveRowFailed])
    End Function
    Public Shared Function [RenamingPanelName]() As String
        Return NameOf([RenamingPanelName])
    End Function
    Public Shared Function [ReplaceExistingText]() As String
        Return NameOf([ReplaceExistingText])
    End Function
    Public Shared Function [Report_cmdLabel_C3]() As String
        Return NameOf([Report_cmdLabel_C3])
    End Function
    Public Shared Function [Report_RecordMsg_C1_2]() As String
        Return NameOf([Report_RecordMsg_C1_2])
    End Function
    Public Shared Function [Report_RecordMsg_C1_3]() As String
        Return NameOf([Report_RecordMsg_C1_3])
    End Function
    Public Shared Function [Report_RecordMsg_C3]() As String
        Return NameOf([Report_RecordMsg_C3])
    End Function
    Public Shared Function [Report_SQLQuery_C3]() As String
        Return NameOf([Report_SQLQuery_C3])
    End Function
    Public Shared Function [Report_table3Descr_C3]() As String
        Return NameOf([Report_table3Descr_C3])
    End Function
    Public Shared Function [Report_table3Name_C3]() As String
        Return NameOf([Report_table3Name_C3])
    End Function
    Public Shared Function [Report_TableCmdLbl_C1]() As String
        Return NameOf([Report_TableCmdLbl_C1])
    End Function
    Public Shared Function [Report_TableCmdLblColum1_C1]() As String
        Return NameOf([Report_TableCmdLblColum1_C1])
    End Function
    Public Shared Function [Report_TableCmdLblColum2_C1]() As String
        Return NameOf([Report_TableCmdLblColum2_C1])
    End Function
    Public Shared Function [Report_TableDescr_C1_1]() As String
        Return NameOf([Report_TableDescr_C1_1])
    End Function
    Public Shared Function [Report_TableHdrName_C1_1]() As String
        Return NameOf([Report_TableHdrName_C1_1])
    End Function
    Public Shared Function [Report_TableHdrName_C1_10]() As String
        Return NameOf([Report_TableHdrName_C1_10])
    End Function
    Public Shared Function [Report_TableHdrName_C1_13]() As String
        Return NameOf([Report_TableHdrName_C1_13])
    End Function
    Public Shared Function [Report_TableHdrName_C1_2]() As String
        Return NameOf([Report_TableHdrName_C1_2])
    End Function
    Public Shared Function [Report_TableHdrName_C1_4]() As String
        Return NameOf([Report_TableHdrName_C1_4])
    End Function
    Public Shared Function [Report_TableHdrName_C1_5]() As String
        Return NameOf([Report_TableHdrName_C1_5])
    End Function
    Public Shared Function [Report_TableHdrName_C1_7]() As String
        Return NameOf([Report_TableHdrName_C1_7])
    End Function
    Public Shared Function [Report_TableName1_C1]() As String
        Return NameOf([Report_TableName1_C1])
    End Function
    Public Shared Function [Report_TableSQL_C1_1]() As String
        Return NameOf([Report_TableSQL_C1_1])
    End Function
    Public Shared Function [Report_TableSQL_C1_2]() As String
        Return NameOf([Report_TableSQL_C1_2])
    End Function
    Public Shared Function [Report_TableSQL_C1_3]() As String
        Return NameOf([Report_TableSQL_C1_3])
    End Function
    Public Shared Function [Report_TableSQL_C1_4]() As String
        Return NameOf([Report_TableSQL_C1_4])
    End Function
    Public Shared Function [ReportErrorLogCategoryDescription]() As String
        Return NameOf([ReportErrorLogCategoryDescription])
    End Function
    Public Shared Function [ReportErrorLogCollectionName]() As String
        Return NameOf([ReportErrorLogCollectionName])
    End Function
    Public Shared Function [RequiredColumn]() As String
        Return NameOf([RequiredColumn])
    End Function
    Public Shared Function [RequiredMarker]() As String
        Return NameOf([RequiredMarker])
    End Function
    Public Shared Function [RequiredValueMissing]() As String
        Return NameOf([RequiredValueMissing])
    End Function
    Public Shared Function [Result]() As String
        Return NameOf([Result])
    End Function
    Public Shared Function [ResultColumn]() As String
        Return NameOf([ResultColumn])
    End Function
    Public Shared Function [ResultCountOverview]() As String
        Return NameOf([ResultCountOverview])
    End Function
    Public Shared Function [ResultCountOverviewBanner]() As String
        Return NameOf([ResultCountOverviewBanner])
    End Function
    Public Shared Function [ResultFilter]() As String
        Return NameOf([ResultFilter])
    End Function
    Public Shared Function [ResultParameter]() As String
        Return NameOf([ResultParameter])
    End Function
    Public Shared Function [ResumeText]() As String
        Return NameOf([ResumeText])
    End Function
    Public Shared Function [RetrievingInfo]() As String
        Return NameOf([RetrievingInfo])
    End Function
    Public Shared Function [ReviewEntriesMessage]() As String
        Return NameOf([ReviewEntriesMessage])
    End Function
    Public Shared Function [RowLookupFailed]() As String
        Return NameOf([RowLookupFailed])
    End Function
    Public Shared Function [RowReadFailed]() As String
        Return NameOf([RowReadFailed])
    End Function
    Public Shared Function [RowsFoundSuffix]() As String
        Return NameOf([RowsFoundSuffix])
    End Function
    Public Shared Function [RuleFieldPrefix]() As String
        Return NameOf([RuleFieldPrefix])
    End Function
    Public Shared Function [RuleModuleName]() As String
        Return NameOf([RuleModuleName])
    End Function
    Public Shared Function [RuleNumberFormat]() As String
        Return NameOf([RuleNumberFormat])
    End Function
    Public Shared Function [RuleOperatorSeparator]() As String
        Return NameOf([RuleOperatorSeparator])
    End Function
    Public Shared Function [RuleTitle]() As String
        Return NameOf([RuleTitle])
    End Function
    Public Shared Function [RuleValueSeparator]() As String
        Return NameOf([RuleValueSeparator])
    End Function
    Public Shared Function [SampleExcelFile]() As String
        Return NameOf([SampleExcelFile])
    End Function
    Public Shared Function [SampleExcelMixedActionResource]() As String
        Return NameOf([SampleExcelMixedActionResource])
    End Function
    Public Shared Function [SampleExcelResource]() As String
        Return NameOf([SampleExcelResource])
    End Function
    Public Shared Function [SampleFileError]() As String
        Return NameOf([SampleFileError])
    End Function
    Public Shared Function [SampleFileModule]() As String
        Return NameOf([SampleFileModule])
    End Function
    Public Shared Function [SampleMetadataFile]() As String
        Return NameOf([SampleMetadataFile])
    End Function
    Public Shared Function [SampleMetadataMixedActionResource]() As String
        Return NameOf([SampleMetadataMixedActionResource])
    End Function
    Public Shared Function [SampleMetadataResource]() As String
        Return NameOf([SampleMetadataResource])
    End Function
    Public Shared Function [SaveError]() As String
        Return NameOf([SaveError])
    End Function
    Public Shared Function [SaveEvent]() As String
        Return NameOf([SaveEvent])
    End Function
    Public Shared Function [SaveLogCategory]() As String
        Return NameOf([SaveLogCategory])
    End Function
    Public Shared Function [SaveLogLevel]() As String
        Return NameOf([SaveLogLevel])
    End Function
    Public Shared Function [SaveRulesError]() As String
        Return NameOf([SaveRulesError])
    End Function
    Public Shared Function [Schedule_And]() As String
        Return NameOf([Schedule_And])
    End Function
    Public Shared Function [Schedule_AtApplicationStartup]() As String
        Return NameOf([Schedule_AtApplicationStartup])
    End Function
    Public Shared Function [Schedule_AtApplicationStartupOptionText]() As String
        Return NameOf([Schedule_AtApplicationStartupOptionText])
    End Function
    Public Shared Function [Schedule_Between]() As String
        Return NameOf([Schedule_Between])
    End Function
    Public Shared Function [Schedule_BlankTaskName]() As String
        Return NameOf([Schedule_BlankTaskName])
    End Function
    Public Shared Function [Schedule_ChooseDifferentTaskText]() As String
        Return NameOf([Schedule_ChooseDifferentTaskText])
    End Function
    Public Shared Function [Schedule_Comma]() As String
        Return NameOf([Schedule_Comma])
    End Function
    Public Shared Function [Schedule_DailyOptionText]() As String
        Return NameOf([Schedule_DailyOptionText])
    End Function
    Public Shared Function [Schedule_Day]() As String
        Return NameOf([Schedule_Day])
    End Function
    Public Shared Function [Schedule_DaysText]() As String
        Return NameOf([Schedule_DaysText])
    End Function
    Public Shared Function [Schedule_DayText]() As String
        Return NameOf([Schedule_DayText])
    End Function
    Public Shared Function [Schedule_DuplicateTaskText]() As String
        Return NameOf([Schedule_DuplicateTaskText])
    End Function
    Public Shared Function [Schedule_ErrorUserNameNotProvided]() As String
        Return NameOf([Schedule_ErrorUserNameNotProvided])
    End Function
    Public Shared Function [Schedule_Every]() As String
        Return NameOf([Schedule_Every])
    End Function
    Public Shared Function [Schedule_EveryMonthText]() As String
        Return NameOf([Schedule_EveryMonthText])
    End Function
    Public Shared Function [Schedule_ExportTaskText]() As String
        Return NameOf([Schedule_ExportTaskText])
    End Function
    Public Shared Function [Schedule_ExportTaskText2]() As String
        Return NameOf([Schedule_ExportTaskText2])
    End Function
    Public Shared Function [Schedule_Friday]() As String
        Return NameOf([Schedule_Friday])
    End Function
    Public Shared Function [Schedule_Hours]() As String
        Return NameOf([Schedule_Hours])
    End Function
    Public Shared Function [Schedule_InTheMonthsText]() As String
        Return NameOf([Schedule_InTheMonthsText])
    End Function
    Public Shared Function [Schedule_LogOnOptionText]() As String
        Return NameOf([Schedule_LogOnOptionText])
    End Function
    Public Shared Function [Schedule_LongDate]() As String
        Return NameOf([Schedule_LongDate])
    End Function
    Public Shared Function [Schedule_MaxNumeberTaskNameText]() As String
        Return NameOf([Schedule_MaxNumeberTaskNameText])
    End Function
    Public Shared Function [Schedule_Minutes]() As String
        Return NameOf([Schedule_Minutes])
    End Function
    Public Shared Function [Schedule_Monday]() As String
        Return NameOf([Schedule_Monday])
    End Function
    Public Shared Function [Schedule_MonthlyOptionText]() As String
        Return NameOf([Schedule_MonthlyOptionText])
    End Function
    Public Shared Function [Schedule_MonthNotSelectedMessage]() As String
        Return NameOf([Schedule_MonthNotSelectedMessage])
    End Function
    Public Shared Function [Schedule_NoEndDateString]() As String
        Return NameOf([Schedule_NoEndDateString])
    End Function
    Public Shared Function [Schedule_Of]() As String
        Return NameOf([Schedule_Of])
    End Function
    Public Shared Function [Schedule_On]() As String
        Return NameOf([Schedule_On])
    End Function
    Public Shared Function [Schedule_OnlyWhenComputerIsIdle]() As String
        Return NameOf([Schedule_OnlyWhenComputerIsIdle])
    End Function
    Public Shared Function [Schedule_PrefixText]() As String
        Return NameOf([Schedule_PrefixText])
    End Function
    Public Shared Function [Schedule_PrefixTextNotAllowed]() As String
        Return NameOf([Schedule_PrefixTextNotAllowed])
    End Function
    Public Shared Function [Schedule_Repeat]() As String
        Return NameOf([Schedule_Repeat])
    End Function
    Public Shared Function [Schedule_ReservedNameText]() As String
        Return NameOf([Schedule_ReservedNameText])
    End Function
    Public Shared Function [Schedule_Run]() As String
        Return NameOf([Schedule_Run])
    End Function
    Public Shared Function [Schedule_RunAtLogOn]() As String
        Return NameOf([Schedule_RunAtLogOn])
    End Function
    Public Shared Function [Schedule_RunOnceOnOptionText]() As String
        Return NameOf([Schedule_RunOnceOnOptionText])
    End Function
    Public Shared Function [Schedule_Saturday]() As String
        Return NameOf([Schedule_Saturday])
    End Function
    Public Shared Function [Schedule_ScheduleTaskText]() As String
        Return NameOf([Schedule_ScheduleTaskText])
    End Function
    Public Shared Function [Schedule_ShortDateISO]() As String
        Return NameOf([Schedule_ShortDateISO])
    End Function
    Public Shared Function [Schedule_ShortTimeFormatISO]() As String
        Return NameOf([Schedule_ShortTimeFormatISO])
    End Function
    Public Shared Function [Schedule_Slash]() As String
        Return NameOf([Schedule_Slash])
    End Function
    Public Shared Function [Schedule_StartingStartDate]() As String
        Return NameOf([Schedule_StartingStartDate])
    End Function
    Public Shared Function [Schedule_Sunday]() As String
        Return NameOf([Schedule_Sunday])
    End Function
    Public Shared Function [Schedule_TaskNameInvalidCharacter]() As String
        Return NameOf([Schedule_TaskNameInvalidCharacter])
    End Function
    Public Shared Function [Schedule_TaskNameInvalidCharacters]() As String
        Return NameOf([Schedule_TaskNameInvalidCharacters])
    End Function
    Public Shared Function [Schedule_The]() As String
        Return NameOf([Schedule_The])
    End Function
    Public Shared Function [Schedule_ThisText]() As String
        Return NameOf([Schedule_ThisText])
    End Function
    Public Shared Function [Schedule_Thursday]() As String
        Return NameOf([Schedule_Thursday])
    End Function
    Public Shared Function [Schedule_ToolTipForChangedCredentials]() As String
        Return NameOf([Schedule_ToolTipForChangedCredentials])
    End Function
    Public Shared Function [Schedule_Tuesday]() As String
        Return NameOf([Schedule_Tuesday])
    End Function
    Public Shared Function [Schedule_UntilEndDate]() As String
        Return NameOf([Schedule_UntilEndDate])
    End Function
    Public Shared Function [Schedule_Wednesday]() As String
        Return NameOf([Schedule_Wednesday])
    End Function
    Public Shared Function [Schedule_Week]() As String
        Return NameOf([Schedule_Week])
    End Function
    Public Shared Function [Schedule_WeekDaysNotSelectedMessage]() As String
        Return NameOf([Schedule_WeekDaysNotSelectedMessage])
    End Function
    Public Shared Function [Schedule_WeekDaysSeparator]() As String
        Return NameOf([Schedule_WeekDaysSeparator])
    End Function
    Public Shared Function [Schedule_WeeklyOptionText]() As String
        Return NameOf([Schedule_WeeklyOptionText])
    End Function
    Public Shared Function [Schedule_Weeks]() As String
        Return NameOf([Schedule_Weeks])
    End Function
    Public Shared Function [Schedule_WhenComputerIsIdleOptionText]() As String
        Return NameOf([Schedule_WhenComputerIsIdleOptionText])
    End Function
    Public Shared Function [ScheduledOffice365Account]() As String
        Return NameOf([ScheduledOffice365Account])
    End Function
    Public Shared Function [ScheduledOption]() As String
        Return NameOf([ScheduledOption])
    End Function
    Public Shared Function [ScheduleUserPrefix]() As String
        Return NameOf([ScheduleUserPrefix])
    End Function
    Public Shared Function [ScheduleUserSuffix]() As String
        Return NameOf([ScheduleUserSuffix])
    End Function
    Public Shared Function [ScreenLoadProcess]() As String
        Return NameOf([ScreenLoadProcess])
    End Function
    Public Shared Function [SearchingTermsStatus]() As String
        Return NameOf([SearchingTermsStatus])
    End Function
    Public Shared Function [SearchTermsError]() As String
        Return NameOf([SearchTermsError])
    End Function
    Public Shared Function [SearchTermsProcessName]() As String
        Return NameOf([SearchTermsProcessName])
    End Function
    Public Shared Function [SecondExcludedFieldType]() As String
        Return NameOf([SecondExcludedFieldType])
    End Function
    Public Shared Function [SecondSettingColumn]() As String
        Return NameOf([SecondSettingColumn])
    End Function
    Public Shared Function [SecondSettingLabel]() As String
        Return NameOf([SecondSettingLabel])
    End Function
    Public Shared Function [SelectActionFieldMessage]() As String
        Return NameOf([SelectActionFieldMessage])
    End Function
    Public Shared Function [SelectAllError]() As String
        Return NameOf([SelectAllError])
    End Function
    Public Shared Function [SelectAs]() As String
        Return NameOf([SelectAs])
    End Function
    Public Shared Function [SelectContentTypeText]() As String
        Return NameOf([SelectContentTypeText])
    End Function
    Public Shared Function [SelectedFileContentTypeLabel]() As String
        Return NameOf([SelectedFileContentTypeLabel])
    End Function
    Public Shared Function [SelectedFolderContentTypeLabel]() As String
        Return NameOf([SelectedFolderContentTypeLabel])
    End Function
    Public Shared Function [SelectFieldFailed]() As String
        Return NameOf([SelectFieldFailed])
    End Function
    Public Shared Function [SelectFieldMessage]() As String
        Return NameOf([SelectFieldMessage])
    End Function
    Public Shared Function [SelectFileMacroValue]() As String
        Return NameOf([SelectFileMacroValue])
    End Function
    Public Shared Function [SelectFileMessage]() As String
        Return NameOf([SelectFileMessage])
    End Function
    Public Shared Function [SelectItem]() As String
        Return NameOf([SelectItem])
    End Function
    Public Shared Function [SelectOperatorMessage]() As String
        Return NameOf([SelectOperatorMessage])
    End Function
    Public Shared Function [SelectPrefix]() As String
        Return NameOf([SelectPrefix])
    End Function
    Public Shared Function [SelectReferenceFieldMessage]() As String
        Return NameOf([SelectReferenceFieldMessage])
    End Function
    Public Shared Function [SelectSuffix]() As String
        Return NameOf([SelectSuffix])
    End Function
    Public Shared Function [SelectValuesFailed]() As String
        Return NameOf([SelectValuesFailed])
    End Function
    Public Shared Function [SerialNumberColumn]() As String
        Return NameOf([SerialNumberColumn])
    End Function
    Public Shared Function [ServerSideMergeDetails]() As String
        Return NameOf([ServerSideMergeDetails])
    End Function
    Public Shared Function [ServerSideMergeSummary]() As String
        Return NameOf([ServerSideMergeSummary])
    End Function
    Public Shared Function [ServicesConnected]() As String
        Return NameOf([ServicesConnected])
    End Function
    Public Shared Function [ServicesDisconnected]() As String
        Return NameOf([ServicesDisconnected])
    End Function
    Public Shared Function [SetComboBoxItemError]() As String
        Return NameOf([SetComboBoxItemError])
    End Function
    Public Shared Function [SetComboBoxItemModule]() As String
        Return NameOf([SetComboBoxItemModule])
    End Function
    Public Shared Function [SetRowValueFailed]() As String
        Return NameOf([SetRowValueFailed])
    End Function
    Public Shared Function [SetSelectAllError]() As String
        Return NameOf([SetSelectAllError])
    End Function
    Public Shared Function [SetSheetNameStatusError]() As String
        Return NameOf([SetSheetNameStatusError])
    End Function
    Public Shared Function [SetSheetNameStatusItemError]() As String
        Return NameOf([SetSheetNameStatusItemError])
    End Function
    Public Shared Function [SettingCountQuery]() As String
        Return NameOf([SettingCountQuery])
    End Function
    Public Shared Function [SettingCountSuffix]() As String
        Return NameOf([SettingCountSuffix])
    End Function
    Public Shared Function [SettingFilter]() As String
        Return NameOf([SettingFilter])
    End Function
    Public Shared Function [SettingsErrorPrefix]() As String
        Return NameOf([SettingsErrorPrefix])
    End Function
    Public Shared Function [SettingsErrorSuffix]() As String
        Return NameOf([SettingsErrorSuffix])
    End Function
    Public Shared Function [SettingsHeader]() As String
        Return NameOf([SettingsHeader])
    End Function
    Public Shared Function [SheetFileExtension]() As String
        Return NameOf([SheetFileExtension])
    End Function
    Public Shared Function [SheetFileExtension2]() As String
        Return NameOf([SheetFileExtension2])
    End Function
    Public Shared Function [SheetNamePanelName]() As String
        Return NameOf([SheetNamePanelName])
    End Function
    Public Shared Function [SheetUpdatedStatus]() As String
        Return NameOf([SheetUpdatedStatus])
    End Function
    Public Shared Function [SiteColumnIssueFilter]() As String
        Return NameOf([SiteColumnIssueFilter])
    End Function
    Public Shared Function [SiteColumnsNote]() As String
        Return NameOf([SiteColumnsNote])
    End Function
    Public Shared Function [SiteColumnsTitle]() As String
        Return NameOf([SiteColumnsTitle])
    End Function
    Public Shared Function [SiteMode]() As String
        Return NameOf([SiteMode])
    End Function
    Public Shared Function [SiteSettingsTitle]() As String
        Return NameOf([SiteSettingsTitle])
    End Function
    Public Shared Function [SiteUrlLabel]() As String
        Return NameOf([SiteUrlLabel])
    End Function
    Public Shared Function [SizeInternalName]() As String
        Return NameOf([SizeInternalName])
    End Function
    Public Shared Function [SizeValueLabel]() As String
        Return NameOf([SizeValueLabel])
    End Function
    Public Shared Function [SkipExportTitle]() As String
        Return NameOf([SkipExportTitle])
    End Function
    Public Shared Function [SkipItemText]() As String
        Return NameOf([SkipItemText])
    End Function
    Public Shared Function [SkippedFilterString]() As String
        Return NameOf([SkippedFilterString])
    End Function
    Public Shared Function [SkippedItemsAlternatePath]() As String
        Return NameOf([SkippedItemsAlternatePath])
    End Function
    Public Shared Function [SkippedItemsPath]() As String
        Return NameOf([SkippedItemsPath])
    End Function
    Public Shared Function [SkipSortSource]() As String
        Return NameOf([SkipSortSource])
    End Function
    Public Shared Function [SourceApprovalStatusValue]() As String
        Return NameOf([SourceApprovalStatusValue])
    End Function
    Public Shared Function [SourceColumn]() As String
        Return NameOf([SourceColumn])
    End Function
    Public Shared Function [SourceContentTypeValue]() As String
        Return NameOf([SourceContentTypeValue])
    End Function
    Public Shared Function [SourceDateValue]() As String
        Return NameOf([SourceDateValue])
    End Function
    Public Shared Function [SourceFileContentTypeLabel]() As String
        Return NameOf([SourceFileContentTypeLabel])
    End Function
    Public Shared Function [SourceFolderContentTypeLabel]() As String
        Return NameOf([SourceFolderContentTypeLabel])
    End Function
    Public Shared Function [SourceHeader]() As String
        Return NameOf([SourceHeader])
    End Function
    Public Shared Function [SourceNameAsc]() As String
        Return NameOf([SourceNameAsc])
    End Function
    Public Shared Function [SourceNameEqu]() As String
        Return NameOf([SourceNameEqu])
    End Function
    Public Shared Function [SourcePath]() As String
        Return NameOf([SourcePath])
    End Function
    Public Shared Function [SourceUserValue]() As String
        Return NameOf([SourceUserValue])
    End Function
    Public Shared Function [Space]() As String
        Return NameOf([Space])
    End Function
    Public Shared Function [SPCredentialFor]() As String
        Return NameOf([SPCredentialFor])
    End Function
    Public Shared Function [SpecifiedUserOption]() As String
        Return NameOf([SpecifiedUserOption])
    End Function
    Public Shared Function [SqlErrorTitle]() As String
        Return NameOf([SqlErrorTitle])
    End Function
    Public Shared Function [StartStatement]() As String
        Return NameOf([StartStatement])
    End Function
    Public Shared Function [StatisticsSortOrder]() As String
        Return NameOf([StatisticsSortOrder])
    End Function
    Public Shared Function [Status]() As String
        Return NameOf([Status])
    End Function
    Public Shared Function [StatusCodeColumn]() As String
        Return NameOf([StatusCodeColumn])
    End Function
    Public Shared Function [StatusFileKey]() As String
        Return NameOf([StatusFileKey])
    End Function
    Public Shared Function [StatusFileName]() As String
        Return NameOf([StatusFileName])
    End Function
    Public Shared Function [StatusId]() As String
        Return NameOf([StatusId])
    End Function
    Public Shared Function [StatusLabelName]() As String
        Return NameOf([StatusLabelName])
    End Function
    Public Shared Function [StatusReadFailed]() As String
        Return NameOf([StatusReadFailed])
    End Function
    Public Shared Function [StatusTextColumn]() As String
        Return NameOf([StatusTextColumn])
    End Function
    Public Shared Function [StoredProfilePanelName]() As String
        Return NameOf([StoredProfilePanelName])
    End Function
    Public Shared Function [Success]() As String
        Return NameOf([Success])
    End Function
    Public Shared Function [SuccessRemark]() As String
        Return NameOf([SuccessRemark])
    End Function
    ' The status the validator's evaluator gives a step that succeeded (CredentialDialogs/ValidationDialog reads it).
    Public Shared Function [SuccessStatus]() As String
        Return ListUpdaterEngine.DestinationClient.SuccessStatus
    End Function
    Public Shared Function [Summary]() As String
        Return NameOf([Summary])
    End Function
    Public Shared Function [SuppressVersioningAction]() As String
        Return NameOf([SuppressVersioningAction])
    End Function
    Public Shared Function [SuppressVersioningText]() As String
        Return NameOf([SuppressVersioningText])
    End Function
    Public Shared Function [TargetColumn]() As String
        Return NameOf([TargetColumn])
    End Function
    Public Shared Function [TargetLibraryLabel]() As String
        Return NameOf([TargetLibraryLabel])
    End Function
    Public Shared Function [TargetPath]() As String
        Return NameOf([TargetPath])
    End Function
    Public Shared Function [TaskExportLogFileName]() As String
        Return NameOf([TaskExportLogFileName])
    End Function
    Public Shared Function [TaskMetadataTitle]() As String
        Return NameOf([TaskMetadataTitle])
    End Function
    Public Shared Function [TaskResultFileName]() As String
        Return NameOf([TaskResultFileName])
    End Function
    Public Shared Function [TaskSettingsFileName]() As String
        Return NameOf([TaskSettingsFileName])
    End Function
    Public Shared Function [TaskSettingsFooter]() As String
        Return NameOf([TaskSettingsFooter])
    End Function
    Public Shared Function [TaskSettingsTitle]() As String
        Return NameOf([TaskSettingsTitle])
    End Function
    Public Shared Function [TaskSummaryViewDescription]() As String
        Return NameOf([TaskSummaryViewDescription])
    End Function
    Public Shared Function [TaskSummaryViewName]() As String
        Return NameOf([TaskSummaryViewName])
    End Function
    Public Shared Function [TaskSummaryViewTitle]() As String
        Return NameOf([TaskSummaryViewTitle])
    End Function
    Public Shared Function [TaxonomyMultiType]() As String
        Return NameOf([TaxonomyMultiType])
    End Function
    Public Shared Function [TaxonomyType]() As String
        Return NameOf([TaxonomyType])
    End Function
    Public Shared Function [TemplateDataFolder]() As String
        Return NameOf([TemplateDataFolder])
    End Function
    Public Shared Function [TemplateNameLabel]() As String
        Return NameOf([TemplateNameLabel])
    End Function
    Public Shared Function [TemplateOptionLabel]() As String
        Return NameOf([TemplateOptionLabel])
    End Function
    Public Shared Function [TemplateSettingsTitle]() As String
        Return NameOf([TemplateSettingsTitle])
    End Function
    Public Shared Function [TemplateTitlePrefix]() As String
        Return NameOf([TemplateTitlePrefix])
    End Function
    Public Shared Function [TermLoadError]() As String
        Return NameOf([TermLoadError])
    End Function
    Public Shared Function [TermLookupError]() As String
        Return NameOf([TermLookupError])
    End Function
    Public Shared Function [TermSeparator]() As String
        Return NameOf([TermSeparator])
    End Function
    Public Shared Function [TermSeparatorReplacement]() As String
        Return NameOf([TermSeparatorReplacement])
    End Function
    Public Shared Function [TextFieldType]() As String
        Return NameOf([TextFieldType])
    End Function
    Public Shared Function [TextType]() As String
        Return NameOf([TextType])
    End Function
    Public Shared Function [ThirdExcludedFieldType]() As String
        Return NameOf([ThirdExcludedFieldType])
    End Function
    Public Shared Function [ThirdSettingColumn]() As String
        Return NameOf([ThirdSettingColumn])
    End Function
    Public Shared Function [ThirdSettingLabel]() As String
        Return NameOf([ThirdSettingLabel])
    End Function
    Public Shared Function [ThisWizardDefines]() As String
        Return NameOf([ThisWizardDefines])
    End Function
    Public Shared Function [TimeFormat1]() As String
        Return NameOf([TimeFormat1])
    End Function
    Public Shared Function [TimeFormat10]() As String
        Return NameOf([TimeFormat10])
    End Function
    Public Shared Function [TimeFormat11]() As String
        Return NameOf([TimeFormat11])
    End Function
    Public Shared Function [TimeFormat12]() As String
        Return NameOf([TimeFormat12])
    End Function
    Public Shared Function [TimeFormat2]() As String
        Return NameOf([TimeFormat2])
    End Function
    Public Shared Function [TimeFormat3]() As String
        Return NameOf([TimeFormat3])
    End Function
    Public Shared Function [TimeFormat4]() As String
        Return NameOf([TimeFormat4])
    End Function
    Public Shared Function [TimeFormat5]() As String
        Return NameOf([TimeFormat5])
    End Function
    Public Shared Function [TimeFormat6]() As String
        Return NameOf([TimeFormat6])
    End Function
    Public Shared Function [TimeFormat7]() As String
        Return NameOf([TimeFormat7])
    End Function
    Public Shared Function [TimeFormat8]() As String
        Return NameOf([TimeFormat8])
    End Function
    Public Shared Function [TimeFormat9]() As String
        Return NameOf([TimeFormat9])
    End Function
    Public Shared Function [TitleColumn]() As String
        Return NameOf([TitleColumn])
    End Function
    Public Shared Function [TitleParameter]() As String
        Return NameOf([TitleParameter])
    End Function
    Public Shared Function [TodayToken]() As String
        Return NameOf([TodayToken])
    End Function
    Public Shared Function [TooManyItemsMessage]() As String
        Return NameOf([TooManyItemsMessage])
    End Function
    Public Shared Function [TopLevelFolderOnlyLabel]() As String
        Return NameOf([TopLevelFolderOnlyLabel])
    End Function
    Public Shared Function [TopLevelFolderOnlyNo]() As String
        Return NameOf([TopLevelFolderOnlyNo])
    End Function
    Public Shared Function [TopLevelFolderOnlyYes]() As String
        Return NameOf([TopLevelFolderOnlyYes])
    End Function
    Public Shared Function [TopLevelOnlyLabel]() As String
        Return NameOf([TopLevelOnlyLabel])
    End Function
    Public Shared Function [TopLevelOnlyNo]() As String
        Return NameOf([TopLevelOnlyNo])
    End Function
    Public Shared Function [TopLevelOnlyYes]() As String
        Return NameOf([TopLevelOnlyYes])
    End Function
    Public Shared Function [TrueTag]() As String
        Return NameOf([TrueTag])
    End Function
    Public Shared Function [TrueText]() As String
        Return NameOf([TrueText])
    End Function
    Public Shared Function [TxtFileNameName]() As String
        Return NameOf([TxtFileNameName])
    End Function
    Public Shared Function [UnbalancedBracketsMessage]() As String
        Return NameOf([UnbalancedBracketsMessage])
    End Function
    Public Shared Function [Underscore]() As String
        Return NameOf([Underscore])
    End Function
    Public Shared Function [Update]() As String
        Return NameOf([Update])
    End Function
    Public Shared Function [UpdateAllText]() As String
        Return NameOf([UpdateAllText])
    End Function
    Public Shared Function [UpdateAndSuppressVersionAction]() As String
        Return NameOf([UpdateAndSuppressVersionAction])
    End Function
    Public Shared Function [UpdateBatchFieldsOption]() As String
        Return NameOf([UpdateBatchFieldsOption])
    End Function
    Public Shared Function [UpdateFailed]() As String
        Return NameOf([UpdateFailed])
    End Function
    Public Shared Function [UpdateItemText]() As String
        Return NameOf([UpdateItemText])
    End Function
    Public Shared Function [UpdateModeTitle]() As String
        Return NameOf([UpdateModeTitle])
    End Function
    Public Shared Function [UpdateProfile]() As String
        Return NameOf([UpdateProfile])
    End Function
    Public Shared Function [UpdateRowValueFailed]() As String
        Return NameOf([UpdateRowValueFailed])
    End Function
    Public Shared Function [UpdateTaskType]() As String
        Return NameOf([UpdateTaskType])
    End Function
    Public Shared Function [UpdatingStatus]() As String
        Return NameOf([UpdatingStatus])
    End Function
    Public Shared Function [UseDefaultValueOption]() As String
        Return NameOf([UseDefaultValueOption])
    End Function
    Public Shared Function [UserColumn]() As String
        Return NameOf([UserColumn])
    End Function
    Public Shared Function [UserCountQuery]() As String
        Return NameOf([UserCountQuery])
    End Function
    Public Shared Function [UserCountSuffix]() As String
        Return NameOf([UserCountSuffix])
    End Function
    Public Shared Function [UserCurrentOption]() As String
        Return NameOf([UserCurrentOption])
    End Function
    Public Shared Function [UserDataFolder]() As String
        Return NameOf([UserDataFolder])
    End Function
    Public Shared Function [UserDoNotChangeOption]() As String
        Return NameOf([UserDoNotChangeOption])
    End Function
    Public Shared Function [UserFilter]() As String
        Return NameOf([UserFilter])
    End Function
    Public Shared Function [UserMultiType]() As String
        Return NameOf([UserMultiType])
    End Function
    Public Shared Function [UsernameLabelName]() As String
        Return NameOf([UsernameLabelName])
    End Function
    Public Shared Function [UsernameLabelText]() As String
        Return NameOf([UsernameLabelText])
    End Function
    Public Shared Function [UserNameMacroKey]() As String
        Return NameOf([UserNameMacroKey])
    End Function
    Public Shared Function [UserPanelName]() As String
        Return NameOf([UserPanelName])
    End Function
    Public Shared Function [UserParameter]() As String
        Return NameOf([UserParameter])
    End Function
    Public Shared Function [UserSpecifyOption]() As String
        Return NameOf([UserSpecifyOption])
    End Function
    Public Shared Function [UserTemplateLabel]() As String
        Return NameOf([UserTemplateLabel])
    End Function
    Public Shared Function [UserType]() As String
        Return NameOf([UserType])
    End Function
    Public Shared Function [UseTemplateMetadataText]() As String
        Return NameOf([UseTemplateMetadataText])
    End Function
    Public Shared Function [ValidateButtonName]() As String
        Return NameOf([ValidateButtonName])
    End Function
    Public Shared Function [ValidateButtonText]() As String
        Return NameOf([ValidateButtonText])
    End Function
    Public Shared Function [ValidateRulesError]() As String
        Return NameOf([ValidateRulesError])
    End Function
    Public Shared Function [ValueChangedError]() As String
        Return NameOf([ValueChangedError])
    End Function
    Public Shared Function [ValueColumn]() As String
        Return NameOf([ValueColumn])
    End Function
    Public Shared Function [ValueHeader]() As String
        Return NameOf([ValueHeader])
    End Function
    Public Shared Function [ValueLabel]() As String
        Return NameOf([ValueLabel])
    End Function
    Public Shared Function [ValueListOperator]() As String
        Return NameOf([ValueListOperator])
    End Function
    Public Shared Function [ValueParameter]() As String
        Return NameOf([ValueParameter])
    End Function
    Public Shared Function [ValueRequired]() As String
        Return NameOf([ValueRequired])
    End Function
    Public Shared Function [ValueSuffix]() As String
        Return NameOf([ValueSuffix])
    End Function
    Public Shared Function [VersionActionLabel]() As String
        Return NameOf([VersionActionLabel])
    End Function
    Public Shared Function [VersionNotSuppressedText]() As String
        Return NameOf([VersionNotSuppressedText])
    End Function
    Public Shared Function [VersionSettingsTitle]() As String
        Return NameOf([VersionSettingsTitle])
    End Function
    Public Shared Function [VersionSuppressedText]() As String
        Return NameOf([VersionSuppressedText])
    End Function
    Public Shared Function [VerticalLine]() As String
        Return NameOf([VerticalLine])
    End Function
    Public Shared Function [ViewDescriptionKey]() As String
        Return NameOf([ViewDescriptionKey])
    End Function
    Public Shared Function [ViewFilter]() As String
        Return NameOf([ViewFilter])
    End Function
    Public Shared Function [ViewLoadError]() As String
        Return NameOf([ViewLoadError])
    End Function
    Public Shared Function [ViewOwnerProperty]() As String
        Return NameOf([ViewOwnerProperty])
    End Function
    Public Shared Function [ViewSampleMetadataButtonName]() As String
        Return NameOf([ViewSampleMetadataButtonName])
    End Function
    Public Shared Function [ViewSampleMetadataButtonText]() As String
        Return NameOf([ViewSampleMetadataButtonText])
    End Function
    Public Shared Function [ViewTitle]() As String
        Return NameOf([ViewTitle])
    End Function
    Public Shared Function [Wildcard]() As String
        Return NameOf([Wildcard])
    End Function
    Public Shared Function [WorkflowStatusSingleValue]() As String
        Return NameOf([WorkflowStatusSingleValue])
    End Function
    Public Shared Function [XlsExtension]() As String
        Return NameOf([XlsExtension])
    End Function
    Public Shared Function [XlsxExtension]() As String
        Return NameOf([XlsxExtension])
    End Function
    Public Shared Function [YesText]() As String
        Return NameOf([YesText])
    End Function
    Public Shared Function [μ]() As String
        Return NameOf([μ])
    End Function
    Public Shared Function [σ]() As String
        Return NameOf([σ])
    End Function
    Public Shared Function [Ύ]() As String
        Return NameOf([Ύ])
    End Function
    Public Shared Function [Д]() As String
        Return NameOf([Д])
    End Function
    Public Shared Function [К]() As String
        Return NameOf([К])
    End Function
    Public Shared Function [Л]() As String
        Return NameOf([Л])
    End Function
    Public Shared Function [М]() As String
        Return NameOf([М])
    End Function
    Public Shared Function [Ч]() As String
        Return NameOf([Ч])
    End Function
    Public Shared Function [Ш]() As String
        Return NameOf([Ш])
    End Function
    Public Shared Function [Ё]() As String
        Return NameOf([Ё])
    End Function
End Class
