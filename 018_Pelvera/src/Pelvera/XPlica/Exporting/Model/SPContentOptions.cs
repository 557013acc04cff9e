using System.Collections.Generic;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace Pelvera.XPlica.Exporting.Model
{
    [XmlType("SPContentOptions", Namespace = "http://schemas.pelvera.com/xplica2010/SPContentOptions/")]
    public class SPContentOptions
    {
        /// <summary>
        /// With no initialiser, existing alerts default to Skip and existing workflows to Skip, the
        /// zero members.
        /// </summary>
        [XmlAttribute]
        public AlertsConflict ExistingAlerts;

        [XmlAttribute]
        public WorkflowsConflict ExistingWorkflows;

        /// <summary>
        /// Both workflow history flags default to false.
        /// </summary>
        [XmlAttribute]
        public bool SiteWorkflowHistory;

        [XmlAttribute]
        public bool ListWorkflowHistory;

        [XmlAttribute]
        public WorkflowSettings WorkflowOption = WorkflowSettings.Migrate;

        [XmlAttribute]
        public WorkflowTypes WorkflowType = WorkflowTypes.Both;

       /// <summary>
       /// Alerts are migrated by default, even though DoNotMigrate is the zero member of
       /// AlertOptions.
       /// </summary>
       [XmlAttribute]
        public AlertOptions AlertOption = AlertOptions.Migrate;

        public enum AlertOptions
        {
            DoNotMigrate = 0,
            Migrate = 1,
            // The names that 039's task wizard pages use.
            DoesMigrateAlerts = Migrate,
            DontMigrateAlerts = DoNotMigrate,
            // The names that 039's publish wizard SharePoint options page uses (conflict choices matched by its radios Keep,
            // Replace and Skip; a name with no meaning here is a value of its own).
            Do = Migrate,
            DoNothing = DoNotMigrate,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            ExportAllAlerts = Migrate
        }

        public enum AlertsConflict
        {
            Skip = 0,
            Merge = 1,
            Replace = 2,
            // The names that 039's task wizard pages use (Askme: the choice is left to the run).
            Askme,
            // The names that 039's publish wizard SharePoint options page uses (conflict choices matched by its radios Keep,
            // Replace and Skip; a name with no meaning here is a value of its own).
            Update = Merge,
            Copy = Replace,
            Override = Skip,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            OverwriteAlerts = Replace,
            SkipConflictingAlerts = Skip
        }

        public enum WorkflowSettings
        {
            DoNotMigrate = 0,
            Migrate = 1,
            // The names that 039's task wizard pages use.
            DoesMigrateWorkflows = Migrate,
            DontMigrateAnyWorkflows = DoNotMigrate,
            // The names that 039's publish wizard SharePoint options page uses (conflict choices matched by its radios Keep,
            // Replace and Skip; a name with no meaning here is a value of its own).
            Do = Migrate,
            DoNothing = DoNotMigrate,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            Skip = DoNotMigrate
        }

        public enum WorkflowTypes
        {
            Site = 0,
            List = 1,
            Both = 2,
            // No workflow type chosen (018's runners .FolderItemsAndAttachments and .ExportFolder test for it).
            None = 3,
            // The names that 039's task wizard pages use.
            SiteOnly = Site,
            ListOnly = List,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            SiteWorkflow = Site,
            ListWorkflow = List,
            WorkflowHistory = 4,
            // The names that 039's publish wizard SharePoint options page uses (conflict choices matched by its radios Keep,
            // Replace and Skip; a name with no meaning here is a value of its own).
            DoNothing = None,
            SharePoint2007 = 5,
            SharePoint2010 = 6,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            Migrate_All_Workflows = Both,
            Migrate_All_Custom_Workflows = 7,
            Migrate_All_SharePoint_Default_Workflows = 8
        }

        /// <summary>
        /// There is no Merge member here, unlike AlertsConflict.
        /// </summary>
        public enum WorkflowsConflict
        {
            Skip = 0,
            Replace = 1,
            // The names that 039's task wizard pages use (Askme: the choice is left to the run).
            Askme,
            // The names that 039's publish wizard SharePoint options page uses (conflict choices matched by its radios Keep,
            // Replace and Skip; a name with no meaning here is a value of its own).
            Update = Skip,
            Copy = Replace,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            OverwriteWorkflows = Replace
        }
    }
}
