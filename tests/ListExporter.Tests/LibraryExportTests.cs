using System;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Threading.Tasks;
using ExportTasks;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Core;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.Windows.Application.Usage;
using Xunit;
using ExportTarget = App.Sharepoint.Export.ExportTarget;
using SPAuthenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode;

namespace ListExporter.Tests
{
    /// <summary>
    /// The evaluation gate of 014's engine (SharePointListExporter, through EvalLimitGuard): an evaluation edition
    /// with no allowance left stops the export of a queued library before its items, and the export ends with
    /// InCompleteByEvalLimit. The library is handed to the engine as its export worker hands each queued list
    /// (ProcessQueueItemAsync); the source sheet that queues it is counted through OLE DB on Mono.
    /// </summary>
    [Collection(EngineSettings.Name)]
    public class LibraryExportTests : IClassFixture<StandInSite>, IDisposable
    {
        private readonly StandInSite site;
        private readonly string folder = Path.Combine(Path.GetTempPath(), "listexporter-lib-" + Guid.NewGuid().ToString("N"));
        private readonly NetworkCredential credentials = new NetworkCredential(StandInSite.Login, StandInSite.Password, StandInSite.Domain);

        public LibraryExportTests(StandInSite site)
        {
            this.site = site;
            Directory.CreateDirectory(folder);
        }

        [Fact]
        public async Task LibraryExport_StopsAtTheEvaluationLimit()
        {
            EvalTypeEnum edition = Product.EvalType;
            double allowed = EvalRestrictor.MaximumAllowedFilesCount;
            try
            {
                Product.EvalType = EvalTypeEnum.Eval;
                EvalRestrictor.MaximumAllowedFilesCount = 0;

                Assert.Equal(SharePointListExporter.ExportResult.InCompleteByEvalLimit, await ExportLibraryAsync());
                // Nothing of the library was written: not even its folder.
                Assert.False(Directory.Exists(Path.Combine(folder, "export")));
            }
            finally
            {
                Product.EvalType = edition;
                EvalRestrictor.MaximumAllowedFilesCount = allowed;
            }
        }

        private async Task<SharePointListExporter.ExportResult> ExportLibraryAsync()
        {
            var engine = new SharePointListExporter("", site.SiteUrl, "", credentials, SPAuthenticationMode.Windows, false, false, "", folder, null);
            var settings = new TaskSettings();
            settings.FileOptions.ExportPhysicalFile = true;
            settings.Metadata.CreateMetadataFile = true;
            SharePointListExporter.TaskSettings = settings;

            var handler = new HttpClientHandler { Credentials = credentials, PreAuthenticate = true };
            using (var context = new SPClaimsContext(new Uri(site.SiteUrl), handler))
            {
                await context.MountAsync();
                Guid libraryId;
                using (var client = new ClientContext(site.SiteUrl) { Credentials = credentials })
                {
                    List library = client.Web.Lists.GetByTitle(StandInSite.LibraryTitle);
                    client.Load(library, l => l.Id);
                    client.ExecuteQuery();
                    libraryId = library.Id;
                }
                var list = new SPListCache(context, context.Web, libraryId);
                await list.MountAsync();
                var queued = new ExportTasks.ExportContext
                {
                    list = new ExportApi.ExportOptions(list),
                    title = Path.Combine(folder, "export"),
                    definition = new ExportTarget { ItemKind = SharePointListExporter.ItemType.List, SiteUrl = site.SiteUrl }
                };
                await engine.ProcessQueueItemAsync(queued);
            }
            return engine.Result;
        }

        public void Dispose()
        {
            if (Directory.Exists(folder)) Directory.Delete(folder, true);
        }
    }
}
