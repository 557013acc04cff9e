' The list updater's start (starts/ListUpdater, Startup.Migrator.vb "activity") hands a run to the task activity viewer
' as its Friend history record, TaskValidationActivityController.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ListUpdater")>
