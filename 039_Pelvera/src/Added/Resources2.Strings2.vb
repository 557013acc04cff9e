' String table that the code reads and that no file holds: each member returns its own name (placeholder).

Namespace Resources2
    Friend NotInheritable Class Strings2
        Public Shared Function [AuthorColumnName]() As String
            Return NameOf([AuthorColumnName])
        End Function
        Public Shared Function [AuthorField]() As String
            Return NameOf([AuthorField])
        End Function
        Public Shared Function [CategoryColumnName]() As String
            Return NameOf([CategoryColumnName])
        End Function
        Public Shared Function [CategoryField]() As String
            Return NameOf([CategoryField])
        End Function
        Public Shared Function [ChannelColumnName]() As String
            Return NameOf([ChannelColumnName])
        End Function
        Public Shared Function [ChecksumColumnName]() As String
            Return NameOf([ChecksumColumnName])
        End Function
        Public Shared Function [CreatedColumnName]() As String
            Return NameOf([CreatedColumnName])
        End Function
        Public Shared Function [CreatedField]() As String
            Return NameOf([CreatedField])
        End Function
        Public Shared Function [DataColumnKey]() As String
            Return NameOf([DataColumnKey])
        End Function
        Public Shared Function [DepthColumnName]() As String
            Return NameOf([DepthColumnName])
        End Function
        Public Shared Function [DepthField]() As String
            Return NameOf([DepthField])
        End Function
        Public Shared Function [DepthHeader]() As String
            Return NameOf([DepthHeader])
        End Function
        Public Shared Function [DetailPanelName]() As String
            Return NameOf([DetailPanelName])
        End Function
        Public Shared Function [DetailsTreeName]() As String
            Return NameOf([DetailsTreeName])
        End Function
        Public Shared Function [EncodingColumnName]() As String
            Return NameOf([EncodingColumnName])
        End Function
        Public Shared Function [EncodingField]() As String
            Return NameOf([EncodingField])
        End Function
        Public Shared Function [EncodingHeader]() As String
            Return NameOf([EncodingHeader])
        End Function
        Public Shared Function [FormatColumnName]() As String
            Return NameOf([FormatColumnName])
        End Function
        Public Shared Function [GetActionPanelName]() As String
            Return NameOf([GetActionPanelName])
        End Function
        Public Shared Function [GetActionSeparatorName]() As String
            Return NameOf([GetActionSeparatorName])
        End Function
        Public Shared Function [GetBannerLabelName]() As String
            Return NameOf([GetBannerLabelName])
        End Function
        Public Shared Function [GetBannerLabelText]() As String
            Return NameOf([GetBannerLabelText])
        End Function
        Public Shared Function [GetBannerSeparatorName]() As String
            Return NameOf([GetBannerSeparatorName])
        End Function
        Public Shared Function [GetBannerText]() As String
            Return NameOf([GetBannerText])
        End Function
        Public Shared Function [GetCancelButtonText]() As String
            Return NameOf([GetCancelButtonText])
        End Function
        Public Shared Function [GetCloseButtonName]() As String
            Return NameOf([GetCloseButtonName])
        End Function
        Public Shared Function [GetConflictLabelText]() As String
            Return NameOf([GetConflictLabelText])
        End Function
        Public Shared Function [GetConflictPanelName]() As String
            Return NameOf([GetConflictPanelName])
        End Function
        Public Shared Function [GetContentPanelName]() As String
            Return NameOf([GetContentPanelName])
        End Function
        Public Shared Function [GetCreateOptionBannerText]() As String
            Return NameOf([GetCreateOptionBannerText])
        End Function
        Public Shared Function [GetCreateOptionDialogTitle]() As String
            Return NameOf([GetCreateOptionDialogTitle])
        End Function
        Public Shared Function [GetCreateOptionTraversalText]() As String
            Return NameOf([GetCreateOptionTraversalText])
        End Function
        Public Shared Function [GetCreateTopLevelFolderLabelName]() As String
            Return NameOf([GetCreateTopLevelFolderLabelName])
        End Function
        Public Shared Function [GetCreateTopLevelFolderLabelText]() As String
            Return NameOf([GetCreateTopLevelFolderLabelText])
        End Function
        Public Shared Function [GetCreateTopLevelFolderPanelName]() As String
            Return NameOf([GetCreateTopLevelFolderPanelName])
        End Function
        Public Shared Function [GetDialogFontName]() As String
            Return NameOf([GetDialogFontName])
        End Function
        Public Shared Function [GetDialogTitle]() As String
            Return NameOf([GetDialogTitle])
        End Function
        Public Shared Function [GetFolderDescriptionPictureBoxName]() As String
            Return NameOf([GetFolderDescriptionPictureBoxName])
        End Function
        Public Shared Function [GetFolderDescriptionToolTipKey]() As String
            Return NameOf([GetFolderDescriptionToolTipKey])
        End Function
        Public Shared Function [GetFolderImportDialogName]() As String
            Return NameOf([GetFolderImportDialogName])
        End Function
        Public Shared Function [GetFolderImportDialogText]() As String
            Return NameOf([GetFolderImportDialogText])
        End Function
        Public Shared Function [GetFolderTraversalLabelName]() As String
            Return NameOf([GetFolderTraversalLabelName])
        End Function
        Public Shared Function [GetFolderTraversalLabelText]() As String
            Return NameOf([GetFolderTraversalLabelText])
        End Function
        Public Shared Function [GetFolderTraversalOptionPanelName]() As String
            Return NameOf([GetFolderTraversalOptionPanelName])
        End Function
        Public Shared Function [GetFullStructureMode]() As String
            Return NameOf([GetFullStructureMode])
        End Function
        Public Shared Function [GetHeaderPanelName]() As String
            Return NameOf([GetHeaderPanelName])
        End Function
        Public Shared Function [GetIgnoreStructureMode]() As String
            Return NameOf([GetIgnoreStructureMode])
        End Function
        Public Shared Function [GetIgnoreStructureOptionName]() As String
            Return NameOf([GetIgnoreStructureOptionName])
        End Function
        Public Shared Function [GetIgnoreStructureOptionText]() As String
            Return NameOf([GetIgnoreStructureOptionText])
        End Function
        Public Shared Function [GetImportFullStructureOptionName]() As String
            Return NameOf([GetImportFullStructureOptionName])
        End Function
        Public Shared Function [GetImportFullStructureOptionText]() As String
            Return NameOf([GetImportFullStructureOptionText])
        End Function
        Public Shared Function [GetImportModeFullStructureText]() As String
            Return NameOf([GetImportModeFullStructureText])
        End Function
        Public Shared Function [GetImportModeIgnoreStructureText]() As String
            Return NameOf([GetImportModeIgnoreStructureText])
        End Function
        Public Shared Function [GetImportModeSubFoldersOnlyText]() As String
            Return NameOf([GetImportModeSubFoldersOnlyText])
        End Function
        Public Shared Function [GetImportModeTopLevelOnlyText]() As String
            Return NameOf([GetImportModeTopLevelOnlyText])
        End Function
        Public Shared Function [GetImportSubFoldersOnlyOptionName]() As String
            Return NameOf([GetImportSubFoldersOnlyOptionName])
        End Function
        Public Shared Function [GetImportSubFoldersOnlyOptionText]() As String
            Return NameOf([GetImportSubFoldersOnlyOptionText])
        End Function
        Public Shared Function [GetImportTopLevelOnlyOptionName]() As String
            Return NameOf([GetImportTopLevelOnlyOptionName])
        End Function
        Public Shared Function [GetImportTopLevelOnlyOptionText]() As String
            Return NameOf([GetImportTopLevelOnlyOptionText])
        End Function
        Public Shared Function [GetMergeOptionName]() As String
            Return NameOf([GetMergeOptionName])
        End Function
        Public Shared Function [GetMergeText]() As String
            Return NameOf([GetMergeText])
        End Function
        Public Shared Function [GetNameColumnName]() As String
            Return NameOf([GetNameColumnName])
        End Function
        Public Shared Function [GetNoText]() As String
            Return NameOf([GetNoText])
        End Function
        Public Shared Function [GetNoToCreateOptionName]() As String
            Return NameOf([GetNoToCreateOptionName])
        End Function
        Public Shared Function [GetOkButtonName]() As String
            Return NameOf([GetOkButtonName])
        End Function
        Public Shared Function [GetOkButtonText]() As String
            Return NameOf([GetOkButtonText])
        End Function
        Public Shared Function [GetOptionsPanelName]() As String
            Return NameOf([GetOptionsPanelName])
        End Function
        Public Shared Function [GetReplaceOptionName]() As String
            Return NameOf([GetReplaceOptionName])
        End Function
        Public Shared Function [GetReplaceText]() As String
            Return NameOf([GetReplaceText])
        End Function
        Public Shared Function [GetSkipOptionName]() As String
            Return NameOf([GetSkipOptionName])
        End Function
        Public Shared Function [GetSkipText]() As String
            Return NameOf([GetSkipText])
        End Function
        Public Shared Function [GetSubFoldersOnlyMode]() As String
            Return NameOf([GetSubFoldersOnlyMode])
        End Function
        Public Shared Function [GetTopLevelOnlyMode]() As String
            Return NameOf([GetTopLevelOnlyMode])
        End Function
        Public Shared Function [GetTraversalText]() As String
            Return NameOf([GetTraversalText])
        End Function
        Public Shared Function [GetTypeLabelName]() As String
            Return NameOf([GetTypeLabelName])
        End Function
        Public Shared Function [GetYesText]() As String
            Return NameOf([GetYesText])
        End Function
        Public Shared Function [GetYesToCreateOptionName]() As String
            Return NameOf([GetYesToCreateOptionName])
        End Function
        Public Shared Function [GroupColumnName]() As String
            Return NameOf([GroupColumnName])
        End Function
        Public Shared Function [LanguageColumnName]() As String
            Return NameOf([LanguageColumnName])
        End Function
        Public Shared Function [LanguageField]() As String
            Return NameOf([LanguageField])
        End Function
        Public Shared Function [LanguageHeader]() As String
            Return NameOf([LanguageHeader])
        End Function
        Public Shared Function [LengthColumnName]() As String
            Return NameOf([LengthColumnName])
        End Function
        Public Shared Function [LocationColumnName]() As String
            Return NameOf([LocationColumnName])
        End Function
        Public Shared Function [ModifiedColumnName]() As String
            Return NameOf([ModifiedColumnName])
        End Function
        Public Shared Function [ModifiedField]() As String
            Return NameOf([ModifiedField])
        End Function
        Public Shared Function [ModifiedHeader]() As String
            Return NameOf([ModifiedHeader])
        End Function
        Public Shared Function [NextRowCellKey]() As String
            Return NameOf([NextRowCellKey])
        End Function
        Public Shared Function [NoteHeader]() As String
            Return NameOf([NoteHeader])
        End Function
        Public Shared Function [NumberColumnName]() As String
            Return NameOf([NumberColumnName])
        End Function
        Public Shared Function [NumberField]() As String
            Return NameOf([NumberField])
        End Function
        Public Shared Function [OrderColumnName]() As String
            Return NameOf([OrderColumnName])
        End Function
        Public Shared Function [OwnerColumnName]() As String
            Return NameOf([OwnerColumnName])
        End Function
        Public Shared Function [ParentColumnName]() As String
            Return NameOf([ParentColumnName])
        End Function
        Public Shared Function [ParentField]() As String
            Return NameOf([ParentField])
        End Function
        Public Shared Function [ParentHeader]() As String
            Return NameOf([ParentHeader])
        End Function
        Public Shared Function [PathColumnName]() As String
            Return NameOf([PathColumnName])
        End Function
        Public Shared Function [PathField]() As String
            Return NameOf([PathField])
        End Function
        Public Shared Function [PriorityColumnName]() As String
            Return NameOf([PriorityColumnName])
        End Function
        Public Shared Function [PriorityField]() As String
            Return NameOf([PriorityField])
        End Function
        Public Shared Function [RatingColumnName]() As String
            Return NameOf([RatingColumnName])
        End Function
        Public Shared Function [ReferenceColumnName]() As String
            Return NameOf([ReferenceColumnName])
        End Function
        Public Shared Function [RegionColumnName]() As String
            Return NameOf([RegionColumnName])
        End Function
        Public Shared Function [RemoveColumnName]() As String
            Return NameOf([RemoveColumnName])
        End Function
        Public Shared Function [RemoveField]() As String
            Return NameOf([RemoveField])
        End Function
        Public Shared Function [ScopeColumnName]() As String
            Return NameOf([ScopeColumnName])
        End Function
        Public Shared Function [SizeColumnName]() As String
            Return NameOf([SizeColumnName])
        End Function
        Public Shared Function [SourceColumnName]() As String
            Return NameOf([SourceColumnName])
        End Function
        Public Shared Function [SourceField]() As String
            Return NameOf([SourceField])
        End Function
        Public Shared Function [SourceHeader]() As String
            Return NameOf([SourceHeader])
        End Function
        Public Shared Function [StatusColumnName]() As String
            Return NameOf([StatusColumnName])
        End Function
        Public Shared Function [StatusField]() As String
            Return NameOf([StatusField])
        End Function
        Public Shared Function [TagColumnName]() As String
            Return NameOf([TagColumnName])
        End Function
        Public Shared Function [TagField]() As String
            Return NameOf([TagField])
        End Function
        Public Shared Function [TagHeader]() As String
            Return NameOf([TagHeader])
        End Function
        Public Shared Function [TitleColumnName]() As String
            Return NameOf([TitleColumnName])
        End Function
        Public Shared Function [TitleField]() As String
            Return NameOf([TitleField])
        End Function
        Public Shared Function [TypeColumnName]() As String
            Return NameOf([TypeColumnName])
        End Function
        Public Shared Function [TypeField]() As String
            Return NameOf([TypeField])
        End Function
        Public Shared Function [UrlColumnName]() As String
            Return NameOf([UrlColumnName])
        End Function
        Public Shared Function [UrlField]() As String
            Return NameOf([UrlField])
        End Function
        Public Shared Function [VersionColumnName]() As String
            Return NameOf([VersionColumnName])
        End Function
        Public Shared Function [VersionHeader]() As String
            Return NameOf([VersionHeader])
        End Function
    End Class
End Namespace
