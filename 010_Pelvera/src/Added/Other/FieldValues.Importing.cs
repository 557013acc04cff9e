// A column's value record (the runner's FieldValues) under the names App.Importing's DocumentExporter halves give it
// as MetadataValue (csproj alias), with the two values they record besides it: whether the column must hold a value
// and the user id a user column resolved to. Missing from the first commit.
namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class FieldValues
    {
        public string DisplayName { get => FieldName; set => FieldName = value; }
        public string InternalName { get => FieldInternalName; set => FieldInternalName = value; }
        public string WarningMessage { get => PartialError; set => PartialError = value; }
        public bool IsRequired { get; set; }
        public string UserId { get; set; } = string.Empty;
    }
}
