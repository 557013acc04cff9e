// Types and members the runner's site, list, web part and group steps use, missing from the first commit:
// - the names .CreateList reads on a web's list templates (032's ListTemplate, read there as tpListTemplateType) and .DestinationAssociation/.ExportProcess read on a
//   web's site templates (032's SiteManagement.Template, read as WebTemplate, whose Name is the template's code; see the csproj);
// - the GUID pairs .ListWebParts hands the target list's UpdateOfflineWebPartXml when it rewrites a web part's links;
// - the group owner mappings .UserGroups collects and hands the destination web's CreateUserGroup.

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public static class TemplateMembers
    {
        extension(Pelvera.SharePoint.Remoting.ListTemplate template)
        {
            /// <summary>The template's type number (.CreateList matches it with a list's BaseTemplate and creates the list with it).</summary>
            public int Type => template.TemplateType;

            /// <summary>The template's internal name (.CreateList maps it to the destination's template).</summary>
            public string InternalName => template.TemlateName;

            /// <summary>The feature that holds the template (.CreateList creates the list from it).</summary>
            public string FeatureID => template.TemplateFeatureId;
        }

        extension(Pelvera.SharePoint.Remoting.SiteManagement.Template template)
        {
            /// <summary>The name the user sees (.ExportProcess matches the task's site template name with it): the site template's Title.</summary>
            public string TemplateDisplayName => template.Title;

            /// <summary>The template's code (.CreateSiteAndFolders maps the task's template names to it): the site template's Name.</summary>
            public string WebTemplate => template.Name;
        }
    }

    /// <summary>
    /// A GUID of the source site that a web part's XML names (a list or view id) and the GUID that replaces it on the
    /// destination; .ListWebParts collects them while the target list rewrites the web part.
    /// </summary>
    public class ReplaceableGuids
    {
        public System.Guid SourceGuid { get; set; }

        public System.Guid TargetGuid { get; set; }
    }
}

namespace Pelvera.XPlica.Exporting.Report
{
    /// <summary>
    /// A group owner or member of the source (its account or Azure id) and the destination user it is mapped to; .UserGroups collects
    /// them for each group it creates and hands them to the destination web with the group.
    /// </summary>
    public class GroupOwnerMapping
    {
        public GroupOwnerMapping(string sourceUser, string mappedUser)
        {
            SourceUser = sourceUser;
            MappedUser = mappedUser;
        }

        public string SourceUser { get; }

        public string MappedUser { get; }
    }
}
