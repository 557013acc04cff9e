// Classes of the program's own remote object model (hashed namespace) that the other version's importer (010:
// DocumentImport's ImportTask, App.Importing's SyncRequest, BdcFields) names and the first commit does not hold.
using System;

namespace RemoteSiteModel
{
    /// <summary>The folder of a list that a folder request collects (its url, web and list).</summary>
    public class DocumentSource
    {
    }

    /// <summary>A column as the importer maps it.</summary>
    public class ColumnMapping
    {
    }

    /// <summary>A field of a list by its internal name and title.</summary>
    public class NamedField
    {
        public string InternalName;
        public string __ne4a280d20f0fb19bff4121a7;
    }

    /// <summary>A list's versioning settings (versioning, minor versions, content approval).</summary>
    public class FieldSet
    {
    }

    /// <summary>Thrown when a managed metadata term path can't be resolved.</summary>
    public class InvalidTermPathException : Exception
    {
        public InvalidTermPathException()
        {
        }

        public InvalidTermPathException(string message) : base(message)
        {
        }
    }

    /// <summary>A session with the term service that resolves managed metadata values.</summary>
    public partial class ResolverSession
    {
        public partial class TermServiceClient
        {
            /// <summary>A term as the term service returns it.</summary>
            public partial class TermRecord
            {
            }
        }
    }
}
