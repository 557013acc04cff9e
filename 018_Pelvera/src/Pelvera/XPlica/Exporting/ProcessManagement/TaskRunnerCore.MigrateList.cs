/*
 * Exports one source list's folders and items, and decides at site level whether a list is
 * migrated at all. EnumerateFolders and EnumerateListItems share instance state. They set the
 * _action fields before UpdateRunnerUI, build _exportQuery and the CAML condition flags from
 * metadata rules, and hand a typed GenericRequestHandler to _sourceRequestManager. The query is
 * cleared in finally, so one request's filter does not carry into the next. Both enumeration
 * methods log exceptions rather than rethrowing them. MigrateList filters lists by template,
 * hidden state and web page options before calling ProcessList.
 */
using System;
using System.Collections.Generic;
using System.Web.Services.Protocols;
using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.SOM.Model;
using Pelvera.XPlica.Exporting.Xml;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
  /// <summary>
  /// Code for task runner.
  /// </summary>
  public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
  {
    /// <summary>
    /// Enumerates list folders.
    /// </summary>
    internal void EnumerateFolders(SPFolderHolder sourceFolder, string siteRelativeSourcePath, SPFolderHolder destinationFolder, double innerProcessIndex, bool doesListCreatedByXPlica)
    {
      // Returning here comes before any shared field is written, so a call with CanProceed false
      // leaves the previous action's state and UI untouched.
      if (!CanProceed)
        return;

      GenericRequestHandler<FolderExportHandler> folderExportHandler = null;

      // The _action fields describe the folder now being exported and must be set before
      // UpdateRunnerUI so the UI reports this folder rather than the previous one.
      _actionName = XPlicaMigrationSpace.ExportFolderActionName;
      _actionSource = sourceFolder.DocumentID;
      _actionSourceBaseURL = sourceFolder.RootFolderBaseURL.DocumentID;
      _actionDestination = destinationFolder.DocumentID;
      _actionDestinationBaseURL = destinationFolder.RootFolderBaseURL.DocumentID;
      _actionSorceItemID = sourceFolder.ID.ToString();

      UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

      // With exactly one folder rule, MigrateIfRuleSatisfied is forced true in the task settings
      // themselves, so the change persists for later calls. With zero or several rules the stored
      // value is kept.
      if (_taskSettings.FolderMetadataRules.Count == 1)
      {
        _taskSettings.FolderRuleSettings.MigrateIfRuleSatisfied = true;
      }

      // A query is built only when the condition is applied, at least one rule exists and
      // MigrateIfRuleSatisfied is true. Otherwise _exportQuery stays empty from the previous
      // call's finally block.
      if (_taskSettings.FolderRuleSettings.ApplyMigrationCondition && _taskSettings.FolderMetadataRules.Count > 0 && _taskSettings.FolderRuleSettings.MigrateIfRuleSatisfied)
      {
        List<MigrationRules> migRules = PrepareMigrationRules(_taskSettings.FolderMetadataRules);
        // The folder path passes true as the third argument, while EnumerateListItems uses the
        // two-argument form.
        CreateCAMLQuery(migRules, _sourceList.SPListSchema, true);
        // When isDataTableConditionCheckNeeded is set, the query is discarded, so the flag below
        // becomes false.
        if (isDataTableConditionCheckNeeded)
        {
          _exportQuery = string.Empty;
        }
        // The flag is true only when a non-empty query remains. For example, an empty string gives
        // false.
        _CAMLFolderConditionSatisfied = string.IsNullOrEmpty(_exportQuery) ? false : true;

        // For SP2007 sources whose BaseTemplate is not 101, the query and flag are cleared
        // whatever the rules produced.
        if (this._sourceList.Server.SPVersion == SPVersionFamily.SP2007 && this._sourceList.BaseTemplate != 101)
        {
          _exportQuery = string.Empty;
          _CAMLFolderConditionSatisfied = false;
        }
      }

      try
      {
        folderExportHandler = new GenericRequestHandler<FolderExportHandler>(this,
            sourceFolder, siteRelativeSourcePath, destinationFolder, innerProcessIndex, doesListCreatedByXPlica);
        // The handler carries this runner and every parameter of the call, and the request is
        // typed ExportFolder.
        this._sourceRequestManager.ProcessRequest(RequestType.ExportFolder, folderExportHandler);
      }
      catch (SoapException soapEx)
      {
        // For SOAP faults the Detail inner text is logged when present, falling back to the
        // exception message.
        ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaMigrationSpace.ErrorLogCaption, XPlicaMigrationSpace.ErrorWhileEnumeratingFolder, soapEx.Detail != null ? soapEx.Detail.InnerText : soapEx.Message, this._sourceList.Server.Name, sourceFolder.DocumentID, destinationFolder.DocumentID);
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaMigrationSpace.ErrorLogCaption, XPlicaMigrationSpace.ErrorWhileEnumeratingFolder, ex.Message, this._sourceList.Server.Name, sourceFolder.DocumentID, destinationFolder.DocumentID);
      }
      finally
      {
        folderExportHandler = null;
        // _exportQuery is cleared even after a failure. _CAMLFolderConditionSatisfied is left as
        // set.
        _exportQuery = string.Empty;
      }
    }

    /// <summary>
    /// Enumerates document items.
    /// </summary>
    internal void EnumerateListItems(SPFolderHolder sourceFolder, string siteRelativeSourcePath, SPFolderHolder destinationFolder, double innerProcessIndex, bool doesListCreatedByXPlica)
    {
      // This check runs before CanProceed, so structure-only imports skip item export without
      // updating the UI.
      if (this._taskSettings.FolderOptions.ImportFolderStructureOnly)
        return;

      if (!CanProceed)
        return;

      GenericRequestHandler<ItemExportHandler> itemExportHandler = null;


      _actionName = XPlicaMigrationSpace.ExportItemActionName;
      _actionSource = sourceFolder.DocumentID;
      _actionSourceBaseURL = sourceFolder.RootFolderBaseURL.DocumentID;
      _actionDestination = destinationFolder.DocumentID;
      _actionDestinationBaseURL = destinationFolder.RootFolderBaseURL.DocumentID;
      _actionSorceItemID = sourceFolder.ID.ToString();
      // These fields hold the current folder only for the duration of this export and are reset in
      // finally.
      this._newsFeedFolder = sourceFolder;
      this._newsFeedRelativeURL = siteRelativeSourcePath;
      UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

      // Unlike the folder path, the single-rule override is skipped for SP2007 sources.
      if (_taskSettings.ItemMetadataRules.Count == 1 && this._sourceList.Server.SPVersion != SPVersionFamily.SP2007)
      {
        _taskSettings.ItemRuleSettings.MigrateIfRuleSatisfied = true;
      }

      if (_taskSettings.ItemRuleSettings.ApplyMigrationCondition && _taskSettings.ItemMetadataRules.Count > 0 && _taskSettings.ItemRuleSettings.MigrateIfRuleSatisfied)
      {
        List<MigrationRules> migRules = PrepareMigrationRules(_taskSettings.ItemMetadataRules);
        CreateCAMLQuery(migRules, _sourceList.SPListSchema);
        if (isDataTableConditionCheckNeeded)
        {
          _exportQuery = string.Empty;
        }
        _CAMLItemConditionSatisfied = string.IsNullOrEmpty(_exportQuery) ? false : true;

        if (this._sourceList.Server.SPVersion == SPVersionFamily.SP2007 && this._sourceList.BaseTemplate != 101)
        {
          _exportQuery = string.Empty;
          _CAMLItemConditionSatisfied = false;
          // The folder flag is also cleared here, so a folder condition set earlier does not
          // survive into an SP2007 item export.
          this._CAMLFolderConditionSatisfied = false;
        }
      }

      try
      {
        itemExportHandler = new GenericRequestHandler<ItemExportHandler>(this,
            sourceFolder, siteRelativeSourcePath, destinationFolder, innerProcessIndex, doesListCreatedByXPlica);


        // ExportListItemUsingCAML is chosen only when item IDs are retained, the destination major
        // version exceeds 15, the source version value is at least 2, no _x64updater can update
        // system metadata, and the source BaseTemplate is 100. For example, with RetainListItemID
        // true, destination 16, a null updater and template 100, the CAML request is used, while
        // template 101 gives ExportListItems. Every other combination uses ExportListItems.
        if (_taskSettings.ListOption.RetainListItemID && this._destinationList.Server.SPVersion.implicitMajorVersion > 15 && (int)this._sourceList.Server.SPVersion >= 2)
        {
          if (this._x64updater == null || !this._x64updater.CanUpdateSystemMetadata)
          {
            if (this._sourceList.BaseTemplate == 100)
              this._sourceRequestManager.ProcessRequest(RequestType.ExportListItemUsingCAML, itemExportHandler);
            else
              this._sourceRequestManager.ProcessRequest(RequestType.ExportListItems, itemExportHandler);
          }
          else
            this._sourceRequestManager.ProcessRequest(RequestType.ExportListItems, itemExportHandler);
        }
        else
          this._sourceRequestManager.ProcessRequest(RequestType.ExportListItems, itemExportHandler);
      }
      catch (SoapException soapEx)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaMigrationSpace.ErrorLogCaption, XPlicaMigrationSpace.ErrorWhileEnumeratingItems, soapEx.Detail != null ? soapEx.Detail.InnerText : soapEx.Message, this._sourceList.Server.Name, sourceFolder.DocumentID, destinationFolder.DocumentID);
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaMigrationSpace.ErrorLogCaption, XPlicaMigrationSpace.ErrorWhileEnumeratingItems, ex.Message, this._sourceList.Server.Name, sourceFolder.DocumentID, destinationFolder.DocumentID);
      }
      finally
      {
        // The query, item flag and news feed fields are reset here so the next folder starts
        // without them.
        itemExportHandler = null;
        _exportQuery = string.Empty;
        _CAMLItemConditionSatisfied = false;
        this._newsFeedFolder = null;
        this._newsFeedRelativeURL = "";
      }
    }

    /// <summary>
    /// Enumerates document library alone at site level.
    /// </summary>
    private void MigrateList(SPListHolder sourceList, SPWebHolder sourceWeb, SPWebHolder destinationWeb, bool doesWebCreated)
    {
      if (!CanProceed)
        return;

      // Lists with BaseTemplate 117 are never migrated through this path.
      if (sourceList.BaseTemplate == 117)
        return;

      // Since && binds tighter than ||, this admits visible lists plus hidden lists of template
      // 116 when master pages are DoNotMigrate, or template 123 when themes are DoNotMigrate. Any
      // other hidden list is skipped.
      if (!sourceList.Hidden || sourceList.BaseTemplate == 116 && this._taskSettings.WebPageOption.MasterPageOption == Model.WebPageOptions.MasterPageOptions.DoNotMigrate || sourceList.BaseTemplate == 123 && this._taskSettings.WebPageOption.ThemeOption == Model.WebPageOptions.ThemeOptions.DoNotMigrate)
      {
        if (this._taskSettings.SiteOptions.ImportList)
        {
          // With ImportList set, templates 116 and 123 go through EnumerateLookUpListForHidden
          // before ProcessList, whether hidden or not.
          if (sourceList.BaseTemplate == 116 || sourceList.BaseTemplate == 123)
            this.EnumerateLookUpListForHidden(sourceList, sourceWeb, destinationWeb, doesWebCreated);

          ProcessList(sourceList, destinationWeb, sourceWeb, doesWebCreated, true);
        }
        else if ((sourceList.BaseTemplate == 116 && this._taskSettings.WebPageOption.MasterPageOption == Model.WebPageOptions.MasterPageOptions.DoNotMigrate) || (sourceList.BaseTemplate == 123 && this._taskSettings.WebPageOption.ThemeOption == Model.WebPageOptions.ThemeOptions.DoNotMigrate))
        {
          // Without ImportList, only the 116 or 123 DoNotMigrate cases reach here, and they get
          // the same two calls in the same order.
          this.EnumerateLookUpListForHidden(sourceList, sourceWeb, destinationWeb, doesWebCreated);
          ProcessList(sourceList, destinationWeb, sourceWeb, doesWebCreated, true);
        }
      }
    }
  }
}
