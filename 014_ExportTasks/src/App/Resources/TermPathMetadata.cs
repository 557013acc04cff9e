/*
 * Turns a term metadata value into the labels, ids, values or URLs of the terms it references.
 * LoadTermEntriesAsync parses DefaultValue into groups of three fields. For each group it finds
 * the matching context under the site root through CollectTermsAsync and CollectChildrenAsync, and
 * LoadTermAsync then resolves the term's path and adds an entry. These methods all add to the
 * shared termEntries list, which ResolveWithFormat joins after blocking on the load. Each async
 * step logs its own exceptions instead of throwing them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Converters;
using Diagnostics2;
using Pelvera.SPListX.Exporting.Model;

namespace App.Resources
{
    class TermPathMetadata : MetadataResolver
    {
        /// <summary>
        /// The async loaders add to this list. ResolveWithFormat then assigns it the list
        /// LoadTermEntriesAsync returns, which is this same instance.
        /// </summary>
        List<TermPathEntry> termEntries = new List<TermPathEntry>();
        #region constructors
        internal TermPathMetadata(ExportApi.ExportContext2 clientContext, string metadataValue, Guid groupId)
            : base(clientContext, metadataValue, groupId)
        {
        }
        #endregion
        #region methods
        #region internal methods
        /// <summary>
        /// The custom format picks one of four fields for each entry, and a format that matches
        /// none gives an empty string. Entries are put in front of the text built so far, so the
        /// output runs in reverse load order and keeps a trailing list separator. For example, two
        /// entries with the Label format give Label2 + sep + Label1 + sep.
        /// </summary>
        internal override string ResolveWithFormat(MetadataFormats exportTimeZoneFormat)
        {
            // This blocks on the load outside the try. LoadTermEntriesAsync catches its own
            // exceptions and returns whatever it has gathered.
            termEntries = LoadTermEntriesAsync().Result;
            string metadata = string.Empty;
            try
            {
                foreach (TermPathEntry entry in termEntries)
                {
                    string format = exportTimeZoneFormat.customFormat;
                    if (format == StringTable.DecodeAt9574Len16())
                    {
                        metadata = entry.Label + StringTable.ListSeparator() + metadata;
                    }
                    else if (format == StringTable.ReadText336())
                    {
                        metadata = entry.Id + StringTable.ListSeparator() + metadata;
                    }
                    else if (format == StringTable.ReadText306())
                    {
                        metadata = entry.Value + StringTable.ListSeparator() + metadata;
                    }
                    else if (format == StringTable.DecodeAt8864Len16())
                    {
                        metadata = entry.Url + StringTable.ListSeparator() + metadata;
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(TaskId, Field.GetDisplayName(), StringTable.TermLogSource(), new string[2] { StringTable.DecodeAt1042Len22(), ex.Message });
            }
            return metadata;
        }
        #endregion
        #region private methods
        /// <summary>
        /// Resolves parentPath from the term to a link. The title and URL come from the item when
        /// the link is an item, and from the link otherwise; the URL is then made absolute against
        /// the owner's server URL. On failure the error is logged and no entry is added.
        /// </summary>
        private async Task LoadTermAsync(ExportApi.ExportOptions term, string parentPath, string id, string label)
        {
            try
            {
                ExportApi.ExportLink link = await term.ResolvePathAsync(parentPath);
                string value = string.Empty;
                string url = string.Empty;
                if (link.IsItem())
                {
                    ExportApi.ExportItem item = await link.GetItemAsync();
                    value = item.GetTitle();
                    url = item.GetUrl();
                }
                else
                {
                    value = await link.GetTitle();
                    url = await link.GetUrl();
                }
                url = UrlConverter.ToAbsoluteUrl(new Uri(term.GetOwner().GetServerUrl()), url);
                termEntries.Add(new TermPathEntry { Label = label, Id = id, Value = value, Url = url });
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(TaskId, Field.GetDisplayName(), StringTable.TermLogSource(), new string[2] { StringTable.LoadTermErrorText(), ex.Message });
            }
        }
        /// <summary>
        /// Loads each term of source whose id equals termId. The entry's Id gets the term's name
        /// and its Label gets the owner's name.
        /// </summary>
        private async Task CollectChildrenAsync(ExportApi.ExportContext source, Guid termId, string parentPath)
        {
            try
            {
                IEnumerable<ExportApi.ExportOptions> terms = await source.GetTermsAsync();
                foreach (ExportApi.ExportOptions term in terms)
                {
                    if (term.GetId() == termId)
                    {
                        await LoadTermAsync(term, parentPath, term.GetName(), term.GetOwner().GetName());
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(TaskId, Field.GetDisplayName(), StringTable.TermLogSource(), new string[2] { StringTable.CollectChildrenErrorText(), ex.Message });
            }
        }
        /// <summary>
        /// Walks the child contexts depth-first. A child whose id equals termId is searched for
        /// rootId through CollectChildrenAsync and is not walked further; every other child is
        /// walked recursively. A failure skips the rest of that level only.
        /// </summary>
        private async Task CollectTermsAsync(ExportApi.ExportContext source, Guid termId, Guid rootId, string parentPath)
        {
            try
            {
                IEnumerable<ExportApi.ExportContext> children = await source.GetChildrenAsync();
                foreach (ExportApi.ExportContext child in children)
                {
                    if (child.GetId() == termId)
                    {
                        await CollectChildrenAsync(child, rootId, parentPath);
                    }
                    else
                    {
                        await CollectTermsAsync(child, termId, rootId, parentPath);
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(TaskId, Field.GetDisplayName(), StringTable.TermLogSource(), new string[2] { StringTable.CollectTermsErrorText(), ex.Message });
            }
        }
        /// <summary>
        /// Reads the non-empty fields three at a time, at i = 1, 4, 7 and so on: field i-1 is the
        /// path, field i the container guid and field i+1 the term guid. With 6 fields, groups
        /// (0,1,2) and (3,4,5) are read. With 5 fields, the second group reads index 5 and throws,
        /// so only entries from the first group are returned. A malformed guid also stops all
        /// remaining groups.
        /// </summary>
        private async Task<List<TermPathEntry>> LoadTermEntriesAsync()
        {
            try
            {
                string siteUrl = Context.GetSite().GetUrl();
                ExportApi.ExportContext root = await Context.GetRootAsync(siteUrl);

                string[] Versions = DefaultValue.Split(new[] { StringTable.EntrySeparator() }, StringSplitOptions.RemoveEmptyEntries);
                var count = Versions.Count();
                for (int i = 1; i < count; i += 3)
                {
                    string itemGuid = Versions[i].Substring(Versions[i].IndexOf(StringTable.KeySeparator()) + 2);
                    itemGuid = itemGuid.Replace(StringTable.QuoteText(), "");
                    string guid = Versions[i + 1].Substring(Versions[i + 1].IndexOf(StringTable.KeySeparator()) + 1);
                    guid = guid.Substring(0, guid.LastIndexOf(StringTable.ValueTerminator())).Replace(StringTable.QuoteText(), "");
                    Guid val = new Guid(guid);
                    string view = Versions[i - 1].Substring(Versions[i - 1].IndexOf(StringTable.KeySeparator()) + 1);
                    Guid itemguid = new Guid(itemGuid);
                    // If the container guid is the root's own id, the root's terms are searched
                    // directly; otherwise the children are walked.
                    if (root.GetId() == itemguid)
                    {
                        await CollectChildrenAsync(root, val, view);
                    }
                    else
                    {
                        await CollectTermsAsync(root, itemguid, val, view);
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(TaskId, Field.GetDisplayName(), StringTable.TermLogSource(), new string[2] { StringTable.LoadEntriesErrorText(), ex.Message });
            }
            return termEntries;
        }

        #endregion
        #region Inner classes
        /// <summary>
        /// One resolved term. All fields default to empty, so parts that are never set format as
        /// empty text.
        /// </summary>
        private class TermPathEntry
        {
            internal string Label = string.Empty;
            internal string Id = string.Empty;
            internal string Value = string.Empty;
            internal string Url = string.Empty;
        }
        #endregion
        #endregion
    }
}
