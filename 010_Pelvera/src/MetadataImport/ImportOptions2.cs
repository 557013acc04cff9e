/*
 * Holds one import option record as a single row of an ADO.NET DataTable whose schema the
 * constructor builds. Each typed property reads or writes one column of that row through
 * objectMapping. It picks the column by storing that column's name from ResourceStrings in the
 * shared field posMapping just before indexing. Getters check HasRow and return a fixed default
 * when there is no row or the cell is DBNull. Setters call EnsureRow first and, for most
 * properties, store DBNull in place of the default value, so an unset cell and a stored default
 * read back alike.
 */
namespace MetadataImport {
	using System;
	using System.Data;
	using Pelvera.Dockit.Importing.Model;
	using Pelvera.Dockit.Importing.Remoting;
	
	
	public partial class ImportOptions2 : Evaluation.RecordBase {
		
		/// <summary>
		/// Builds twelve columns: an auto-incrementing int key mapped Hidden, so DataSet XML output
		/// leaves it out, then two string columns written as child elements and nine columns
		/// written as XML attributes. The empty expression string keeps every column a plain stored
		/// column rather than a computed one.
		/// </summary>
		internal ImportOptions2() {
			this.tableCopy = new System.Data.DataTable(ResourceStrings.bhp());
			System.Data.DataColumn column0 = new System.Data.DataColumn(ResourceStrings.bhq(), typeof(int), "", System.Data.MappingType.Hidden);
			column0.AutoIncrement = true;
			this.tableCopy.Columns.Add(column0);
			this.tableCopy.Columns.Add(new System.Data.DataColumn(ResourceStrings.bas(), typeof(string), "", System.Data.MappingType.Element));
			this.tableCopy.Columns.Add(new System.Data.DataColumn(ResourceStrings.bar(), typeof(string), "", System.Data.MappingType.Element));
			this.tableCopy.Columns.Add(new System.Data.DataColumn(ResourceStrings.baq(), typeof(MetadataOptions), "", System.Data.MappingType.Attribute));
			this.tableCopy.Columns.Add(new System.Data.DataColumn(ResourceStrings.bap(), typeof(string), "", System.Data.MappingType.Attribute));
			this.tableCopy.Columns.Add(new System.Data.DataColumn(ResourceStrings.bao(), typeof(string), "", System.Data.MappingType.Attribute));
			this.tableCopy.Columns.Add(new System.Data.DataColumn(ResourceStrings.bho(), typeof(string), "", System.Data.MappingType.Attribute));
			this.tableCopy.Columns.Add(new System.Data.DataColumn(ResourceStrings.bal(), typeof(FillInFieldAppendType), "", System.Data.MappingType.Attribute));
			this.tableCopy.Columns.Add(new System.Data.DataColumn(ResourceStrings.bat(), typeof(UserIDQueryType), "", System.Data.MappingType.Attribute));
			this.tableCopy.Columns.Add(new System.Data.DataColumn(ResourceStrings.bhl(), typeof(FailSafeActionType), "", System.Data.MappingType.Attribute));
			this.tableCopy.Columns.Add(new System.Data.DataColumn(ResourceStrings.bhn(), typeof(ColumnMappingOptions), "", System.Data.MappingType.Attribute));
			this.tableCopy.Columns.Add(new System.Data.DataColumn(ResourceStrings.bam(), typeof(bool), "", System.Data.MappingType.Attribute));
			// Making the auto-increment column the primary key gives each added row a unique key
			// without the caller supplying one.
			this.tableCopy.PrimaryKey = new System.Data.DataColumn[] {
					column0};
		}
		
		/// <summary>
		/// Returns the table field itself, not a copy, so schema or row changes made through it
		/// land in the table this object keeps.
		/// </summary>
		internal System.Data.DataTable SchemaTable {
			get {
				return this.tableCopy;
			}
		}
		
		public string ElementName {
			get {
				// With no row, the getter never indexes objectMapping and yields the empty string
				// instead.
				if ((this.HasRow() == false)) {
					return "";
				}
				else {
					// posMapping is shared by every accessor and holds only the column name of the
					// most recent access, so it must be set immediately before each index.
					this.posMapping = ResourceStrings.bas();
					if (System.DBNull.Value.Equals(this.objectMapping[this.posMapping])) {
						return "";
					}
					else {
						return ((string)(this.objectMapping[this.posMapping]));
					}
				}
			}
			set {
				this.EnsureRow();
				this.posMapping = ResourceStrings.bas();
				// An empty string is stored as DBNull, and the getter maps DBNull back to an empty
				// string, so "" round-trips while the cell stays null.
				if ((value == "")) {
					this.objectMapping[this.posMapping] = System.DBNull.Value;
				}
				else {
					this.objectMapping[this.posMapping] = value;
				}
			}
		}
		
		public string ElementText {
			get {
				if ((this.HasRow() == false)) {
					return "";
				}
				else {
					this.posMapping = ResourceStrings.bar();
					if (System.DBNull.Value.Equals(this.objectMapping[this.posMapping])) {
						return "";
					}
					else {
						return ((string)(this.objectMapping[this.posMapping]));
					}
				}
			}
			set {
				this.EnsureRow();
				this.posMapping = ResourceStrings.bar();
				// Same empty-to-DBNull rule as ElementName, so an unset and an empty ElementText
				// read back identically.
				if ((value == "")) {
					this.objectMapping[this.posMapping] = System.DBNull.Value;
				}
				else {
					this.objectMapping[this.posMapping] = value;
				}
			}
		}
		
		public MetadataOptions MetadataOptions {
			get {
				if ((this.HasRow() == false)) {
					return Pelvera.BrivoLix.Importing.Model.MetadataOptions.ImportAll;
				}
				else {
					// The column is selected before the DBNull test because both the test and the
					// cast below index the cell through posMapping.
					this.posMapping = ResourceStrings.baq();
					if (System.DBNull.Value.Equals(this.objectMapping[this.posMapping])) {
						return Pelvera.BrivoLix.Importing.Model.MetadataOptions.ImportAll;
					}
					else {
						return ((MetadataOptions)(this.objectMapping[this.posMapping]));
					}
				}
			}
			set {
				this.EnsureRow();
				this.posMapping = ResourceStrings.baq();
				// ImportAll is also what reads return with no row or a null cell, so storing it as
				// DBNull keeps an unset option and an explicitly chosen ImportAll
				// indistinguishable on read.
				if ((value == Pelvera.BrivoLix.Importing.Model.MetadataOptions.ImportAll)) {
					this.objectMapping[this.posMapping] = System.DBNull.Value;
				}
				else {
					this.objectMapping[this.posMapping] = value;
				}
			}
		}
		
		public string AttributeName {
			get {
				if ((this.HasRow() == false)) {
					return "";
				}
				else {
					this.posMapping = ResourceStrings.bap();
					if (System.DBNull.Value.Equals(this.objectMapping[this.posMapping])) {
						return "";
					}
					else {
						return ((string)(this.objectMapping[this.posMapping]));
					}
				}
			}
			set {
				this.EnsureRow();
				this.posMapping = ResourceStrings.bap();
				// Unlike the element properties, the value is stored as given, so an empty string
				// is kept in the cell rather than becoming DBNull; reading returns "" in both
				// cases.
				this.objectMapping[this.posMapping] = value;
			}
		}
		
		public string AttributeNamespace {
			get {
				if ((this.HasRow() == false)) {
					return "";
				}
				else {
					this.posMapping = ResourceStrings.bao();
					if (System.DBNull.Value.Equals(this.objectMapping[this.posMapping])) {
						return "";
					}
					else {
						return ((string)(this.objectMapping[this.posMapping]));
					}
				}
			}
			set {
				this.EnsureRow();
				this.posMapping = ResourceStrings.bao();
				this.objectMapping[this.posMapping] = value;
			}
		}
		
		public string AttributeDefault {
			get {
				if ((this.HasRow() == false)) {
					return "";
				}
				else {
					this.posMapping = ResourceStrings.bho();
					if (System.DBNull.Value.Equals(this.objectMapping[this.posMapping])) {
						return "";
					}
					else {
						return ((string)(this.objectMapping[this.posMapping]));
					}
				}
			}
			set {
				this.EnsureRow();
				this.posMapping = ResourceStrings.bho();
				// Stored as given, with no default-to-DBNull conversion, matching AttributeName
				// and AttributeNamespace.
				this.objectMapping[this.posMapping] = value;
			}
		}
		
		public FillInFieldAppendType FillInAppendMode {
			get {
				if ((this.HasRow() == false)) {
					return FillInFieldAppendType.UseSharePointDefault;
				}
				else {
					this.posMapping = ResourceStrings.bal();
					if (System.DBNull.Value.Equals(this.objectMapping[this.posMapping])) {
						return FillInFieldAppendType.UseSharePointDefault;
					}
					else {
						return ((FillInFieldAppendType)(this.objectMapping[this.posMapping]));
					}
				}
			}
			set {
				this.EnsureRow();
				this.posMapping = ResourceStrings.bal();
				// Example: assigning UseSharePointDefault clears the cell to DBNull; a later read
				// finds DBNull and returns UseSharePointDefault.
				if ((value == FillInFieldAppendType.UseSharePointDefault)) {
					this.objectMapping[this.posMapping] = System.DBNull.Value;
				}
				else {
					this.objectMapping[this.posMapping] = value;
				}
			}
		}
		
		public ColumnMappingOptions ColumnMapping {
			get {
				if ((this.HasRow() == false)) {
					return ColumnMappingOptions.UseDefault;
				}
				else {
					this.posMapping = ResourceStrings.bhn();
					if (System.DBNull.Value.Equals(this.objectMapping[this.posMapping])) {
						return ColumnMappingOptions.UseDefault;
					}
					else {
						return ((ColumnMappingOptions)(this.objectMapping[this.posMapping]));
					}
				}
			}
			set {
				this.EnsureRow();
				this.posMapping = ResourceStrings.bhn();
				// The setter tests the raw value zero while the getter falls back to
				// ColumnMappingOptions.UseDefault, so a zero is stored as DBNull and reads back as
				// UseDefault.
				if ((value == 0)) {
					this.objectMapping[this.posMapping] = System.DBNull.Value;
				}
				else {
					this.objectMapping[this.posMapping] = value;
				}
			}
		}
		
		public UserIDQueryType UserIdQueryMode {
			get {
				if ((this.HasRow() == false)) {
					return UserIDQueryType.LoginName;
				}
				else {
					this.posMapping = ResourceStrings.bat();
					if (System.DBNull.Value.Equals(this.objectMapping[this.posMapping])) {
						return UserIDQueryType.LoginName;
					}
					else {
						return ((UserIDQueryType)(this.objectMapping[this.posMapping]));
					}
				}
			}
			set {
				this.EnsureRow();
				this.posMapping = ResourceStrings.bat();
				// A zero mode is stored as DBNull, and the getter reads DBNull back as LoginName.
				if ((value == 0)) {
					this.objectMapping[this.posMapping] = System.DBNull.Value;
				}
				else {
					this.objectMapping[this.posMapping] = value;
				}
			}
		}
		
		public FailSafeActionType FailSafeAction {
			get {
				if ((this.HasRow() == false)) {
					return FailSafeActionType.UseDefault;
				}
				else {
					this.posMapping = ResourceStrings.bhl();
					if (System.DBNull.Value.Equals(this.objectMapping[this.posMapping])) {
						return FailSafeActionType.UseDefault;
					}
					else {
						return ((FailSafeActionType)(this.objectMapping[this.posMapping]));
					}
				}
			}
			set {
				this.EnsureRow();
				this.posMapping = ResourceStrings.bhl();
				// UseDefault is the getter's fallback too, so it is kept as DBNull rather than
				// stored explicitly.
				if ((value == FailSafeActionType.UseDefault)) {
					this.objectMapping[this.posMapping] = System.DBNull.Value;
				}
				else {
					this.objectMapping[this.posMapping] = value;
				}
			}
		}
		
		public bool IsEnabled {
			get {
				if ((this.HasRow() == false)) {
					return false;
				}
				else {
					this.posMapping = ResourceStrings.bam();
					if (System.DBNull.Value.Equals(this.objectMapping[this.posMapping])) {
						return false;
					}
					else {
						return ((bool)(this.objectMapping[this.posMapping]));
					}
				}
			}
			set {
				this.EnsureRow();
				this.posMapping = ResourceStrings.bam();
				// false is written as an actual value, not DBNull; reads treat a missing row, a
				// null cell and a stored false all as false.
				this.objectMapping[this.posMapping] = value;
			}
		}
		
		/// <summary>
		/// Exposes valuesOfColumnMapping directly; no column of the row table backs these values.
		/// </summary>
		public ValueStore Values {
			get {
				return this.valuesOfColumnMapping;
			}
		}
	}
}
