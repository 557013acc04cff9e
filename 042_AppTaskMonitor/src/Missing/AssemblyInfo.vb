' The program tests call the task monitor's Friend members (AppBootstrap's run state and history writer).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Programs.Tests")>
