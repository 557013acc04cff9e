/*
 * Keeps one row of import settings in a DataTable whose columns are all defined in the
 * constructor, and exposes each column as a typed property. Each accessor gets its column name
 * from an ImportMessages call, puts it in a shared field, and indexes the base class's Row with
 * that name, so the position of a column never matters. Most setters turn the property's default
 * into DBNull and getters turn DBNull back into the same default. The mapping type given to each
 * column decides how DataTable XML output shapes it: the key column is left out, two string
 * columns become child elements and the others become attributes. A ChoiceProvider and a
 * StringTable are created once per instance and handed out by reference.
 */
namespace Export.Data {
    
    
    /// <summary>
    /// Typed wrapper over one row of import settings, read and written through
    /// Row by column name. Most value properties follow one rule. A missing
    /// value (DBNull) reads back as the property's default, and writing that default stores DBNull.
    /// So a column normally holds either DBNull or a non-default value. The properties that break
    /// this rule say so below.
    /// </summary>
    public class DocumentMetadataRow : global::Contracts.EditableRowBase {
        
        /// <summary>
        /// Holds the column name for whichever accessor is running. Each getter and setter assigns
        /// it before it indexes Row, so no accessor depends on what an earlier call left here. A
        /// new accessor must keep the same order: assign the name first, then index.
        /// </summary>
        private string columnName;
        
        /// <summary>
        /// Created once in the constructor and returned by ValueSource. No member of this class
        /// assigns it again, so every ValueSource call returns this same instance.
        /// </summary>
        private ChoiceProvider choiceProvider;
        
        /// <summary>
        /// Has the same lifetime as choiceProvider: it is built in the constructor, returned by
        /// DefaultSource, and never replaced by this class.
        /// </summary>
        private StringTable stringTable;
        
        /// <summary>
        /// Internal, so only code in this assembly can create the wrapper. The constructor sets up
        /// the schema in order: it assigns SettingsTable, adds the key column, adds each typed
        /// column, sets the primary key, and then creates the two helper objects. Properties later
        /// index Row by the names added here, so a column that a property uses must be added in
        /// this constructor under the same ImportMessages call.
        /// </summary>
        internal DocumentMetadataRow() {
            // The table name is the value returned by ImportMessages.baj(). Each column below gets
            // its name from its own ImportMessages call, and that returned name is the only link
            // between a column and the property that reads it.
            this.SettingsTable = new global::System.Data.DataTable(ImportMessages.baj());
            // The key column is typed int and mapped as Hidden, so DataTable XML output leaves it
            // out. Its name comes from ImportMessages.л(). No property in this class reads or
            // writes it.
            global::System.Data.DataColumn keyColumn = new global::System.Data.DataColumn(ImportMessages.л(), typeof(int), null, global::System.Data.MappingType.Hidden);
            // With AutoIncrement on, the table fills in this column when a row is added. It starts
            // at the DataColumn default seed of 0 and steps by 1, so the first three rows added
            // get keys 0, 1 and 2 without callers setting them.
            keyColumn.AutoIncrement = true;
            this.SettingsTable.Columns.Add(keyColumn);
            // An enum column is typed with the enum itself, so a property setter stores the enum
            // value and its getter's cast unboxes it back. The Attribute mapping makes DataTable
            // XML output write the value as an attribute of the row element. Columns are added
            // here in a different order from the properties below; that is harmless because
            // properties reach columns only by name.
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.bai(), typeof(global::Pelvera.DocKIT.Controls.ContentTypeOptions), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.bah(), typeof(string), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.bag(), typeof(global::Pelvera.DocKIT.Controls.ContentTypeOptions), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.baf(), typeof(string), null, global::System.Data.MappingType.Attribute));
            // This column (bae) and bab are typed ContentApprovalStatusOptions. Their properties
            // treat the value 5, not 0, as the default that becomes DBNull.
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.bae(), typeof(global::Pelvera.DocKIT.Controls.ContentApprovalStatusOptions), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.bad(), typeof(string), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.bac(), typeof(string), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.bab(), typeof(global::Pelvera.DocKIT.Controls.ContentApprovalStatusOptions), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.baa(), typeof(string), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azz(), typeof(string), null, global::System.Data.MappingType.Attribute));
            // The bool columns are azv, azy, azp, azs, azh, azk, azc, cxy, ayq and ayp. Their
            // setters turn false into DBNull and store true as true, except the setter for ayp
            // (IsMetadataHidden), which stores false as well. A DBNull read gives false for each
            // of them.
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azv(), typeof(bool), null, global::System.Data.MappingType.Attribute));
            // SystemDateUpdateOptions columns are azu, azx, azo and azr. Each is read by a
            // ...DateUpdate property whose default is 0. Each sits beside a string ...DateSource
            // column and a bool Is...DateUpdated column, and every one of those has its own
            // setter.
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azu(), typeof(global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azt(), typeof(string), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azy(), typeof(bool), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azx(), typeof(global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azw(), typeof(string), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azp(), typeof(bool), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azo(), typeof(global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azn(), typeof(string), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azs(), typeof(bool), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azr(), typeof(global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azq(), typeof(string), null, global::System.Data.MappingType.Attribute));
            // azm and azl are read by ReviewNote and ReviewOwner. Their setters write the value as
            // given, so "" is stored as "" rather than being turned into DBNull.
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azm(), typeof(string), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azl(), typeof(string), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azh(), typeof(bool), null, global::System.Data.MappingType.Attribute));
            // SystemUserUpdateOptions columns are azg, azj, azb and aze. Their properties
            // (EditorUpdate, OwnerUpdate, ContributorUpdate, ApproverUpdate) treat 0 as the
            // default that becomes DBNull.
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azg(), typeof(global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azf(), typeof(string), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azk(), typeof(bool), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azj(), typeof(global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azi(), typeof(string), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azc(), typeof(bool), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azb(), typeof(global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.aza(), typeof(string), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.cxy(), typeof(bool), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.aze(), typeof(global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.azd(), typeof(string), null, global::System.Data.MappingType.Attribute));
            // Two columns share the UserIDQueryType type: ayx, read by UserIdQueryType, and ayw,
            // read by SecondaryUserIdQueryType. Both use 0 as their default, and setting one
            // leaves the other unchanged.
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.ayx(), typeof(global::Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.ayw(), typeof(global::Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType), null, global::System.Data.MappingType.Attribute));
            // The FailSafeActionType column's property uses the named member UseDefault as its
            // default instead of a cast number. The DBNull mapping therefore follows that member's
            // value.
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.ayz(), typeof(global::Pelvera.Dockit.Importing.Model.FailSafeActionType), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.ayy(), typeof(string), null, global::System.Data.MappingType.Attribute));
            // Element mapping makes DataTable XML output write this value as a child element of
            // the row, not as an attribute. Only this column (ElementName) and the next one
            // (ElementTitle) use Element mapping.
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.ayv(), typeof(string), null, global::System.Data.MappingType.Element));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.ayu(), typeof(string), null, global::System.Data.MappingType.Element));
            // The MetadataOptions column's default is ImportAll. The string columns ays and ayr
            // that follow are written as given by their setters, like azm and azl.
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.ayt(), typeof(global::Pelvera.Dockit.Importing.Model.MetadataOptions), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.ays(), typeof(string), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.ayr(), typeof(string), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.ayq(), typeof(bool), null, global::System.Data.MappingType.Attribute));
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.ayp(), typeof(bool), null, global::System.Data.MappingType.Attribute));
            // The FillInFieldAppendType column, last of the typed columns. Its property treats
            // UseSharePointDefault as the value to store as DBNull.
            this.SettingsTable.Columns.Add(new global::System.Data.DataColumn(ImportMessages.ayo(), typeof(global::Pelvera.Dockit.Importing.Model.FillInFieldAppendType), null, global::System.Data.MappingType.Attribute));
            // Making the auto-increment column the primary key means the table rejects a second
            // row with the same key value. It also lets key lookups on the table go through this
            // column.
            this.SettingsTable.PrimaryKey = new global::System.Data.DataColumn[] {
                    keyColumn};
            // Both helper objects are created only after the schema is complete. They stay with
            // this wrapper for its whole life.
            this.choiceProvider = new ChoiceProvider();
            this.stringTable = new StringTable();
        }
        
        /// <summary>
        /// Returns the SettingsTable reference itself, not a copy. Rows or schema changed through
        /// it are the same data every property here reads.
        /// </summary>
        internal global::System.Data.DataTable SchemaTable {
            get {
                return this.SettingsTable;
            }
        }

        /// <summary>
        /// Backed by column bai with default (ContentTypeOptions)0. For example, setting
        /// (ContentTypeOptions)2 stores 2 and reads back 2. Setting 0 stores DBNull, and a later
        /// read takes the DBNull branch and returns 0. An unset column and an explicit 0 therefore
        /// look the same to callers.
        /// </summary>
        public global::Pelvera.DocKIT.Controls.ContentTypeOptions ContentType {
            get {
                // When base.HasRow() returns false, the row is not read and
                // the default is returned. Every getter in this class opens with this check and
                // returns the same default as its DBNull branch.
                if ((base.HasRow() == false)) {
                    return ((global::Pelvera.DocKIT.Controls.ContentTypeOptions)(0));
                }
                // The getter and setter of one property must call the same ImportMessages method,
                // here bai. Otherwise a value written to one column would be read from another.
                this.columnName = ImportMessages.bai();
                // DBNull.Value.Equals is true only for the DBNull singleton. Any other stored
                // object goes to the cast in the else branch.
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return ((global::Pelvera.DocKIT.Controls.ContentTypeOptions)(0));
                }
                else {
                    // The cast unboxes the stored object to ContentTypeOptions. This works because
                    // the setter stores the enum value itself into an enum-typed column.
                    return ((global::Pelvera.DocKIT.Controls.ContentTypeOptions)(this.Row[this.columnName]));
                }
            }
            set {
                // Every setter calls base.EnsureRow() before it touches the row.
                // A new setter should keep that call first.
                base.EnsureRow();
                this.columnName = ImportMessages.bai();
                // Only the default value is turned into DBNull. Convert.DBNull is the same
                // DBNull.Value singleton the getter tests for. DataTable XML output leaves DBNull
                // values out, so a property set to its default does not appear in the row's XML.
                if ((value == ((global::Pelvera.DocKIT.Controls.ContentTypeOptions)(0)))) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column bah, with "" as the default. Setting "" stores DBNull and reads back
        /// "". Setting "Memo" stores "Memo" and reads back "Memo". A null value fails the == ""
        /// test, so it is passed to Row as null and is not turned into DBNull here.
        /// </summary>
        public string ContentTypeName {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.bah();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.bah();
                // string == is an ordinal comparison with "", so only the empty string counts as
                // the default. A value of " " is stored as it is and reads back as " ".
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Same rule as ContentType, but on column bag, so the two properties are independent.
        /// Setting ContentType to 3 leaves ParentContentType reading 0 until bag itself is written.
        /// </summary>
        public global::Pelvera.DocKIT.Controls.ContentTypeOptions ParentContentType {
            get {
                if ((base.HasRow() == false)) {
                    return ((global::Pelvera.DocKIT.Controls.ContentTypeOptions)(0));
                }
                this.columnName = ImportMessages.bag();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return ((global::Pelvera.DocKIT.Controls.ContentTypeOptions)(0));
                }
                else {
                    return ((global::Pelvera.DocKIT.Controls.ContentTypeOptions)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.bag();
                if ((value == ((global::Pelvera.DocKIT.Controls.ContentTypeOptions)(0)))) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column baf. A value such as "Base" is stored and read back unchanged, while ""
        /// clears the column to DBNull. The value is not checked against ParentContentType.
        /// </summary>
        public string ParentContentTypeName {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.baf();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.baf();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column bae. Its default is (ContentApprovalStatusOptions)5, not 0. Setting 5
        /// stores DBNull and reads back 5. Setting 0 counts as a non-default value, so 0 is stored
        /// and read back as 0. A row with nothing in bae reads 5.
        /// </summary>
        public global::Pelvera.DocKIT.Controls.ContentApprovalStatusOptions ApprovalStatus {
            get {
                if ((base.HasRow() == false)) {
                    // The 5 here must match the 5 in the DBNull branch and in the setter. If only
                    // the getter's DBNull branch returned 0, a value of 5 would be stored as
                    // DBNull and read back as 0.
                    return ((global::Pelvera.DocKIT.Controls.ContentApprovalStatusOptions)(5));
                }
                this.columnName = ImportMessages.bae();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return ((global::Pelvera.DocKIT.Controls.ContentApprovalStatusOptions)(5));
                }
                else {
                    return ((global::Pelvera.DocKIT.Controls.ContentApprovalStatusOptions)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.bae();
                // Compared with the cast 5, so value 5 is stored as DBNull and every other value,
                // 0 included, goes into the column.
                if ((value == ((global::Pelvera.DocKIT.Controls.ContentApprovalStatusOptions)(5)))) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column bad, using the empty-string rule: "" becomes DBNull and reads back "",
        /// and any other non-null string is stored as given. It is independent of the enum in
        /// ApprovalStatus.
        /// </summary>
        public string ApprovalStatusName {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.bad();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.bad();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column bac, separate from PreviousApprovalNote (baa). Writing one note leaves
        /// the other unchanged.
        /// </summary>
        public string ApprovalStatusNote {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.bac();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.bac();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column bab, with the same default 5 as ApprovalStatus. Setting ApprovalStatus
        /// does not copy anything into this column, and the reverse is also true.
        /// </summary>
        public global::Pelvera.DocKIT.Controls.ContentApprovalStatusOptions PreviousApprovalStatus {
            get {
                if ((base.HasRow() == false)) {
                    return ((global::Pelvera.DocKIT.Controls.ContentApprovalStatusOptions)(5));
                }
                this.columnName = ImportMessages.bab();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return ((global::Pelvera.DocKIT.Controls.ContentApprovalStatusOptions)(5));
                }
                else {
                    return ((global::Pelvera.DocKIT.Controls.ContentApprovalStatusOptions)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.bab();
                if ((value == ((global::Pelvera.DocKIT.Controls.ContentApprovalStatusOptions)(5)))) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column baa, using the empty-string rule. Setting "Approved earlier" stores it,
        /// and setting "" puts DBNull back.
        /// </summary>
        public string PreviousApprovalNote {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.baa();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.baa();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azz. "" and DBNull read the same, so clearing the description by
        /// setting "" leaves no value in the column.
        /// </summary>
        public string Description {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.azz();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azz();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column azy. Setting true stores true. Setting false stores DBNull, and a later
        /// read returns false through the DBNull branch.
        /// </summary>
        public bool IsInherited {
            get {
                if ((base.HasRow() == false)) {
                    return false;
                }
                this.columnName = ImportMessages.azy();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return false;
                }
                else {
                    // The cast unboxes the stored bool. Through this setter the column holds only
                    // true or DBNull, so this branch returns true unless false was put in some
                    // other way, such as through SchemaTable.
                    return ((bool)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azy();
                // Only false is turned into DBNull, so the column's only stored non-null value is
                // true.
                if ((value == false)) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azx, with default (SystemDateUpdateOptions)0. Any other value is stored
        /// as the enum and unboxed on read. Its related source and flag live in azw and azv and are
        /// set separately.
        /// </summary>
        public global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions CreatedDateUpdate {
            get {
                if ((base.HasRow() == false)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(0));
                }
                this.columnName = ImportMessages.azx();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(0));
                }
                else {
                    return ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azx();
                if ((value == ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(0)))) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azw, using the empty-string rule. The setter does not look at
        /// CreatedDateUpdate, so a source can be stored while the option is still 0.
        /// </summary>
        public string CreatedDateSource {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.azw();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azw();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column azv. Setting CreatedDateUpdate to a non-zero value does not set this
        /// flag; each property is written on its own. true is stored and false becomes DBNull.
        /// </summary>
        public bool IsCreatedDateUpdated {
            get {
                if ((base.HasRow() == false)) {
                    return false;
                }
                this.columnName = ImportMessages.azv();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return false;
                }
                else {
                    return ((bool)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azv();
                if ((value == false)) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azu, with default 0. For example, setting (SystemDateUpdateOptions)1
        /// stores 1 and reads back 1. Setting 0 clears the column to DBNull.
        /// </summary>
        public global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions ModifiedDateUpdate {
            get {
                if ((base.HasRow() == false)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(0));
                }
                this.columnName = ImportMessages.azu();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(0));
                }
                else {
                    return ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azu();
                if ((value == ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(0)))) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azt, using the empty-string rule. Its value is independent of
        /// ModifiedDateUpdate and IsModifiedDateUpdated.
        /// </summary>
        public string ModifiedDateSource {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.azt();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azt();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column azs. true is stored and false becomes DBNull. A row never written here
        /// reads false.
        /// </summary>
        public bool IsModifiedDateUpdated {
            get {
                if ((base.HasRow() == false)) {
                    return false;
                }
                this.columnName = ImportMessages.azs();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return false;
                }
                else {
                    return ((bool)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azs();
                if ((value == false)) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azr, with default 0. It is paired by name with ExpiryDateSource (azq)
        /// and IsExpiryDateUpdated (azp), but no setter here writes more than its own column.
        /// </summary>
        public global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions ExpiryDateUpdate {
            get {
                if ((base.HasRow() == false)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(0));
                }
                this.columnName = ImportMessages.azr();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(0));
                }
                else {
                    return ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azr();
                if ((value == ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(0)))) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azq, using the empty-string rule: "" becomes DBNull and any other
        /// non-null string is stored as given.
        /// </summary>
        public string ExpiryDateSource {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.azq();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azq();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column azp. The true-or-DBNull rule applies, so reading false cannot tell an
        /// unwritten flag from one set to false.
        /// </summary>
        public bool IsExpiryDateUpdated {
            get {
                if ((base.HasRow() == false)) {
                    return false;
                }
                this.columnName = ImportMessages.azp();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return false;
                }
                else {
                    return ((bool)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azp();
                if ((value == false)) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azo, with default 0. Non-zero values are stored as the enum and unboxed
        /// by the getter's cast.
        /// </summary>
        public global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions ReviewDateUpdate {
            get {
                if ((base.HasRow() == false)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(0));
                }
                this.columnName = ImportMessages.azo();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(0));
                }
                else {
                    return ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azo();
                if ((value == ((global::Pelvera.DocKIT.Controls.SystemDateUpdateOptions)(0)))) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azn, using the empty-string rule, like the other ...DateSource
        /// properties.
        /// </summary>
        public string ReviewDateSource {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.azn();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azn();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azm. The getter maps DBNull to "" like the other string getters, but
        /// the setter works differently.
        /// </summary>
        public string ReviewNote {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.azm();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            // This setter writes the value into azm with no "" check. Setting "" stores "", so the
            // column no longer holds DBNull. Reads return "" either way. Code that tests the
            // column for DBNull directly, for example through SchemaTable, will tell the two cases
            // apart.
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azm();
                this.Row[this.columnName] = value;
            }
        }
        
        /// <summary>
        /// Backed by column azl. The getter follows the usual DBNull-to-"" mapping.
        /// </summary>
        public string ReviewOwner {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.azl();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            // As with ReviewNote, the value goes into azl as given. "" is stored as "", not
            // DBNull, and a null value is passed on to Row unchanged.
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azl();
                this.Row[this.columnName] = value;
            }
        }

        /// <summary>
        /// Backed by column azk. true is stored and false becomes DBNull. It is set independently
        /// of ReviewOwner, so the flag can be true while ReviewOwner reads "".
        /// </summary>
        public bool IsReviewOwnerUpdated {
            get {
                if ((base.HasRow() == false)) {
                    return false;
                }
                this.columnName = ImportMessages.azk();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return false;
                }
                else {
                    return ((bool)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azk();
                if ((value == false)) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column azj, with default (SystemUserUpdateOptions)0. Setting 0 clears the
        /// column, and any other value is stored and unboxed on read.
        /// </summary>
        public global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions OwnerUpdate {
            get {
                if ((base.HasRow() == false)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(0));
                }
                this.columnName = ImportMessages.azj();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(0));
                }
                else {
                    return ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azj();
                if ((value == ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(0)))) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azi, using the empty-string rule. The setter does not check
        /// OwnerUpdate.
        /// </summary>
        public string OwnerSource {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.azi();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azi();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azh. false becomes DBNull, so a stored value here is only ever true
        /// when set through this property.
        /// </summary>
        public bool IsOwnerUpdated {
            get {
                if ((base.HasRow() == false)) {
                    return false;
                }
                this.columnName = ImportMessages.azh();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return false;
                }
                else {
                    return ((bool)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azh();
                if ((value == false)) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column azg, with default 0, following the same rule as OwnerUpdate on its own
        /// column.
        /// </summary>
        public global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions EditorUpdate {
            get {
                if ((base.HasRow() == false)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(0));
                }
                this.columnName = ImportMessages.azg();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(0));
                }
                else {
                    return ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azg();
                if ((value == ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(0)))) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azf, using the empty-string rule. For example, setting "Creator" stores
        /// it, and setting "" puts DBNull back.
        /// </summary>
        public string EditorSource {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.azf();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azf();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column cxy. true is stored and false becomes DBNull. It is independent of
        /// EditorUpdate and EditorSource.
        /// </summary>
        public bool IsEditorUpdated {
            get {
                if ((base.HasRow() == false)) {
                    return false;
                }
                this.columnName = ImportMessages.cxy();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return false;
                }
                else {
                    return ((bool)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.cxy();
                if ((value == false)) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column aze, with default 0. The enum value is stored as is and unboxed by the
        /// getter's cast.
        /// </summary>
        public global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions ApproverUpdate {
            get {
                if ((base.HasRow() == false)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(0));
                }
                this.columnName = ImportMessages.aze();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(0));
                }
                else {
                    return ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.aze();
                if ((value == ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(0)))) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azd, using the empty-string rule.
        /// </summary>
        public string ApproverSource {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.azd();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azd();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column azc, using the true-or-DBNull rule. A row with no value here reads
        /// false.
        /// </summary>
        public bool IsApproverUpdated {
            get {
                if ((base.HasRow() == false)) {
                    return false;
                }
                this.columnName = ImportMessages.azc();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return false;
                }
                else {
                    return ((bool)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azc();
                if ((value == false)) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column azb, with default 0, following the same rule as the other ...Update
        /// properties typed SystemUserUpdateOptions.
        /// </summary>
        public global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions ContributorUpdate {
            get {
                if ((base.HasRow() == false)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(0));
                }
                this.columnName = ImportMessages.azb();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(0));
                }
                else {
                    return ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.azb();
                if ((value == ((global::Pelvera.DocKIT.Controls.SystemUserUpdateOptions)(0)))) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column aza, using the empty-string rule: "" becomes DBNull and reads back "".
        /// </summary>
        public string ContributorSource {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.aza();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.aza();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column ayz. The default is the named member UseDefault, so setting UseDefault
        /// stores DBNull and any other member is stored. A row with nothing in ayz reads
        /// UseDefault.
        /// </summary>
        public global::Pelvera.Dockit.Importing.Model.FailSafeActionType FailSafeAction {
            get {
                if ((base.HasRow() == false)) {
                    return global::Pelvera.Dockit.Importing.Model.FailSafeActionType.UseDefault;
                }
                this.columnName = ImportMessages.ayz();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return global::Pelvera.Dockit.Importing.Model.FailSafeActionType.UseDefault;
                }
                else {
                    return ((global::Pelvera.Dockit.Importing.Model.FailSafeActionType)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.ayz();
                if ((value == global::Pelvera.Dockit.Importing.Model.FailSafeActionType.UseDefault)) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column ayy, using the empty-string rule. It is stored whatever FailSafeAction
        /// holds.
        /// </summary>
        public string FailSafeDetail {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.ayy();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.ayy();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column ayx, with default (UserIDQueryType)0. Setting 0 clears the column, and
        /// any other value is stored as the enum.
        /// </summary>
        public global::Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType UserIdQueryType {
            get {
                if ((base.HasRow() == false)) {
                    return ((global::Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType)(0));
                }
                this.columnName = ImportMessages.ayx();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return ((global::Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType)(0));
                }
                else {
                    return ((global::Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.ayx();
                if ((value == ((global::Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType)(0)))) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column ayw, which has the same type and default as UserIdQueryType but is
        /// stored separately. Setting UserIdQueryType to 2 leaves this property reading 0.
        /// </summary>
        public global::Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType SecondaryUserIdQueryType {
            get {
                if ((base.HasRow() == false)) {
                    return ((global::Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType)(0));
                }
                this.columnName = ImportMessages.ayw();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return ((global::Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType)(0));
                }
                else {
                    return ((global::Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.ayw();
                if ((value == ((global::Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType)(0)))) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column ayv, one of the two Element-mapped columns. A non-empty value appears
        /// as a child element in DataTable XML output, while "" becomes DBNull and is left out.
        /// </summary>
        public string ElementName {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.ayv();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.ayv();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column ayu, the other Element-mapped column, using the same empty-string rule
        /// as ElementName.
        /// </summary>
        public string ElementTitle {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.ayu();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.ayu();
                if ((value == "")) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column ayt. The default is ImportAll: setting ImportAll stores DBNull, any
        /// other member is stored, and a row with no value reads ImportAll.
        /// </summary>
        public global::Pelvera.Dockit.Importing.Model.MetadataOptions MetadataImportOption {
            get {
                if ((base.HasRow() == false)) {
                    return global::Pelvera.Dockit.Importing.Model.MetadataOptions.ImportAll;
                }
                this.columnName = ImportMessages.ayt();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return global::Pelvera.Dockit.Importing.Model.MetadataOptions.ImportAll;
                }
                else {
                    return ((global::Pelvera.Dockit.Importing.Model.MetadataOptions)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.ayt();
                if ((value == global::Pelvera.Dockit.Importing.Model.MetadataOptions.ImportAll)) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }

        /// <summary>
        /// Backed by column ays. The getter maps DBNull to "", but the setter below stores the
        /// value unchanged.
        /// </summary>
        public string MetadataLabel {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.ays();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            // The value goes into ays as given, so "" is stored as "" rather than DBNull. Reads
            // cannot tell the two apart.
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.ays();
                this.Row[this.columnName] = value;
            }
        }
        
        /// <summary>
        /// Backed by column ayr. The getter follows the DBNull-to-"" mapping.
        /// </summary>
        public string MetadataKey {
            get {
                if ((base.HasRow() == false)) {
                    return "";
                }
                this.columnName = ImportMessages.ayr();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return "";
                }
                else {
                    return ((string)(this.Row[this.columnName]));
                }
            }
            // Like MetadataLabel, this writes the value straight into ayr. An empty key is stored
            // as "" and not turned into DBNull.
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.ayr();
                this.Row[this.columnName] = value;
            }
        }
        
        /// <summary>
        /// Backed by column ayq, using the true-or-DBNull rule. Its setter has no link to
        /// IsMetadataHidden.
        /// </summary>
        public bool IsMetadataRequired {
            get {
                if ((base.HasRow() == false)) {
                    return false;
                }
                this.columnName = ImportMessages.ayq();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return false;
                }
                else {
                    return ((bool)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.ayq();
                if ((value == false)) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Backed by column ayp. The getter maps DBNull to false, but the setter below stores both
        /// values.
        /// </summary>
        public bool IsMetadataHidden {
            get {
                if ((base.HasRow() == false)) {
                    return false;
                }
                this.columnName = ImportMessages.ayp();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return false;
                }
                else {
                    return ((bool)(this.Row[this.columnName]));
                }
            }
            // The value is written without the false check, so after any set the column holds true
            // or false rather than DBNull. Reads return false for both a stored false and DBNull.
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.ayp();
                this.Row[this.columnName] = value;
            }
        }

        /// <summary>
        /// Backed by column ayo. The default is UseSharePointDefault: setting it stores DBNull and
        /// reads back UseSharePointDefault, while any other member is stored and unboxed on read.
        /// </summary>
        public global::Pelvera.Dockit.Importing.Model.FillInFieldAppendType FillInAppendMode {
            get {
                if ((base.HasRow() == false)) {
                    return global::Pelvera.Dockit.Importing.Model.FillInFieldAppendType.UseSharePointDefault;
                }
                this.columnName = ImportMessages.ayo();
                if ((global::System.DBNull.Value.Equals(this.Row[this.columnName]) == true)) {
                    return global::Pelvera.Dockit.Importing.Model.FillInFieldAppendType.UseSharePointDefault;
                }
                else {
                    return ((global::Pelvera.Dockit.Importing.Model.FillInFieldAppendType)(this.Row[this.columnName]));
                }
            }
            set {
                base.EnsureRow();
                this.columnName = ImportMessages.ayo();
                if ((value == global::Pelvera.Dockit.Importing.Model.FillInFieldAppendType.UseSharePointDefault)) {
                    this.Row[this.columnName] = global::System.Convert.DBNull;
                }
                else {
                    this.Row[this.columnName] = value;
                }
            }
        }
        
        /// <summary>
        /// Returns the ChoiceProvider created in the constructor. Every call gives the same
        /// instance, so changes made through one reference are seen through all of them.
        /// </summary>
        public ChoiceProvider ValueSource {
            get {
                return this.choiceProvider;
            }
        }
        
        /// <summary>
        /// Returns the StringTable created in the constructor, the same instance on every call,
        /// separate from the DataTable columns above.
        /// </summary>
        public StringTable DefaultSource {
            get {
                return this.stringTable;
            }
        }
    }
}
