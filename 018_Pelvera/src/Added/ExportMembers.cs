// What TaskRunnerCore.Export calls on the source web, its connection and the destination web: SPWeb.LibraryUtility(),
// HttpRequestManager.UrlResolver().ResolveUrl(...) (a URL column's value resolved against the source server before it
// is exported) and SPWeb.ShouldRemoveProperties() (whether RemoveProperties strips the original-file-name property from
// Office files bound for that web). Missing from the first commit; no file of any version holds them.
using System;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.XPlica.Exporting
{
    /// <summary>Resolves the URL values of a source list's URL columns.</summary>
    internal sealed class SourceUrlResolver
    {
        /// <summary>
        /// A server-relative URL ("/sites/a/b.aspx", also in a "url, description" value) gets the scheme and host of
        /// the source web it was read from; an absolute one is returned as it stands. No second column is produced
        /// (duplicateColumn stays as given: the caller does not use it).
        /// </summary>
        public string ResolveUrl(SPWeb sourceWeb, HttpRequestManager requestManager, string url, IXPlicaList list, ref string duplicateColumn)
        {
            if (string.IsNullOrEmpty(url) || !url.StartsWith("/", StringComparison.Ordinal) || url.StartsWith("//", StringComparison.Ordinal))
            {
                return url;
            }
            Uri webUri;
            if (sourceWeb == null || !Uri.TryCreate(sourceWeb.Url, UriKind.Absolute, out webUri))
            {
                return url;
            }
            return webUri.GetLeftPart(UriPartial.Authority) + url;
        }
    }

    internal static class ExportMembers
    {
        private static readonly SourceUrlResolver Resolver = new SourceUrlResolver();

        /// <summary>The resolver of the connection's URL values (it keeps no state).</summary>
        public static SourceUrlResolver UrlResolver(this HttpRequestManager requestManager) => Resolver;

        /// <summary>What URL values of the web's lists are resolved against: the web itself.</summary>
        public static SPWeb LibraryUtility(this SPWeb web) => web;

        /// <summary>
        /// Whether Office files bound for this web lose the original-file-name property. Neither the web nor the task
        /// settings of any version hold such a choice and the caller only says "when the web requires it", so no web
        /// is known to require it: the files are imported as read.
        /// </summary>
        public static bool ShouldRemoveProperties(this SPWeb web) => false;
    }
}
