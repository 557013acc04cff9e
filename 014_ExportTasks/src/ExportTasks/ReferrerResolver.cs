/*
 * Works out destination folder names for exported items from a shared map that keys source
 * server-relative URLs to destination folder paths. Each constructor stores one kind of export
 * action, and each method reads only one of them. ResolveFromReferrer and RegisterResolvedUrl need
 * the ExportFile action, ResolveFromCurrentUrl the ExportOptions one and ResolveFromQuery the
 * WebExportContext one, while ResolveFromPath takes its URL as an argument. A lookup hit returns
 * the mapped path plus the DecodeAt22874Len4 text and a new unique id, and reports the mapped path
 * through the ref sourceIndex. Exceptions are logged and give an empty string.
 */
using System;
using System.Collections.Concurrent;
using System.Web;
using App.Resources;
using Diagnostics2;
using ExportApi;

namespace ExportTasks
{
    /// <summary>
    /// Resolves destination folder paths
    /// </summary>
    internal class ReferrerResolver
    {
        /// <summary>
        /// Held by reference, so resolvers built with the same map see and change the same entries.
        /// </summary>
        private readonly ConcurrentDictionary<string, string> destinationFolderPath;
        /// <summary>
        /// Only the field that matches the constructor used gets set; the other two stay null.
        /// </summary>
        private ExportFile spListItemExportingAction;
        private ExportOptions spListItemVersionExportAction;
        private WebExportContext spWebExportAction;

        /// <summary>
        /// Class constructor
        /// </summary>
        /// <param name="destinationFolderPath">Destination datastructure</param>
        /// <param name="spListItemExportingAction">List Item export action</param>
        internal ReferrerResolver(ConcurrentDictionary<string, string> destinationFolderPath, ExportFile spListItemExportingAction)
        {
            this.destinationFolderPath = destinationFolderPath;
            this.spListItemExportingAction = spListItemExportingAction;
        }

        /// <summary>
        /// Class Constructor to export version
        /// </summary>
        /// <param name="destinationFolderPath"></param>
        /// <param name="spListItemVersionExportAction"></param>
        internal ReferrerResolver(ConcurrentDictionary<string, string> destinationFolderPath, ExportOptions spListItemVersionExportAction)
        {
            this.destinationFolderPath = destinationFolderPath;
            this.spListItemVersionExportAction = spListItemVersionExportAction;
        }

        /// <summary>
        /// Class constructor to export web
        /// </summary>
        /// <param name="destinationFolderPath"></param>
        /// <param name="spWebExportAction"></param>
        internal ReferrerResolver(ConcurrentDictionary<string, string> destinationFolderPath, WebExportContext spWebExportAction)
        {
            this.destinationFolderPath = destinationFolderPath;
            this.spWebExportAction = spWebExportAction;
        }

        /// <summary>
        /// Get parent folder path for List Item
        /// </summary>
        /// <param name="sourceIndex"></param>
        /// <returns></returns>
        internal string ResolveFromReferrer(ref string sourceIndex)
        {
            try
            {
                string parentFolderPath = string.Empty;
                // Keeps the item URL up to its last '/', so "/sites/a/Docs/f.txt" gives
                // "/sites/a/Docs". A URL with no '/' makes LastIndexOf return -1, Substring
                // throws, and the catch returns an empty string.
                string parentFolderServerRelativeURL = this.spListItemExportingAction.ItemServerRelativeURL.Substring(0, this.spListItemExportingAction.ItemServerRelativeURL.LastIndexOf('/'));
                // A top-level item such as "/f.txt" yields an empty string, which is replaced by
                // the RootFolderUrl key.
                if (parentFolderServerRelativeURL == "")
                    parentFolderServerRelativeURL = StringTable.RootFolderUrl();

                // On a hit, the new folder nests under the parent's destination path and
                // sourceIndex reports that path; on a miss, sourceIndex keeps the caller's value.
                if (this.destinationFolderPath.TryGetValue(parentFolderServerRelativeURL, out parentFolderPath))
                {
                    // The fresh unique id gives each call a distinct folder name, even for items
                    // that share a parent.
                    string destinationFolder = parentFolderPath + StringTable.DecodeAt22874Len4() + UniqueIdGenerator.GenerateUniqueId();
                    sourceIndex = parentFolderPath;
                    return destinationFolder;
                }
                // An unmapped parent yields a folder built only from the table text and a new id,
                // with no parent path in front.
                return StringTable.DecodeAt22874Len4() + UniqueIdGenerator.GenerateUniqueId();
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetLogService().WriteError(this.spListItemExportingAction.ActionId,
                            StringTable.ReadTextAt18374Length28(), StringTable.ReadTextAt12380Length58(), new string[] { ex.Message });
            }
            return string.Empty;
        }

        /// <summary>
        /// Get parent folder path for List Item Version
        /// </summary>
        /// <param name="sourceIndex"></param>
        /// <returns></returns>
        internal string ResolveFromCurrentUrl(ref string sourceIndex)
        {
            try
            {
                string parentFolderPath = string.Empty;
                // Same parent-folder derivation as ResolveFromReferrer, including the root
                // fallback and the throw on a URL without '/', but taken from the ExportOptions
                // item URL.
                string parentFolderServerRelativeURL = this.spListItemVersionExportAction.ItemServerRelativeURL.Substring(0, this.spListItemVersionExportAction.ItemServerRelativeURL.LastIndexOf('/'));
                if (parentFolderServerRelativeURL == "")
                    parentFolderServerRelativeURL = StringTable.RootFolderUrl();

                if (this.destinationFolderPath.TryGetValue(parentFolderServerRelativeURL, out parentFolderPath))
                {
                    string destinationFolder = parentFolderPath + StringTable.DecodeAt22874Len4() + UniqueIdGenerator.GenerateUniqueId();
                    sourceIndex = parentFolderPath;
                    return destinationFolder;
                }
                return StringTable.DecodeAt22874Len4() + UniqueIdGenerator.GenerateUniqueId();
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetLogService().WriteError(this.spListItemVersionExportAction.ActionId,
                           StringTable.ReadTextAt18374Length28(), StringTable.ReadTextAt10856Length60(), new string[] { ex.Message });
            }
            return string.Empty;
        }

        /// <summary>
        /// Try add item to the destination data structure
        /// </summary>
        /// <param name="destinationFolderPath"></param>
        /// <param name="sourceIndex"></param>
        /// <param name="destinationFolderPaths"></param>
        /// <returns></returns>
        internal string RegisterResolvedUrl(string destinationFolderPath, ref string sourceIndex, ConcurrentDictionary<string, string> destinationFolderPaths)
        {
            // Stays empty when the item's URL is not mapped yet, so the first call for an item
            // returns an empty string.
            string destinationFolder = string.Empty;
            string parentFolderPath = string.Empty;
            string sourceIndexTemp = string.Empty;

            try
            {
                // The key here is the item's own URL, not its parent's. The parameter
                // destinationFolderPath shadows the field, so this.destinationFolderPath is the
                // shared map and the bare name is the caller's folder path.
                if (this.destinationFolderPath.TryGetValue(this.spListItemExportingAction.ItemServerRelativeURL, out parentFolderPath))
                {
                    destinationFolder = destinationFolderPath + StringTable.DecodeAt22874Len4() + UniqueIdGenerator.GenerateUniqueId();

                    // TryAdd keeps only the first value stored for a URL, so the second map
                    // remembers the mapping that held before the first update.
                    destinationFolderPaths.TryAdd(this.spListItemExportingAction.ItemServerRelativeURL, parentFolderPath);

                    // Compare-and-swap: the new folder replaces the value only if the value still
                    // equals what was read above, so a concurrent change makes this a no-op.
                    // Example: with "u" mapped to "A", a call with "B" stores "B" plus the table
                    // text and an id under "u", records "u" as "A" in the second map, and sets
                    // sourceIndex to "A".
                    this.destinationFolderPath.TryUpdate(this.spListItemExportingAction.ItemServerRelativeURL, destinationFolder, parentFolderPath);

                    if (destinationFolderPaths.TryGetValue(this.spListItemExportingAction.ItemServerRelativeURL, out sourceIndexTemp))
                        sourceIndex = sourceIndexTemp;
                }
                else
                {
                    // First sighting of the item: the caller's path is stored unchanged and the
                    // method returns empty.
                    this.destinationFolderPath.TryAdd(this.spListItemExportingAction.ItemServerRelativeURL, destinationFolderPath);
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetLogService().WriteError(this.spListItemExportingAction.ActionId,
                        StringTable.ReadTextAt18374Length28(), StringTable.ReadTextAt18800Length60(), new string[] { ex.Message });
            }
            return destinationFolder;
        }

        /// <summary>
        /// Get destination data if source index exists
        /// </summary>
        /// <param name="sourceIndex"></param>
        /// <param name="serverRelativeUrl"></param>
        /// <returns></returns>
        internal string ResolveFromPath(ref string sourceIndex, string serverRelativeUrl)
        {
            try
            {
                string SourceIndex = string.Empty;

                // A null or empty URL returns the ReadTextAt5724Length4 text with no lookup.
                // Otherwise the last segment is dropped, so "/sites/a/Lists/L" becomes
                // "/sites/a/Lists", and a URL without '/' makes Substring throw into the catch,
                // which returns empty.
                if (string.IsNullOrEmpty(serverRelativeUrl))
                    return StringTable.ReadTextAt5724Length4();
                else
                    serverRelativeUrl = serverRelativeUrl.Substring(0, serverRelativeUrl.LastIndexOf('/'));

                // A hit nests the new folder under the mapped path and reports that path in
                // sourceIndex; a miss leaves sourceIndex untouched.
                if (this.destinationFolderPath.TryGetValue(serverRelativeUrl, out SourceIndex))
                {
                    string destinationFolder = SourceIndex + StringTable.DecodeAt22874Len4() + UniqueIdGenerator.GenerateUniqueId();
                    sourceIndex = SourceIndex;
                    return destinationFolder;
                }

                return StringTable.DecodeAt22874Len4() + UniqueIdGenerator.GenerateUniqueId();
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetLogService().WriteError(Guid.Empty, serverRelativeUrl,
                        StringTable.ReadTextAt18374Length28(), new string[] { StringTable.ReadTextAt19248Length60(), ex.Message });
            }
            return string.Empty;
        }

        /// <summary>
        /// Try add or update Folder to destination structure
        /// </summary>
        /// <param name="sourceIndex"></param>
        /// <returns></returns>
        internal string ResolveFromQuery(ref string sourceIndex)
        {
            try
            {
                string SourceIndex = string.Empty;
                // Reads the Result of WebServerRelativeURL, then decodes percent escapes, such as
                // "%20" to a space, so the lookup matches keys stored in decoded form.
                string serverRelativeUrl = spWebExportAction.WebServerRelativeURL.Result;

                serverRelativeUrl = HttpUtility.UrlDecode(serverRelativeUrl);
                if (string.IsNullOrEmpty(serverRelativeUrl))
                    return StringTable.ReadTextAt5724Length4();

                // The first of three keys tried in order: the web's own URL, then its parent URL,
                // then its WebID. The method returns at the first hit.
                if (this.destinationFolderPath.TryGetValue(serverRelativeUrl, out SourceIndex))
                {
                    string destinationFolder = SourceIndex + StringTable.DecodeAt22874Len4() + UniqueIdGenerator.GenerateUniqueId();
                    sourceIndex = SourceIndex;
                    return destinationFolder;
                }

                // Parent URL of the web; a decoded URL with no '/' throws here and the catch
                // returns empty.
                serverRelativeUrl = serverRelativeUrl.Substring(0, serverRelativeUrl.LastIndexOf('/'));

                if (this.destinationFolderPath.TryGetValue(serverRelativeUrl, out SourceIndex))
                {
                    string destinationFolder = SourceIndex + StringTable.DecodeAt22874Len4() + UniqueIdGenerator.GenerateUniqueId();
                    sourceIndex = SourceIndex;
                    return destinationFolder;
                }

                // Last try uses the decoded WebID as the key; unlike the URL, it is not checked
                // for empty first.
                serverRelativeUrl = spWebExportAction.WebID.Result;
                serverRelativeUrl = HttpUtility.UrlDecode(serverRelativeUrl);

                if (this.destinationFolderPath.TryGetValue(serverRelativeUrl, out SourceIndex))
                {
                    string destinationFolder = SourceIndex + StringTable.DecodeAt22874Len4() + UniqueIdGenerator.GenerateUniqueId();
                    sourceIndex = SourceIndex;
                    return destinationFolder;
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetLogService().WriteError(Guid.Empty, StringTable.ReadTextAt18374Length28(), StringTable.ReadTextAt8732Length66(), new string[] { ex.Message });
            }
            // Reached when all three lookups miss, or after an exception has been logged.
            return string.Empty;
        }
    }
}
