using System;
using System.IO;
using System.Net;
using System.Reflection;
using ListExport;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Usage;
using Xunit;

namespace ListExporter.Tests
{
    /// <summary>
    /// The engine ListExporter (its ExportJobBase half) exporting a library of the stand-in site. Nothing in the
    /// program starts the engine yet, so the tests set up what RunTask and the request steps leave it with (the
    /// task's settings and the list being exported) and start at its export steps.
    /// </summary>
    public class ListExporterEngineTests : IDisposable
    {
        private readonly StandInSite site = new StandInSite();
        private readonly string output = Path.Combine(Path.GetTempPath(), "listexporter-engine-" + Guid.NewGuid().ToString("N"));
        private readonly string work = Path.Combine(Path.GetTempPath(), "listexporter-work-" + Guid.NewGuid().ToString("N"));
        private readonly string tasksRoot = Pelvera.SPListX.TaskBase.TasksRoot;

        public ListExporterEngineTests()
        {
            // The engine keeps its run tables beside the saved tasks.
            Pelvera.SPListX.TaskBase.TasksRoot = Path.Combine(work, "Tasks");
        }

        private ListExport.ListExporter CreateExporter(TaskSettings settings, SPList list, string siteUrl = null)
        {
            var credentials = new NetworkCredential(StandInSite.Login, StandInSite.Password, StandInSite.Domain);
            siteUrl = siteUrl ?? site.SiteUrl;
            var exporter = new ListExport.ListExporter(siteUrl, siteUrl, list.ID.ToString(), credentials, SPAuthenticationMode.Windows, false, false, "");
            Set(exporter, "_taskoptions", settings);
            Set(exporter, "currentList", new RemoteSiteModel.ExportContext(list));
            // The host's progress window listens to the engine's events.
            var events = (App.Core.EventPublisher)typeof(ListExport.ListExporter).GetField("TaskRunnerEventSource", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(exporter);
            events.MessageReceived += (sender, e) => { };
            events.FlagChanged += (sender, value) => { };
            events.LoadedChanged += (sender, value) => { };
            events.PairReceived += (sender, e) => { };
            return exporter;
        }

        [Fact]
        public void EvaluationLimit_StopsTheExportOfAnObject()
        {
            SPList library = OpenLibrary();
            var settings = new TaskSettings();
            settings.FileOptions.ExportPhysicalFile = true;
            Directory.CreateDirectory(output);
            ListExport.ListExporter exporter = CreateExporter(settings, library);
            Set(exporter, "taskMode", ListExport.StringTable.ReadStringAt2820Len8());
            Set(exporter, "ObjectUrl", library.Root.AbsoluteUrl + "/readme.txt");
            Set(exporter, "hh", output);
            exporter.PrepareOutputFolders();
            Set(exporter, "isReady", true);
            EvalTypeEnum edition = Product.EvalType;
            double allowed = EvalRestrictor.MaximumAllowedFilesCount;
            try
            {
                Product.EvalType = EvalTypeEnum.Eval;
                EvalRestrictor.MaximumAllowedFilesCount = 0;

                ListExport.ListExporter.ProcessState state = exporter.ExportRemoteObject("");

                Assert.Equal(ListExport.ListExporter.ProcessState.Break, state);
                Assert.Equal(ExportResult.InCompleteByEvalLimit, Get(exporter, "fe"));
            }
            finally
            {
                Product.EvalType = edition;
                EvalRestrictor.MaximumAllowedFilesCount = allowed;
            }
        }

        [Fact]
        public void EvaluationLimit_InASubSite_StopsItsSiblingSites()
        {
            // A site without lists whose two sub-sites, each with a library, are walked in turn.
            string parentUrl = site.SiteUrl + "/parent";
            string owner = StandInSite.Domain + "\\" + StandInSite.Login;
            Microsoft.SharePoint.Client.StandIn.SiteStore.EnsureWeb(parentUrl, "Parent", owner);
            foreach (string name in new[] { "a", "b" })
            {
                Microsoft.SharePoint.Client.StandIn.SiteStore.EnsureWeb(parentUrl + "/" + name, name, owner);
                using (var context = new Microsoft.SharePoint.Client.ClientContext(parentUrl + "/" + name))
                {
                    context.Credentials = new NetworkCredential(StandInSite.Login, StandInSite.Password, StandInSite.Domain);
                    context.Web.Lists.Add(new Microsoft.SharePoint.Client.ListCreationInformation { Title = "Reports", TemplateType = 101 });
                    context.ExecuteQuery();
                }
            }
            string fileUrl = string.Empty;
            SPWeb parent = site.CreateManager().Connect(parentUrl, ref fileUrl, null);
            var settings = new TaskSettings();
            settings.FileOptions.ExportPhysicalFile = true;
            settings.FolderOptions.CreateRootFolder = true;
            Directory.CreateDirectory(output);
            ListExport.ListExporter exporter = CreateExporter(settings, OpenLibrary());
            Set(exporter, "taskMode", ListExport.StringTable.ReadStringAt2820Len8());
            exporter.PrepareOutputFolders();
            Set(exporter, "isReady", true);
            EvalTypeEnum edition = Product.EvalType;
            double allowed = EvalRestrictor.MaximumAllowedFilesCount;
            try
            {
                Product.EvalType = EvalTypeEnum.Eval;
                EvalRestrictor.MaximumAllowedFilesCount = 0;

                typeof(ListExport.ListExporter).GetMethod("ExportListNode", BindingFlags.Instance | BindingFlags.NonPublic)
                    .Invoke(exporter, new object[] { new RemoteSiteModel.ListNode(parent), output, "", "", "" });
            }
            finally
            {
                Product.EvalType = edition;
                EvalRestrictor.MaximumAllowedFilesCount = allowed;
            }

            // Each walked site gets its folder, named after its url; the walk ends with the first sub-site, whose
            // library reached the limit.
            Assert.Equal(ExportResult.InCompleteByEvalLimit, Get(exporter, "fe"));
            string[] folders = Directory.GetDirectories(output, "*", SearchOption.AllDirectories);
            Assert.Single(folders, folder => folder.EndsWith("_parent_a") || folder.EndsWith("_parent_b"));
        }

        [Fact]
        public void LibraryMetadata_IsWrittenToAnXmlFile()
        {
            SPList library = OpenLibrary();
            var settings = new TaskSettings();
            settings.Metadata.CreateMetadataFile = true;
            settings.Metadata.MetadataFileFormat = MetadataOptions.MetadataFileType.XML;
            settings.Metadata.MetadataFileExportPath = output;
            Directory.CreateDirectory(output);
            ListExport.ListExporter exporter = CreateExporter(settings, library);
            // InitializeExport's own steps after it has counted the task's items (the items sheet is read through
            // OLE DB, which Mono lacks): the run's tables and the column formats.
            exporter.PrepareOutputFolders();
            exporter.EnsureTemplateLoaded();

            typeof(ListExport.ListExporter).GetMethod("ExportMetadata", BindingFlags.Instance | BindingFlags.NonPublic, null, new[] { typeof(RemoteSiteModel.ExportContext), typeof(Guid), typeof(string) }, null)
                .Invoke(exporter, new object[] { new RemoteSiteModel.ExportContext(library), Guid.Empty, "" });
            // The run's closing step closes the metadata file.
            exporter.CloseExport();

            string metadataFile = Assert.Single(Directory.GetFiles(output));
            var document = new System.Xml.XmlDocument();
            document.Load(metadataFile);
            Assert.Equal(System.Xml.XmlConvert.EncodeName(StandInSite.LibraryTitle), document.DocumentElement.Name);
        }

        [Fact]
        public void LibraryDocument_VersionRowIsWrittenToTheCsvMetadataFile()
        {
            string[] lines = ExportDocumentToCsv(site.SiteUrl);
            string separator = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator;
            string[] header = lines[0].Split(new[] { separator }, StringSplitOptions.None);
            Assert.Contains("Title", header);
            Assert.Contains("Modified", header);
            // The earlier version's row (the current version's label is read under a hidden key): the document's
            // url in the first column, one cell per header.
            string[] row = lines[1].Split(new[] { separator }, StringSplitOptions.None);
            Assert.Equal("/sites/test/" + StandInSite.LibraryTitle + "/readme.txt", row[0]);
            Assert.Equal(header.Length, row.Length);
        }

        [Fact]
        public void LibraryDocument_OnA2007Site_CsvRowCarriesTheDocumentUrlAsOn2010()
        {
            // The same store served as SharePoint 2007: the library's files come as rows of the web services' form.
            int port = StandInSite.FreePort();
            using (var server = new SharePointServer.StandInServer(new SharePointServer.ServerOptions { Port = port, Root = site.Root, Version = "12.0.0.6421" }))
            {
                server.Start();
                string[] lines = ExportDocumentToCsv("http://127.0.0.1:" + port + "/sites/test");
                string separator = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator;
                Assert.StartsWith("/sites/test/" + StandInSite.LibraryTitle + "/readme.txt" + separator, lines[1]);
            }
        }

        [Fact]
        public void ListDateRangeRule_KeepsTheWordThatJoinsItToTheRuleBefore()
        {
            // A list condition of two rules; the second, on a relative date range, starts with the word that joins it
            // to the first, and is rewritten to the range's dates when the run loads its rules.
            string modified = ListExport.StringTable.о() + "Modified" + ListExport.StringTable.ReadStringAt114Len2();
            string title = ListExport.StringTable.о() + "Title" + ListExport.StringTable.ReadStringAt114Len2() + " = 'Report'";
            var dated = new ExportRules("Modified" + ListExport.StringTable.о() + ListExport.StringTable.ReadStringAt42700Len18() + ".",
                " And " + modified + ListExport.StringTable.ReadStringAt118Len14());
            var settings = new TaskSettings();
            settings.ListRuleSettings.ApplyExportCondition = true;
            settings.MetadataRules.Add(new ExportRules(title, title));
            settings.MetadataRules.Add(dated);
            ListExport.ListExporter exporter = CreateExporter(settings, OpenLibrary());

            typeof(ListExport.ListExporter).GetMethod("LoadRuleTables", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(exporter, null);

            Assert.DoesNotContain(ListExport.StringTable.ReadStringAt118Len14(), dated.InternalRule);
            Assert.StartsWith(" And " + ListExport.StringTable.о() + "Modified", dated.InternalRule);
        }

        /// <summary>ExportItem over the library's document with a CSV metadata file; the file's lines.</summary>
        private string[] ExportDocumentToCsv(string siteUrl)
        {
            SPList library = OpenLibrary(siteUrl);
            SPFile document = null;
            foreach (SPFile file in library.Root.Files) document = file;
            var settings = new TaskSettings();
            settings.FileOptions.ExportPhysicalFile = false;
            settings.FileOptions.VersionType = Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.AllVersions;
            settings.FileOptions.VersionFolderName = "versions";
            settings.Metadata.CreateMetadataFile = true;
            settings.Metadata.MetadataFileFormat = MetadataOptions.MetadataFileType.CSV;
            settings.Metadata.MetadataFileExportPath = output;
            Directory.CreateDirectory(output);
            ListExport.ListExporter exporter = CreateExporter(settings, library, siteUrl);
            exporter.PrepareOutputFolders();
            exporter.EnsureTemplateLoaded();
            Set(exporter, "isReady", true);

            // The first item row opens the metadata file (ExportMetadata) and writes its header.
            exporter.ExportItem(output, document.Name, 1, new RemoteSiteModel.DocumentRecord(document), Guid.Empty, "");
            exporter.CloseExport();
            return File.ReadAllLines(Assert.Single(Directory.GetFiles(output, "*.csv")));
        }

        [Fact]
        public void LibraryDocument_EarlierVersionIsWrittenToTheVersionFolder()
        {
            SPList library = OpenLibrary();
            SPFile document = null;
            foreach (SPFile file in library.Root.Files) document = file;
            var settings = new TaskSettings();
            settings.FileOptions.ExportPhysicalFile = true;
            settings.FileOptions.VersionType = Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.AllVersions;
            settings.FileOptions.VersionFolderName = "versions";
            settings.Metadata.CreateMetadataFile = false;
            Directory.CreateDirectory(output);
            ListExport.ListExporter exporter = CreateExporter(settings, library);
            exporter.PrepareOutputFolders();
            Set(exporter, "isReady", true);

            var record = new RemoteSiteModel.DocumentRecord(document);
            RemoteSiteModel.ExportFileVersion version = Assert.Single(record.GetVersions());
            object versionLabel = version.GetFieldValues()["_UIVersionString"];

            // The list walk hands each document of the library to ExportItem (which disposes it).
            exporter.ExportItem(output, document.Name, 1, record, Guid.Empty, "");

            // Version 1.0 (the first upload) comes from the file's version history (032's SPFileVersionCollection).
            Assert.Equal("first draft", File.ReadAllText(Path.Combine(output, "versions", "readme.txt")));
            // The version's metadata row takes the field values of that version, rebuilt from the field history.
            Assert.Equal("1.0", versionLabel);
        }

        /// <summary>The seeded library as 032's object model reads it (through a manager past its parity check).</summary>
        private SPList OpenLibrary(string siteUrl = null)
        {
            string fileUrl = string.Empty;
            SPWeb web = site.CreateManager().Connect(siteUrl ?? site.SiteUrl, ref fileUrl, null);
            foreach (SPList list in web.Lists)
            {
                if (list.Title == StandInSite.LibraryTitle) return list;
            }
            return null;
        }

        private static object Get(object target, string name)
        {
            return typeof(ListExport.ListExporter).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(target);
        }

        private static void Set(object target, string name, object value)
        {
            FieldInfo field = typeof(ListExport.ListExporter).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic);
            if (field != null) { field.SetValue(target, value); return; }
            typeof(ListExport.ListExporter).GetProperty(name, BindingFlags.Instance | BindingFlags.NonPublic).SetValue(target, value);
        }

        public void Dispose()
        {
            Pelvera.SPListX.TaskBase.TasksRoot = tasksRoot;
            if (Directory.Exists(work)) Directory.Delete(work, true);
            site.Dispose();
            if (Directory.Exists(output)) Directory.Delete(output, true);
        }
    }
}
