// 032's field and RemoteObjectModel's list field under the names TaskRunnerCore.SpecificValues and .PersistMetadata read them by. Missing from
// the first commit.
using Pelvera.SharePoint.Remoting;
using ListField = RemoteSiteModel.RemoteListField;

namespace Pelvera.XPlica.Exporting
{
    /// <summary>A field's type as .SpecificValues reads it (Id, Name).</summary>
    internal sealed class FieldTypeDescriptor
    {
        public FieldTypeDescriptor(int id, string name)
        {
            Id = id;
            Name = name;
        }

        public int Id { get; }
        public string Name { get; }
    }

    internal static class FieldNameMembers
    {
        extension(SPField spField)
        {
            /// <summary>The column an unresolved taxonomy field is mapped to: its internal name, the key of the file's
            /// ObjectNames (.PersistMetadata).</summary>
            public string ColumnMapping => spField.InternalName;
        }

        extension(ListField listField)
        {
            /// <summary>The field's type. No file of any version says which numeric type id a field carries (.SpecificValues
            /// compares it with 544 before rebuilding a business data value), so the id is 0: not known, and that
            /// repair is not run; the name is the field's type name.</summary>
            public FieldTypeDescriptor TypeDescriptor => new FieldTypeDescriptor(0, listField.Type);
        }
    }
}
