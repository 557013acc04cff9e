// What a column's resolver session does for BdcFields (SharePointItem, RemoteDocument through BdcField.ResolverState),
// missing from the first commit: for a managed metadata column it finds and creates terms of the column's term set by
// their path; for a lookup column it finds the id of the lookup list's item whose lookup field holds a value. Both go
// through the site's client object model.
using System;
using System.Collections.Generic;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;

namespace RemoteSiteModel
{
    public partial class ResolverSession
    {
        private const int Lcid = 1033;

        private readonly TermSet termSet;
        private readonly string pathSeparator;
        private readonly List lookupList;
        private readonly string lookupField;

        /// <summary>A session over a managed metadata column's term set; a path's levels are split at pathSeparator.</summary>
        public ResolverSession(TermSet termSet, string pathSeparator)
        {
            this.termSet = termSet;
            this.pathSeparator = pathSeparator;
        }

        /// <summary>A session over a lookup column's list and the field its values are looked up in.</summary>
        public ResolverSession(List lookupList, string lookupField)
        {
            this.lookupList = lookupList;
            this.lookupField = lookupField;
        }

        /// <summary>The term at the path (its labels from the top of the term set down), or null when a level is missing.</summary>
        public TermServiceClient.TermRecord GetTermAtPath(string termPath)
        {
            if (termSet == null)
            {
                return null;
            }
            Term term = null;
            TermSetItem parent = termSet;
            foreach (string label in SplitPath(termPath))
            {
                term = FindChild(parent, label);
                if (term == null)
                {
                    return null;
                }
                parent = term;
            }
            return term == null ? null : new TermServiceClient.TermRecord(term.Name, term.Id.ToString());
        }

        /// <summary>Creates the levels of the path below the term parentId (the term set itself for an empty id) and
        /// returns the last one created.</summary>
        public TermServiceClient.TermRecord CreateMissingTerms(string parentId, string remainingPath)
        {
            Guid parentGuid = new Guid(parentId);
            TermSetItem parent = parentGuid == Guid.Empty ? termSet : termSet.GetTerm(parentGuid);
            TermServiceClient.TermRecord result = null;
            foreach (string label in SplitPath(remainingPath))
            {
                Term term = parent.CreateTerm(label, Lcid, Guid.NewGuid());
                termSet.Context.ExecuteQuery();
                result = new TermServiceClient.TermRecord(label, term.Id.ToString());
                parent = term;
            }
            return result;
        }

        /// <summary>True for a lookup session, which resolves a lookup column's values itself.</summary>
        public bool IsLookup()
        {
            return lookupList != null;
        }

        /// <summary>Sets itemId to the id of the first lookup item whose lookup field equals value; returns the error
        /// text, empty when the query ran (itemId stays as it was when nothing matches).</summary>
        public string FindLookupItemId(string value, ref string itemId)
        {
            try
            {
                CamlQuery query = new CamlQuery();
                query.ViewXml = "<View><Query><Where><Eq><FieldRef Name=\"" + System.Security.SecurityElement.Escape(lookupField)
                    + "\" /><Value Type=\"Text\">" + System.Security.SecurityElement.Escape(value) + "</Value></Eq></Where></Query><RowLimit>1</RowLimit></View>";
                ListItemCollection items = lookupList.GetItems(query);
                lookupList.Context.Load(items);
                lookupList.Context.ExecuteQuery();
                foreach (ListItem item in items)
                {
                    itemId = item.Id.ToString();
                    break;
                }
                return string.Empty;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        private string[] SplitPath(string termPath)
        {
            return (termPath ?? string.Empty).Split(new string[] { pathSeparator }, StringSplitOptions.RemoveEmptyEntries);
        }

        private Term FindChild(TermSetItem parent, string label)
        {
            TermCollection terms = parent.Terms;
            termSet.Context.Load(terms);
            termSet.Context.ExecuteQuery();
            foreach (Term term in terms)
            {
                if (string.Equals(term.Name, label, StringComparison.OrdinalIgnoreCase))
                {
                    return term;
                }
            }
            return null;
        }

        public partial class TermServiceClient
        {
            public partial class TermRecord
            {
                private readonly string label;
                private readonly string id;

                public TermRecord(string label, string id)
                {
                    this.label = label;
                    this.id = id;
                }

                /// <summary>The term's label.</summary>
                public string RecordLabel
                {
                    get { return label; }
                }

                /// <summary>The term's id.</summary>
                public string RecordId
                {
                    get { return id; }
                }
            }
        }
    }
}
