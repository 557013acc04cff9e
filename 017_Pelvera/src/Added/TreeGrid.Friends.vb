' The tree grid's Friend members (TreeGridRow.ParentRow) are read by the launcher window (008).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Pelvera.App.Launcher")>
