// The remote list's field and 032's field it wraps are one field under two names: the migrator engine's partials (018
// TaskRunnerCore .32, .33, .34, .37, .38, .56) look up the list cache's field tables (keyed by this class) with 032's
// SPField and hand this class where 032's field is taken. Missing from the first commit; a conversion can only stand in
// the class itself. Two wrappers of the same 032 field are the same field (the cache's tables find it by either).
using Pelvera.SharePoint.Remoting;

namespace RemoteSiteModel
{
    public partial class RemoteListField
    {
        /// <summary>The 032 field behind the remote field.</summary>
        public static implicit operator SPField(RemoteListField field)
        {
            return field != null ? field._field : null;
        }

        /// <summary>The 032 field as the list cache holds it.</summary>
        public static implicit operator RemoteListField(SPField field)
        {
            return field != null ? new RemoteListField(field) : null;
        }

        public override bool Equals(object obj)
        {
            RemoteListField other = obj as RemoteListField;
            return other != null && ReferenceEquals(_field, other._field);
        }

        public override int GetHashCode()
        {
            return _field != null ? System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(_field) : 0;
        }
    }
}
