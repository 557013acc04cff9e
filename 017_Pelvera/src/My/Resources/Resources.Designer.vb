Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(My.m.ik(), GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to AccountNameFiller.
        '''</summary>
        Friend ReadOnly Property AccountNameFiller() As String
            Get
                Return ResourceManager.GetString("AccountNameFiller", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to AccountNotFound.
        '''</summary>
        Friend ReadOnly Property AccountNotFound() As String
            Get
                Return ResourceManager.GetString("AccountNotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ChangeReadPermission.
        '''</summary>
        Friend ReadOnly Property ChangeReadPermission() As String
            Get
                Return ResourceManager.GetString("ChangeReadPermission", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to CommonAppData_Suffix1.
        '''</summary>
        Friend ReadOnly Property CommonAppData_Suffix1() As String
            Get
                Return ResourceManager.GetString("CommonAppData_Suffix1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to CommonAppData_Suffix2.
        '''</summary>
        Friend ReadOnly Property CommonAppData_Suffix2() As String
            Get
                Return ResourceManager.GetString("CommonAppData_Suffix2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Contact.
        '''</summary>
        Friend ReadOnly Property Contact() As String
            Get
                Return ResourceManager.GetString("Contact", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copyright.
        '''</summary>
        Friend ReadOnly Property Copyright() As String
            Get
                Return ResourceManager.GetString("Copyright", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DialogText.
        '''</summary>
        Friend ReadOnly Property DialogText() As String
            Get
                Return ResourceManager.GetString("DialogText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EnumShareNone.
        '''</summary>
        Friend ReadOnly Property EnumShareNone() As String
            Get
                Return ResourceManager.GetString("EnumShareNone", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EsePCllasdl.
        '''</summary>
        Friend ReadOnly Property EsePCllasdl() As String
            Get
                Return ResourceManager.GetString("EsePCllasdl", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvalEditionSuffix.
        '''</summary>
        Friend ReadOnly Property EvalEditionSuffix() As String
            Get
                Return ResourceManager.GetString("EvalEditionSuffix", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvCLID.
        '''</summary>
        Friend ReadOnly Property EvvCLID() As String
            Get
                Return ResourceManager.GetString("EvvCLID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvF7r.
        '''</summary>
        Friend ReadOnly Property EvvF7r() As String
            Get
                Return ResourceManager.GetString("EvvF7r", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvF7w.
        '''</summary>
        Friend ReadOnly Property EvvF7w() As String
            Get
                Return ResourceManager.GetString("EvvF7w", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvG9EF.
        '''</summary>
        Friend ReadOnly Property EvvG9EF() As String
            Get
                Return ResourceManager.GetString("EvvG9EF", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvIsSPBS.
        '''</summary>
        Friend ReadOnly Property EvvIsSPBS() As String
            Get
                Return ResourceManager.GetString("EvvIsSPBS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvIsSPFSFS.
        '''</summary>
        Friend ReadOnly Property EvvIsSPFSFS() As String
            Get
                Return ResourceManager.GetString("EvvIsSPFSFS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvXNRD.
        '''</summary>
        Friend ReadOnly Property EvvXNRD() As String
            Get
                Return ResourceManager.GetString("EvvXNRD", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsFGetServ.
        '''</summary>
        Friend ReadOnly Property EvvsFGetServ() As String
            Get
                Return ResourceManager.GetString("EvvsFGetServ", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLDisCo.
        '''</summary>
        Friend ReadOnly Property EvvsLDisCo() As String
            Get
                Return ResourceManager.GetString("EvvsLDisCo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLGSI.
        '''</summary>
        Friend ReadOnly Property EvvsLGSI() As String
            Get
                Return ResourceManager.GetString("EvvsLGSI", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLGSIEmptyObjPer.
        '''</summary>
        Friend ReadOnly Property EvvsLGSIEmptyObjPer() As String
            Get
                Return ResourceManager.GetString("EvvsLGSIEmptyObjPer", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLGSIWhileChk.
        '''</summary>
        Friend ReadOnly Property EvvsLGSIWhileChk() As String
            Get
                Return ResourceManager.GetString("EvvsLGSIWhileChk", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLGSSGenericError.
        '''</summary>
        Friend ReadOnly Property EvvsLGSSGenericError() As String
            Get
                Return ResourceManager.GetString("EvvsLGSSGenericError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLSDom.
        '''</summary>
        Friend ReadOnly Property EvvsLSDom() As String
            Get
                Return ResourceManager.GetString("EvvsLSDom", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLSEnumDCS.
        '''</summary>
        Friend ReadOnly Property EvvsLSEnumDCS() As String
            Get
                Return ResourceManager.GetString("EvvsLSEnumDCS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLSEnumSer.
        '''</summary>
        Friend ReadOnly Property EvvsLSEnumSer() As String
            Get
                Return ResourceManager.GetString("EvvsLSEnumSer", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLSNAccesDenCA.
        '''</summary>
        Friend ReadOnly Property EvvsLSNAccesDenCA() As String
            Get
                Return ResourceManager.GetString("EvvsLSNAccesDenCA", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLSNInvClie.
        '''</summary>
        Friend ReadOnly Property EvvsLSNInvClie() As String
            Get
                Return ResourceManager.GetString("EvvsLSNInvClie", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLSNInvLev.
        '''</summary>
        Friend ReadOnly Property EvvsLSNInvLev() As String
            Get
                Return ResourceManager.GetString("EvvsLSNInvLev", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLSNInvPar.
        '''</summary>
        Friend ReadOnly Property EvvsLSNInvPar() As String
            Get
                Return ResourceManager.GetString("EvvsLSNInvPar", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLSNSize.
        '''</summary>
        Friend ReadOnly Property EvvsLSNSize() As String
            Get
                Return ResourceManager.GetString("EvvsLSNSize", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLSNa.
        '''</summary>
        Friend ReadOnly Property EvvsLSNa() As String
            Get
                Return ResourceManager.GetString("EvvsLSNa", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsLSTranslateSid.
        '''</summary>
        Friend ReadOnly Property EvvsLSTranslateSid() As String
            Get
                Return ResourceManager.GetString("EvvsLSTranslateSid", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsNetWork.
        '''</summary>
        Friend ReadOnly Property EvvsNetWork() As String
            Get
                Return ResourceManager.GetString("EvvsNetWork", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvvsOSi.
        '''</summary>
        Friend ReadOnly Property EvvsOSi() As String
            Get
                Return ResourceManager.GetString("EvvsOSi", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to FormResourceKey.
        '''</summary>
        Friend ReadOnly Property FormResourceKey() As String
            Get
                Return ResourceManager.GetString("FormResourceKey", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to GENERIC_ALL.
        '''</summary>
        Friend ReadOnly Property GENERIC_ALL() As String
            Get
                Return ResourceManager.GetString("GENERIC_ALL", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Information.
        '''</summary>
        Friend ReadOnly Property Information() As String
            Get
                Return ResourceManager.GetString("Information", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ,.
        '''</summary>
        Friend ReadOnly Property JetFormat_None() As String
            Get
                Return ResourceManager.GetString("JetFormat_None", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ;.
        '''</summary>
        Friend ReadOnly Property JetFormat_Semicolon() As String
            Get
                Return ResourceManager.GetString("JetFormat_Semicolon", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to JetRegKeyPath.
        '''</summary>
        Friend ReadOnly Property JetRegKeyPath() As String
            Get
                Return ResourceManager.GetString("JetRegKeyPath", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to JetRegKeyValue.
        '''</summary>
        Friend ReadOnly Property JetRegKeyValue() As String
            Get
                Return ResourceManager.GetString("JetRegKeyValue", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to JetTextDelimiter.
        '''</summary>
        Friend ReadOnly Property JetTextDelimiter() As String
            Get
                Return ResourceManager.GetString("JetTextDelimiter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to LOG_ACTIVATEVIEW_PROCESS.
        '''</summary>
        Friend ReadOnly Property LOG_ACTIVATEVIEW_PROCESS() As String
            Get
                Return ResourceManager.GetString("LOG_ACTIVATEVIEW_PROCESS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to LOG_DISPOSE_PROCESS.
        '''</summary>
        Friend ReadOnly Property LOG_DISPOSE_PROCESS() As String
            Get
                Return ResourceManager.GetString("LOG_DISPOSE_PROCESS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to LOG_DISPOSE_PROCESS_STEP2.
        '''</summary>
        Friend ReadOnly Property LOG_DISPOSE_PROCESS_STEP2() As String
            Get
                Return ResourceManager.GetString("LOG_DISPOSE_PROCESS_STEP2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to LOG_NAVIGATION_PROCESS.
        '''</summary>
        Friend ReadOnly Property LOG_NAVIGATION_PROCESS() As String
            Get
                Return ResourceManager.GetString("LOG_NAVIGATION_PROCESS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to LOG_SOURCE_WIZARD.
        '''</summary>
        Friend ReadOnly Property LOG_SOURCE_WIZARD() As String
            Get
                Return ResourceManager.GetString("LOG_SOURCE_WIZARD", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to LanguageInEn.
        '''</summary>
        Friend ReadOnly Property LanguageInEn() As String
            Get
                Return ResourceManager.GetString("LanguageInEn", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to LanguageInFr.
        '''</summary>
        Friend ReadOnly Property LanguageInFr() As String
            Get
                Return ResourceManager.GetString("LanguageInFr", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to MacroBuilderDialog.
        '''</summary>
        Friend ReadOnly Property MacroBuilderDialog() As String
            Get
                Return ResourceManager.GetString("MacroBuilderDialog", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to NAVIGATE_BACK.
        '''</summary>
        Friend ReadOnly Property NAVIGATE_BACK() As String
            Get
                Return ResourceManager.GetString("NAVIGATE_BACK", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to NAVIGATE_FINISH.
        '''</summary>
        Friend ReadOnly Property NAVIGATE_FINISH() As String
            Get
                Return ResourceManager.GetString("NAVIGATE_FINISH", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to NAVIGATE_NEXT.
        '''</summary>
        Friend ReadOnly Property NAVIGATE_NEXT() As String
            Get
                Return ResourceManager.GetString("NAVIGATE_NEXT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PelveraFolderName.
        '''</summary>
        Friend ReadOnly Property PelveraFolderName() As String
            Get
                Return ResourceManager.GetString("PelveraFolderName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PleaseEnterThePasswordField.
        '''</summary>
        Friend ReadOnly Property PleaseEnterThePasswordField() As String
            Get
                Return ResourceManager.GetString("PleaseEnterThePasswordField", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ProductEdition_x64.
        '''</summary>
        Friend ReadOnly Property ProductEdition_x64() As String
            Get
                Return ResourceManager.GetString("ProductEdition_x64", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ResourceFrom.
        '''</summary>
        Friend ReadOnly Property ResourceFrom() As String
            Get
                Return ResourceManager.GetString("ResourceFrom", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ScheduleAdvancedOptionsDialog_en.
        '''</summary>
        Friend ReadOnly Property ScheduleAdvancedOptionsDialog_en() As String
            Get
                Return ResourceManager.GetString("ScheduleAdvancedOptionsDialog_en", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ScheduleAdvancedOptionsDialog_ja_JA.
        '''</summary>
        Friend ReadOnly Property ScheduleAdvancedOptionsDialog_ja_JA() As String
            Get
                Return ResourceManager.GetString("ScheduleAdvancedOptionsDialog_ja_JA", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SchedulePasswordDialog.
        '''</summary>
        Friend ReadOnly Property SchedulePasswordDialog() As String
            Get
                Return ResourceManager.GetString("SchedulePasswordDialog", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to StandardFormat.
        '''</summary>
        Friend ReadOnly Property StandardFormat() As String
            Get
                Return ResourceManager.GetString("StandardFormat", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ThePasswordEnteredDidNotMatch.
        '''</summary>
        Friend ReadOnly Property ThePasswordEnteredDidNotMatch() As String
            Get
                Return ResourceManager.GetString("ThePasswordEnteredDidNotMatch", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to VersionTemplate.
        '''</summary>
        Friend ReadOnly Property VersionTemplate() As String
            Get
                Return ResourceManager.GetString("VersionTemplate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to XlsImexFormat.
        '''</summary>
        Friend ReadOnly Property XlsImexFormat() As String
            Get
                Return ResourceManager.GetString("XlsImexFormat", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Zero.
        '''</summary>
        Friend ReadOnly Property Zero() As String
            Get
                Return ResourceManager.GetString("Zero", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to cmdCancel.
        '''</summary>
        Friend ReadOnly Property cmdCancel() As String
            Get
                Return ResourceManager.GetString("cmdCancel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to cmdOk.
        '''</summary>
        Friend ReadOnly Property cmdOk() As String
            Get
                Return ResourceManager.GetString("cmdOk", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to lblConfirmPassword.
        '''</summary>
        Friend ReadOnly Property lblConfirmPassword() As String
            Get
                Return ResourceManager.GetString("lblConfirmPassword", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to lblPassword.
        '''</summary>
        Friend ReadOnly Property lblPassword() As String
            Get
                Return ResourceManager.GetString("lblPassword", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resCloseAngleBrace.
        '''</summary>
        Friend ReadOnly Property resCloseAngleBrace() As String
            Get
                Return ResourceManager.GetString("resCloseAngleBrace", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resCloseBrace.
        '''</summary>
        Friend ReadOnly Property resCloseBrace() As String
            Get
                Return ResourceManager.GetString("resCloseBrace", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resCloseFlowerBrace.
        '''</summary>
        Friend ReadOnly Property resCloseFlowerBrace() As String
            Get
                Return ResourceManager.GetString("resCloseFlowerBrace", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resCloseSqareBrace.
        '''</summary>
        Friend ReadOnly Property resCloseSqareBrace() As String
            Get
                Return ResourceManager.GetString("resCloseSqareBrace", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resDetailedLog.
        '''</summary>
        Friend ReadOnly Property resDetailedLog() As String
            Get
                Return ResourceManager.GetString("resDetailedLog", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resDollarBrace.
        '''</summary>
        Friend ReadOnly Property resDollarBrace() As String
            Get
                Return ResourceManager.GetString("resDollarBrace", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resDoubleQuote.
        '''</summary>
        Friend ReadOnly Property resDoubleQuote() As String
            Get
                Return ResourceManager.GetString("resDoubleQuote", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resEnglishFilePath.
        '''</summary>
        Friend ReadOnly Property resEnglishFilePath() As String
            Get
                Return ResourceManager.GetString("resEnglishFilePath", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resEnterValue.
        '''</summary>
        Friend ReadOnly Property resEnterValue() As String
            Get
                Return ResourceManager.GetString("resEnterValue", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resErrorOccured.
        '''</summary>
        Friend ReadOnly Property resErrorOccured() As String
            Get
                Return ResourceManager.GetString("resErrorOccured", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resFormTemplate.
        '''</summary>
        Friend ReadOnly Property resFormTemplate() As String
            Get
                Return ResourceManager.GetString("resFormTemplate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resHeaderMacro.
        '''</summary>
        Friend ReadOnly Property resHeaderMacro() As String
            Get
                Return ResourceManager.GetString("resHeaderMacro", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resHeaderValue.
        '''</summary>
        Friend ReadOnly Property resHeaderValue() As String
            Get
                Return ResourceManager.GetString("resHeaderValue", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resHebrewFilePath.
        '''</summary>
        Friend ReadOnly Property resHebrewFilePath() As String
            Get
                Return ResourceManager.GetString("resHebrewFilePath", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resOpenAngleBrace.
        '''</summary>
        Friend ReadOnly Property resOpenAngleBrace() As String
            Get
                Return ResourceManager.GetString("resOpenAngleBrace", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resOpenFlowerBrace.
        '''</summary>
        Friend ReadOnly Property resOpenFlowerBrace() As String
            Get
                Return ResourceManager.GetString("resOpenFlowerBrace", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resOpenSqareBrace.
        '''</summary>
        Friend ReadOnly Property resOpenSqareBrace() As String
            Get
                Return ResourceManager.GetString("resOpenSqareBrace", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resSeperator.
        '''</summary>
        Friend ReadOnly Property resSeperator() As String
            Get
                Return ResourceManager.GetString("resSeperator", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to resSingleQuote.
        '''</summary>
        Friend ReadOnly Property resSingleQuote() As String
            Get
                Return ResourceManager.GetString("resSingleQuote", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to txtConfirmPassword.
        '''</summary>
        Friend ReadOnly Property txtConfirmPassword() As String
            Get
                Return ResourceManager.GetString("txtConfirmPassword", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to txtPassword.
        '''</summary>
        Friend ReadOnly Property txtPassword() As String
            Get
                Return ResourceManager.GetString("txtPassword", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
