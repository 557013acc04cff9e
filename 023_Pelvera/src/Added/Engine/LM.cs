// String table LM (TaskRunnerCore.CamlCriteriaAndItemInfo CAML builders: relation and operator names; .ItemMetadataAndAttachments/.ItemMetadataValues/.FolderMetadataValues callers) and
// CamlQueryConstants (TaskRunnerCore.TaxonomyAndReferenceQuery SetCAMLQueryString). SetCAMLQueryString hands CamlQueryConstants.AND/EQUALS to
// CreateComplexCAMLQueryString, which compares them with LM.Property1()/LM.PropertyFn(): one name written and read, so they
// are those members. CriteriaStartTag/EndTag wrap the criteria's CAML as the query's Where element (the built model's
// GetListItem takes a <Where> query).
// Placeholders per BUILD.md "Hidden strings": each text holds its own name; only members whose name or the SharePoint/CAML
// protocol states the text (separators, internal field and type names, query tags) carry it.
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class LM
    {
        internal static string Property1() => nameof(Property1);
        internal static string Property3() => nameof(Property3);
        internal static string PropertyA3() => nameof(PropertyA3);
        internal static string PropertyAbc() => nameof(PropertyAbc);
        internal static string PropertyAc() => nameof(PropertyAc);
        internal static string PropertyB0() => nameof(PropertyB0);
        internal static string PropertyBp() => nameof(PropertyBp);
        internal static string PropertyBs() => nameof(PropertyBs);
        internal static string PropertyBx() => nameof(PropertyBx);
        internal static string PropertyBz() => nameof(PropertyBz);
        internal static string PropertyCq() => nameof(PropertyCq);
        internal static string PropertyDo() => nameof(PropertyDo);
        internal static string PropertyDp() => nameof(PropertyDp);
        internal static string PropertyEb() => nameof(PropertyEb);
        internal static string PropertyEs() => nameof(PropertyEs);
        internal static string PropertyEt() => nameof(PropertyEt);
        internal static string PropertyEv() => nameof(PropertyEv);
        internal static string PropertyFn() => nameof(PropertyFn);
        internal static string PropertyJx() => nameof(PropertyJx);
        internal static string PropertyKo() => nameof(PropertyKo);
        internal static string PropertyML() => nameof(PropertyML);
        internal static string PropertyMz() => nameof(PropertyMz);
        internal static string PropertyO() => nameof(PropertyO);
    }

    internal static class CamlQueryConstants
    {
        internal static string AND => LM.Property1();
        internal static string CriteriaEndTag => "</Where>";
        internal static string CriteriaStartTag => "<Where>";
        internal static string EQUALS => LM.PropertyFn();
    }
}
