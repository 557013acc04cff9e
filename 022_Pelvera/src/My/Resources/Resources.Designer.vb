' Strongly typed access to the Resources resources (strings: their own names; images: blank placeholders).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property [AcceptError]() As String
            Get
                Return ResourceManager.GetString("AcceptError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Add]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Add", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [AddBracketToSelectedItemError]() As String
            Get
                Return ResourceManager.GetString("AddBracketToSelectedItemError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AddMetadataEntries]() As String
            Get
                Return ResourceManager.GetString("AddMetadataEntries", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AddRuleToFilterError]() As String
            Get
                Return ResourceManager.GetString("AddRuleToFilterError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AdvancedMode]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AdvancedMode", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [afterDateTime]() As String
            Get
                Return ResourceManager.GetString("afterDateTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [afterSource]() As String
            Get
                Return ResourceManager.GetString("afterSource", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [And]() As String
            Get
                Return ResourceManager.GetString("And", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AndButtonText]() As String
            Get
                Return ResourceManager.GetString("AndButtonText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AndButtonTextReplace]() As String
            Get
                Return ResourceManager.GetString("AndButtonTextReplace", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AndOpreationUse]() As String
            Get
                Return ResourceManager.GetString("AndOpreationUse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ApplicationTitle]() As String
            Get
                Return ResourceManager.GetString("ApplicationTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ApplyRuleZeroError]() As String
            Get
                Return ResourceManager.GetString("ApplyRuleZeroError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AppName]() As String
            Get
                Return ResourceManager.GetString("AppName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ApprovalStatus]() As String
            Get
                Return ResourceManager.GetString("ApprovalStatus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Approved]() As String
            Get
                Return ResourceManager.GetString("Approved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ApproverComments]() As String
            Get
                Return ResourceManager.GetString("ApproverComments", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [argumentsplitter]() As String
            Get
                Return ResourceManager.GetString("argumentsplitter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Arrow]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Arrow", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [AssignValueToFileButtonClick]() As String
            Get
                Return ResourceManager.GetString("AssignValueToFileButtonClick", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AssignValueToFolderButton_Click]() As String
            Get
                Return ResourceManager.GetString("AssignValueToFolderButton_Click", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [At_Logon]() As String
            Get
                Return ResourceManager.GetString("At_Logon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [At_Logon_Desc]() As String
            Get
                Return ResourceManager.GetString("At_Logon_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [At_System_startup]() As String
            Get
                Return ResourceManager.GetString("At_System_startup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [At_System_startup_desc]() As String
            Get
                Return ResourceManager.GetString("At_System_startup_desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Available_Database_0201]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Available_Database_0201", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [average]() As String
            Get
                Return ResourceManager.GetString("average", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [averagea]() As String
            Get
                Return ResourceManager.GetString("averagea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [averageaanswer]() As String
            Get
                Return ResourceManager.GetString("averageaanswer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [averageadescription]() As String
            Get
                Return ResourceManager.GetString("averageadescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [averageaexample]() As String
            Get
                Return ResourceManager.GetString("averageaexample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [averageasecondparameter]() As String
            Get
                Return ResourceManager.GetString("averageasecondparameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [averageasyntax]() As String
            Get
                Return ResourceManager.GetString("averageasyntax", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [averagedescription]() As String
            Get
                Return ResourceManager.GetString("averagedescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [averageexample]() As String
            Get
                Return ResourceManager.GetString("averageexample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [averageresult]() As String
            Get
                Return ResourceManager.GetString("averageresult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [averagesecondparameter]() As String
            Get
                Return ResourceManager.GetString("averagesecondparameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [averagesyntax1]() As String
            Get
                Return ResourceManager.GetString("averagesyntax1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [BaloonTipRunAsPwdEMessage]() As String
            Get
                Return ResourceManager.GetString("BaloonTipRunAsPwdEMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [BasicMode]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BasicMode", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [beforeDateTime]() As String
            Get
                Return ResourceManager.GetString("beforeDateTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [beforeRangeSource]() As String
            Get
                Return ResourceManager.GetString("beforeRangeSource", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [beforeSecondSource]() As String
            Get
                Return ResourceManager.GetString("beforeSecondSource", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [beforeSecondValue]() As String
            Get
                Return ResourceManager.GetString("beforeSecondValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [beforesource]() As String
            Get
                Return ResourceManager.GetString("beforesource", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [beforeValue]() As String
            Get
                Return ResourceManager.GetString("beforeValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Between]() As String
            Get
                Return ResourceManager.GetString("Between", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Between_Period]() As String
            Get
                Return ResourceManager.GetString("Between_Period", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [BNA]() As String
            Get
                Return ResourceManager.GetString("BNA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Boolean]() As String
            Get
                Return ResourceManager.GetString("Boolean", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [BrowseLevel]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BrowseLevel", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [Byte]() As String
            Get
                Return ResourceManager.GetString("Byte", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [bytes]() As String
            Get
                Return ResourceManager.GetString("bytes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CalculatedField]() As String
            Get
                Return ResourceManager.GetString("CalculatedField", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CannotVerifiyWebServiceAvailability]() As String
            Get
                Return ResourceManager.GetString("CannotVerifiyWebServiceAvailability", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cellcount]() As String
            Get
                Return ResourceManager.GetString("cellcount", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [centiframe]() As String
            Get
                Return ResourceManager.GetString("centiframe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CheckoutUser]() As String
            Get
                Return ResourceManager.GetString("CheckoutUser", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Choice]() As String
            Get
                Return ResourceManager.GetString("Choice", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CloseBracket]() As String
            Get
                Return ResourceManager.GetString("CloseBracket", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Colon]() As String
            Get
                Return ResourceManager.GetString("Colon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Comma]() As String
            Get
                Return ResourceManager.GetString("Comma", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Computed]() As String
            Get
                Return ResourceManager.GetString("Computed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [conditionPaste]() As String
            Get
                Return ResourceManager.GetString("conditionPaste", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CONNECTION_ESTABLISH]() As String
            Get
                Return ResourceManager.GetString("CONNECTION_ESTABLISH", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ContentApprovalStatus]() As String
            Get
                Return ResourceManager.GetString("ContentApprovalStatus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [contenttype]() As String
            Get
                Return ResourceManager.GetString("contenttype", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [count]() As String
            Get
                Return ResourceManager.GetString("count", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [countanswer]() As String
            Get
                Return ResourceManager.GetString("countanswer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [countdescription]() As String
            Get
                Return ResourceManager.GetString("countdescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [countexample]() As String
            Get
                Return ResourceManager.GetString("countexample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [countsecondparameter]() As String
            Get
                Return ResourceManager.GetString("countsecondparameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [countsyntax]() As String
            Get
                Return ResourceManager.GetString("countsyntax", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Created]() As String
            Get
                Return ResourceManager.GetString("Created", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CreatedBy]() As String
            Get
                Return ResourceManager.GetString("CreatedBy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CreatedBycolumnhasbeenremoved]() As String
            Get
                Return ResourceManager.GetString("CreatedBycolumnhasbeenremoved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CreatedDisplay]() As String
            Get
                Return ResourceManager.GetString("CreatedDisplay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CreatorDisplay]() As String
            Get
                Return ResourceManager.GetString("CreatorDisplay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CredentialNotFoundBaloonTip1]() As String
            Get
                Return ResourceManager.GetString("CredentialNotFoundBaloonTip1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CredentialNotFoundBaloonTip2]() As String
            Get
                Return ResourceManager.GetString("CredentialNotFoundBaloonTip2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CredentialSavingError]() As String
            Get
                Return ResourceManager.GetString("CredentialSavingError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CurrencyField]() As String
            Get
                Return ResourceManager.GetString("CurrencyField", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Daily]() As String
            Get
                Return ResourceManager.GetString("Daily", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DateAndTimeFieldCreated]() As String
            Get
                Return ResourceManager.GetString("DateAndTimeFieldCreated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DateAndTimeFieldModified]() As String
            Get
                Return ResourceManager.GetString("DateAndTimeFieldModified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DateFormat]() As String
            Get
                Return ResourceManager.GetString("DateFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dateseperator]() As String
            Get
                Return ResourceManager.GetString("dateseperator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DateTime]() As String
            Get
                Return ResourceManager.GetString("DateTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DateTimeField]() As String
            Get
                Return ResourceManager.GetString("DateTimeField", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Day]() As String
            Get
                Return ResourceManager.GetString("Day", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Days]() As String
            Get
                Return ResourceManager.GetString("Days", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dcount]() As String
            Get
                Return ResourceManager.GetString("dcount", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dcountdescription]() As String
            Get
                Return ResourceManager.GetString("dcountdescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dcountexample]() As String
            Get
                Return ResourceManager.GetString("dcountexample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dcountresult]() As String
            Get
                Return ResourceManager.GetString("dcountresult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dcountsyntax]() As String
            Get
                Return ResourceManager.GetString("dcountsyntax", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Deca]() As String
            Get
                Return ResourceManager.GetString("Deca", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Default]() As String
            Get
                Return ResourceManager.GetString("Default", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Default3Display]() As String
            Get
                Return ResourceManager.GetString("Default3Display", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DefaultMappingName]() As String
            Get
                Return ResourceManager.GetString("DefaultMappingName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dekatem]() As String
            Get
                Return ResourceManager.GetString("dekatem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DelBracketFromSelectedItemError]() As String
            Get
                Return ResourceManager.GetString("DelBracketFromSelectedItemError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DeleteRuleFromListError]() As String
            Get
                Return ResourceManager.GetString("DeleteRuleFromListError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dget]() As String
            Get
                Return ResourceManager.GetString("dget", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dgetdescription]() As String
            Get
                Return ResourceManager.GetString("dgetdescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dgetexample]() As String
            Get
                Return ResourceManager.GetString("dgetexample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dgetresult]() As String
            Get
                Return ResourceManager.GetString("dgetresult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dgetsyntax]() As String
            Get
                Return ResourceManager.GetString("dgetsyntax", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DialogFontName]() As String
            Get
                Return ResourceManager.GetString("DialogFontName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DisplaySelectionDialogError]() As String
            Get
                Return ResourceManager.GetString("DisplaySelectionDialogError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dmax]() As String
            Get
                Return ResourceManager.GetString("dmax", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dmaxdescription]() As String
            Get
                Return ResourceManager.GetString("dmaxdescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dmaxexample]() As String
            Get
                Return ResourceManager.GetString("dmaxexample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dmaxresult]() As String
            Get
                Return ResourceManager.GetString("dmaxresult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dmaxsyntax]() As String
            Get
                Return ResourceManager.GetString("dmaxsyntax", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dmin]() As String
            Get
                Return ResourceManager.GetString("dmin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dmindescription]() As String
            Get
                Return ResourceManager.GetString("dmindescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dminexample]() As String
            Get
                Return ResourceManager.GetString("dminexample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dminresult]() As String
            Get
                Return ResourceManager.GetString("dminresult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dminsyntax]() As String
            Get
                Return ResourceManager.GetString("dminsyntax", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DocIconField]() As String
            Get
                Return ResourceManager.GetString("DocIconField", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DocumentLibrary]() As String
            Get
                Return ResourceManager.GetString("DocumentLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Draft]() As String
            Get
                Return ResourceManager.GetString("Draft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [EB]() As String
            Get
                Return ResourceManager.GetString("EB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Editor]() As String
            Get
                Return ResourceManager.GetString("Editor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [EqualOpenBracketAndClosedBracket]() As String
            Get
                Return ResourceManager.GetString("EqualOpenBracketAndClosedBracket", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [EqualTo]() As String
            Get
                Return ResourceManager.GetString("EqualTo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrExecutingProcessStartEventHandlerMethodName]() As String
            Get
                Return ResourceManager.GetString("ErrExecutingProcessStartEventHandlerMethodName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrGettingLookupValuesMethodName]() As String
            Get
                Return ResourceManager.GetString("ErrGettingLookupValuesMethodName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ERROR_CONNECTING_TO_SHAREPOINT]() As String
            Get
                Return ResourceManager.GetString("ERROR_CONNECTING_TO_SHAREPOINT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [error_duplicate_column]() As String
            Get
                Return ResourceManager.GetString("error_duplicate_column", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [error_enter_destination]() As String
            Get
                Return ResourceManager.GetString("error_enter_destination", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ERROR_GET_REMOTE_DATA]() As String
            Get
                Return ResourceManager.GetString("ERROR_GET_REMOTE_DATA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ERROR_LOADING_LISTNAME]() As String
            Get
                Return ResourceManager.GetString("ERROR_LOADING_LISTNAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ERROR_MODULE]() As String
            Get
                Return ResourceManager.GetString("ERROR_MODULE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ERROR_SHOWSHAREPOINT_LIST]() As String
            Get
                Return ResourceManager.GetString("ERROR_SHOWSHAREPOINT_LIST", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ERROR_WHILE_CREATING_DIRECTORY]() As String
            Get
                Return ResourceManager.GetString("ERROR_WHILE_CREATING_DIRECTORY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorAppendingColumnValue]() As String
            Get
                Return ResourceManager.GetString("ErrorAppendingColumnValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorCheck]() As String
            Get
                Return ResourceManager.GetString("ErrorCheck", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorLoadingMetadataOptions]() As String
            Get
                Return ResourceManager.GetString("ErrorLoadingMetadataOptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorLogAppName]() As String
            Get
                Return ResourceManager.GetString("ErrorLogAppName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorLogAppNameDoc]() As String
            Get
                Return ResourceManager.GetString("ErrorLogAppNameDoc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrPopulatingChoiceValuesCollectionMethodName]() As String
            Get
                Return ResourceManager.GetString("ErrPopulatingChoiceValuesCollectionMethodName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrPopulatingCollectionToLvwMethodName]() As String
            Get
                Return ResourceManager.GetString("ErrPopulatingCollectionToLvwMethodName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrPopulatingListwiewMethodName]() As String
            Get
                Return ResourceManager.GetString("ErrPopulatingListwiewMethodName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrRetrivingLookupFiledValuesMethodName]() As String
            Get
                Return ResourceManager.GetString("ErrRetrivingLookupFiledValuesMethodName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Every]() As String
            Get
                Return ResourceManager.GetString("Every", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Exa]() As String
            Get
                Return ResourceManager.GetString("Exa", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [FieldInfoError]() As String
            Get
                Return ResourceManager.GetString("FieldInfoError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [FileSize]() As String
            Get
                Return ResourceManager.GetString("FileSize", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [FileSizeDisplay]() As String
            Get
                Return ResourceManager.GetString("FileSizeDisplay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [FileTypeDisplay]() As String
            Get
                Return ResourceManager.GetString("FileTypeDisplay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [FilterRuleReconfigure]() As String
            Get
                Return ResourceManager.GetString("FilterRuleReconfigure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [FirstDayOfTheWeek]() As String
            Get
                Return ResourceManager.GetString("FirstDayOfTheWeek", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [fivepoint]() As String
            Get
                Return ResourceManager.GetString("fivepoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [FolderMetadata_Item]() As String
            Get
                Return ResourceManager.GetString("FolderMetadata_Item", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [FolderNameDisplay]() As String
            Get
                Return ResourceManager.GetString("FolderNameDisplay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Folders]() As String
            Get
                Return ResourceManager.GetString("Folders", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [FontName]() As String
            Get
                Return ResourceManager.GetString("FontName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [fortext]() As String
            Get
                Return ResourceManager.GetString("fortext", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [fourpoints]() As String
            Get
                Return ResourceManager.GetString("fourpoints", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [fri]() As String
            Get
                Return ResourceManager.GetString("fri", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [GB]() As String
            Get
                Return ResourceManager.GetString("GB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [GetAuthorsCaption]() As String
            Get
                Return ResourceManager.GetString("GetAuthorsCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [GetChoiceFieldValues]() As String
            Get
                Return ResourceManager.GetString("GetChoiceFieldValues", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [GetChoiceValuesCaption]() As String
            Get
                Return ResourceManager.GetString("GetChoiceValuesCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [GetLookupFieldValues]() As String
            Get
                Return ResourceManager.GetString("GetLookupFieldValues", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [GettingAuthors]() As String
            Get
                Return ResourceManager.GetString("GettingAuthors", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [GettingChoiceFieldValues]() As String
            Get
                Return ResourceManager.GetString("GettingChoiceFieldValues", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [GettingLookupFieldValues]() As String
            Get
                Return ResourceManager.GetString("GettingLookupFieldValues", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [gigadiopter]() As String
            Get
                Return ResourceManager.GetString("gigadiopter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [gilote]() As String
            Get
                Return ResourceManager.GetString("gilote", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [gram]() As String
            Get
                Return ResourceManager.GetString("gram", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [GreaterThan]() As String
            Get
                Return ResourceManager.GetString("GreaterThan", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [GreaterThanOrEqualTo]() As String
            Get
                Return ResourceManager.GetString("GreaterThanOrEqualTo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [HasCopyDestinations]() As String
            Get
                Return ResourceManager.GetString("HasCopyDestinations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Hecto]() As String
            Get
                Return ResourceManager.GetString("Hecto", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [hertz]() As String
            Get
                Return ResourceManager.GetString("hertz", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Home]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Home", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [Hours]() As String
            Get
                Return ResourceManager.GetString("Hours", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Hyperlink]() As String
            Get
                Return ResourceManager.GetString("Hyperlink", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ID]() As String
            Get
                Return ResourceManager.GetString("ID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ImportItemBasedOnCondition]() As String
            Get
                Return ResourceManager.GetString("ImportItemBasedOnCondition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [InBetween]() As String
            Get
                Return ResourceManager.GetString("InBetween", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Inbetween1]() As String
            Get
                Return ResourceManager.GetString("Inbetween1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Information_NumericValueNeeded]() As String
            Get
                Return ResourceManager.GetString("Information_NumericValueNeeded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [InListSeparator]() As String
            Get
                Return ResourceManager.GetString("InListSeparator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [IntegerType]() As String
            Get
                Return ResourceManager.GetString("IntegerType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [InvalidIntegerText]() As String
            Get
                Return ResourceManager.GetString("InvalidIntegerText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [IsInList]() As String
            Get
                Return ResourceManager.GetString("IsInList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [IsInListInternal]() As String
            Get
                Return ResourceManager.GetString("IsInListInternal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [IsNotNull]() As String
            Get
                Return ResourceManager.GetString("IsNotNull", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [IsNull]() As String
            Get
                Return ResourceManager.GetString("IsNull", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ItemMetadata_Item]() As String
            Get
                Return ResourceManager.GetString("ItemMetadata_Item", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Items]() As String
            Get
                Return ResourceManager.GetString("Items", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [joule]() As String
            Get
                Return ResourceManager.GetString("joule", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [KB]() As String
            Get
                Return ResourceManager.GetString("KB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [kilocaloric]() As String
            Get
                Return ResourceManager.GetString("kilocaloric", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Label22]() As String
            Get
                Return ResourceManager.GetString("Label22", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Labelsi]() As String
            Get
                Return ResourceManager.GetString("Labelsi", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LessThan]() As String
            Get
                Return ResourceManager.GetString("LessThan", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LessThanOrEqualTo]() As String
            Get
                Return ResourceManager.GetString("LessThanOrEqualTo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LikeAtTheBeginningOf]() As String
            Get
                Return ResourceManager.GetString("LikeAtTheBeginningOf", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LikeAtTheEndOf]() As String
            Get
                Return ResourceManager.GetString("LikeAtTheEndOf", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [liter]() As String
            Get
                Return ResourceManager.GetString("liter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LOAD_SHAREPOINT_FIELDS]() As String
            Get
                Return ResourceManager.GetString("LOAD_SHAREPOINT_FIELDS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LOAD_SHAREPOINT_LIST]() As String
            Get
                Return ResourceManager.GetString("LOAD_SHAREPOINT_LIST", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LoadFields_ErrorloadingField_field]() As String
            Get
                Return ResourceManager.GetString("LoadFields_ErrorloadingField_field", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LoadfieldValuesError]() As String
            Get
                Return ResourceManager.GetString("LoadfieldValuesError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LoadingData]() As String
            Get
                Return ResourceManager.GetString("LoadingData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LoadingFieldsstatus]() As String
            Get
                Return ResourceManager.GetString("LoadingFieldsstatus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LoadingMetadataOptions]() As String
            Get
                Return ResourceManager.GetString("LoadingMetadataOptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LoadingMetadataOptionsStatus]() As String
            Get
                Return ResourceManager.GetString("LoadingMetadataOptionsStatus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LoadLookupError]() As String
            Get
                Return ResourceManager.GetString("LoadLookupError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LoadSystemFieldsError]() As String
            Get
                Return ResourceManager.GetString("LoadSystemFieldsError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LoginUser]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LoginUser", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [Lookup]() As String
            Get
                Return ResourceManager.GetString("Lookup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LookupValuesCaption]() As String
            Get
                Return ResourceManager.GetString("LookupValuesCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [MacroBuilder_Error]() As String
            Get
                Return ResourceManager.GetString("MacroBuilder_Error", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [MacroBuilderProviderdefault]() As String
            Get
                Return ResourceManager.GetString("MacroBuilderProviderdefault", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Macros]() As String
            Get
                Return ResourceManager.GetString("Macros", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [MB]() As String
            Get
                Return ResourceManager.GetString("MB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [megavector]() As String
            Get
                Return ResourceManager.GetString("megavector", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Metadata]() As String
            Get
                Return ResourceManager.GetString("Metadata", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Metadataoption_valueerror]() As String
            Get
                Return ResourceManager.GetString("Metadataoption_valueerror", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [MicroMeters]() As String
            Get
                Return ResourceManager.GetString("MicroMeters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [MicroSeconds]() As String
            Get
                Return ResourceManager.GetString("MicroSeconds", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [mid]() As String
            Get
                Return ResourceManager.GetString("mid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [middescription]() As String
            Get
                Return ResourceManager.GetString("middescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [midexample]() As String
            Get
                Return ResourceManager.GetString("midexample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [midresult]() As String
            Get
                Return ResourceManager.GetString("midresult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [midsecondparameter]() As String
            Get
                Return ResourceManager.GetString("midsecondparameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [midsyntax]() As String
            Get
                Return ResourceManager.GetString("midsyntax", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [midthirdparameter]() As String
            Get
                Return ResourceManager.GetString("midthirdparameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [mikroli]() As String
            Get
                Return ResourceManager.GetString("mikroli", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [MillionBytes]() As String
            Get
                Return ResourceManager.GetString("MillionBytes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [minute]() As String
            Get
                Return ResourceManager.GetString("minute", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Minutes]() As String
            Get
                Return ResourceManager.GetString("Minutes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [MissingInvalidPrivilegesForTheUserAccount]() As String
            Get
                Return ResourceManager.GetString("MissingInvalidPrivilegesForTheUserAccount", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Modified]() As String
            Get
                Return ResourceManager.GetString("Modified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Modified_By]() As String
            Get
                Return ResourceManager.GetString("Modified_By", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ModifiedBy]() As String
            Get
                Return ResourceManager.GetString("ModifiedBy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ModifiedDisplay]() As String
            Get
                Return ResourceManager.GetString("ModifiedDisplay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ModifierDisplay]() As String
            Get
                Return ResourceManager.GetString("ModifierDisplay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [mol]() As String
            Get
                Return ResourceManager.GetString("mol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [mon]() As String
            Get
                Return ResourceManager.GetString("mon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Month]() As String
            Get
                Return ResourceManager.GetString("Month", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Monthly]() As String
            Get
                Return ResourceManager.GetString("Monthly", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [MultiChoice]() As String
            Get
                Return ResourceManager.GetString("MultiChoice", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [MultilineOfText]() As String
            Get
                Return ResourceManager.GetString("MultilineOfText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [MustSpecifyProfileKey]() As String
            Get
                Return ResourceManager.GetString("MustSpecifyProfileKey", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [MustSpecifySiteURL]() As String
            Get
                Return ResourceManager.GetString("MustSpecifySiteURL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [nanolumen]() As String
            Get
                Return ResourceManager.GetString("nanolumen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [NanoMeters]() As String
            Get
                Return ResourceManager.GetString("NanoMeters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [nanompere]() As String
            Get
                Return ResourceManager.GetString("nanompere", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [No]() As String
            Get
                Return ResourceManager.GetString("No", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [none_Template]() As String
            Get
                Return ResourceManager.GetString("none_Template", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Note]() As String
            Get
                Return ResourceManager.GetString("Note", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [NotEqualTo]() As String
            Get
                Return ResourceManager.GetString("NotEqualTo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Number]() As String
            Get
                Return ResourceManager.GetString("Number", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [NumberField]() As String
            Get
                Return ResourceManager.GetString("NumberField", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [OfTheMonths]() As String
            Get
                Return ResourceManager.GetString("OfTheMonths", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [oltulping]() As String
            Get
                Return ResourceManager.GetString("oltulping", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ON]() As String
            Get
                Return ResourceManager.GetString("ON", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [One_Time]() As String
            Get
                Return ResourceManager.GetString("One_Time", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [OpenBracket]() As String
            Get
                Return ResourceManager.GetString("OpenBracket", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [OperatorNoneSelected]() As String
            Get
                Return ResourceManager.GetString("OperatorNoneSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [optional]() As String
            Get
                Return ResourceManager.GetString("optional", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [OptionMetadata]() As String
            Get
                Return ResourceManager.GetString("OptionMetadata", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [OptionMetadataError]() As String
            Get
                Return ResourceManager.GetString("OptionMetadataError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [OrOpreationUse]() As String
            Get
                Return ResourceManager.GetString("OrOpreationUse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [OverwriteMetadataValue]() As String
            Get
                Return ResourceManager.GetString("OverwriteMetadataValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [PasswordValidation]() As String
            Get
                Return ResourceManager.GetString("PasswordValidation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [PB]() As String
            Get
                Return ResourceManager.GetString("PB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Pending]() As String
            Get
                Return ResourceManager.GetString("Pending", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [pentagram]() As String
            Get
                Return ResourceManager.GetString("pentagram", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [PersonOrGroup]() As String
            Get
                Return ResourceManager.GetString("PersonOrGroup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [PleaseReconfigure]() As String
            Get
                Return ResourceManager.GetString("PleaseReconfigure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [pricetoreplace]() As String
            Get
                Return ResourceManager.GetString("pricetoreplace", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [product]() As String
            Get
                Return ResourceManager.GetString("product", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Product_AllList_ShortName]() As String
            Get
                Return ResourceManager.GetString("Product_AllList_ShortName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [productdescription]() As String
            Get
                Return ResourceManager.GetString("productdescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [productexample]() As String
            Get
                Return ResourceManager.GetString("productexample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [productresult]() As String
            Get
                Return ResourceManager.GetString("productresult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [productsyntax]() As String
            Get
                Return ResourceManager.GetString("productsyntax", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ProfileNotExists]() As String
            Get
                Return ResourceManager.GetString("ProfileNotExists", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Profilevalidation]() As String
            Get
                Return ResourceManager.GetString("Profilevalidation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Rad]() As String
            Get
                Return ResourceManager.GetString("Rad", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [rangetocount]() As String
            Get
                Return ResourceManager.GetString("rangetocount", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Refresh]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Refresh", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [Rejected]() As String
            Get
                Return ResourceManager.GetString("Rejected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [RemoveItem]() As String
            Get
                Return ResourceManager.GetString("RemoveItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Rep]() As String
            Get
                Return ResourceManager.GetString("Rep", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [replacewith]() As String
            Get
                Return ResourceManager.GetString("replacewith", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [RuleError]() As String
            Get
                Return ResourceManager.GetString("RuleError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [RunAs]() As String
            Get
                Return ResourceManager.GetString("RunAs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [SampleExcelDeleteMetadataFile]() As Byte()
            Get
                Return CType(ResourceManager.GetObject("SampleExcelDeleteMetadataFile", resourceCulture), Byte())
            End Get
        End Property

        Friend ReadOnly Property [sat]() As String
            Get
                Return ResourceManager.GetString("sat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Scheduled]() As String
            Get
                Return ResourceManager.GetString("Scheduled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [SelectField]() As String
            Get
                Return ResourceManager.GetString("SelectField", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [SelectProfile]() As String
            Get
                Return ResourceManager.GetString("SelectProfile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Semicolon]() As String
            Get
                Return ResourceManager.GetString("Semicolon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [SharepointHiddenPassword]() As String
            Get
                Return ResourceManager.GetString("SharepointHiddenPassword", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [SharePointPasswordHiddenText]() As String
            Get
                Return ResourceManager.GetString("SharePointPasswordHiddenText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [SharepointsiteDisplay]() As String
            Get
                Return ResourceManager.GetString("SharepointsiteDisplay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [showmultiplecells]() As String
            Get
                Return ResourceManager.GetString("showmultiplecells", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [showmultiplevalues]() As String
            Get
                Return ResourceManager.GetString("showmultiplevalues", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [shownumberwithcount]() As String
            Get
                Return ResourceManager.GetString("shownumberwithcount", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [showvalues]() As String
            Get
                Return ResourceManager.GetString("showvalues", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [showvaluesonly]() As String
            Get
                Return ResourceManager.GetString("showvaluesonly", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [SingleLineOfText]() As String
            Get
                Return ResourceManager.GetString("SingleLineOfText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [SITEADDRESS_DESTINATIONPATH]() As String
            Get
                Return ResourceManager.GetString("SITEADDRESS_DESTINATIONPATH", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Space_Item_Items]() As String
            Get
                Return ResourceManager.GetString("Space_Item_Items", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Space_Slash_Space]() As String
            Get
                Return ResourceManager.GetString("Space_Slash_Space", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Starts]() As String
            Get
                Return ResourceManager.GetString("Starts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [stdev]() As String
            Get
                Return ResourceManager.GetString("stdev", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [stdevdescription]() As String
            Get
                Return ResourceManager.GetString("stdevdescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [stdevexample]() As String
            Get
                Return ResourceManager.GetString("stdevexample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [stdevresult]() As String
            Get
                Return ResourceManager.GetString("stdevresult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [stdevsecondlabel]() As String
            Get
                Return ResourceManager.GetString("stdevsecondlabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [stdevsecondparameter]() As String
            Get
                Return ResourceManager.GetString("stdevsecondparameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [stdevsyntax]() As String
            Get
                Return ResourceManager.GetString("stdevsyntax", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [strEnterYourtext]() As String
            Get
                Return ResourceManager.GetString("strEnterYourtext", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [String]() As String
            Get
                Return ResourceManager.GetString("String", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [stringtoreplace]() As String
            Get
                Return ResourceManager.GetString("stringtoreplace", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [stringtosearchfor]() As String
            Get
                Return ResourceManager.GetString("stringtosearchfor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [substitute]() As String
            Get
                Return ResourceManager.GetString("substitute", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [substitutedescription]() As String
            Get
                Return ResourceManager.GetString("substitutedescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [substituteexample]() As String
            Get
                Return ResourceManager.GetString("substituteexample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [substituteresult]() As String
            Get
                Return ResourceManager.GetString("substituteresult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [substitutesyntax]() As String
            Get
                Return ResourceManager.GetString("substitutesyntax", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [substringlength]() As String
            Get
                Return ResourceManager.GetString("substringlength", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [sum]() As String
            Get
                Return ResourceManager.GetString("sum", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [sumdescription]() As String
            Get
                Return ResourceManager.GetString("sumdescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [sumexample]() As String
            Get
                Return ResourceManager.GetString("sumexample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [sumresult]() As String
            Get
                Return ResourceManager.GetString("sumresult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [sumsq]() As String
            Get
                Return ResourceManager.GetString("sumsq", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [sumsqdescription]() As String
            Get
                Return ResourceManager.GetString("sumsqdescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [sumsqexample]() As String
            Get
                Return ResourceManager.GetString("sumsqexample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [sumsqresult]() As String
            Get
                Return ResourceManager.GetString("sumsqresult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [sumsqsyntax]() As String
            Get
                Return ResourceManager.GetString("sumsqsyntax", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [sumsyntax]() As String
            Get
                Return ResourceManager.GetString("sumsyntax", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [sun]() As String
            Get
                Return ResourceManager.GetString("sun", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [SystemFields]() As String
            Get
                Return ResourceManager.GetString("SystemFields", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Task_Name]() As String
            Get
                Return ResourceManager.GetString("Task_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TaskName]() As String
            Get
                Return ResourceManager.GetString("TaskName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TaskNameContainsProductName]() As String
            Get
                Return ResourceManager.GetString("TaskNameContainsProductName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TaskNameExists]() As String
            Get
                Return ResourceManager.GetString("TaskNameExists", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TaskNameExists1]() As String
            Get
                Return ResourceManager.GetString("TaskNameExists1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TaskNameMaxExceeds]() As String
            Get
                Return ResourceManager.GetString("TaskNameMaxExceeds", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TaskNameProductName]() As String
            Get
                Return ResourceManager.GetString("TaskNameProductName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TaskNameStartsWithProductName]() As String
            Get
                Return ResourceManager.GetString("TaskNameStartsWithProductName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TaskNameTaskExists]() As String
            Get
                Return ResourceManager.GetString("TaskNameTaskExists", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TaskNameTaskExists1]() As String
            Get
                Return ResourceManager.GetString("TaskNameTaskExists1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TaskNameTaskExists2]() As String
            Get
                Return ResourceManager.GetString("TaskNameTaskExists2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TaskNameValidation]() As String
            Get
                Return ResourceManager.GetString("TaskNameValidation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TaskSpecialCharacter]() As String
            Get
                Return ResourceManager.GetString("TaskSpecialCharacter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TaxonomyMultiType]() As String
            Get
                Return ResourceManager.GetString("TaxonomyMultiType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TaxonomyType]() As String
            Get
                Return ResourceManager.GetString("TaxonomyType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TB]() As String
            Get
                Return ResourceManager.GetString("TB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [term]() As String
            Get
                Return ResourceManager.GetString("term", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [tex]() As String
            Get
                Return ResourceManager.GetString("tex", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [The]() As String
            Get
                Return ResourceManager.GetString("The", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [thu]() As String
            Get
                Return ResourceManager.GetString("thu", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Title]() As String
            Get
                Return ResourceManager.GetString("Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TitleColumn]() As String
            Get
                Return ResourceManager.GetString("TitleColumn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [tue]() As String
            Get
                Return ResourceManager.GetString("tue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [twopointsparameter]() As String
            Get
                Return ResourceManager.GetString("twopointsparameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Type]() As String
            Get
                Return ResourceManager.GetString("Type", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [TypeDisplay]() As String
            Get
                Return ResourceManager.GetString("TypeDisplay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [UnableToGetChoiceValues]() As String
            Get
                Return ResourceManager.GetString("UnableToGetChoiceValues", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [UpdateApproverCommentsError]() As String
            Get
                Return ResourceManager.GetString("UpdateApproverCommentsError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [updatecontentapproval]() As String
            Get
                Return ResourceManager.GetString("updatecontentapproval", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [updateContentTypeError]() As String
            Get
                Return ResourceManager.GetString("updateContentTypeError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [UpdateSystemCreatedByError]() As String
            Get
                Return ResourceManager.GetString("UpdateSystemCreatedByError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [UpdateSystemCreatedDate]() As String
            Get
                Return ResourceManager.GetString("UpdateSystemCreatedDate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [UpdateSystemModifiedByError]() As String
            Get
                Return ResourceManager.GetString("UpdateSystemModifiedByError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [UpdateSystemModifiedDateError]() As String
            Get
                Return ResourceManager.GetString("UpdateSystemModifiedDateError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [UpFolder]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UpFolder", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [USE_DEFAULT_USER]() As String
            Get
                Return ResourceManager.GetString("USE_DEFAULT_USER", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Use_specified_Date]() As String
            Get
                Return ResourceManager.GetString("Use_specified_Date", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Use_specified_Value]() As String
            Get
                Return ResourceManager.GetString("Use_specified_Value", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [USE_UPDATE_TIME]() As String
            Get
                Return ResourceManager.GetString("USE_UPDATE_TIME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [User]() As String
            Get
                Return ResourceManager.GetString("User", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [User_Name]() As String
            Get
                Return ResourceManager.GetString("User_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [UserField]() As String
            Get
                Return ResourceManager.GetString("UserField", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [UserName]() As String
            Get
                Return ResourceManager.GetString("UserName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [UserNameCannotStart_EndWithCharacters]() As String
            Get
                Return ResourceManager.GetString("UserNameCannotStart_EndWithCharacters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ValidateCurrentRuleError]() As String
            Get
                Return ResourceManager.GetString("ValidateCurrentRuleError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ValidateError]() As String
            Get
                Return ResourceManager.GetString("ValidateError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ValidateInputError]() As String
            Get
                Return ResourceManager.GetString("ValidateInputError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ValidationFailedTitle]() As String
            Get
                Return ResourceManager.GetString("ValidationFailedTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Value_Cannotbe_empty]() As String
            Get
                Return ResourceManager.GetString("Value_Cannotbe_empty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Value_Cannotbe_empty_Specifyavalue]() As String
            Get
                Return ResourceManager.GetString("Value_Cannotbe_empty_Specifyavalue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Value_CommasNeeded]() As String
            Get
                Return ResourceManager.GetString("Value_CommasNeeded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [var]() As String
            Get
                Return ResourceManager.GetString("var", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [vardescription]() As String
            Get
                Return ResourceManager.GetString("vardescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [varexample]() As String
            Get
                Return ResourceManager.GetString("varexample", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [varresult]() As String
            Get
                Return ResourceManager.GetString("varresult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [varsecondlabel]() As String
            Get
                Return ResourceManager.GetString("varsecondlabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [varsecondparameter]() As String
            Get
                Return ResourceManager.GetString("varsecondparameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [varsyntax]() As String
            Get
                Return ResourceManager.GetString("varsyntax", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [VerifyingWebServiceStatus]() As String
            Get
                Return ResourceManager.GetString("VerifyingWebServiceStatus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [View]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("View", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [WebServiceEitherUnavailableOrFirewallBlockingCommunication]() As String
            Get
                Return ResourceManager.GetString("WebServiceEitherUnavailableOrFirewallBlockingCommunication", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [WebServiceExistsVerificationSuccessfulExistingPermissions]() As String
            Get
                Return ResourceManager.GetString("WebServiceExistsVerificationSuccessfulExistingPermissions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [WebServiceVerification]() As String
            Get
                Return ResourceManager.GetString("WebServiceVerification", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [wed]() As String
            Get
                Return ResourceManager.GetString("wed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Week]() As String
            Get
                Return ResourceManager.GetString("Week", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [WeekDay]() As String
            Get
                Return ResourceManager.GetString("WeekDay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Weekly]() As String
            Get
                Return ResourceManager.GetString("Weekly", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Weeks]() As String
            Get
                Return ResourceManager.GetString("Weeks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [When_Idle]() As String
            Get
                Return ResourceManager.GetString("When_Idle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [When_Idle_Desc]() As String
            Get
                Return ResourceManager.GetString("When_Idle_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Wildcard]() As String
            Get
                Return ResourceManager.GetString("Wildcard", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [WorkflowVersion]() As String
            Get
                Return ResourceManager.GetString("WorkflowVersion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [WS_Blue]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WS_Blue", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [WS_Disabled]() As String
            Get
                Return ResourceManager.GetString("WS_Disabled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [WS_Enabled]() As String
            Get
                Return ResourceManager.GetString("WS_Enabled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [WS_Green]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WS_Green", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [WS_Grey]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WS_Grey", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [WS_Red]() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WS_Red", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property [YB]() As String
            Get
                Return ResourceManager.GetString("YB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Yes]() As String
            Get
                Return ResourceManager.GetString("Yes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [YesNoField]() As String
            Get
                Return ResourceManager.GetString("YesNoField", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [yyyyMMdd]() As String
            Get
                Return ResourceManager.GetString("yyyyMMdd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ZB]() As String
            Get
                Return ResourceManager.GetString("ZB", resourceCulture)
            End Get
        End Property

    End Module
End Namespace
