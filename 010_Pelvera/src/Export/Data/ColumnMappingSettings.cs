/*
 * Holds one column mapping as a single row of a typed DataTable and exposes each cell through a
 * property. The constructor builds the table schema, and every accessor then goes through the base
 * class: getters check HasRow and return a fallback when there is no row, while setters call
 * EnsureRow before writing. Each accessor first stores the cell's name in the shared ColumnName
 * field and then indexes Row with it, so that assignment must come before the read or write.
 * Several setters store their fallback value as DBNull, and the matching getter turns DBNull back
 * into that same fallback.
 */
using System;
using System.Data;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Dockit.Importing.Model;

namespace Export.Data
{
	public partial class ColumnMappingSettings:Contracts.EditableRowBase
	{
		
		/// <summary>
		/// Column names come from ImportMessages, and the accessors below look cells up with the
		/// same calls. The MappingType of each column decides whether it is written as an element
		/// or as an attribute when the table is serialized to XML.
		/// </summary>
		internal ColumnMappingSettings() : base()
		{
			this.Table = new DataTable(ImportMessages.ColumnMappingTable());
			// The row id is an auto-incrementing Int32 with the default seed 0 and step 1, so the
			// first row added gets 0 and the next gets 1. It is marked Hidden.
			DataColumn idColumn = new DataColumn(ImportMessages.RowIdColumn(), typeof(System.Int32), "", MappingType.Hidden);
			idColumn.AutoIncrement = true;
			this.Table.Columns.Add(idColumn);
			this.Table.Columns.Add(new DataColumn(ImportMessages.SourceColumn(), typeof(string), "", MappingType.Element));
			this.Table.Columns.Add(new DataColumn(ImportMessages.TargetColumn(), typeof(string), "", MappingType.Element));
			this.Table.Columns.Add(new DataColumn(ImportMessages.MetadataOptionColumn(), typeof(MetadataOptions), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.DefaultValueTextColumn(), typeof(string), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.DefaultValueSourceColumn(), typeof(string), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.DefaultValueExpressionColumn(), typeof(string), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.FillInAppendModeColumn(), typeof(FillInFieldAppendType), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.UserIdQueryModeColumn(), typeof(UserIDQueryType), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.FailSafeActionColumn(), typeof(FailSafeActionType), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.ColumnMappingModeColumn(), typeof(ColumnMappingOptions), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.ImportEnabledColumn(), typeof(bool), "", MappingType.Attribute));
			this.Table.Columns.Add(new DataColumn(ImportMessages.IgnoreErrorsColumn(), typeof(bool), "", MappingType.Attribute));
			// Because the id is the primary key, adding a row whose id is already in the table
			// raises a constraint error.
			this.Table.PrimaryKey = new DataColumn[] {idColumn};
		}
		
		/// <summary>
		/// Returns the same DataTable instance this object edits, not a copy, so changes made
		/// through it show up in the properties.
		/// </summary>
		internal DataTable SchemaTable
		{
			get
			{
				return this.Table;
			}
		}
		
		public string SourceColumnName
		{
			get
			{
				// Getters never create a row here, and without one they return the fallback.
				// Setters create the row through EnsureRow.
				if (!base.HasRow())
				{
					return "";
				}
				this.ColumnName = ImportMessages.SourceColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return "";
				}
				return this.Row[this.ColumnName].ToString();
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.SourceColumn();
				// An empty string is stored as DBNull, which the getter reads back as an empty
				// string, so empty and unset look the same.
				if (value == "")
				{
					this.Row[this.ColumnName] = System.DBNull.Value;
				}
				else
				{
					this.Row[this.ColumnName] = value;
				}
			}
		}
		
		public string TargetColumnName
		{
			get
			{
				if (!base.HasRow())
				{
					return "";
				}
				this.ColumnName = ImportMessages.TargetColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return "";
				}
				return this.Row[this.ColumnName].ToString();
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.TargetColumn();
				if (value == "")
				{
					this.Row[this.ColumnName] = System.DBNull.Value;
				}
				else
				{
					this.Row[this.ColumnName] = value;
				}
			}
		}
		
		public MetadataOptions MetadataImportOption
		{
			get
			{
				if (!base.HasRow())
				{
					return MetadataOptions.ImportAll;
				}
				this.ColumnName = ImportMessages.MetadataOptionColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return MetadataOptions.ImportAll;
				}
				return (MetadataOptions) this.Row[this.ColumnName];
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.MetadataOptionColumn();
				// ImportAll is the getter's fallback for a missing row or DBNull, so it is stored
				// as DBNull rather than as a value. Any other option is stored as the enum.
				if (value == MetadataOptions.ImportAll)
				{
					this.Row[this.ColumnName] = System.DBNull.Value;
				}
				else
				{
					this.Row[this.ColumnName] = value;
				}
			}
		}
		
		public string DefaultValueText
		{
			get
			{
				if (!base.HasRow())
				{
					return "";
				}
				this.ColumnName = ImportMessages.DefaultValueTextColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return "";
				}
				return (string) this.Row[this.ColumnName];
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.DefaultValueTextColumn();
				// The value is written as given, so an empty string stays an empty string rather
				// than becoming DBNull. Either way the getter returns an empty string.
				this.Row[this.ColumnName] = value;
			}
		}
		
		public string DefaultValueSource
		{
			get
			{
				if (!base.HasRow())
				{
					return "";
				}
				this.ColumnName = ImportMessages.DefaultValueSourceColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return "";
				}
				return (string) this.Row[this.ColumnName];
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.DefaultValueSourceColumn();
				this.Row[this.ColumnName] = value;
			}
		}
		
		public string DefaultValueExpression
		{
			get
			{
				if (!base.HasRow())
				{
					return "";
				}
				this.ColumnName = ImportMessages.DefaultValueExpressionColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return "";
				}
				return (string) this.Row[this.ColumnName];
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.DefaultValueExpressionColumn();
				this.Row[this.ColumnName] = value;
			}
		}
		
		public FillInFieldAppendType FillInAppendMode
		{
			get
			{
				if (!base.HasRow())
				{
					return FillInFieldAppendType.UseSharePointDefault;
				}
				this.ColumnName = ImportMessages.FillInAppendModeColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return FillInFieldAppendType.UseSharePointDefault;
				}
				return (FillInFieldAppendType) this.Row[this.ColumnName];
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.FillInAppendModeColumn();
				if (value == FillInFieldAppendType.UseSharePointDefault)
				{
					this.Row[this.ColumnName] = System.DBNull.Value;
				}
				else
				{
					this.Row[this.ColumnName] = value;
				}
			}
		}
		
		public ColumnMappingOptions ColumnMappingMode
		{
			get
			{
				if (!base.HasRow())
				{
					return ColumnMappingOptions.UseDefault;
				}
				this.ColumnName = ImportMessages.ColumnMappingModeColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return ColumnMappingOptions.UseDefault;
				}
				return (ColumnMappingOptions) this.Row[this.ColumnName];
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.ColumnMappingModeColumn();
				// The value is compared with zero, the enum's zero value, and stored as DBNull in
				// that case. The getter turns DBNull into UseDefault.
				if (value == 0)
				{
					this.Row[this.ColumnName] = System.DBNull.Value;
				}
				else
				{
					this.Row[this.ColumnName] = value;
				}
			}
		}
		
		public UserIDQueryType UserIdQueryMode
		{
			get
			{
				if (!base.HasRow())
				{
					return default(UserIDQueryType);
				}
				this.ColumnName = ImportMessages.UserIdQueryModeColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return default(UserIDQueryType);
				}
				return (UserIDQueryType) this.Row[this.ColumnName];
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.UserIdQueryModeColumn();
				// The enum's default value plays the same role in both directions: the getter
				// returns it for a missing row or DBNull, and the setter stores it as DBNull.
				if (value == default(UserIDQueryType))
				{
					this.Row[this.ColumnName] = System.DBNull.Value;
				}
				else
				{
					this.Row[this.ColumnName] = value;
				}
			}
		}
		
		public FailSafeActionType FailSafeAction
		{
			get
			{
				if (!base.HasRow())
				{
					return FailSafeActionType.UseDefault;
				}
				this.ColumnName = ImportMessages.FailSafeActionColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return FailSafeActionType.UseDefault;
				}
				return (FailSafeActionType) this.Row[this.ColumnName];
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.FailSafeActionColumn();
				if (value == FailSafeActionType.UseDefault)
				{
					this.Row[this.ColumnName] = System.DBNull.Value;
				}
				else
				{
					this.Row[this.ColumnName] = value;
				}
			}
		}
		
		public bool IgnoreErrors
		{
			get
			{
				// Any exception thrown while reading the cell makes the getter return true, the
				// same value it gives for a missing row or DBNull.
				try
				{
					if (!base.HasRow())
					{
						return true;
					}
					this.ColumnName = ImportMessages.IgnoreErrorsColumn();
					if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
					{
						return true;
					}
					return (bool) this.Row[this.ColumnName];
				}
				catch
				{
					return true;
				}
			}
			set
			{
				base.EnsureRow();
				ColumnName = ImportMessages.IgnoreErrorsColumn();
				// Unlike the enum setters, true is stored as a real value rather than DBNull, even
				// though the getter also returns true for DBNull.
				Row[ColumnName] = value;
			}
		}
		
		public bool ImportEnabled
		{
			get
			{
				// Import is on by default: a missing row and an empty cell both read as true.
				if (!base.HasRow())
				{
					return true;
				}
				this.ColumnName = ImportMessages.ImportEnabledColumn();
				if (System.DBNull.Value.Equals(this.Row[this.ColumnName]))
				{
					return true;
				}
				return (bool) this.Row[this.ColumnName];
			}
			set
			{
				base.EnsureRow();
				this.ColumnName = ImportMessages.ImportEnabledColumn();
				this.Row[this.ColumnName] = value;
			}
		}
		
		/// <summary>
		/// Read-only: returns the ExtraChoices member inherited from the base without touching the
		/// row.
		/// </summary>
		public ChoiceProvider Extras
		{
			get
			{
				return this.ExtraChoices;
			}
		}
	}
	
}
