/*
 * Holds file names as rows of a DataTable with one string column, mapped as an XML attribute. Rows
 * are added one at a time and read back in row order.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;

namespace App.Models
{
	public partial class FileNameTable
	{
		internal FileNameTable()
		{
			this.table = new DataTable(Resources.Messages.czy());
			this.table.Columns.Add(new DataColumn(Resources.Messages.czx(), typeof(string), "", MappingType.Attribute));
		}

		internal DataTable Table
		{
			get
			{
				return this.table;
			}
		}

		public void AddFileName(string fileName)
		{
			DataRow dataRow = this.table.NewRow();
			dataRow[Resources.Messages.czx()] = fileName;
			this.table.Rows.Add(dataRow);
		}

		public void ClearFileNames()
		{
			this.table.Clear();
		}

		/// <summary>
		/// Copies the rows into a new list and returns a read-only wrapper, so callers cannot
		/// change the table through the result.
		/// </summary>
		public ReadOnlyCollection<string> GetFileNames()
		{
			List<string> list = new List<string>();
			foreach (DataRow dataRow in this.table.Rows)
			{
				list.Add(dataRow[Resources.Messages.czx()].ToString());
			}
			return list.AsReadOnly();
		}

		public void AcceptFileNames()
		{
			this.table.AcceptChanges();
		}

		private DataTable table;
	}
}
