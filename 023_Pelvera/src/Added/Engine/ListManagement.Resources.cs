// Resources of the ListManagement namespace that TaskRunnerCore.MetadataRuleChecks names as Updating.ListManagement.Resources (metadata
// rule row columns, field type names compared with a field's Type, log texts), and ExportTaskRunner.TaskType, the export
// task's type that TaskRunnerCore.ProcessFoldersAndItems compares the task's type with. The SP_ type members are SharePoint's field type names.
// Placeholders per BUILD.md "Hidden strings": each text holds its own name; only members whose name or the SharePoint
// protocol states the text (separators, SharePoint type names, date formats) carry it.
namespace Pelvera.Dockit.AllList.Updating.ListManagement
{
    internal static class Resources
    {
        internal static string ADCONTROLMANAGER => nameof(ADCONTROLMANAGER);
        internal static string ADFORMINFO => nameof(ADFORMINFO);
        internal static string DMS_IS_UPDATE_SKIPPED => nameof(DMS_IS_UPDATE_SKIPPED);
        internal static string EC_COPYCUSTOMCOLUMNSINTOMETADATARULEROW => nameof(EC_COPYCUSTOMCOLUMNSINTOMETADATARULEROW);
        internal static string EC_COPYCUSTOMLISTITEMCOLUMNSINTOMETADATARULEROW => nameof(EC_COPYCUSTOMLISTITEMCOLUMNSINTOMETADATARULEROW);
        internal static string EC_COPYDEFAULTVALUEINTOMETADATARULEROW => nameof(EC_COPYDEFAULTVALUEINTOMETADATARULEROW);
        internal static string EC_COPYMETADATAROWINTOMETADATARULEROW => nameof(EC_COPYMETADATAROWINTOMETADATARULEROW);
        internal static string EC_GETREFERENCEFIELD => nameof(EC_GETREFERENCEFIELD);
        internal static string EC_PREPAREIMPORTCONDITIONQUERYFORLASTIMPORTOPTION => nameof(EC_PREPAREIMPORTCONDITIONQUERYFORLASTIMPORTOPTION);
        internal static string EC_PREPAREMETADATARULE => nameof(EC_PREPAREMETADATARULE);
        internal static string EC_VALIDATEDATATYPE => nameof(EC_VALIDATEDATATYPE);
        internal static string EC_VALIDATEDELETERULE => nameof(EC_VALIDATEDELETERULE);
        internal static string EC_VALIDATEMETADATARULE => nameof(EC_VALIDATEMETADATARULE);
        internal static string EMPTY_STRING => "";
        internal static string EXCEPTION_REFERENCE_FIELD => nameof(EXCEPTION_REFERENCE_FIELD);
        internal static string FALSE_CONST => bool.FalseString;
        internal static string FORMAT_GEATER => nameof(FORMAT_GEATER);
        internal static string FORMAT_LESSER => nameof(FORMAT_LESSER);
        // The rule table names a column's copy with this suffix (TaskRunnerCore.PrepareMetadataRuleTableStructure).
        internal static string FORMAT_VALUE => "Formula";
        internal static string HASHTAG_TOSTRING => nameof(HASHTAG_TOSTRING);
        internal static string ITEMPROPERTY_NULL => nameof(ITEMPROPERTY_NULL);
        internal static string MESSAGE_ERROR_VALIDATING_METADATA_RULE => nameof(MESSAGE_ERROR_VALIDATING_METADATA_RULE);
        internal static string NUMBER_ONE => "1";
        internal static string PREPAREIMPORTCONDITIONQUERYFORLASTIMPORTOPTION_PART1 => nameof(PREPAREIMPORTCONDITIONQUERYFORLASTIMPORTOPTION_PART1);
        internal static string PREPAREIMPORTCONDITIONQUERYFORLASTIMPORTOPTION_PART2 => nameof(PREPAREIMPORTCONDITIONQUERYFORLASTIMPORTOPTION_PART2);
        internal static string SINGLEQUOTE => "'";
        internal static string SP_APPROVAL_STATUS => nameof(SP_APPROVAL_STATUS);
        internal static string SP_BASE_TYPE => nameof(SP_BASE_TYPE);
        internal static string SP_CHOICE => "Choice";
        internal static string SP_CONTENT_TYPE_NAME => nameof(SP_CONTENT_TYPE_NAME);
        internal static string SP_CREATED_BY => nameof(SP_CREATED_BY);
        internal static string SP_CREATED_DATE => nameof(SP_CREATED_DATE);
        internal static string SP_CREATED_DATE_TIME => nameof(SP_CREATED_DATE_TIME);
        internal static string SP_CURRENCY => "Currency";
        internal static string SP_DATETIME => "DateTime";
        internal static string SP_FILESYSTEMOBJECT_TYPE => nameof(SP_FILESYSTEMOBJECT_TYPE);
        internal static string SP_FILE_DIR_NAME => nameof(SP_FILE_DIR_NAME);
        internal static string SP_FILE_LEAF_NAME => nameof(SP_FILE_LEAF_NAME);
        internal static string SP_FILE_SIZE => nameof(SP_FILE_SIZE);
        internal static string SP_FILE_TYPE => nameof(SP_FILE_TYPE);
        internal static string SP_LOOKUP => "Lookup";
        internal static string SP_MODIFIED_BY => nameof(SP_MODIFIED_BY);
        internal static string SP_MODIFIED_DATE => nameof(SP_MODIFIED_DATE);
        internal static string SP_MODIFIED_DATE_TIME => nameof(SP_MODIFIED_DATE_TIME);
        internal static string SP_MULTICHOICE => "MultiChoice";
        internal static string SP_MULTILINETEXT => "Note";
        internal static string SP_NUMBER => "Number";
        internal static string SP_RICHTEXT => nameof(SP_RICHTEXT);
        internal static string SP_SINGLELINETEXT => "Text";
        internal static string SP_UNDERSCORE => "_";
        internal static string SP_USER => "User";
        internal static string SP_YES_NO => "Boolean";
        internal static string TASK_REMOVE_DELETED => nameof(TASK_REMOVE_DELETED);
        internal static string TRUE_CONST => bool.TrueString;
        internal static string YYYY_MM_DD_HHmmss => "yyyy-MM-dd HH:mm:ss";
    }

    internal static class ExportTaskRunner
    {
        internal static string TaskType => nameof(TaskType);
    }
}
