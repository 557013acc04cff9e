// The migration rule checks of TaskRunnerCore.RuleChecks (PrepareListExport, PrepareFolderExport, PrepareFileExport,
// PrepareListItemExport, ValidateMetadataRules), which the main version's partials call (.DestinationAssociation, .ExportFolder, .ExportProcess, .InventoryProcess), joined to the
// main version's rule table. Missing from the first commit, written from .RuleChecks's calls:
// - its names for the main set's values: the task (_TaskDefinition = _taskSettings), the rule table and its row
//   (CurrentRowTable = TaskRunnerCore.ImportedItemsAndRuleTables's _metadataRuleTable, currentRowTableSource = .MetadataRuleRows's _metadataRuleRow), the list
//   condition (listRuleExpression = TaskRunnerCore.ImportedItemsAndRuleTables's _migrationConditionQuery), and the folder and item conditions, which
//   TaskRunnerCore.ImportedItemsAndRuleTables's PrepareMetadataRuleTableStructure builds through PrepareFolder/ItemMigrationQueryString;
// - the object's values (init*BasicParameters) and the rule row's filling: SetMetaDataParameter hands the system values on
//   to .MetadataRuleRows's CopyDefaultValueIntoMetadataRuleRow (the values the main rule table has no column for – users, time zone, the
//   formatted dates, the count – are not written), FillRuleRow the folder's or file's own columns to .MetadataRuleRows's
//   CopyCustomColumnsIntoMetadataRuleRow, ChangeSystemValue the object's depth below its list's root folder;
// - PrepareWebExport, which the main set calls (.ExportProcess, .MigrateWeb) and .RuleChecks does not hold: the list check's steps for a web.
// ErrorLogger is the program's active error log (017's ErrorLog).
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Model;
using R = Pelvera.SharePoint.Remoting;
using W = Pelvera.XPlica.Exporting.SPObjectModelWrapper;
using VL = Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>The cache user .RuleChecks's runner declares itself; its cache (the constructor's) is in the part set aside.</summary>
    public interface ICacheConsumer
    {
    }

    internal static class ErrorLogger
    {
        public static IErrorLogWriter GetInstance()
        {
            return ErrorLog.ActiveErrorLogWriter;
        }
    }

#if MAIN_TASKRUNNERCORE
    public partial class TaskRunnerCore
    {
        private TaskSettings _TaskDefinition => _taskSettings;
        private DataTable CurrentRowTable => _metadataRuleTable;
        private DataRow currentRowTableSource { get { return _metadataRuleRow; } set { _metadataRuleRow = value; } }
        private string listRuleExpression => _migrationConditionQuery;
        private string folderRuleExpression = string.Empty;
        private string itemRuleExpression = string.Empty;
        private string folderRuleKeyIndicator = string.Empty;
        private string itemRuleKeyIndicator = string.Empty;
        private string stopExport = string.Empty;
        private bool skipFolderRules;
        private bool skipItemRules;

        // The values of the object being checked, as init*BasicParameters read them (list and file: the lower-case names,
        // folder: the capitalised and *Col ones).
        private R.SPList ruleSourceList;
        private double depth;
        private double fileSize;
        private DateTime createdDate = DateTime.Now, modifiedDate = DateTime.Now, CreatedDate = DateTime.Now, ModifiedDate = DateTime.MinValue;
        private string viewUrl = string.Empty, siteRelativeUrl = string.Empty, absoluteUrl = string.Empty, parentListTitle = string.Empty,
            contentTypesCol = string.Empty, folderName = string.Empty, listTitle = string.Empty, ViewUrl = string.Empty,
            ServerRelativeUrlCol = string.Empty, folderContentTypesCol = string.Empty, folderNameCol = string.Empty, listTitleCol = string.Empty,
            createdByName = string.Empty, modifiedByName = string.Empty, usersCol = string.Empty, timeZoneNameValue = string.Empty,
            createdFormatedDate = string.Empty, modifiedFormatedDate = string.Empty, initCreatedByValue = string.Empty, countValue = string.Empty;

        public bool PrepareListExport(IXPlicaList list)
        {
            return PrepareListExport(list != null ? list.List : null);
        }

        public bool PrepareListExport(R.SPList list)
        {
            return PrepareListExport((W.SPList)list);
        }

        public bool PrepareWebExport(R.SPWeb web)
        {
            bool prepareWebExportSuccess = false;
            try
            {
                if (_TaskDefinition.WebRuleSettings.ApplyMigrationCondition && _TaskDefinition.WebMetadataRules.Count > 0)
                {
                    InitializeRuleRow();
                    ruleSourceList = null;
                    depth = 0;
                    SetMetaDataParameter(DateTime.Now, DateTime.Now, 1.0, web.ServerRelativeUrl, web.ServerRelativeUrl, web.Url, web.Title,
                        string.Empty, web.Title, web.Title, usersCol, timeZoneNameValue, false, createdFormatedDate, createdByName,
                        modifiedByName, initCreatedByValue, modifiedFormatedDate, countValue);
                    string failureReason;
                    MetadataRuleValidationResult result = ValidateMetadataRules(out failureReason, _webMigrationConditionQuery, null);
                    prepareWebExportSuccess = result == MetadataRuleValidationResult.Satisfied ? _TaskDefinition.WebRuleSettings.MigrateIfRuleSatisfied
                        : result == MetadataRuleValidationResult.NotSatisfied && !_TaskDefinition.WebRuleSettings.MigrateIfRuleSatisfied;
                }
                else
                {
                    prepareWebExportSuccess = true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "PrepareWebExport", ex.Message);
            }
            return prepareWebExportSuccess;
        }

        // The object's values serve only its level's rule row: they are read (from the server, some of them) when that
        // level's rules are on.
        private void initSPListFolderItem(W.SPList list)
        {
            ruleSourceList = list != null ? list.List : null;
            depth = 0;
            if (ruleSourceList != null && _TaskDefinition.ListRuleSettings.ApplyMigrationCondition)
            {
                parentListTitle = ruleSourceList.Title;
                absoluteUrl = ruleSourceList.AbsoluteUrl;
            }
        }

        /// <summary>A folder's values (the file's are initItemBasicParameters').</summary>
        private void initFileAndFolderBasicParameters(W.SPFolder folder, bool isFile)
        {
            R.SPFolder source = folder != null ? folder.Folder : null;
            if (source == null || !_TaskDefinition.FolderRuleSettings.ApplyMigrationCondition)
            {
                return;
            }
            ruleSourceList = source.ContainingList;
            CreatedDate = source.TimeCreated;
            ModifiedDate = source.TimeModified;
            ViewUrl = source.FolderUrl;
            ServerRelativeUrlCol = source.FolderUrl;
            absoluteUrl = source.AbsoluteUrl;
            folderContentTypesCol = source.ContentTypeName;
            folderNameCol = source.Name;
            createdByName = source.Author;
            modifiedByName = source.ModifiedBy;
            SetListValues(source.FolderUrl);
            listTitleCol = listTitle;
        }

        private void initItemBasicParameters(W.SPFile file)
        {
            R.SPFile source = file != null ? file.File : null;
            if (source == null || !_TaskDefinition.ItemRuleSettings.ApplyMigrationCondition)
            {
                return;
            }
            ruleSourceList = source.ContainingList;
            SetItemValues(source.TimeCreated, source.TimeModified, source.Size, source.Url, source.AbsoluteUrl, source.ContentTypeName,
                source.Name, source.Author, source.ModifiedBy);
        }

        private void initListItemBasicParameters(W.SPListItem item)
        {
            R.SPListItem source = item != null ? item.Item : null;
            if (source == null || !_TaskDefinition.ItemRuleSettings.ApplyMigrationCondition)
            {
                return;
            }
            double size;
            double.TryParse(source.Size, out size);
            ruleSourceList = source.ContainingList;
            SetItemValues(source.TimeCreated, source.TimeModified, size, source.Url, source.AbsoluteUrl, source.ContentTypeName,
                source.Name, source.Author, source.ModifiedBy);
        }

        private void SetItemValues(DateTime created, DateTime modified, double size, string url, string itemAbsoluteUrl, string contentType,
            string name, string author, string editor)
        {
            createdDate = created;
            modifiedDate = modified;
            fileSize = size;
            viewUrl = url;
            siteRelativeUrl = url;
            absoluteUrl = itemAbsoluteUrl;
            contentTypesCol = contentType;
            folderName = name;
            createdByName = author;
            modifiedByName = editor;
            SetListValues(url);
        }

        /// <summary>The list's title and the object's depth: the folders between the list's root folder and the object.</summary>
        private void SetListValues(string url)
        {
            listTitle = ruleSourceList != null ? ruleSourceList.Title : string.Empty;
            parentListTitle = listTitle;
            depth = 0;
            string root = ruleSourceList != null && ruleSourceList.Root != null ? ruleSourceList.Root.FolderUrl.TrimEnd('/') : null;
            if (!string.IsNullOrEmpty(root) && url != null && url.StartsWith(root + "/", StringComparison.OrdinalIgnoreCase))
            {
                depth = url.Substring(root.Length + 1).Trim('/').Split('/').Length - 1;
            }
        }

        /// <summary>A new rule row for the object (the table's columns as the rules read them).</summary>
        private void InitializeRuleRow(object sourceObject = null)
        {
            currentRowTableSource = CurrentRowTable != null ? CurrentRowTable.NewRow() : null;
        }

        private void ChangeSystemValue(double depth)
        {
            foreach (string column in new[] { VL.Resource.SOURCEDEPTH, VL.Resource.DEPARTMENTDEPTH })
            {
                if (currentRowTableSource != null && currentRowTableSource.Table.Columns.Contains(column))
                {
                    currentRowTableSource[column] = depth;
                }
            }
        }

        private void SetMetaDataParameter(DateTime created, DateTime modified, double size, string objectViewUrl, string serverRelativeUrl,
            string objectAbsoluteUrl, string listTitleValue, string contentTypes, string name, string listName, string users, string timeZoneName,
            bool isFolder, string createdFormated, string createdBy, string modifiedBy, string initCreatedBy, string modifiedFormated, string count)
        {
            int dot = isFolder || name == null ? -1 : name.LastIndexOf('.');
            CopyDefaultValueIntoMetadataRuleRow(created, modified, size, name, contentTypes,
                dot >= 0 ? name.Substring(dot + 1) : string.Empty, dot >= 0 ? name.Substring(0, dot) : name, string.Empty, modifiedBy, createdBy,
                ruleSourceList != null ? ruleSourceList.BaseType.ToString() : string.Empty,
                ruleSourceList != null ? ruleSourceList.ServerTemplate.ToString() : string.Empty,
                isFolder, serverRelativeUrl, depth, listName, serverRelativeUrl, objectViewUrl, objectAbsoluteUrl);
        }

        private void FillRuleRow(W.SPFolder folder)
        {
            CopyCustomColumnsIntoMetadataRuleRow(folder.Folder);
        }

        private void FillRuleRow(W.SPFile file)
        {
            CopyCustomColumnsIntoMetadataRuleRow(file.File);
        }

        /// <summary>An item's own columns: those of its file (the main set's rule row reads a file's or folder's columns).</summary>
        private void FillRuleRow(W.SPListItem item)
        {
            R.SPFile file = item.Item.File();
            if (file != null)
            {
                CopyCustomColumnsIntoMetadataRuleRow(file);
            }
        }

        /// <summary>The folder rules' condition, built as TaskRunnerCore.ImportedItemsAndRuleTables's PrepareListMigrationQueryString builds the list's.</summary>
        private void PrepareFolderMigrationQueryString(List<MigrationRules> rules)
        {
            folderRuleExpression = JoinMigrationRules(rules);
        }

        /// <summary>The item rules' condition, built as the list's.</summary>
        private void PrepareItemMigrationQueryString(List<MigrationRules> rules)
        {
            itemRuleExpression = JoinMigrationRules(rules);
        }

        private string JoinMigrationRules(List<MigrationRules> rules)
        {
            StringBuilder migrationQueryBuilder = new StringBuilder();
            try
            {
                foreach (MigrationRules rule in rules)
                {
                    migrationQueryBuilder.Append(rule.InternalRule + VL.br.acz());
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(VL.br.alf(), VL.br.aui(), ex.Message);
            }
            return migrationQueryBuilder.ToString().Trim();
        }
    }
#endif
}
