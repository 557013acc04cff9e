/*
 * Abstract base for permission sources. It keeps the constructor's name for subclasses and
 * requires them to return permissions as string-keyed dictionaries of string dictionaries. By
 * default it reports an empty description through an already completed task.
 */
using System.Collections.Generic;
using Pelvera.SPListX.Exporting;
using Pelvera.SharePoint.Core.UserGroupManagement;
using Pelvera.SharePoint.Core;
using System.Threading.Tasks;

namespace PermissionExport
{
    internal abstract class SourceBase
    {
        protected readonly string SourceName;

        internal abstract Task<Dictionary<string, Dictionary<string, string>>> GetPermissionsAsync();

        internal SourceBase(string sourceName)
        {
            this.SourceName = sourceName;
        }

        internal virtual Task<string> GetDescriptionAsync()
        {
            return Task.FromResult(string.Empty);
        }
    }
}
