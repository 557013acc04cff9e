using System.Runtime.CompilerServices;

// 022's update settings page (UpdateViews/TaskSettingsView) queues and commits a new credential profile through
// ProfileManagerBase's internal LazyAddProfile/CommitLazyAdd/LazyUserName/UpdateProfile.
[assembly: InternalsVisibleTo("Pelvera.AllList.UI")]
