/*
 * Keeps named character-mapping profiles, each a list of find/replace character pairs, in one
 * DataSet and stores them as NamingRules.XML under TaskManager.ConfigFolderPath. LoadProfiles, run
 * by the constructor, builds a Profile table and a Mapping table joined by a nested relation on
 * Name, then fills them from the file if it exists. The query methods read these tables, and the
 * Add, Delete and Clear methods change rows in memory. Deleted rows stay in the tables as marked
 * rows until AcceptChanges runs, either in Save or when a mapping is added, so nothing reaches
 * disk until Save.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.IO;
using System.Xml;
using Pelvera.Windows.Application.Logging;
using Pelvera.DocKIT.Properties;

namespace Pelvera.DocKIT
{
    public class CharacterMapping
    {
        /// <summary>
        /// Owns both tables and the Profile_Mapping relation, so accepting or writing it covers
        /// profiles and mappings together.
        /// </summary>
        private System.Data.DataSet m_CharacterMappingProfilesDataset;
        private System.Data.DataTable m_ProfilesTable;
        private System.Data.DataTable m_MappingTable;

        /// <summary>
        /// Load the profiles from the default xml file path
        /// </summary>
        public CharacterMapping()
        {
            LoadProfiles();
        }

        /// <summary>
        /// As the callers create it. This product keeps one profile store, so the online-template flag picks
        /// no other file.
        /// </summary>
        public CharacterMapping(bool isO365Template)
            : this()
        {
        }

        ~CharacterMapping()
        {
            // Only the profile table and the DataSet are disposed here; the mapping table
            // reference is left as is.
            m_ProfilesTable.Dispose();
            m_ProfilesTable = null;
            m_CharacterMappingProfilesDataset.Dispose();
            m_CharacterMappingProfilesDataset = null;
        }

        /// <summary>
        ///  Read the all profiles.
        /// </summary>
        public ReadOnlyCollection<string> Profiles()
        {
            List<string> profiles = new List<string>();

            foreach (DataRow rowProfiles in m_ProfilesTable.Rows)
            {
                // Deleted rows stay in the collection until AcceptChanges, and reading a deleted
                // row's current value throws, so they are skipped.
                if (rowProfiles.RowState != DataRowState.Deleted)
                {
                    profiles.Add(rowProfiles["Name"].ToString());
                }
            }
            return profiles.AsReadOnly();
        }

        /// <summary>
        /// Get the profile mapping list.
        /// </summary>
        public DataRow[] Mappings(string profile)
        {
            // Find searches on the Name primary key; a null result means no such profile, which
            // callers such as Clear check for.
            DataRow profileRow = m_ProfilesTable.Rows.Find(profile);
            if (profileRow == null)
            {
                return null;
            }
            else
            {
                // The nested relation links each profile to its Mapping rows by Name, so this
                // returns that profile's pairs.
                return profileRow.GetChildRows("Profile_Mapping");
            }
        }

        /// <summary>
        /// Add a new profile
        /// </summary>
        public void Add(string ProfileName)
        {
            // Name is the primary key, so adding an existing name throws a ConstraintException.
            m_ProfilesTable.Rows.Add(new Object[] { ProfileName });
        }

        /// <summary>
        /// add a mapping
        /// </summary>
        public void Add(string ProfileName, string FindChars, string ReplaceChars)
        {
            // Looks for an existing pair on the (Name, FindChars) key; if one exists, nothing is
            // added and ReplaceChars is not updated.
            DataRow mapping = m_MappingTable.Rows.Find(new Object[] { ProfileName, FindChars });
            DataRow lastRow;

            double SNo;
            // The serial number is one more than the last row's SNo, for example 5 after a last
            // row of 4, and 1 for an empty table.
            if (m_MappingTable.Rows.Count == 0)
                SNo = 1;
            else
            {
                lastRow = m_MappingTable.Rows[m_MappingTable.Rows.Count - 1];
                // A deleted row has no current version, so its original SNo is read instead.
                if (lastRow.RowState == DataRowState.Deleted)
                    SNo = Convert.ToDouble(lastRow["SNo", DataRowVersion.Original]) + 1;
                else
                    SNo = Convert.ToDouble(lastRow["SNo", DataRowVersion.Default]) + 1;
            }

            if (mapping == null)
            {
                mapping = m_MappingTable.NewRow();
                mapping["Name"] = ProfileName;
                mapping["SNo"] = SNo;
                mapping["FindChars"] = FindChars;
                mapping["ReplaceChars"] = ReplaceChars;
                // The relation adds a foreign-key constraint by default, so this throws if no
                // profile row has this Name.
                m_MappingTable.Rows.Add(mapping);
                // Commits every pending change in the mapping table, including rows marked deleted
                // by Clear or by a cascading profile delete, which are removed for good here.
                m_MappingTable.AcceptChanges();
            }
        }

        /// <summary>
        /// Deletes the selected profile.
        /// </summary>
        public bool Delete(string ProfileName)
        {
            DataRow profileRow = m_ProfilesTable.Rows.Find(ProfileName);
            if (profileRow != null)
            {
                // Only marks the row; by the relation's default cascade rule its mappings are
                // marked deleted too, and all of them go at the next AcceptChanges.
                profileRow.Delete();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Clear the mappings of the selected profile.
        /// </summary>
        public void Clear(string ProfileName)
        {
            DataRow[] mappingRows = Mappings(ProfileName);
            if (mappingRows == null)
            {
                return;
            }
            foreach (DataRow mappingRow in mappingRows)
            {
                // Marks each mapping deleted; they disappear on the next Save or mapping Add.
                mappingRow.Delete();
            }
        }
        
        /// <summary>
        /// Saves the Profile into the xml file.
        /// </summary>
        public void Save(bool isO365Template)
        {
            Save();
        }

        public void Save()
        {
            // Committing first removes rows marked deleted, so they are left out of the file.
            m_CharacterMappingProfilesDataset.AcceptChanges();

            if (!Directory.Exists(TaskManager.ConfigFolderPath))
            {
                Directory.CreateDirectory(TaskManager.ConfigFolderPath);
            }
            XmlTextWriter xmlWriter = null;
            try
            {
                // Replaces the file with UTF-16 text.
                xmlWriter = new XmlTextWriter(TaskManager.ConfigFolderPath + @"\NamingRules.XML",
                                                      System.Text.Encoding.Unicode);
                // Hidden columns are left out, and because the relation is nested, each profile's
                // mappings are written inside that profile's element.
                m_CharacterMappingProfilesDataset.WriteXml(xmlWriter);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMapping",
                                   "Save", ex.Message);
                // The error is logged, then rethrown to the caller; the finally block still closes
                // the writer.
                throw;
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

        /// <summary>
        /// Load the all profiles from xml file.
        /// </summary>
        private void LoadProfiles()
        {
            m_CharacterMappingProfilesDataset = new DataSet("Profiles");
            // The schema is built before ReadXml, so the file is read into these tables and keys
            // rather than an inferred schema.
            m_ProfilesTable = m_CharacterMappingProfilesDataset.Tables.Add("Profile");
            m_MappingTable = m_CharacterMappingProfilesDataset.Tables.Add("Mapping");
            //-- Columns creation for 'Profile' table
            m_ProfilesTable.Columns.Add(new DataColumn("Name", Type.GetType("System.String"), "",
                                                                            MappingType.Attribute));
            m_ProfilesTable.PrimaryKey = new DataColumn[] { m_ProfilesTable.Columns["Name"] };

            //-- Columns creation for 'Mapping' table
            m_MappingTable.Columns.Add(new DataColumn("Name", Type.GetType("System.String"), "",
                                                                            MappingType.Hidden));
            // SNo is hidden from the XML, so it is not read back from the file; its AutoIncrement
            // setting below numbers the rows again on each load.
            m_MappingTable.Columns.Add(new DataColumn("SNo", Type.GetType("System.Double"), "",
                                                                            MappingType.Hidden));
            m_MappingTable.Columns.Add(new DataColumn("FindChars", Type.GetType("System.String"), "",
                                                                            MappingType.Attribute));
            m_MappingTable.Columns.Add(new DataColumn("ReplaceChars", Type.GetType("System.String"), "",
                                                                            MappingType.Attribute));
            m_MappingTable.Columns["SNo"].AutoIncrement = true;
            m_MappingTable.PrimaryKey = new DataColumn[] { m_MappingTable.Columns["Name"],
                                                           m_MappingTable.Columns["FindChars"] };
            DataRelation dRelation = new DataRelation("Profile_Mapping", m_ProfilesTable.Columns["Name"],
                                                                       m_MappingTable.Columns["Name"]);
            // Nested makes each profile's mapping elements sit inside its Profile element in the
            // XML.
            dRelation.Nested = true;
            m_CharacterMappingProfilesDataset.Relations.Add(dRelation);
            // With no file yet, the tables start empty and a Save creates the file.
            if (File.Exists(TaskManager.ConfigFolderPath + @"\NamingRules.XML"))
            {
                m_CharacterMappingProfilesDataset.ReadXml(TaskManager.ConfigFolderPath + @"\NamingRules.XML");
            }
        }

        /// <summary>
        /// If the specified profile exists, it returns true else false.
        /// </summary>
        public bool Exists(string ProfileName)
        {
            // Same primary-key lookup as Mappings.
            DataRow profileRow = m_ProfilesTable.Rows.Find(ProfileName);
            if (null == profileRow)
                return false;
            return true;
        }
    }
}
