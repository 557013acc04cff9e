using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using ListExport;
using ColumnDefinition = RemoteSiteModel.ColumnDefinition;
using Pelvera.SharePoint.Remoting;
using Pelvera.SPListX.Exporting.Model;
using Xunit;

namespace ListExporter.Tests
{
    /// <summary>
    /// Job 1, its metadata file: the exported list's columns (read from the site) become the file's header, and the
    /// rows the exporter sets are written under them, by the exporter's own metadata writers.
    /// </summary>
    public class MetadataFileTests : IClassFixture<StandInSite>, IDisposable
    {
        private readonly StandInSite site;
        private readonly string folder = Path.Combine(Path.GetTempPath(), "listexporter-meta-" + Guid.NewGuid().ToString("N"));
        private readonly Tracker tracker = new Tracker();

        public MetadataFileTests(StandInSite site)
        {
            this.site = site;
            Directory.CreateDirectory(folder);
        }

        /// <summary>The exporter's side of the writers: it records each metadata entry's outcome.</summary>
        private sealed class Tracker : IMetadataTracker
        {
            public readonly List<string> Failures = new List<string>();
            public string ActionName { set { } }
            public int ActionResult { set { } }
            public string ColumnName { set { } }
            public string MetadataRemarks { set; get; }
            public string InsertQuery { get; set; }
            public void TrackMetadata() { Failures.Add(MetadataRemarks); }
        }

        private List<ColumnDefinition> ListColumns()
        {
            string fileUrl = "";
            SPWeb web = site.CreateManager().Connect(site.SiteUrl, ref fileUrl, null);
            SPList list = web.Lists[StandInSite.ListTitle];
            return new RemoteSiteModel.ColumnDefinitions(list.Fields)
                .Where(c => c.GetFieldName() == "Title" || c.GetFieldName() == "DueDate").ToList();
        }

        [Fact]
        public void XmlMetadataFile_HoldsARowPerItemUnderTheListsColumns()
        {
            var writer = new XmlMetadataWriter(tracker);
            writer.Open(folder, "Tasks metadata", StandInSite.ListTitle, FileMode.CreateNew, false, "");
            FieldSpec path = writer.AddHeader("Path", "Text", false);
            writer.AddColumnHeaders(ListColumns().GetEnumerator());
            writer.SetValue(path, "/sites/test/Lists/Tasks/1_.000");
            writer.SetValue("Title", "Prepare budget");
            writer.SetValue("DueDate", "2026-12-01");
            writer.WriteRow();
            writer.SetValue(path, "/sites/test/Lists/Tasks/2_.000");
            writer.SetValue("Title", "Review contract");
            writer.WriteRow();
            writer.Close();

            XElement root = XDocument.Load(writer.FileName).Root;
            Assert.Equal(StandInSite.ListTitle, root.Name.LocalName);
            XElement[] rows = root.Elements().ToArray();
            Assert.Equal(2, rows.Length);
            Assert.Equal("Prepare budget", (string)rows[0].Element("Title"));
            Assert.Equal("2026-12-01", (string)rows[0].Element("DueDate"));
            Assert.Equal("/sites/test/Lists/Tasks/2_.000", (string)rows[1].Element("Path"));
            Assert.Equal("", (string)rows[1].Element("DueDate"));
            Assert.Empty(tracker.Failures);
        }

        [Fact]
        public void AlternateHeaderOfTheTask_NamesTheColumnInTheFile()
        {
            var writer = new XmlMetadataWriter(tracker);
            writer.AlternateHeaders = new List<AlternateHeader> { new AlternateHeader("DueDate", "Deadline") };
            writer.Open(folder, "Tasks renamed", StandInSite.ListTitle, FileMode.CreateNew, false, "");
            writer.AddColumnHeaders(ListColumns().GetEnumerator());
            writer.SetValue("Deadline", "2026-12-01");
            writer.WriteRow();
            writer.Close();

            XElement row = XDocument.Load(writer.FileName).Root.Elements().Single();
            Assert.Equal("2026-12-01", (string)row.Element("Deadline"));
            Assert.Null(row.Element("DueDate"));
        }

        [Fact]
        public void SelectedColumnsOfTheTask_AreTakenFromTheList_AndTheMissingOnesReported()
        {
            string fileUrl = "";
            SPWeb web = site.CreateManager().Connect(site.SiteUrl, ref fileUrl, null);
            var context = new RemoteSiteModel.ExportContext(web.Lists[StandInSite.ListTitle]);
            var names = new List<string> { "DueDate", "NoSuchColumn" }.AsReadOnly();

            using (var selector = new MetadataColumnSelector(context, names, MetadataOptions.ExportMetadataColumnsOptions.ExportSelected, false))
            {
                Assert.Equal(new[] { "DueDate" }, selector.Columns.Select(c => c.GetFieldName()).ToArray());
                Assert.Null(selector.ColumnLookup["NoSuchColumn"]);
                Assert.Contains("NoSuchColumn", selector.MissingColumnsMessage);
            }
        }

        public void Dispose()
        {
            if (Directory.Exists(folder)) Directory.Delete(folder, true);
        }
    }
}
