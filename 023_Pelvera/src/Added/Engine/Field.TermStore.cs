// The site term store as TaskRunnerCore.8 reaches it from a managed metadata column (field.Site.TermStoreManager:
// the keyword terms it has resolved, looked up by label, resolved from the server, kept, and dropped by RefreshCache)
// and from the list's web (TermStoreManager.AddTermToClosedTermSet: the missing part of a term path created below
// its deepest existing term). Over the client library's taxonomy (the CSOM stand-in). Missing from the first commit.
using System;
using System.Collections.Generic;
using Pelvera.Dockit.AllList.Updating.Model;
using Csom = Microsoft.SharePoint.Client;
using Taxonomy = Microsoft.SharePoint.Client.Taxonomy;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal partial class Field
    {
        /// <summary>The site of the column's list, whose term store manager resolves the column's keyword terms.</summary>
        public new FieldSite Site
        {
            get { return ListInfo != null && ListInfo.Web != null ? new FieldSite(ListInfo.Web.TargetDetails.TempSite.TermStoreManager) : null; }
        }
    }

    internal class FieldSite
    {
        internal FieldSite(Pelvera.SharePoint.Remoting.ListWeb.SiteTermStoreManager manager)
        {
            TermStoreManager = new FieldTermStoreManager(manager);
        }

        public FieldTermStoreManager TermStoreManager { get; private set; }
    }

    internal class FieldTermStoreManager
    {
        private readonly Pelvera.SharePoint.Remoting.ListWeb.SiteTermStoreManager _manager;

        internal FieldTermStoreManager(Pelvera.SharePoint.Remoting.ListWeb.SiteTermStoreManager manager)
        {
            _manager = manager;
        }

        public KeywordTermStore DefaultKeywordTermStore { get { return _manager.KeywordTerms; } }

        public void RefreshCache()
        {
            _manager.RefreshCache();
        }
    }

    /// <summary>The keyword terms of the site's term store that the run has resolved, by label.</summary>
    internal class KeywordTermStore
    {
        private readonly Csom.ClientContext _context;
        private readonly Dictionary<string, TermDetails> _terms = new Dictionary<string, TermDetails>(StringComparer.OrdinalIgnoreCase);

        internal KeywordTermStore(Csom.ClientContext context)
        {
            _context = context;
        }

        /// <summary>A term already resolved under this label; null if none is kept.</summary>
        public TermDetails GetTermByLabel(int lcid, string label, Guid termStoreId)
        {
            TermDetails term;
            return _terms.TryGetValue(label.Trim(), out term) ? term : null;
        }

        /// <summary>Finds the label among the store's keywords and keeps the term; null if the store has none.</summary>
        public TermDetails AddTermAndResolve(string label)
        {
            Taxonomy.TermSet keywords = Taxonomy.TaxonomySession.GetTaxonomySession(_context).GetDefaultKeywordsTermStore().KeywordsTermSet;
            Taxonomy.TermCollection terms = keywords.GetTerms(new Taxonomy.LabelMatchInformation(_context) { TermLabel = label.Trim(), TrimUnavailable = true });
            _context.Load(terms);
            _context.ExecuteQuery();
            foreach (Taxonomy.Term term in terms)
            {
                if (string.Equals(term.Name, label.Trim(), StringComparison.OrdinalIgnoreCase))
                {
                    TermDetails details = new TermDetails(term.Name, term.Id.ToString(), term.PathOfTerm);
                    SaveTerm(details);
                    return details;
                }
            }
            return null;
        }

        public void SaveTerm(TermDetails term)
        {
            _terms[term.Label] = term;
        }

        internal void Clear()
        {
            _terms.Clear();
        }
    }
}

namespace Pelvera.SharePoint.Remoting
{
    internal partial class ListWeb
    {
        internal partial class SiteTermStoreManager
        {
            private Pelvera.Dockit.AllList.Updating.ProcessManagement.KeywordTermStore _keywordTerms;

            internal Pelvera.Dockit.AllList.Updating.ProcessManagement.KeywordTermStore KeywordTerms
            {
                get { return _keywordTerms ?? (_keywordTerms = new Pelvera.Dockit.AllList.Updating.ProcessManagement.KeywordTermStore(_context)); }
            }

            /// <summary>Drops what was read from the term store; the next use reads it again.</summary>
            public void RefreshCache()
            {
                _store = null;
                KeywordTerms.Clear();
            }

            /// <summary>
            /// Creates the labels of the path ("B/C") one below the other under the parent term (under the keyword
            /// term set when the parent is the empty guid) and gives the last one.
            /// </summary>
            public TermDetails AddTermToClosedTermSet(string parentTermGuid, string parentTermLabel, string remainingTermLabels)
            {
                Taxonomy.TermStore store = Taxonomy.TaxonomySession.GetTaxonomySession(_context).GetDefaultKeywordsTermStore();
                Guid parentId = new Guid(parentTermGuid);
                Taxonomy.TermSetItem parent = parentId == Guid.Empty ? (Taxonomy.TermSetItem)store.KeywordsTermSet : store.GetTerm(parentId);
                Taxonomy.Term term = null;
                foreach (string label in remainingTermLabels.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    term = parent.CreateTerm(label.Trim(), 1033, Guid.NewGuid());
                    _context.ExecuteQuery();
                    parent = term;
                }
                if (term == null)
                {
                    return null;
                }
                _context.Load(term);
                _context.ExecuteQuery();
                return new TermDetails(term.Name, term.Id.ToString(), term.PathOfTerm);
            }
        }
    }
}
