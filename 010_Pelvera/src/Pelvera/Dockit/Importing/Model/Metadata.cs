/*
 * Holds one set of import metadata settings in a single-row DataTable and exposes them as typed
 * properties. The constructor builds the table's schema: a hidden auto-increment key, one column
 * per setting, then whatever AddMappingColumns adds. It also creates the MetadataColumns and
 * FileProperties sub-objects. Each getter returns a fixed default while rowExists is false or the
 * cell holds DBNull. Each setter calls checkAndCreateRow before writing the cell, and most setters
 * store their property's default as DBNull, so a default and a never-set value read back the same.
 * Every accessor overwrites the shared m_FieldName field with the column it is about to use.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.SharePoint.Remoting.RequestManagement;

using Pelvera.Dockit.Importing.Compatibility;

namespace Pelvera.Dockit.Importing.Model
{
    public partial class Metadata : SingleRowTable
    {
        /// <summary>
        /// Assigned once in the constructor. The Columns property returns this reference directly,
        /// so every caller works with the same MetadataColumns instance rather than a copy.
        /// </summary>
        private MetadataColumns _columns;
        /// <summary>
        /// Assigned once in the constructor and handed out unchanged by the FileProperties
        /// property, so callers share this one instance.
        /// </summary>
        private FileProperties _fileProperties;

        /// <summary>
        /// Builds the schema only; the constructor itself adds no row. All setting columns are
        /// added before PrimaryKey is set, and the two sub-objects are created after the table is
        /// complete. Being internal, it can only be called from inside the assembly.
        /// </summary>
        internal Metadata() 
        {
            // When the table is written as XML, the table name becomes the element name used for
            // each row, so changing ColumnNames.MetadataTable changes the saved format.
            m_DataTable = new DataTable(ColumnNames.MetadataTable);

            // The key column is int and uses MappingType.Hidden, unlike the setting columns, which
            // use Attribute or Element.
            DataColumn idColumn = new DataColumn(ColumnNames.MetadataID, typeof(int), "", MappingType.Hidden);
            // Neither AutoIncrementSeed nor AutoIncrementStep is set, so the DataColumn defaults
            // of seed 0 and step 1 apply: the first row added gets 0, the next 1.
            idColumn.AutoIncrement = true;
            m_DataTable.Columns.Add(idColumn);            
            // Enum-typed columns hold the boxed enum value itself. This is why the getters can
            // unbox a cell with a direct cast such as (ContentTypeOptions) once DBNull has been
            // ruled out.
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFileContentTypeOption, typeof(ContentTypeOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFileContentType, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFolderContentTypeOption, typeof(ContentTypeOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFolderContentType, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFileContentApprovalStatus, typeof(ContentApprovalStatusOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFileContentApprovalStatusColumnName, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFileContentApprovalStatusComment, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFolderContentApprovalStatus, typeof(ContentApprovalStatusOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFolderContentApprovalStatusColumnName, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFolderContentApprovalStatusComment, typeof(string), "", MappingType.Attribute));
            // From here there is a bool Import flag, an Options column and a string value column
            // for each of created date, modified date, created by and modified by, on both folders
            // and files, giving eight such triples. The date values themselves are typed string,
            // not DateTime.
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataImportFolderCreatedDate, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFolderCreatedDateOptions, typeof(SystemDateUpdateOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFolderCreatedDate, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataImportFileCreatedDate, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFileCreatedDateOptions, typeof(SystemDateUpdateOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFileCreatedDate, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataImportFolderModifiedDate, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFolderModifiedDateOptions, typeof(SystemDateUpdateOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFolderModifiedDate, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataImportFileModifiedDate, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFileModifiedDateOptions, typeof(SystemDateUpdateOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFileModifiedDate, typeof(string), "", MappingType.Attribute));
            // These two format columns are read and written through CustomPropertyDateFormat and
            // CustomPropertyTimeFormat, whose names differ from the column names.
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataSystemDateFormat, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataSystemTimeFormat, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataImportFolderCreatedBy, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFolderCreatedByOptions, typeof(SystemUserUpdateOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFolderCreatedBy, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataImportFileCreatedBy, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFileCreatedByOptions, typeof(SystemUserUpdateOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFileCreatedBy, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataImportFolderModifiedBy, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFolderModifiedByOptions, typeof(SystemUserUpdateOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFolderModifiedBy, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataImportFileModifiedBy, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFileModifiedByOptions, typeof(SystemUserUpdateOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFileModifiedBy, typeof(string), "", MappingType.Attribute));
            // Two separate UserIDQueryType columns back SystemUserIDQueryType and
            // MetadataUserIDQueryType, so the two settings are stored and changed independently.
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataSystemUserIDQueryType, typeof(UserIDQueryType), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataUserIDQueryType, typeof(UserIDQueryType), "", MappingType.Attribute));
            // The user fail-safe column is an enum, but the date fail-safe column on the next line
            // is typed string, and its property takes a string to match.
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataSystemUserUpdateFailSafeOptions, typeof(FailSafeActionType), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataSystemDateFailSafeOptions, typeof(string), "", MappingType.Attribute));
            // MetadataFile and MetadataSheet use MappingType.Element. In XML output they appear as
            // child elements of the row, while the other setting columns appear as attributes of
            // it.
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFile, typeof(string), "", MappingType.Element));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataSheet, typeof(string), "", MappingType.Element));
            // MetadataOption is read through the MetadataOption property with ImportAll as its
            // unset value.
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataOption, typeof(MetadataOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataDateFormat, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataTimeFormat, typeof(string), "", MappingType.Attribute));
            // OverrideFileSystemProperties and DoNotImportAndPropagate are both bool columns, but
            // their setters treat false differently; see the properties below.
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataOverrideFileSystemProperties, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataDoNotImportAndPropagate, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ColumnNames.MetadataFillInFieldAppendType, typeof(FillInFieldAppendType), "", MappingType.Attribute));
            // Called after every fixed column is added and before the primary key is assigned, so
            // any columns it adds follow these in column order and already exist when PrimaryKey
            // is set.
            AddMappingColumns();
            // Setting PrimaryKey makes the id column unique and disallows DBNull in it. Combined
            // with AutoIncrement, each row added gets its own key without the caller supplying
            // one.
            m_DataTable.PrimaryKey = new DataColumn[] { idColumn };

            // The sub-objects are created only after the table is fully built, and nothing else in
            // the constructor depends on them.
            _columns = new MetadataColumns();
            _fileProperties = new FileProperties();
        }

        /// <summary>
        /// Returns the same DataTable instance the constructor built, not a copy, so code inside
        /// the assembly that uses it sees and affects the same columns and rows the properties work
        /// on.
        /// </summary>
        internal DataTable Table
        {
            get { return m_DataTable; }
        }

        #region Properties
        /// <summary>
        /// The file content type option. This accessor pair shows the pattern most properties below
        /// follow. The getter returns UseDefault without indexing m_DataRow while rowExists is
        /// false, and also when the cell holds DBNull. The setter turns UseDefault into DBNull.
        /// Example: set a non-default value, then set UseDefault; the cell goes back to DBNull and
        /// a read returns UseDefault, exactly as if it had never been set.
        /// </summary>
        public ContentTypeOptions FileContentTypeOption
        {
            get
            {
                // Checked before m_DataRow is touched, so a read never indexes a missing row. The
                // getter never calls checkAndCreateRow; only setters do.
                if (!rowExists)
                    return ContentTypeOptions.UseDefault;

                // m_FieldName is a field, not a local, so each accessor overwrites it. After any
                // property access it holds that property's column name.
                m_FieldName = ColumnNames.MetadataFileContentTypeOption;

                // The DBNull test must come before the cast: unboxing DBNull.Value to an enum type
                // would throw InvalidCastException.
                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ContentTypeOptions.UseDefault
                    : (ContentTypeOptions)m_DataRow[m_FieldName];
            }
            // Writes always go through checkAndCreateRow first. The setter does not test rowExists
            // itself.
            set
            {
                // Comes before m_FieldName is set and before m_DataRow is indexed, so the row
                // write that follows has a row to act on.
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFileContentTypeOption;
                
                // Keeping the default as DBNull means it is never stored as a value. When the
                // table is written as XML, DBNull cells are left out, so only non-default choices
                // appear in the output.
                if (value == ContentTypeOptions.UseDefault)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// String properties use "" as their unset value. The getter returns "" for a missing row
        /// or a DBNull cell, and the setter stores "" as DBNull. A null argument does not equal "",
        /// so it takes the else branch and is handed to the row as given.
        /// </summary>
        public string FileContentType
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFileContentType;
                
                // ToString converts whatever the cell holds, rather than casting it, for the
                // non-DBNull case.
                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFileContentType;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Folder counterpart of FileContentTypeOption. It follows the same UseDefault-to-DBNull
        /// rule on its own column, so file and folder options never affect each other.
        /// </summary>
        public ContentTypeOptions FolderContentTypeOption
        {
            get
            {
                if (!rowExists)
                    return ContentTypeOptions.UseDefault;

                m_FieldName = ColumnNames.MetadataFolderContentTypeOption;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ContentTypeOptions.UseDefault
                    : (ContentTypeOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFolderContentTypeOption;

                if (value == ContentTypeOptions.UseDefault)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Folder content type name. "" and DBNull are interchangeable here, exactly as for
        /// FileContentType.
        /// </summary>
        public string FolderContentType
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFolderContentType;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFolderContentType;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// None is the unset value. Because the setter clears the cell for None, a cell written
        /// through this setter never holds None itself, and a read of DBNull or a missing row
        /// returns None.
        /// </summary>
        public ContentApprovalStatusOptions FileContentApprovalStatus
        {
            get
            {
                if (!rowExists)
                    return ContentApprovalStatusOptions.None;

                m_FieldName = ColumnNames.MetadataFileContentApprovalStatus;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ContentApprovalStatusOptions.None
                    : (ContentApprovalStatusOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFileContentApprovalStatus;
                
                // The comparison is against the property's own default, None, not UseDefault; each
                // enum property below picks its own default in the same way.
                if (value == ContentApprovalStatusOptions.None)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// String companion to FileContentApprovalStatus, kept in its own column with "" as unset.
        /// It is not cleared when the status is set to None.
        /// </summary>
        public string FileContentApprovalStatusColumnName
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFileContentApprovalStatusColumnName;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFileContentApprovalStatusColumnName;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Free-text companion to FileContentApprovalStatus. "" reads and writes as DBNull, and any
        /// other text is stored unchanged.
        /// </summary>
        public string FileContentApprovalStatusComment
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFileContentApprovalStatusComment;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFileContentApprovalStatusComment;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Folder approval status. None is unset and kept as DBNull, independently of the file
        /// status.
        /// </summary>
        public ContentApprovalStatusOptions FolderContentApprovalStatus
        {
            get
            {
                if (!rowExists)
                    return ContentApprovalStatusOptions.None;

                m_FieldName = ColumnNames.MetadataFolderContentApprovalStatus;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ContentApprovalStatusOptions.None
                    : (ContentApprovalStatusOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFolderContentApprovalStatus;
                
                if (value == ContentApprovalStatusOptions.None)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Folder counterpart of FileContentApprovalStatusColumnName, with "" stored as DBNull.
        /// </summary>
        public string FolderContentApprovalStatusColumnName
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFolderContentApprovalStatusColumnName;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFolderContentApprovalStatusColumnName;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Folder counterpart of FileContentApprovalStatusComment, with "" stored as DBNull.
        /// </summary>
        public string FolderContentApprovalStatusComment
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFolderContentApprovalStatusComment;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFolderContentApprovalStatusComment;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Bool flags use false as their unset value. The setter stores true as true and false as
        /// DBNull, and the getter returns false for a missing row or a DBNull cell.
        /// </summary>
        public bool ImportFileCreatedDate
        {
            get
            {
                if (!rowExists)
                    return false;

                m_FieldName = ColumnNames.MetadataImportFileCreatedDate;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? false
                    : (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataImportFileCreatedDate;
                
                // Example: setting true stores true. Setting false afterwards clears the cell to
                // DBNull instead of storing false, and the next read returns false.
                if (!value)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// None is the unset value. It is mapped to DBNull on write and returned for a missing row
        /// or DBNull on read. The setting is stored independently of the ImportFileCreatedDate
        /// flag; neither setter changes the other.
        /// </summary>
        public SystemDateUpdateOptions FileCreatedDateOptions
        {
            get
            {
                if (!rowExists)
                    return SystemDateUpdateOptions.None;

                m_FieldName = ColumnNames.MetadataFileCreatedDateOptions;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? SystemDateUpdateOptions.None
                    : (SystemDateUpdateOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFileCreatedDateOptions;
                
                if (value == SystemDateUpdateOptions.None)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// The date value is kept as a string. The column is typed string and the getter returns
        /// the cell's ToString, so no parsing or format check happens here, and "" means unset.
        /// </summary>
        public string FileCreatedDate
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFileCreatedDate;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFileCreatedDate;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Folder created-date flag: true is stored, false is kept as DBNull.
        /// </summary>
        public bool ImportFolderCreatedDate
        {
            get
            {
                if (!rowExists)
                    return false;

                m_FieldName = ColumnNames.MetadataImportFolderCreatedDate;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? false
                    : (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataImportFolderCreatedDate;

                if (!value)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Folder created-date option with None as unset, stored apart from the file option.
        /// </summary>
        public SystemDateUpdateOptions FolderCreatedDateOptions
        {
            get
            {
                if (!rowExists)
                    return SystemDateUpdateOptions.None;

                m_FieldName = ColumnNames.MetadataFolderCreatedDateOptions;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? SystemDateUpdateOptions.None
                    : (SystemDateUpdateOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFolderCreatedDateOptions;
                
                if (value == SystemDateUpdateOptions.None)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Folder created-date value as a plain string, with "" stored as DBNull and no date
        /// validation.
        /// </summary>
        public string FolderCreatedDate
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFolderCreatedDate;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFolderCreatedDate;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// File modified-date flag, following the same true-stored, false-as-DBNull rule.
        /// </summary>
        public bool ImportFileModifiedDate
        {
            get
            {
                if (!rowExists)
                    return false;

                m_FieldName = ColumnNames.MetadataImportFileModifiedDate;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? false
                    : (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataImportFileModifiedDate;
                
                if (!value)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// File modified-date option with None as unset.
        /// </summary>
        public SystemDateUpdateOptions FileModifiedDateOptions
        {
            get
            {
                if (!rowExists)
                    return SystemDateUpdateOptions.None;

                m_FieldName = ColumnNames.MetadataFileModifiedDateOptions;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? SystemDateUpdateOptions.None
                    : (SystemDateUpdateOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFileModifiedDateOptions;
                
                if (value == SystemDateUpdateOptions.None)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// File modified-date value as a string, with "" stored as DBNull.
        /// </summary>
        public string FileModifiedDate
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFileModifiedDate;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFileModifiedDate;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Folder modified-date flag, with false kept as DBNull.
        /// </summary>
        public bool ImportFolderModifiedDate
        {
            get
            {
                if (!rowExists)
                    return false;

                m_FieldName = ColumnNames.MetadataImportFolderModifiedDate;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? false
                    : (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataImportFolderModifiedDate;

                if (!value)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Folder modified-date option with None as unset.
        /// </summary>
        public SystemDateUpdateOptions FolderModifiedDateOptions
        {
            get
            {
                if (!rowExists)
                    return SystemDateUpdateOptions.None;

                m_FieldName = ColumnNames.MetadataFolderModifiedDateOptions;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? SystemDateUpdateOptions.None
                    : (SystemDateUpdateOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFolderModifiedDateOptions;
                
                if (value == SystemDateUpdateOptions.None)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Folder modified-date value as a string, with "" stored as DBNull.
        /// </summary>
        public string FolderModifiedDate
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFolderModifiedDate;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFolderModifiedDate;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Backed by the MetadataSystemDateFormat column. Unlike most properties, the setter writes
        /// the value unchanged, so "" is stored as an empty string rather than DBNull. The getter
        /// returns "" for both, so callers cannot tell the two apart, but the cell contents differ.
        /// </summary>
        public string CustomPropertyDateFormat
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataSystemDateFormat;

                // A direct (string) cast is used here instead of ToString; it matches because the
                // column is typed string, and DBNull is handled before the cast.
                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : (string)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataSystemDateFormat;
                
                // No default-to-DBNull step: whatever string is passed, including "", becomes the
                // cell value.
                m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Backed by the MetadataSystemTimeFormat column, with the same rules as
        /// CustomPropertyDateFormat: the value is stored as given and read back with a string cast.
        /// </summary>
        public string CustomPropertyTimeFormat
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataSystemTimeFormat;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : (string)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataSystemTimeFormat;
                
                m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// File created-by flag. True is stored, false is kept as DBNull, and a missing row reads
        /// as false.
        /// </summary>
        public bool ImportFileCreatedBy
        {
            get
            {
                if (!rowExists)
                    return false;

                m_FieldName = ColumnNames.MetadataImportFileCreatedBy;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? false
                    : (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataImportFileCreatedBy;
                
                if (!value)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// File created-by option. The enum type is SystemUserUpdateOptions, not the date options
        /// type, and None is its unset value.
        /// </summary>
        public SystemUserUpdateOptions FileCreatedByOptions
        {
            get
            {
                if (!rowExists)
                    return SystemUserUpdateOptions.None;

                m_FieldName = ColumnNames.MetadataFileCreatedByOptions;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? SystemUserUpdateOptions.None
                    : (SystemUserUpdateOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFileCreatedByOptions;
                
                if (value == SystemUserUpdateOptions.None)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// File created-by value as a string. "" is stored as DBNull, and other text is kept as
        /// given without any lookup here.
        /// </summary>
        public string FileCreatedBy
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFileCreatedBy;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFileCreatedBy;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Folder created-by flag, with false kept as DBNull.
        /// </summary>
        public bool ImportFolderCreatedBy
        {
            get
            {
                if (!rowExists)
                    return false;

                m_FieldName = ColumnNames.MetadataImportFolderCreatedBy;
                
                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? false
                    : (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataImportFolderCreatedBy;
                
                if (!value)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Folder created-by option with None as unset.
        /// </summary>
        public SystemUserUpdateOptions FolderCreatedByOptions
        {
            get
            {
                if (!rowExists)
                    return SystemUserUpdateOptions.None;

                m_FieldName = ColumnNames.MetadataFolderCreatedByOptions;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? SystemUserUpdateOptions.None
                    : (SystemUserUpdateOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFolderCreatedByOptions;

                if (value == SystemUserUpdateOptions.None)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Folder created-by value as a string, with "" stored as DBNull.
        /// </summary>
        public string FolderCreatedBy
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFolderCreatedBy;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFolderCreatedBy;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// File modified-by flag, with false kept as DBNull.
        /// </summary>
        public bool ImportFileModifiedBy
        {
            get
            {
                if (!rowExists)
                    return false;

                m_FieldName = ColumnNames.MetadataImportFileModifiedBy;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? false
                    : (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataImportFileModifiedBy;

                if (!value)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// File modified-by option with None as unset.
        /// </summary>
        public SystemUserUpdateOptions FileModifiedByOptions
        {
            get
            {
                if (!rowExists)
                    return SystemUserUpdateOptions.None;

                m_FieldName = ColumnNames.MetadataFileModifiedByOptions;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? SystemUserUpdateOptions.None
                    : (SystemUserUpdateOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFileModifiedByOptions;
                
                if (value == SystemUserUpdateOptions.None)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// File modified-by value as a string, with "" stored as DBNull.
        /// </summary>
        public string FileModifiedBy
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFileModifiedBy;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFileModifiedBy;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Folder modified-by flag, with false kept as DBNull.
        /// </summary>
        public bool ImportFolderModifiedBy
        {
            get
            {
                if (!rowExists)
                    return false;

                m_FieldName = ColumnNames.MetadataImportFolderModifiedBy;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? false
                    : (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataImportFolderModifiedBy;

                if (!value)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Folder modified-by option with None as unset.
        /// </summary>
        public SystemUserUpdateOptions FolderModifiedByOptions
        {
            get
            {
                if (!rowExists)
                    return SystemUserUpdateOptions.None;

                m_FieldName = ColumnNames.MetadataFolderModifiedByOptions;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? SystemUserUpdateOptions.None
                    : (SystemUserUpdateOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFolderModifiedByOptions;
                
                if (value == SystemUserUpdateOptions.None)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Folder modified-by value as a string, with "" stored as DBNull.
        /// </summary>
        public string FolderModifiedBy
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFolderModifiedBy;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFolderModifiedBy;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Backed by the MetadataSystemUserUpdateFailSafeOptions column, whose name differs from
        /// the property. UseDefault is the unset value on both read and write.
        /// </summary>
        public FailSafeActionType SystemUserFailSafeOptions
        {
            get
            {
                if (!rowExists)
                    return FailSafeActionType.UseDefault;

                m_FieldName = ColumnNames.MetadataSystemUserUpdateFailSafeOptions;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? FailSafeActionType.UseDefault
                    : (FailSafeActionType)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataSystemUserUpdateFailSafeOptions;
                
                if (value == FailSafeActionType.UseDefault)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Backed by the MetadataSystemDateFailSafeOptions column, which is typed string. So this
        /// fail-safe setting is a string with "" as unset, unlike the enum-typed
        /// SystemUserFailSafeOptions.
        /// </summary>
        public string SystemDateUnavailableOptions
        {
            get
            {
                if (!rowExists)
                    return "";
                
                m_FieldName = ColumnNames.MetadataSystemDateFailSafeOptions;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataSystemDateFailSafeOptions;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// UserName is the unset value: a missing row or DBNull reads as UserName, and writing
        /// UserName clears the cell.
        /// </summary>
        public UserIDQueryType SystemUserIDQueryType
        {
            get
            {
                if (!rowExists)
                    return UserIDQueryType.UserName;

                m_FieldName = ColumnNames.MetadataSystemUserIDQueryType;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? UserIDQueryType.UserName 
                    : (UserIDQueryType)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataSystemUserIDQueryType;
                
                if (value == UserIDQueryType.UserName)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Same rules as SystemUserIDQueryType but on the separate MetadataUserIDQueryType column,
        /// so setting one leaves the other's cell untouched.
        /// </summary>
        public UserIDQueryType MetadataUserIDQueryType
        {
            get
            {
                if (!rowExists)
                    return UserIDQueryType.UserName;

                m_FieldName = ColumnNames.MetadataUserIDQueryType;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? UserIDQueryType.UserName
                    : (UserIDQueryType)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataUserIDQueryType;
                
                if (value == UserIDQueryType.UserName)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Stored in an Element-mapped column. "" is unset and kept as DBNull, and any other string
        /// is stored as given.
        /// </summary>
        public string MetadataFile
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataFile;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFile;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Stored in an Element-mapped column alongside MetadataFile. "" is kept as DBNull, and the
        /// two values are set independently.
        /// </summary>
        public string MetadataSheet
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataSheet;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataSheet;
                
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// ImportAll is the unset value. A row that was never written reads as ImportAll, and
        /// writing ImportAll clears the cell.
        /// </summary>
        public MetadataOptions MetadataOption
        {
            get
            {
                if (!rowExists)
                    return MetadataOptions.ImportAll;

                m_FieldName = ColumnNames.MetadataOption;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? MetadataOptions.ImportAll
                    : (MetadataOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataOption;
                
                if (value == MetadataOptions.ImportAll)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Backed by MetadataDateFormat, a column separate from the one behind
        /// CustomPropertyDateFormat, so the two formats are independent. Like that property, it has
        /// no "" to DBNull step on write.
        /// </summary>
        public string DateFormat
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataDateFormat;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : (string)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataDateFormat;
                
                // Stores the value exactly as given, "" included, so an empty format is kept as an
                // empty string rather than cleared.
                m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Backed by MetadataTimeFormat, separate from CustomPropertyTimeFormat. It stores the
        /// value as given and reads "" for DBNull or a missing row.
        /// </summary>
        public string TimeFormat
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = ColumnNames.MetadataTimeFormat;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : (string)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataTimeFormat;
                
                m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Standard bool pattern: true is stored and false is kept as DBNull. The getter returns
        /// false when the row is missing.
        /// </summary>
        public bool OverrideFileSystemProperties
        {
            get
            {
                if (!rowExists)
                    return false;

                m_FieldName = ColumnNames.MetadataOverrideFileSystemProperties;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? false
                    : (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataOverrideFileSystemProperties;
                
                if (!value)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Unlike the other bool properties, the setter stores false as a real false instead of
        /// DBNull. The getter reads both false and DBNull as false, so callers see no difference,
        /// but when the table is written as XML a stored false appears while a DBNull cell is left
        /// out.
        /// </summary>
        public bool DoNotImportAndPropagate
        {
            get
            {
                if (!rowExists)
                    return false;

                m_FieldName = ColumnNames.MetadataDoNotImportAndPropagate;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? false
                    : (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataDoNotImportAndPropagate;
                
                // Writes value directly for both true and false, with no DBNull mapping.
                m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// UseSharePointDefault is the unset value. A missing row or DBNull reads as it, and
        /// writing it clears the cell.
        /// </summary>
        public FillInFieldAppendType FillInFieldAppendType
        {
            get
            {
                if (!rowExists)
                    return FillInFieldAppendType.UseSharePointDefault;

                m_FieldName = ColumnNames.MetadataFillInFieldAppendType;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? FillInFieldAppendType.UseSharePointDefault
                    : (FillInFieldAppendType)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = ColumnNames.MetadataFillInFieldAppendType;

                if (value == FillInFieldAppendType.UseSharePointDefault)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        #endregion

        #region Subobjects
        /// <summary>
        /// Read-only: returns the instance created in the constructor. Callers can change its
        /// contents but cannot replace it.
        /// </summary>
        public MetadataColumns Columns { get { return _columns; } }
        /// <summary>
        /// Read-only: returns the FileProperties instance created in the constructor, the same one
        /// on every call.
        /// </summary>
        public FileProperties FileProperties { get { return _fileProperties; } }
        #endregion
    }
}
