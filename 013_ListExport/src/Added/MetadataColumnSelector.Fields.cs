// The other half of ListExport.MetadataColumnSelector (missing from the first commit): the list it selects from,
// the selected columns in their order and the columns by name (null for a named column the list lacks).
using System.Collections.Generic;

namespace ListExport
{
    internal partial class MetadataColumnSelector
    {
        private RemoteSiteModel.ExportContext libraryIdentity;
        private List<RemoteSiteModel.ColumnDefinition> uu;
        private Dictionary<string, RemoteSiteModel.ColumnDefinition> ut;
    }
}

namespace ListExport
{
    // The same selection under the names the engine ListExporter reads it by (its ColumnCollectionView).
    internal partial class MetadataColumnSelector
    {
        public List<RemoteSiteModel.ColumnDefinition> List { get { return uu; } }
        public List<RemoteSiteModel.ColumnDefinition> FieldColumnDefinitions { get { return uu; } }
        public List<RemoteSiteModel.ColumnDefinition> MetadataColumnList { get { return uu; } }
        public List<RemoteSiteModel.ColumnDefinition> bpb { get { return uu; } }
        public Dictionary<string, RemoteSiteModel.ColumnDefinition> bpc { get { return ut; } }
        /// <summary>The report of the selected columns the list lacks (empty when it has them all).</summary>
        public string OutputFilePath { get { return MissingColumnsMessage; } }
    }
}
