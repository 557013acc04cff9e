namespace Pelvera.DocKIT.AllList.Updating.Model
{
    /// <summary>Column names and messages of the lookup file (placeholders per BUILD.md: each returns its own name).</summary>
    internal static class Consts
    {
        internal const string ATTRIBUTE = nameof(ATTRIBUTE);
        internal const string ATTRIBUTE_ERROR = nameof(ATTRIBUTE_ERROR);
        internal const string ATT_FILTERS = nameof(ATT_FILTERS);
        internal const string CATEGORY = nameof(CATEGORY);
        internal const string CATEGORY_ERROR = nameof(CATEGORY_ERROR);
        internal const string CSV_ID = nameof(CSV_ID);
        internal const string FILED_NAME = nameof(FILED_NAME);
        internal const string IDFIELD_ONLY = nameof(IDFIELD_ONLY);
        internal const string ID_ERROR = nameof(ID_ERROR);
        internal const string OPERATOR = nameof(OPERATOR);
        internal const string OPERATOR_ERROR = nameof(OPERATOR_ERROR);
        internal const string STR_GETTOTALROWCOUNT = nameof(STR_GETTOTALROWCOUNT);
        internal const string STR_LOOKUPDATAFILE = nameof(STR_LOOKUPDATAFILE);
        internal const string STR_READDATA = nameof(STR_READDATA);
        internal const string STR_READPAGE = nameof(STR_READPAGE);
        internal const string STR_READPROPERTYDATA = nameof(STR_READPROPERTYDATA);
        internal const string VALUE = nameof(VALUE);
        internal const string VALUE_ERROR = nameof(VALUE_ERROR);
    }

    internal static class Labels
    {
        internal const string NoFilterString = nameof(NoFilterString);
    }
}
