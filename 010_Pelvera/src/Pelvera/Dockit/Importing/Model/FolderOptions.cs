using System;
using System.Data;
using Pelvera.DMS;
using Pelvera.Windows.Application.UI;
using Pelvera.Windows.FileSystem;
using Pelvera.Windows.Application.Data;
using Pelvera.Windows.Application.Logging;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.Controller;
using static Pelvera.Dockit.Importing.ProcessManagement.TaskValidator;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>Represents the folder settings.
    /// </summary>
    public class FolderOptions : SingleRowTable
    {
        /// <summary>Specifies the options to be applied when an existing folder is encountered.
        /// </summary>
        public enum ExistingFolderSettingsOption
        {
            /// <summary>Default option. Do not overwrite the folder values.
            /// </summary>
            DontOverwrite,
            /// <summary>Overwrite the other folder values that do not contain any values.
            /// </summary>
            Overwrite,
            /// <summary>Create a new folder with a different name.
            /// </summary>
            CreateNewFolder,
            /// <summary>027's file-options page's names of DontOverwrite and CreateNewFolder.</summary>
            DoNotMigrate = DontOverwrite,
            Rename = CreateNewFolder
        }

        internal FolderOptions()
        {
            // Every option lives in one row of this table; each property creates that row on first
            // set and reads a default while it is absent.
            m_DataTable = new DataTable(Res.COL_FOLDER_OPTIONS);

            m_DataTable.Columns.Add(new DataColumn(Res.COL_CREATE_ROOT_FOLDER, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_IMPORT_ONLY_TOP_FOLDER, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_IMPORT_WITH_FOLDER_STURCTURE, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_IMPORT_ONLY_FOLDER_STURCTURE, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_DO_NOT_IMPORT_ANY_CONTENT, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_CREATE_UNAVAILABLE_FOLDERS, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_CHAR_MAPPING, typeof(string), "", MappingType.Attribute));
            // Stored as a string column although the property is an int, so the getter parses it
            // and falls back to zero.
            m_DataTable.Columns.Add(new DataColumn(Res.COL_MAX_FOLDER_LENGTH, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_FOLDER_SETTINGS, typeof(ExistingFolderSettingsOption), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_PREPEND_TEXT, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_APPEND_TEXT, typeof(string), "", MappingType.Attribute));
        }

        /// <summary>Gets the <see cref="System.Data.DataTable" /> object containing the folder options to be set.
        /// </summary>
        /// <value>Folder settings of an import task.</value>
        internal DataTable Table
        {
            get
            {
                return m_DataTable;
            }
        }

        /// <summary>Gets or sets a value indicating whether the root folder at the destination should be created.
        /// </summary>
        /// <returns>true if the root folder should be created; otherwise, false.</returns>
        public bool CreateRootFolder
        {
            get
            {
                // No row yet means nothing was ever set, so the default applies; CreateRootFolder
                // defaults to true.
                if (rowExists == false)
                    return true;

                m_FieldName = Res.COL_CREATE_ROOT_FOLDER;

                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return true;

                return (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = Res.COL_CREATE_ROOT_FOLDER;
                // The default value is stored as DBNull rather than true, so only non-default
                // choices appear in the saved row and an empty cell reads back as the default.
                if (value == true)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = false;
            }
        }

        /// <summary>Gets or sets a value indicating whether only the top level folders should be imported.
        /// </summary>
        /// <returns>true if only the top level folders should be imported; otherwise, false.</returns>
        public bool ImportTopLevelOnly
        {
            get
            {
                if (rowExists == false)
                    return false;

                m_FieldName = Res.COL_IMPORT_ONLY_TOP_FOLDER;

                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return false;
                return (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = Res.COL_IMPORT_ONLY_TOP_FOLDER;
                // False is the default here, so it is stored as DBNull and only true is written.
                if (value == false)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = true;
            }
        }

        /// <summary>Gets or sets a value indicating whether the folder structures should be imported.
        /// </summary>
        /// <returns>true if the folder structures should be imported; otherwise, false.</returns>
        public bool ImportWithFolderStructure
        {
            get
            {
                if (rowExists == false)
                    return true;

                m_FieldName = Res.COL_IMPORT_WITH_FOLDER_STURCTURE;
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return true;
                return (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = Res.COL_IMPORT_WITH_FOLDER_STURCTURE;
                // Same rule as CreateRootFolder: true is the default and is kept as DBNull.
                if (value == true)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = false;
            }
        }

        /// <summary>Gets or sets a value indicating whether only the folder structures should be imported.
        /// </summary>
        /// <returns>true if only the folder structures should be imported; otherwise, false.</returns>
        public bool ImportFolderStructureOnly
        {
            get
            {
                if (rowExists == false)
                    return false;

                m_FieldName = Res.COL_IMPORT_ONLY_FOLDER_STURCTURE;

                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return false;
                return (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = Res.COL_IMPORT_ONLY_FOLDER_STURCTURE;
                if (value == false)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = true;
            }
        }

        /// <summary>Gets or sets a value indicating whether no content (files and folders) should be imported to the destination.
        /// </summary>
        /// <returns>true if no files and folders should be imported; otherwise, false.</returns>
        public bool DoNotImportAnyContent
        {
            get
            {
                if (rowExists == false)
                    return false;

                m_FieldName = Res.COL_DO_NOT_IMPORT_ANY_CONTENT;

                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return false;
                return (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = Res.COL_DO_NOT_IMPORT_ANY_CONTENT;
                if (value == false)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = true;
            }
        }

        /// <summary> Gets or sets a value indicating whether the unavailable folders should be created in the destination folder.
        /// </summary>
        /// <returns>true if the unavailable folders should be created; otherwise, false.</returns>
        public bool CreateUnavailableFolders
        {
            get
            {
                if (rowExists == false)
                    return false;

                m_FieldName = Res.COL_CREATE_UNAVAILABLE_FOLDERS;

                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return false;
                return (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = Res.COL_CREATE_UNAVAILABLE_FOLDERS;
                if (value == false)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = true;
            }
        }

        /// <summary>Gets or sets the string containing the character mapping of the file names.
        /// </summary>
        /// <returns>A string containing the character mapping of file names.</returns>
        public string CharacterMapping
        {
            get
            {
                if (rowExists == false)
                    return "";

                m_FieldName = Res.COL_CHAR_MAPPING;

                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return "";
                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = Res.COL_CHAR_MAPPING;
                // An empty string is stored as DBNull and read back as empty, so empty and unset
                // cannot be told apart.
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>Gets or sets a value indicating the maximum allowed folder name length.
        /// </summary>
        /// <returns>Allowed folder name length. The value '0' would mean no character restrictions.</returns>
        public int MaxAllowedFolderNameLength
        {
            get
            {
                if (rowExists == false)
                    return 0;

                m_FieldName = Res.COL_MAX_FOLDER_LENGTH;

                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return 0;

                int result = 0;
                // A value that does not parse as an int gives 0, which means no length limit; for
                // example "abc" reads as 0.
                int.TryParse(m_DataRow[m_FieldName].ToString(), out result);
                return result;
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = Res.COL_MAX_FOLDER_LENGTH;
                // Zero and negative values both mean no limit and are stored as DBNull, so setting
                // -5 reads back as 0.
                if (value <= 0)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>Gets or sets a value indicating the the options to be applied when existing folders are encountered.
        /// </summary>
        /// <returns>options to be applied when existing folders are encountered. The default option is 'DontOverwrite'.</returns>
        public ExistingFolderSettingsOption Option
        {
            get
            {
                if (rowExists == false)
                    return ExistingFolderSettingsOption.DontOverwrite;

                m_FieldName = Res.COL_FOLDER_SETTINGS;

                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return ExistingFolderSettingsOption.DontOverwrite;
                // The cast assumes the cell holds an ExistingFolderSettingsOption, as the setter
                // and the column type ensure.
                return (ExistingFolderSettingsOption)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = Res.COL_FOLDER_SETTINGS;
                // DontOverwrite is the default and is not stored, matching the getter's fallback.
                if (value == ExistingFolderSettingsOption.DontOverwrite)
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>Gets or sets a value specifying the prepend text of the folder names.
        /// </summary>
        /// <returns>A string specifying the prepend text of folder names.</returns>
        public string PrependText
        {
            get
            {
                if (rowExists == false)
                    return "";

                m_FieldName = Res.COL_PREPEND_TEXT;

                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return "";
                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = Res.COL_PREPEND_TEXT;
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>Gets or sets a value specifying the append text of the folder names.
        /// </summary>
        /// <returns>A string specifying the append text of folder names.</returns>
        public string AppendText
        {
            get
            {
                if (rowExists == false)
                    return "";

                m_FieldName = Res.COL_APPEND_TEXT;

                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return "";
                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = Res.COL_APPEND_TEXT;
                if (value == "")
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
    }
}
