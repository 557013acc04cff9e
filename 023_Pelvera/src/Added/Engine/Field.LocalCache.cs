// The local cache of a lookup column of the destination list (TaskRunnerCore.RunTask PerformLocalCaching: the fields that
// ListDetailsCache.LocalCachingFields names, under the name SharePointField): all values of the column's lookup list
// are read once, so that a lookup value resolves without a request per item. Missing from the first commit.
using System;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Remoting
{
    internal partial class Field
    {
        public string GetName() { return InternalName; }

        /// <summary>Reads every item of the column's lookup list into the column's values (shown value → "id;#value").</summary>
        public void LocalCacheAllData(string taskRunPath)
        {
            SPField source = _remote;
            Pelvera.Dockit.AllList.Updating.ProcessManagement.SharePointList list = ListInfo as Pelvera.Dockit.AllList.Updating.ProcessManagement.SharePointList;
            if (source == null || list == null || string.IsNullOrEmpty(source.LookupListGuid))
            {
                return;
            }
            Csom.ClientContext context = list.ClientContext;
            Csom.List lookupList = context.Web.Lists.GetById(new Guid(source.LookupListGuid));
            Csom.ListItemCollection items = lookupList.GetItems(Csom.CamlQuery.CreateAllItemsQuery());
            context.Load(items);
            context.ExecuteQuery();
            string shown = string.IsNullOrEmpty(source.ShowField) ? "Title" : source.ShowField;
            foreach (Csom.ListItem item in items)
            {
                string value = Convert.ToString(item[shown]);
                Add(value, item.Id + ";#" + value);
            }
        }
    }
}
