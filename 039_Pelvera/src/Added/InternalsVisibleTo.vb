' The migrator UI's tests find the screens' controls by the names the designers give them (Friend string tables).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("MigratorUI.Tests")>
