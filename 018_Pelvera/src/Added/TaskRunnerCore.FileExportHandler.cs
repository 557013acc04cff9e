// The export handler of a document library's files (TaskRunnerCore.cs creates it for document libraries, .ExportFolder's
// EnumerateFiles queues it through GenericRequestHandler<FileExportHandler>). Missing from the first commit: its
// siblings FolderExportHandler and ItemExportHandler (.ExportControllers) stand, this one does not. Written after ItemExportHandler:
// each result that is not a folder (folders go to FolderExportHandler) becomes the source list's item - from the item
// XML on premises, from the item's values online - and is exported as a document through the runner's ExportFile (the
// file counterpart of ExportListItem: its versions, then the current file).
#if MAIN_TASKRUNNERCORE
using System;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        public class FileExportHandler : IListItemExport
        {
            private TaskRunnerCore _runnerCore;
            private IXPlicaList _sourceList;
            private SPFolder _destinationFolder;
            private bool _doesListCreatedByXPlica;
            private int _itemIndex;

            public void Prepare(TaskRunnerCore runnerCore, IXPlicaList sourceList, SPFolder destinationFolder, bool doesListCreatedbyXPlica)
            {
                _runnerCore = runnerCore;
                _sourceList = sourceList;
                _destinationFolder = destinationFolder;
                _doesListCreatedByXPlica = doesListCreatedbyXPlica;
            }

            /// <summary>A discussion post's id belongs to items only: the file handler is prepared as without it.</summary>
            public void Prepare(TaskRunnerCore runnerCore, IXPlicaList sourceList, SPFolder destinationFolder, bool doesListCreatedbyXPlica, string postId)
            {
                Prepare(runnerCore, sourceList, destinationFolder, doesListCreatedbyXPlica);
            }

            /// <summary>The task's export query (the item rules' CAML), as the folder handler hands it on.</summary>
            public string GetQueryString()
            {
                return _runnerCore == null || _runnerCore._exportQuery == null ? string.Empty : _runnerCore._exportQuery;
            }

            public ListItemExportHandlerType ExportHandlerType
            {
                get { return ListItemExportHandlerType.File; }
            }

            public void Export(ItemResult itemResult)
            {
                if (itemResult.HasAttachment)
                {
                    // A folder result: the folder handler exports it.
                    return;
                }
                SPListItem dataItem = null;
                try
                {
                    if (_itemIndex == 0)
                    {
                        _runnerCore.ProcessIndex = 0;
                        _runnerCore.ProcessIndexMax = itemResult.TotalItemsCount;
                        _runnerCore.ProcessIndex = _itemIndex++;
                    }
                    if (!_runnerCore.CanProceed)
                    {
                        _runnerCore._sourceWeb.RequestManager.FlushRequest(RequestType.BulkFileDownload);
                        return;
                    }
                    if (_sourceList.OwnerSiteSettings.XPV.VersionFamily < SPVersionFamily.SPOnline2013)
                    {
                        dataItem = _sourceList.CreateNewListItem(itemResult.XmlNode);
                    }
                    else
                    {
                        dataItem = _sourceList.CreateNewListItem(itemResult.ItemID, itemResult.ContentBytes, itemResult.AttachmentList, itemResult.DataTable, Int32.Parse(itemResult.ItemID, System.Globalization.CultureInfo.InvariantCulture));
                    }
                    if (dataItem != null)
                    {
                        _runnerCore.ExportFile(dataItem, _destinationFolder, 1, _doesListCreatedByXPlica);
                    }
                }
                catch (Exception ex)
                {
                    _runnerCore._actionResult = ActionResults.ListItemCreationFailed;
                    _runnerCore._actionStatus = ex.Message;
                    _runnerCore._actionRemarks = ex.Message;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.ERROR, "FileExportHandler.Export", ex.Message);
                    _runnerCore.TrackImportProcess();
                }
                finally
                {
                    if (dataItem != null)
                    {
                        dataItem.Dispose();
                    }
                }
            }
        }
    }
}
#endif
