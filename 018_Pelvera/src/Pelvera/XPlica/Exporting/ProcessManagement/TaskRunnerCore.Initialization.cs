namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    using System;
    using System.Collections.Generic;
    using System.Net;
    using Pelvera.Common.Account;
    using Pelvera.Common.Cryptography;
    using Pelvera.DMS;
    using Pelvera.SharePoint.Remoting.RegistryAPIManagement;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.XPlica.Exporting;
    using Pelvera.XPlica.Exporting.Model;
    using Pelvera.XPlica.Exporting.Model.ContentImportModel;
    using Pelvera.XPlica.Exporting.DMS;
    using Pelvera.XPlica.Exporting.CanvasManagement;
    using Pelvera.XPlica.Exporting.DataManagement;
    using Pelvera.XPlica.Exporting.Exceptions;
    using Pelvera.XPlica.Exporting.Logging;
    using Pelvera.XPlica.Exporting.Model.ExcelModel;
    using Pelvera.XPlica.Exporting.Model.Report;
    using Pelvera.XPlica.Exporting.SecurityManagement;
    using Pelvera.XPlica.Exporting.XPlicaListManagement15;
    using Pelvera.XPlica.Exporting.Model.Report.Task;
    using Pelvera.XPlica.Exporting.Model.Report.New;
    using Microsoft.SharePoint.Client.WorkflowServices;
    using Pelvera.XPlica.Exporting.WorkflowAssociationEngineManagement;
    using Pelvera.XPlica.Exporting.CobaltMigration2013;
    using Pelvera.XPlica.Exporting.ContentMigration2013;
    using Pelvera.XPlica.Exporting.XPlicaListManagement13;
    using Pelvera.SharePoint.Remoting.ObjectModel2013;
    using System.Data.OleDb;

    using System.Diagnostics;
    using System.Xml.Linq;
    using OpenXmlPackaging = DocumentFormat.OpenXml.Packaging;
    using OpenXmlDrawing = DocumentFormat.OpenXml.Drawing;
    using OpenXmlSpreadsheet = DocumentFormat.OpenXml.Spreadsheet;
    

    using RequestManagement = Microsoft.SharePoint.Client;

    // Summary:
    //     Represents the Task Process Management class which holds all the required methods
    //     related to Migration Process
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// The groups created with another owner than the default one, with that owner (.UserGroups adds them, .MigratePermissions and .ListPermissionsCsom set
        /// the owners once the users are migrated), kept for the life of this runner.
        /// </summary>
        private Dictionary<Pelvera.SharePoint.Remoting.SPGroup, string> _groupIds = new Dictionary<Pelvera.SharePoint.Remoting.SPGroup, string>();

        #region Constructor
        public TaskRunnerCore(string serverUrl, string token, bool useDefaultCredentials, bool encrypt,
            bool compress, ICredentials sourceCredentials, ICredentials destinationCredentials, SPAuthenticationMode spSourceAuthenticationMode, SPAuthenticationMode spDestinationAuthenticationMode, CookieContainer sourceContainer, CookieContainer destinationContainer)
            : base(serverUrl, token, useDefaultCredentials, encrypt, compress, sourceCredentials, destinationCredentials, spSourceAuthenticationMode, spDestinationAuthenticationMode, sourceContainer, destinationContainer)
        {
            // Both constructors run the same setup after the base constructor, so library settings
            // and per-list item counters exist before Initialize or PrepareExportProcess are
            // called.
            InitializeLibrarySettings();
            InitializeListItemProcessCountSet();
        }
        public TaskRunnerCore(string serverUrl, string token, bool useDefaultCredentials, bool encrypt, bool compress, ICredentials sourceCredentials, ICredentials destinationCredentials, bool useWebApplicationPolicy, SPAuthenticationMode source, SPAuthenticationMode destination, CookieContainer sourceContainer, CookieContainer destinationContainer)
            : base(serverUrl, token, useDefaultCredentials, encrypt, compress, sourceCredentials, destinationCredentials, source, destination, sourceContainer, destinationContainer)
        {
            InitializeLibrarySettings();
            InitializeListItemProcessCountSet();
        }
        #endregion

        internal override void Initialize()
        {
        }

        /// <summary>
        /// Resets the error count and tracking entries before every run, so figures from a previous
        /// run on this instance are not carried over.
        /// </summary>
        internal override bool PrepareExportProcess()
        {
            _overallErrors = 0;
            ClearTrackEntries(); //CLEARING TASK TRACK ENTRIES     
            
            TrackTaskProcessDetails();
            TrackListItemProcessCount();

            // Both folder and item rule evaluation are switched on here, even before any standard
            // rule is added. With no folder rules configured, folders are migrated only when their
            // rules are satisfied.
            _taskSettings.FolderRuleSettings.ApplyMigrationCondition = true;
            if (_taskSettings.FolderMetadataRules.Count == 0)
                _taskSettings.FolderRuleSettings.MigrateIfRuleSatisfied = true;

            _taskSettings.ItemRuleSettings.ApplyMigrationCondition = true;

            return true;
        }

        /// <summary>
        /// Adds a rule that filters on the IsCheckedOut field to both the folder and item rule
        /// lists, and adds that field to the fetched field set so the rules can be evaluated.
        /// RemoveStandardQueryForFolderAndItemEnumerationProcess undoes it by rebuilding the same
        /// display text, so the rule labels chosen here must stay in step with the ones chosen
        /// there.
        /// </summary>
        private void AddStandardQueryForFolderAndItemEnumerationProcess()
        {
            MigrationRules folderRule = null;
            MetadataSubRules folderSubRule = null;
            MigrationRules itemRule = null;
            MetadataSubRules itemSubRule = null;
            try
            {
                //If No Migration Condition Specified
                if (_taskSettings.FolderMetadataRules.Count == 0)
                {

                    _taskSettings.FolderRuleSettings.ApplyMigrationCondition = true;
                    // Only the empty-list branch forces MigrateIfRuleSatisfied. With user rules
                    // present, their own satisfied or unsatisfied setting is kept.
                    _taskSettings.FolderRuleSettings.MigrateIfRuleSatisfied = true;
                    folderRule = new Pelvera.XPlica.Exporting.Model.MigrationRules(Resources.LL_IsCheckedOut, string.Empty);
                    folderSubRule = new MetadataSubRules(Resources.FIELD_IsCheckedOutField, Resources.CONDITION_NotEqualto, Resources.OPERATOR_AND, Resources.TRUE, BuiltInFieldType.Boolean, string.Empty);
                }
                else
                {
                    _taskSettings.FolderRuleSettings.ApplyMigrationCondition = true;
                    folderRule = new Pelvera.XPlica.Exporting.Model.MigrationRules(Resources.FO_IsCheckedOut, string.Empty);
                    folderSubRule = new MetadataSubRules(Resources.FIELD_IsCheckedOutField, Resources.CONDITION_NotEqualto, Resources.OPERATOR_AND, Resources.TRUE, BuiltInFieldType.Boolean, Resources.OPERATOR_AND);
                }

                folderRule.SubRules = folderSubRule;
                _taskSettings.FolderMetadataRules.Add(folderRule);

                //If No Migration Condition Specified
                if (_taskSettings.ItemMetadataRules.Count == 0)
                {
                    _taskSettings.ItemRuleSettings.ApplyMigrationCondition = true;
                    itemRule = new Pelvera.XPlica.Exporting.Model.MigrationRules(Resources.LO_IsCheckedOut, string.Empty);
                    // Items are kept only when IsCheckedOut is not equal to TRUE, so checked-out
                    // items fail the rule.
                    itemSubRule = new MetadataSubRules(Resources.FIELD_IsCheckedOutField, Resources.CONDITION_NotEqualto, Resources.OPERATOR_AND, Resources.TRUE, BuiltInFieldType.Boolean, string.Empty);
                }
                else
                {
                    itemRule = new Pelvera.XPlica.Exporting.Model.MigrationRules(Resources.IO_IsCheckedOut, string.Empty);
                    itemSubRule = new MetadataSubRules(Resources.FIELD_IsCheckedOutField, Resources.CONDITION_NotEqualto, Resources.OPERATOR_AND, Resources.TRUE, BuiltInFieldType.Boolean, Resources.OPERATOR_AND);
                }

                itemRule.SubRules = itemSubRule;
                _taskSettings.ItemMetadataRules.Add(itemRule);
                // The rule filters on this field, so the field is added to the collection of
                // fields fetched during enumeration.
                _taskSettings.FieldNameCollection.Add(new Pelvera.XPlica.Exporting.Model.FieldNameCollection(Resources.FIELD_IsCheckedOutField, BuiltInFieldType.Boolean));
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.Properties.Resources.ENTITY_METHOD_TO_DMS, Pelvera.XPlica.Exporting.Properties.Resources.METHOD_ADDSTANDARDQUERYFORALL, ex.Message);
            }
        }

        private void RemoveStandardQueryForFolderAndItemEnumerationProcess()
        {
            MigrationRules folderRule = null;
            MetadataSubRules folderSubRule = null;
            MigrationRules itemRule = null;
            MetadataSubRules itemSubRule = null;
            try
            {
                // A count of exactly 1 means only the added rule is left, which matches the
                // empty-list case at add time, so the LL_ label is rebuilt. If user rules were
                // added or removed between add and remove, the wrong label is chosen, Find returns
                // null and the rule stays.
                if (_taskSettings.FolderMetadataRules.Count == 1)
                {
                   folderRule = new Pelvera.XPlica.Exporting.Model.MigrationRules(Resources.LL_IsCheckedOut, string.Empty);
                   folderSubRule = new MetadataSubRules(Resources.FIELD_IsCheckedOutField, Resources.CONDITION_NotEqualto, Resources.OPERATOR_AND, Resources.TRUE, BuiltInFieldType.Boolean, string.Empty);
                }
                else
                {
                        folderRule = new Pelvera.XPlica.Exporting.Model.MigrationRules(Resources.FO_IsCheckedOut, string.Empty);
                        folderSubRule = new MetadataSubRules(Resources.FIELD_IsCheckedOutField, Resources.CONDITION_NotEqualto, Resources.OPERATOR_AND, Resources.TRUE, BuiltInFieldType.Boolean, Resources.OPERATOR_AND);
                    
                }

                // Matching is by DisplayRule text only. The sub-rule built above is never
                // compared, and Find returns just the first rule with equal text.
                MigrationRules removeFolderCurrentRule = _taskSettings.FolderMetadataRules.Find(delegate(MigrationRules rule)
                {
                    return rule.DisplayRule.Equals(folderRule.DisplayRule);
                }
                    );

                if (removeFolderCurrentRule != null)
                {
                    _taskSettings.FolderMetadataRules.Remove(removeFolderCurrentRule);
                }

                // Same count rule as for folders: exactly 1 means the LO_ rule was added alone,
                // otherwise the IO_ rule joined with AND.
                if (_taskSettings.ItemMetadataRules.Count == 1)
                {
                    itemRule = new Pelvera.XPlica.Exporting.Model.MigrationRules(Resources.LO_IsCheckedOut, string.Empty);
                    itemSubRule = new MetadataSubRules(Resources.FIELD_IsCheckedOutField, Resources.CONDITION_NotEqualto, Resources.OPERATOR_AND, Resources.TRUE, BuiltInFieldType.Boolean, string.Empty);
                }
                else
                {
                    itemRule = new Pelvera.XPlica.Exporting.Model.MigrationRules(Resources.IO_IsCheckedOut, string.Empty);
                    itemSubRule = new MetadataSubRules(Resources.FIELD_IsCheckedOutField, Resources.CONDITION_NotEqualto, Resources.OPERATOR_AND, Resources.TRUE, BuiltInFieldType.Boolean, Resources.OPERATOR_AND);
                }

                MigrationRules removeItemCurrentRule = _taskSettings.ItemMetadataRules.Find(delegate(MigrationRules rule)
                {
                    return rule.DisplayRule.Equals(itemRule.DisplayRule);
                }
                    );

                if (removeItemCurrentRule != null)
                {
                    _taskSettings.ItemMetadataRules.Remove(removeItemCurrentRule);
                }
                // This removes a newly built instance. Whether the entry added earlier is removed
                // depends on how FieldNameCollection defines equality.
                _taskSettings.FieldNameCollection.Remove(new Pelvera.XPlica.Exporting.Model.FieldNameCollection(Resources.FIELD_IsCheckedOutField, BuiltInFieldType.Boolean));
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.Properties.Resources.ENTITY_METHOD_TO_DMS, Pelvera.XPlica.Exporting.Properties.Resources.METHOD_ADDSTANDARDQUERYFORITEM, ex.Message);
            }
        }
    }
}
