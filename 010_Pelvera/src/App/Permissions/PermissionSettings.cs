using System;
using System.CodeDom.Compiler;
using System.Data;
using Pelvera.DocKIT;
using Pelvera.Dockit;

namespace App.Permissions
{
	[GeneratedCode("System.Data.Design.TypedDataSetGenerator", "12.0.0.0")]
	public class PermissionSettings : ExportContracts.SettingsRecord
	{
		internal PermissionSettings()
		{
			this.SettingsTable = new DataTable(Resources.Messages.dej());
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.dei(), typeof(NTFSMappingOptions), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.deh(), typeof(LevelofAssignment), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.deg(), typeof(AssignmentOption), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.def(), typeof(BreakInheritanceOptions), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.dee(), typeof(BreakInheritanceandAssignOptions), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.ded(), typeof(ConsolidateandAssignOptions), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.cgt(), typeof(SharePermissionsOptions), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.deb(), typeof(SharePermissionAssignmentLevels), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.dea(), typeof(GrantPermissionsOption), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.dec(), typeof(PermissionsExistingOptions), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.ddt(), typeof(string), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.ddw(), typeof(string), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.ddx(), typeof(string), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.ddv(), typeof(string), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.ddu(), typeof(string), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.dek(), typeof(bool), "", MappingType.Attribute));
			this.SettingsTable.Columns.Add(new DataColumn(Resources.Messages.ddz(), typeof(bool), "", MappingType.Attribute));
		}

		internal DataTable Table
		{
			get
			{
				return this.SettingsTable;
			}
		}

		public NTFSMappingOptions NtfsMapping
		{
			get
			{
				if (!base.HasRow())
				{
					return NTFSMappingOptions.DoNotAssignNTFSPermissions;
				}
				this.QcuuO = Resources.Messages.dei();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (NTFSMappingOptions)this.Row[this.QcuuO];
				}
				return NTFSMappingOptions.DoNotAssignNTFSPermissions;
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.dei();
				if (value == default(NTFSMappingOptions))
				{
					this.Row[this.QcuuO] = DBNull.Value;
					return;
				}
				this.Row[this.QcuuO] = value;
			}
		}

		public LevelofAssignment AssignmentLevel
		{
			get
			{
				if (!base.HasRow())
				{
					return LevelofAssignment.Item;
				}
				this.QcuuO = Resources.Messages.deh();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (LevelofAssignment)this.Row[this.QcuuO];
				}
				return LevelofAssignment.Item;
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.deh();
				if (value == LevelofAssignment.Item)
				{
					this.Row[this.QcuuO] = DBNull.Value;
					return;
				}
				this.Row[this.QcuuO] = value;
			}
		}

		public AssignmentOption AssignmentMode
		{
			get
			{
				if (!base.HasRow())
				{
					return AssignmentOption.RespectiveLevels;
				}
				this.QcuuO = Resources.Messages.deg();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (AssignmentOption)this.Row[this.QcuuO];
				}
				return AssignmentOption.RespectiveLevels;
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.deg();
				if (value == default(AssignmentOption))
				{
					this.Row[this.QcuuO] = DBNull.Value;
					return;
				}
				this.Row[this.QcuuO] = value;
			}
		}

		public BreakInheritanceOptions BreakInheritanceMode
		{
			get
			{
				if (!base.HasRow())
				{
					return BreakInheritanceOptions.Break;
				}
				this.QcuuO = Resources.Messages.def();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (BreakInheritanceOptions)this.Row[this.QcuuO];
				}
				return BreakInheritanceOptions.Break;
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.def();
				if (value == BreakInheritanceOptions.Break)
				{
					this.Row[this.QcuuO] = DBNull.Value;
					return;
				}
				this.Row[this.QcuuO] = value;
			}
		}

		public BreakInheritanceandAssignOptions BreakAndAssignMode
		{
			get
			{
				if (!base.HasRow())
				{
					return BreakInheritanceandAssignOptions.List;
				}
				this.QcuuO = Resources.Messages.dee();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (BreakInheritanceandAssignOptions)this.Row[this.QcuuO];
				}
				return BreakInheritanceandAssignOptions.List;
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.dee();
				if (value == default(BreakInheritanceandAssignOptions))
				{
					this.Row[this.QcuuO] = DBNull.Value;
					return;
				}
				this.Row[this.QcuuO] = value;
			}
		}

		public ConsolidateandAssignOptions ConsolidateAndAssignMode
		{
			get
			{
				if (!base.HasRow())
				{
					return ConsolidateandAssignOptions.List;
				}
				this.QcuuO = Resources.Messages.ded();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (ConsolidateandAssignOptions)this.Row[this.QcuuO];
				}
				return ConsolidateandAssignOptions.List;
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.ded();
				if (value == default(ConsolidateandAssignOptions))
				{
					this.Row[this.QcuuO] = DBNull.Value;
					return;
				}
				this.Row[this.QcuuO] = value;
			}
		}

		public SharePermissionsOptions SharePermissionMode
		{
			get
			{
				if (!base.HasRow())
				{
					return SharePermissionsOptions.AssignNTFS;
				}
				this.QcuuO = Resources.Messages.cgt();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (SharePermissionsOptions)this.Row[this.QcuuO];
				}
				return SharePermissionsOptions.AssignNTFS;
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.cgt();
				if (value == default(SharePermissionsOptions))
				{
					this.Row[this.QcuuO] = DBNull.Value;
					return;
				}
				this.Row[this.QcuuO] = value;
			}
		}

		public PermissionsExistingOptions ExistingPermissionsAction
		{
			get
			{
				if (!base.HasRow())
				{
					return PermissionsExistingOptions.Skip;
				}
				this.QcuuO = Resources.Messages.dec();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (PermissionsExistingOptions)this.Row[this.QcuuO];
				}
				return PermissionsExistingOptions.Skip;
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.dec();
				if (value == default(PermissionsExistingOptions))
				{
					this.Row[this.QcuuO] = DBNull.Value;
					return;
				}
				this.Row[this.QcuuO] = value;
			}
		}

		public SharePermissionAssignmentLevels SharePermissionLevel
		{
			get
			{
				if (!base.HasRow())
				{
					return SharePermissionAssignmentLevels.List;
				}
				this.QcuuO = Resources.Messages.deb();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (SharePermissionAssignmentLevels)this.Row[this.QcuuO];
				}
				return SharePermissionAssignmentLevels.List;
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.deb();
				if (value == SharePermissionAssignmentLevels.List)
				{
					this.Row[this.QcuuO] = DBNull.Value;
					return;
				}
				this.Row[this.QcuuO] = value;
			}
		}

		public GrantPermissionsOption GrantMode
		{
			get
			{
				if (!base.HasRow())
				{
					return GrantPermissionsOption.Always;
				}
				this.QcuuO = Resources.Messages.dea();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (GrantPermissionsOption)this.Row[this.QcuuO];
				}
				return GrantPermissionsOption.Always;
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.dea();
				if (value == default(GrantPermissionsOption))
				{
					this.Row[this.QcuuO] = DBNull.Value;
					return;
				}
				this.Row[this.QcuuO] = value;
			}
		}

		public bool ApplyRecursively
		{
			get
			{
				if (!base.HasRow())
				{
					return true;
				}
				this.QcuuO = Resources.Messages.ddz();
				return DBNull.Value.Equals(this.Row[this.QcuuO]) || (bool)this.Row[this.QcuuO];
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.ddz();
				if (value)
				{
					this.Row[this.QcuuO] = DBNull.Value;
					return;
				}
				this.Row[this.QcuuO] = false;
			}
		}

		public bool ClearExisting
		{
			get
			{
				if (!base.HasRow())
				{
					return false;
				}
				this.QcuuO = Resources.Messages.dek();
				return !DBNull.Value.Equals(this.Row[this.QcuuO]) && (bool)this.Row[this.QcuuO];
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.dek();
				if (!value)
				{
					this.Row[this.QcuuO] = DBNull.Value;
					return;
				}
				this.Row[this.QcuuO] = true;
			}
		}

		public string UserName
		{
			get
			{
				if (!base.HasRow())
				{
					return "";
				}
				this.QcuuO = Resources.Messages.ddx();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (string)this.Row[this.QcuuO];
				}
				return "";
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.ddx();
				this.Row[this.QcuuO] = value;
			}
		}

		public string GroupName
		{
			get
			{
				if (!base.HasRow())
				{
					return "";
				}
				this.QcuuO = Resources.Messages.ddw();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (string)this.Row[this.QcuuO];
				}
				return "";
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.ddw();
				this.Row[this.QcuuO] = value;
			}
		}

		public string DisplayName
		{
			get
			{
				if (!base.HasRow())
				{
					return "";
				}
				this.QcuuO = Resources.Messages.ddv();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (string)this.Row[this.QcuuO];
				}
				return "";
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.ddv();
				this.Row[this.QcuuO] = value;
			}
		}

		public string ShareName
		{
			get
			{
				if (!base.HasRow())
				{
					return "";
				}
				this.QcuuO = Resources.Messages.ddu();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (string)this.Row[this.QcuuO];
				}
				return "";
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.ddu();
				this.Row[this.QcuuO] = value;
			}
		}

		public string FolderPath
		{
			get
			{
				if (!base.HasRow())
				{
					return "";
				}
				this.QcuuO = Resources.Messages.ddt();
				if (!DBNull.Value.Equals(this.Row[this.QcuuO]))
				{
					return (string)this.Row[this.QcuuO];
				}
				return "";
			}
			set
			{
				base.EnsureRow();
				this.QcuuO = Resources.Messages.ddt();
				this.Row[this.QcuuO] = value;
			}
		}
	}
}
