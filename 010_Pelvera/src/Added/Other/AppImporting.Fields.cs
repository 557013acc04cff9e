// The other halves of App.Importing's request records (missing from the first commit): the fields their properties
// read and write (SyncRequest's envelope, entries, sources and mappings; ResponseState's request, body and options;
// CallContext's request and options; FolderQuery's options, traversal and folder mode).
using System.Collections.Generic;
using System.Collections.Specialized;
using CallbackContracts;
using RemoteSiteModel;

namespace App.Importing
{
    public partial class SyncRequest
    {
        private NamedField[] entries, sources;
        private ImportContext envelope;
        private Dictionary<CacheKey, StringCollection> mappings;
    }

    public partial class ResponseState
    {
        private ContentItem request, options;
        private FileIdentity body;
    }

    public partial class CallContext
    {
        private ImportContext request;
        private ContentItem options;
    }

    public partial class FolderQuery
    {
        private ContentItem options;
        private Pelvera.Dockit.Importing.ProcessManagement.FolderTraversalOption traversal;
        private DocumentExporter.FolderOption folderMode;
    }
}
