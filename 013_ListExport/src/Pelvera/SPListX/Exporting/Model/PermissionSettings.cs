using System.Xml.Serialization;



namespace Pelvera.SPListX.Exporting.Model

{
    /// <summary>

    /// Permission Settings

    /// </summary>

    [XmlTypeAttribute("PermissionOptions", Namespace = "http://schemas.pelvera.com/SPListX/permissionsettings/")]

    public class PermissionSettings

    {

        /// <summary>

        /// Export Permission

        /// </summary>

        [XmlAttributeAttribute]

        public bool ExportPermission = false;

        /// <summary>

        /// Export Permission details for Sharepoint site

        /// </summary>

        [XmlAttributeAttribute]

        public bool ExportSitePermissions = false;

        /// <summary>

        /// Export Permission details for Sharepoint list or document library

        /// </summary>

        [XmlAttributeAttribute]

        public bool ExportListPermissions = false;

        /// <summary>

        /// Export Permission details for Sharepoint item or document

        /// </summary>

        [XmlAttributeAttribute]

        public bool ExportItemPermissions = false;

        /// <summary>

        /// SiteLevelPermissionAssignmets Donot Extract permissions

        /// </summary>

        [XmlAttributeAttribute]

        public bool DonotExportPermission = true;

        /// <summary>

        /// SiteLevelPermissionAssignmets UserRoleFormat

        /// </summary>

        [XmlAttributeAttribute]

        public bool UserRoleFormat = true;

        /// <summary>

        /// SiteLevelPermissionAssignmets  RoleUserFormat

        /// </summary>

        [XmlAttributeAttribute]

        public bool RoleUserFormat = false;

        /// <summary>

        /// SiteLevelPermissionAssignmets  CreateInheritedColumn

        /// </summary>

        [XmlAttributeAttribute]

        public bool CreateInheritedColumn = false;

        /// <summary>

        /// CreateMembersipFile

        /// </summary>

        [XmlAttributeAttribute]

        public bool CreateMembersipFile = false;

        /// <summary>

        /// IsPermission

        /// </summary>

        [XmlAttributeAttribute]

        public bool IsPermission = false;

    }

}
