// The remote list and its fields under the names the other version's importer (part 010: App.Importing's MappingSet
// and the DocumentExporter halves) reads them by, where 032's list and field hold the value. Missing from the first
// commit.
namespace RemoteSiteModel
{
    public partial class SiteList
    {
        /// <summary>The list's URL, as the importer's activity entries name the library.</summary>
        public string GetFullUrl()
        {
            return _list.AbsoluteUrl;
        }

        /// <summary>True when the list's items wait for approval (content approval on).</summary>
        public bool RequiresApproval()
        {
            return _list.EnableModeration;
        }
    }

    public partial class RemoteListField
    {
        public string GetDisplayName()
        {
            return _field.DisplayName;
        }

        public string GetInternalName()
        {
            return _field.InternalName;
        }

        /// <summary>The field's type name (Text, User, UserMulti, …).</summary>
        public string GetFieldType()
        {
            return _field.Type;
        }

        /// <summary>True when the field must hold a value.</summary>
        public bool IsRequired()
        {
            return _field.Required;
        }

        /// <summary>The value the list gives the field when none is set; empty when it has none.</summary>
        public string GetDefaultValue()
        {
            return _field.DefaultValue ?? string.Empty;
        }
    }
}
