' The start's tests begin behind its licence check (Startup.Run).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ListUpdaterUI.Tests")>
