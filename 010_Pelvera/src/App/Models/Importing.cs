/*
 * Two classes keep settings in a DataTable whose column names all come from Resources.Messages,
 * and read or write them through the current dataRow. Each getter returns a fixed default when
 * HasRow() is false or the cell holds DBNull. Each setter calls EnsureRow() before writing. In
 * SettingsRow, a setter stores DBNull whenever the value equals that default, so only non-default
 * values ever reach the row. Every accessor first writes the shared columnName field and then
 * indexes dataRow with it.
 */
using System;
using System.Data;

namespace App.Models
{
	public class SettingsRow : ExportContracts.SettingsRecord 
	{
		/// <summary>
		/// Adds eight attribute-mapped columns, six bool and two string, to a table named by the
		/// resource lookup; no row is created here.
		/// </summary>
		internal SettingsRow()
		{
			dataTable = new System.Data.DataTable(Resources.Messages.SettingsTableName());
			// MappingType.Attribute makes the column serialize as an XML attribute when the table
			// is written as XML.
			dataTable.Columns.Add(new DataColumn(Resources.Messages.ShowBorderColumn(), typeof(bool), "", MappingType.Attribute));
			dataTable.Columns.Add(new DataColumn(Resources.Messages.HideToolbarColumn(), typeof(bool), "", MappingType.Attribute));
			dataTable.Columns.Add(new DataColumn(Resources.Messages.EnableSearchColumn(), typeof(bool), "", MappingType.Attribute));
			dataTable.Columns.Add(new DataColumn(Resources.Messages.ShowDetailsColumn(), typeof(bool), "", MappingType.Attribute));
			dataTable.Columns.Add(new DataColumn(Resources.Messages.AllowPrintingColumn(), typeof(bool), "", MappingType.Attribute));
			dataTable.Columns.Add(new DataColumn(Resources.Messages.ReadOnlyColumn(), typeof(bool), "", MappingType.Attribute));
			dataTable.Columns.Add(new DataColumn(Resources.Messages.TitleColumn(), typeof(string), "", MappingType.Attribute));
			dataTable.Columns.Add(new DataColumn(Resources.Messages.PriorityColumn(), typeof(string), "", MappingType.Attribute));
		}

		internal DataTable Table
		{
			get
			{
				return dataTable;
			}
		}
		public bool ShowBorder
		{
			get
			{
			    // ShowBorder defaults to true, so both a missing row and a DBNull cell read as
			    // true.
			    if (HasRow() == false) return true;
			    columnName = Resources.Messages.ShowBorderColumn();
			    if (DBNull.Value.Equals(dataRow[columnName])) return true;
				return (bool)dataRow[columnName];
			}
			set
			{
			    EnsureRow();
			    columnName = Resources.Messages.ShowBorderColumn();
				// Setting true stores DBNull rather than true, which the getter reads back as the
				// default true; only false is stored explicitly.
				if(value)
			        dataRow[columnName] = DBNull.Value;
			    else
                    dataRow[columnName] = false;
			}
		}
		public bool HideToolbar
		{
			get
			{
			    if (HasRow() == false) return false;
			    columnName = Resources.Messages.HideToolbarColumn();
			    if (DBNull.Value.Equals(dataRow[columnName])) return false;
				return (bool)dataRow[columnName];
			}
			set
			{
			    EnsureRow();
			    columnName = Resources.Messages.HideToolbarColumn();
				// The polarity is the reverse of ShowBorder: the default is false, so false
				// becomes DBNull and only true is written.
				if(!value)
			        dataRow[columnName] = DBNull.Value;
			    else
                    dataRow[columnName] = true;
			}
		}
		public bool EnableSearch
		{
			get
			{
			    // EnableSearch follows the default-true pattern, the same as ShowBorder.
			    if (HasRow() == false) return true;
			    columnName = Resources.Messages.EnableSearchColumn();
			    if (DBNull.Value.Equals(dataRow[columnName])) return true;
				return (bool)dataRow[columnName];
			}
			set
			{
			    EnsureRow();
			    columnName = Resources.Messages.EnableSearchColumn();
				if(value)
			        dataRow[columnName] = DBNull.Value;
			    else
                    dataRow[columnName] = false;
			}
		}
		public bool ShowDetails
		{
			get
			{
			    // ShowDetails, AllowPrinting and IsReadOnly all default to false and store only
			    // true.
			    if (HasRow() == false) return false;
			    columnName = Resources.Messages.ShowDetailsColumn();
			    if (DBNull.Value.Equals(dataRow[columnName])) return false;
				return (bool)dataRow[columnName];
			}
			set
			{
			    EnsureRow();
			    columnName = Resources.Messages.ShowDetailsColumn();
				if(!value)
			        dataRow[columnName] = DBNull.Value;
			    else
                    dataRow[columnName] = true;
			}
		}
		public bool AllowPrinting
		{
			get
			{
			    if (HasRow() == false) return false;
			    columnName = Resources.Messages.AllowPrintingColumn();
			    if (DBNull.Value.Equals(dataRow[columnName])) return false;
				return (bool)dataRow[columnName];
			}
			set
			{
			    EnsureRow();
			    columnName = Resources.Messages.AllowPrintingColumn();
				if(!value)
			        dataRow[columnName] = DBNull.Value;
			    else
                    dataRow[columnName] = true;
			}
		}
		public bool IsReadOnly
		{
			get
			{
			    if (HasRow() == false) return false;
			    columnName = Resources.Messages.ReadOnlyColumn();
			    if (DBNull.Value.Equals(dataRow[columnName])) return false;
				return (bool)dataRow[columnName];
			}
			set
			{
			    EnsureRow();
			    columnName = Resources.Messages.ReadOnlyColumn();
				if(!value)
			        dataRow[columnName] = DBNull.Value;
			    else
                    dataRow[columnName] = true;
			}
		}
		public string Title
		{
			get
			{
			    if (HasRow() == false) return "";
			    columnName = Resources.Messages.TitleColumn();
			    if (DBNull.Value.Equals(dataRow[columnName])) return "";
				return dataRow[columnName].ToString();
			}
			set
			{
			    EnsureRow();
			    columnName = Resources.Messages.TitleColumn();
				// An empty title is stored as DBNull and reads back as "", so "" and a never-set
				// title look the same.
				if(value == "")
			        dataRow[columnName] = DBNull.Value;
			    else
                    dataRow[columnName] = value;
			}
		}
		/// <summary>
		/// Priority lives in a string column, so the getter parses it back to an int.
		/// </summary>
		public int Priority
		{
			get
			{
			    if (HasRow() == false) return 0;
			    columnName = Resources.Messages.PriorityColumn();
			    if (DBNull.Value.Equals(dataRow[columnName])) return 0;
			    int _temp=0;
			    // If the cell text does not parse, TryParse leaves _temp at 0; for example, "abc"
			    // reads as 0.
			    int.TryParse(dataRow[columnName].ToString(), out _temp);
			    return _temp;
			}
			set
			{
			    EnsureRow();
			    columnName = Resources.Messages.PriorityColumn();
				// Zero and negatives are stored as DBNull; setting -5 later reads as 0. A positive
				// value is converted to the column's string type, so 7 is stored as "7".
				if(value <= 0)
			        dataRow[columnName] = DBNull.Value;
			    else
                    dataRow[columnName] = value;
			}
		}
	}
	public partial class OptionsRow : ExportContracts.SettingsRecord
	{
		/// <summary>
		/// Creates two bool attribute columns plus an empty RowCollection, which Rows exposes.
		/// </summary>
		internal OptionsRow()
		{
			dataTable = new System.Data.DataTable(Resources.Messages.OptionsTableName());
			dataTable.Columns.Add(new DataColumn(Resources.Messages.IsEnabledColumn(), typeof(bool), "", MappingType.Attribute));
			dataTable.Columns.Add(new DataColumn(Resources.Messages.IsHiddenColumn(), typeof(bool), "", MappingType.Attribute));
			rowCollection = new RowCollection();
		}

		internal DataTable Table
		{
			get
			{
				return dataTable;
			}
		}
		
		public RowCollection Rows
		{
			get
			{
				return rowCollection;
			}
		}
		
		public bool IsEnabled
		{
			get
			{
			    if (HasRow() == false) return false;
			    columnName = Resources.Messages.IsEnabledColumn();
			    if (DBNull.Value.Equals(dataRow[columnName])) return false;
				return (bool)dataRow[columnName];
			}
			set
			{
			    EnsureRow();
			    columnName = Resources.Messages.IsEnabledColumn();
				// Both branches assign value itself, so false is stored as false, not DBNull;
				// DBNull appears only in a cell never set.
				if(!value)
			        dataRow[columnName] = value;
			    else
                    dataRow[columnName] = value;
			}
		}
		
		public bool IsHidden
		{
			get
			{
			    // IsHidden defaults to true when there is no row or the cell is DBNull.
			    if (HasRow() == false) return true;
			    columnName = Resources.Messages.IsHiddenColumn();
			    if (DBNull.Value.Equals(dataRow[columnName])) return true;
				return (bool)dataRow[columnName];
			}
			set
			{
			    EnsureRow();
			    columnName = Resources.Messages.IsHiddenColumn();
				if(!value)
			        dataRow[columnName] = value;
			    else
                    dataRow[columnName] = value;
			}
		}	
	}
}
