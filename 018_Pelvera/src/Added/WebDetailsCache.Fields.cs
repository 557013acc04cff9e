// The fields of WebDetailsCache (ProcessManagement/WebDetailsCache.cs holds its constructor and methods; this half was
// missing from the first commit): the two webs, the roles, groups and users the permission pass sorts, the taxonomy
// companion columns it never creates and the field creator it queues site columns on. It comes into the build with
// WebDetailsCache.cs (see the project file). Types: 032's classes, as WebDetailsCache.Members.cs describes.
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal partial class WebDetailsCache
    {
        private SPWeb _sourceWeb;
        private SPWeb _destinationWeb;

        // The roles, groups and users of the two webs the permission pass sorts into what to create or update (ResetCache
        // renews them).
        private List<SPRoleDefinition> _sourceWebUnavailableRoles;
        private Dictionary<SPRoleDefinition, SPRoleDefinition> _destinationaWebUpdateRoles;
        private List<SPRoleDefinition> _destinationCreateRoles;
        private List<SPGroup> _sourceWebUnavailableGroups;
        private Dictionary<SPGroup, SPGroup> _destinationaWebUpdateGroups;
        private List<SPGroup> _destinationCreateGroups;
        private List<SharePointUser> _destinationUpdateUsers;
        private List<SharePointUser> _destinationCreateUsers;

        // The taxonomy companion columns (hidden notes, display value, keywords) that are never created as site columns.
        private List<SPField> _taxonomyHiddenNoteFields;

        // The site columns to create on the destination, with their schema.
        private SPFieldCreator _fieldsToCreate;
    }
}
