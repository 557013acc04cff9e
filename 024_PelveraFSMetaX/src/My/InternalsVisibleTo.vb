' The tests drive MainForm's controls (Friend) as a user would.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("FSMetaX.Tests")>
