using System;
using System.Data;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Pelvera.Windows.Application.Logging;

namespace DocumentTools
{
    #region NamingRules

    /// <summary>
    /// A class for managing profile names and their renaming rules, loaded from a XML file.
    /// </summary>
    public class NamingProfileStore
    {
        #region Private Members

        /// <summary>
        /// A DataSet object for storing the Profile and Mapping table.
        /// </summary>
        private DataSet profileDataSet;

        /// <summary>
        /// An object of DataTable for storing the Profile.
        /// </summary>
        private DataTable profileTable;

        /// <summary>
        /// An object of DataTable for storing the renaming rule.
        /// </summary>
        private DataTable mappingTable;

        #endregion

        #region Constructors

        /// <summary>
        /// A parameterized constructor.
        /// </summary>
        /// <param name="namingRulesDir">A string object for storing the directory in which naming rules file can stored.</param>
        public NamingProfileStore(string namingRulesDir)
        {
            // The tables and the relation must exist before ReadXml runs, so the file is read into
            // this fixed schema.
            InitializeTables(namingRulesDir);
        }

        #endregion

        #region Destructors

        /// <summary>
        /// A Destructor.
        /// </summary>
        ~NamingProfileStore()
        {
            // A finalizer may run after these members are gone, and a constructor that threw can
            // leave them null.
            profileTable.Dispose();
            profileTable = null;

            profileDataSet.Dispose();
            profileDataSet = null;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// A method for getting the existing profiles.
        /// </summary>
        /// <returns>A readonlycollection object storing profile names.</returns>
        public ReadOnlyCollection<string> GetProfileNames()
        {
            List<string> profileList = new List<string>();

            foreach (DataRow row in profileTable.Rows)
            {
                if (row.RowState != DataRowState.Deleted)
                {
                    profileList.Add(row["Name"].ToString());
                }
            }

            return profileList.AsReadOnly();
        }

        /// <summary>
        /// Gets the renaming rules for an existing profile.
        /// </summary>
        /// <param name="profileName">The name of the profile.</param>
        /// <returns>An array object of DataRows that contains the renaming rules for a profile.</returns>
        public DataRow[] GetProfileMappings(string profileName)
        {
            // Find searches on the primary key, which is Name alone, so names must be unique and
            // the match is exact.
            DataRow profile = profileTable.Rows.Find(profileName);

            if (profile == null)
            {
                // Callers that loop over the result must check for null.
                return null;
            }

            return profile.GetChildRows("Profile_Mapping");
        }

        /// <summary>
        /// Adds a profile to the internal data store.
        /// </summary>
        /// <param name="profileName">The name of the profile.</param>
        public void AddProfile(string profileName)
        {
            // A name already present breaks the primary key and throws a ConstraintException.
            profileTable.Rows.Add(new object[] { profileName });
        }

        /// <summary>
        /// Adds a renaming rule for a profile to the internal data store.
        /// </summary>
        /// <param name="profileName">The name of the profile.</param>
        /// <param name="findChars">The characters to be looked for in the name of the file.</param>
        /// <param name="replaceChars">The characters that should be used in the place of the previously found characters.</param>
        public void AddMapping(string profileName, string findChars, string replaceChars)
        {
            // Name plus FindChars is the key, so a second rule with the same find text for the
            // same profile is ignored, not replaced.
            DataRow mapping = mappingTable.Rows.Find(new object[] { profileName, findChars });

            // The next SNo is one past the last row's, so two rows already with SNo 1 and 2 give
            // 3.
            double serialNumber = mappingTable.Rows.Count;
            DataRow previousRow;

            if (serialNumber == 0)
            {
                serialNumber = 1;
            }
            else
            {
                previousRow = mappingTable.Rows[mappingTable.Rows.Count - 1];
                // A deleted row only keeps its Original version, and reading the current one would
                // throw.
                if (previousRow.RowState == DataRowState.Deleted)
                {
                    serialNumber = Convert.ToDouble(previousRow["SNo", DataRowVersion.Original]) + 1;
                }
                else
                {
                    serialNumber = Convert.ToDouble(previousRow["SNo", DataRowVersion.Default]) + 1;
                }
            }

            if (mapping == null)
            {
                mapping = mappingTable.NewRow();
                mapping["Name"] = profileName;
                mapping["SNo"] = serialNumber;
                mapping["FindChars"] = findChars;
                mapping["ReplaceChars"] = replaceChars;

                mappingTable.Rows.Add(mapping);

                // Accepting commits every pending change in the table, including earlier deletes,
                // which then leave the row collection.
                mappingTable.AcceptChanges();
            }
        }

        /// <summary>
        /// Removes a profile from the internal data store.
        /// </summary>
        /// <param name="profileName">The name of the profile.</param>
        /// <returns>True if the profile is removed; otherwise false.</returns>
        public bool RemoveProfile(string profileName)
        {
            DataRow profile = profileTable.Rows.Find(profileName);

            if (profile != null)
            {
                // Delete only marks the row, and Find does not return deleted rows, so a deleted
                // name can be added again.
                profile.Delete();
                return true;
            }

            return false;
        }

        /// <summary>
        /// Removes all renaming rules defined for a profile from the internal data store.
        /// </summary>
        /// <param name="profileName">The name of the profile.</param>
        public void RemoveMappings(string profileName)
        {
            DataRow[] rules = GetProfileMappings(profileName);
            if (rules == null)
            {
                return;
            }

            foreach (DataRow rule in rules)
            {
                rule.Delete();
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// A method for creating the table.
        /// </summary>
        private void InitializeTables(string namingRulesDir)
        {
            profileDataSet = new DataSet("Profiles");

            profileTable = profileDataSet.Tables.Add("Profile");
            mappingTable = profileDataSet.Tables.Add("Mapping");

            // The profile name is written as an XML attribute, and mapping Name and SNo are
            // Hidden, so the nesting in the file carries the link to the profile.
            profileTable.Columns.Add(new DataColumn("Name", typeof(string), string.Empty, MappingType.Attribute));

            profileTable.PrimaryKey = new DataColumn[] { profileTable.Columns["Name"] };

            mappingTable.Columns.Add(new DataColumn("Name", typeof(string), string.Empty, MappingType.Hidden));
            mappingTable.Columns.Add(new DataColumn("SNo", typeof(double), string.Empty, MappingType.Hidden));
            mappingTable.Columns.Add(new DataColumn("FindChars", typeof(string), string.Empty, MappingType.Attribute));
            mappingTable.Columns.Add(new DataColumn("ReplaceChars", typeof(string), string.Empty, MappingType.Attribute));

            // AutoIncrement only fills SNo when it is left unset; AddMapping always sets it.
            mappingTable.Columns["SNo"].AutoIncrement = true;
            mappingTable.PrimaryKey = new DataColumn[] { mappingTable.Columns["Name"], mappingTable.Columns["FindChars"] };

            DataRelation rel = new DataRelation("Profile_Mapping", profileTable.Columns["Name"], mappingTable.Columns["Name"]);
            // Nested makes each Mapping element sit inside its Profile element in the XML.
            rel.Nested = true;

            profileDataSet.Relations.Add(rel);

            // With no file the store starts empty.
            if (System.IO.File.Exists(namingRulesDir + "\\" + "NamingRules.XML"))
            {
                profileDataSet.ReadXml(namingRulesDir + "\\" + "NamingRules.XML");
            }
        }

        /// <summary>
        /// Checks if the given profile exists in the profile collection.
        /// </summary>
        /// <param name="profileName">The name of the profile.</param>
        /// <returns>True if the profile exists in the collection; otherwise false.</returns>
        public bool ProfileExists(string profileName)
        {
            DataRow profile = profileTable.Rows.Find(profileName);
            return (null == profile ? false : true);
        }

        #endregion
    }

    #endregion
}
