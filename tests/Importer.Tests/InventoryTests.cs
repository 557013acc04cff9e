using System;
using System.IO;
using Pelvera.Dockit.Importing.Model;
using Xunit;

namespace Importer.Tests
{
    /// <summary>
    /// Counting and sizing a task's source without importing it (the inventory of job 7), through the
    /// task settings' item list as the wizard reaches it.
    /// </summary>
    public class InventoryTests : IDisposable
    {
        private readonly string _source;

        public InventoryTests()
        {
            _source = Path.Combine(Path.GetTempPath(), "importer_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(_source, "A", "B"));
            File.WriteAllBytes(Path.Combine(_source, "top.txt"), new byte[100]);
            File.WriteAllBytes(Path.Combine(_source, "A", "a.doc"), new byte[200]);
            File.WriteAllBytes(Path.Combine(_source, "A", "B", "b.pdf"), new byte[300]);
        }

        public void Dispose()
        {
            try { Directory.Delete(_source, true); } catch { }
        }

        private static ItemsToImport Items()
        {
            // A new task: nothing is read, the item list is empty.
            return new TaskSettings("", TaskTypes.SharepointOnlineImport).ItemsToImport;
        }

        [Fact]
        public void WholeTreeCountsEveryFileAndFolderAndTheirSize()
        {
            int files, folders;
            long size;
            Items().GetContentValues(_source, Res.TRAVERSAL_ALL, out files, out folders, out size);
            Assert.Equal(3, files);
            Assert.Equal(2, folders);
            Assert.Equal(600, size);
        }

        [Fact]
        public void EachTraversalOptionCountsItsOwnPart()
        {
            int files, folders;
            long size;
            var items = Items();

            items.GetContentValues(_source, Res.TRAVERSAL_NONE, out files, out folders, out size);
            Assert.Equal(new long[] { 1, 0, 100 }, new long[] { files, folders, size });

            items.GetContentValues(_source, Res.TRAVERSAL_FOLDER, out files, out folders, out size);
            Assert.Equal(new long[] { 0, 2, 0 }, new long[] { files, folders, size });

            items.GetContentValues(Path.Combine(_source, "A", "a.doc"), Res.TRAVERSAL_FILE, out files, out folders, out size);
            Assert.Equal(new long[] { 1, 0, 200 }, new long[] { files, folders, size });
        }

        [Fact]
        public void MissingSourceCountsNothing()
        {
            int files, folders;
            long size;
            Items().GetContentValues(Path.Combine(_source, "gone"), Res.TRAVERSAL_ALL, out files, out folders, out size);
            Assert.Equal(new long[] { 0, 0, 0 }, new long[] { files, folders, size });
        }
    }
}
