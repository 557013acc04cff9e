/*
 * Keeps two source-to-destination string mappings, one for users and one for permissions, as two
 * tables inside one DataSet, and stores them in a per-task XML file. Load must run first. It
 * builds both tables with their schema and primary keys and, when TaskSettingsPath points to a
 * folder holding the file, reads the saved rows back. Add and AddPermissions insert or overwrite a
 * row by source, the delete methods mark rows deleted, and Save writes the whole DataSet under the
 * tasks folder for the given task name.
 */
using System;
using System.Text;
using System.Data;
using System.IO;
using System.Xml;

namespace Pelvera.Brivolix
{
    public class PermissionsMapping
    {
        #region private variables
        /// <summary>
        /// Holds both tables, so its name and the table names become the root and row element names
        /// in the XML.
        /// </summary>
        private DataSet m_PermissionsMappingDataset;
        private DataTable m_userTable;
        private DataTable m_permissionTable;
        /// <summary>
        /// Folder in which LoadProfiles looks for PermissionsMapping.xml; null or empty skips
        /// reading.
        /// </summary>
        private string m_taskSettingspath;
        #endregion private variables

        #region constructors

        public PermissionsMapping()
        {

        }

        #endregion constructors

        #region destructors

        ~PermissionsMapping()
        {
            if (m_userTable != null)
            {
                m_userTable.Dispose();
                m_permissionTable = null;
            }
            if (m_PermissionsMappingDataset != null)
            {
                m_PermissionsMappingDataset.Dispose();
                m_PermissionsMappingDataset = null;
            }
        }
        #endregion destructors

        #region public methods
        /// <summary>
        /// Returns the live table, so edits made through it change what Save writes; null until
        /// Load runs.
        /// </summary>
        public DataTable PermissionTable()
        {
            return m_permissionTable;
        }
        public DataTable UserTable()
        {
            return m_userTable;
        }
        /// <summary>
        /// Upserts by source. Rows.Find uses the primary key set in LoadProfiles, so a second call
        /// with source "a" replaces the destination of the existing "a" row rather than adding a
        /// row. AcceptChanges commits the whole table, so rows marked by an earlier Delete are
        /// removed at this point.
        /// </summary>
        public void Add(string Source, string destination)
        {
            DataRow userRow = m_userTable.Rows.Find(new object[] { Source });

            if (userRow == null)
            {
                userRow = m_userTable.NewRow();
                userRow[Constants.ColumnSource] = Source;
                userRow[Constants.ColumnDestination] = destination;
                m_userTable.Rows.Add(userRow);
                m_userTable.AcceptChanges();
            }
            else
            {
                userRow[Constants.ColumnSource] = Source;
                userRow[Constants.ColumnDestination] = destination;
                m_userTable.AcceptChanges();
            }
        }
        public void AddPermissions(string Source, string destination)
        {
            DataRow userRow = m_permissionTable.Rows.Find(new object[] { Source });

            if (userRow == null)
            {
                userRow = m_permissionTable.NewRow();
                userRow[Constants.ColumnSource] = Source;
                userRow[Constants.ColumnDestination] = destination;
                m_permissionTable.Rows.Add(userRow);
                m_permissionTable.AcceptChanges();
            }
            else
            {
                userRow[Constants.ColumnSource] = Source;
                userRow[Constants.ColumnDestination] = destination;
                m_permissionTable.AcceptChanges();
            }
        }
        /// <summary>
        /// Only marks the row deleted; it stays until AcceptChanges runs, for example inside a
        /// later Add. Returns false when no row has that source.
        /// </summary>
        public bool Delete(string Source)
        {
            DataRow userRow = m_userTable.Rows.Find(Source);
            if (userRow != null)
            {
                userRow.Delete();
                return true;
            }
            return false;
        }
        public bool DeletePermission(string Source)
        {
            DataRow Hrow = m_permissionTable.Rows.Find(Source);
            if (Hrow != null)
            {
                Hrow.Delete();
                return true;
            }
            return false;
        }
        

        /// <summary>
        /// Rebuilds the DataSet from scratch, so rows not yet saved are discarded.
        /// </summary>
        public void Load()
        {
            LoadProfiles();
        }
         //Save permissions mapping XML file
        public void Save(string taskname)
        {
            // The target folder is the tasks folder plus the task name, not TaskSettingsPath, and
            // is created when missing.
            if (!Directory.Exists(DMS.TaskManager.TasksFolderPath + @"\" + taskname))
            {
                Directory.CreateDirectory(DMS.TaskManager.TasksFolderPath + @"\" + taskname);
            }
            XmlTextWriter xmlWriter = null;
            try
            {
                // Encoding.Unicode writes the file as UTF-16.
                xmlWriter = new XmlTextWriter(DMS.TaskManager.TasksFolderPath + @"\" + taskname + @"\PermissionsMapping.xml", Encoding.Unicode);
                m_PermissionsMappingDataset.WriteXml(xmlWriter);
            }
            catch (Exception ex)
            {
                // Logs the message, then rethrows so the caller still sees the failure; finally
                // still flushes and closes the writer.
                Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ExportingApp, Constants.WriteToLogCategory, ex.Message);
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
         
        
        #endregion public methods

        #region Properties
        public string TaskSettingsPath
        {
            get { return m_taskSettingspath; }
            set { m_taskSettingspath = value; }
        }

        #endregion Properties  

        #region Private Methods

        private void LoadProfiles()
        {
            m_PermissionsMappingDataset = new DataSet(Constants.DatasetNameNode);
            m_userTable = m_PermissionsMappingDataset.Tables.Add(Constants.TableElementUserNode);
            m_permissionTable = m_PermissionsMappingDataset.Tables.Add(Constants.TablePermissionMapping);

            // Attribute mapping writes each row as one element carrying source and destination as
            // attributes.
            m_userTable.Columns.Add(new DataColumn(Constants.ColumnSource, typeof(string), "", System.Data.MappingType.Attribute));
            m_userTable.Columns.Add(new DataColumn(Constants.ColumnDestination, typeof(string), "", System.Data.MappingType.Attribute));
            // The primary key on source lets Rows.Find work and keeps a single row per source.
            m_userTable.PrimaryKey = new DataColumn[] { m_userTable.Columns[Constants.ColumnSource] };


            m_permissionTable.Columns.Add(new DataColumn(Constants.ColumnSource, typeof(string), "", System.Data.MappingType.Attribute));
            m_permissionTable.Columns.Add(new DataColumn(Constants.ColumnDestination, typeof(string), "", System.Data.MappingType.Attribute));
            m_permissionTable.PrimaryKey = new DataColumn[] { m_permissionTable.Columns[Constants.ColumnSource] };


            // Without a path or an existing file, the tables stay empty but usable.
            if (!string.IsNullOrEmpty(m_taskSettingspath))
            {
                if (File.Exists(m_taskSettingspath + @"\PermissionsMapping.xml"))
                {
                    m_PermissionsMappingDataset.ReadXml(m_taskSettingspath + @"\PermissionsMapping.xml");
                }
            }
         }
        #endregion Private Methods        
    }
  }
