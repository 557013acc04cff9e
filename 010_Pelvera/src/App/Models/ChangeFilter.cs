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
				this.QcuuO = Resources.Messages.dep();
				return !DBNull.Value.Equals(this.Row[this.QcuuO]) && (bool)this.Row[this.QcuuO];
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.dep();
				if (!value)
				{
					this.Row[this.QcuuO] = value;
					return;
				}
				this.Row[this.QcuuO] = value;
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
				this.QcuuO = Resources.Messages.deo();
				return !DBNull.Value.Equals(this.Row[this.QcuuO]) && (bool)this.Row[this.QcuuO];
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.deo();
				if (!value)
				{
					this.Row[this.QcuuO] = value;
					return;
				}
				this.Row[this.QcuuO] = value;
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
				this.QcuuO = Resources.Messages.den();
				return !DBNull.Value.Equals(this.Row[this.QcuuO]) && (bool)this.Row[this.QcuuO];
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.den();
				if (!value)
				{
					this.Row[this.QcuuO] = value;
					return;
				}
				this.Row[this.QcuuO] = value;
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
				this.QcuuO = Resources.Messages.dem();
				return !DBNull.Value.Equals(this.Row[this.QcuuO]) && (bool)this.Row[this.QcuuO];
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.dem();
				if (!value)
				{
					this.Row[this.QcuuO] = value;
					return;
				}
				this.Row[this.QcuuO] = value;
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
				this.QcuuO = Resources.Messages.bxq();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return this.Row[this.QcuuO].ToString();
				}
				return "";
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.bxq();
				if (value == "")
				{
					this.Row[this.QcuuO] = DBNull.Value;
					return;
				}
				this.Row[this.QcuuO] = value;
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
				this.QcuuO = Resources.Messages.del();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (Pelvera.XPlica.Exporting.Model.ChangedTypes)this.Row[this.QcuuO];
				}
				return Pelvera.XPlica.Exporting.Model.ChangedTypes.ThisWeek;
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.del();
				this.Row[this.QcuuO] = value;
			}
		}
	}
}
