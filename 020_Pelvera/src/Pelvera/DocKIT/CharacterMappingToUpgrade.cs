using System;
using System.Data;
using System.IO;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows.Forms;
using System.Web;



namespace Pelvera.DocKIT
{
    #region CLASS CharacterMappingToUpgrade
    /// <summary>
    /// This class can be used to manage the character mappings stored in the given configuration folder.
    /// </summary>

    public class CharacterMappingToUpgrade
    {
        #region Private Members

        private DataSet m_CharacterMappingProfilesDataset;
        private DataTable m_ProfilesTable;
        private DataTable m_MappingTable;

        #endregion
        #region Constructor Implementation
        /// <summary>
        /// To create the profile object.
        /// </summary>

        public CharacterMappingToUpgrade(string configpath)
        {
            LoadProfiles(configpath);
        }
        #endregion
        #region Destructor Implementation

        /// <summary>
        /// Finalizer runs on the finalizer thread and disposes the dataset even if the caller still
        /// holds rows from Mappings.
        /// </summary>
        ~CharacterMappingToUpgrade()
        {
            m_ProfilesTable.Dispose();
            m_ProfilesTable = null;

            m_CharacterMappingProfilesDataset.Dispose();
            m_CharacterMappingProfilesDataset = null;
        }
        #endregion
        #region Function Member
        /// <summary>
        /// Returns the read only list of the available profiles.
        /// </summary>

        public ReadOnlyCollection<string> Profiles()
        {
            List<string> availProfiles = new List<string>();
            foreach (DataRow row in m_ProfilesTable.Rows)
            {
                if (row.RowState != DataRowState.Deleted)
                {
                    availProfiles.Add(row["Name"].ToString());
                }
            }
            return availProfiles.AsReadOnly();

        }
        /// <summary>
        /// Returns the mapping list of the given profile.
        /// </summary>
        /// <param name="profile">Name of the profile</param>

        public DataRow[] Mappings(string profile)
        {
            DataRow profileRow = m_ProfilesTable.Rows.Find(profile);
            if (profileRow == null)
            {
                return null;
            }

            return profileRow.GetChildRows("Profile_Mapping");
        }
        #endregion
        #region Modifier Functions

        /// <summary>
        /// To create a new character mapping profile.
        /// </summary>
        /// <param name="ProfileName">Name of the profile to be created</param>

        public void Add(string ProfileName)
        {
            m_ProfilesTable.Rows.Add(new Object[] { ProfileName });
        }
        /// <summary>
        /// To add the find and replace character to the  profile.
        /// </summary>
        /// <param name="ProfileName">Name of the profile to which to be added</param>
        /// <param name="FindChars">Character to be found</param>
        /// <param name="ReplaceChars">Character to be replaced</param>
        public void Add(string ProfileName, string FindChars, string ReplaceChars)
        {
            DataRow MappingRow = m_MappingTable.Rows.Find(new Object[] { ProfileName, FindChars });


            DataRow lastRow;
            // Next serial number is one past the last row's SNo, or 1 when the table is empty;
            // last SNo 4 gives 5.
            double lastSno = m_MappingTable.Rows.Count;
            if (lastSno == 0)
            {
                lastSno = 1;
            }
            else
            {
                lastRow = m_MappingTable.Rows[m_MappingTable.Rows.Count - 1];

                // A deleted row only exposes its Original version, so reading the Default version
                // would throw.
                if (lastRow.RowState == DataRowState.Deleted)
                {
                    lastSno = Convert.ToDouble(lastRow["SNo", DataRowVersion.Original]) + 1;
                }
                else
                {
                    lastSno = Convert.ToDouble(lastRow["SNo", DataRowVersion.Default]) + 1;
                }


            }



            // Duplicate (profile, find chars) pairs are skipped silently; the existing replacement
            // is left unchanged.
            if (MappingRow == null)
            {
                MappingRow = m_MappingTable.NewRow();

                MappingRow["Name"] = ProfileName;
                 MappingRow["SNo"] = lastSno;
                MappingRow["FindChars"] = FindChars;
                MappingRow["ReplaceChars"] = ReplaceChars;
                m_MappingTable.Rows.Add(MappingRow);
                // AcceptChanges here commits every pending change in the table, including earlier
                // deletes from Clear.
                m_MappingTable.AcceptChanges();
            }

        }
        /// <summary>
        /// To delete the profile.
        /// </summary>
        /// <param name="ProfileName">Name of the profile to be deleted</param>
        public bool Delete(string ProfileName)
        {
            bool deleted = false;
            DataRow profileRow = m_ProfilesTable.Rows.Find(ProfileName);

            if (profileRow != null)
            {
                // The child mapping rows are handled by the relation's default cascade rule.
                profileRow.Delete();
                deleted = true;
            }
            return deleted;
        }
        /// <summary>
        /// To clear all the character mappings in the profile.
        /// </summary>
        /// <param name="ProfileName">Name of the profile to be cleared.</param>
        public void Clear(string ProfileName)
        {
            DataRow[] mappingRows = Mappings(ProfileName);
            if (mappingRows == null)
            {
                return;
            }

            foreach (DataRow profileRow in mappingRows)
            {
                // Rows are only marked deleted, and they stay in the table until changes are
                // accepted.
                profileRow.Delete();
            }

        }
        /// <summary>
        /// To load the profile
        /// </summary>
        /// <param name="configPath">path of the config file</param>

        private void LoadProfiles(string configPath)
        {
            m_CharacterMappingProfilesDataset = new DataSet("Profiles");
            m_ProfilesTable = m_CharacterMappingProfilesDataset.Tables.Add("Profile");
            m_MappingTable = m_CharacterMappingProfilesDataset.Tables.Add("Mapping");

            m_ProfilesTable.Columns.Add(new DataColumn("Name", typeof(String), "", MappingType.Attribute));
            // Profile names are unique, so adding the same name twice throws a constraint
            // exception.
            m_ProfilesTable.PrimaryKey = new DataColumn[] { m_ProfilesTable.Columns["Name"] };

            m_MappingTable.Columns.Add(new DataColumn("Name", typeof(String), "", MappingType.Hidden));
            m_MappingTable.Columns.Add(new DataColumn("SNo", typeof(double), "", MappingType.Hidden));
            m_MappingTable.Columns.Add(new DataColumn("FindChars", typeof(String), "", MappingType.Attribute));
            m_MappingTable.Columns.Add(new DataColumn("ReplaceChars", typeof(String), "", MappingType.Attribute));

            m_MappingTable.Columns["SNo"].AutoIncrement = true;

            // The key is (Name, FindChars), so the same find characters can appear in different
            // profiles but only once per profile.
            m_MappingTable.PrimaryKey = new DataColumn[] { m_MappingTable.Columns["Name"],
                                                           m_MappingTable.Columns["FindChars"] };

            DataRelation relation = new DataRelation("Profile_Mapping",
                                        m_ProfilesTable.Columns["Name"], m_MappingTable.Columns["Name"]);

            // Nested lets the XML hold mapping elements inside their profile element, which
            // ReadXml relies on to link them.
            relation.Nested = true;
            m_CharacterMappingProfilesDataset.Relations.Add(relation);

            // If the file is missing, the profile list stays empty and no error is raised.
            if (File.Exists(configPath + @"\NamingRules.XML"))
            {
                m_CharacterMappingProfilesDataset.ReadXml(configPath + @"\NamingRules.XML");
            }
        }
        /// <summary>
        /// To check if the profile exists.
        /// </summary>
        /// <param name="ProfileName">Name of the profile</param>

        public bool Exists(string ProfileName)
        {
            DataRow profileRow = m_ProfilesTable.Rows.Find(ProfileName);

            return !(null == profileRow);
        }
        #endregion

    }
    #endregion
}
