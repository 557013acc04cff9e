/*
 * Stores the settings of one source connection as a single row of a DataTable with string, bool
 * and enum attribute columns; the constructor builds it and Table exposes it. Getters return a
 * default when no row exists or the cell is DBNull, and setters call EnsureRow before writing.
 * String setters store DBNull for "", and the Provider and AuthMode setters store DBNull for their
 * default values, so defaults are kept as unset cells. Columns holds a separate FileNameListTable
 * created with the record but kept outside its DataTable.
 */
using ExportContracts;
using Resources;
using System;
using System.Data;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Text;

namespace App.Models
{
	public class SourceTable : SettingsRecord
	{
		private FileNameListTable columns;

		internal SourceTable()
		{
			this.SettingsTable = new DataTable(Messages.cwz());
			this.SettingsTable.Columns.Add(new DataColumn(Messages.coh(), typeof(string), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Messages.cwy(), typeof(string), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Messages.cwt(), typeof(bool), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Messages.cwr(), typeof(string), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Messages.cwq(), typeof(bool), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Messages.cws(), typeof(bool), "", MappingType.Attribute));
			// The enum-typed columns store StsProvider and SPAuthenticationMode values, which the
			// getters cast back to the enum.
			this.SettingsTable.Columns.Add(new DataColumn(Messages.cwp(), typeof(StsProvider), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Messages.Ю(), typeof(SPAuthenticationMode), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Messages.cwx(), typeof(string), "", MappingType.Attribute));
			this.columns = new FileNameListTable();
		}
		internal DataTable Table
		{
			get
			{
				return this.SettingsTable;
			}
		}
		public FileNameListTable Columns
		{
			get
			{
				return this.columns;
			}
		}
		public string Name
		{
			get
			{
				if (!this.HasRow())
				{
					return "";
				}
				this.CurrentColumn = Messages.coh();
				if (DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return "";
				}
				return this.Row[this.CurrentColumn].ToString();
			}
			set
			{
				this.EnsureRow();
				this.CurrentColumn = Messages.coh();
				// Writing DBNull for "" makes the getter return "" again, so an empty name and an
				// unset one read alike; Url, Description and Label work the same way.
				if (value == "")
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
			}
		}
		public string Url
		{
			get
			{
				if (!this.HasRow())
				{
					return "";
				}
				this.CurrentColumn = Messages.cwy();
				if (DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return "";
				}
				return this.Row[this.CurrentColumn].ToString();
			}
			set
			{
				this.EnsureRow();
				this.CurrentColumn = Messages.cwy();
				if (value == "")
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
			}
		}
		public string Description
		{
			get
			{
				if (!this.HasRow())
				{
					return "";
				}
				this.CurrentColumn = Messages.cwx();
				if (DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return "";
				}
				return this.Row[this.CurrentColumn].ToString();
			}
			set
			{
				this.EnsureRow();
				this.CurrentColumn = Messages.cwx();
				if (value == "")
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
			}
		}
		/// <summary>
		/// Unlike the other getters, this one does not call HasRow first and
		/// reads the row directly. It returns cwu when cwt is unset or true. Otherwise it returns
		/// the quoted Label between cwv and cww, or "" when Label is empty.
		/// </summary>
		public string DisplayText
		{
			get
			{
				this.CurrentColumn = Messages.cwt();
				if (DBNull.Value.Equals(this.Row[this.CurrentColumn]) || Convert.ToBoolean(this.Row[this.CurrentColumn]))
				{
					return Messages.cwu();
				}
				string text = this.Label;
				if (text != "")
				{
					return Messages.cwv() + StringFormat.Quotes(text) + Messages.cww();
				}
				return "";
			}
		}
		/// <summary>
		/// Reads true for a missing row or an unset cell, the same test DisplayText applies to the
		/// cwt column.
		/// </summary>
		public bool IsEnabled
		{
			get
			{
				if (!this.HasRow())
				{
					return true;
				}
				this.CurrentColumn = Messages.cwt();
				return DBNull.Value.Equals(this.Row[this.CurrentColumn]) || Convert.ToBoolean(this.Row[this.CurrentColumn]);
			}
			set
			{
				this.EnsureRow();
				this.CurrentColumn = Messages.cwt();
				this.Row[this.CurrentColumn] = value;
			}
		}
		/// <summary>
		/// Defaults to false, unlike IsEnabled: only a stored true reads as true. IsDefault follows
		/// the same rule on cwq.
		/// </summary>
		public bool IsRequired
		{
			get
			{
				if (!this.HasRow())
				{
					return false;
				}
				this.CurrentColumn = Messages.cws();
				return !DBNull.Value.Equals(this.Row[this.CurrentColumn]) && Convert.ToBoolean(this.Row[this.CurrentColumn]);
			}
			set
			{
				this.EnsureRow();
				this.CurrentColumn = Messages.cws();
				this.Row[this.CurrentColumn] = value;
			}
		}
		/// <summary>
		/// DisplayText quotes this value when the cwt column holds false.
		/// </summary>
		public string Label
		{
			get
			{
				if (!this.HasRow())
				{
					return "";
				}
				this.CurrentColumn = Messages.cwr();
				if (DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return "";
				}
				return this.Row[this.CurrentColumn].ToString();
			}
			set
			{
				this.EnsureRow();
				this.CurrentColumn = Messages.cwr();
				if (value == "")
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
			}
		}
		public bool IsDefault
		{
			get
			{
				if (!this.HasRow())
				{
					return false;
				}
				this.CurrentColumn = Messages.cwq();
				return !DBNull.Value.Equals(this.Row[this.CurrentColumn]) && Convert.ToBoolean(this.Row[this.CurrentColumn]);
			}
			set
			{
				this.EnsureRow();
				this.CurrentColumn = Messages.cwq();
				this.Row[this.CurrentColumn] = value;
			}
		}
		/// <summary>
		/// StsProvider.Tenant is the default both ways: a missing row or DBNull reads as Tenant,
		/// and setting Tenant stores DBNull, so the cell holds a value only for other providers.
		/// </summary>
		public StsProvider Provider
		{
			get
			{
				if (!this.HasRow())
				{
					return StsProvider.Tenant;
				}
				this.CurrentColumn = Messages.cwp();
				if (DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return StsProvider.Tenant;
				}
				return (StsProvider)this.Row[this.CurrentColumn];
			}
			set
			{
				this.EnsureRow();
				this.CurrentColumn = Messages.cwp();
				if (value == StsProvider.Tenant)
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
			}
		}
		/// <summary>
		/// Uses the same default scheme as Provider, with
		/// SPAuthenticationMode.Office365Authentication as the value kept as DBNull.
		/// </summary>
		public SPAuthenticationMode AuthMode
		{
			get
			{
				if (!this.HasRow())
				{
					return SPAuthenticationMode.Office365Authentication;
				}
				this.CurrentColumn = Messages.Ю();
				if (DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return SPAuthenticationMode.Office365Authentication;
				}
				return (SPAuthenticationMode)this.Row[this.CurrentColumn];
			}
			set
			{
				this.EnsureRow();
				this.CurrentColumn = Messages.Ю();
				if (value == SPAuthenticationMode.Office365Authentication)
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
			}
		}
	}
}
