using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using Pelvera.Windows.Application.Logging;
using System.Data;
using System.Xml;
using System.Collections.ObjectModel;

namespace Pelvera.XPlica
{
    /// <summary>
    /// Keeps reference-column profiles in a DataSet of two tables, Profile and Mapping, linked by
    /// profile Name and written as nested XML.
    /// </summary>
    public class DefaultReferenceMapping
    {
        // The name of the default reference mapping profile, which 039's item options page stores when none is chosen
        // (a string-table text; placeholder: its own name).
        public const string DEFAULT_MAPPING_NAME = nameof(DEFAULT_MAPPING_NAME);

        private DataSet m_DefaultReferenceMappingProfilesDataset;
        private DataTable m_DefaultReferenceProfilesTable;
        private DataTable m_ReferenceMappingTable;

        public DefaultReferenceMapping(bool isO365Template)
        {
            LoadProfiles(isO365Template);
        }

        /// <summary>
        /// The finalizer assumes LoadProfiles ran; it disposes the profile table and the dataset
        /// but not the mapping table.
        /// </summary>
        ~DefaultReferenceMapping()
        {
            m_DefaultReferenceProfilesTable.Dispose();
            m_DefaultReferenceProfilesTable = null;

            m_DefaultReferenceMappingProfilesDataset.Dispose();
            m_DefaultReferenceMappingProfilesDataset = null;
        }

        #region Public Methods

        public ReadOnlyCollection<string> Profiles()
        {
            List<string> profiles = new List<string>();
            foreach (DataRow profile in m_DefaultReferenceProfilesTable.Rows)
            {
                profiles.Add(profile["Name"].ToString());
            }
            return profiles.AsReadOnly();
        }

        /// <summary>
        /// Returns null for an unknown profile, so callers must check before iterating.
        /// </summary>
        public DataRow[] Mappings(string profile)
        {
            DataRow row = m_DefaultReferenceProfilesTable.Rows.Find(profile);
            if (row == null)
            {
                return null;
            }
            else
            {
                return row.GetChildRows("Profile_Mapping");
            }
        }

        public void Add(string ProfileName)
        {
            if (!m_DefaultReferenceProfilesTable.Rows.Contains(ProfileName))
            {
                m_DefaultReferenceProfilesTable.Rows.Add(new object[] { ProfileName });
            }
        }

        /// <summary>
        /// Ignores the call when the profile and list type pair already exists, since that pair is
        /// the primary key of the mapping table.
        /// </summary>
        public void Add(string ProfileName, string FindListType, string ReferenceColumn)
        {
            DataRow mappingRow = m_ReferenceMappingTable.Rows.Find(new object[] { (ProfileName), (FindListType) });
            DataRow lastRow;
            // SNo is the last row's value plus one, e.g. a last SNo of 4 gives 5; a deleted last
            // row is read through its Original version because its Current values can no longer be
            // read.
            double serialNo = m_ReferenceMappingTable.Rows.Count;
            if (serialNo == 0)
            {
                serialNo = 1;
            }
            else
            {
                lastRow = m_ReferenceMappingTable.Rows[m_ReferenceMappingTable.Rows.Count - 1];
                if (lastRow.RowState == DataRowState.Deleted)
                {
                    serialNo = Convert.ToDouble(lastRow["SNo", DataRowVersion.Original]) + 1;
                }
                else
                {
                    serialNo = Convert.ToDouble(lastRow["SNo", DataRowVersion.Default]) + 1;
                }
            }
            if (mappingRow == null)
            {
                mappingRow = m_ReferenceMappingTable.NewRow();

                mappingRow["Name"] = ProfileName;
                mappingRow["SNo"] = serialNo;
                mappingRow["List Type"] = FindListType;
                mappingRow["Reference Column"] = ReferenceColumn;
                m_ReferenceMappingTable.Rows.Add(mappingRow);

                // Accepting right after the add marks the row unchanged, so later deletes remove
                // it outright rather than leaving a pending insert.
                m_ReferenceMappingTable.AcceptChanges();
            }
        }

        /// <summary>
        /// Deleting the profile row cascades to its mappings through the Profile_Mapping relation's
        /// default delete rule.
        /// </summary>
        public bool Delete(string ProfileName)
        {
            DataRow profileRow = m_DefaultReferenceProfilesTable.Rows.Find(ProfileName);
            if (profileRow != null)
            {
                profileRow.Delete();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Throws for an unknown profile because Mappings returns null.
        /// </summary>
        public void Clear(string ProfileName)
        {
            foreach (DataRow mappingRow in Mappings(ProfileName))
            {
                mappingRow.Delete();
            }
        }

        /// <summary>
        /// AcceptChanges first drops deleted rows so they are not written; the file is UTF-16 and
        /// chosen by isO365Template.
        /// </summary>
        public void Save(bool isO365Template)
        {
            m_DefaultReferenceMappingProfilesDataset.AcceptChanges();
            if (!Directory.Exists(TaskManagerBase.ConfigFolderPath))
            {
                Directory.CreateDirectory(TaskManagerBase.ConfigFolderPath);
            }

            XmlTextWriter xmlWriter = null;
            try
            {
                if (isO365Template)
                {
                    xmlWriter = new XmlTextWriter(TaskManagerBase.ConfigFolderPath + "\\" + "O365ReferenceColumnMapping.XML", System.Text.Encoding.Unicode);
                }
                else
                {
                    xmlWriter = new XmlTextWriter(TaskManagerBase.ConfigFolderPath + "\\" + "ReferenceColumnMapping.XML", System.Text.Encoding.Unicode);
                }
                m_DefaultReferenceMappingProfilesDataset.WriteXml(xmlWriter);
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DefaultReferenceMapping", "Save", exception.Message);
            }
            finally
            {
                if (xmlWriter != null)
                {
                    xmlWriter.Flush();
                    xmlWriter.Close();
                    xmlWriter = null;
                }
            }

        }

        #endregion

        #region Private Methods

        private void LoadProfiles(bool isO365Template)
        {
            m_DefaultReferenceMappingProfilesDataset = new DataSet("Profiles");
            m_DefaultReferenceProfilesTable = m_DefaultReferenceMappingProfilesDataset.Tables.Add("Profile");
            m_ReferenceMappingTable = m_DefaultReferenceMappingProfilesDataset.Tables.Add("Mapping");

            // Profile Name is an attribute and the key that the mapping relation references.
            m_DefaultReferenceProfilesTable.Columns.Add(new DataColumn("Name", typeof(String), "", MappingType.Attribute));
            m_DefaultReferenceProfilesTable.PrimaryKey = new DataColumn[] { m_DefaultReferenceProfilesTable.Columns["Name"] };

            // Name and SNo are hidden in XML; Name is restored on read from the nesting under its
            // profile element.
            m_ReferenceMappingTable.Columns.Add(new DataColumn("Name", typeof(String), "", MappingType.Hidden));
            m_ReferenceMappingTable.Columns.Add(new DataColumn("SNo", typeof(double), "", MappingType.Hidden));
            m_ReferenceMappingTable.Columns.Add(new DataColumn("List Type", typeof(String), "", MappingType.Attribute));
            m_ReferenceMappingTable.Columns.Add(new DataColumn("Reference Column", typeof(String), "", MappingType.Attribute));
            m_ReferenceMappingTable.Columns["SNo"].AutoIncrement = true;
            m_ReferenceMappingTable.PrimaryKey = new DataColumn[] { m_ReferenceMappingTable.Columns["Name"], m_ReferenceMappingTable.Columns["List Type"] };

            // Nested makes each profile's mappings serialize as child elements of that profile.
            DataRelation nestedReltion = new DataRelation("Profile_Mapping", m_DefaultReferenceProfilesTable.Columns["Name"], m_ReferenceMappingTable.Columns["Name"]);
            nestedReltion.Nested = true;

            m_DefaultReferenceMappingProfilesDataset.Relations.Add(nestedReltion);
            // The O365 file is read only when it exists, as with the standard file.
            if (isO365Template)
            {
                if (File.Exists(TaskManagerBase.ConfigFolderPath + "\\" + "O365ReferenceColumnMapping.XML"))
                {
                    m_DefaultReferenceMappingProfilesDataset.ReadXml(TaskManagerBase.ConfigFolderPath + "\\" + "O365ReferenceColumnMapping.XML");
                }
                // The built-in profile is removed and rebuilt on every load so stored copies are
                // replaced by the current defaults, then saved back.
                Delete("Dockit Default");
                LoadDefaultReferenceColumnMapping();
                Save(true);
            }
            else
            {
                if (File.Exists(TaskManagerBase.ConfigFolderPath + "\\" + "ReferenceColumnMapping.XML"))
                {
                    m_DefaultReferenceMappingProfilesDataset.ReadXml(TaskManagerBase.ConfigFolderPath + "\\" + "ReferenceColumnMapping.XML");
                    Delete("Dockit Default");
                    LoadDefaultReferenceColumnMapping();
                    Save(false);
                }
                else
                {
                    LoadDefaultReferenceColumnMapping();
                    Save(false);
                }
            }

        }

        /// <summary>
        /// Rows all get SNo 0; uniqueness rests on the Name plus List Type key, so a second call
        /// without first deleting the profile throws on the first duplicate and is caught and
        /// logged.
        /// </summary>
        private void LoadDefaultReferenceColumnMapping()
        {
            try
            {
                Add("Dockit Default");

                DataRow defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Announcements";
                defaultRow["Reference Column"] = "Title,Expires,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Contacts";
                defaultRow["Reference Column"] = "E-mail Address,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Tasks";
                defaultRow["Reference Column"] = "Title,Assigned To,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Project Tasks";
                defaultRow["Reference Column"] = "Title,Assigned To,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Links";
                defaultRow["Reference Column"] = "URL,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Issue Tracking";
                defaultRow["Reference Column"] = "Title,Assigned To,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Survey";
                defaultRow["Reference Column"] = "View Response,Created";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Generic List (Custom List)";
                defaultRow["Reference Column"] = "Title,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Calendar";
                defaultRow["Reference Column"] = "Title,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Custom Grid";
                defaultRow["Reference Column"] = "Title,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Discussion Board";
                defaultRow["Reference Column"] = "Subject,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Blog Posts";
                defaultRow["Reference Column"] = "Title,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Blog Categories";
                defaultRow["Reference Column"] = "Title,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Blog Comments";
                defaultRow["Reference Column"] = "Title,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Meeting Agenda";
                defaultRow["Reference Column"] = "Subject,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Meeting Attendees";
                defaultRow["Reference Column"] = "Name,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Meeting Objectives";
                defaultRow["Reference Column"] = "Objective,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Meeting TextBox";
                defaultRow["Reference Column"] = "Text,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Meeting ThingsToBring";
                defaultRow["Reference Column"] = "Item,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Meeting Decisions";
                defaultRow["Reference Column"] = "Decisions,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Circulations";
                defaultRow["Reference Column"] = "Title,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                defaultRow = m_ReferenceMappingTable.NewRow();
                defaultRow["Name"] = "Dockit Default";
                defaultRow["SNo"] = 0;
                defaultRow["List Type"] = "Status List";
                defaultRow["Reference Column"] = "Title,Created,Created By";
                m_ReferenceMappingTable.Rows.Add(defaultRow);

                // Accepting changes makes the defaults count as already stored, so only later user
                // edits register as changes.
                m_ReferenceMappingTable.AcceptChanges();
                m_DefaultReferenceMappingProfilesDataset.AcceptChanges();
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DefaultReferenceMapping", "LoadDefaultReferenceColumnMapping", exception.Message);
            }
        }

        public bool Exists(string ProfileName)
        {
            DataRow profileRow = m_DefaultReferenceProfilesTable.Rows.Find(ProfileName);
            return (profileRow != null);
        }
        #endregion
    }
}
