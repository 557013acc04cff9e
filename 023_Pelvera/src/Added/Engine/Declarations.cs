// Declarations: the taxonomy and CAML texts of TaskRunnerCore.TaxonomyAndReferenceQuery (term paths, taxonomy field types, log texts).
// The two MMS formats keep their arguments in the form .TaxonomyAndReferenceQuery itself builds a single term (label + FORWARD_SLASH + guid,
// termId + ";#" + that); the taxonomy type names are SharePoint's TypeAsString values, as XPlicaListFieldTypes names them.
// Placeholders per BUILD.md "Hidden strings": each text holds its own name; only members whose name or the SharePoint/CAML
// protocol states the text (separators, internal field and type names, query tags) carry it.
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class Declarations
    {
        internal const string DETAILS_OF_ERROR = nameof(DETAILS_OF_ERROR);
        internal const string ERR_COMPONENT = nameof(ERR_COMPONENT);
        internal const string ERR_ERROR_OCCURRED_IN_GENERATING_VIEW = nameof(ERR_ERROR_OCCURRED_IN_GENERATING_VIEW);
        internal const string ERR_ERROR_OCCURRED_IN_SETTING_CAMLQUERY = nameof(ERR_ERROR_OCCURRED_IN_SETTING_CAMLQUERY);
        internal const string ERR_EXCPETIONWASRAISEDWHILESETTINGTAXONOMYVALUE = nameof(ERR_EXCPETIONWASRAISEDWHILESETTINGTAXONOMYVALUE);
        internal const string ERR_FAILED_TO_SET_TAXONOMY_VALUE = nameof(ERR_FAILED_TO_SET_TAXONOMY_VALUE);
        internal const string ERR_INVALID_TERM_LABEL = nameof(ERR_INVALID_TERM_LABEL);
        internal const string ERR_INVALID_TERM_LABEL_END = nameof(ERR_INVALID_TERM_LABEL_END);
        internal const string ERR_INVALID_TERM_LABEL_FOR_FIELD = nameof(ERR_INVALID_TERM_LABEL_FOR_FIELD);
        internal const string ERR_MULTITAXONOMYFIELDVALUES = nameof(ERR_MULTITAXONOMYFIELDVALUES);
        internal const string ERR_PROBLEM_IN_SPLITING_TAXONOMY = nameof(ERR_PROBLEM_IN_SPLITING_TAXONOMY);
        internal const string ERR_REASON_TECHNICAL_ISSUE = nameof(ERR_REASON_TECHNICAL_ISSUE);
        internal const string ERR_RESOLVEHIERARCHICALTERMSET_UNABLETOADDTERM = nameof(ERR_RESOLVEHIERARCHICALTERMSET_UNABLETOADDTERM);
        internal const string ERR_SETOUTTARGETFIELDVALUE_WASUNSUCCESSFUL = nameof(ERR_SETOUTTARGETFIELDVALUE_WASUNSUCCESSFUL);
        internal const string ERR_SINGLETAXONOMYFIELDVALUES = nameof(ERR_SINGLETAXONOMYFIELDVALUES);
        internal const string ERR_UNABLE_TO_RESOLVE = nameof(ERR_UNABLE_TO_RESOLVE);
        internal const string ERR_UNABLE_TO_RESOLVE_INVALID_TERM = nameof(ERR_UNABLE_TO_RESOLVE_INVALID_TERM);
        internal const string ERR_UNABLE_TO_RESOLVE_ROMCLOUD = nameof(ERR_UNABLE_TO_RESOLVE_ROMCLOUD);
        internal const string FORWARD_SLASH = "/";
        internal const string MMS_FORMATED_MULTIOUTTERMLABELSWITHIDS = "{0}{1};#{2}" + FORWARD_SLASH + "{3}";
        internal const string MMS_FORMATED_OUTTERMLABELSWITHIDS = "{0}{1}" + FORWARD_SLASH + "{2}";
        internal const string MULTI_TAXONOMY_FIELD_TYPE = nameof(XPlicaListFieldTypes.TaxonomyFieldTypeMulti);
        internal const string SEMICOLON = ";";
        internal const string TAXONOMY_FIELD_TYPE = nameof(XPlicaListFieldTypes.TaxonomyFieldType);
    }
}
