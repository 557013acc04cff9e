using System;
using System.Data;
using Pelvera.DMS;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Represents the options to be defined for importing various file types.
    /// </summary>
    public partial class FileOptions : SingleRowTable
    {
        /// <summary>
        /// Contains the options for handling files that already exist in the destination.
        /// </summary>
        /// <seealso cref="ExistingFileSettingsOptions"/>
        /// <seealso cref="CheckedOutUserOptions"/>
        /// <seealso cref="DocumentStatusOptions"/>
        public enum ExistingFileSettingsOptions
        {
            /// <summary>
            /// Retains the earlier version in SharePoint
            /// </summary>
            DontOverwrite = 0,
            /// <summary>
            /// Overwrites the version present
            /// </summary>
            Overwrite,
            /// <summary>
            /// Creates a new version after setting the source file attributes
            /// </summary>
            CreateNewVersion,
            /// <summary>
            /// Creates a new file after setting the source file attributes
            /// </summary>
            CreateNewFile,
            /// <summary>027's wizard pages' names of Overwrite, DontOverwrite, CreateNewFile and CreateNewVersion.</summary>
            OverwriteFile = Overwrite,
            DoNotImport = DontOverwrite,
            Rename = CreateNewFile,
            Newversion = CreateNewVersion,
            RenameImportFile = CreateNewFile,
            DonotOverwriteFile = DontOverwrite
        };
        /// <summary>
        /// Defines the options available when the latest version is under editing
        /// </summary>
        public enum CheckedOutUserOptions
        {
            /// <summary>
            /// User checking out file remains as it is
            /// </summary>
            LeaveAsIs = 0,
            /// <summary>
            /// Overwrite the existing changes
            /// </summary>
            Overwrite,
            /// <summary>
            /// Checkin the existing changes
            /// </summary>
            CheckIn,
            /// <summary>027's wizard pages' names of CheckIn (shown and saved as the check-in option) and Overwrite.</summary>
            Unspecified = CheckIn,
            CheckInAfterMigration = CheckIn,
            OverwriteCheckOut = Overwrite,
            LeaveItemAsIs = LeaveAsIs,
            OverWriteItem = Overwrite,
            CheckinItem = CheckIn
        };
        /// <summary>
        /// Defines the documnet status after importing the source.
        /// </summary>
        public enum DocumentStatusOptions
        {
            /// <summary>
            /// Keep the document checked out after importing the files
            /// </summary>
            CheckOut = 0,
            /// <summary>
            /// Check in the document after importing the files
            /// </summary>
            CheckIn
        }
        /// <summary>
        /// Stored as the enum in the option row. None is stored as DBNull.
        /// </summary>
        public enum CheckinCommentsOptions
        {
            None = 0,
            Specific,
            MetadataFileColumn
        }
        public enum TaskBufferingOptions
        {
            NotConfigured = 0,
            False,
            True
        }
        /// <summary>
        /// Defines one attribute-mapped column per option. Each property below reads and writes the
        /// single row, which is created on first set.
        /// </summary>
        internal FileOptions()
        {
            m_DataTable = new DataTable(LocalizableString.TaskFileOptions);
            m_DataTable.Columns.Add(new DataColumn(LocalizableString.ReimportAction,
                typeof(ExistingFileSettingsOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(LocalizableString.CheckedOutUserAction,
                typeof(CheckedOutUserOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(LocalizableString.StretchWidthAction,
                typeof(DocumentStatusOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(LocalizableString.ImportLogCharacterMapping, 
                typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(LocalizableString.MaxAllowedFileNameLength, 
                typeof(int), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(LocalizableString.VersionSuppressRequired, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(LocalizableString.DoNotImportWithErrors, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(LocalizableString.CheckinComments, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(LocalizableString.AllowWriteStreamBuffering, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(LocalizableString.BufferingMaxSizeKB, typeof(long), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(LocalizableString.CheckinCommentsOption, typeof(CheckinCommentsOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(LocalizableString.PrependText, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(LocalizableString.AppendText, typeof(string), "", MappingType.Attribute));
        }

        internal DataTable Table
        {
            get { return m_DataTable; }
        }

        public CheckinCommentsOptions CheckinCommentOptions
        {
            get
            {
                // Every getter returns the option's default both when no row exists and when the
                // column is DBNull. Setting the default writes DBNull, so the serialized
                // attributes leave out options at their default values.
                if (!rowExists)
                {
                    return CheckinCommentsOptions.None;
                }
                m_FieldName = LocalizableString.CheckinCommentsOption;
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {
                    return CheckinCommentsOptions.None;
                }
                return (CheckinCommentsOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = LocalizableString.CheckinCommentsOption;
                if (value == CheckinCommentsOptions.None)
                {
                    m_DataRow[m_FieldName] = DBNull.Value;
                }
                else
                {
                    m_DataRow[m_FieldName] = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets whether to import all files or only the ones not imported earlier.
        /// </summary>
        public ExistingFileSettingsOptions Option
        {
            get
            {
                if (!rowExists)
                {
                    return ExistingFileSettingsOptions.DontOverwrite;
                }
                m_FieldName = LocalizableString.ReimportAction;
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {
                    return ExistingFileSettingsOptions.DontOverwrite;
                }
                return (ExistingFileSettingsOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = LocalizableString.ReimportAction;
                if (value == ExistingFileSettingsOptions.DontOverwrite)
                {
                    m_DataRow[m_FieldName] = DBNull.Value;
                }
                else
                {
                    m_DataRow[m_FieldName] = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the action to be taken when the document being edited by another user.
        /// </summary>
        public CheckedOutUserOptions UserCheckedOutAction
        {
            get
            {
                if (!rowExists)
                {
                    return CheckedOutUserOptions.LeaveAsIs;
                }
                m_FieldName = LocalizableString.CheckedOutUserAction;
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {
                    return CheckedOutUserOptions.LeaveAsIs;
                }
                return (CheckedOutUserOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = LocalizableString.CheckedOutUserAction;
                if (value == CheckedOutUserOptions.LeaveAsIs)
                {
                    m_DataRow[m_FieldName] = DBNull.Value;
                }
                else
                {
                    m_DataRow[m_FieldName] = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets whether the document being imported to remain checked out or check in.
        /// </summary>
        public DocumentStatusOptions DocumentStatus
        {
            get
            {
                if (!rowExists)
                {
                    return DocumentStatusOptions.CheckIn;
                }
                // Because the setter stores CheckIn as DBNull, a row that exists reads as CheckIn
                // by default, as does a missing row.
                m_FieldName = LocalizableString.StretchWidthAction;
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {
                    return DocumentStatusOptions.CheckIn;
                }
                return (DocumentStatusOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = LocalizableString.StretchWidthAction;
                if (value == DocumentStatusOptions.CheckIn)
                {
                    m_DataRow[m_FieldName] = DBNull.Value;
                }
                else
                {
                    m_DataRow[m_FieldName] = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the character mapping details of all characters that are 
        /// not supported in the destination.
        /// </summary>
        public string CharacterMapping
        {
            get
            {
                if (!rowExists)
                {
                    return "";
                }
                m_FieldName = LocalizableString.ImportLogCharacterMapping;
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {
                    return "";
                }
                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = LocalizableString.ImportLogCharacterMapping;
                if (value == "")
                {
                    m_DataRow[m_FieldName] = DBNull.Value;
                }
                else
                {
                    m_DataRow[m_FieldName] = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the maximum number of allowed characters in a file name.
        /// </summary>
        public int MaxAllowedFileNameLength
        {
            get
            {
                if (!rowExists)
                {
                    return 0;
                }
                m_FieldName = LocalizableString.MaxAllowedFileNameLength;
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {
                    return 0;
                }
                return (int)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = LocalizableString.MaxAllowedFileNameLength;
                // Zero and negative values are stored as DBNull, and they read back as 0.
                if (value <= 0)
                {
                    m_DataRow[m_FieldName] = DBNull.Value;
                }
                else
                {
                    m_DataRow[m_FieldName] = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets whether the source files copied should have the version attached to file name.   
        /// </summary>
        public bool VersionSuppressRequired
        {
            get
            {
                if (!rowExists)
                {
                    return false;
                }
                m_FieldName = LocalizableString.VersionSuppressRequired;
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {
                    return false;
                }
                return (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = LocalizableString.VersionSuppressRequired;
                // Only true is stored. False clears the column, so it reads back as false.
                if (!value)
                {
                    m_DataRow[m_FieldName] = DBNull.Value;
                }
                else
                {
                    m_DataRow[m_FieldName] = true;
                }
            }
        }

        /// <summary>
        /// Gets or sets whether to skip all errors and proceed with import even if source files cannot be imported to 
        /// the destination.
        /// </summary>
        public bool DoNotImportWithErrors
        {
            get
            {
                try
                {
                    if (!rowExists)
                    {
                        return false;
                    }

                    m_FieldName = LocalizableString.DoNotImportWithErrors;
                    if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    {
                        return false;
                    }
                    return (bool)m_DataRow[m_FieldName];
                }
                catch
                {
                    return false;
                }
            }
            // Unlike the other setters, this one stores false explicitly instead of DBNull.
            set
            {
                checkAndCreateRow();
                m_FieldName = LocalizableString.DoNotImportWithErrors;
                m_DataRow[m_FieldName] = value;
            }
        }
             
        /// <summary>
        /// Gets or sets comment that gets associated with the file when checked in.
        /// </summary>
        public string CheckInComments
        {
            get
            {
                if (!rowExists)
                {
                    return "";
                }
                m_FieldName = LocalizableString.CheckinComments;
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {
                    return "";
                }
                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = LocalizableString.CheckinComments;
                if (value == "")
                {
                    m_DataRow[m_FieldName] = DBNull.Value;
                }
                else
                {
                    m_DataRow[m_FieldName] = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the directive for using write stream buffering in all file write operations.
        /// </summary>
        public string AllowWriteStreamBuffering
        {
            get
            {
                if (!rowExists)
                {
                    return LocalizableString.NotConfigured;
                }
                m_FieldName = LocalizableString.AllowWriteStreamBuffering;
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {
                    return LocalizableString.NotConfigured;
                }
                    return (string)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = LocalizableString.AllowWriteStreamBuffering;
                    // The value is stored as given, including an empty string, and is not
                    // converted to DBNull. Only a missing row or a DBNull column reads back as the
                    // not-configured text.
                    m_DataRow[m_FieldName] = value;
            }
        }
        /// <summary>
        /// Gets or sets the maximum KB size of tatch size to be used in bufferring for file write operations.
        /// </summary>
        public long BufferingMaxSizeKB
        {
            // Returns 1 when no row exists, when the column is DBNull, or when the cast fails.
            // Values of 0 or less are stored as DBNull and so also read back as 1.
            get
            {
                long buffer = 1;
                try
                {
                    if (!rowExists)
                    {
                        return 1;
                    }
                    m_FieldName = LocalizableString.BufferingMaxSizeKB;
                    if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    {
                        return 1;
                    }
                    // The unboxing cast needs a stored long. A value of any other boxed type
                    // throws, and the catch then returns 1.
                    buffer = (long)m_DataRow[m_FieldName];
                }
                catch
                {
                    buffer = 1;
                }
                return buffer;
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = LocalizableString.BufferingMaxSizeKB;
                if (value <= 0)
                {
                    m_DataRow[m_FieldName] = DBNull.Value;
                }
                else
                {
                    m_DataRow[m_FieldName] = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the PrependText setting
        /// </summary>
        public string PrependText
        {
            get
            {
                if (!rowExists)
                {
                    return "";
                }
                m_FieldName = LocalizableString.PrependText;
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {
                    return "";
                }
                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = LocalizableString.PrependText;
                if (value == "")
                {
                    m_DataRow[m_FieldName] = DBNull.Value;
                }
                else
                {
                    m_DataRow[m_FieldName] = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets teh AppendText setting
        /// </summary>
        public string AppendText
        {
            get
            {
                if (!rowExists)
                {
                    return "";
                }
                m_FieldName = LocalizableString.AppendText;
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {
                    return "";
                }
                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = LocalizableString.AppendText;
                if (value == "")
                {
                    m_DataRow[m_FieldName] = DBNull.Value;
                }
                else
                {
                    m_DataRow[m_FieldName] = value;
                }
            }
        }
    }
}
