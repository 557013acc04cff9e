/*
 * Keeps three boolean import permissions as attribute columns of one settings DataTable, which the
 * constructor builds and Table exposes so the table can be added to a DataSet. Each property works
 * on the single row managed by the SettingsRecord base. Getters check HasRow and read a missing
 * row or a DBNull cell as true. Setters call EnsureRow first, so writing any option creates the
 * row.
 */
using ExportContracts;
using Resources;
using System;
using System.Data;

namespace App.Models
{
	public class ImportOptionsTable : SettingsRecord
	{
		internal ImportOptionsTable()
		{
			this.SettingsTable = new DataTable(Messages.cxd());
			// MappingType.Attribute makes each option an XML attribute of the table's element, not
			// a child element, when the DataSet is written as XML.
			this.SettingsTable.Columns.Add(new DataColumn(Messages.cxc(), typeof(bool), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Messages.cxb(), typeof(bool), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Messages.cxa(), typeof(bool), "", MappingType.Attribute));
		}
		internal DataTable Table
		{
			get
			{
				return this.SettingsTable;
			}
		}
		/// <summary>
		/// Reads true when there is no row or the value is DBNull, so an unset option means
		/// allowed. It is false only when false was stored. The setter calls
		/// EnsureRow first and writes the value in both branches.
		/// </summary>
		public bool AllowOverwrite
		{
			get
			{
				if (!this.HasRow())
				{
					return true;
				}
				this.CurrentColumn = Messages.cxc();
				return DBNull.Value.Equals(this.Row[this.CurrentColumn]) || (bool)this.Row[this.CurrentColumn];
			}
			set
			{
				this.EnsureRow();
				this.CurrentColumn = Messages.cxc();
				if (!value)
				{
					this.Row[this.CurrentColumn] = value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
			}
		}
		/// <summary>
		/// Uses the same defaults as AllowOverwrite, on the column named by cxb.
		/// </summary>
		public bool AllowAppend
		{
			get
			{
				if (!this.HasRow())
				{
					return true;
				}
				this.CurrentColumn = Messages.cxb();
				return DBNull.Value.Equals(this.Row[this.CurrentColumn]) || (bool)this.Row[this.CurrentColumn];
			}
			set
			{
				this.EnsureRow();
				this.CurrentColumn = Messages.cxb();
				if (!value)
				{
					this.Row[this.CurrentColumn] = value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
			}
		}
		public bool AllowDelete
		{
			get
			{
				if (!this.HasRow())
				{
					return true;
				}
				this.CurrentColumn = Messages.cxa();
				return DBNull.Value.Equals(this.Row[this.CurrentColumn]) || (bool)this.Row[this.CurrentColumn];
			}
			set
			{
				this.EnsureRow();
				this.CurrentColumn = Messages.cxa();
				if (!value)
				{
					this.Row[this.CurrentColumn] = value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
			}
		}
	}
}
