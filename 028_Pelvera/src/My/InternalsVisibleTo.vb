' App.StringTable (Friend) is read by the program (FSMetaX) as well; the tests read it too.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("FSMetaX")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("FSMetaX.Tests")>
