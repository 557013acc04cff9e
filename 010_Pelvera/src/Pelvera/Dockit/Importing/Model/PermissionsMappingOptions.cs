using System;
using System.Data;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// The task's choices for carrying source permissions over to SharePoint (missing from the first commit; the
    /// wizard's mapping and permission pages set them, the runner reads them through TaskSettings.PermissionsMappingOptions):
    /// the domain, user and permission mapping templates, how NTFS and share permissions are assigned, and what
    /// happens to permissions already at the destination. A single-row settings table saved with the task, typed with
    /// the permission option enumerations of Pelvera.Dockit.
    /// </summary>
    public class PermissionsMappingOptions : Pelvera.DocKIT.SingleRowTable
    {
        internal PermissionsMappingOptions()
        {
            m_DataTable = new DataTable("PermissionsMappingOptions");
            m_DataTable.Columns.Add(new DataColumn("DomainTemplateName", typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn("UserTemplateName", typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn("PermissionsTemplateName", typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn("Profile", typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn("NTFSPermissionsMappingOptions", typeof(NTFSMappingOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn("AssignmentOption", typeof(AssignmentOption), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn("SharePermissionsOptions", typeof(SharePermissionsOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn("GrantUserPermissions", typeof(GrantPermissionsOption), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn("PermissionsExistingOptions", typeof(PermissionsExistingOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn("BreakInheritanceOptions", typeof(BreakInheritanceOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn("LevelofAssignment", typeof(LevelofAssignment), "", MappingType.Attribute));
        }

        public DataTable Table
        {
            get { return m_DataTable; }
        }

        public string DomainTemplateName
        {
            get { return Get("DomainTemplateName", ""); }
            set { Set("DomainTemplateName", value); }
        }

        public string UserTemplateName
        {
            get { return Get("UserTemplateName", ""); }
            set { Set("UserTemplateName", value); }
        }

        public string PermissionsTemplateName
        {
            get { return Get("PermissionsTemplateName", ""); }
            set { Set("PermissionsTemplateName", value); }
        }

        /// <summary>The credential profile the share permissions are read with.</summary>
        public string Profile
        {
            get { return Get("Profile", ""); }
            set { Set("Profile", value); }
        }

        public NTFSMappingOptions NTFSPermissionsMappingOptions
        {
            get { return Get("NTFSPermissionsMappingOptions", NTFSMappingOptions.DoNotAssignNTFSPermissions); }
            set { Set("NTFSPermissionsMappingOptions", value); }
        }

        public AssignmentOption AssignmentOption
        {
            get { return Get("AssignmentOption", AssignmentOption.RespectiveLevels); }
            set { Set("AssignmentOption", value); }
        }

        public SharePermissionsOptions SharePermissionsOptions
        {
            get { return Get("SharePermissionsOptions", SharePermissionsOptions.AssignNTFS); }
            set { Set("SharePermissionsOptions", value); }
        }

        public GrantPermissionsOption GrantUserPermissions
        {
            get { return Get("GrantUserPermissions", GrantPermissionsOption.Always); }
            set { Set("GrantUserPermissions", value); }
        }

        public PermissionsExistingOptions PermissionsExistingOptions
        {
            get { return Get("PermissionsExistingOptions", PermissionsExistingOptions.Skip); }
            set { Set("PermissionsExistingOptions", value); }
        }

        public BreakInheritanceOptions BreakInheritanceOptions
        {
            get { return Get("BreakInheritanceOptions", BreakInheritanceOptions.DonotBreak); }
            set { Set("BreakInheritanceOptions", value); }
        }

        public LevelofAssignment LevelofAssignment
        {
            get { return Get("LevelofAssignment", LevelofAssignment.None); }
            set { Set("LevelofAssignment", value); }
        }

        // Without a row, or with an empty value, a choice reads as its default; setting one creates the row.
        private T Get<T>(string fieldName, T defaultValue)
        {
            if (!rowExists || DBNull.Value.Equals(m_DataRow[fieldName]))
                return defaultValue;
            return (T)m_DataRow[fieldName];
        }

        private void Set(string fieldName, object value)
        {
            checkAndCreateRow();
            m_DataRow[fieldName] = value is string && (string)value == "" ? DBNull.Value : value;
        }
    }
}
