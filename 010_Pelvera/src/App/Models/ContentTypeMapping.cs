/*
 * Holds a settings record whose values live in a DataTable built by the constructor: a hidden
 * auto-increment integer key plus 48 typed data columns, nearly all mapped as XML attributes. Each
 * public value property reads or writes exactly one of those columns through Row. Reads are
 * guarded by HasRow(), and writes are preceded by EnsureRow(). Getters return a fixed per-property
 * default when HasRow() is false or the cell is DBNull, and most setters store that same default
 * as DBNull, so an unset cell and a default value look alike. Every accessor that reaches the row
 * overwrites the shared CurrentColumn first, and Lookup and Options hand out helper objects made
 * in the constructor.
 */
namespace App.Models {
public partial class ContentTypeMapping:ExportContracts.SettingsRecord {
/// <summary>
/// Builds the schema in a fixed order: the key column, the 48 data columns, the primary key, then
/// the two helper objects. Being internal, it can only be called from code in the same assembly.
/// </summary>
internal ContentTypeMapping() {
    // The table name comes from a resource accessor. In the DataTable's XML form each row is
    // written as an element with this name, so changing the resource changes the serialized shape.
    schemaTable=new System.Data.DataTable(Resources.Messages.czo());
    // Stays pointing at the key column for the whole constructor, because every later column is
    // created inline. The PrimaryKey assignment at the end reads this variable back, so reusing it
    // for a data column would move the key.
    System.Data.DataColumn column;
    // Integer key column with an empty expression and MappingType.Hidden, so it exists in the
    // table but is left out of the XML attributes and elements. No property in this class reads or
    // writes it.
    column=new System.Data.DataColumn(Resources.Messages.cxk(),typeof(int),"",System.Data.MappingType.Hidden);
    // With the default seed 0 and step 1, the table fills the key itself. The first row added gets
    // 0, the next gets 1, and so on, so callers never supply it.
    column.AutoIncrement=true;
    schemaTable.Columns.Add(column);
    // Every data column passes an empty expression, so none is computed and each value comes only
    // from its property setter. Attribute mapping writes the value as an XML attribute of the row
    // element. This column holds ContentType.
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.czn(),typeof(Pelvera.DocKIT.Controls.ContentTypeOptions),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.czm(),typeof(string),"",System.Data.MappingType.Attribute));
    // Holds ParentContentType. It has the same ContentTypeOptions type as the ContentType column
    // above, so swapping the two accessors would still compile and would cross the two values.
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.czl(),typeof(Pelvera.DocKIT.Controls.ContentTypeOptions),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.czk(),typeof(string),"",System.Data.MappingType.Attribute));
    // First of two ContentApprovalStatusOptions columns. ApprovalStatus owns this one, and
    // SecondaryApprovalStatus owns the one that follows ApprovalReviewer's string column.
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.czj(),typeof(Pelvera.DocKIT.Controls.ContentApprovalStatusOptions),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.czi(),typeof(string),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.czh(),typeof(string),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.czg(),typeof(Pelvera.DocKIT.Controls.ContentApprovalStatusOptions),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.czf(),typeof(string),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cze(),typeof(string),"",System.Data.MappingType.Attribute));
    // The column order here does not follow the property order: this bool column belongs to
    // IsCreatedDateLocked, and the next belongs to ModifiedDateUpdate. Properties look columns up
    // by name, so the order only fixes column ordinals, not which property owns which column.
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cza(),typeof(bool),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyz(),typeof(Pelvera.DocKIT.Controls.SystemDateUpdateOptions),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyy(),typeof(string),"",System.Data.MappingType.Attribute));
    // Bool columns such as this one, owned by IsContentTypeHidden, get DBNull instead of false
    // from every bool setter except IsMetadataOverwriteEnabled's. Written through those setters,
    // they only ever hold true or DBNull.
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.czd(),typeof(bool),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.czc(),typeof(Pelvera.DocKIT.Controls.SystemDateUpdateOptions),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.czb(),typeof(string),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyu(),typeof(bool),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyt(),typeof(Pelvera.DocKIT.Controls.SystemDateUpdateOptions),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cys(),typeof(string),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyx(),typeof(bool),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyw(),typeof(Pelvera.DocKIT.Controls.SystemDateUpdateOptions),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyv(),typeof(string),"",System.Data.MappingType.Attribute));
    // DocumentNumberFormula owns this column and DocumentNumberPrefix the next. Unlike the other
    // string columns, their setters store an empty string as it is instead of converting it to
    // DBNull.
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyr(),typeof(string),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyq(),typeof(string),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cym(),typeof(bool),"",System.Data.MappingType.Attribute));
    // First of four SystemUserUpdateOptions columns, owned by ExpirationUpdate. RetentionUpdate,
    // OwnerUpdate and StatusUpdate own the other three.
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyl(),typeof(Pelvera.DocKIT.Controls.SystemUserUpdateOptions),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyk(),typeof(string),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyp(),typeof(bool),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyo(),typeof(Pelvera.DocKIT.Controls.SystemUserUpdateOptions),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyn(),typeof(string),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyg(),typeof(bool),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyf(),typeof(Pelvera.DocKIT.Controls.SystemUserUpdateOptions),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cye(),typeof(string),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyj(),typeof(bool),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyi(),typeof(Pelvera.DocKIT.Controls.SystemUserUpdateOptions),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyh(),typeof(string),"",System.Data.MappingType.Attribute));
    // UserIdQueryType owns this column and FallbackUserIdQueryType the next. Both properties use
    // the same default member, so a record that never set either reads the same value from both.
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyb(),typeof(Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cya(),typeof(Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType),"",System.Data.MappingType.Attribute));
    // FailSafeAction's column, followed by FailSafeValue's string column. The two are read and
    // written independently, so setting one never clears the other.
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyd(),typeof(Pelvera.Dockit.Importing.Model.FailSafeActionType),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cyc(),typeof(string),"",System.Data.MappingType.Attribute));
    // These are the only two columns mapped as XML elements rather than attributes:
    // MetadataXmlElement here and MetadataXmlRoot next. Their values are written as child elements
    // of the row instead of as attributes on it.
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cxz(),typeof(string),"",System.Data.MappingType.Element));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cxy(),typeof(string),"",System.Data.MappingType.Element));
    // MetadataImportOptions owns this column. Its default, ImportAll, is never stored as a value;
    // it goes in as DBNull.
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cxx(),typeof(Pelvera.Dockit.Importing.Model.MetadataOptions),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cxw(),typeof(string),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cxv(),typeof(string),"",System.Data.MappingType.Attribute));
    // IsMetadataImportEnabled owns this column. The next belongs to IsMetadataOverwriteEnabled,
    // whose setter writes false as a real value instead of DBNull.
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cxu(),typeof(bool),"",System.Data.MappingType.Attribute));
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.cxt(),typeof(bool),"",System.Data.MappingType.Attribute));
    // Last data column, owned by FillInFieldAppendMode. A column added after it needs a matching
    // property that calls the same accessor for its name.
    schemaTable.Columns.Add(new System.Data.DataColumn(Resources.Messages.dph(),typeof(Pelvera.Dockit.Importing.Model.FillInFieldAppendType),"",System.Data.MappingType.Attribute));
    // Makes the auto-increment column the primary key, which also marks it unique and non-null. A
    // second row with an equal key value is rejected with a ConstraintException.
    schemaTable.PrimaryKey=new System.Data.DataColumn[] {column};
    // Created here, so Lookup and Options return a non-null object right after construction. Both
    // getters hand out the field itself, not a copy.
    columnLookup=new ColumnLookup();
    viewSettings=new ViewSettings();
    }
/// <summary>
/// Returns the table field itself, not a copy. A caller that changes its columns or rows changes
/// what every property here reads and writes.
/// </summary>
internal System.Data.DataTable SchemaTable {
    get {
        return schemaTable;
        }
    }
/// <summary>
/// Pattern used by the properties below. The getter returns the default, here UseDefault, without
/// touching the row when HasRow() returns false. Otherwise it returns the
/// default when the cell is DBNull, and the stored value in any other case.
/// </summary>
public Pelvera.DocKIT.Controls.ContentTypeOptions ContentType {
    get {
        // This check runs before CurrentColumn is set or the row is read, so a false result leaves CurrentColumn
        // unchanged.
        if (HasRow()==false) {
            return Pelvera.DocKIT.Controls.ContentTypeOptions.UseDefault;
        }
        else {
            // CurrentColumn is a single field shared by all accessors. Each accessor overwrites it just
            // before use, so afterwards it names the column touched last.
            CurrentColumn=Resources.Messages.czn();
            // The cell is compared with the DBNull singleton. A stored default is kept as DBNull,
            // so this branch also covers a value that was explicitly set to UseDefault.
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.DocKIT.Controls.ContentTypeOptions.UseDefault;
            }
            else {
                // Reached only for a non-DBNull cell. When the value came through the setter it is
                // a member other than UseDefault, and the unboxing cast returns it unchanged.
                return (Pelvera.DocKIT.Controls.ContentTypeOptions)Row[CurrentColumn];
                }
            }
        }
    set {
        // EnsureRow() is called before the column name is set and before the row
        // is written. Every setter keeps this order.
        EnsureRow();
        CurrentColumn=Resources.Messages.czn();
        // UseDefault is stored as DBNull rather than as the enum value. Example: setting ContentType
        // to UseDefault leaves the cell DBNull, and the getter then returns UseDefault. If the default
        // ever changes, the two getter returns and this comparison must change together. Otherwise
        // setting the old default stores DBNull and reads back as the new one.
        if (value==Pelvera.DocKIT.Controls.ContentTypeOptions.UseDefault) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Strings use "" as the default: no row or a DBNull cell reads as "", and the setter turns "" into
/// DBNull. Example: set "Letter" and it reads back "Letter"; set "" and the cell becomes DBNull yet
/// still reads "".
/// </summary>
public string ContentTypeName {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.czm();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                // The column is typed string, so ToString() returns the stored text unchanged.
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.czm();
        // Only the exact empty string maps to DBNull. " " or any other whitespace is stored as
        // written and read back the same way.
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Same pattern as ContentType, on its own column. UseDefault is the default and is stored as DBNull.
/// </summary>
public Pelvera.DocKIT.Controls.ContentTypeOptions ParentContentType {
    get {
        if (HasRow()==false) {
            return Pelvera.DocKIT.Controls.ContentTypeOptions.UseDefault;
        }
        else {
            CurrentColumn=Resources.Messages.czl();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.DocKIT.Controls.ContentTypeOptions.UseDefault;
            }
            else {
                // ParentContentType and ContentType use separate columns, so setting one never
                // changes what the other reads.
                return (Pelvera.DocKIT.Controls.ContentTypeOptions)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.czl();
        if (value==Pelvera.DocKIT.Controls.ContentTypeOptions.UseDefault) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Text paired with ParentContentType, kept in its own string column under the same "" stored as
/// DBNull rule as ContentTypeName.
/// </summary>
public string ParentContentTypeName {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.czk();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.czk();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Default None, stored as DBNull. SecondaryApprovalStatus follows the same rule on a separate
/// column.
/// </summary>
public Pelvera.DocKIT.Controls.ContentApprovalStatusOptions ApprovalStatus {
    get {
        if (HasRow()==false) {
            return Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.None;
        }
        else {
            CurrentColumn=Resources.Messages.czj();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.None;
            }
            else {
                // Unboxes a stored status. After a write through the setter this is never None,
                // because None goes in as DBNull.
                return (Pelvera.DocKIT.Controls.ContentApprovalStatusOptions)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.czj();
        // Example: assigning any other status stores that member. Assigning None afterwards puts
        // DBNull back, so the record cannot tell "never set" from "set to None".
        if (value==Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.None) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// The approval comment, reviewer and secondary comment each use their own string column, so
/// writing one never clears the others.
/// </summary>
public string ApprovalComment {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.czi();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.czi();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Setting this to "" clears only the reviewer cell back to DBNull; the approval status and comment
/// cells keep their values.
/// </summary>
public string ApprovalReviewer {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.czh();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.czh();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
public Pelvera.DocKIT.Controls.ContentApprovalStatusOptions SecondaryApprovalStatus {
    get {
        if (HasRow()==false) {
            return Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.None;
        }
        else {
            CurrentColumn=Resources.Messages.czg();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.None;
            }
            else {
                // Unboxes the secondary status from its own column. The primary ApprovalStatus
                // cell is not read here, so the two can hold different members.
                return (Pelvera.DocKIT.Controls.ContentApprovalStatusOptions)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.czg();
        if (value==Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.None) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Secondary comment column, independent of ApprovalComment. Both default to "" and both store ""
/// as DBNull.
/// </summary>
public string SecondaryApprovalComment {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.czf();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.czf();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Workflow name text under the "" stored as DBNull rule. Example: setting "" after a name was
/// stored returns the cell to DBNull, and it then reads "".
/// </summary>
public string ApprovalWorkflowName {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cze();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cze();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Bool pattern: false is the default and is stored as DBNull; true is stored as true. Example: set
/// true and read true; set false and the cell becomes DBNull but still reads false; with no row the
/// getter returns false.
/// </summary>
public bool IsContentTypeHidden {
    get {
        if (HasRow()==false) {
            return false;
        }
        else {
            CurrentColumn=Resources.Messages.czd();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return false;
            }
            else {
                // Unboxes the stored bool. Through the setter only true can reach this branch.
                return (bool)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.czd();
        if (value==false) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Reads the column typed SystemDateUpdateOptions. None is the default and is stored as
/// DBNull.
/// </summary>
public Pelvera.DocKIT.Controls.SystemDateUpdateOptions CreatedDateUpdate {
    get {
        if (HasRow()==false) {
            return Pelvera.DocKIT.Controls.SystemDateUpdateOptions.None;
        }
        else {
            CurrentColumn=Resources.Messages.czc();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.DocKIT.Controls.SystemDateUpdateOptions.None;
            }
            else {
                return (Pelvera.DocKIT.Controls.SystemDateUpdateOptions)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.czc();
        if (value==Pelvera.DocKIT.Controls.SystemDateUpdateOptions.None) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Text column paired with CreatedDateUpdate. Writing the formula does not change the update
/// choice, and writing the choice does not change the formula.
/// </summary>
public string CreatedDateFormula {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.czb();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.czb();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Lock flag for the created date. Only true is stored as a value, and no row or a DBNull cell
/// reads false.
/// </summary>
public bool IsCreatedDateLocked {
    get {
        if (HasRow()==false) {
            return false;
        }
        else {
            CurrentColumn=Resources.Messages.cza();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return false;
            }
            else {
                return (bool)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cza();
        if (value==false) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Same default rule as CreatedDateUpdate: None reads back when the cell is DBNull.
/// </summary>
public Pelvera.DocKIT.Controls.SystemDateUpdateOptions ModifiedDateUpdate {
    get {
        if (HasRow()==false) {
            return Pelvera.DocKIT.Controls.SystemDateUpdateOptions.None;
        }
        else {
            CurrentColumn=Resources.Messages.cyz();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.DocKIT.Controls.SystemDateUpdateOptions.None;
            }
            else {
                return (Pelvera.DocKIT.Controls.SystemDateUpdateOptions)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyz();
        if (value==Pelvera.DocKIT.Controls.SystemDateUpdateOptions.None) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Formula text for the modified-date setting, under the same "" rule as CreatedDateFormula but in
/// its own column.
/// </summary>
public string ModifiedDateFormula {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cyy();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyy();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Lock flag for the modified date. Setting false stores DBNull, so false and never-set read the
/// same.
/// </summary>
public bool IsModifiedDateLocked {
    get {
        if (HasRow()==false) {
            return false;
        }
        else {
            CurrentColumn=Resources.Messages.cyx();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return false;
            }
            else {
                return (bool)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyx();
        if (value==false) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Uses SystemDateUpdateOptions like the date settings, not the SystemUserUpdateOptions type of the
/// later settings. None is its default and is stored as DBNull.
/// </summary>
public Pelvera.DocKIT.Controls.SystemDateUpdateOptions ModifiedByUpdate {
    get {
        if (HasRow()==false) {
            return Pelvera.DocKIT.Controls.SystemDateUpdateOptions.None;
        }
        else {
            CurrentColumn=Resources.Messages.cyw();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.DocKIT.Controls.SystemDateUpdateOptions.None;
            }
            else {
                return (Pelvera.DocKIT.Controls.SystemDateUpdateOptions)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyw();
        if (value==Pelvera.DocKIT.Controls.SystemDateUpdateOptions.None) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// ModifiedBy formula text: "" is written as DBNull and read back as "", and any other string is
/// stored and returned as written.
/// </summary>
public string ModifiedByFormula {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cyv();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyv();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Lock flag for the ModifiedBy setting. Assigning false clears the cell to DBNull, and assigning
/// true stores true.
/// </summary>
public bool IsModifiedByLocked {
    get {
        if (HasRow()==false) {
            return false;
        }
        else {
            CurrentColumn=Resources.Messages.cyu();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return false;
            }
            else {
                return (bool)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyu();
        if (value==false) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// CreatedByUpdate also uses SystemDateUpdateOptions, with None as the default for no row or
/// DBNull. Assigning None stores DBNull.
/// </summary>
public Pelvera.DocKIT.Controls.SystemDateUpdateOptions CreatedByUpdate {
    get {
        if (HasRow()==false) {
            return Pelvera.DocKIT.Controls.SystemDateUpdateOptions.None;
        }
        else {
            CurrentColumn=Resources.Messages.cyt();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.DocKIT.Controls.SystemDateUpdateOptions.None;
            }
            else {
                return (Pelvera.DocKIT.Controls.SystemDateUpdateOptions)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyt();
        if (value==Pelvera.DocKIT.Controls.SystemDateUpdateOptions.None) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// CreatedBy formula text in its own string column. Example: set "" and the cell becomes DBNull; a
/// later read returns "".
/// </summary>
public string CreatedByFormula {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cys();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cys();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Unlike most string properties, this setter stores its value as given, so "" sits in the cell as
/// an empty string rather than DBNull. The getter returns "" in both cases, as well as when there
/// is no row.
/// </summary>
public string DocumentNumberFormula {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cyr();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                // Uses a direct string cast rather than ToString(). The column is typed string, so
                // both give the same text.
                return (string)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyr();
        // There is no default check here, so any value, including "", is written to the cell
        // directly.
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Same direct-write setter as DocumentNumberFormula: "" is kept as an empty string, in a column of
/// its own.
/// </summary>
public string DocumentNumberPrefix {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cyq();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return (string)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyq();
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Bool lock flag: false goes in as DBNull, and the getter turns both DBNull and no row into false.
/// </summary>
public bool IsDocumentNumberLocked {
    get {
        if (HasRow()==false) {
            return false;
        }
        else {
            CurrentColumn=Resources.Messages.cyp();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return false;
            }
            else {
                return (bool)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyp();
        if (value==false) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// From here on the update choices use SystemUserUpdateOptions. None is the default and is
/// stored as DBNull.
/// </summary>
public Pelvera.DocKIT.Controls.SystemUserUpdateOptions RetentionUpdate {
    get {
        if (HasRow()==false) {
            return Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None;
        }
        else {
            CurrentColumn=Resources.Messages.cyo();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None;
            }
            else {
                return (Pelvera.DocKIT.Controls.SystemUserUpdateOptions)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyo();
        if (value==Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Formula text for the retention setting, held apart from RetentionUpdate's enum column. "" is
/// stored as DBNull.
/// </summary>
public string RetentionFormula {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cyn();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyn();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Retention lock flag. Only true is stored as a value; false, DBNull and no row all read false.
/// </summary>
public bool IsRetentionLocked {
    get {
        if (HasRow()==false) {
            return false;
        }
        else {
            CurrentColumn=Resources.Messages.cym();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return false;
            }
            else {
                return (bool)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cym();
        if (value==false) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Reads the SystemUserUpdateOptions column that the constructor adds first of the four. Assigning
/// None clears it to DBNull.
/// </summary>
public Pelvera.DocKIT.Controls.SystemUserUpdateOptions ExpirationUpdate {
    get {
        if (HasRow()==false) {
            return Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None;
        }
        else {
            CurrentColumn=Resources.Messages.cyl();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None;
            }
            else {
                return (Pelvera.DocKIT.Controls.SystemUserUpdateOptions)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyl();
        if (value==Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Expiration formula text. Example: set a non-empty formula and it reads back as written; set ""
/// and the cell returns to DBNull.
/// </summary>
public string ExpirationFormula {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cyk();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyk();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Expiration lock flag, stored as true or DBNull through this setter.
/// </summary>
public bool IsExpirationLocked {
    get {
        if (HasRow()==false) {
            return false;
        }
        else {
            CurrentColumn=Resources.Messages.cyj();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return false;
            }
            else {
                return (bool)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyj();
        if (value==false) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Status update choice in its own SystemUserUpdateOptions column. None reads back for no row or
/// DBNull, and assigning None stores DBNull.
/// </summary>
public Pelvera.DocKIT.Controls.SystemUserUpdateOptions StatusUpdate {
    get {
        if (HasRow()==false) {
            return Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None;
        }
        else {
            CurrentColumn=Resources.Messages.cyi();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None;
            }
            else {
                return (Pelvera.DocKIT.Controls.SystemUserUpdateOptions)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyi();
        if (value==Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Status formula text under the "" stored as DBNull rule. It is independent of StatusUpdate's
/// cell.
/// </summary>
public string StatusFormula {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cyh();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyh();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Status lock flag: true is stored, false becomes DBNull, and both DBNull and no row read false.
/// </summary>
public bool IsStatusLocked {
    get {
        if (HasRow()==false) {
            return false;
        }
        else {
            CurrentColumn=Resources.Messages.cyg();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return false;
            }
            else {
                return (bool)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyg();
        if (value==false) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Owner update choice. None is the default and is written as DBNull, and any other member is
/// stored and unboxed on read.
/// </summary>
public Pelvera.DocKIT.Controls.SystemUserUpdateOptions OwnerUpdate {
    get {
        if (HasRow()==false) {
            return Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None;
        }
        else {
            CurrentColumn=Resources.Messages.cyf();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None;
            }
            else {
                return (Pelvera.DocKIT.Controls.SystemUserUpdateOptions)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyf();
        if (value==Pelvera.DocKIT.Controls.SystemUserUpdateOptions.None) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Owner formula text in its own string column. "" becomes DBNull, and no row or DBNull reads "".
/// </summary>
public string OwnerFormula {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cye();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cye();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// FailSafeAction defaults to UseDefault: no row or a DBNull cell reads as UseDefault, and
/// assigning UseDefault stores DBNull. Example: set another member and it reads back; set
/// UseDefault and the cell clears.
/// </summary>
public Pelvera.Dockit.Importing.Model.FailSafeActionType FailSafeAction {
    get {
        if (HasRow()==false) {
            return Pelvera.Dockit.Importing.Model.FailSafeActionType.UseDefault;
        }
        else {
            CurrentColumn=Resources.Messages.cyd();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.Dockit.Importing.Model.FailSafeActionType.UseDefault;
            }
            else {
                return (Pelvera.Dockit.Importing.Model.FailSafeActionType)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyd();
        if (value==Pelvera.Dockit.Importing.Model.FailSafeActionType.UseDefault) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Text paired with FailSafeAction but kept in a separate column. "" is stored as DBNull and reads
/// back as "".
/// </summary>
public string FailSafeValue {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cyc();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyc();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// The member the getter returns on no row or DBNull is the same one the setter turns into DBNull.
/// That default therefore never appears as a value in the row and shows only by absence.
/// </summary>
public Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType UserIdQueryType {
    get {
        if (HasRow()==false) {
            return Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.BySharePointID;
        }
        else {
            CurrentColumn=Resources.Messages.cyb();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.BySharePointID;
            }
            else {
                return (Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cyb();
        if (value==Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.BySharePointID) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Same default and storage rule as UserIdQueryType, on its own column; setting one does not change
/// the other.
/// </summary>
public Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType FallbackUserIdQueryType {
    get {
        if (HasRow()==false) {
            return Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.BySharePointID;
        }
        else {
            CurrentColumn=Resources.Messages.cya();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.BySharePointID;
            }
            else {
                return (Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cya();
        if (value==Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.BySharePointID) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Reads the first element-mapped column. "" is stored as DBNull, just as it is for the
/// attribute-mapped strings.
/// </summary>
public string MetadataXmlElement {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cxz();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cxz();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Second element-mapped string column. Example: set "" and the cell is DBNull, so a read returns
/// "".
/// </summary>
public string MetadataXmlRoot {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cxy();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return Row[CurrentColumn].ToString();
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cxy();
        if (value=="") Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// ImportAll is the default: no row or DBNull reads as ImportAll, and assigning ImportAll stores
/// DBNull, while any other member is stored as a value.
/// </summary>
public Pelvera.Dockit.Importing.Model.MetadataOptions MetadataImportOptions {
    get {
        if (HasRow()==false) {
            return Pelvera.Dockit.Importing.Model.MetadataOptions.ImportAll;
        }
        else {
            CurrentColumn=Resources.Messages.cxx();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.Dockit.Importing.Model.MetadataOptions.ImportAll;
            }
            else {
                return (Pelvera.Dockit.Importing.Model.MetadataOptions)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cxx();
        if (value==Pelvera.Dockit.Importing.Model.MetadataOptions.ImportAll) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// The setter stores the value unchanged, so "" stays an empty string. The getter returns "" for
/// that, for DBNull and for no row.
/// </summary>
public string MetadataSourceName {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cxw();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return (string)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cxw();
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Same direct-write rule as MetadataSourceName, on its own column.
/// </summary>
public string MetadataTargetName {
    get {
        if (HasRow()==false) {
            return "";
        }
        else {
            CurrentColumn=Resources.Messages.cxv();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return "";
            }
            else {
                return (string)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cxv();
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Bool flag under the usual rule: true is stored, false becomes DBNull, and the getter returns
/// false for DBNull or no row.
/// </summary>
public bool IsMetadataImportEnabled {
    get {
        if (HasRow()==false) {
            return false;
        }
        else {
            CurrentColumn=Resources.Messages.cxu();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return false;
            }
            else {
                return (bool)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cxu();
        if (value==false) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// The getter follows the bool pattern, but the setter has no false check, so assigning false
/// stores false rather than DBNull. Example: set false on a new row and the cell holds false; the
/// read returns false either way.
/// </summary>
public bool IsMetadataOverwriteEnabled {
    get {
        if (HasRow()==false) {
            return false;
        }
        else {
            CurrentColumn=Resources.Messages.cxt();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return false;
            }
            else {
                return (bool)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.cxt();
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// The member returned on no row or DBNull is the default, and assigning that same member stores
/// DBNull; any other member is stored and unboxed on read.
/// </summary>
public Pelvera.Dockit.Importing.Model.FillInFieldAppendType FillInFieldAppendMode {
    get {
        if (HasRow()==false) {
            return Pelvera.Dockit.Importing.Model.FillInFieldAppendType.UseSharePointDefault;
        }
        else {
            CurrentColumn=Resources.Messages.dph();
            if (System.DBNull.Value.Equals(Row[CurrentColumn])) {
                return Pelvera.Dockit.Importing.Model.FillInFieldAppendType.UseSharePointDefault;
            }
            else {
                return (Pelvera.Dockit.Importing.Model.FillInFieldAppendType)Row[CurrentColumn];
                }
            }
        }
    set {
        EnsureRow();
        CurrentColumn=Resources.Messages.dph();
        if (value==Pelvera.Dockit.Importing.Model.FillInFieldAppendType.UseSharePointDefault) Row[CurrentColumn]=System.DBNull.Value;
        else
        Row[CurrentColumn]=value;
        }
    }
/// <summary>
/// Returns the ColumnLookup field itself, the instance the constructor creates, not a copy.
/// </summary>
public ColumnLookup Lookup {
    get {
        return columnLookup;
        }
    }
/// <summary>
/// Exposes the ViewSettings field under the name Options. It returns the same instance on every
/// call while the field is unchanged.
/// </summary>
public ViewSettings Options {
    get {
        return viewSettings;
        }
    }
}
}
