// Namespaces that the list updater engine's files (ProcessManagement/TaskRunnerCore*.cs, TaskRunner.Core.cs,
// TaskRunner.Sharepoint.Core.cs, ListDetailsCache.cs) import on their using lines and that no built file of 023 or its
// references holds (as 018's Added/Namespaces.cs does for its engine). Using lines mended instead:
// - Pelvera.SharePoint.Remoting.Field, .Field.TypeInfo and .List (TaskRunnerCore.RunTask): Field and List are types of the
//   object model, so those three lines are dropped;
// - Pelvera.Dockit.AllList.Updating.Lookup and .Lookup.LookupBatchClient (TaskRunnerCore.ProcessFoldersAndItems): a namespace Lookup there
//   would hide the type Lookup that .CamlCriteriaAndItemInfo names by its alias, so those two lines are dropped;
// - Pelvera.Dockit.AllList.Updating.Schema and its *TableAdapters (TaskRunnerCore.cs, .SystemDataAndTracking): pointed at 023's built
//   Pelvera.DocKIT.AllList.Updating.Schema, whose TableAdapters namespaces stand at the end here;
// - Pelvera.Windows.Application.Logging.ErrorLog (ListDetailsCache, TaskRunnerCore.MetadataRuleChecks/.Start/.Formulas/.ItemFunctionValuesAndDates): a type of 017 that
//   those files read as ErrorLog.X, so the line is an alias of it;
// - added aliases: RunTaskResult (.RunTask, 021's Pelvera.DocKIT.AllList.RunTaskResult) and TaskRunnerStatusUpdateEventSource
//   (.Start, .SystemDataAndTracking, 020's Pelvera.DocKIT one). The alias "using c = System;" of .ItemFunctionValuesAndDates stays: the project file references 012,
//   whose global namespace c it conflicts with, under an alias.
namespace Pelvera.Common.Task { }
namespace Pelvera.DMS.AllList.Updating.Parsing { }
namespace Pelvera.DMS.AllList.Updating.ProcessManagement { }
namespace Pelvera.DMS.Controls.AdvancedOptions { }
namespace Pelvera.DMS.DocumentTransfer { }
namespace Pelvera.DMS.ExcelManagement { }
namespace Pelvera.DMS.Exporting { }
namespace Pelvera.DMS.Exporting.APISchema { }
namespace Pelvera.DMS.Exporting.ClientObjects { }
namespace Pelvera.DMS.Exporting.Mapping { }
namespace Pelvera.DMS.MetadataMapping { }
namespace Pelvera.DMS.TaskSchedule { }
namespace Pelvera.Dockit.AllList.Common.Export { }
namespace Pelvera.Dockit.AllList.Exporting.ExportManagement { }
namespace Pelvera.Dockit.AllList.Updating.BdcResolveManagement { }
namespace Pelvera.Dockit.AllList.Updating.ClientControlCore { }
namespace Pelvera.Dockit.AllList.Updating.Controls { }
namespace Pelvera.Dockit.AllList.Updating.ControlsPlus { }
namespace Pelvera.Dockit.AllList.Updating.FormManagement { }
namespace Pelvera.Dockit.AllList.Updating.Forms { }
namespace Pelvera.Dockit.AllList.Updating.Instrumentation { }
namespace Pelvera.Dockit.AllList.Updating.Instrumentation.DataAccess { }
namespace Pelvera.Dockit.AllList.Updating.ItemManagement { }
namespace Pelvera.Dockit.AllList.Updating.PersistentObject { }
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement.Outlook { }
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement.RemoteManagement { }
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement.SecuredRemoteManagement { }
namespace Pelvera.Dockit.AllList.Updating.Properties { }
namespace Pelvera.Dockit.AllList.Updating.RemoteManagement { }
namespace Pelvera.Dockit.AllList.Updating.SPClientManagement { }
namespace Pelvera.Dockit.AllList.Updating.ServiceManagement { }
namespace Pelvera.Dockit.AllList.Updating.TaskReport { }
namespace Pelvera.Dockit.AllList.Updating.Tasks { }
namespace Pelvera.Dockit.AllList.Updating.Tasks.Schema { }
namespace Pelvera.Dockit.AllList.Updating.Utils { }
namespace Pelvera.Dockit.AllList.Updating.Web.Model { }
namespace Pelvera.Dockit.AllList.Updating.Web.Resources { }
namespace Pelvera.Dockit.Dmt.AllList.Updating.Model { }
namespace Pelvera.Dockit.Update.Application { }
namespace Pelvera.Error { }
namespace Pelvera.Security.Cryptography { }
namespace Pelvera.SharePoint.Helper { }
namespace Pelvera.SharePoint.Remoting.ContentManagement { }
namespace Pelvera.SharePoint.Remoting.ContentTypeOperations { }
namespace Pelvera.SharePoint.Remoting.DataManagement { }
namespace Pelvera.SharePoint.Remoting.FieldOperations { }
namespace Pelvera.SharePoint.Remoting.FileOperations { }
namespace Pelvera.SharePoint.Remoting.FolderOperations { }
namespace Pelvera.SharePoint.Remoting.GroupManagement { }
namespace Pelvera.SharePoint.Remoting.ListManagement.Model { }
namespace Pelvera.SharePoint.Remoting.ListOperations { }
namespace Pelvera.SharePoint.Remoting.Model { }
namespace Pelvera.SharePoint.Remoting.ObjectModel { }
namespace Pelvera.SharePoint.Remoting.QueryManagement { }
namespace Pelvera.SharePoint.Remoting.ServiceManagement.ListService { }
namespace Pelvera.SharePoint.Remoting.ServiceManagement.PeopleService { }
namespace Pelvera.SharePoint.Remoting.ServiceManagement.UserGroupService { }
namespace Pelvera.SharePoint.Remoting.ServiceManagement.WebService { }
namespace Pelvera.SharePoint.Remoting.SiteOperations { }
namespace Pelvera.SharePoint.Remoting.UserOperations { }
namespace Pelvera.SharePoint.Remoting.VersionOperations { }
namespace Pelvera.SharePoint.Remoting.ViewOperations { }
namespace Pelvera.Update.Model { }
namespace Pelvera.Utility { }
namespace Pelvera.Web.ActiveControls { }
namespace Pelvera.Windows.Application.Controls { }
namespace Pelvera.Windows.Application.Diagnostics { }
namespace Pelvera.Windows.Application.Forms { }
namespace Pelvera.Windows.Application.Logging.ActivityLog { }
namespace Pelvera.Windows.Application.Serialization.Exceptions { }
namespace Pelvera.Windows.Application.UIManagement { }
namespace Pelvera.XPlica.Exporting.Configuration.Mapping { }
namespace Pelvera.XPlica.Exporting.Connection { }
namespace Pelvera.XPlica.Exporting.Exceptions { }
namespace Pelvera.XPlica.Exporting.XPlica { }
namespace Pelvera.XPlica.Exporting.XPlicaAlert12 { }
namespace Pelvera.XPlica.Exporting.XPlicaUser12 { }
namespace Pelvera.XPlica.Exporting.XPlicaWeb12 { }
namespace Pelvera.DocKIT.AllList.Updating.Schema.APISchemaTableAdapters { }
namespace Pelvera.DocKIT.AllList.Updating.Schema.ExportProcessResultTableAdapters { }
namespace Pelvera.DocKIT.AllList.Updating.Schema.ExternalContentTypeTableAdapters { }
namespace Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettingsTableAdapters { }
