using System;


namespace Pelvera.XPlica
{
    /// <summary>
    /// Specifies Name constraints based on SharePoint/File System.
    /// </summary>
    public enum NameOptions
    {
        /// <summary>
        /// Name constraints based on specified limits in the task.
        /// </summary>
        PreserveAfterEncoding,
        /// <summary>
        /// Name constraints will be followed based on destination(SharePoint) limits.
        /// </summary>
        SharePointEncodingRules,
        /// <summary>
        /// Name constraints will be followed based on destination(File System) limits.
        /// </summary>
        FileSystemEncodingRules,
        /// <summary>
        /// The name is read from a column of the metadata file (018's runner, TaskRunnerCore.CreateSiteAndFolders).</summary>
        TakeFromColumn,
        // 018's ListDetailsCache.SpecialFields (another version's name): the mapped column.
        Use = TakeFromColumn,
        /// <summary>
        /// The name given in the task (018's runner, TaskRunnerCore.CreateSiteAndFolders).</summary>
        SetManually,
        // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
        // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
        TakeNameFromList = TakeFromColumn,
        TakeNameFromFile = 5,
        definebyFilepathmapping = 6,
        // The names that 039's mapping templates window (ActivityLogExport.MappingSettingsForm) uses (another version's
        // vocabulary): an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        UseOriginalFile = PreserveAfterEncoding,
        UseExistingName = PreserveAfterEncoding,
        UpdateWithSharePointValue = SharePointEncodingRules,
        UseNewName = SetManually,
        Changeto = SetManually,
        Prefixwith = 7,
        ReplaceFilename = 8,
        // The names that 039's template mappings window (ActivityLogReports.PermissionsForm) uses (another version's
        // vocabulary: fixed value, source data, alternate/SQL value, not updated) joined to this model's values.
        AsStaticText = SetManually, SetAsFixedValue = SetManually, AsXtract = TakeFromColumn, ImportValuesFromContentAsPerXMLMapping = TakeFromColumn, AsFile = TakeNameFromFile, SQLMapping = TakeNameFromList,
        // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
        // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        DefaultName = 9,
        UseExistingValue = PreserveAfterEncoding,
        UseSelectedColumns = TakeFromColumn
    }

    /// <summary>
    /// Specifies content type options from SharePoint.
    /// </summary>
    public enum ContentTypeOptions
    {
        /// <summary>
        /// Content type metadata was available with the source.
        /// </summary>
        FromSource,
        /// <summary>
        /// Content type metadata will be picked from SharePoint.
        /// </summary>
        FromSharePoint,
        /// <summary>
        /// Content type metadata will not be imported.
        /// </summary>
        DoNotImport,
        /// <summary>
        /// Content type metadata will be mapped to an existing SharePoint content type.
        /// </summary>
        MapToExisting,
        /// <summary>
        /// Content type metadata will be mapped to a content type column in SharePoint.
        /// </summary>
        SharePointColumn,
        // 018's ListDetailsCache.SpecialFields (another version's name): the mapped column.
        RetainExistingMapping = SharePointColumn,
        /// <summary>
        /// Content type is taken from a column of the external metadata source (ListDetailsCache in 018).
        /// </summary>
        ExternalColumn,
        // The names that 039's task wizard pages use; the content type page reads the option list's index + 1 as the value
        // (AssignContent, ClearContent, AssignMetadata = 1, 2, 3).
        NoChange = FromSource,
        AlwaysUseDefault = FromSource,
        AssignContent = FromSharePoint,
        SpecificContentType = FromSharePoint,
        ClearContent = DoNotImport,
        AssignMetadata = MapToExisting,
        // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
        // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
        ApplyNone = DoNotImport,
        ApplyStaticValues = FromSharePoint,
        ApplySourceValue = FromSource,
        ApplyDefaultContentTypeOfList = SharePointColumn,
        // The names that 039's publish wizard content type page uses (its option list read as index + 1 like the task
        // wizard's page: Specify, None, MetadataBased = 1, 2, 3; All = its default radio).
        All = FromSource,
        Specify = FromSharePoint,
        None = DoNotImport,
        MetadataBased = MapToExisting,
        // The names that 039's mapping templates window (ActivityLogExport.MappingSettingsForm) uses (another version's
        // vocabulary): an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        Default = FromSource,
        UseDefaultContentType = SharePointColumn,
        UseExistingContentType = MapToExisting,
        UseNewContentType = FromSharePoint,
        AlternateValue = FromSharePoint,
        Changeto = FromSharePoint,
        NotApply = DoNotImport,
        Prefixwith = 6,
        Suffixwith = 7,
        // The names that 039's publish wizard mapping templates page (ExportWizard.MappingTemplatesPage) uses for its default
        // templates: aliases.
        CreateNew = FromSharePoint,
        // The name that 039's export template wizard (ExportTemplateWizard TemplateSettingsPage) uses for its default
        // column template: the list's default content type.
        UseSharePointDefault = SharePointColumn,
        // The names that 039's template mappings window (ActivityLogReports.PermissionsForm) uses (another version's
        // vocabulary: fixed value, source data, alternate/SQL value, not updated) joined to this model's values.
        DoNotUpdate = FromSource, FixedValue = FromSharePoint, AsStaticText = FromSharePoint, ImportValuesFromContentAsPerXMLMapping = ExternalColumn, AsReadOnly = ExternalColumn, SQLMapping = MapToExisting, UseXTRACTDefault = MapToExisting,
        // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
        // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        CustomContentType = FromSharePoint,
        UseExistingValue = FromSource,
        UseSelectedColumns = ExternalColumn,
        Skip = DoNotImport
    }

    /// <summary>
    /// Specifies approver comments options from SharePoint
    /// </summary>
    public enum ApproverCommentOptions
    {
        /// <summary>
        /// Approver comments metadata was available with the source.
        /// </summary>
        FromSource,
        /// <summary>
        /// Approver comments will be picked from SharePoint.
        /// </summary>
        FromSharePoint,
        /// <summary>
        /// Approver comments will be imported to a SharePoint column.
        /// </summary>
        SharePointColumn,
        /// <summary>
        /// Approver comments are not imported (018's runner, TaskRunnerCore.ExportFolder and .ContentTypeAndComments).</summary>
        DoNotImport,
        // The names that 039's mapping templates window (ActivityLogExport.MappingSettingsForm) uses (another version's
        // vocabulary): an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        Changeto = FromSharePoint,
        Prefixwith = 4,
        Suffixwith = 5,
        // The names that 039's template mappings window (ActivityLogReports.PermissionsForm) uses (another version's
        // vocabulary: fixed value, source data, alternate/SQL value, not updated) joined to this model's values.
        AsStaticText = FromSharePoint, AsXtract = FromSource, AsSpecific = SharePointColumn
    }

    /// <summary>
    /// Specifies date options from SharePoint/File System.
    /// </summary>
    public enum SystemDateUpdateOptions
    {
        /// <summary>
        /// SharePoint dates will be updated with the corresponding dates.
        /// </summary>
        SharePointColumn,
        // 018's ListDetailsCache.SpecialFields (another version's name): the mapped column.
        Use = SharePointColumn,
        /// <summary>
        /// File System dates will be updated with the corresponding dates.
        /// </summary>
        FileSystemColumn,
        /// <summary>
        /// Specified in the task.
        /// </summary>
        NotApplicable,
        /// <summary>
        /// Dates are taken from a column of the external metadata source (ListDetailsCache in 018).
        /// </summary>
        ExternalColumn,
        /// <summary>
        /// A date given in the task (018's runner, TaskRunnerCore.SystemDates and .SystemDatesAndUsers).</summary>
        Specified,
        // The names that 039's task wizard pages use.
        None = NotApplicable,
        NotAssigned = NotApplicable,
        AssignFromSource = SharePointColumn,
        AssignFromMetadataFile = ExternalColumn,
        SpecificDate = Specified,
        ImportString = Specified,
        // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
        // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
        TakeFromSingleColumn = ExternalColumn,
        Source = SharePointColumn,
        DoNotMigrate = NotApplicable,
        TakeFromList = 5,
        // The names that 039's publish wizard date page uses: the date from a column of the metadata file, and the
        // current date (a value of its own: no date of the source or the file is set).
        CreatedDate = ExternalColumn,
        CurrentDate = 6,
        // The names that 039's mapping templates window (ActivityLogExport.MappingSettingsForm) uses (another version's
        // vocabulary): an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        Import = SharePointColumn,
        UseLastUpdatedDate = SharePointColumn,
        Default = NotApplicable,
        NotApply = NotApplicable,
        AlternateValue = Specified,
        Changeto = Specified,
        UseCurrentSystemDateAndTime = CurrentDate,
        SystemDate = CurrentDate,
        Prefixwith = 7,
        // The names that 039's publish wizard mapping templates page (ExportWizard.MappingTemplatesPage) uses for its default
        // templates: aliases.
        BasedOnColumn = SharePointColumn,
        DoNotModify = NotApplicable,
        // The name that 039's export template wizard (ExportTemplateWizard TemplateSettingsPage) uses for its default
        // column template: the date of the item's own properties.
        PickFromFileFolderProperties = SharePointColumn,
        // The names that 039's template mappings window (ActivityLogReports.PermissionsForm) uses (another version's
        // vocabulary: fixed value, source data, alternate/SQL value, not updated) joined to this model's values.
        DoNotUpdate = NotApplicable, SetAsFixedValue = Specified, AsStaticText = Specified, ImportValuesFromContentAsPerXMLMapping = ExternalColumn, AsOrigin = ExternalColumn, SQLMapping = TakeFromList, AsSpecific = TakeFromList,
        // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
        // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        CustomDate = Specified,
        UseExistingValue = SharePointColumn,
        UseSelectedColumns = ExternalColumn,
        SetToDefaultDate = NotApplicable
    }

    /// <summary>
    /// Specifies System user options from SharePoint/File System.
    /// </summary>
    public enum SystemUserUpdateOptions
    {
        /// <summary>
        /// SharePoint users will be updated
        /// </summary>
        SharePointColumn,
        // 018's ListDetailsCache.SpecialFields (another version's name): the mapped column.
        Use = SharePointColumn,
        /// <summary>
        /// File System users will be updated
        /// </summary>
        FileSystemColumn,
        /// <summary>
        /// Users will not get applied.
        /// </summary>
        NotApplicable,
        /// <summary>
        /// Users are taken from a column of the external metadata source (ListDetailsCache in 018).
        /// </summary>
        ExternalColumn,
        /// <summary>
        /// A user given in the task (018's runner, TaskRunnerCore.SystemDatesAndUsers and .SystemUserMapping).</summary>
        Specified,
        // The names that 039's task wizard pages use.
        None = NotApplicable,
        SpecificUser = Specified,
        LookupFromAD = Specified,
        // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
        // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
        TakeFromSingleColumn = ExternalColumn,
        Source = SharePointColumn,
        DoNotMigrate = NotApplicable,
        TakeFromList = 5,
        // The names that 039's publish wizard date page uses: the date from a column of the metadata file, and the
        // current date (a value of its own: no date of the source or the file is set).
        CreatedDate = ExternalColumn,
        CurrentDate = 6,
        // The names that 039's mapping templates window (ActivityLogExport.MappingSettingsForm) uses (another version's
        // vocabulary): an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        Import = SharePointColumn,
        Default = NotApplicable,
        NotApply = NotApplicable,
        UseDefault = NotApplicable,
        AlternateValue = Specified,
        Changeto = Specified,
        UseCurrentUserDetails = 7,
        SystemUser = 7,
        Prefixwith = 8,
        // The names that 039's publish wizard mapping templates page (ExportWizard.MappingTemplatesPage) uses for its default
        // templates: aliases.
        FixedValue = Specified,
        DoNotModify = NotApplicable,
        // The name that 039's export template wizard (ExportTemplateWizard TemplateSettingsPage) uses for its default
        // column template: the SharePoint user column.
        UseSharePointUser = SharePointColumn,
        // The names that 039's template mappings window (ActivityLogReports.PermissionsForm) uses (another version's
        // vocabulary: fixed value, source data, alternate/SQL value, not updated) joined to this model's values.
        DoNotUpdate = NotApplicable, SetAsFixedValue = Specified, AsStaticText = Specified, ImportValuesFromContentAsPerXMLMapping = ExternalColumn, AsOrigin = ExternalColumn, SQLMapping = TakeFromList, AsSpecificUser = TakeFromList,
        // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
        // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        CustomUser = Specified,
        UseExistingValue = SharePointColumn,
        UseSelectedColumns = ExternalColumn,
        Skip = NotApplicable
    }

    /// <summary>
    /// Specifies content approval status options from SharePoint.
    /// </summary>
    public enum ContentApprovalStatusOptions
    {
        /// <summary>
        /// Approval status metadata was available with the source.
        /// </summary>
        FromSource,
        /// <summary>
        /// Approval status metadata will be mapped to an existing SharePoint moderation
        /// status(Pending, approved or, rejected).
        /// </summary>
        FromSharePoint,
        /// <summary>
        /// Approval status metadata will not be imported.
        /// </summary>
        DoNotImport,
        // 018's TaskRunnerCore.UpdateSystemData (another version's name): not applicable = not imported.
        NA = DoNotImport,
        /// <summary>
        /// Approval status metadata will be mapped to an existing SharePoint moderation
        /// status(Pending, approved or, rejected).
        /// </summary>
        MapToExisting,
        /// <summary>
        /// Approval status metadata will be mapped to a status column in SharePoint.
        /// </summary>
        SharePointColumn,
        // The names that 039's mapping templates window (ActivityLogExport.MappingSettingsForm) uses (another version's
        // vocabulary): an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        NotApply = DoNotImport,
        Prefixwith = 5,
        Suffixwith = 6,
        // The names that 039's template mappings window (ActivityLogReports.PermissionsForm) uses (another version's
        // vocabulary: fixed value, source data, alternate/SQL value, not updated) joined to this model's values.
        DoNotUpdate = DoNotImport, AsOrigin = FromSource, AsSpecific = FromSharePoint
    }

    /// <summary>
    /// Chooses whether a shared check-in comment is applied to imported items. FromSource is the
    /// first member, so it is the value an unset field or a missing XML attribute takes.
    /// </summary>
    public enum CheckInCommentOptions
    {
        /// <summary>
        /// Common Check In Comments will be applied on imported items.
        /// </summary>
        FromSource,
        // 018's ListDetailsCache.SpecialFields (another version's name): the mapped column.
        RetainExistingMapping = FromSource,
        /// <summary>
        /// Common Check In Comments will not applied on imported items
        /// </summary>
        DoNotImport,
        // The names that 039's task wizard pages use: a comment given in the task (SpecificComment) has no value here.
        SpecificComment,
        AlwaysUseDefault = FromSource,
        // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
        // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
        None = DoNotImport,
        Staticvalue = SpecificComment,
        Destinationonly = 3,
        Append = 4,
        // The names that 039's mapping templates window (ActivityLogExport.MappingSettingsForm) uses (another version's
        // vocabulary): an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        Default = FromSource,
        UseExistingCheckInComment = FromSource,
        UseXPlicaCheckInComment = DoNotImport,
        UseNewCheckInComment = SpecificComment,
        AlternateValue = SpecificComment,
        Changeto = SpecificComment,
        Prefixwith = 5,
        Suffixwith = Append,
        // The names that 039's publish wizard mapping templates page (ExportWizard.MappingTemplatesPage) uses for its default
        // templates: aliases.
        FixedValue = SpecificComment,
        // The name that 039's export template wizard (ExportTemplateWizard TemplateSettingsPage) uses for its default
        // column template: added to the existing comment.
        AddToExistingCheckIn = Append,
        // The names that 039's template mappings window (ActivityLogReports.PermissionsForm) uses (another version's
        // vocabulary: fixed value, source data, alternate/SQL value, not updated) joined to this model's values.
        DoNotUpdate = DoNotImport, AsStaticText = SpecificComment, AsXtract = FromSource, ImportValuesFromContentAsPerXMLMapping = FromSource, AsSpecific = Destinationonly, SQLMapping = Destinationonly,
        // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
        // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        DefaultComments = SpecificComment,
        SkipComments = DoNotImport,
        CommentsFromFile = FromSource,
        SkipActionIfNoCheckInComments = 6
    }

    // Type of the Alternate value - File/Folder Created/Modified by/date
    public enum AlternatevlaueType
    {
        /// <summary>
        /// Specifies alternate value for Document Created By.
        /// </summary>
        FileCreatedBy,

        /// <summary>
        /// Specifies alternate value for Document Modified By.
        /// </summary>
        FileModifiedBy,

        /// <summary>
        /// Specifies alternate value for Document Created Date.
        /// </summary>
        FileCreatedDate,

        /// <summary>
        /// Specifies alternate value for Document Modified Date.
        /// </summary>
        FileModifiedDate,

        /// <summary>
        /// Specifies alternate value for Folder Created By.
        /// </summary>
        FolderCreatedBy,

        /// <summary>
        /// Specifies alternate value for Folder Modified By.
        /// </summary>
        FolderModifiedBy,

        /// <summary>
        /// Specifies alternate value for Folder Created Date.
        /// </summary>
        FolderCreatedDate,

        /// <summary>
        /// Specifies alternate value for Folder Modified Date.
        /// </summary>
        FolderModifiedDate,
        // The names that 039's mapping templates window (ActivityLogExport.MappingSettingsForm) uses (another version's
        // vocabulary): an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        SystemAccount = 8,
        UserInformationList = 9,
        LookupListValue = 10,
        // The names that 039's template mappings window (ActivityLogReports.PermissionsForm) uses (another version's
        // vocabulary: fixed value, source data, alternate/SQL value, not updated) joined to this model's values.
        LoginName = 11, DisplayName = 12
    }
}
