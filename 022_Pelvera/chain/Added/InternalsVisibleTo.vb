' The list updater's start opens the chain's host for its task types (TaskWizard.ListTaskTypeConstants); the list updater
' UI's tests drive the wizard forms' controls (Friend, as the designer declares them).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ListUpdater")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ListUpdaterUI.Tests")>
