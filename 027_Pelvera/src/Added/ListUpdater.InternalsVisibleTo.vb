' The list updater's start (starts/ListUpdater, Startup.Results.vb) opens 022's results window for one run, which it
' hands in as this part's Friend ActivityExport.ActivityLogItem (the activity log entry, AppEnvironmentHost.IActivityLogController).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ListUpdater")>
