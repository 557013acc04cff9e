' The files of this part that compile in 039's project (the ListUpdaterProject group there) read its string tables.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Pelvera.XPlica.UI")>
' The list updater UI's tests drive the dialogs' controls (Friend, as the designer declares them).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ListUpdaterUI.Tests")>
' Another version's task wizard chain (022_Pelvera/chain) reads the string tables and the pages' Friend controls.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Pelvera.AllList.UI.TaskWizard")>
