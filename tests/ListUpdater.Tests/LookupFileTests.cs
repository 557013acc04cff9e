using System;
using System.IO;
using Pelvera.DocKIT.AllList.Updating.Model;
using Xunit;

namespace ListUpdater.Tests
{
    /// <summary>
    /// The lookup file that gives the metadata of each copied file or updated item (job 4): it must hold
    /// the ID column and at least one value column. Column names come from the model's string
    /// constants (placeholders returning their own names).
    /// </summary>
    public class LookupFileTests
    {
        [Fact]
        public void LookupFileIsReadWithTheRowCountOfItsIdColumn()
        {
            using (var root = new DataRoot())
            {
                string file = Path.Combine(root.Path, "lookup.csv");
                File.WriteAllText(file, "CSV_ID,Title,Status\r\n1,Alpha,\"Open, new\"\r\n2,Beta,Closed\r\n,Orphan,Closed\r\n");

                var lookup = new LookupDataFile();
                long rowCount;
                Assert.True(lookup.ReadData(file, "", out rowCount));

                // Rows without an ID do not count.
                Assert.Equal(2, rowCount);
                Assert.Equal(new[] { "CSV_ID", "Title", "Status" }, new[] { lookup.Table.Columns[0].ColumnName, lookup.Table.Columns[1].ColumnName, lookup.Table.Columns[2].ColumnName });

                lookup.ReadPage(1, 1, true);
                Assert.Equal("Beta", lookup.Table.Rows[0]["Title"]);
            }
        }

        [Fact]
        public void LookupFileWithoutValueColumnsIsRejected()
        {
            using (var root = new DataRoot())
            {
                string idOnly = Path.Combine(root.Path, "ids.csv");
                File.WriteAllText(idOnly, "CSV_ID\r\n1\r\n");
                string noId = Path.Combine(root.Path, "noid.csv");
                File.WriteAllText(noId, "Title\r\nAlpha\r\n");

                var lookup = new LookupDataFile();
                long rowCount;
                Assert.Equal("IDFIELD_ONLY", Assert.Throws<Exception>(() => lookup.ReadData(idOnly, "", out rowCount)).Message);
                Assert.Equal("ID_ERROR", Assert.Throws<Exception>(() => lookup.ReadData(noId, "", out rowCount)).Message);
                Assert.Null(lookup.Table);
            }
        }
    }
}
