// The list updater engine's base fields typed by its object model (TaskRunnerBase.cs holds the rest): read by
// TaskRunnerCore's partials and declared by none. Built with the engine (the project file keeps it out with
// ProcessManagement\**, as its types come with the engine's object model).
using System.Collections;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Dockit.AllList.Updating.ListManagement;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public abstract partial class TaskRunnerBase
    {
        /// <summary>The list the run updates: UpdateProcess (.UpdateProcess) opens it through GetList (.RunTask).</summary>
        internal SharePointList _destinationList;
        /// <summary>The content type of the item at hand (.ItemUsersAndContentType, .FolderUsersAndContentType: the list's, or the one the metadata names).</summary>
        internal SPContentType _destinationContentType;
        /// <summary>The column that finds the item to update (.UpdateProcess, .ProcessFoldersAndItems; GetReferenceField, .MetadataRuleChecks).</summary>
        internal Dockit.AllList.Updating.ListManagement.Field _referenceField;
        /// <summary>Resolves the folder users when _haveMappeduser is set (.FolderUsersAndContentType).</summary>
        internal IUserPropertiesManager _userManager;
        /// <summary>The taxonomy columns whose terms were not found (.TaxonomyAndReferenceQuery adds them; .CamlCriteriaAndItemInfo and .ItemUsersAndContentType start the list, each
        /// with its own element type).</summary>
        internal IList _unresolvedTaxonomyFields;
    }

    /// <summary>What .FolderUsersAndContentType asks of _userManager: a user's properties by login name.</summary>
    internal interface IUserPropertiesManager
    {
        void GetUserPropertiesByLoginName(string loginName, ref UserProperties properties);
    }
}
