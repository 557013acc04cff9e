// Types that 014's files name differently from the classes that hold them (project-wide aliases, C# 10).
global using RunnerEventSource = App.Core.EventPublisher;
global using FileMetadataWriter = MetadataFileWriters.ExportSession;
global using MetadataStream = ExcelExport.SpreadsheetWriter2;
global using FieldKey = ExportApi.ExportContext2;
global using ListItemInfo = ExportApi.ExportFile;
global using WebExportContext = ExportApi.ExportContext;
global using ITaskRunner = App.Core.ITaskRunner;
global using ISourceFile = ExportApi.ExportFile;
global using UrlConverter = Converters.UrlHelper;
global using UrlExtensions = Converters.UrlHelper;
global using IFileVersion = ExportApi.ExportVersion;
global using UsageTracker = Metrics.UsageCounter;
global using IStore = ExportApi.ExportFile;
global using UrlUtility = Converters.UrlHelper;
