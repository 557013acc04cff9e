' The program tests call the runner's Friend members (Startup's run state and history writer).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Programs.Tests")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ListUpdaterUI.Tests")>
