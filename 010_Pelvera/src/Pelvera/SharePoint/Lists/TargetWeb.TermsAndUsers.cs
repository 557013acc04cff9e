// What the runner's metadata steps ask of the target web beyond TargetWeb.cs (missing from the first commit), written
// from those callers: the managed-metadata term lookup with its cache of the run (TaskRunner.TaxonomyAndContentType
// SetMetadataValueForTaxonomy: GetTermByLabel, GetCachedTerm, RefreshTermCache, AddTermToCache) and the users that
// values name (TaskRunner.FieldValueAssignment AssignMappingValue: GetUserID; TaskRunner.FieldsAndBusinessData GetAudienceCompiledValue: ResolveUser),
// through SharePoint's client library (in this build the stand-in in stubs/Microsoft.SharePoint.Client).
using System;
using System.Collections.Generic;
using System.Linq;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using SP = Microsoft.SharePoint.Client;
using Taxonomy = Microsoft.SharePoint.Client.Taxonomy;

namespace Pelvera.SharePoint.Lists
{
    public partial class TargetWeb
    {
        /// <summary>The terms looked up by label in this run (a miss too), by term set, anchor and label.</summary>
        private readonly Dictionary<string, ListField.TermStore.Term> _termLookups = new Dictionary<string, ListField.TermStore.Term>(StringComparer.OrdinalIgnoreCase);

        /// <summary>The terms the run found or created, by name and by path ("A|B").</summary>
        private readonly Dictionary<string, ListField.TermStore.Term> _cachedTerms = new Dictionary<string, ListField.TermStore.Term>(StringComparer.OrdinalIgnoreCase);

        /// <summary>The available term of the term set whose label is <paramref name="label"/>, or whose path is
        /// <paramref name="label"/> ("A|B|C", from the term set or from the anchor), below the anchor term when there
        /// is one; null when there is none. Answers are kept for the run until RefreshTermCache.</summary>
        public ListField.TermStore.Term GetTermByLabel(Guid termSetId, string label, Guid anchorId)
        {
            if (termSetId == Guid.Empty || string.IsNullOrWhiteSpace(label))
                return null;
            string key = termSetId + "|" + anchorId + "|" + label.Trim();
            ListField.TermStore.Term found;
            if (!_termLookups.TryGetValue(key, out found))
            {
                found = FindTermByLabel(termSetId, label.Trim(), anchorId);
                _termLookups[key] = found;
            }
            return found;
        }

        private ListField.TermStore.Term FindTermByLabel(Guid termSetId, string label, Guid anchorId)
        {
            Taxonomy.TermStore store = Taxonomy.TaxonomySession.GetTaxonomySession(Context).GetDefaultSiteCollectionTermStore();
            Taxonomy.TermSet termSet = store.GetTermSet(termSetId);
            string[] path = label.Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries).Select(p => p.Trim()).ToArray();
            if (path.Length == 0)
                return null;
            var match = new Taxonomy.LabelMatchInformation(Context)
            {
                TermLabel = path[path.Length - 1],
                StringMatchOption = Taxonomy.StringMatchOption.ExactMatch,
                TrimUnavailable = true,
                ResultCollectionSize = 100
            };
            Taxonomy.TermCollection terms = termSet.GetTerms(match);
            Context.Load(terms);
            string anchorPath = null;
            Taxonomy.Term anchor = null;
            if (anchorId != Guid.Empty)
            {
                anchor = store.GetTerm(anchorId);
                Context.Load(anchor);
            }
            Context.ExecuteQuery();
            if (anchor != null)
                anchorPath = anchor.PathOfTerm + ";";
            string wanted = string.Join(";", path);
            foreach (Taxonomy.Term term in terms)
            {
                if (anchorPath != null && !term.PathOfTerm.StartsWith(anchorPath, StringComparison.OrdinalIgnoreCase))
                    continue;
                if (path.Length > 1 && !term.PathOfTerm.EndsWith(wanted, StringComparison.OrdinalIgnoreCase))
                    continue;
                return new ListField.TermStore.Term(term.Name, term.Id.ToString(), term.PathOfTerm);
            }
            return null;
        }

        /// <summary>A term the run found or created before, by its name or path, or null.</summary>
        public ListField.TermStore.Term GetCachedTerm(string label)
        {
            ListField.TermStore.Term term;
            return label != null && _cachedTerms.TryGetValue(label.Trim(), out term) ? term : null;
        }

        /// <summary>Forgets the term lookups of the run, so that terms created since are found.</summary>
        public void RefreshTermCache()
        {
            _termLookups.Clear();
        }

        public void AddTermToCache(ListField.TermStore.Term term)
        {
            if (term == null)
                return;
            _cachedTerms[term.Name] = term;
            if (!string.IsNullOrEmpty(term.Path))
                _cachedTerms[term.Path.Replace(';', '|')] = term;
        }

        /// <summary>The site user id of the user <paramref name="userName"/> names; NoUserFound when the site knows no
        /// such user.</summary>
        /// <param name="userIdentity">The login name of the user found.</param>
        public string GetUserID(string userName, UserIDQueryType queryType, ref string userIdentity)
        {
            if (string.IsNullOrWhiteSpace(userName))
                return Pelvera.Dockit.Importing.ProcessManagement.Constants.NoUserFound;
            string userId = GetSystemUserIDFromName(userName.Trim(), queryType, ref userIdentity);
            if (userId == SystemUserIDMessageTypes.GeneralError || userId == SystemUserIDMessageTypes.ValueResolutionError)
                return Pelvera.Dockit.Importing.ProcessManagement.Constants.NoUserFound;
            return userId;
        }

        /// <summary>The user <paramref name="userName"/> names, as the site knows it (its login name under
        /// ResolvedUserKey, its id, display name and e-mail), or null when the site can't resolve it.</summary>
        /// <param name="addToSite">Whether a user the site has not met yet is added to it (else only the site's users are
        /// looked at, by login name).</param>
        public Dictionary<string, string> ResolveUser(string userName, UserIDQueryType queryType, bool addToSite)
        {
            try
            {
                SP.User user = addToSite ? Context.Web.EnsureUser(userName) : Context.Web.SiteUsers.GetByLoginName(userName);
                Context.Load(user);
                Context.ExecuteQuery();
                return new Dictionary<string, string>
                {
                    { ProtectedStrings.ResolvedUserKey(), user.LoginName },
                    { nameof(user.Id), user.Id.ToString() },
                    { nameof(user.Title), user.Title },
                    { nameof(user.Email), user.Email }
                };
            }
            catch (SP.ServerException)
            {
                return null;
            }
        }
    }
}
