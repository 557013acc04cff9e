using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Text;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    /// <summary>
    /// The lookup file contract: a delimited text file (first line the column names) read whole or a
    /// page at a time into Table.
    /// </summary>
    public interface ICSVManager
    {
        string Lookupfile { get; set; }
        string LookupfileSheetName { get; set; }
        DataTable Table { get; set; }
        OleDbConnection Connection { get; set; }
        OleDbDataAdapter Adapter { get; set; }
        bool Read();
        void ReadPage(int startIndex, int count, bool closeConnection);
        void CloseConnection();
        long GetRowCount();
        long GetTotalRowCount(out string errorMessage);
    }

    /// <summary>
    /// Reads the lookup file of a derived ICSVManager: the header line gives the columns, each further
    /// line one row; fields are separated by commas (semicolons or tabs when the header holds no comma)
    /// and may be quoted with double quotes.
    /// </summary>
    public abstract class ReplacementDataFile
    {
        private ICSVManager Manager
        {
            get { return (ICSVManager)this; }
        }

        protected bool PopulateReader()
        {
            return PopulateReader(0, int.MaxValue, true);
        }

        protected bool PopulateReader(int startIndex, int count, bool closeConnection)
        {
            List<string[]> records = ReadRecords();
            if (records.Count == 0)
            {
                return false;
            }

            DataTable table = Manager.Table ?? new DataTable();
            table.Rows.Clear();
            string[] header = records[0];
            if (table.Columns.Count == 0)
            {
                foreach (string name in header)
                {
                    table.Columns.Add(name.Trim(), typeof(string));
                }
            }

            for (int index = startIndex + 1; index < records.Count && index - 1 - startIndex < count; index++)
            {
                DataRow row = table.NewRow();
                string[] fields = records[index];
                for (int column = 0; column < table.Columns.Count && column < fields.Length; column++)
                {
                    row[column] = fields[column];
                }
                table.Rows.Add(row);
            }
            table.AcceptChanges();
            Manager.Table = table;
            return true;
        }

        public long GetRowCount()
        {
            return Math.Max(0, ReadRecords().Count - 1);
        }

        /// <summary>Counts the rows that hold a value in the given column.</summary>
        public long GetRowCount(string columnName)
        {
            List<string[]> records = ReadRecords();
            if (records.Count == 0)
            {
                return 0;
            }
            int column = Array.FindIndex(records[0], name => string.Equals(name.Trim(), columnName, StringComparison.OrdinalIgnoreCase));
            if (column == -1)
            {
                throw new ArgumentException(columnName);
            }
            long total = 0;
            for (int index = 1; index < records.Count; index++)
            {
                if (records[index].Length > column && records[index][column].Trim().Length > 0)
                {
                    total++;
                }
            }
            return total;
        }

        private List<string[]> ReadRecords()
        {
            string fileName = Manager.Lookupfile;
            if (!File.Exists(fileName))
            {
                throw new FileNotFoundException(fileName, fileName);
            }
            string text = File.ReadAllText(fileName, Encoding.UTF8);
            string firstLine = text.Split('\n')[0];
            char separator = firstLine.IndexOf(',') >= 0 ? ',' : (firstLine.IndexOf(';') >= 0 ? ';' : '\t');

            List<string[]> records = new List<string[]>();
            List<string> fields = new List<string>();
            StringBuilder field = new StringBuilder();
            bool quoted = false;
            for (int position = 0; position < text.Length; position++)
            {
                char c = text[position];
                if (quoted)
                {
                    if (c == '"' && position + 1 < text.Length && text[position + 1] == '"') { field.Append('"'); position++; }
                    else if (c == '"') { quoted = false; }
                    else { field.Append(c); }
                }
                else if (c == '"') { quoted = true; }
                else if (c == separator) { fields.Add(field.ToString()); field.Length = 0; }
                else if (c == '\r') { }
                else if (c == '\n')
                {
                    fields.Add(field.ToString()); field.Length = 0;
                    if (fields.Count > 1 || fields[0].Length > 0) records.Add(fields.ToArray());
                    fields.Clear();
                }
                else { field.Append(c); }
            }
            fields.Add(field.ToString());
            if (fields.Count > 1 || fields[0].Length > 0) records.Add(fields.ToArray());
            return records;
        }
    }
}
