' String tables that the files read and that no file of the first commit holds: each member is a
' placeholder that returns its own name, written as the callers call it.

Namespace App.FieldMapping

Friend NotInheritable Class FormulaStrings
    Public Shared Function [ActionDelimiter]() As String
        Return NameOf([ActionDelimiter])
    End Function
    Public Shared Function [bop]() As String
        Return NameOf([bop])
    End Function
    Public Shared Function [bqp]() As String
        Return NameOf([bqp])
    End Function
    Public Shared Function [bqr]() As String
        Return NameOf([bqr])
    End Function
    Public Shared Function [btg]() As String
        Return NameOf([btg])
    End Function
    Public Shared Function [cag]() As String
        Return NameOf([cag])
    End Function
    Public Shared Function [cah]() As String
        Return NameOf([cah])
    End Function
    Public Shared Function [cal]() As String
        Return NameOf([cal])
    End Function
    Public Shared Function [CategoryPrefix]() As String
        Return NameOf([CategoryPrefix])
    End Function
    Public Shared Function [CategorySuffix]() As String
        Return NameOf([CategorySuffix])
    End Function
    Public Shared Function [cfh]() As String
        Return NameOf([cfh])
    End Function
    Public Shared Function [cfj]() As String
        Return NameOf([cfj])
    End Function
    Public Shared Function [cfy]() As String
        Return NameOf([cfy])
    End Function
    Public Shared Function [cfz]() As String
        Return NameOf([cfz])
    End Function
    Public Shared Function [cha]() As String
        Return NameOf([cha])
    End Function
    Public Shared Function [chu]() As String
        Return NameOf([chu])
    End Function
    Public Shared Function [cia]() As String
        Return NameOf([cia])
    End Function
    Public Shared Function [cjh]() As String
        Return NameOf([cjh])
    End Function
    Public Shared Function [cjm]() As String
        Return NameOf([cjm])
    End Function
    Public Shared Function [cjn]() As String
        Return NameOf([cjn])
    End Function
    Public Shared Function [cjo]() As String
        Return NameOf([cjo])
    End Function
    Public Shared Function [cjp]() As String
        Return NameOf([cjp])
    End Function
    Public Shared Function [cjq]() As String
        Return NameOf([cjq])
    End Function
    Public Shared Function [cjr]() As String
        Return NameOf([cjr])
    End Function
    Public Shared Function [cjs]() As String
        Return NameOf([cjs])
    End Function
    Public Shared Function [cjt]() As String
        Return NameOf([cjt])
    End Function
    Public Shared Function [cju]() As String
        Return NameOf([cju])
    End Function
    Public Shared Function [cjv]() As String
        Return NameOf([cjv])
    End Function
    Public Shared Function [cjw]() As String
        Return NameOf([cjw])
    End Function
    Public Shared Function [cjx]() As String
        Return NameOf([cjx])
    End Function
    Public Shared Function [cjy]() As String
        Return NameOf([cjy])
    End Function
    Public Shared Function [cjz]() As String
        Return NameOf([cjz])
    End Function
    Public Shared Function [cka]() As String
        Return NameOf([cka])
    End Function
    Public Shared Function [ckb]() As String
        Return NameOf([ckb])
    End Function
    Public Shared Function [ckc]() As String
        Return NameOf([ckc])
    End Function
    Public Shared Function [ckd]() As String
        Return NameOf([ckd])
    End Function
    Public Shared Function [cke]() As String
        Return NameOf([cke])
    End Function
    Public Shared Function [ckf]() As String
        Return NameOf([ckf])
    End Function
    Public Shared Function [ckg]() As String
        Return NameOf([ckg])
    End Function
    Public Shared Function [ckh]() As String
        Return NameOf([ckh])
    End Function
    Public Shared Function [cki]() As String
        Return NameOf([cki])
    End Function
    Public Shared Function [ckj]() As String
        Return NameOf([ckj])
    End Function
    Public Shared Function [ckk]() As String
        Return NameOf([ckk])
    End Function
    Public Shared Function [ckl]() As String
        Return NameOf([ckl])
    End Function
    Public Shared Function [ckm]() As String
        Return NameOf([ckm])
    End Function
    Public Shared Function [ckn]() As String
        Return NameOf([ckn])
    End Function
    Public Shared Function [cko]() As String
        Return NameOf([cko])
    End Function
    Public Shared Function [ckp]() As String
        Return NameOf([ckp])
    End Function
    Public Shared Function [ckq]() As String
        Return NameOf([ckq])
    End Function
    Public Shared Function [ckr]() As String
        Return NameOf([ckr])
    End Function
    Public Shared Function [cks]() As String
        Return NameOf([cks])
    End Function
    Public Shared Function [ckt]() As String
        Return NameOf([ckt])
    End Function
    Public Shared Function [cku]() As String
        Return NameOf([cku])
    End Function
    Public Shared Function [ckv]() As String
        Return NameOf([ckv])
    End Function
    Public Shared Function [ckw]() As String
        Return NameOf([ckw])
    End Function
    Public Shared Function [ckx]() As String
        Return NameOf([ckx])
    End Function
    Public Shared Function [cky]() As String
        Return NameOf([cky])
    End Function
    Public Shared Function [ckz]() As String
        Return NameOf([ckz])
    End Function
    Public Shared Function [cla]() As String
        Return NameOf([cla])
    End Function
    Public Shared Function [clb]() As String
        Return NameOf([clb])
    End Function
    Public Shared Function [clc]() As String
        Return NameOf([clc])
    End Function
    Public Shared Function [cld]() As String
        Return NameOf([cld])
    End Function
    Public Shared Function [cle]() As String
        Return NameOf([cle])
    End Function
    Public Shared Function [clf]() As String
        Return NameOf([clf])
    End Function
    Public Shared Function [clg]() As String
        Return NameOf([clg])
    End Function
    Public Shared Function [clh]() As String
        Return NameOf([clh])
    End Function
    Public Shared Function [cli]() As String
        Return NameOf([cli])
    End Function
    Public Shared Function [clj]() As String
        Return NameOf([clj])
    End Function
    Public Shared Function [clk]() As String
        Return NameOf([clk])
    End Function
    Public Shared Function [cll]() As String
        Return NameOf([cll])
    End Function
    Public Shared Function [clm]() As String
        Return NameOf([clm])
    End Function
    Public Shared Function [cln]() As String
        Return NameOf([cln])
    End Function
    Public Shared Function [clo]() As String
        Return NameOf([clo])
    End Function
    Public Shared Function [clp]() As String
        Return NameOf([clp])
    End Function
    Public Shared Function [clq]() As String
        Return NameOf([clq])
    End Function
    Public Shared Function [clr]() As String
        Return NameOf([clr])
    End Function
    Public Shared Function [cls]() As String
        Return NameOf([cls])
    End Function
    Public Shared Function [clt]() As String
        Return NameOf([clt])
    End Function
    Public Shared Function [clu]() As String
        Return NameOf([clu])
    End Function
    Public Shared Function [clv]() As String
        Return NameOf([clv])
    End Function
    Public Shared Function [clw]() As String
        Return NameOf([clw])
    End Function
    Public Shared Function [clx]() As String
        Return NameOf([clx])
    End Function
    Public Shared Function [cly]() As String
        Return NameOf([cly])
    End Function
    Public Shared Function [clz]() As String
        Return NameOf([clz])
    End Function
    Public Shared Function [cma]() As String
        Return NameOf([cma])
    End Function
    Public Shared Function [cmb]() As String
        Return NameOf([cmb])
    End Function
    Public Shared Function [cmc]() As String
        Return NameOf([cmc])
    End Function
    Public Shared Function [cmd]() As String
        Return NameOf([cmd])
    End Function
    Public Shared Function [cme]() As String
        Return NameOf([cme])
    End Function
    Public Shared Function [cmf]() As String
        Return NameOf([cmf])
    End Function
    Public Shared Function [cmg]() As String
        Return NameOf([cmg])
    End Function
    Public Shared Function [cmh]() As String
        Return NameOf([cmh])
    End Function
    Public Shared Function [cmi]() As String
        Return NameOf([cmi])
    End Function
    Public Shared Function [cmj]() As String
        Return NameOf([cmj])
    End Function
    Public Shared Function [cmk]() As String
        Return NameOf([cmk])
    End Function
    Public Shared Function [cml]() As String
        Return NameOf([cml])
    End Function
    Public Shared Function [cmm]() As String
        Return NameOf([cmm])
    End Function
    Public Shared Function [cmn]() As String
        Return NameOf([cmn])
    End Function
    Public Shared Function [cmo]() As String
        Return NameOf([cmo])
    End Function
    Public Shared Function [cmp]() As String
        Return NameOf([cmp])
    End Function
    Public Shared Function [cmq]() As String
        Return NameOf([cmq])
    End Function
    Public Shared Function [cmr]() As String
        Return NameOf([cmr])
    End Function
    Public Shared Function [cms]() As String
        Return NameOf([cms])
    End Function
    Public Shared Function [cmt]() As String
        Return NameOf([cmt])
    End Function
    Public Shared Function [cmu]() As String
        Return NameOf([cmu])
    End Function
    Public Shared Function [cmv]() As String
        Return NameOf([cmv])
    End Function
    Public Shared Function [cmw]() As String
        Return NameOf([cmw])
    End Function
    Public Shared Function [cmx]() As String
        Return NameOf([cmx])
    End Function
    Public Shared Function [cmy]() As String
        Return NameOf([cmy])
    End Function
    Public Shared Function [cmz]() As String
        Return NameOf([cmz])
    End Function
    Public Shared Function [cna]() As String
        Return NameOf([cna])
    End Function
    Public Shared Function [cnb]() As String
        Return NameOf([cnb])
    End Function
    Public Shared Function [cnc]() As String
        Return NameOf([cnc])
    End Function
    Public Shared Function [cnd]() As String
        Return NameOf([cnd])
    End Function
    Public Shared Function [cne]() As String
        Return NameOf([cne])
    End Function
    Public Shared Function [cnf]() As String
        Return NameOf([cnf])
    End Function
    Public Shared Function [cng]() As String
        Return NameOf([cng])
    End Function
    Public Shared Function [cnh]() As String
        Return NameOf([cnh])
    End Function
    Public Shared Function [cni]() As String
        Return NameOf([cni])
    End Function
    Public Shared Function [cnj]() As String
        Return NameOf([cnj])
    End Function
    Public Shared Function [cnk]() As String
        Return NameOf([cnk])
    End Function
    Public Shared Function [cnl]() As String
        Return NameOf([cnl])
    End Function
    Public Shared Function [cnm]() As String
        Return NameOf([cnm])
    End Function
    Public Shared Function [cnn]() As String
        Return NameOf([cnn])
    End Function
    Public Shared Function [cno]() As String
        Return NameOf([cno])
    End Function
    Public Shared Function [cnp]() As String
        Return NameOf([cnp])
    End Function
    Public Shared Function [cnq]() As String
        Return NameOf([cnq])
    End Function
    Public Shared Function [cnr]() As String
        Return NameOf([cnr])
    End Function
    Public Shared Function [cns]() As String
        Return NameOf([cns])
    End Function
    Public Shared Function [cnt]() As String
        Return NameOf([cnt])
    End Function
    Public Shared Function [cnu]() As String
        Return NameOf([cnu])
    End Function
    Public Shared Function [CreatePropretiesForm]() As String
        Return NameOf([CreatePropretiesForm])
    End Function
    Public Shared Function [CredentialLogMessage]() As String
        Return NameOf([CredentialLogMessage])
    End Function
    Public Shared Function [CredentialLogMethod]() As String
        Return NameOf([CredentialLogMethod])
    End Function
    Public Shared Function [CredentialLogSource]() As String
        Return NameOf([CredentialLogSource])
    End Function
    Public Shared Function [cyy]() As String
        Return NameOf([cyy])
    End Function
    Public Shared Function [cyz]() As String
        Return NameOf([cyz])
    End Function
    Public Shared Function [czb]() As String
        Return NameOf([czb])
    End Function
    Public Shared Function [czx]() As String
        Return NameOf([czx])
    End Function
    Public Shared Function [czy]() As String
        Return NameOf([czy])
    End Function
    Public Shared Function [dnz]() As String
        Return NameOf([dnz])
    End Function
    Public Shared Function [doa]() As String
        Return NameOf([doa])
    End Function
    Public Shared Function [dob]() As String
        Return NameOf([dob])
    End Function
    Public Shared Function [doc]() As String
        Return NameOf([doc])
    End Function
    Public Shared Function [dod]() As String
        Return NameOf([dod])
    End Function
    Public Shared Function [doe]() As String
        Return NameOf([doe])
    End Function
    Public Shared Function [dof]() As String
        Return NameOf([dof])
    End Function
    Public Shared Function [dog]() As String
        Return NameOf([dog])
    End Function
    Public Shared Function [doh]() As String
        Return NameOf([doh])
    End Function
    Public Shared Function [doi]() As String
        Return NameOf([doi])
    End Function
    Public Shared Function [doj]() As String
        Return NameOf([doj])
    End Function
    Public Shared Function [dok]() As String
        Return NameOf([dok])
    End Function
    Public Shared Function [dol]() As String
        Return NameOf([dol])
    End Function
    Public Shared Function [dom]() As String
        Return NameOf([dom])
    End Function
    Public Shared Function [don]() As String
        Return NameOf([don])
    End Function
    Public Shared Function [doo]() As String
        Return NameOf([doo])
    End Function
    Public Shared Function [dop]() As String
        Return NameOf([dop])
    End Function
    Public Shared Function [doq]() As String
        Return NameOf([doq])
    End Function
    Public Shared Function [dor]() As String
        Return NameOf([dor])
    End Function
    Public Shared Function [eks]() As String
        Return NameOf([eks])
    End Function
    Public Shared Function [ekt]() As String
        Return NameOf([ekt])
    End Function
    Public Shared Function [EmptyUserNameCaption]() As String
        Return NameOf([EmptyUserNameCaption])
    End Function
    Public Shared Function [EmptyUserNameMessage]() As String
        Return NameOf([EmptyUserNameMessage])
    End Function
    Public Shared Function [GetFormattingText]() As String
        Return NameOf([GetFormattingText])
    End Function
    Public Shared Function [GetFromClauseText]() As String
        Return NameOf([GetFromClauseText])
    End Function
    Public Shared Function [GetMessageCategory]() As String
        Return NameOf([GetMessageCategory])
    End Function
    Public Shared Function [GetPageClauseText]() As String
        Return NameOf([GetPageClauseText])
    End Function
    Public Shared Function [GetPageCommandText]() As String
        Return NameOf([GetPageCommandText])
    End Function
    Public Shared Function [GetPageId]() As String
        Return NameOf([GetPageId])
    End Function
    Public Shared Function [GetRetrievingText]() As String
        Return NameOf([GetRetrievingText])
    End Function
    Public Shared Function [InvalidUserNameMessage]() As String
        Return NameOf([InvalidUserNameMessage])
    End Function
    Public Shared Function [SelectComboLogMethod]() As String
        Return NameOf([SelectComboLogMethod])
    End Function
    Public Shared Function [SelectComboLogSource]() As String
        Return NameOf([SelectComboLogSource])
    End Function
    Public Shared Function [Task]() As String
        Return NameOf([Task])
    End Function
    Public Shared Function [WindowsCredential]() As String
        Return NameOf([WindowsCredential])
    End Function
    Public Shared Function [WindowsCredentialTag]() As String
        Return NameOf([WindowsCredentialTag])
    End Function
    Public Shared Function [WizardSourceFileName]() As String
        Return NameOf([WizardSourceFileName])
    End Function
    Public Shared Function [XCopyActionDelimiter]() As String
        Return NameOf([XCopyActionDelimiter])
    End Function
    Public Shared Function [Ω]() As String
        Return NameOf([Ω])
    End Function
    Public Shared Function [Ϋ]() As String
        Return NameOf([Ϋ])
    End Function
    Public Shared Function [К]() As String
        Return NameOf([К])
    End Function
    Public Shared Function [р]() As String
        Return NameOf([р])
    End Function
    Public Shared Function [с]() As String
        Return NameOf([с])
    End Function
    Public Shared Function [Ў]() As String
        Return NameOf([Ў])
    End Function
    Public Shared Function [ҝ]() As String
        Return NameOf([ҝ])
    End Function
    Public Shared Function [ң]() As String
        Return NameOf([ң])
    End Function
    Public Shared Function [ұ]() As String
        Return NameOf([ұ])
    End Function
End Class
End Namespace

Friend NotInheritable Class AllListResources
    Public Shared Function [Action_LoadingRows]() As String
        Return NameOf([Action_LoadingRows])
    End Function
    Public Shared Function [BuiltinDataBase_Label_HeaderDescription]() As String
        Return NameOf([BuiltinDataBase_Label_HeaderDescription])
    End Function
    Public Shared Function [BuiltinDataBase_Label_HeaderTitle]() As String
        Return NameOf([BuiltinDataBase_Label_HeaderTitle])
    End Function
    Public Shared Function [BuiltinFile_Label_HeaderDescription]() As String
        Return NameOf([BuiltinFile_Label_HeaderDescription])
    End Function
    Public Shared Function [BuiltinFile_Label_HeaderTitle]() As String
        Return NameOf([BuiltinFile_Label_HeaderTitle])
    End Function
    Public Shared Function [BuiltinFile_Label_HelpContent]() As String
        Return NameOf([BuiltinFile_Label_HelpContent])
    End Function
    Public Shared Function [BuiltinFile_Label_Location]() As String
        Return NameOf([BuiltinFile_Label_Location])
    End Function
    Public Shared Function [Column_SharePointListID]() As String
        Return NameOf([Column_SharePointListID])
    End Function
    Public Shared Function [Column_SharePointListName]() As String
        Return NameOf([Column_SharePointListName])
    End Function
    Public Shared Function [DataFileViewerDialog_PreparingForDisplay]() As String
        Return NameOf([DataFileViewerDialog_PreparingForDisplay])
    End Function
    Public Shared Function [Label_Back]() As String
        Return NameOf([Label_Back])
    End Function
    Public Shared Function [Label_Browse]() As String
        Return NameOf([Label_Browse])
    End Function
    Public Shared Function [Label_DataStore_DatabaseSettings]() As String
        Return NameOf([Label_DataStore_DatabaseSettings])
    End Function
    Public Shared Function [Label_DataStore_FileSettings]() As String
        Return NameOf([Label_DataStore_FileSettings])
    End Function
    Public Shared Function [Label_Next]() As String
        Return NameOf([Label_Next])
    End Function
    Public Shared Function [Label_PreviewTask]() As String
        Return NameOf([Label_PreviewTask])
    End Function
    Public Shared Function [Label_ReadingContent]() As String
        Return NameOf([Label_ReadingContent])
    End Function
    Public Shared Function [Status_Of]() As String
        Return NameOf([Status_Of])
    End Function
    Public Shared Function [Status_RowsUpTo]() As String
        Return NameOf([Status_RowsUpTo])
    End Function
    Public Shared Function [Text_DataFileViewerDialog_Name]() As String
        Return NameOf([Text_DataFileViewerDialog_Name])
    End Function
    Public Shared Function [ViewUpdateTemplate_CreateFile]() As String
        Return NameOf([ViewUpdateTemplate_CreateFile])
    End Function
    Public Shared Function [ViewUpdateTemplate_UpdateFile]() As String
        Return NameOf([ViewUpdateTemplate_UpdateFile])
    End Function
End Class

Friend NotInheritable Class JABB
    Public Shared Function [STR_10633]() As String
        Return NameOf([STR_10633])
    End Function
    Public Shared Function [STR_11460]() As String
        Return NameOf([STR_11460])
    End Function
    Public Shared Function [STR_11461]() As String
        Return NameOf([STR_11461])
    End Function
    Public Shared Function [STR_11465]() As String
        Return NameOf([STR_11465])
    End Function
    Public Shared Function [STR_11622]() As String
        Return NameOf([STR_11622])
    End Function
    Public Shared Function [STR_11814]() As String
        Return NameOf([STR_11814])
    End Function
    Public Shared Function [STR_12053]() As String
        Return NameOf([STR_12053])
    End Function
End Class

Friend NotInheritable Class ErrorType
    Public Shared Function [Error]() As String
        Return NameOf([Error])
    End Function
    Public Shared Function [Warning]() As String
        Return NameOf([Warning])
    End Function
End Class

Friend NotInheritable Class InternalConstants
    Public Shared Function [DomainUserSeparator]() As String
        Return NameOf([DomainUserSeparator])
    End Function
    Public Shared Function [InternalCategoryName_CredentialControl]() As String
        Return NameOf([InternalCategoryName_CredentialControl])
    End Function
    Public Shared Function [InternalEvent_CredentialControl_1]() As String
        Return NameOf([InternalEvent_CredentialControl_1])
    End Function
    Public Shared Function [InternalEvent_CredentialControl_2]() As String
        Return NameOf([InternalEvent_CredentialControl_2])
    End Function
    Public Shared Function [InternalEventMessage_CredentialControl_1]() As String
        Return NameOf([InternalEventMessage_CredentialControl_1])
    End Function
End Class

Friend NotInheritable Class Integratables
    Public Shared Function [EnterPassword]() As String
        Return NameOf([EnterPassword])
    End Function
    Public Shared Function [EnterUserName]() As String
        Return NameOf([EnterUserName])
    End Function
    Public Shared Function [NewProfile]() As String
        Return NameOf([NewProfile])
    End Function
    Public Shared Function [PasswordValidationFailed]() As String
        Return NameOf([PasswordValidationFailed])
    End Function
    Public Shared Function [Profile]() As String
        Return NameOf([Profile])
    End Function
    Public Shared Function [ProfileAlreadyExists]() As String
        Return NameOf([ProfileAlreadyExists])
    End Function
    Public Shared Function [ProfileCreationFailed]() As String
        Return NameOf([ProfileCreationFailed])
    End Function
    Public Shared Function [ProfileOperation]() As String
        Return NameOf([ProfileOperation])
    End Function
End Class

Namespace Pelvera.Dockit.AllList.UIManagement

Friend NotInheritable Class Constants
    Public Shared Function [ActionBlank]() As String
        Return NameOf([ActionBlank])
    End Function
    Public Shared Function [addingTermsStatusLabel]() As String
        Return NameOf([addingTermsStatusLabel])
    End Function
    Public Shared Function [AllData]() As String
        Return NameOf([AllData])
    End Function
    Public Shared Function [AllItemsListView]() As String
        Return NameOf([AllItemsListView])
    End Function
    Public Shared Function [AllList]() As String
        Return NameOf([AllList])
    End Function
    Public Shared Function [AppendTextAtTop]() As String
        Return NameOf([AppendTextAtTop])
    End Function
    Public Shared Function [AppendToExisting]() As String
        Return NameOf([AppendToExisting])
    End Function
    Public Shared Function [applicationName]() As String
        Return NameOf([applicationName])
    End Function
    Public Shared Function [ApplyAllCriteriaMet]() As String
        Return NameOf([ApplyAllCriteriaMet])
    End Function
    Public Shared Function [AttachmentColumn]() As String
        Return NameOf([AttachmentColumn])
    End Function
    Public Shared Function [BeginBodyTag]() As String
        Return NameOf([BeginBodyTag])
    End Function
    Public Shared Function [BeginContentTag]() As String
        Return NameOf([BeginContentTag])
    End Function
    Public Shared Function [BeginDivTag]() As String
        Return NameOf([BeginDivTag])
    End Function
    Public Shared Function [BeginFontEndTag]() As String
        Return NameOf([BeginFontEndTag])
    End Function
    Public Shared Function [BeginFontTag]() As String
        Return NameOf([BeginFontTag])
    End Function
    Public Shared Function [BeginHeadTag]() As String
        Return NameOf([BeginHeadTag])
    End Function
    Public Shared Function [BeginHtmlTag]() As String
        Return NameOf([BeginHtmlTag])
    End Function
    Public Shared Function [BeginNameTdTag]() As String
        Return NameOf([BeginNameTdTag])
    End Function
    Public Shared Function [BeginParaTag]() As String
        Return NameOf([BeginParaTag])
    End Function
    Public Shared Function [BeginStrongTag]() As String
        Return NameOf([BeginStrongTag])
    End Function
    Public Shared Function [BeginSummaryHtmlTag]() As String
        Return NameOf([BeginSummaryHtmlTag])
    End Function
    Public Shared Function [BeginTableTag]() As String
        Return NameOf([BeginTableTag])
    End Function
    Public Shared Function [BeginTag]() As String
        Return NameOf([BeginTag])
    End Function
    Public Shared Function [BeginTdTag]() As String
        Return NameOf([BeginTdTag])
    End Function
    Public Shared Function [BeginTemplateTableTag]() As String
        Return NameOf([BeginTemplateTableTag])
    End Function
    Public Shared Function [BeginThFTag]() As String
        Return NameOf([BeginThFTag])
    End Function
    Public Shared Function [BeginThTTag]() As String
        Return NameOf([BeginThTTag])
    End Function
    Public Shared Function [BeginThUTag]() As String
        Return NameOf([BeginThUTag])
    End Function
    Public Shared Function [BeginTrTag]() As String
        Return NameOf([BeginTrTag])
    End Function
    Public Shared Function [BeginYourTaskSettingsText]() As String
        Return NameOf([BeginYourTaskSettingsText])
    End Function
    Public Shared Function [Columns]() As String
        Return NameOf([Columns])
    End Function
    Public Shared Function [CommandLineArguments]() As String
        Return NameOf([CommandLineArguments])
    End Function
    Public Shared Function [CommandLineArgumentsOperation]() As String
        Return NameOf([CommandLineArgumentsOperation])
    End Function
    Public Shared Function [ConditionSeparatorFormat]() As String
        Return NameOf([ConditionSeparatorFormat])
    End Function
    Public Shared Function [ContextAnd]() As String
        Return NameOf([ContextAnd])
    End Function
    Public Shared Function [ContextCloseBracket]() As String
        Return NameOf([ContextCloseBracket])
    End Function
    Public Shared Function [ContextContains]() As String
        Return NameOf([ContextContains])
    End Function
    Public Shared Function [ContextEndQuote]() As String
        Return NameOf([ContextEndQuote])
    End Function
    Public Shared Function [ContextEvos]() As String
        Return NameOf([ContextEvos])
    End Function
    Public Shared Function [ContextLeftBrackets]() As String
        Return NameOf([ContextLeftBrackets])
    End Function
    Public Shared Function [ContextOpenBracket]() As String
        Return NameOf([ContextOpenBracket])
    End Function
    Public Shared Function [ContextOpenBracketASText]() As String
        Return NameOf([ContextOpenBracketASText])
    End Function
    Public Shared Function [ContextOr]() As String
        Return NameOf([ContextOr])
    End Function
    Public Shared Function [ContextRightBrackets]() As String
        Return NameOf([ContextRightBrackets])
    End Function
    Public Shared Function [ContextSingleQuote]() As String
        Return NameOf([ContextSingleQuote])
    End Function
    Public Shared Function [ContextStartQuote]() As String
        Return NameOf([ContextStartQuote])
    End Function
    Public Shared Function [CreateUnAvailableFolders]() As String
        Return NameOf([CreateUnAvailableFolders])
    End Function
    Public Shared Function [CustomMetadataText]() As String
        Return NameOf([CustomMetadataText])
    End Function
    Public Shared Function [DataSeparator]() As String
        Return NameOf([DataSeparator])
    End Function
    Public Shared Function [Default]() As String
        Return NameOf([Default])
    End Function
    Public Shared Function [DeleteDocumentsAllList]() As String
        Return NameOf([DeleteDocumentsAllList])
    End Function
    Public Shared Function [DocType]() As String
        Return NameOf([DocType])
    End Function
    Public Shared Function [DocumentsAllListText]() As String
        Return NameOf([DocumentsAllListText])
    End Function
    Public Shared Function [DocumentText]() As String
        Return NameOf([DocumentText])
    End Function
    Public Shared Function [Dollar]() As String
        Return NameOf([Dollar])
    End Function
    Public Shared Function [DomainTempate]() As String
        Return NameOf([DomainTempate])
    End Function
    Public Shared Function [DoNotCreate]() As String
        Return NameOf([DoNotCreate])
    End Function
    Public Shared Function [DoNotMetadataCondition]() As String
        Return NameOf([DoNotMetadataCondition])
    End Function
    Public Shared Function [DoNotSpecifyVersion]() As String
        Return NameOf([DoNotSpecifyVersion])
    End Function
    Public Shared Function [EigthGroupOperation]() As String
        Return NameOf([EigthGroupOperation])
    End Function
    Public Shared Function [EndBodyTag]() As String
        Return NameOf([EndBodyTag])
    End Function
    Public Shared Function [EndDivTag]() As String
        Return NameOf([EndDivTag])
    End Function
    Public Shared Function [EndHeadTag]() As String
        Return NameOf([EndHeadTag])
    End Function
    Public Shared Function [EndHtmlTag]() As String
        Return NameOf([EndHtmlTag])
    End Function
    Public Shared Function [EndNameTdTag]() As String
        Return NameOf([EndNameTdTag])
    End Function
    Public Shared Function [EndParaTag]() As String
        Return NameOf([EndParaTag])
    End Function
    Public Shared Function [EndQuotes]() As String
        Return NameOf([EndQuotes])
    End Function
    Public Shared Function [EndStrongTag]() As String
        Return NameOf([EndStrongTag])
    End Function
    Public Shared Function [EndTableTag]() As String
        Return NameOf([EndTableTag])
    End Function
    Public Shared Function [EndTag]() As String
        Return NameOf([EndTag])
    End Function
    Public Shared Function [EndTdTag]() As String
        Return NameOf([EndTdTag])
    End Function
    Public Shared Function [EndThTag]() As String
        Return NameOf([EndThTag])
    End Function
    Public Shared Function [EndTrTag]() As String
        Return NameOf([EndTrTag])
    End Function
    Public Shared Function [fieldTermDefaultValueSearchingStatusLabel]() As String
        Return NameOf([fieldTermDefaultValueSearchingStatusLabel])
    End Function
    Public Shared Function [fifthGroupOperation]() As String
        Return NameOf([fifthGroupOperation])
    End Function
    Public Shared Function [FileOptions]() As String
        Return NameOf([FileOptions])
    End Function
    Public Shared Function [FileOptionText]() As String
        Return NameOf([FileOptionText])
    End Function
    Public Shared Function [FolderAndItemOptions]() As String
        Return NameOf([FolderAndItemOptions])
    End Function
    Public Shared Function [FolderOption]() As String
        Return NameOf([FolderOption])
    End Function
    Public Shared Function [FolderText]() As String
        Return NameOf([FolderText])
    End Function
    Public Shared Function [FourthGroupOperation]() As String
        Return NameOf([FourthGroupOperation])
    End Function
    Public Shared Function [getDocument]() As String
        Return NameOf([getDocument])
    End Function
    Public Shared Function [getHookOutEventStatus]() As String
        Return NameOf([getHookOutEventStatus])
    End Function
    Public Shared Function [getRecordStatusLabel]() As String
        Return NameOf([getRecordStatusLabel])
    End Function
    Public Shared Function [Greater]() As String
        Return NameOf([Greater])
    End Function
    Public Shared Function [GreaterText]() As String
        Return NameOf([GreaterText])
    End Function
    Public Shared Function [HowMetadata]() As String
        Return NameOf([HowMetadata])
    End Function
    Public Shared Function [ISO8601DateFormat]() As String
        Return NameOf([ISO8601DateFormat])
    End Function
    Public Shared Function [ItemAllFolders]() As String
        Return NameOf([ItemAllFolders])
    End Function
    Public Shared Function [ItemOption]() As String
        Return NameOf([ItemOption])
    End Function
    Public Shared Function [ItemsInAllFolders]() As String
        Return NameOf([ItemsInAllFolders])
    End Function
    Public Shared Function [ItemsInTopLevelFolder]() As String
        Return NameOf([ItemsInTopLevelFolder])
    End Function
    Public Shared Function [ItemsToDeleteOperation]() As String
        Return NameOf([ItemsToDeleteOperation])
    End Function
    Public Shared Function [ItemsTopLevelOnly]() As String
        Return NameOf([ItemsTopLevelOnly])
    End Function
    Public Shared Function [ItemsToUpdateOperation]() As String
        Return NameOf([ItemsToUpdateOperation])
    End Function
    Public Shared Function [labelTermNotFoundError]() As String
        Return NameOf([labelTermNotFoundError])
    End Function
    Public Shared Function [Less]() As String
        Return NameOf([Less])
    End Function
    Public Shared Function [LessText]() As String
        Return NameOf([LessText])
    End Function
    Public Shared Function [LoadDialogProcess]() As String
        Return NameOf([LoadDialogProcess])
    End Function
    Public Shared Function [loadTermsLabel]() As String
        Return NameOf([loadTermsLabel])
    End Function
    Public Shared Function [LoggedInAccount]() As String
        Return NameOf([LoggedInAccount])
    End Function
    ' The task type whose settings the summary lists as a lookup file's (TaskSummaryViewer): the library (batch) wizard's.
    Public Shared Function [Lookup]() As String
        Return Wizards.TaskWizardManager.LibraryTaskTypeName()
    End Function
    Public Shared Function [MappingTemples]() As String
        Return NameOf([MappingTemples])
    End Function
    Public Shared Function [MappingView]() As String
        Return NameOf([MappingView])
    End Function
    Public Shared Function [MetadataConditionGroup]() As String
        Return NameOf([MetadataConditionGroup])
    End Function
    Public Shared Function [MetadataConditonGroupOperation]() As String
        Return NameOf([MetadataConditonGroupOperation])
    End Function
    Public Shared Function [MetadataGroupText]() As String
        Return NameOf([MetadataGroupText])
    End Function
    Public Shared Function [MetadataOperation]() As String
        Return NameOf([MetadataOperation])
    End Function
    Public Shared Function [MetadataOptions]() As String
        Return NameOf([MetadataOptions])
    End Function
    Public Shared Function [MetadataUpdateText]() As String
        Return NameOf([MetadataUpdateText])
    End Function
    Public Shared Function [MetadataVersion]() As String
        Return NameOf([MetadataVersion])
    End Function
    Public Shared Function [Move]() As String
        Return NameOf([Move])
    End Function
    Public Shared Function [MoveCopy]() As String
        Return NameOf([MoveCopy])
    End Function
    Public Shared Function [NinthGroupOperation]() As String
        Return NameOf([NinthGroupOperation])
    End Function
    Public Shared Function [NoneString]() As String
        Return NameOf([NoneString])
    End Function
    Public Shared Function [NotSupportedEndTag]() As String
        Return NameOf([NotSupportedEndTag])
    End Function
    Public Shared Function [NotSupportedTag]() As String
        Return NameOf([NotSupportedTag])
    End Function
    Public Shared Function [OdfmServiceAccount]() As String
        Return NameOf([OdfmServiceAccount])
    End Function
    Public Shared Function [OnLoadOperation]() As String
        Return NameOf([OnLoadOperation])
    End Function
    Public Shared Function [OperationApplyQuery]() As String
        Return NameOf([OperationApplyQuery])
    End Function
    Public Shared Function [OperationDeleteQuery]() As String
        Return NameOf([OperationDeleteQuery])
    End Function
    Public Shared Function [OverwriteExisting]() As String
        Return NameOf([OverwriteExisting])
    End Function
    Public Shared Function [PleaseSelectString]() As String
        Return NameOf([PleaseSelectString])
    End Function
    Public Shared Function [PrepareLoadOperation]() As String
        Return NameOf([PrepareLoadOperation])
    End Function
    Public Shared Function [Quotes]() As String
        Return NameOf([Quotes])
    End Function
    Public Shared Function [readingTermsError]() As String
        Return NameOf([readingTermsError])
    End Function
    Public Shared Function [ReferenceColumn]() As String
        Return NameOf([ReferenceColumn])
    End Function
    Public Shared Function [RefreshListProcess]() As String
        Return NameOf([RefreshListProcess])
    End Function
    Public Shared Function [Resubmit]() As String
        Return NameOf([Resubmit])
    End Function
    Public Shared Function [RetainExisting]() As String
        Return NameOf([RetainExisting])
    End Function
    Public Shared Function [SavedCredentailUser]() As String
        Return NameOf([SavedCredentailUser])
    End Function
    Public Shared Function [SavedCredentialTag]() As String
        Return NameOf([SavedCredentialTag])
    End Function
    Public Shared Function [SecondGroupOperation]() As String
        Return NameOf([SecondGroupOperation])
    End Function
    Public Shared Function [SeparatorFormat]() As String
        Return NameOf([SeparatorFormat])
    End Function
    Public Shared Function [ServiceAccount]() As String
        Return NameOf([ServiceAccount])
    End Function
    Public Shared Function [SevenGroupOperation]() As String
        Return NameOf([SevenGroupOperation])
    End Function
    Public Shared Function [SiteCredentialCommand]() As String
        Return NameOf([SiteCredentialCommand])
    End Function
    Public Shared Function [SiteCredentialEndCommand]() As String
        Return NameOf([SiteCredentialEndCommand])
    End Function
    Public Shared Function [SiteSettingsOperation]() As String
        Return NameOf([SiteSettingsOperation])
    End Function
    Public Shared Function [SiteUrl]() As String
        Return NameOf([SiteUrl])
    End Function
    Public Shared Function [SpaceText]() As String
        Return NameOf([SpaceText])
    End Function
    Public Shared Function [SpecifyVersion]() As String
        Return NameOf([SpecifyVersion])
    End Function
    Public Shared Function [StyleSheetName]() As String
        Return NameOf([StyleSheetName])
    End Function
    Public Shared Function [SummaryExceptionMessage]() As String
        Return NameOf([SummaryExceptionMessage])
    End Function
    Public Shared Function [SystemMetadataOperation]() As String
        Return NameOf([SystemMetadataOperation])
    End Function
    Public Shared Function [TargetLibrary]() As String
        Return NameOf([TargetLibrary])
    End Function
    Public Shared Function [TargetSiteSettings]() As String
        Return NameOf([TargetSiteSettings])
    End Function
    Public Shared Function [TaskSummaryViewer]() As String
        Return NameOf([TaskSummaryViewer])
    End Function
    Public Shared Function [TermSeparator]() As String
        Return NameOf([TermSeparator])
    End Function
    Public Shared Function [Type]() As String
        Return NameOf([Type])
    End Function
    Public Shared Function [UnAvailableFolders]() As String
        Return NameOf([UnAvailableFolders])
    End Function
    Public Shared Function [UpdateMetadata]() As String
        Return NameOf([UpdateMetadata])
    End Function
    Public Shared Function [UpdateMetadataNotSatisfies]() As String
        Return NameOf([UpdateMetadataNotSatisfies])
    End Function
    Public Shared Function [UploadMetadataFile]() As String
        Return NameOf([UploadMetadataFile])
    End Function
    Public Shared Function [UrlMapping]() As String
        Return NameOf([UrlMapping])
    End Function
    Public Shared Function [UserName]() As String
        Return NameOf([UserName])
    End Function
    Public Shared Function [UserTemplate]() As String
        Return NameOf([UserTemplate])
    End Function
    Public Shared Function [VersionOptions]() As String
        Return NameOf([VersionOptions])
    End Function
    Public Shared Function [WebLink]() As String
        Return NameOf([WebLink])
    End Function
    Public Shared Function [WebLinkAnd]() As String
        Return NameOf([WebLinkAnd])
    End Function
    Public Shared Function [WebLinkDescSingleQuote]() As String
        Return NameOf([WebLinkDescSingleQuote])
    End Function
    Public Shared Function [WebLinkOr]() As String
        Return NameOf([WebLinkOr])
    End Function
    Public Shared Function [WebLinkUrlDescription]() As String
        Return NameOf([WebLinkUrlDescription])
    End Function
    Public Shared Function [WebLinkUrlLike]() As String
        Return NameOf([WebLinkUrlLike])
    End Function
    Public Shared Function [WildChar]() As String
        Return NameOf([WildChar])
    End Function
    Public Shared Function [Worksheet]() As String
        Return NameOf([Worksheet])
    End Function
    Public Shared Function [xlsExtn]() As String
        Return NameOf([xlsExtn])
    End Function
    Public Shared Function [xlsxExtn]() As String
        Return NameOf([xlsxExtn])
    End Function
End Class
End Namespace

Friend NotInheritable Class ColumnNames
    Public Shared Function [Attachments]() As String
        Return NameOf([Attachments])
    End Function
    Public Shared Function [Author]() As String
        Return NameOf([Author])
    End Function
    Public Shared Function [BccAddress]() As String
        Return NameOf([BccAddress])
    End Function
    Public Shared Function [CcAddress]() As String
        Return NameOf([CcAddress])
    End Function
    Public Shared Function [CheckoutUser]() As String
        Return NameOf([CheckoutUser])
    End Function
    Public Shared Function [ColumnStyle]() As String
        Return NameOf([ColumnStyle])
    End Function
    Public Shared Function [ComplianceAssetId]() As String
        Return NameOf([ComplianceAssetId])
    End Function
    Public Shared Function [ComplianceFlags]() As String
        Return NameOf([ComplianceFlags])
    End Function
    Public Shared Function [ComplianceTag]() As String
        Return NameOf([ComplianceTag])
    End Function
    Public Shared Function [ContainsLinks]() As String
        Return NameOf([ContainsLinks])
    End Function
    Public Shared Function [ContentType]() As String
        Return NameOf([ContentType])
    End Function
    Public Shared Function [Created]() As String
        Return NameOf([Created])
    End Function
    Public Shared Function [Description]() As String
        Return NameOf([Description])
    End Function
    Public Shared Function [DocIcon]() As String
        Return NameOf([DocIcon])
    End Function
    Public Shared Function [Edit]() As String
        Return NameOf([Edit])
    End Function
    Public Shared Function [Editor]() As String
        Return NameOf([Editor])
    End Function
    Public Shared Function [ExpirationTime]() As String
        Return NameOf([ExpirationTime])
    End Function
    Public Shared Function [FileSizeDisplay]() As String
        Return NameOf([FileSizeDisplay])
    End Function
    Public Shared Function [FromAddress]() As String
        Return NameOf([FromAddress])
    End Function
    Public Shared Function [HoldTags]() As String
        Return NameOf([HoldTags])
    End Function
    Public Shared Function [ID]() As String
        Return NameOf([ID])
    End Function
    Public Shared Function [LabelMetadata]() As String
        Return NameOf([LabelMetadata])
    End Function
    Public Shared Function [MimeVersion]() As String
        Return NameOf([MimeVersion])
    End Function
    Public Shared Function [Modified]() As String
        Return NameOf([Modified])
    End Function
    Public Shared Function [ModifiedBy]() As String
        Return NameOf([ModifiedBy])
    End Function
    Public Shared Function [Name]() As String
        Return NameOf([Name])
    End Function
    Public Shared Function [NumberOfLines]() As String
        Return NameOf([NumberOfLines])
    End Function
    Public Shared Function [ParentID]() As String
        Return NameOf([ParentID])
    End Function
    Public Shared Function [Priority]() As String
        Return NameOf([Priority])
    End Function
    Public Shared Function [PublishingIsFurlPage]() As String
        Return NameOf([PublishingIsFurlPage])
    End Function
    Public Shared Function [PublishingPageImage]() As String
        Return NameOf([PublishingPageImage])
    End Function
    Public Shared Function [PublishingPageLayout]() As String
        Return NameOf([PublishingPageLayout])
    End Function
    Public Shared Function [RecordDeclarationID]() As String
        Return NameOf([RecordDeclarationID])
    End Function
    Public Shared Function [ReplyTo]() As String
        Return NameOf([ReplyTo])
    End Function
    Public Shared Function [SendTime]() As String
        Return NameOf([SendTime])
    End Function
    Public Shared Function [SharedWithUsers]() As String
        Return NameOf([SharedWithUsers])
    End Function
    Public Shared Function [Subject]() As String
        Return NameOf([Subject])
    End Function
    Public Shared Function [Title]() As String
        Return NameOf([Title])
    End Function
    Public Shared Function [ToAddress]() As String
        Return NameOf([ToAddress])
    End Function
    Public Shared Function [UiVersion]() As String
        Return NameOf([UiVersion])
    End Function
    Public Shared Function [VariationString]() As String
        Return NameOf([VariationString])
    End Function
End Class

Friend NotInheritable Class ResourceLiterals
    Public Shared Function [BalloonToolTipTitle]() As String
        Return NameOf([BalloonToolTipTitle])
    End Function
    Public Shared Function [CreateAsNewListItemName]() As String
        Return NameOf([CreateAsNewListItemName])
    End Function
    Public Shared Function [CreateAsNewListItemText]() As String
        Return NameOf([CreateAsNewListItemText])
    End Function
    Public Shared Function [DefaultFontName]() As String
        Return NameOf([DefaultFontName])
    End Function
    Public Shared Function [FileNameColumnText]() As String
        Return NameOf([FileNameColumnText])
    End Function
    Public Shared Function [FileVersionStatusViewDescription]() As String
        Return NameOf([FileVersionStatusViewDescription])
    End Function
    Public Shared Function [FileVersionStatusViewName]() As String
        Return NameOf([FileVersionStatusViewName])
    End Function
    Public Shared Function [FileVersionStatusViewTitle]() As String
        Return NameOf([FileVersionStatusViewTitle])
    End Function
    Public Shared Function [FindAndSelectLogContext]() As String
        Return NameOf([FindAndSelectLogContext])
    End Function
    Public Shared Function [FindAndSelectLogSource]() As String
        Return NameOf([FindAndSelectLogSource])
    End Function
    Public Shared Function [GroupBox3Name]() As String
        Return NameOf([GroupBox3Name])
    End Function
    Public Shared Function [ImportActionPanelName]() As String
        Return NameOf([ImportActionPanelName])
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
    Public Shared Function [Label4FontName]() As String
        Return NameOf([Label4FontName])
    End Function
    Public Shared Function [Label4Name]() As String
        Return NameOf([Label4Name])
    End Function
    Public Shared Function [Label4Text]() As String
        Return NameOf([Label4Text])
    End Function
    Public Shared Function [LoadErrorMessage]() As String
        Return NameOf([LoadErrorMessage])
    End Function
    Public Shared Function [NoReferenceColumnMessage]() As String
        Return NameOf([NoReferenceColumnMessage])
    End Function
    Public Shared Function [OverwriteExistingItemOptionName]() As String
        Return NameOf([OverwriteExistingItemOptionName])
    End Function
    Public Shared Function [OverwriteExistingItemOptionText]() As String
        Return NameOf([OverwriteExistingItemOptionText])
    End Function
    Public Shared Function [Panel3Name]() As String
        Return NameOf([Panel3Name])
    End Function
    Public Shared Function [Panel4Name]() As String
        Return NameOf([Panel4Name])
    End Function
    Public Shared Function [Panel5Name]() As String
        Return NameOf([Panel5Name])
    End Function
    Public Shared Function [ReferenceColumnLabelName]() As String
        Return NameOf([ReferenceColumnLabelName])
    End Function
    Public Shared Function [TimestampFolderBoxName]() As String
        Return NameOf([TimestampFolderBoxName])
    End Function
    Public Shared Function [TimestampFolderBoxToolTipKey]() As String
        Return NameOf([TimestampFolderBoxToolTipKey])
    End Function
    Public Shared Function [UpdateWithoutVersionOptionBoxName]() As String
        Return NameOf([UpdateWithoutVersionOptionBoxName])
    End Function
    Public Shared Function [UpdateWithoutVersionOptionBoxToolTipKey]() As String
        Return NameOf([UpdateWithoutVersionOptionBoxToolTipKey])
    End Function
    Public Shared Function [UpdateWithoutVersionOptionName]() As String
        Return NameOf([UpdateWithoutVersionOptionName])
    End Function
    Public Shared Function [UpdateWithoutVersionOptionText]() As String
        Return NameOf([UpdateWithoutVersionOptionText])
    End Function
    Public Shared Function [UpdateWithVersionOptionName]() As String
        Return NameOf([UpdateWithVersionOptionName])
    End Function
    Public Shared Function [UpdateWithVersionOptionText]() As String
        Return NameOf([UpdateWithVersionOptionText])
    End Function
    Public Shared Function [ValidateErrorMessage]() As String
        Return NameOf([ValidateErrorMessage])
    End Function
    Public Shared Function [WarningLinkMoreInfoLabelName]() As String
        Return NameOf([WarningLinkMoreInfoLabelName])
    End Function
    Public Shared Function [WarningLinkMoreInfoLabelText]() As String
        Return NameOf([WarningLinkMoreInfoLabelText])
    End Function
    Public Shared Function [WarningLinkMoreInfoLabelToolTipKey]() As String
        Return NameOf([WarningLinkMoreInfoLabelToolTipKey])
    End Function
    Public Shared Function [WarningPanelName]() As String
        Return NameOf([WarningPanelName])
    End Function
    Public Shared Function [WarningPanelToolTipKey]() As String
        Return NameOf([WarningPanelToolTipKey])
    End Function
    Public Shared Function [WarningToolTipTitle]() As String
        Return NameOf([WarningToolTipTitle])
    End Function
End Class

Namespace System.Resources

Friend NotInheritable Class Locale
    Public Shared Function [Content]() As String
        Return NameOf([Content])
    End Function
    Public Shared Function [Created_Date]() As String
        Return NameOf([Created_Date])
    End Function
    Public Shared Function [DayName]() As String
        Return NameOf([DayName])
    End Function
    Public Shared Function [Directory_Name]() As String
        Return NameOf([Directory_Name])
    End Function
    Public Shared Function [Directory_path]() As String
        Return NameOf([Directory_path])
    End Function
    Public Shared Function [EnterTextAsParameter]() As String
        Return NameOf([EnterTextAsParameter])
    End Function
    Public Shared Function [filename]() As String
        Return NameOf([filename])
    End Function
    Public Shared Function [Hour]() As String
        Return NameOf([Hour])
    End Function
    Public Shared Function [method]() As String
        Return NameOf([method])
    End Function
    Public Shared Function [Minute]() As String
        Return NameOf([Minute])
    End Function
    Public Shared Function [Modified_Date]() As String
        Return NameOf([Modified_Date])
    End Function
    Public Shared Function [Month]() As String
        Return NameOf([Month])
    End Function
    Public Shared Function [Source]() As String
        Return NameOf([Source])
    End Function
    Public Shared Function [SourceTypeGet]() As String
        Return NameOf([SourceTypeGet])
    End Function
    Public Shared Function [SourceTypeRange]() As String
        Return NameOf([SourceTypeRange])
    End Function
    Public Shared Function [SourceTypeSet]() As String
        Return NameOf([SourceTypeSet])
    End Function
    Public Shared Function [Value]() As String
        Return NameOf([Value])
    End Function
    Public Shared Function [Workflow]() As String
        Return NameOf([Workflow])
    End Function
    Public Shared Function [Year]() As String
        Return NameOf([Year])
    End Function
End Class
End Namespace

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews

<HideModuleName()>
Friend Module UpdateViewsStrings
    Friend Function [strBatchOptions]() As String
        Return NameOf([strBatchOptions])
    End Function
    Friend Function [strBrowseButtonClickException]() As String
        Return NameOf([strBrowseButtonClickException])
    End Function
    Friend Function [strContentType]() As String
        Return NameOf([strContentType])
    End Function
    Friend Function [strCSVFileFilter]() As String
        Return NameOf([strCSVFileFilter])
    End Function
    Friend Function [strEnterHiddenSheetName]() As String
        Return NameOf([strEnterHiddenSheetName])
    End Function
    Friend Function [strExcelFileFilter]() As String
        Return NameOf([strExcelFileFilter])
    End Function
    Friend Function [strFindException]() As String
        Return NameOf([strFindException])
    End Function
    Friend Function [strHiddenSheetName]() As String
        Return NameOf([strHiddenSheetName])
    End Function
    Friend Function [strInvalidCast]() As String
        Return NameOf([strInvalidCast])
    End Function
    Friend Function [strInvalidFile]() As String
        Return NameOf([strInvalidFile])
    End Function
    Friend Function [strLoadBatchPanelException]() As String
        Return NameOf([strLoadBatchPanelException])
    End Function
    Friend Function [strLoadDTException]() As String
        Return NameOf([strLoadDTException])
    End Function
    Friend Function [strLoadException]() As String
        Return NameOf([strLoadException])
    End Function
    Friend Function [strLoadingPannel]() As String
        Return NameOf([strLoadingPannel])
    End Function
    Friend Function [strLoadSheetException]() As String
        Return NameOf([strLoadSheetException])
    End Function
    Friend Function [strMetadataDefaultException]() As String
        Return NameOf([strMetadataDefaultException])
    End Function
    Friend Function [strMetadataExtration]() As String
        Return NameOf([strMetadataExtration])
    End Function
    Friend Function [strMetadataFieldCaptionHasAlreadybeenAdded]() As String
        Return NameOf([strMetadataFieldCaptionHasAlreadybeenAdded])
    End Function
    Friend Function [strMetadataFieldsExtractedfrom]() As String
        Return NameOf([strMetadataFieldsExtractedfrom])
    End Function
    Friend Function [strMetadataTemplateFileName]() As String
        Return NameOf([strMetadataTemplateFileName])
    End Function
    Friend Function [strModuleName]() As String
        Return NameOf([strModuleName])
    End Function
    Friend Function [strNone]() As String
        Return NameOf([strNone])
    End Function
    Friend Function [strPleaseSpecifyActionColumn]() As String
        Return NameOf([strPleaseSpecifyActionColumn])
    End Function
    Friend Function [strPleaseSpecifyFileName]() As String
        Return NameOf([strPleaseSpecifyFileName])
    End Function
    Friend Function [strPleaseSpecifyReferenceField]() As String
        Return NameOf([strPleaseSpecifyReferenceField])
    End Function
    Friend Function [strReadingMetadata]() As String
        Return NameOf([strReadingMetadata])
    End Function
    Friend Function [strSampleMetadataTemplateCsvException]() As String
        Return NameOf([strSampleMetadataTemplateCsvException])
    End Function
    Friend Function [strSampleMetadataTemplateCsvExceptionCategory]() As String
        Return NameOf([strSampleMetadataTemplateCsvExceptionCategory])
    End Function
    Friend Function [strSampleMetadataTemplateFileName]() As String
        Return NameOf([strSampleMetadataTemplateFileName])
    End Function
    Friend Function [strSelectedSheetException]() As String
        Return NameOf([strSelectedSheetException])
    End Function
    Friend Function [strUpdateMetadataValueTemplateCsv]() As String
        Return NameOf([strUpdateMetadataValueTemplateCsv])
    End Function
    Friend Function [strUpdateMetadataValueTemplateExcel]() As String
        Return NameOf([strUpdateMetadataValueTemplateExcel])
    End Function
    Friend Function [strUpdateMetadataValueWithActionTemplateCsv]() As String
        Return NameOf([strUpdateMetadataValueWithActionTemplateCsv])
    End Function
    Friend Function [strUpdateMetadataValueWithActionTemplateExcel]() As String
        Return NameOf([strUpdateMetadataValueWithActionTemplateExcel])
    End Function
End Module
End Namespace

Namespace AllListUpdatingWizard
    ''' <summary>The part's string table, read under this namespace by the site wizard's summary view.</summary>
    Friend NotInheritable Class ResourceStrings
        Inherits Global.ResourceStrings
    End Class
End Namespace

''' <summary>Resource names of the workflow source types (ResLocal.Workflows.Workflow.X).</summary>
Friend NotInheritable Class ResLocal
    Friend NotInheritable Class Workflows
        Friend NotInheritable Class Workflow
            Public Shared Function TypeScriptCode() As String
                Return NameOf(TypeScriptCode)
            End Function
        End Class
    End Class
End Class
