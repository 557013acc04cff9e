// The runner's value of a mapped column (missing from the first commit), written from its caller TaskRunner.FieldValueAssignment
// AssignMetadataValues: the mapping's source as its type names it (TaskConstants: a metadata column of the item, a
// file or folder property, a specified value or a function), beside the other steps that read the same sources
// (TaskRunner.TaxonomyAndContentType AssignContentType, ListDetailsCache's column kinds). Also the server service's answers for the term and
// external-data calls that no operation of the server services (036/037) serves in the form the runner calls them.
using System;
using System.Collections.Generic;
using Pelvera.DocKIT.Controls;
using Pelvera.XPlica.Exporting.SOM;
using LobSystemDetails = Pelvera.XPlica.Exporting.XPlicaListManagement12.LobSystemDetails;
using TermDetails = Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner
    {
        /// <summary>
        /// The value the mapping column gives the item: its source column of the item's metadata (keys in lower case),
        /// the file's document property or the folder's property, the specified value as it stands, or the function
        /// evaluated for the item. message says why there is no value (empty when there is one, or when the item has
        /// no metadata at all).
        /// </summary>
        private string GetMetadataValue(MappingColumns mappingColumn, Dictionary<string, object> metadata, string absolutePath, out string message)
        {
            message = string.Empty;
            string type = mappingColumn.type;
            if (string.Equals(type, TaskConstants.METADATA, StringComparison.InvariantCultureIgnoreCase))
            {
                // As AssignExternalMetadataValues: an item without metadata has no value, one whose metadata lacks the
                // column is reported as not mapped.
                string key = mappingColumn.Source.ToLower();
                if (metadata == null || metadata.Count == 0)
                    return string.Empty;
                if (metadata.ContainsKey(key))
                    return metadata[key] == null ? string.Empty : metadata[key].ToString().Trim();
                message = Constants.LeftParanthesis + mappingColumn.Source + Constants.RightParanthesis + Pelvera.Dockit.Importing.Properties.Resources.ColumnNotMapped;
                return string.Empty;
            }
            if (string.Equals(type, TaskConstants.FILE_PROPERTY, StringComparison.InvariantCultureIgnoreCase))
                return FetchFileProperties(mappingColumn.Source, absolutePath, out message);
            if (string.Equals(type, TaskConstants.FOLDER_PROPERTY, StringComparison.InvariantCultureIgnoreCase))
                return FetchFolderProperties(mappingColumn.Source, absolutePath, out message);
            if (string.Equals(type, TaskConstants.FUNCTIONAL, StringComparison.InvariantCultureIgnoreCase))
                return Evaluate(mappingColumn.Source, metadata, absolutePath, out message);
            // TaskConstants.SPECIFIC: the value specified in the mapping.
            return mappingColumn.Source;
        }
    }

    /// <summary>
    /// The server service's calls that the runner makes and that no operation of the server services (036/037) serves
    /// in that form: AddTerms by the web's URL (037's AddTerms takes the list's id; the runner's only caller,
    /// CreateUnavailableTermUsingWS, is called by nothing: the runner creates missing terms through the client library,
    /// CreateUnavailableTermUsingRom). It gives the answer its caller treats as "nothing done". (GetPropertyID is the
    /// updater's own member, 018's SPMetadataRemoteUpdater.Runner.cs.)
    /// </summary>
    internal static class SPMetadataRemoteUpdaterRunnerExtensions
    {
        /// <summary>No term created: null.</summary>
        public static TermDetails AddTerms(this SPMetadataRemoteUpdater updater, string webUrl, string fieldName, Guid parentId, string termsHierarchy)
        {
            return null;
        }
    }
}
