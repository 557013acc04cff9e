using System.Collections.Generic;
using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.Model
{
    [XmlType("SPPermissionSettings", Namespace = "http://schemas.pelvera.com/xplica2010/sppermissionSettings/")]
    public class SPPermissionSettings
    {
        /// <summary>
        /// Permissions apply to both site and list scope by default.
        /// </summary>
        [XmlAttribute]
        public PermissionOptionType optionType = PermissionOptionType.Both;
        
        /// <summary>
        /// This field has no initialiser, so it defaults to Migrate, the zero member.
        /// </summary>
        [XmlAttribute]
        public PermissionOption option;

        [XmlAttribute]
        public PermissionOption migrateRoles = PermissionOption.Migrate;

        /// <summary>
        /// When a role already exists at the destination it is updated by default.
        /// </summary>
        [XmlAttribute]
        public updateObjectsOption migrateRolesIfAvailable = updateObjectsOption.Update;

        [XmlAttribute]
        public PermissionOption migrateUserAndUserGroups = PermissionOption.Migrate;

        [XmlAttribute]
        public updateObjectsOption migrateUserAndUserGroupsIfAvailable = updateObjectsOption.Update;

        /// <summary>
        /// By default list inheritance is kept as it is in the source.
        /// </summary>
        [XmlAttribute]
        public ListInheritanceOption migratePermissionsRegardLessOfInheritance = ListInheritanceOption.MaintainAsInSource;
        

        public enum PermissionOption
        {
            Migrate = 0,
            DoNotMigrate = 1,
            // The names that 039's permissions page uses.
            yes = Migrate,
            no = DoNotMigrate,
            // The names that 039's task wizard pages use.
            MigratePermission = Migrate,
            DontMigratePermission = DoNotMigrate,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            SamePermission = Migrate,
            DifferentPermission = 2,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            Migrate_permissions = Migrate,
            Skip_all_permissions = DoNotMigrate
        }

        public enum updateObjectsOption
        {
            Update = 0,
            Ignore = 1,
            Overwrite = 2,
            doNotUpdateIfAvailable = Ignore,
            updateIfAvailable = Update,
            OverWriteIfAvailable = Overwrite,
            // MetadataImporter.ListPermissions's role step: keep the destination role and add the source role's rights to it.
            DontOverwrite = Update,
            // The names that 039's task wizard pages use.
            AlwasyUpdate = Update,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            updateByDefault = 3
        }

        public enum ListInheritanceOption
        {
            MaintainAsInSource = 0,
            Inherit = 1,
            BreakInheritance = 2,
            maintainInheritance = MaintainAsInSource,
            // The name MetadataImporter.ListPermissions (the list permission step) uses.
            AsInSource = MaintainAsInSource,
            assignPermissionsOnTarget = Inherit
        }

        /// <summary>
        /// Members are saved by name, so Site, List, Both and None must keep their spelling for
        /// stored settings to load.
        /// </summary>
        public enum PermissionOptionType
        {
            Site = 0,
            List = 1,
            Both = 2,
            None = 3,
            // The names that 039's task wizard pages use.
            SiteOption = Site,
            ListOption = List,
            SiteAndListOption = Both,
            NoOption = None
        }
    }
}
