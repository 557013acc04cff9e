Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>Strongly-typed access to the resources of this part (My\Resources\Resources.resx).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Pelvera.SPListX.UI.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ADFSAuthentication() As String
            Get
                Return ResourceManager.GetString("ADFSAuthentication", Culture)
            End Get
        End Property

        Friend ReadOnly Property [AND]() As String
            Get
                Return ResourceManager.GetString("AND", Culture)
            End Get
        End Property

        Friend ReadOnly Property AddReferenceSheet() As String
            Get
                Return ResourceManager.GetString("AddReferenceSheet", Culture)
            End Get
        End Property

        Friend ReadOnly Property AnyWordFormat() As String
            Get
                Return ResourceManager.GetString("AnyWordFormat", Culture)
            End Get
        End Property

        Friend ReadOnly Property AnyWordsStart() As String
            Get
                Return ResourceManager.GetString("AnyWordsStart", Culture)
            End Get
        End Property

        Friend ReadOnly Property AuthenticationType() As String
            Get
                Return ResourceManager.GetString("AuthenticationType", Culture)
            End Get
        End Property

        Friend ReadOnly Property AutoDetectAuthentication() As String
            Get
                Return ResourceManager.GetString("AutoDetectAuthentication", Culture)
            End Get
        End Property

        Friend ReadOnly Property CSVBatchFile() As String
            Get
                Return ResourceManager.GetString("CSVBatchFile", Culture)
            End Get
        End Property

        Friend ReadOnly Property CSVBatchFileName() As String
            Get
                Return ResourceManager.GetString("CSVBatchFileName", Culture)
            End Get
        End Property

        Friend ReadOnly Property CSVExtension() As String
            Get
                Return ResourceManager.GetString("CSVExtension", Culture)
            End Get
        End Property

        Friend ReadOnly Property CsvTemplateOpenError() As String
            Get
                Return ResourceManager.GetString("CsvTemplateOpenError", Culture)
            End Get
        End Property

        Friend ReadOnly Property Defaultfav() As String
            Get
                Return ResourceManager.GetString("Defaultfav", Culture)
            End Get
        End Property

        Friend ReadOnly Property Deletefav() As String
            Get
                Return ResourceManager.GetString("Deletefav", Culture)
            End Get
        End Property

        Friend ReadOnly Property Done() As String
            Get
                Return ResourceManager.GetString("Done", Culture)
            End Get
        End Property

        Friend ReadOnly Property DropdownBeginsWith() As String
            Get
                Return ResourceManager.GetString("DropdownBeginsWith", Culture)
            End Get
        End Property

        Friend ReadOnly Property DropdownContains() As String
            Get
                Return ResourceManager.GetString("DropdownContains", Culture)
            End Get
        End Property

        Friend ReadOnly Property DropdownDoesNotContain() As String
            Get
                Return ResourceManager.GetString("DropdownDoesNotContain", Culture)
            End Get
        End Property

        Friend ReadOnly Property DropdownEndsWith() As String
            Get
                Return ResourceManager.GetString("DropdownEndsWith", Culture)
            End Get
        End Property

        Friend ReadOnly Property DropdownEqual() As String
            Get
                Return ResourceManager.GetString("DropdownEqual", Culture)
            End Get
        End Property

        Friend ReadOnly Property DropdownEqualTo() As String
            Get
                Return ResourceManager.GetString("DropdownEqualTo", Culture)
            End Get
        End Property

        Friend ReadOnly Property DropdownIs() As String
            Get
                Return ResourceManager.GetString("DropdownIs", Culture)
            End Get
        End Property

        Friend ReadOnly Property DropdownIsNot() As String
            Get
                Return ResourceManager.GetString("DropdownIsNot", Culture)
            End Get
        End Property

        Friend ReadOnly Property DropdownNotEqualTo() As String
            Get
                Return ResourceManager.GetString("DropdownNotEqualTo", Culture)
            End Get
        End Property

        Friend ReadOnly Property EnterSheetName() As String
            Get
                Return ResourceManager.GetString("EnterSheetName", Culture)
            End Get
        End Property

        Friend ReadOnly Property ExcelImportTask() As String
            Get
                Return ResourceManager.GetString("ExcelImportTask", Culture)
            End Get
        End Property

        Friend ReadOnly Property ExcepWhileLoading() As String
            Get
                Return ResourceManager.GetString("ExcepWhileLoading", Culture)
            End Get
        End Property

        Friend ReadOnly Property FBAAuthentication() As String
            Get
                Return ResourceManager.GetString("FBAAuthentication", Culture)
            End Get
        End Property

        Friend ReadOnly Property FENNODEX() As String
            Get
                Return ResourceManager.GetString("FENNODEX", Culture)
            End Get
        End Property

        Friend ReadOnly Property FailedToSet() As String
            Get
                Return ResourceManager.GetString("FailedToSet", Culture)
            End Get
        End Property

        Friend ReadOnly Property FavoriteLoad() As String
            Get
                Return ResourceManager.GetString("FavoriteLoad", Culture)
            End Get
        End Property

        Friend ReadOnly Property FavoriteNotValid() As String
            Get
                Return ResourceManager.GetString("FavoriteNotValid", Culture)
            End Get
        End Property

        Friend ReadOnly Property Favoriteexists() As String
            Get
                Return ResourceManager.GetString("Favoriteexists", Culture)
            End Get
        End Property

        Friend ReadOnly Property FavoritesFileName() As String
            Get
                Return ResourceManager.GetString("FavoritesFileName", Culture)
            End Get
        End Property

        Friend ReadOnly Property FileNameRequired() As String
            Get
                Return ResourceManager.GetString("FileNameRequired", Culture)
            End Get
        End Property

        Friend ReadOnly Property FillFavorites() As String
            Get
                Return ResourceManager.GetString("FillFavorites", Culture)
            End Get
        End Property

        Friend ReadOnly Property FolderNotValid() As String
            Get
                Return ResourceManager.GetString("FolderNotValid", Culture)
            End Get
        End Property

        Friend ReadOnly Property Folderexists() As String
            Get
                Return ResourceManager.GetString("Folderexists", Culture)
            End Get
        End Property

        Friend ReadOnly Property LeftParenthese() As String
            Get
                Return ResourceManager.GetString("LeftParenthese", Culture)
            End Get
        End Property

        Friend ReadOnly Property LoadingPleaseWait() As String
            Get
                Return ResourceManager.GetString("LoadingPleaseWait", Culture)
            End Get
        End Property

        Friend ReadOnly Property LoadingSettings() As String
            Get
                Return ResourceManager.GetString("LoadingSettings", Culture)
            End Get
        End Property

        Friend ReadOnly Property ManageFavoritesForm() As String
            Get
                Return ResourceManager.GetString("ManageFavoritesForm", Culture)
            End Get
        End Property

        Friend ReadOnly Property NTLMAuthentication() As String
            Get
                Return ResourceManager.GetString("NTLMAuthentication", Culture)
            End Get
        End Property

        Friend ReadOnly Property NotLeftParenthese() As String
            Get
                Return ResourceManager.GetString("NotLeftParenthese", Culture)
            End Get
        End Property

        Friend ReadOnly Property OrQuery() As String
            Get
                Return ResourceManager.GetString("OrQuery", Culture)
            End Get
        End Property

        Friend ReadOnly Property Password() As String
            Get
                Return ResourceManager.GetString("Password", Culture)
            End Get
        End Property

        Friend ReadOnly Property PelveraClipBoard() As String
            Get
                Return ResourceManager.GetString("PelveraClipBoard", Culture)
            End Get
        End Property

        Friend ReadOnly Property ProcessTool() As String
            Get
                Return ResourceManager.GetString("ProcessTool", Culture)
            End Get
        End Property

        Friend ReadOnly Property ProfileEmpty() As String
            Get
                Return ResourceManager.GetString("ProfileEmpty", Culture)
            End Get
        End Property

        Friend ReadOnly Property ProfileWrong() As String
            Get
                Return ResourceManager.GetString("ProfileWrong", Culture)
            End Get
        End Property

        Friend ReadOnly Property RecordsFound() As String
            Get
                Return ResourceManager.GetString("RecordsFound", Culture)
            End Get
        End Property

        Friend ReadOnly Property ReomvefavAll() As String
            Get
                Return ResourceManager.GetString("ReomvefavAll", Culture)
            End Get
        End Property

        Friend ReadOnly Property RightParenthese() As String
            Get
                Return ResourceManager.GetString("RightParenthese", Culture)
            End Get
        End Property

        Friend ReadOnly Property SaveFav() As String
            Get
                Return ResourceManager.GetString("SaveFav", Culture)
            End Get
        End Property

        Friend ReadOnly Property SiteQueryString() As String
            Get
                Return ResourceManager.GetString("SiteQueryString", Culture)
            End Get
        End Property

        Friend ReadOnly Property SiteQueryValue() As String
            Get
                Return ResourceManager.GetString("SiteQueryValue", Culture)
            End Get
        End Property

        Friend ReadOnly Property UseExistingCredentialProfile() As String
            Get
                Return ResourceManager.GetString("UseExistingCredentialProfile", Culture)
            End Get
        End Property

        Friend ReadOnly Property UserName() As String
            Get
                Return ResourceManager.GetString("UserName", Culture)
            End Get
        End Property

        Friend ReadOnly Property XLSXExtension() As String
            Get
                Return ResourceManager.GetString("XLSXExtension", Culture)
            End Get
        End Property

        Friend ReadOnly Property addfav() As String
            Get
                Return ResourceManager.GetString("addfav", Culture)
            End Get
        End Property

        Friend ReadOnly Property chkurlexp() As String
            Get
                Return ResourceManager.GetString("chkurlexp", Culture)
            End Get
        End Property

        Friend ReadOnly Property clauseAND() As String
            Get
                Return ResourceManager.GetString("clauseAND", Culture)
            End Get
        End Property

        Friend ReadOnly Property clauseClauseNameDisplayRule() As String
            Get
                Return ResourceManager.GetString("clauseClauseNameDisplayRule", Culture)
            End Get
        End Property

        Friend ReadOnly Property clauseDislay() As String
            Get
                Return ResourceManager.GetString("clauseDislay", Culture)
            End Get
        End Property

        Friend ReadOnly Property clauseEqualto() As String
            Get
                Return ResourceManager.GetString("clauseEqualto", Culture)
            End Get
        End Property

        Friend ReadOnly Property clauseInternalAND() As String
            Get
                Return ResourceManager.GetString("clauseInternalAND", Culture)
            End Get
        End Property

        Friend ReadOnly Property clauseNumber() As String
            Get
                Return ResourceManager.GetString("clauseNumber", Culture)
            End Get
        End Property

        Friend ReadOnly Property clauseNumberDefault() As String
            Get
                Return ResourceManager.GetString("clauseNumberDefault", Culture)
            End Get
        End Property

        Friend ReadOnly Property clauseNumberIsNot() As String
            Get
                Return ResourceManager.GetString("clauseNumberIsNot", Culture)
            End Get
        End Property

        Friend ReadOnly Property clauseOR() As String
            Get
                Return ResourceManager.GetString("clauseOR", Culture)
            End Get
        End Property

        Friend ReadOnly Property clauseSeparator() As String
            Get
                Return ResourceManager.GetString("clauseSeparator", Culture)
            End Get
        End Property

        Friend ReadOnly Property comma() As String
            Get
                Return ResourceManager.GetString("comma", Culture)
            End Get
        End Property

        Friend ReadOnly Property csvBatchSampleXlsxFile() As String
            Get
                Return ResourceManager.GetString("csvBatchSampleXlsxFile", Culture)
            End Get
        End Property

        Friend ReadOnly Property csvBatchSampleXlsxFileName() As String
            Get
                Return ResourceManager.GetString("csvBatchSampleXlsxFileName", Culture)
            End Get
        End Property

        Friend ReadOnly Property dateformat() As String
            Get
                Return ResourceManager.GetString("dateformat", Culture)
            End Get
        End Property

        Friend ReadOnly Property dropdowngreaterequal() As String
            Get
                Return ResourceManager.GetString("dropdowngreaterequal", Culture)
            End Get
        End Property

        Friend ReadOnly Property dropdowngreaterthan() As String
            Get
                Return ResourceManager.GetString("dropdowngreaterthan", Culture)
            End Get
        End Property

        Friend ReadOnly Property dropdownlessthan() As String
            Get
                Return ResourceManager.GetString("dropdownlessthan", Culture)
            End Get
        End Property

        Friend ReadOnly Property dropdownnotequal() As String
            Get
                Return ResourceManager.GetString("dropdownnotequal", Culture)
            End Get
        End Property

        Friend ReadOnly Property dropdownnullvalue() As String
            Get
                Return ResourceManager.GetString("dropdownnullvalue", Culture)
            End Get
        End Property

        Friend ReadOnly Property errMustBeINT() As String
            Get
                Return ResourceManager.GetString("errMustBeINT", Culture)
            End Get
        End Property

        Friend ReadOnly Property errNoLogicSelected() As String
            Get
                Return ResourceManager.GetString("errNoLogicSelected", Culture)
            End Get
        End Property

        Friend ReadOnly Property errNoPropertySelected() As String
            Get
                Return ResourceManager.GetString("errNoPropertySelected", Culture)
            End Get
        End Property

        Friend ReadOnly Property errProperty() As String
            Get
                Return ResourceManager.GetString("errProperty", Culture)
            End Get
        End Property

        Friend ReadOnly Property errPropertyCheck() As String
            Get
                Return ResourceManager.GetString("errPropertyCheck", Culture)
            End Get
        End Property

        Friend ReadOnly Property errPropertyOperator() As String
            Get
                Return ResourceManager.GetString("errPropertyOperator", Culture)
            End Get
        End Property

        Friend ReadOnly Property errorafterLableedit() As String
            Get
                Return ResourceManager.GetString("errorafterLableedit", Culture)
            End Get
        End Property

        Friend ReadOnly Property favaddfile() As String
            Get
                Return ResourceManager.GetString("favaddfile", Culture)
            End Get
        End Property

        Friend ReadOnly Property favmax() As String
            Get
                Return ResourceManager.GetString("favmax", Culture)
            End Get
        End Property

        Friend ReadOnly Property favmxlimit() As String
            Get
                Return ResourceManager.GetString("favmxlimit", Culture)
            End Get
        End Property

        Friend ReadOnly Property favshow() As String
            Get
                Return ResourceManager.GetString("favshow", Culture)
            End Get
        End Property

        Friend ReadOnly Property fillfav() As String
            Get
                Return ResourceManager.GetString("fillfav", Culture)
            End Get
        End Property

        Friend ReadOnly Property fsnodeadd() As String
            Get
                Return ResourceManager.GetString("fsnodeadd", Culture)
            End Get
        End Property

        Friend ReadOnly Property geturlpath() As String
            Get
                Return ResourceManager.GetString("geturlpath", Culture)
            End Get
        End Property

        Friend ReadOnly Property lableCreateQueryString() As String
            Get
                Return ResourceManager.GetString("lableCreateQueryString", Culture)
            End Get
        End Property

        Friend ReadOnly Property msgCreateQueryString() As String
            Get
                Return ResourceManager.GetString("msgCreateQueryString", Culture)
            End Get
        End Property

        Friend ReadOnly Property msgErrCreateQueryInfo() As String
            Get
                Return ResourceManager.GetString("msgErrCreateQueryInfo", Culture)
            End Get
        End Property

        Friend ReadOnly Property msgErrCreateQueryString() As String
            Get
                Return ResourceManager.GetString("msgErrCreateQueryString", Culture)
            End Get
        End Property

        Friend ReadOnly Property msgErrGetRuleSettings() As String
            Get
                Return ResourceManager.GetString("msgErrGetRuleSettings", Culture)
            End Get
        End Property

        Friend ReadOnly Property msgErrLoadCollection() As String
            Get
                Return ResourceManager.GetString("msgErrLoadCollection", Culture)
            End Get
        End Property

        Friend ReadOnly Property msgErrRemoveRule() As String
            Get
                Return ResourceManager.GetString("msgErrRemoveRule", Culture)
            End Get
        End Property

        Friend ReadOnly Property msgErrScopeCheck() As String
            Get
                Return ResourceManager.GetString("msgErrScopeCheck", Culture)
            End Get
        End Property

        Friend ReadOnly Property msgErrValidateFieldProperty() As String
            Get
                Return ResourceManager.GetString("msgErrValidateFieldProperty", Culture)
            End Get
        End Property

        Friend ReadOnly Property msgInvalidScope() As String
            Get
                Return ResourceManager.GetString("msgInvalidScope", Culture)
            End Get
        End Property

        Friend ReadOnly Property msgInvalidScopeIn() As String
            Get
                Return ResourceManager.GetString("msgInvalidScopeIn", Culture)
            End Get
        End Property

        Friend ReadOnly Property msgNameRequired() As String
            Get
                Return ResourceManager.GetString("msgNameRequired", Culture)
            End Get
        End Property

        Friend ReadOnly Property msgValidateFieldProperty() As String
            Get
                Return ResourceManager.GetString("msgValidateFieldProperty", Culture)
            End Get
        End Property

        Friend ReadOnly Property processing() As String
            Get
                Return ResourceManager.GetString("processing", Culture)
            End Get
        End Property

        Friend ReadOnly Property setdefaultfav() As String
            Get
                Return ResourceManager.GetString("setdefaultfav", Culture)
            End Get
        End Property

        Friend ReadOnly Property sperror() As String
            Get
                Return ResourceManager.GetString("sperror", Culture)
            End Get
        End Property

        Friend ReadOnly Property spnodeadd() As String
            Get
                Return ResourceManager.GetString("spnodeadd", Culture)
            End Get
        End Property

        Friend ReadOnly Property ucBatch() As String
            Get
                Return ResourceManager.GetString("ucBatch", Culture)
            End Get
        End Property

        Friend ReadOnly Property ucBatch_SaveError() As String
            Get
                Return ResourceManager.GetString("ucBatch_SaveError", Culture)
            End Get
        End Property

        Friend ReadOnly Property ucListViewTask() As String
            Get
                Return ResourceManager.GetString("ucListViewTask", Culture)
            End Get
        End Property

        Friend ReadOnly Property AddIcon() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AddIcon", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AddMetadata() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AddMetadata", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Arrow() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Arrow", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Drive() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Drive", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Edit_Icon() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Edit_Icon", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Favorite() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Favorite", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Filter() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Filter", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Go1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Go1", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Home() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Home", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Previous() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Previous", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Refresh() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Refresh", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Search2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Search2", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UpFolder() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UpFolder", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Url() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Url", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property User() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("User", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property View() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("View", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ViewSampleFilesIcon() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ViewSampleFilesIcon", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _Next() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_Next", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

    '''<summary>The design-time names that the form designers read (held in the same resources).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module ResDesign

        Friend ReadOnly Property csv48x22() As String
            Get
                Return Resources.ResourceManager.GetString("csv48x22", Resources.Culture)
            End Get
        End Property

    End Module

End Namespace
