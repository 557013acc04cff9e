// Task model and option types the list updater engine (ProcessManagement/TaskRunnerCore*.cs, ListDetailsCache.cs) names
// without a namespace that holds them: 023's task model, 021's action types, 018's business data resolver, 020's
// permission mapping entries and formula lexer.
global using MappingOptions = Pelvera.DocKIT.AllList.Updating.Model.MappingOptions;
global using MetadataOptions = Pelvera.DocKIT.AllList.Updating.Model.MetadataOptions;
global using FolderMetadata = Pelvera.DocKIT.AllList.Updating.Model.FolderMetadata;
global using FileMetadata = Pelvera.DocKIT.AllList.Updating.Model.FileMetadata;
global using MetadataSubRules = Pelvera.DocKIT.AllList.Updating.Model.MetadataSubRules;
global using BaseActionType = Pelvera.DocKIT.AllList.BaseActionType;
global using BDCFieldsResolver = Pelvera.XPlica.Exporting.BdcResolveManagement.BDCFieldsResolver;
global using ResolveResult = Pelvera.XPlica.Exporting.BdcResolveManagement.ResolveResult;
global using ResolveStatus = Pelvera.XPlica.Exporting.BdcResolveManagement.ResolveStatus;
global using MappingUsers = Pelvera.DocKIT.Controls.MappingUsers;
global using MappingDomains = Pelvera.DocKIT.Controls.MappingDomains;
global using TextTokenizer = ActivityViews.FormulaLexer;
global using TextToken = ActivityViews.TextToken;
