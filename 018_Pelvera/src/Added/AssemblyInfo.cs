// Assembly attributes of the migrator engine: its tests reach the engine's internal string tables.
using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("Migrator.Tests")]
[assembly: InternalsVisibleTo("Programs.Tests")]
// The migrator UI (part 039) reads version labels with the engine's VersionHelper.
[assembly: InternalsVisibleTo("Pelvera.XPlica.UI")]
