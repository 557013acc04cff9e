' The window's controls are Friend (designer style); its tests reach them.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("MainWindows.Tests")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Programs.Tests")>
