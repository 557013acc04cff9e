/*
 * Four settings classes, each built on Contracts.EditableRowBase, that store typed values in
 * columns of a DataTable. Each constructor builds the DataTable in the inherited SettingsTable
 * field, and SchemaTable exposes it. Each column accessor first sets the shared CurrentColumn
 * field to its column name, then reads or writes Row under that name. Getters return a default for
 * each property when there is no row or the cell is DBNull. In most setters, assigning that
 * default stores DBNull, so an unset cell and a default value look the same. The bool setters of
 * CustomPropertySource and MoveRuleTable store the value as given.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
namespace Export.Data {
/// <summary>
/// Two optional text columns; each reads back as "" when empty and is cleared when "" is assigned.
/// </summary>
public class TextValueTable : Contracts.EditableRowBase {
internal TextValueTable() {
SettingsTable = new DataTable(ImportMessages.bdb());
// MappingType.Attribute makes each column an XML attribute of the row element when the table is
// written as XML, so renaming an ImportMessages column name changes that output.
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bda() , typeof (string), "", MappingType.Attribute));
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bcz() , typeof (string), "", MappingType.Attribute));
}
#region Data Relations
/// <summary>
/// Returns the same DataTable instance held in SettingsTable, not a copy, so changes made through
/// it reach the accessors below.
/// </summary>
public System.Data.DataTable SchemaTable {get {return SettingsTable;}}
#endregion
#region Accessor Methods
public string PrimaryText {get {

// When HasRow() returns false, the getter gives the default without reading
// the row. Every getter below keeps this rule, each with its own default.
if (!HasRow())			
    return "";

// Get column name
CurrentColumn = ImportMessages.bda();
// A missing row and an empty cell both give "", so callers cannot tell the two apart.
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return "";
else
    return Row[CurrentColumn].ToString();

}set{

// Every setter calls EnsureRow() before it writes to the row.
EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bda();
// Only the exact empty string clears the cell; a null value is not equal to "" and goes to the
// else branch.
if (value == "") 
	Row[CurrentColumn] = DBNull.Value;
else
	Row[CurrentColumn] = value;
}}
public string SecondaryText {get {

if (!HasRow())			
    return "";

// Get column name
CurrentColumn = ImportMessages.bcz();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return "";
else
    return Row[CurrentColumn].ToString();

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bcz();
if (value == "") 
	Row[CurrentColumn] = DBNull.Value;
else
	Row[CurrentColumn] = value;
}}
#endregion
}
/// <summary>
/// Six bool flags followed by two string columns; the second string column holds the number read
/// through Priority.
/// </summary>
public class FlagTable : Contracts.EditableRowBase {
internal FlagTable() {
SettingsTable = new DataTable(ImportMessages.bcv());
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bcu() , typeof (bool), "", MappingType.Attribute));
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bct() , typeof (bool), "", MappingType.Attribute));
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bcs() , typeof (bool), "", MappingType.Attribute));
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bcr() , typeof (bool), "", MappingType.Attribute));
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bcq() , typeof (bool), "", MappingType.Attribute));
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bbj() , typeof (bool), "", MappingType.Attribute));
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bbb() , typeof (string), "", MappingType.Attribute));
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bcp() , typeof (string), "", MappingType.Attribute));
}
#region Data Relations
internal DataTable SchemaTable {get {return SettingsTable;}}
#endregion
#region Accessor Methods
public bool IsVisible {get {

if (!HasRow())			
    return true;

// Get column name
CurrentColumn = ImportMessages.bcu();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return true;
else
    return (bool)Row[CurrentColumn];

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bcu();
// Here the default is true, so only false is kept: IsVisible = false stores false, and a later
// IsVisible = true resets the cell to DBNull, which reads back as true.
if (value == true) 
	Row[CurrentColumn] = DBNull.Value;
else
	Row[CurrentColumn] = value;
}}
public bool IsLocked {get {

if (!HasRow())			
    return false;

// Get column name
CurrentColumn = ImportMessages.bct();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return false;
else
    return (bool)Row[CurrentColumn];

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bct();
// For the flags whose default is false, this setter leaves the cell either DBNull or true and
// never writes false.
if (value == false) 
	Row[CurrentColumn] = DBNull.Value;
else
	Row[CurrentColumn] = true;
}}
public bool IsExpanded {get {

if (!HasRow())			
    return true;

// Get column name
CurrentColumn = ImportMessages.bcs();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return true;
else
    return (bool)Row[CurrentColumn];

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bcs();
// Like IsVisible, true clears the cell and only false is stored.
if (value == true) 
	Row[CurrentColumn] = DBNull.Value;
else
	Row[CurrentColumn] = value;
}}
public bool IsPinned {get {

if (!HasRow())			
    return false;

// Get column name
CurrentColumn = ImportMessages.bcr();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return false;
else
    return (bool)Row[CurrentColumn];

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bcr();
if (value == false) 
	Row[CurrentColumn] = DBNull.Value;
else
	Row[CurrentColumn] = true;
}}
public bool IsSelected {get {

if (!HasRow())			
    return false;

// Get column name
CurrentColumn = ImportMessages.bcq();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return false;
else
    return (bool)Row[CurrentColumn];

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bcq();
if (value == false) 
	Row[CurrentColumn] = DBNull.Value;
else
	Row[CurrentColumn] = true;
}}
public bool IsHighlighted {get {

if (!HasRow())			
    return false;

// Get column name
CurrentColumn = ImportMessages.bbj();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return false;
else
    return (bool)Row[CurrentColumn];

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bbj();
if (value == false) 
	Row[CurrentColumn] = DBNull.Value;
else
	Row[CurrentColumn] = true;
}}
public string Title {get {

if (!HasRow())			
    return "";

// Get column name
CurrentColumn = ImportMessages.bbb();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return "";
else
    return Row[CurrentColumn].ToString();

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bbb();
if (value == "") 
	Row[CurrentColumn] = DBNull.Value;
else
	Row[CurrentColumn] = value;
}}
public int Priority {get {

if (!HasRow())			
    return 0;

// Get column name
CurrentColumn = ImportMessages.bcp();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return 0;
else {
	int precedence;
	// The column is typed string, so the number is parsed back; text that does not parse leaves
	// precedence at 0 from TryParse.
	int.TryParse(Row[CurrentColumn].ToString(),out precedence);
	return precedence;
}
}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bcp();
// Zero and negative values clear the cell, so Priority = -3 reads back as 0, while Priority = 7 is
// written to the string column and parsed back as 7.
if (value <= 0 ) 
	Row[CurrentColumn] = DBNull.Value;
else
	Row[CurrentColumn] = value;
}}
#endregion
}
/// <summary>
/// Two bool columns, plus a CustomPropertyAccessor that is kept in base.PropertyAccessor rather than in the
/// table.
/// </summary>
public class CustomPropertySource : Contracts.EditableRowBase {
internal CustomPropertySource() {
SettingsTable = new DataTable(ImportMessages.bbs());
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bbr() , typeof (bool), "", MappingType.Attribute));
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bbq() , typeof (bool), "", MappingType.Attribute));
// The accessor object is created once per instance and held by the base class; Details returns
// that same object, so edits made through it act on the base's instance.
base.PropertyAccessor = new CustomPropertyAccessor();
}
#region Data Relations
internal DataTable SchemaTable {get {return SettingsTable;}}
#endregion
#region Accessor Methods
public CustomPropertyAccessor Details {get {
return base.PropertyAccessor;}}
public bool IsCompressed {get {

if (!HasRow())			
    return false;

// Get column name
CurrentColumn = ImportMessages.bbr();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return false;
else
    return (bool)Row[CurrentColumn];

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bbr();
// Both branches store the value, so the getter's false default applies only until the property is
// first assigned.
if (value == false) 
	Row[CurrentColumn] = value;
else
	Row[CurrentColumn] = value;
}}
public bool IsVerified {get {

if (!HasRow())			
    return true;

// Get column name
CurrentColumn = ImportMessages.bbq();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return true;
else
    return (bool)Row[CurrentColumn];

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bbq();
// Assigning false stores an explicit false, which the getter then returns instead of its true
// default.
if (value == false) 
	Row[CurrentColumn] = value;
else
	Row[CurrentColumn] = value;
}}
#endregion
}
public partial class MoveRuleTable : Contracts.EditableRowBase {
internal MoveRuleTable() {
SettingsTable = new DataTable(ImportMessages.bbm());
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bbl() , typeof (string), "", MappingType.Attribute));
// The column's DataType is the enum itself, so the MoveMode getter can cast the cell straight back
// to MoveOptions.
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bbk() , typeof (MoveRuleTable.MoveOptions), "", MappingType.Attribute));
// Uses the same ImportMessages.bbj() column name as FlagTable's IsHighlighted, but in this table's
// own DataTable.
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bbj() , typeof (bool), "", MappingType.Attribute));
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bbi() , typeof (bool), "", MappingType.Attribute));
SettingsTable.Columns.Add(new DataColumn(ImportMessages.bbh() , typeof (bool), "", MappingType.Attribute));
}
#region Data Relations
public System.Data.DataTable SchemaTable {get {return SettingsTable;}}
#endregion
#region Accessor Methods
/// <summary>
/// The default comes from Contracts.AppPaths.GetMoveRuleDefault(). Setting "" empties the
/// cell, so the getter then returns that default, not "".
/// </summary>
public string Path {get {

if (!HasRow())			
    return Contracts.AppPaths.GetMoveRuleDefault();

// Get column name
CurrentColumn = ImportMessages.bbl();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return Contracts.AppPaths.GetMoveRuleDefault();
else
    return Row[CurrentColumn].ToString();

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bbl();
if (value == "") 
	Row[CurrentColumn] = DBNull.Value;
else
	Row[CurrentColumn] = value;
}}
public MoveRuleTable.MoveOptions MoveMode {get {

if (!HasRow())			
    return MoveRuleTable.MoveOptions.DoNotMove;

// Get column name
CurrentColumn = ImportMessages.bbk();
// DoNotMove is the result both for a missing row and for an empty cell.
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return MoveRuleTable.MoveOptions.DoNotMove;
else
    return (MoveRuleTable.MoveOptions)Row[CurrentColumn];

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bbk();
// Assigning DoNotMove clears the cell, so only the other modes are stored.
if (value == MoveRuleTable.MoveOptions.DoNotMove) 
	Row[CurrentColumn] = DBNull.Value;
else
	Row[CurrentColumn] = value;
}}
public bool SkipExisting {get {

if (!HasRow())			
    return true;

// Get column name
CurrentColumn = ImportMessages.bbj();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return true;
else
    return (bool)Row[CurrentColumn];

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bbj();
// True and false are both stored, so only a row where this property was never assigned falls back
// to the true default.
if (value == false) 
	Row[CurrentColumn] = value;
else
	Row[CurrentColumn] = value;
}}
public bool KeepSource {get {

if (!HasRow())			
    return true;

// Get column name
CurrentColumn = ImportMessages.bbi();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return true;
else
    return (bool)Row[CurrentColumn];

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bbi();
// As with SkipExisting, an assigned false stays in the cell rather than clearing it.
if (value == false) 
	Row[CurrentColumn] = value;
else
	Row[CurrentColumn] = value;
}}
public bool IsEnabled {get {

if (!HasRow())			
    return true;

// Get column name
CurrentColumn = ImportMessages.bbh();
if (DBNull.Value.Equals(Row[CurrentColumn]))
	return true;
else
    return (bool)Row[CurrentColumn];

}set{

EnsureRow();

// Get column name
CurrentColumn = ImportMessages.bbh();
// Writes true or false explicitly; IsEnabled returns true only from an assigned true, a missing
// row or a never-set cell.
if (value == false) 
	Row[CurrentColumn] = value;
else
	Row[CurrentColumn] = value;
}}
#endregion
}
}
