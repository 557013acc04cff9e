' The tests reach the readers behind FSFile (Friend classes of App.Documents).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("FSMetaX.Tests")>
