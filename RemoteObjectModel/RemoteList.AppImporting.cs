// The remote list and field under two more names that the other version's importer (part 010: App.Importing's
// MappingSet) reads them by, missing from the first commit: whether a field must hold a value, and the internal name
// of a list's field found by its name.
namespace RemoteSiteModel
{
    public partial class SiteList
    {
        /// <summary>The internal name of the list's field of that (display or internal) name; the name itself when the
        /// list has no such field.</summary>
        public string GetFieldInternalName(string name)
        {
            RemoteListField field = GetListFields().GetByInternalNameOrTitle(name);
            return field != null ? field.GetInternalName() : name;
        }
    }

    public partial class RemoteListField
    {
        /// <summary>True when the field must hold a value (023's updater reads it as isRequired).</summary>
        public bool IsValueRequired()
        {
            return IsRequired();
        }
    }
}
