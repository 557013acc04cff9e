/*
 * Defines two settings records, MetadataImportSettings and ImportOptions, each of which builds an
 * ADO.NET DataTable schema in its constructor and then reads and writes one row of that table
 * through typed properties. Both use SettingsTable, Row, CurrentColumn, HasRow and EnsureRow from
 * SettingsRecord. Every column getter checks HasRow before indexing Row, and every column setter
 * calls EnsureRow first. A DBNull cell makes a getter return its default. Most setters store
 * DBNull, rather than the value, when given that default or an out-of-range number.
 * MetadataImportSettings also holds a file name table and an entry table, both created in its
 * constructor.
 */
using System;
using System.Data;
using ExportContracts;
using Resources;
using Pelvera.Dockit.Importing.Model;
using static Pelvera.Dockit.Importing.Model.FileOptions;
using Pelvera.Dockit.Importing;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Microsoft.SharePoint.Client;

namespace App.Models {

    //Strongly Typed Dataset for ImportSetting----------------------------------------------------

    ///<summary>
    ///Represents an object which is used to represent the settings to be used during import
    ///</summary>
    public partial class MetadataImportSettings : SettingsRecord {

        /// <summary>
        /// Builds the metadata schema: a hidden auto-increment Int32 key, two string columns mapped
        /// as XML elements, and the rest mapped as XML attributes. The enum columns are typed with
        /// the same enums the properties cast to. A getter unboxes with that exact type, so if a
        /// column type here changes, the cast in its property must change with it.
        /// </summary>
        internal MetadataImportSettings() {
            // The table name and every column name come from Messages calls. Each property below
            // must pass the same Messages call used for its column here, or the row indexer will
            // not find the column.
            SettingsTable = new DataTable(Messages.ddq());

            //define the table structure
            DataColumn column = new DataColumn(Messages.ddr(), System.Type.GetType("System.Int32"), "", MappingType.Hidden);
            // AutoIncrement lets the table fill this key in each new row. No property in this
            // class reads or writes this column.
            column.AutoIncrement = true;
            // The column is added before it is used as the primary key, because a DataTable key
            // must be made of columns already in the table.
            SettingsTable.Columns.Add(column);

            // ColumnName and ColumnTitle are the only columns mapped as Element. Every other
            // column except the hidden key is mapped as Attribute.
            SettingsTable.Columns.Add(new DataColumn(Messages.cxz(), System.Type.GetType("System.String"), "", MappingType.Element));
            SettingsTable.Columns.Add(new DataColumn(Messages.cxy(), System.Type.GetType("System.String"), "", MappingType.Element));

            // This column's type is the MetadataOptions enum, so MetadataImportOption stores the
            // enum value itself and unboxes it with a matching cast.
            SettingsTable.Columns.Add(new DataColumn(Messages.cxx(), typeof(Pelvera.Dockit.Importing.Model.MetadataOptions), "", MappingType.Attribute));

            SettingsTable.Columns.Add(new DataColumn(Messages.cxw(), System.Type.GetType("System.String"), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.cxv(), System.Type.GetType("System.String"), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.ddp(), System.Type.GetType("System.String"), "", MappingType.Attribute));
            // Typed as FillInFieldAppendType, so only that enum, or DBNull, belongs in this cell.
            SettingsTable.Columns.Add(new DataColumn(Messages.dph(), typeof(Pelvera.Dockit.Importing.Model.FillInFieldAppendType), "", MappingType.Attribute));

            // This enum type comes from the SharePoint request-management namespace, not the
            // importing model like the columns around it.
            SettingsTable.Columns.Add(new DataColumn(Messages.cya(), typeof(Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.ddm(), typeof(Pelvera.Dockit.Importing.Model.FailSafeActionType), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.ddo(), typeof(Pelvera.Dockit.Importing.Model.ColumnMappingOptions), "", MappingType.Attribute));
            // Boolean column read by ShouldOverwrite.
            SettingsTable.Columns.Add(new DataColumn(Messages.cxt(), System.Type.GetType("System.Boolean"), "", MappingType.Attribute));
            // Boolean column read by ShouldImport. Its getter is the only one in this class
            // wrapped in a try.
            SettingsTable.Columns.Add(new DataColumn(Messages.ddl(), System.Type.GetType("System.Boolean"), "", MappingType.Attribute));

            //set the default key column
            SettingsTable.PrimaryKey = new System.Data.DataColumn[] { column };
            
            // create related objects
            importProfiles = new FileNameTable();
            // importProfiles and fieldMappings are created once here. ImportProfiles and FieldMappings hand out these
            // same instances.
            fieldMappings = new EntryTable();
        }

        /// <summary>
        /// Returns SettingsTable itself, the same instance the properties reach through Row, and
        /// only to code inside this assembly.
        /// </summary>
        internal DataTable Table {
            get {
                return SettingsTable;
            }
        }

        ///<summary>get/set the name of the column</summary>
        public string ColumnName
        {
            // The pattern for every accessor: if HasRow() is false, the
            // getter returns the default without indexing Row.
            get {
                if (!HasRow()) return "";
                // CurrentColumn is an instance field reused by every accessor. It is always assigned right
                // before the indexer reads or writes with it.
                CurrentColumn = Messages.cxz();

                // An unset cell holds DBNull, so the check compares with DBNull.Value. Any stored
                // value is returned through ToString.
                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return "";
                else
                    return Row[CurrentColumn].ToString();
            }
            set {
                // Setters call EnsureRow() before touching
                // Row. Keep that call ahead of the indexer.
                EnsureRow();
                CurrentColumn = Messages.cxz();

                // An empty string is stored as DBNull. Setting "" and never setting the property
                // read back the same: the getter returns "" in both cases.
                if(value == "")
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set the title of the column</summary>
        public string ColumnTitle
        {
            get
            {
                if (!HasRow()) return "";
                CurrentColumn = Messages.cxy();

                // Same DBNull-to-empty rule as ColumnName.
                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return "";
                else
                    return Row[CurrentColumn].ToString();
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.cxy();

                if(value == "")
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set how the metadata is imported</summary>
        public Pelvera.Dockit.Importing.Model.MetadataOptions MetadataImportOption
        {
            get {
                // ImportAll is the default for three cases: no row, a DBNull cell, and a value set
                // to ImportAll, because the setter stores ImportAll as DBNull.
                if (!HasRow()) return Pelvera.Dockit.Importing.Model.MetadataOptions.ImportAll;
                CurrentColumn = Messages.cxx();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return Pelvera.Dockit.Importing.Model.MetadataOptions.ImportAll;
                else
                    return (Pelvera.Dockit.Importing.Model.MetadataOptions)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.cxx();

                // Worked case: setting ImportAll writes DBNull and the getter returns ImportAll.
                // Setting any other member stores that member boxed as the enum, and the getter's
                // cast unboxes it unchanged.
                if (value == Pelvera.Dockit.Importing.Model.MetadataOptions.ImportAll)
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set the name of the attribute</summary>
        public string AttributeName
        {
            get {
                if (!HasRow()) return "";
                CurrentColumn = Messages.cxw();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return "";
                else
                    return (string)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.cxw();
                // Unlike ColumnName, the value is stored as given. An empty string stays ""
                // instead of becoming DBNull, and the getter returns "" in both cases.
                Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set the value of the attribute</summary>
        public string AttributeValue
        {
            get {
                if (!HasRow()) return "";
                CurrentColumn = Messages.cxv();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return "";
                else
                    return (string)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.cxv();
                // Stored as given, the same as AttributeName.
                Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set the namespace of the attribute</summary>
        public string AttributeNamespace
        {
            get {
                if (!HasRow()) return "";
                CurrentColumn = Messages.ddp();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return "";
                else
                    return (string)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.ddp();
                // Stored as given, the same as AttributeName and AttributeValue.
                Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set how values are appended to fill-in fields</summary>
        public Pelvera.Dockit.Importing.Model.FillInFieldAppendType FillInAppendMode
        {
            get {
                // AlwaysAddNewValues is the default for no row and for DBNull. The setter writes
                // that member as DBNull, so it is never stored as a value.
                if (!HasRow()) return Pelvera.Dockit.Importing.Model.FillInFieldAppendType.AlwaysAddNewValues;
                CurrentColumn = Messages.dph();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return Pelvera.Dockit.Importing.Model.FillInFieldAppendType.AlwaysAddNewValues;
                else
                    return (Pelvera.Dockit.Importing.Model.FillInFieldAppendType)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.dph();

                if (value == Pelvera.Dockit.Importing.Model.FillInFieldAppendType.AlwaysAddNewValues)
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set the column mapping option</summary>
        public Pelvera.Dockit.Importing.Model.ColumnMappingOptions ColumnMappingMode
        {
            get {
                // UseDefault is returned for no row and DBNull, and the setter maps UseDefault
                // back to DBNull.
                if (!HasRow()) return Pelvera.Dockit.Importing.Model.ColumnMappingOptions.UseDefault;
                CurrentColumn = Messages.ddo();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return Pelvera.Dockit.Importing.Model.ColumnMappingOptions.UseDefault;
                else
                    return (Pelvera.Dockit.Importing.Model.ColumnMappingOptions)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.ddo();

                if (value == Pelvera.Dockit.Importing.Model.ColumnMappingOptions.UseDefault)
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set how user ids are queried</summary>
        public Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType UserIdQuery
        {
            get {
                // Identity is the default, and the setter writes it as DBNull.
                if (!HasRow()) return Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.Identity;
                CurrentColumn = Messages.cya();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.Identity;
                else
                    return (Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.cya();

                if (value == Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.Identity)
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set the fail-safe action</summary>
        public Pelvera.Dockit.Importing.Model.FailSafeActionType FailSafeAction
        {
            get {
                // UseDefault is the default for this enum as well, handled the same way as
                // ColumnMappingMode.
                if (!HasRow()) return Pelvera.Dockit.Importing.Model.FailSafeActionType.UseDefault;
                CurrentColumn = Messages.ddm();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return Pelvera.Dockit.Importing.Model.FailSafeActionType.UseDefault;
                else
                    return (Pelvera.Dockit.Importing.Model.FailSafeActionType)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.ddm();

                if (value == Pelvera.Dockit.Importing.Model.FailSafeActionType.UseDefault)
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set whether the value is imported</summary>
        public bool ShouldImport
        {
            get {
                try
                {
                    // The try covers both the HasRow check and the read. Any exception in this
                    // block returns true, the same result as no row or DBNull, and not only the
                    // missing-column case named in the catch.
                    if (!HasRow()) return true;
                    CurrentColumn = Messages.ddl();

                    if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                        return true;
                    else
                        return (bool)Row[CurrentColumn];
                }
                catch 
                {
                    //if the column does not exist - probably from a previous
                    //version - send true
                    return true;
                }
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.ddl();
                // Both true and false are stored as themselves. False cannot be stored as DBNull,
                // because DBNull reads back as true.
                Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set whether existing values are overwritten</summary>
        public bool ShouldOverwrite
        {
            get {
                // There is no try here, so unlike ShouldImport, a column missing from the table
                // throws from the indexer instead of returning true.
                if (!HasRow()) return true;
                CurrentColumn = Messages.cxt();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return true;
                else
                    return (bool)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.cxt();
                // As with ShouldImport, false is stored explicitly, since an unset cell reads as
                // true.
                Row[CurrentColumn] = value;
            }
        }

        ///<summary>Gets the related column lookup of these settings</summary>
        public ColumnLookup Mappings
        {
            get {
                // Returns the field as it is. The constructor does not assign it.
                return mappings;
            }
        }

        ///<summary>Gets the related entry table of these settings</summary>
        public EntryTable FieldMappings
        {
            get {
                // Returns the same EntryTable instance that the constructor created.
                return fieldMappings;
            }
        }

        ///<summary>Gets the related file name table of these settings</summary>
        public FileNameTable ImportProfiles
        {
            get {
                // Returns the same FileNameTable instance that the constructor created.
                return importProfiles;
            }
        } 
    }

    //Strongly Typed Dataset for DocumentImportSettings----------------------------------------------------

    ///<summary>
    ///Represents an object which is used to represents the settings to be used for document import
    ///</summary>
    public partial class ImportOptions : SettingsRecord {

        /// <summary>
        /// Builds the document-import schema. Every column is mapped as Attribute, and there is no
        /// key column and no primary key. Unlike MetadataImportSettings, this constructor creates
        /// no related tables.
        /// </summary>
        internal ImportOptions() {
            SettingsTable = new DataTable(Messages.dcu());

            //define the table structure
            SettingsTable.Columns.Add(new DataColumn(Messages.dcs(), typeof(ExistingFileSettingsOptions), "", MappingType.Attribute));
            // Enum-typed column read by CheckedOutUser.
            SettingsTable.Columns.Add(new DataColumn(Messages.dcr(), typeof(CheckedOutUserOptions), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.dcq(), typeof(DocumentStatusOptions), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.dcb(), System.Type.GetType("System.String"), "", MappingType.Attribute));
            // An Int32 column, so the (int) unboxing cast in MajorVersion matches it.
            SettingsTable.Columns.Add(new DataColumn(Messages.dcp(), System.Type.GetType("System.Int32"), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.dco(), System.Type.GetType("System.Boolean"), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.dcn(), System.Type.GetType("System.Boolean"), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.cqv(), System.Type.GetType("System.String"), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.dcm(), System.Type.GetType("System.String"), "", MappingType.Attribute));
            // An Int64 column. MaxFileSize unboxes it with (long), which matches only a stored
            // long.
            SettingsTable.Columns.Add(new DataColumn(Messages.dcl(), System.Type.GetType("System.Int64"), "", MappingType.Attribute));
            // Added after the Int64 column, so column order does not follow property order. The
            // properties below index columns only by name.
            SettingsTable.Columns.Add(new DataColumn(Messages.dct(), typeof(CheckinCommentsOptions), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.dck(), System.Type.GetType("System.String"), "", MappingType.Attribute));
            SettingsTable.Columns.Add(new DataColumn(Messages.dcj(), System.Type.GetType("System.String"), "", MappingType.Attribute));
        }

        /// <summary>
        /// Returns SettingsTable itself, not a copy, and only to code inside this assembly.
        /// </summary>
        internal DataTable Table {
            get {
                return SettingsTable;
            }
        }

        ///<summary>get/set the check-in comments option</summary>
        public CheckinCommentsOptions CheckinComments
        {
            get {
                // None is returned for no row and DBNull, and setting None stores DBNull.
                if (!HasRow()) return CheckinCommentsOptions.None;
                CurrentColumn = Messages.dct();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return CheckinCommentsOptions.None;
                else
                    return (CheckinCommentsOptions)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.dct();

                if (value == CheckinCommentsOptions.None)
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set how existing files are handled</summary>
        public ExistingFileSettingsOptions ExistingFileSettings
        {
            get {
                // DontOverwrite is the default, and the setter stores it as DBNull.
                if (!HasRow()) return ExistingFileSettingsOptions.DontOverwrite;
                CurrentColumn = Messages.dcs();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return ExistingFileSettingsOptions.DontOverwrite;
                else
                    return (ExistingFileSettingsOptions)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.dcs();

                if (value == ExistingFileSettingsOptions.DontOverwrite)
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set how the checked out user is handled</summary>
        public CheckedOutUserOptions CheckedOutUser
        {
            get {
                // LeaveAsIs is the default, and the setter stores it as DBNull.
                if (!HasRow()) return CheckedOutUserOptions.LeaveAsIs;
                CurrentColumn = Messages.dcr();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return CheckedOutUserOptions.LeaveAsIs;
                else
                    return (CheckedOutUserOptions)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.dcr();

                if (value == CheckedOutUserOptions.LeaveAsIs)
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set the status of the imported document</summary>
        public DocumentStatusOptions DocumentStatus
        {
            get {
                // CheckIn is the default for document status, and the setter stores it as DBNull.
                if (!HasRow()) return DocumentStatusOptions.CheckIn;
                CurrentColumn = Messages.dcq();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return DocumentStatusOptions.CheckIn;
                else
                    return (DocumentStatusOptions)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.dcq();

                if (value == DocumentStatusOptions.CheckIn)
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set the title</summary>
        public string Title
        {
            get {
                if (!HasRow()) return "";
                CurrentColumn = Messages.dcb();

                // Same rule as ColumnName: DBNull and an unset cell both read as "".
                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return "";
                else
                    return Row[CurrentColumn].ToString();
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.dcb();

                if(value == "")
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set the major version</summary>
        public int MajorVersion
        {
            get {
                // Zero is the result for no row and for DBNull.
                if (!HasRow()) return 0;
                CurrentColumn = Messages.dcp();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return 0;
                else
                {
                    int majorVersion;
                    // The unboxing cast depends on the column being Int32.
                    majorVersion = (int) Row[CurrentColumn];
                    return majorVersion;
                }
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.dcp();

                // Any value at or below zero is stored as DBNull. For example, setting -3 or 0
                // reads back as 0, and setting 5 stores and reads back 5.
                if (value <= 0) 
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set whether the document is imported as a major version</summary>
        public bool IsMajorVersion
        {
            get {
                // False is the result for no row and for DBNull.
                if (!HasRow()) return false;
                CurrentColumn = Messages.dco();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return false;
                else
                    return (bool)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.dco();

                // False becomes DBNull and true is stored as true. Either way the getter returns
                // what was set, because DBNull reads as false.
                if (value == false) {
                    Row[CurrentColumn] = System.DBNull.Value;
                } else {
                    Row[CurrentColumn] = true;
                }
            }
        }

        ///<summary>get/set whether the document is checked in</summary>
        public bool IsCheckedIn
        {
            get {
                try
                {
                    // Same try pattern as ShouldImport, but the default is false. Any exception
                    // inside the block, including a missing column, returns false.
                    if (!HasRow()) return false;
                    CurrentColumn = Messages.dcn();

                    if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                        return false;
                    else
                        return (bool)Row[CurrentColumn];
                }
                catch 
                {
                    //if the column does not exist - probably from a previous
                    //version - send false
                    return false;
                }
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.dcn();
                // True and false are both stored as themselves. A stored false and an unset cell
                // both read back as false.
                Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set the content type</summary>
        public string ContentType
        {
            get {
                if (!HasRow()) return "";
                CurrentColumn = Messages.cqv();

                // DBNull and an unset cell both read as "", matching the setter's conversion of ""
                // to DBNull.
                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return "";
                else
                    return Row[CurrentColumn].ToString();
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.cqv();

                if(value == "")
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set the default folder</summary>
        public string DefaultFolder
        {
            get {
                // The default is the string returned by Messages.ckh(). It is returned for no row
                // and for a DBNull cell.
                if (!HasRow()) return Messages.ckh();
                CurrentColumn = Messages.dcm();

                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return Messages.ckh();
                else
                    return (string)Row[CurrentColumn];
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.dcm();
                // The value is stored as given. Setting "" keeps an empty string, so the getter
                // returns "" rather than the Messages.ckh() default. Only an unset cell yields the
                // default.
                Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set the maximum file size</summary>
        public long MaxFileSize
        {
            get {
                // Starts at 1. That value is returned for no row, for DBNull, and for any
                // exception in the try, such as a stored value that is not a boxed long.
                long maxFileSize = 1;
                try
                {
                    if (!HasRow()) return maxFileSize;
                    CurrentColumn = Messages.dcl();

                    if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                        return maxFileSize;
                    else
                        maxFileSize = (long)Row[CurrentColumn];
                }
                catch
                {
                    maxFileSize = 1;
                }
                return maxFileSize;
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.dcl();

                // Zero or a negative value is stored as DBNull, which reads back as 1, not as the
                // value set. For example, setting 0 reads 1, and setting 2048 reads 2048.
                if (value <= 0)
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set the target path</summary>
        public string TargetPath
        {
            get {
                if (!HasRow()) return "";
                CurrentColumn = Messages.dck();

                // DBNull reads as "". Setting "" stores DBNull, so an empty path and an unset path
                // look the same.
                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return "";
                else
                    return Row[CurrentColumn].ToString();
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.dck();

                if(value == "")
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

        ///<summary>get/set the source path</summary>
        public string SourcePath
        {
            get {
                if (!HasRow()) return "";
                CurrentColumn = Messages.dcj();

                // Same empty-string and DBNull handling as TargetPath.
                if (System.DBNull.Value.Equals(Row[CurrentColumn]))
                    return "";
                else
                    return Row[CurrentColumn].ToString();
            }
            set {
                EnsureRow();
                CurrentColumn = Messages.dcj();

                if(value == "")
                    Row[CurrentColumn] = System.DBNull.Value;
                else
                    Row[CurrentColumn] = value;
            }
        }

    } //end class ImportOptions

    //end typed dataset ImportSetting
} //end namespace App.Models
