// Types that 014's files name differently from the classes that hold them (project-wide aliases, C# 10).
global using RunnerEventSource = App.Core.EventPublisher;
global using FileMetadataWriter = iGdx4.ExportSession;
global using MetadataStream = ExcelExport.SpreadsheetWriter2;
global using FieldKey = ExportApi.ExportContext2;
global using ListItemInfo = ExportApi.ExportFile;
global using WebExportContext = ExportApi.ExportContext;
