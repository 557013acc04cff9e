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
				this.CurrentColumn = Resources.Messages.dei();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (NTFSMappingOptions)this.Row[this.CurrentColumn];
				}
				return NTFSMappingOptions.DoNotAssignNTFSPermissions;
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.dei();
				if (value == default(NTFSMappingOptions))
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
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
				this.CurrentColumn = Resources.Messages.deh();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (LevelofAssignment)this.Row[this.CurrentColumn];
				}
				return LevelofAssignment.Item;
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.deh();
				if (value == LevelofAssignment.Item)
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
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
				this.CurrentColumn = Resources.Messages.deg();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (AssignmentOption)this.Row[this.CurrentColumn];
				}
				return AssignmentOption.RespectiveLevels;
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.deg();
				if (value == default(AssignmentOption))
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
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
				this.CurrentColumn = Resources.Messages.def();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (BreakInheritanceOptions)this.Row[this.CurrentColumn];
				}
				return BreakInheritanceOptions.Break;
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.def();
				if (value == BreakInheritanceOptions.Break)
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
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
				this.CurrentColumn = Resources.Messages.dee();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (BreakInheritanceandAssignOptions)this.Row[this.CurrentColumn];
				}
				return BreakInheritanceandAssignOptions.List;
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.dee();
				if (value == default(BreakInheritanceandAssignOptions))
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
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
				this.CurrentColumn = Resources.Messages.ded();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (ConsolidateandAssignOptions)this.Row[this.CurrentColumn];
				}
				return ConsolidateandAssignOptions.List;
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.ded();
				if (value == default(ConsolidateandAssignOptions))
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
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
				this.CurrentColumn = Resources.Messages.cgt();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (SharePermissionsOptions)this.Row[this.CurrentColumn];
				}
				return SharePermissionsOptions.AssignNTFS;
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.cgt();
				if (value == default(SharePermissionsOptions))
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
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
				this.CurrentColumn = Resources.Messages.dec();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (PermissionsExistingOptions)this.Row[this.CurrentColumn];
				}
				return PermissionsExistingOptions.Skip;
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.dec();
				if (value == default(PermissionsExistingOptions))
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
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
				this.CurrentColumn = Resources.Messages.deb();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (SharePermissionAssignmentLevels)this.Row[this.CurrentColumn];
				}
				return SharePermissionAssignmentLevels.List;
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.deb();
				if (value == SharePermissionAssignmentLevels.List)
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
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
				this.CurrentColumn = Resources.Messages.dea();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (GrantPermissionsOption)this.Row[this.CurrentColumn];
				}
				return GrantPermissionsOption.Always;
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.dea();
				if (value == default(GrantPermissionsOption))
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = value;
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
				this.CurrentColumn = Resources.Messages.ddz();
				return DBNull.Value.Equals(this.Row[this.CurrentColumn]) || (bool)this.Row[this.CurrentColumn];
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.ddz();
				if (value)
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = false;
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
				this.CurrentColumn = Resources.Messages.dek();
				return !DBNull.Value.Equals(this.Row[this.CurrentColumn]) && (bool)this.Row[this.CurrentColumn];
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.dek();
				if (!value)
				{
					this.Row[this.CurrentColumn] = DBNull.Value;
					return;
				}
				this.Row[this.CurrentColumn] = true;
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
				this.CurrentColumn = Resources.Messages.ddx();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (string)this.Row[this.CurrentColumn];
				}
				return "";
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.ddx();
				this.Row[this.CurrentColumn] = value;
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
				this.CurrentColumn = Resources.Messages.ddw();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (string)this.Row[this.CurrentColumn];
				}
				return "";
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.ddw();
				this.Row[this.CurrentColumn] = value;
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
				this.CurrentColumn = Resources.Messages.ddv();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (string)this.Row[this.CurrentColumn];
				}
				return "";
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.ddv();
				this.Row[this.CurrentColumn] = value;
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
				this.CurrentColumn = Resources.Messages.ddu();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (string)this.Row[this.CurrentColumn];
				}
				return "";
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.ddu();
				this.Row[this.CurrentColumn] = value;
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
				this.CurrentColumn = Resources.Messages.ddt();
				if (!DBNull.Value.Equals(this.Row[this.CurrentColumn]))
				{
					return (string)this.Row[this.CurrentColumn];
				}
				return "";
			}
			set
			{
				base.EnsureRow();
				this.CurrentColumn = Resources.Messages.ddt();
				this.Row[this.CurrentColumn] = value;
			}
		}
	}
}
