// The rest of the importer's string table Export.Data.ImportMessages (StringTables/ImportMessages.cs) that the other
// version's folders (App/Importing, Export/Data, DocumentImport, ...) call; missing from the first commit. Each member
// returns its own name (placeholder per BUILD.md), written as the callers call it (method or property).
namespace Export.Data
{
    internal static partial class ImportMessages
    {
        internal static string AddRecordFailed { get { return nameof(AddRecordFailed); } }
        internal static string AdjustAmountFailed { get { return nameof(AdjustAmountFailed); } }
        internal static string AmountAttribute { get { return nameof(AmountAttribute); } }
        internal static string AmountLogCategory { get { return nameof(AmountLogCategory); } }
        internal static string AmountRoot { get { return nameof(AmountRoot); } }
        internal static string AuthenticationModeColumn() { return nameof(AuthenticationModeColumn); }
        internal static string BackupTaskIntermediateMetadataFilename() { return nameof(BackupTaskIntermediateMetadataFilename); }
        internal static string BackupTaskLogMetadataFilename() { return nameof(BackupTaskLogMetadataFilename); }
        internal static string BaseType() { return nameof(BaseType); }
        internal static string BatchFileAccessCheck() { return nameof(BatchFileAccessCheck); }
        internal static string BatchFileAccessCheckMessage() { return nameof(BatchFileAccessCheckMessage); }
        internal static string BatchFileError() { return nameof(BatchFileError); }
        internal static string BatchMappingEntityLevel() { return nameof(BatchMappingEntityLevel); }
        internal static string BatchPosition() { return nameof(BatchPosition); }
        internal static string CheckMetadataPathField() { return nameof(CheckMetadataPathField); }
        internal static string CheckPathField() { return nameof(CheckPathField); }
        internal static string CloseLogfile() { return nameof(CloseLogfile); }
        internal static string ColumnMappingModeColumn() { return nameof(ColumnMappingModeColumn); }
        internal static string ColumnMappingTable() { return nameof(ColumnMappingTable); }
        internal static string ColumnMissingDetail() { return nameof(ColumnMissingDetail); }
        internal static string ConnectionExtendedProperties() { return nameof(ConnectionExtendedProperties); }
        internal static string ConsumedAmountAttribute { get { return nameof(ConsumedAmountAttribute); } }
        internal static string ConsumedAttribute { get { return nameof(ConsumedAttribute); } }
        internal static string ContaminatedColumn() { return nameof(ContaminatedColumn); }
        internal static string CountRowsQuery() { return nameof(CountRowsQuery); }
        internal static string CreateNewFolder() { return nameof(CreateNewFolder); }
        internal static string CustomValueColumn() { return nameof(CustomValueColumn); }
        internal static string DataTable { get { return nameof(DataTable); } }
        internal static string DefaultDelimiter() { return nameof(DefaultDelimiter); }
        internal static string DefaultExpression() { return nameof(DefaultExpression); }
        internal static string DefaultSourceRelation() { return nameof(DefaultSourceRelation); }
        internal static string DefaultValueExpressionColumn() { return nameof(DefaultValueExpressionColumn); }
        internal static string DefaultValueSourceColumn() { return nameof(DefaultValueSourceColumn); }
        internal static string DefaultValueTextColumn() { return nameof(DefaultValueTextColumn); }
        internal static string DeleteObject() { return nameof(DeleteObject); }
        internal static string DepthAttribute { get { return nameof(DepthAttribute); } }
        internal static string DestinationColumnRequired() { return nameof(DestinationColumnRequired); }
        internal static string DestinationColumnRequiredForRestructure() { return nameof(DestinationColumnRequiredForRestructure); }
        internal static string DestinationImportMode() { return nameof(DestinationImportMode); }
        internal static string DestinationPath() { return nameof(DestinationPath); }
        internal static string DestinationPathColumn() { return nameof(DestinationPathColumn); }
        internal static string DestinationPathColumnAbsent() { return nameof(DestinationPathColumnAbsent); }
        internal static string DestinationPathColumnFound() { return nameof(DestinationPathColumnFound); }
        internal static string DestinationPathColumnMissing() { return nameof(DestinationPathColumnMissing); }
        internal static string DestinationPathColumnNotAvailablecheck() { return nameof(DestinationPathColumnNotAvailablecheck); }
        internal static string DestinationPathColumnNotFound() { return nameof(DestinationPathColumnNotFound); }
        internal static string DestinationPathColumnNotFoundDetail() { return nameof(DestinationPathColumnNotFoundDetail); }
        internal static string DestinationPathColumnNotText() { return nameof(DestinationPathColumnNotText); }
        internal static string DestinationPathRequired() { return nameof(DestinationPathRequired); }
        internal static string Detail { get { return nameof(Detail); } }
        internal static string EighthCountAttribute { get { return nameof(EighthCountAttribute); } }
        internal static string ElementKeyColumn() { return nameof(ElementKeyColumn); }
        internal static string EndAttribute { get { return nameof(EndAttribute); } }
        internal static string EndValueAttribute { get { return nameof(EndValueAttribute); } }
        internal static string EntityPath() { return nameof(EntityPath); }
        internal static string ErrorDetail() { return nameof(ErrorDetail); }
        internal static string ExecutionReportRoot { get { return nameof(ExecutionReportRoot); } }
        internal static string ExecutionTime { get { return nameof(ExecutionTime); } }
        internal static string Executioninformation { get { return nameof(Executioninformation); } }
        internal static string ExpressionPrefix() { return nameof(ExpressionPrefix); }
        internal static string ExpressionSuffix() { return nameof(ExpressionSuffix); }
        internal static string FailSafeActionColumn() { return nameof(FailSafeActionColumn); }
        internal static string FifthCountAttribute { get { return nameof(FifthCountAttribute); } }
        internal static string File() { return nameof(File); }
        internal static string FileAccess1 { get { return nameof(FileAccess1); } }
        internal static string FileAccess2 { get { return nameof(FileAccess2); } }
        internal static string FileAccess4 { get { return nameof(FileAccess4); } }
        internal static string FileDoesnotExist() { return nameof(FileDoesnotExist); }
        internal static string FileNameAttribute { get { return nameof(FileNameAttribute); } }
        internal static string FilePath() { return nameof(FilePath); }
        internal static string FileShareProjectType() { return nameof(FileShareProjectType); }
        internal static string FillInAppendModeColumn() { return nameof(FillInAppendModeColumn); }
        internal static string FirstAttribute { get { return nameof(FirstAttribute); } }
        internal static string FirstCountAttribute { get { return nameof(FirstCountAttribute); } }
        internal static string FirstTextAttribute { get { return nameof(FirstTextAttribute); } }
        internal static string FolderPath() { return nameof(FolderPath); }
        internal static string FormatString37 { get { return nameof(FormatString37); } }
        internal static string FormatString38 { get { return nameof(FormatString38); } }
        internal static string FourPoint() { return nameof(FourPoint); }
        internal static string FourthCountAttribute { get { return nameof(FourthCountAttribute); } }
        internal static string GetFileLinesCountDetail() { return nameof(GetFileLinesCountDetail); }
        internal static string GetFileLinesCountMessage() { return nameof(GetFileLinesCountMessage); }
        internal static string GetLineMessage() { return nameof(GetLineMessage); }
        internal static string GetTheEntitiesOfBatchFileException() { return nameof(GetTheEntitiesOfBatchFileException); }
        internal static string HeightAttribute { get { return nameof(HeightAttribute); } }
        internal static string HiddenColumn() { return nameof(HiddenColumn); }
        internal static string HiddenEntityPath() { return nameof(HiddenEntityPath); }
        internal static string HiddenItemPath() { return nameof(HiddenItemPath); }
        internal static string IdentifierColumn() { return nameof(IdentifierColumn); }
        internal static string IdentityProviderColumn() { return nameof(IdentityProviderColumn); }
        internal static string IgnoreErrorsColumn() { return nameof(IgnoreErrorsColumn); }
        internal static string ImportEnabledColumn() { return nameof(ImportEnabledColumn); }
        internal static string InitializeSourceMessage() { return nameof(InitializeSourceMessage); }
        internal static string InnerMessage() { return nameof(InnerMessage); }
        internal static string InternalEntityPath() { return nameof(InternalEntityPath); }
        internal static string IsEnabledColumn() { return nameof(IsEnabledColumn); }
        internal static string IsRequiredColumn() { return nameof(IsRequiredColumn); }
        internal static string JobRunDetailAttribute { get { return nameof(JobRunDetailAttribute); } }
        internal static string JobRunEndAttribute { get { return nameof(JobRunEndAttribute); } }
        internal static string JobRunNameAttribute { get { return nameof(JobRunNameAttribute); } }
        internal static string JobRunStartAttribute { get { return nameof(JobRunStartAttribute); } }
        internal static string KeyAttribute { get { return nameof(KeyAttribute); } }
        internal static string LastTextAttribute { get { return nameof(LastTextAttribute); } }
        internal static string LibraryProjectType() { return nameof(LibraryProjectType); }
        internal static string Line() { return nameof(Line); }
        internal static string LogQuery() { return nameof(LogQuery); }
        internal static string MandatoryDestinationPath() { return nameof(MandatoryDestinationPath); }
        internal static string Message() { return nameof(Message); }
        internal static string MessageSeparator() { return nameof(MessageSeparator); }
        internal static string MetadataColumnCheckMessage() { return nameof(MetadataColumnCheckMessage); }
        internal static string MetadataFileAccessErrorUser() { return nameof(MetadataFileAccessErrorUser); }
        internal static string MetadataFileError() { return nameof(MetadataFileError); }
        internal static string MetadataFileMissing() { return nameof(MetadataFileMissing); }
        internal static string MetadataFileNotFoundActivity() { return nameof(MetadataFileNotFoundActivity); }
        internal static string MetadataOptionColumn() { return nameof(MetadataOptionColumn); }
        internal static string MetadataTableDataLoadFromBatchMetaFileErrorMessage() { return nameof(MetadataTableDataLoadFromBatchMetaFileErrorMessage); }
        internal static string MicrosoftExcelMacroEnabledWorkbook() { return nameof(MicrosoftExcelMacroEnabledWorkbook); }
        internal static string ModuleName() { return nameof(ModuleName); }
        internal static string NameColumn { get { return nameof(NameColumn); } }
        internal static string NoLabel() { return nameof(NoLabel); }
        internal static string NoMetadataColumns() { return nameof(NoMetadataColumns); }
        internal static string NoMetadataColumnsForLibrary() { return nameof(NoMetadataColumnsForLibrary); }
        internal static string NoMetadataFieldsFound() { return nameof(NoMetadataFieldsFound); }
        internal static string OnePoint() { return nameof(OnePoint); }
        internal static string OnlineLibraryProjectType() { return nameof(OnlineLibraryProjectType); }
        internal static string OnlyDestinationColumnAvailable() { return nameof(OnlyDestinationColumnAvailable); }
        internal static string OnlyPathDataAvailableMessage() { return nameof(OnlyPathDataAvailableMessage); }
        internal static string OpenLogFileMessage() { return nameof(OpenLogFileMessage); }
        internal static string OptionAttribute { get { return nameof(OptionAttribute); } }
        internal static string OptionalDestinationPath() { return nameof(OptionalDestinationPath); }
        internal static string PathColumn() { return nameof(PathColumn); }
        internal static string PathColumnFound() { return nameof(PathColumnFound); }
        internal static string PathColumnMissing() { return nameof(PathColumnMissing); }
        internal static string PathColumnMissingWithDestination() { return nameof(PathColumnMissingWithDestination); }
        internal static string PathColumnNotFound() { return nameof(PathColumnNotFound); }
        internal static string PathColumnNotText() { return nameof(PathColumnNotText); }
        internal static string ProjectNameAttribute { get { return nameof(ProjectNameAttribute); } }
        internal static string Read() { return nameof(Read); }
        internal static string ReadColumnLogFile() { return nameof(ReadColumnLogFile); }
        internal static string ReadColumnLogFileMessage() { return nameof(ReadColumnLogFileMessage); }
        internal static string ReadLinesMessage() { return nameof(ReadLinesMessage); }
        internal static string ReadLogLines() { return nameof(ReadLogLines); }
        internal static string ReadMetaDataTableValuesMessage() { return nameof(ReadMetaDataTableValuesMessage); }
        internal static string ReadMetadataFieldsFailureMessage() { return nameof(ReadMetadataFieldsFailureMessage); }
        internal static string ReadMetadataFieldsMessage() { return nameof(ReadMetadataFieldsMessage); }
        internal static string ReadMetadataFileMessage() { return nameof(ReadMetadataFileMessage); }
        internal static string ReadOnlyColumn() { return nameof(ReadOnlyColumn); }
        internal static string RecordElement { get { return nameof(RecordElement); } }
        internal static string RecordIdAttribute { get { return nameof(RecordIdAttribute); } }
        internal static string RecordNameAttribute { get { return nameof(RecordNameAttribute); } }
        internal static string RecordTypeAttribute { get { return nameof(RecordTypeAttribute); } }
        internal static string RemainingAmountAttribute { get { return nameof(RemainingAmountAttribute); } }
        internal static string RemainingAttribute { get { return nameof(RemainingAttribute); } }
        internal static string ReportApproval { get { return nameof(ReportApproval); } }
        internal static string ReportElement { get { return nameof(ReportElement); } }
        internal static string ReportMapping { get { return nameof(ReportMapping); } }
        internal static string RestructureProjectType() { return nameof(RestructureProjectType); }
        internal static string RowElement { get { return nameof(RowElement); } }
        internal static string RowIdColumn() { return nameof(RowIdColumn); }
        internal static string SecondCountAttribute { get { return nameof(SecondCountAttribute); } }
        internal static string SecondaryConsumedAttribute { get { return nameof(SecondaryConsumedAttribute); } }
        internal static string SecondaryRemainingAttribute { get { return nameof(SecondaryRemainingAttribute); } }
        internal static string SecondaryTotalAttribute { get { return nameof(SecondaryTotalAttribute); } }
        internal static string SecondaryUsedAttribute { get { return nameof(SecondaryUsedAttribute); } }
        internal static string SelectAllQuery() { return nameof(SelectAllQuery); }
        internal static string SeventhCountAttribute { get { return nameof(SeventhCountAttribute); } }
        internal static string Simple { get { return nameof(Simple); } }
        internal static string SiteConnectionTable() { return nameof(SiteConnectionTable); }
        internal static string SixthCountAttribute { get { return nameof(SixthCountAttribute); } }
        internal static string SourceAttribute { get { return nameof(SourceAttribute); } }
        internal static string SourceColumn() { return nameof(SourceColumn); }
        internal static string SourceColumnDataListName { get { return nameof(SourceColumnDataListName); } }
        internal static string SourceColumnIDColumn { get { return nameof(SourceColumnIDColumn); } }
        internal static string StartAttribute { get { return nameof(StartAttribute); } }
        internal static string StartValueAttribute { get { return nameof(StartValueAttribute); } }
        internal static string Status { get { return nameof(Status); } }
        internal static string StatusComment() { return nameof(StatusComment); }
        internal static string SuccessAttribute { get { return nameof(SuccessAttribute); } }
        internal static string SummaryPropertyTableName() { return nameof(SummaryPropertyTableName); }
        internal static string TargetAttribute { get { return nameof(TargetAttribute); } }
        internal static string TargetColumn() { return nameof(TargetColumn); }
        internal static string ThirdCountAttribute { get { return nameof(ThirdCountAttribute); } }
        internal static string ThreePoint() { return nameof(ThreePoint); }
        internal static string TitleAttribute { get { return nameof(TitleAttribute); } }
        internal static string TotalAttribute { get { return nameof(TotalAttribute); } }
        internal static string TotalCountAttribute { get { return nameof(TotalCountAttribute); } }
        internal static string TotalErrors() { return nameof(TotalErrors); }
        internal static string TwoPoint() { return nameof(TwoPoint); }
        internal static string TypeAttribute { get { return nameof(TypeAttribute); } }
        internal static string UnSupportedBatchFormat() { return nameof(UnSupportedBatchFormat); }
        internal static string UnSupportedBatchFormatMessage() { return nameof(UnSupportedBatchFormatMessage); }
        internal static string Update() { return nameof(Update); }
        internal static string Upload() { return nameof(Upload); }
        internal static string UseDefaultColumn() { return nameof(UseDefaultColumn); }
        internal static string UsedAmountAttribute { get { return nameof(UsedAmountAttribute); } }
        internal static string UsedAttribute { get { return nameof(UsedAttribute); } }
        internal static string UserIdQueryModeColumn() { return nameof(UserIdQueryModeColumn); }
        internal static string ValidationPassed() { return nameof(ValidationPassed); }
        internal static string ValueColumn { get { return nameof(ValueColumn); } }
        internal static string ValueSourceRelation() { return nameof(ValueSourceRelation); }
        internal static string WidthAttribute { get { return nameof(WidthAttribute); } }
        internal static string WriterSourceLogMessage() { return nameof(WriterSourceLogMessage); }
        internal static string YesLabel() { return nameof(YesLabel); }
        internal static string ZeroDigits() { return nameof(ZeroDigits); }
        internal static string ZeroValue { get { return nameof(ZeroValue); } }
        internal static string aun() { return nameof(aun); }
        internal static string auo() { return nameof(auo); }
        internal static string aup() { return nameof(aup); }
        internal static string auq() { return nameof(auq); }
        internal static string aur() { return nameof(aur); }
        internal static string aus() { return nameof(aus); }
        internal static string aut() { return nameof(aut); }
        internal static string auu() { return nameof(auu); }
        internal static string auv() { return nameof(auv); }
        internal static string auw() { return nameof(auw); }
        internal static string aux() { return nameof(aux); }
        internal static string auy() { return nameof(auy); }
        internal static string auz() { return nameof(auz); }
        internal static string ava() { return nameof(ava); }
        internal static string avb() { return nameof(avb); }
        internal static string avc() { return nameof(avc); }
        internal static string avd() { return nameof(avd); }
        internal static string ave() { return nameof(ave); }
        internal static string avf() { return nameof(avf); }
        internal static string avg() { return nameof(avg); }
        internal static string avh() { return nameof(avh); }
        internal static string avi() { return nameof(avi); }
        internal static string avj() { return nameof(avj); }
        internal static string avk() { return nameof(avk); }
        internal static string avl() { return nameof(avl); }
        internal static string avm() { return nameof(avm); }
        internal static string avn() { return nameof(avn); }
        internal static string avo() { return nameof(avo); }
        internal static string avp() { return nameof(avp); }
        internal static string avq() { return nameof(avq); }
        internal static string avr() { return nameof(avr); }
        internal static string avs() { return nameof(avs); }
        internal static string avt() { return nameof(avt); }
        internal static string avu() { return nameof(avu); }
        internal static string avv() { return nameof(avv); }
        internal static string avw() { return nameof(avw); }
        internal static string avx() { return nameof(avx); }
        internal static string avy() { return nameof(avy); }
        internal static string avz() { return nameof(avz); }
        internal static string awa() { return nameof(awa); }
        internal static string awb() { return nameof(awb); }
        internal static string awc() { return nameof(awc); }
        internal static string awd() { return nameof(awd); }
        internal static string awe() { return nameof(awe); }
        internal static string awf() { return nameof(awf); }
        internal static string awg() { return nameof(awg); }
        internal static string awh() { return nameof(awh); }
        internal static string awi() { return nameof(awi); }
        internal static string awj() { return nameof(awj); }
        internal static string awk() { return nameof(awk); }
        internal static string awl() { return nameof(awl); }
        internal static string awm() { return nameof(awm); }
        internal static string awn() { return nameof(awn); }
        internal static string awo() { return nameof(awo); }
        internal static string awp() { return nameof(awp); }
        internal static string awq() { return nameof(awq); }
        internal static string awr() { return nameof(awr); }
        internal static string aws() { return nameof(aws); }
        internal static string awt() { return nameof(awt); }
        internal static string awu() { return nameof(awu); }
        internal static string awv() { return nameof(awv); }
        internal static string aww() { return nameof(aww); }
        internal static string awx() { return nameof(awx); }
        internal static string awy() { return nameof(awy); }
        internal static string awz() { return nameof(awz); }
        internal static string ayo() { return nameof(ayo); }
        internal static string ayp() { return nameof(ayp); }
        internal static string ayq() { return nameof(ayq); }
        internal static string ayr() { return nameof(ayr); }
        internal static string ays() { return nameof(ays); }
        internal static string ayt() { return nameof(ayt); }
        internal static string ayu() { return nameof(ayu); }
        internal static string ayv() { return nameof(ayv); }
        internal static string ayw() { return nameof(ayw); }
        internal static string ayx() { return nameof(ayx); }
        internal static string ayy() { return nameof(ayy); }
        internal static string ayz() { return nameof(ayz); }
        internal static string aza() { return nameof(aza); }
        internal static string azb() { return nameof(azb); }
        internal static string azc() { return nameof(azc); }
        internal static string azd() { return nameof(azd); }
        internal static string aze() { return nameof(aze); }
        internal static string azf() { return nameof(azf); }
        internal static string azg() { return nameof(azg); }
        internal static string azh() { return nameof(azh); }
        internal static string azi() { return nameof(azi); }
        internal static string azj() { return nameof(azj); }
        internal static string azk() { return nameof(azk); }
        internal static string azl() { return nameof(azl); }
        internal static string azm() { return nameof(azm); }
        internal static string azn() { return nameof(azn); }
        internal static string azo() { return nameof(azo); }
        internal static string azp() { return nameof(azp); }
        internal static string azq() { return nameof(azq); }
        internal static string azr() { return nameof(azr); }
        internal static string azs() { return nameof(azs); }
        internal static string azt() { return nameof(azt); }
        internal static string azu() { return nameof(azu); }
        internal static string azv() { return nameof(azv); }
        internal static string azw() { return nameof(azw); }
        internal static string azx() { return nameof(azx); }
        internal static string azy() { return nameof(azy); }
        internal static string azz() { return nameof(azz); }
        internal static string baa() { return nameof(baa); }
        internal static string bab() { return nameof(bab); }
        internal static string bac() { return nameof(bac); }
        internal static string bad() { return nameof(bad); }
        internal static string bae() { return nameof(bae); }
        internal static string baf() { return nameof(baf); }
        internal static string bag() { return nameof(bag); }
        internal static string bah() { return nameof(bah); }
        internal static string bai() { return nameof(bai); }
        internal static string baj() { return nameof(baj); }
        internal static string bbb() { return nameof(bbb); }
        internal static string bbh() { return nameof(bbh); }
        internal static string bbi() { return nameof(bbi); }
        internal static string bbj() { return nameof(bbj); }
        internal static string bbk() { return nameof(bbk); }
        internal static string bbl() { return nameof(bbl); }
        internal static string bbm() { return nameof(bbm); }
        internal static string bbq() { return nameof(bbq); }
        internal static string bbr() { return nameof(bbr); }
        internal static string bbs() { return nameof(bbs); }
        internal static string bcl() { return nameof(bcl); }
        internal static string bcm() { return nameof(bcm); }
        internal static string bcn() { return nameof(bcn); }
        internal static string bco() { return nameof(bco); }
        internal static string bcp() { return nameof(bcp); }
        internal static string bcq() { return nameof(bcq); }
        internal static string bcr() { return nameof(bcr); }
        internal static string bcs() { return nameof(bcs); }
        internal static string bct() { return nameof(bct); }
        internal static string bcu() { return nameof(bcu); }
        internal static string bcv() { return nameof(bcv); }
        internal static string bcz() { return nameof(bcz); }
        internal static string bda() { return nameof(bda); }
        internal static string bdb() { return nameof(bdb); }
        internal static string bdx() { return nameof(bdx); }
        internal static string bdy() { return nameof(bdy); }
        internal static string bdz() { return nameof(bdz); }
        internal static string bea() { return nameof(bea); }
        internal static string beb() { return nameof(beb); }
        internal static string bec() { return nameof(bec); }
        internal static string bed() { return nameof(bed); }
        internal static string bee() { return nameof(bee); }
        internal static string bef() { return nameof(bef); }
        internal static string beg() { return nameof(beg); }
        internal static string beh() { return nameof(beh); }
        internal static string bei() { return nameof(bei); }
        internal static string bej() { return nameof(bej); }
        internal static string bek() { return nameof(bek); }
        internal static string bel() { return nameof(bel); }
        internal static string bem() { return nameof(bem); }
        internal static string buq() { return nameof(buq); }
        internal static string bxa() { return nameof(bxa); }
        internal static string cot() { return nameof(cot); }
        internal static string cou() { return nameof(cou); }
        internal static string cov() { return nameof(cov); }
        internal static string cow() { return nameof(cow); }
        internal static string cxy() { return nameof(cxy); }
        internal static string ν() { return nameof(ν); }
        internal static string ο() { return nameof(ο); }
        internal static string π() { return nameof(π); }
        internal static string ς() { return nameof(ς); }
        internal static string υ() { return nameof(υ); }
        internal static string φ() { return nameof(φ); }
        internal static string χ() { return nameof(χ); }
        internal static string ψ() { return nameof(ψ); }
        internal static string ω() { return nameof(ω); }
        internal static string ϊ() { return nameof(ϊ); }
        internal static string ϋ() { return nameof(ϋ); }
        internal static string ό() { return nameof(ό); }
        internal static string ύ() { return nameof(ύ); }
        internal static string ώ() { return nameof(ώ); }
        internal static string Ё() { return nameof(Ё); }
        internal static string Ђ() { return nameof(Ђ); }
        internal static string Ѓ() { return nameof(Ѓ); }
        internal static string Є() { return nameof(Є); }
        internal static string Ѕ() { return nameof(Ѕ); }
        internal static string І() { return nameof(І); }
        internal static string Њ() { return nameof(Њ); }
        internal static string Л() { return nameof(Л); }
        internal static string л() { return nameof(л); }
        internal static string н() { return nameof(н); }
        internal static string п() { return nameof(п); }
        internal static string р() { return nameof(р); }
        internal static string т() { return nameof(т); }
        internal static string у() { return nameof(у); }
        internal static string ф() { return nameof(ф); }
        internal static string ї() { return nameof(ї); }
        internal static string ј() { return nameof(ј); }
        internal static string һ() { return nameof(һ); }
    }
}
