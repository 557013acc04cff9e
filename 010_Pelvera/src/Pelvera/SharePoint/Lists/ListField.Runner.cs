// What the runner reads of a target library's field (TaskRunner.TaxonomyAndContentType, FieldValueAssignment, FieldsAndBusinessData name it Field or Fields, the first commit's
// ListDetailsCache ListField; the project file points those names here), missing from the first commit and written
// from those callers: its names, its list, whether it is required and its default, and for a managed-metadata field
// its term set, anchor, hidden note field, whether it takes new terms, and the lookup of a term by its label, through
// SharePoint's client library (in this build the stand-in in stubs/Microsoft.SharePoint.Client).
using System;
using System.Linq;
using SP = Microsoft.SharePoint.Client;
using Taxonomy = Microsoft.SharePoint.Client.Taxonomy;

namespace Pelvera.SharePoint.Lists
{
    public partial class ListField
    {
        /// <summary>A term of a managed-metadata field's term set as the runner hands it on.</summary>
        public static class TermStore
        {
            public class Term
            {
                public Term(string name, string id, string path)
                {
                    Name = name;
                    Id = id;
                    Path = path;
                }

                public string Name { get; }
                public string Id { get; }
                public string Path { get; }
            }
        }

        private Taxonomy.TaxonomyField TaxonomyField => _field as Taxonomy.TaxonomyField;

        /// <summary>The library the field belongs to.</summary>
        public List GetParentList()
        {
            return _parentList;
        }

        public List GetOwner()
        {
            return _parentList;
        }

        public string GetTitle()
        {
            return _field.Title;
        }

        public string GetDisplayName()
        {
            return _field.Title;
        }

        public string GetInternalName()
        {
            return _field.InternalName;
        }

        public string GetName()
        {
            return _field.InternalName;
        }

        public string GetFieldName()
        {
            return _field.InternalName;
        }

        /// <summary>The field's type name, which the runner compares with the user field types.</summary>
        public string GetMappingType()
        {
            return _field.TypeAsString;
        }

        public bool GetMandatoryStatus()
        {
            return _field.Required;
        }

        public string GetSPDefaultValue()
        {
            return _field.DefaultValue ?? string.Empty;
        }

        public Guid GetTermSetId()
        {
            return TaxonomyField != null ? TaxonomyField.TermSetId : Guid.Empty;
        }

        public string GetAnchorId()
        {
            return (TaxonomyField != null ? TaxonomyField.AnchorId : Guid.Empty).ToString();
        }

        /// <summary>The hidden note field that keeps a managed-metadata field's values as text.</summary>
        public string GetNoteFieldName()
        {
            return TaxonomyField?.TextField;
        }

        /// <summary>Whether values missing from the term set may be added to it (an open term set).</summary>
        public bool CanCreateUnavailableTerms()
        {
            return TaxonomyField != null && TaxonomyField.Open;
        }

        /// <summary>The name of the field's term set.</summary>
        public string GetTermSetName()
        {
            Taxonomy.TermSet termSet = GetTermSet();
            if (termSet == null)
                return string.Empty;
            _field.Context.Load(termSet);
            _field.Context.ExecuteQuery();
            return termSet.Name;
        }

        /// <summary>The available term of the field's term set with the given label, or null.</summary>
        public TermStore.Term FindTerm(string label)
        {
            Taxonomy.TermSet termSet = GetTermSet();
            if (termSet == null || string.IsNullOrEmpty(label))
                return null;
            var match = new Taxonomy.LabelMatchInformation(_field.Context) { TermLabel = label, TrimUnavailable = true, ResultCollectionSize = 1 };
            Taxonomy.TermCollection terms = termSet.GetTerms(match);
            _field.Context.Load(terms);
            _field.Context.ExecuteQuery();
            Taxonomy.Term term = terms.FirstOrDefault();
            return term == null ? null : new TermStore.Term(term.Name, term.Id.ToString(), term.PathOfTerm);
        }

        private Taxonomy.TermSet GetTermSet()
        {
            if (TaxonomyField == null || TaxonomyField.TermSetId == Guid.Empty)
                return null;
            Taxonomy.TaxonomySession session = Taxonomy.TaxonomySession.GetTaxonomySession(_field.Context);
            return session.GetDefaultSiteCollectionTermStore().GetTermSet(TaxonomyField.TermSetId);
        }
    }
}
