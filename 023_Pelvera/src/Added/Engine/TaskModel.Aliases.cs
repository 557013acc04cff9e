// The task model's names as the list updater's engine (ProcessManagement/TaskRunnerCore*.cs, ListDetailsCache.cs) reads them,
// joined to the built classes: 023's task model (Pelvera.DocKIT.AllList.Updating.Model, the engine's files import it as
// Pelvera.Dockit…), 023's TaskBase and 018's content type source and business data cache.
global using TaskSettings = Pelvera.DocKIT.AllList.Updating.Model.TaskSettings;
global using ItemActionOptions = Pelvera.DocKIT.AllList.Updating.Model.ItemActionOptions;
global using UpdateRules = Pelvera.DocKIT.AllList.Updating.Model.UpdateRules;
global using DeleteRules = Pelvera.DocKIT.AllList.Updating.Model.DeleteRules;
global using UpdateResult = Pelvera.DocKIT.AllList.Updating.UpdateResult;
global using FolderDeleteOption = Pelvera.DocKIT.AllList.Updating.FolderDeleteOption;
global using TaskBase = Pelvera.DocKIT.AllList.TaskBase;
global using ContentTypeSource = Pelvera.XPlica.Exporting.ProcessManagement.ContentTypeSource;
global using LobIDCache = Pelvera.XPlica.Exporting.ProcessManagement.LobIDCache;
