// The two string tables the main version's TaskRunnerCore partials read inside the engine's resources (.CreateList: the document
// template names, conflict options and action texts, also in switch cases; .CreateNewItem: the log and status texts), missing from
// the first commit. Placeholders holding their own name, as the engine's other tables.
namespace Pelvera.XPlica.Exporting.Properties
{
    internal static partial class Resources
    {
        internal static class XPlicaStrings
        {
            public const string ActionMigratingSPList = nameof(ActionMigratingSPList);
            public const string ActionParameterEnd = nameof(ActionParameterEnd);
            public const string Completed = nameof(Completed);
            public const string DocumentBasicPageDocx = nameof(DocumentBasicPageDocx);
            public const string DocumentBasicPageDotx = nameof(DocumentBasicPageDotx);
            public const string DocumentMeetingDocm = nameof(DocumentMeetingDocm);
            public const string DocumentMeetingDocx = nameof(DocumentMeetingDocx);
            public const string DocumentMeetingDotm = nameof(DocumentMeetingDotm);
            public const string DocumentMeetingDotx = nameof(DocumentMeetingDotx);
            public const string DocumentMtgWorkspaceDocx = nameof(DocumentMtgWorkspaceDocx);
            public const string DocumentMtgWorkspaceDotx = nameof(DocumentMtgWorkspaceDotx);
            public const string DocumentMtgworkspaceDocm = nameof(DocumentMtgworkspaceDocm);
            public const string DocumentMtgworkspaceDotm = nameof(DocumentMtgworkspaceDotm);
            public const string DocumentPlainDocm = nameof(DocumentPlainDocm);
            public const string DocumentPlainDocx = nameof(DocumentPlainDocx);
            public const string DocumentPlainDotm = nameof(DocumentPlainDotm);
            public const string DocumentPlainDotx = nameof(DocumentPlainDotx);
            public const string DocumentSurveyDocm = nameof(DocumentSurveyDocm);
            public const string DocumentSurveyDocx = nameof(DocumentSurveyDocx);
            public const string DocumentSurveyDotm = nameof(DocumentSurveyDotm);
            public const string DocumentSurveyDotx = nameof(DocumentSurveyDotx);
            public const string DocumentWebPageDocx = nameof(DocumentWebPageDocx);
            public const string DocumentWebPageDotx = nameof(DocumentWebPageDotx);
            public const string Failed = nameof(Failed);
            public const string Ignore = nameof(Ignore);
            public const string Overwrite = nameof(Overwrite);
            public const string TemplateMissing = nameof(TemplateMissing);
            public const string TemplateMissing2 = nameof(TemplateMissing2);
            public const string Update = nameof(Update);
        }

        internal static class Constants
        {
            public const string INMIGRATION_LOGGER = nameof(INMIGRATION_LOGGER);
            public const string POSREMIGRATION_LOGGER = nameof(POSREMIGRATION_LOGGER);
            public const string STATUS_FOLDER_ERROR = nameof(STATUS_FOLDER_ERROR);
            public const string STATUS_FOLDER_SUCCESS = nameof(STATUS_FOLDER_SUCCESS);
            public const string STATUS_ITEM_ERROR = nameof(STATUS_ITEM_ERROR);
            public const string STATUS_ITEM_SUCCESS = nameof(STATUS_ITEM_SUCCESS);
        }
    }
}
