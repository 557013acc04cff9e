/*
 * Wraps a DataTable whose columns hold typed option values, and exposes each column as a property
 * over the current Row inherited from EditableRowBase. The constructor defines the schema, and
 * every property then reads or writes exactly one of those columns. Getters first test HasRow()
 * and map an empty (DBNull) cell to a per-property default. Setters call EnsureRow() and mostly
 * store that default as an empty cell, so only non-default values occupy cells; IsHidden and
 * FolderPath store whatever they are given. Every accessor assigns CurrentColumn before it indexes
 * Row, so that shared field names the column of the most recent access.
 */
namespace Export.Data {
    using System;
    using System.Data;
    
    
    public partial class BufferingSettings : global::Contracts.EditableRowBase {
        
        internal BufferingSettings() {
            // The table is named by FieldNames.bbg(), and the column names below also come from
            // FieldNames. A property and its column must use the same FieldNames call, or
            // Row[CurrentColumn] will address a column that does not exist.
            this.SettingsTable = new global::System.Data.DataTable(FieldNames.bbg());
            // Each column is created with an empty namespace and MappingType.Attribute, so XML
            // written from this table carries every value as an attribute of the row element. The
            // column types must match the casts in the getters: a DataRow converts an assigned
            // value to its column's DataType, and the getters unbox straight to that type.
            SettingsTable.Columns.Add(new System.Data.DataColumn(FieldNames.bbe(), typeof(global::Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions), "", System.Data.MappingType.Attribute));
            SettingsTable.Columns.Add(new System.Data.DataColumn(FieldNames.bbd(), typeof(global::Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions), "", System.Data.MappingType.Attribute));
            SettingsTable.Columns.Add(new System.Data.DataColumn(FieldNames.bbc(), typeof(global::Pelvera.Dockit.Importing.Model.FileOptions.DocumentStatusOptions), "", System.Data.MappingType.Attribute));
            SettingsTable.Columns.Add(new System.Data.DataColumn(FieldNames.bbb(), typeof(string), "", System.Data.MappingType.Attribute));
            SettingsTable.Columns.Add(new System.Data.DataColumn(FieldNames.bba(), typeof(int), "", System.Data.MappingType.Attribute));
            SettingsTable.Columns.Add(new System.Data.DataColumn(FieldNames.baz(), typeof(bool), "", System.Data.MappingType.Attribute));
            SettingsTable.Columns.Add(new System.Data.DataColumn(FieldNames.bay(), typeof(bool), "", System.Data.MappingType.Attribute));
            SettingsTable.Columns.Add(new System.Data.DataColumn(FieldNames.bax(), typeof(string), "", System.Data.MappingType.Attribute));
            SettingsTable.Columns.Add(new System.Data.DataColumn(FieldNames.bav(), typeof(string), "", System.Data.MappingType.Attribute));
            SettingsTable.Columns.Add(new System.Data.DataColumn(FieldNames.bau(), typeof(long), "", System.Data.MappingType.Attribute));
            // The CheckinComments column is added here, after the revision column, even though its
            // property comes first below. Column order only fixes the table's column sequence; the
            // properties look columns up by name.
            SettingsTable.Columns.Add(new System.Data.DataColumn(FieldNames.bbf(), typeof(global::Pelvera.Dockit.Importing.Model.FileOptions.CheckinCommentsOptions), "", System.Data.MappingType.Attribute));
            SettingsTable.Columns.Add(new System.Data.DataColumn(FieldNames.bat(), typeof(string), "", System.Data.MappingType.Attribute));
            SettingsTable.Columns.Add(new System.Data.DataColumn(FieldNames.bas(), typeof(string), "", System.Data.MappingType.Attribute));
        }

        /// <summary>
        /// Hands out the reference to SettingsTable, not a copy, so changes a caller makes to the
        /// returned table are seen by these properties.
        /// </summary>
        internal global::System.Data.DataTable Table {
            get {
                return SettingsTable;
            }
        }
        
        public global::Pelvera.Dockit.Importing.Model.FileOptions.CheckinCommentsOptions CheckinComments {
            get {
                // When HasRow() returns false, every getter returns its
                // default without touching the row.
                if (!(HasRow())) {
                    return global::Pelvera.Dockit.Importing.Model.FileOptions.CheckinCommentsOptions.None;
                }
                // CurrentColumn is set before Row is indexed, so the base class field always names
                // the column being read or written.
                CurrentColumn = FieldNames.bbf();
                // Without this check, unboxing DBNull.Value to the enum type would throw
                // InvalidCastException. An empty cell reads back as None instead.
                if ((System.DBNull.Value.Equals(Row[CurrentColumn]))) {
                    return global::Pelvera.Dockit.Importing.Model.FileOptions.CheckinCommentsOptions.None;
                }
                return ((global::Pelvera.Dockit.Importing.Model.FileOptions.CheckinCommentsOptions)(Row[CurrentColumn]));
            }
            set {
                // Setters go through EnsureRow(), while getters only test HasRow() and return
                // defaults; only writing takes the EnsureRow() path.
                EnsureRow();
                CurrentColumn = FieldNames.bbf();
                // Any member whose integer value is 0 is stored as an empty cell and reads back as
                // None. A nonzero member such as one with value 2 is stored as-is and unboxed
                // unchanged.
                if ((((int)(value)) == 0)) {
                    Row[CurrentColumn] = global::System.Convert.DBNull;
                }
                else {
                    Row[CurrentColumn] = value;
                }
            }
        }
        
        public global::Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions ExistingFileSettings {
            get {
                if (!(HasRow())) {
                    return global::Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions.DontOverwrite;
                }
                CurrentColumn = FieldNames.bbe();
                if ((System.DBNull.Value.Equals(Row[CurrentColumn]))) {
                    return global::Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions.DontOverwrite;
                }
                return ((global::Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions)(Row[CurrentColumn]));
            }
            set {
                EnsureRow();
                CurrentColumn = FieldNames.bbe();
                // As with CheckinComments, an integer-zero member is kept as an empty cell, which
                // the getter reports as DontOverwrite.
                if ((((int)(value)) == 0)) {
                    Row[CurrentColumn] = global::System.Convert.DBNull;
                }
                else {
                    Row[CurrentColumn] = value;
                }
            }
        }
        
        public global::Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions CheckedOutUser {
            get {
                if (!(HasRow())) {
                    return global::Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.LeaveAsIs;
                }
                CurrentColumn = FieldNames.bbd();
                if ((System.DBNull.Value.Equals(Row[CurrentColumn]))) {
                    return global::Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.LeaveAsIs;
                }
                return ((global::Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions)(Row[CurrentColumn]));
            }
            set {
                EnsureRow();
                CurrentColumn = FieldNames.bbd();
                // An integer-zero member becomes an empty cell, which reads back as LeaveAsIs.
                if ((((int)(value)) == 0)) {
                    Row[CurrentColumn] = global::System.Convert.DBNull;
                }
                else {
                    Row[CurrentColumn] = value;
                }
            }
        }
        
        /// <summary>
        /// An empty cell reads as CheckIn, and the setter stores CheckIn as an empty cell, so
        /// CheckIn survives a round trip. When HasRow() returns false, this
        /// getter returns CheckIn too.
        /// </summary>
        public global::Pelvera.Dockit.Importing.Model.FileOptions.DocumentStatusOptions DocumentStatus {
            get {
                if (!(HasRow())) {
                    return global::Pelvera.Dockit.Importing.Model.FileOptions.DocumentStatusOptions.CheckIn;
                }
                CurrentColumn = FieldNames.bbc();
                if ((System.DBNull.Value.Equals(Row[CurrentColumn]))) {
                    return global::Pelvera.Dockit.Importing.Model.FileOptions.DocumentStatusOptions.CheckIn;
                }
                return ((global::Pelvera.Dockit.Importing.Model.FileOptions.DocumentStatusOptions)(Row[CurrentColumn]));
            }
            set {
                EnsureRow();
                CurrentColumn = FieldNames.bbc();
                // Unlike the other enum setters, this compares against the named member CheckIn
                // rather than the integer 0. The member that is blanked is therefore fixed by name
                // whatever its number.
                if ((value == global::Pelvera.Dockit.Importing.Model.FileOptions.DocumentStatusOptions.CheckIn)) {
                    Row[CurrentColumn] = global::System.Convert.DBNull;
                }
                else {
                    Row[CurrentColumn] = value;
                }
            }
        }
        
        public string Label {
            get {
                if (!(HasRow())) {
                    return "";
                }
                CurrentColumn = FieldNames.bbb();
                if ((System.DBNull.Value.Equals(Row[CurrentColumn]))) {
                    return "";
                }
                // The string getters use ToString() on the cell, so any stored non-null object
                // comes back as text.
                return Row[CurrentColumn].ToString();
            }
            set {
                EnsureRow();
                CurrentColumn = FieldNames.bbb();
                // Only the exact empty string is blanked. For example, setting "" leaves an empty
                // cell and reads back as "", while " " is stored and read as " ".
                if ((((string)(value)) == "")) {
                    Row[CurrentColumn] = global::System.Convert.DBNull;
                }
                else {
                    Row[CurrentColumn] = value;
                }
            }
        }
        
        public int Version {
            get {
                if (!(HasRow())) {
                    return 0;
                }
                CurrentColumn = FieldNames.bba();
                if ((System.DBNull.Value.Equals(Row[CurrentColumn]))) {
                    return 0;
                }
                int i = 0;
                // This is a direct unbox, which relies on the column being typed int. A value of
                // another boxed numeric type in the cell would throw here.
                i = ((int)(Row[CurrentColumn]));
                return i;
            }
            set {
                EnsureRow();
                CurrentColumn = FieldNames.bba();
                // Zero and negatives collapse to an empty cell. Setting -3 reads back 0; setting 5
                // stores and reads 5.
                if ((value <= 0)) {
                    Row[CurrentColumn] = global::System.Convert.DBNull;
                }
                else {
                    Row[CurrentColumn] = value;
                }
            }
        }
        
        public bool IsPublished {
            get {
                if (!(HasRow())) {
                    return false;
                }
                CurrentColumn = FieldNames.baz();
                if ((System.DBNull.Value.Equals(Row[CurrentColumn]))) {
                    return false;
                }
                return ((bool)(Row[CurrentColumn]));
            }
            set {
                EnsureRow();
                CurrentColumn = FieldNames.baz();
                // False is stored as an empty cell and true as a boxed true, so a cell holding
                // false never arises from this setter.
                if ((value == false)) {
                    Row[CurrentColumn] = global::System.Convert.DBNull;
                }
                else {
                    Row[CurrentColumn] = ((bool)(true));
                }
            }
        }
        
        public bool IsHidden {
            get {
                // Any exception from HasRow() or from reading the cell, including a failed bool
                // unbox, is swallowed and reported as false.
                try  {
                    if (!(HasRow())) {
                        return false;
                    }
                    CurrentColumn = FieldNames.bay();
                    if ((System.DBNull.Value.Equals(Row[CurrentColumn]))) {
                        return false;
                    }
                    return ((bool)(Row[CurrentColumn]));
                }
                catch  {
                    return false;
                }
            }
            set {
                EnsureRow();
                CurrentColumn = FieldNames.bay();
                // Unlike IsPublished, false is written into the cell rather than blanked. The row
                // can therefore tell "set to false" from "never set", although the getter returns
                // false for both.
                Row[CurrentColumn] = ((bool)(value));
            }
        }
        
        public string Author {
            get {
                if (!(HasRow())) {
                    return "";
                }
                CurrentColumn = FieldNames.bax();
                if ((System.DBNull.Value.Equals(Row[CurrentColumn]))) {
                    return "";
                }
                return Row[CurrentColumn].ToString();
            }
            set {
                EnsureRow();
                CurrentColumn = FieldNames.bax();
                if ((((string)(value)) == "")) {
                    Row[CurrentColumn] = global::System.Convert.DBNull;
                }
                else {
                    Row[CurrentColumn] = ((string)(value));
                }
            }
        }
        
        /// <summary>
        /// An empty cell, or a false HasRow(), yields FieldNames.baw(). The
        /// setter does not turn "" into an empty cell, so a stored "" reads back as "", not as that
        /// default.
        /// </summary>
        public string FolderPath {
            get {
                if (!(HasRow())) {
                    return FieldNames.baw();
                }
                CurrentColumn = FieldNames.bav();
                if ((System.DBNull.Value.Equals(Row[CurrentColumn]))) {
                    return FieldNames.baw();
                }
                // Because the setter stores values as given, a stored "" comes back as "" here
                // rather than falling through to the FieldNames.baw() default.
                return ((string)(Row[CurrentColumn]));
            }
            set {
                EnsureRow();
                CurrentColumn = FieldNames.bav();
                // No default is blanked here; whatever string is passed in is assigned to the cell
                // directly.
                Row[CurrentColumn] = ((string)(value));
            }
        }
        
        public long Revision {
            get {
                // Revision defaults to 1 on three routes: no row, an empty cell, or any exception
                // while reading or unboxing the cell.
                long i = ((long)(1));
                try  {
                    if (!(HasRow())) {
                        return ((long)(1));
                    }
                    CurrentColumn = FieldNames.bau();
                    if ((System.DBNull.Value.Equals(Row[CurrentColumn]))) {
                        return ((long)(1));
                    }
                    i = ((long)(Row[CurrentColumn]));
                }
                catch  {
                    i = ((long)(1));
                }
                return i;
            }
            set {
                EnsureRow();
                CurrentColumn = FieldNames.bau();
                // Zero and negatives become an empty cell, which reads back as 1, not as the value
                // set. Setting 0 reads 1, setting 1 stores and reads 1, and setting 7 reads 7.
                if ((value <= 0)) {
                    Row[CurrentColumn] = global::System.Convert.DBNull;
                }
                else {
                    Row[CurrentColumn] = value;
                }
            }
        }
        
        public string Keywords {
            get {
                if (!(HasRow())) {
                    return "";
                }
                CurrentColumn = FieldNames.bat();
                if ((System.DBNull.Value.Equals(Row[CurrentColumn]))) {
                    return "";
                }
                return Row[CurrentColumn].ToString();
            }
            set {
                EnsureRow();
                CurrentColumn = FieldNames.bat();
                // The same rule as Label applies: only "" is blanked, and every other string is
                // stored unchanged.
                if ((((string)(value)) == "")) {
                    Row[CurrentColumn] = global::System.Convert.DBNull;
                }
                else {
                    Row[CurrentColumn] = value;
                }
            }
        }
        
        public string Category {
            get {
                if (!(HasRow())) {
                    return "";
                }
                CurrentColumn = FieldNames.bas();
                if ((System.DBNull.Value.Equals(Row[CurrentColumn]))) {
                    return "";
                }
                return Row[CurrentColumn].ToString();
            }
            set {
                EnsureRow();
                CurrentColumn = FieldNames.bas();
                // The same rule applies again: an empty string leaves the cell empty and reads
                // back as "".
                if ((((string)(value)) == "")) {
                    Row[CurrentColumn] = global::System.Convert.DBNull;
                }
                else {
                    Row[CurrentColumn] = value;
                }
            }
        }
    }
}
