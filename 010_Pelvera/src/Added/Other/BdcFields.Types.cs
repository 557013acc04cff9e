// What BdcFields' site, library and item classes (SiteContext, SharePointItem, RemoteDocument, BdcField,
// RemoteAuthenticator) use and the first commit does not hold: the server's version, the sign-in session, a site's
// libraries and an item's folder, the column mapper (namespace d) and the value splitting helpers
// (namespace ListValueSplitter).
using System.Net;

namespace BdcFields
{
    /// <summary>The version of the server's import service (major, minor, build major, build minor).</summary>
    public partial class SourceDefinition
    {
        private readonly int versionMajor;
        private readonly int versionMinor;
        private readonly int buildMajor;
        private readonly int buildMinor;

        public SourceDefinition(int versionMajor, int versionMinor, int buildMajor, int buildMinor)
        {
            this.versionMajor = versionMajor;
            this.versionMinor = versionMinor;
            this.buildMajor = buildMajor;
            this.buildMinor = buildMinor;
        }

        public int VersionMajor
        {
            get { return versionMajor; }
        }
    }

    /// <summary>A sign-in session on a site url, made by RemoteAuthenticator.CreateSession.</summary>
    public class AuthSession
    {
        private readonly string url;
        private readonly RemoteAuthenticator authenticator;

        internal AuthSession(string url, RemoteAuthenticator authenticator)
        {
            this.url = url;
            this.authenticator = authenticator;
        }
    }

    /// <summary>A library of a site (SiteContext.Lists).</summary>
    public partial class LibraryInfo
    {
        private readonly SiteContext site;
        private readonly string url;

        public LibraryInfo(SiteContext site, string url)
        {
            this.site = site;
            this.url = url;
        }
    }

    // The site an item is found in (SharePointItem.Context, LibraryLocator) is SiteContext: SiteContext.OpenList hands
    // itself to SharePointItem's constructor (alias in the project file).

    /// <summary>The folder details of an item (SharePointItem.FolderInfo).</summary>
    public partial class FolderData
    {
    }
}

namespace d
{
    /// <summary>Resolves column values of a site (SiteContext's column mapper).</summary>
    public partial class ColumnMapper
    {
        private readonly string siteUrl;
        private readonly ICredentials credentials;

        public ColumnMapper(string siteUrl, ICredentials credentials)
        {
            this.siteUrl = siteUrl;
            this.credentials = credentials;
        }

        /// <summary>How a value of a managed metadata or lookup column was resolved.</summary>
        public partial class FieldResolution
        {
        }

        /// <summary>One value found for a lookup.</summary>
        public partial class LookupEntry
        {
        }
    }
}

namespace ListValueSplitter
{
    /// <summary>Encodes field names and splits multi-value field text.</summary>
    public static partial class FieldNameEncoder
    {
    }

    /// <summary>Formats values for a quoted list.</summary>
    public static partial class CsvFormatter
    {
    }
}
