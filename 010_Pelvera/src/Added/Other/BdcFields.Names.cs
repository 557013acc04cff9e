// BdcFields' site (SiteContext) and column (BdcField) under the names their callers use (SharePointItem,
// RemoteDocument, BdcField), and the members they call and the first commit does not hold.
using System.Net;

namespace BdcFields
{
    public partial class SiteContext
    {
        /// <summary>The signed-in connection that prepares the site's service proxies (Context).</summary>
        internal RemoteAuthenticator Authenticator
        {
            get { return authenticator; }
        }

        /// <summary>Opens the sign-in session on the site's url (Settings; Initialize opens it at once).</summary>
        private void OpenSession()
        {
            authSession = authenticator.CreateSession(webUrl);
        }
    }

    public partial class SourceDefinition
    {
        /// <summary>The client version the server's import service answers to, sent with each later command in place of
        /// the default one: the server's own version (major.minor.build major.build minor).</summary>
        internal string WebServiceClientSupportLevel()
        {
            return string.Format("{0}.{1}.{2}.{3}", versionMajor, versionMinor, buildMajor, buildMinor);
        }
    }

    public partial class LibraryInfo
    {
        /// <summary>The site the library is in.</summary>
        internal SiteContext Site
        {
            get { return site; }
        }

        /// <summary>The library as the site's list collection names it (its id: the Lists service takes it as the list
        /// name, the metadata service as the list's Guid).</summary>
        internal string ListId
        {
            get { return url; }
        }

        /// <summary>The site's column mapper (SiteContext.License), through which the library's managed metadata and
        /// lookup values are resolved.</summary>
        internal d.ColumnMapper SiteColumnMapper
        {
            get { return site.License; }
        }
    }

    /// <summary>The sub-folders (folders) and files (files) of an item, as RemoteAuthenticator's listing fills them.</summary>
    public partial class FolderData : System.IDisposable
    {
        internal System.Collections.Generic.List<SharePointItem> folders;
        internal System.Collections.Generic.List<RemoteDocument> files;

        /// <summary>The sub-folders (SharePointItem.ChildItems).</summary>
        internal System.Collections.ObjectModel.ReadOnlyCollection<SharePointItem> SubFolders
        {
            get { return folders.AsReadOnly(); }
        }

        public void Dispose()
        {
            if (folders != null)
            {
                folders.Clear();
            }
            if (files != null)
            {
                files.Clear();
            }
        }
    }

    public partial class BdcField
    {
        /// <summary>The term session the column's values are resolved in (ResolverState, SetResolverState).</summary>
        private ResolverSession resolverSession;
    }
}

namespace ListValueSplitter
{
    public static partial class FieldNameEncoder
    {
        /// <summary>A field's name as the server keys its values: the internal form of the name, each character a name
        /// can't hold written as _xHHHH_ ("Doc Type" gives Doc_x0020_Type).</summary>
        public static string EncodeFieldName(string fieldName)
        {
            return System.Xml.XmlConvert.EncodeName(fieldName);
        }
    }
}

namespace DocumentImport
{
    public abstract partial class ExportTaskBase
    {
        private static string sessionIdentity = System.Security.Principal.WindowsIdentity.GetCurrent().Name;

        /// <summary>The account the import runs as, sent as the author and editor of what is uploaded through the
        /// server's import service (RemoteAuthenticator).</summary>
        public static string SessionIdentity
        {
            get { return sessionIdentity; }
            set { sessionIdentity = value; }
        }
    }
}
