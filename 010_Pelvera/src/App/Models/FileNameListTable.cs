/*
 * Keeps a list of file names as rows of a DataTable with one string column, mapped as an XML
 * attribute. Names are added one at a time or from a list, read back as a new list in row order,
 * cleared, and committed with AcceptChanges.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace App.Models
{
	public partial class FileNameListTable
	{
		internal FileNameListTable()
		{
			this.table = new DataTable(Resources.Messages.cwo());
			this.table.Columns.Add(new DataColumn(Resources.Messages.cot(), typeof(string), "", MappingType.Attribute));
		}

		internal DataTable Table
		{
			get
			{
				return this.table;
			}
		}

		public void AddFileNames(List<string> fileNames)
		{
			foreach (string fileName in fileNames)
			{
				this.AddFileName(fileName);
			}
		}

		public void AddFileName(string fileName)
		{
			DataRow dataRow = this.table.NewRow();
			dataRow[Resources.Messages.cot()] = fileName;
			this.table.Rows.Add(dataRow);
		}

		public void ClearFileNames()
		{
			this.table.Clear();
		}

		/// <summary>
		/// Builds a fresh list on each call, so changes to the returned list do not reach the
		/// table.
		/// </summary>
		public List<string> GetFileNames()
		{
			List<string> list = new List<string>();
			foreach (DataRow dataRow in this.table.Rows)
			{
				list.Add(dataRow[Resources.Messages.cot()].ToString());
			}
			return list;
		}

		public void AcceptFileNames()
		{
			this.table.AcceptChanges();
		}

		private DataTable table;
	}
}
