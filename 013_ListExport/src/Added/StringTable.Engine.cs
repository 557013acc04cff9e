// Members of the string table ListExport.StringTable that the engine ListExporter (ExportJobBase half) reads and
// no file declares: placeholders that return their own names (BUILD.md).
namespace ListExport
{
    internal sealed partial class StringTable
    {
        internal static string ReadAccountSeparator() => nameof(ReadAccountSeparator);
        internal static string ReadBooleanType() => nameof(ReadBooleanType);
        internal static string ReadColumnTypeAlias3() => nameof(ReadColumnTypeAlias3);
        internal static string ReadColumnTypeAlias8() => nameof(ReadColumnTypeAlias8);
        internal static string ReadColumnTypeAlias9() => nameof(ReadColumnTypeAlias9);
        internal static string ReadColumnTypeKey04() => nameof(ReadColumnTypeKey04);
        internal static string ReadColumnTypeKey05() => nameof(ReadColumnTypeKey05);
        internal static string ReadColumnTypeKey10() => nameof(ReadColumnTypeKey10);
        internal static string ReadColumnTypeKey11() => nameof(ReadColumnTypeKey11);
        internal static string ReadCreatedDateColumn() => nameof(ReadCreatedDateColumn);
        internal static string ReadCurrencySeparator() => nameof(ReadCurrencySeparator);
        internal static string ReadCurrentFlagColumn() => nameof(ReadCurrentFlagColumn);
        internal static string ReadDateAttributeText() => nameof(ReadDateAttributeText);
        internal static string ReadDateFieldKey() => nameof(ReadDateFieldKey);
        internal static string ReadDateFormat() => nameof(ReadDateFormat);
        internal static string ReadDateFormatKey() => nameof(ReadDateFormatKey);
        internal static string ReadDateHeaderName() => nameof(ReadDateHeaderName);
        internal static string ReadDateTimeType() => nameof(ReadDateTimeType);
        internal static string ReadDateTypeName() => nameof(ReadDateTypeName);
        internal static string ReadDefaultChangeType() => nameof(ReadDefaultChangeType);
        internal static string ReadDefaultText() => nameof(ReadDefaultText);
        internal static string ReadEmptyMarkerText() => nameof(ReadEmptyMarkerText);
        internal static string ReadExtensionSeparator() => nameof(ReadExtensionSeparator);
        internal static string ReadFallbackKeyText() => nameof(ReadFallbackKeyText);
        internal static string ReadGenericTypeName() => nameof(ReadGenericTypeName);
        internal static string ReadGuidFormat() => nameof(ReadGuidFormat);
        internal static string ReadLastMonthErrorText() => nameof(ReadLastMonthErrorText);
        internal static string ReadLastWeekErrorText() => nameof(ReadLastWeekErrorText);
        internal static string ReadLinkFillerText() => nameof(ReadLinkFillerText);
        internal static string ReadLoginSeparatorText() => nameof(ReadLoginSeparatorText);
        internal static string ReadLookupType() => nameof(ReadLookupType);
        internal static string ReadModifiedFieldKey() => nameof(ReadModifiedFieldKey);
        internal static string ReadNameDelimiter() => nameof(ReadNameDelimiter);
        internal static string ReadNameKey() => nameof(ReadNameKey);
        internal static string ReadNoErrorText() => nameof(ReadNoErrorText);
        internal static string ReadNoText() => nameof(ReadNoText);
        internal static string ReadNumberType() => nameof(ReadNumberType);
        internal static string ReadNumberTypeName() => nameof(ReadNumberTypeName);
        internal static string ReadParentSiteNameColumn() => nameof(ReadParentSiteNameColumn);
        internal static string ReadParentSiteUrlColumn() => nameof(ReadParentSiteUrlColumn);
        internal static string ReadPathSeparator() => nameof(ReadPathSeparator);
        internal static string ReadPhysicalFileHeaderName() => nameof(ReadPhysicalFileHeaderName);
        internal static string ReadProfileKeyText() => nameof(ReadProfileKeyText);
        internal static string ReadSeparator() => nameof(ReadSeparator);
        internal static string ReadSeparatorText() => nameof(ReadSeparatorText);
        internal static string ReadSourcePrefixSeparator() => nameof(ReadSourcePrefixSeparator);
        internal static string ReadThisMonthErrorText() => nameof(ReadThisMonthErrorText);
        internal static string ReadThisWeekErrorText() => nameof(ReadThisWeekErrorText);
        internal static string ReadTodayErrorText() => nameof(ReadTodayErrorText);
        internal static string ReadTokenDelimiter() => nameof(ReadTokenDelimiter);
        internal static string ReadTrueValue() => nameof(ReadTrueValue);
        internal static string ReadUnknownDayText() => nameof(ReadUnknownDayText);
        internal static string ReadUploadSuffix() => nameof(ReadUploadSuffix);
        internal static string ReadUserFormatKey() => nameof(ReadUserFormatKey);
        internal static string ReadUserTypeName() => nameof(ReadUserTypeName);
        internal static string ReadUtcDateFormat() => nameof(ReadUtcDateFormat);
        internal static string ReadVersionColumn() => nameof(ReadVersionColumn);
        internal static string ReadVersionLabel1() => nameof(ReadVersionLabel1);
        internal static string ReadVersionLabel2() => nameof(ReadVersionLabel2);
        internal static string ReadVersionLabel3() => nameof(ReadVersionLabel3);
        internal static string ReadVersionLabel4() => nameof(ReadVersionLabel4);
        internal static string ReadVersionLabel5() => nameof(ReadVersionLabel5);
        internal static string ReadVersionLabel6() => nameof(ReadVersionLabel6);
        internal static string ReadVersionLabelColumn() => nameof(ReadVersionLabelColumn);
        internal static string ReadYesText() => nameof(ReadYesText);
    }
}
