using System;
using System.CodeDom.Compiler;
using System.Data;

namespace App.Models
{
	[GeneratedCode("System.Data.Design.TypedDataSetGenerator", "12.0.0.0")]
	public partial class ChangeFilter : ExportContracts.SettingsRecord
	{
		internal ChangeFilter()
		{
			this.SettingsTable = new DataTable(Resources.Messages.deq());
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.dep(), typeof(bool), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.deo(), typeof(bool), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.den(), typeof(bool), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.dem(), typeof(bool), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.del(), typeof(Pelvera.XPlica.Exporting.Model.ChangedTypes), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.bxq(), typeof(string), "", MappingType.Attribute));
		}

		public DataTable Table
		{
			get
			{
				return this.SettingsTable;
			}
		}

		public bool IncludeAdded
		{
			get
			{
				if (!base.HasRow())
				{
					return false;
				}
				this.CurrentColumn = Resources.Messages.dep();
				return !DBNull.Value.Equals(this.Row[this.CurrentColumn]) && (bool)this.Row[this.CurrentColumn];
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.dep();
				if (!value)
				{
					this.Row[this.CurrentColumn] = value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
			}
		}

		public bool IncludeModified
		{
			get
			{
				if (!base.HasRow())
				{
					return false;
				}
				this.CurrentColumn = Resources.Messages.deo();
				return !DBNull.Value.Equals(this.Row[this.CurrentColumn]) && (bool)this.Row[this.CurrentColumn];
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.deo();
				if (!value)
				{
					this.Row[this.CurrentColumn] = value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
			}
		}

		public bool IncludeDeleted
		{
			get
			{
				if (!base.HasRow())
				{
					return false;
				}
				this.CurrentColumn = Resources.Messages.den();
				return !DBNull.Value.Equals(this.Row[this.CurrentColumn]) && (bool)this.Row[this.CurrentColumn];
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.den();
				if (!value)
				{
					this.Row[this.CurrentColumn] = value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
			}
		}

		public bool IncludeMoved
		{
			get
			{
				if (!base.HasRow())
				{
					return false;
				}
				this.CurrentColumn = Resources.Messages.dem();
				return !DBNull.Value.Equals(this.Row[this.CurrentColumn]) && (bool)this.Row[this.CurrentColumn];
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.dem();
				if (!value)
				{
					this.Row[this.CurrentColumn] = value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
			}
		}

		public string FilterText
		{
			get
			{
				if (!base.HasRow())
				{
					return "";
				}
				this.CurrentColumn = Resources.Messages.bxq();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return this.Row[this.CurrentColumn].ToString();
				}
				return "";
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.bxq();
				if (value == "")
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
			}
		}

		public Pelvera.XPlica.Exporting.Model.ChangedTypes ChangedWithin
		{
			get
			{
				if (!base.HasRow())
				{
					return Pelvera.XPlica.Exporting.Model.ChangedTypes.ThisWeek;
				}
				this.CurrentColumn = Resources.Messages.del();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (Pelvera.XPlica.Exporting.Model.ChangedTypes)this.Row[this.CurrentColumn];
				}
				return Pelvera.XPlica.Exporting.Model.ChangedTypes.ThisWeek;
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.del();
				this.Row[this.CurrentColumn] = value;
			}
		}
	}
}
