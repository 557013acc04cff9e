// The names the list updater engine (TaskRunnerCore.CamlCriteriaAndItemInfo/.ItemMetadataAndAttachments/.ItemUsersAndContentType/.FolderSystemDates/.FolderMetadataValues, TaskRunnerCore.FolderMetadata, TaskRunner.Sharepoint.Core)
// reads part 032's remote items, folders, files and content types by: each joined to the 032 member that holds that
// value. Missing from the first commit.
using System.Collections;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class RemotingObjectsEngineMembers
    {
        extension(SPListItem item)
        {
            /// <summary>True for an item of a document library (a file).</summary>
            public bool IsDocumentList => item.ObjectType == RemoteObjectType.File;
            public System.DateTime CreatedDateTime => item.TimeCreated;
            public System.DateTime LastModifiedDateTime => item.TimeModified;
            public string LeafRefName => item.Name;
            public string ContentType => item.ContentTypeName;
            public string ContentApprovalStatus => item.ApprovalStatus;
            public string CreatedBy => item.Author;
        }

        extension(SPFolder folder)
        {
            /// <summary>The folder as the remote object that reaches its connection and site.</summary>
            public SPFolder RemotingObject => folder;
            public Hashtable ListItemVersionFields => folder.ListItemProperties;
            public SPWeb GetSite() => folder.ParentWeb;
            public string GetSiteUrl() => folder.ParentWeb.Url;
            public string GetServerRelativeUrl() => folder.RelativeUrl;
        }

        extension(SPFile file)
        {
            public Hashtable ListItemVersionFields => file.ListItemProperties;
            public string RelativeUrl => file.Url;
            public SPWeb GetSite() => file.ParentWeb;
        }

        extension(SPWeb web)
        {
            public string GetUrl() => web.Url;
            public string GetSiteUrl() => web.Url;

            /// <summary>The site user's id for the login name (the user is added to the site's users when missing, TaskRunnerCore.FolderMetadataValues);
            /// the unset id (ListManagement.i.kp) when no such user can be resolved.</summary>
            public string SetNullUsersfinUserCollection(string loginName, UserIDQueryType queryType, ref string resolvedLoginName)
            {
                try
                {
                    Microsoft.SharePoint.Client.ClientContext context = web.ClientContext;
                    Microsoft.SharePoint.Client.User user = context.Web.EnsureUser(loginName.Trim());
                    context.Load(user);
                    context.ExecuteQuery();
                    resolvedLoginName = user.LoginName;
                    return System.Convert.ToString(user.Id);
                }
                catch (System.Exception)
                {
                    return Pelvera.Dockit.AllList.Updating.ListManagement.i.kp();
                }
            }
        }

        extension(UserIDQueryType)
        {
            /// <summary>The login-name query under the spelling TaskRunnerCore.FolderMetadataValues gives it.</summary>
            public static UserIDQueryType loginName => UserIDQueryType.LoginName;
        }

        extension(HttpRequestManager requestManager)
        {
            public Microsoft.SharePoint.Client.ClientContext GetClientContext(string url) => requestManager.CreateClientContext(url);
        }

        extension(SPContentType contentType)
        {
            public string Id => contentType.ID;
            /// <summary>The internal names of the columns the content type holds (its Fields element; AssociatedColumns keeps their ids).</summary>
            public System.Collections.Generic.List<string> AvailableFields => ColumnNames(contentType);
            public System.Collections.Generic.List<string> ContentColumns => ColumnNames(contentType);
            public System.Collections.Generic.List<string> FieldNames => ColumnNames(contentType);
        }

        private static System.Collections.Generic.List<string> ColumnNames(SPContentType contentType)
        {
            System.Collections.Generic.List<string> names = new System.Collections.Generic.List<string>();
            System.Xml.XmlElement fields = contentType.Xml != null ? contentType.Xml["Fields"] : null;
            if (fields != null)
            {
                foreach (System.Xml.XmlNode field in fields.ChildNodes)
                {
                    System.Xml.XmlElement element = field as System.Xml.XmlElement;
                    if (element != null && element.HasAttribute("Name"))
                    {
                        names.Add(element.GetAttribute("Name"));
                    }
                }
            }
            return names;
        }
    }
}
