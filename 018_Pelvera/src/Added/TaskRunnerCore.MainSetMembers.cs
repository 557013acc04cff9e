// TaskRunnerCore members the main version's partials call and no file of the first commit holds (missing from it),
// census set only (they use the main set's fields and methods). See each member for its callers.
#if MAIN_TASKRUNNERCORE
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        /// <summary>
        /// .ExportFolder writes a discussion board folder's parent again after its dates are set, "forced" so the write carries
        /// them. The main form (.PersistSystemData) writes the folder's system data whenever it runs (it skips nothing a flag could
        /// force), so both forms are one.
        /// </summary>
        private bool PersistSystemData(XPlicaFolder targetFolder, bool force)
        {
            return PersistSystemData(targetFolder);
        }

        /// <summary>
        /// Before a file is imported (.WriteFile, .ImportFile, .ImportFolderItem): the file's import is prepared as its list item's is (.ListViews's
        /// PrepareListItemImport: action fields, existing version, metadata, rule and metadata errors). A file with no item
        /// yet (a new file) only starts its action record.
        /// </summary>
        private bool PrepareFileImport(SPFile file, string absoluteSourceFilePath, double innerProcessIndex)
        {
            SPListItem item = file != null ? file.AssociatedItem : null;
            if (item == null)
            {
                _actionTime = DateTime.Now;
                InitializeFileImport();
                return file != null;
            }
            return PrepareListItemImport(item, absoluteSourceFilePath, innerProcessIndex);
        }

        /// <summary>
        /// The step before a file's content is written (.WriteFile, .ImportFile, .ImportFolderItem): as a list item's (.FolderImport's BeginListItemImport: the
        /// existing one is replaced under the overwrite option). A file with no item yet has nothing to replace.
        /// </summary>
        private bool BeginFileImport(SPFile file, double innerProcessIndex)
        {
            SPListItem item = file != null ? file.AssociatedItem : null;
            return item == null ? file != null : BeginListItemImport(item, innerProcessIndex);
        }

        /// <summary>
        /// Copies the source web's quick launch onto the destination web (.ExportWeb, .ExportProcess; after its lists exist, so the links
        /// find them): the nodes kept for the destination web (_quickLaunchNodes, by its URL or path), else the source
        /// web's, are added through the destination's client context where no node of that title stands yet, with their
        /// child nodes, in their order.
        /// </summary>
        private void SetQuickLaunchNavigation(HttpRequestManager requestManager, SPWeb sourceWeb, SPWeb destinationWeb)
        {
            if (requestManager == null || sourceWeb == null || destinationWeb == null)
            {
                return;
            }
            try
            {
                List<NavigationNodes> nodes = null;
                if (_quickLaunchNodes != null)
                {
                    foreach (string key in new[] { destinationWeb.WebUrl, destinationWeb.Path })
                    {
                        if (nodes == null && key != null && _quickLaunchNodes.Contains(key))
                        {
                            nodes = _quickLaunchNodes[key] as List<NavigationNodes>;
                        }
                    }
                }
                if (nodes == null)
                {
                    nodes = sourceWeb.QuickLaunchNodes;
                }
                if (nodes == null || nodes.Count == 0)
                {
                    return;
                }
                Csom.ClientContext context = requestManager.CreateClientContext(destinationWeb.Url);
                AddNavigationNodes(context, context.Web.Navigation.QuickLaunch, nodes);
                context.ExecuteQuery();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.ERROR, "SetQuickLaunchNavigation", ex.Message, destinationWeb.Url);
            }
        }

        private static void AddNavigationNodes(Csom.ClientContext context, Csom.NavigationNodeCollection target, List<NavigationNodes> nodes)
        {
            context.Load(target);
            context.ExecuteQuery();
            List<Csom.NavigationNode> existing = target.ToList();
            foreach (NavigationNodes node in nodes.OrderBy(n => n.Order))
            {
                Csom.NavigationNode targetNode = existing.FirstOrDefault(n => string.Equals(n.Title, node.Title, StringComparison.InvariantCultureIgnoreCase));
                if (targetNode == null)
                {
                    targetNode = target.Add(new Csom.NavigationNodeCreationInformation { Title = node.Title, Url = node.Url, AsLastNode = true });
                    context.ExecuteQuery();
                }
                if (node.ChildNodes != null && node.ChildNodes.Count > 0)
                {
                    AddNavigationNodes(context, targetNode.Children, node.ChildNodes);
                }
            }
        }

        /// <summary>
        /// Exports a web that stands as an area (.ExportProcess: a source web whose skeleton has an ID): the area's web as .ExportProcess's other
        /// branch exports a web (rule check, then ExportWeb), then each of its sub-areas as .MigrateWeb's MigrateArea does.
        /// </summary>
        private void ExportArea(Area sourceArea, Area destinationArea, bool isWebCreated)
        {
            SPWeb sourceWeb = sourceArea.ParentWeb;
            SPWeb destinationWeb = destinationArea.ParentWeb;
            if (sourceWeb == null || destinationWeb == null || !PrepareWebExport(sourceWeb))
            {
                return;
            }
            ExportWeb(sourceWeb, destinationWeb, isWebCreated);
            if (sourceArea.Areas != null)
            {
                foreach (Area subArea in sourceArea.Areas)
                {
                    MigrateArea(subArea, sourceWeb, destinationWeb, isWebCreated);
                }
            }
        }
        /// <summary>
        /// A list folder that has a parent (.ExportFolder, lists other than libraries) is exported as its folder item: the folder is
        /// made at the destination by CreateFolder (.FolderImport), which hands back the destination folder and takes over the
        /// folder's values. The parent path is where the source folder stands; CreateFolder reads it from the folder.
        /// </summary>
        private bool ExportFolderItem(SPFolder sourceFolder, SPFolder parentPath, SPFolder destinationFolder, bool doesRequireFolderCreation, double innerProcessIndex, out SPFolder destinationSPFolder)
        {
            bool isCreatedByXPlica;
            return CreateFolder(sourceFolder, destinationFolder, doesRequireFolderCreation, _isListCreatedByXPlica, out destinationSPFolder, out isCreatedByXPlica);
        }
    }
}
#endif
