// The list updater engine (ProcessManagement/TaskRunnerCore.SystemDataAndTracking) names the activity log's names PropertyNames, from its own
// namespace; they are the UpdateRunner's (Pelvera.DocKIT.AllList.Updating.PropertyNames), which the results window reads.
global using PropertyNames = Pelvera.DocKIT.AllList.Updating.PropertyNames;
