using System.Runtime.CompilerServices;

// 027's App2.FileSettingsTypes is 010's FileOptions under the other version's name (its nested option enums), a subclass
// of it: FileOptions' constructor is internal.
[assembly: InternalsVisibleTo("Pelvera.Dockit.UI")]
