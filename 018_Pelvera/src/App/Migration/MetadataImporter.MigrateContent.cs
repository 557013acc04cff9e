/*
 * Sends source items, folders and library items to their targets as remote migration requests, and
 * first runs the configured metadata rules to decide whether each one should be skipped. Each of
 * the three migrate methods stores the source and target URLs in shared fields, calls eaBt,
 * evaluates the item or folder rules, then sends a MigrationRequest with its handler type and
 * request type. SOAP and other exceptions are written to the error log and not rethrown. The rule
 * outcome travels in skipReason and the skip flags, and skipReason is cleared after every send.
 * MigrateWebElements filters document set refs by template id, hidden state and web page options
 * before it calls te and MigrateItem.
 */
using System;
using System.Collections.Generic;
using Pelvera.XPlica.Handlers;
using Pelvera.XPlica.Client;
using Pelvera.XPlica.UserSettings;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        /// <summary>
        /// Migrates one file item through FileExportHandler using the ExportDocument request type.
        /// Nothing is done when the options import the folder structure only or when dvy is false.
        /// </summary>
        internal void MigrateItems(RemoteSiteModel.ExportItem source, string path, RemoteSiteModel.ExportItem target, Double progress)
        {
            if (!ExportConfig.FolderOptions.ImportFolderStructureOnly && dvy)
            {
                MigrationRequest<FileExportHandler> request = null;

                    // These five fields are set before eaBt and before the request is built, so
                    // that both work on the current source and target rather than on the previous
                    // call's.
                    dw = Strings.chb();
                    XPmaEZ = source.GetFullUrl();
                    dy = source.GetList().GetFullUrl();
                    ea = target.GetFullUrl();
                    eb = target.GetList().GetFullUrl();

                    
                    eaBt();

                    // A single configured rule turns MigrateIfRuleSatisfied on. The condition
                    // below then depends only on ApplyMigrationCondition and on having at least
                    // one rule. With two rules and the flag off, no rules run.
                    if (ExportConfig.ItemMetadataRules.Count == 1)
                    {
                        ExportConfig.ItemRuleSettings.MigrateIfRuleSatisfied = true;
                    }

                    // All three checks must hold for rules to run. Otherwise skipItem keeps its
                    // value, which the previous call's finally block reset to false.
                    if (ExportConfig.ItemRuleSettings.ApplyMigrationCondition == true && ExportConfig.ItemMetadataRules.Count > 0 && ExportConfig.ItemRuleSettings.MigrateIfRuleSatisfied == true)
                    {
                        // The rule list is expanded into its sub-rules before being applied to the
                        // fields of the current list. The two false arguments are the item-level
                        // settings, and MigrateFolders passes true as the third.
                        List<MigrationRules> drRulData = ExpandSubRules(ExportConfig.ItemMetadataRules);
                        ApplyMigrationRules(drRulData, FieldMappingSource.GetListFields(), false, false);
                        // When migration is disabled, the reason is dropped so that the next line
                        // yields skipItem false.
                        if (isMigrationDisabled)
                        {
                            skipReason = string.Empty;
                        }
                        // The item is skipped only when the rules left a non-empty reason in
                        // skipReason. The remote request is built either way, so the handler has to
                        // read skipItem.
                        skipItem = !string.IsNullOrEmpty(skipReason);
                        // On a SharePoint 2007 server, any list whose template id is not 101
                        // cancels the skip that the rules decided.
                        if (FieldMappingSource.GetWeb().GetObjectVersion().GetServerFamily() == SPVersionFamily.SharePoint2007 && FieldMappingSource.GetListTemplateId() != 101)
                        {
                            skipReason = string.Empty;
                            skipItem = false;
                        }
                    }
                    try
                    {
                        // The request is built with this importer as its host, and it is sent
                        // synchronously, with false and an empty string as the last two arguments.
                        request = new MigrationRequest<FileExportHandler>(this, source, path, target, progress);
                        RequestType rqType = RequestType.ExportDocument;
                        ClientContextFactory.SendRequest(rqType, request, false, "");
                    }
                    catch (System.Web.Services.Protocols.SoapException detail)
                    {
                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bhs(), Strings.chc(), detail.Detail != null ? detail.Detail.InnerText : detail.Message, FieldMappingSource.GetWeb().GetObjectUrl(), source.GetFullUrl(), target.GetFullUrl());
                    }
                    catch (Exception ex)
                    {
                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bhs(), Strings.chc(), ex.Message, FieldMappingSource.GetWeb().GetObjectUrl(), source.GetFullUrl(), target.GetFullUrl());
                    }
                    finally
                    {
                        // The skip state is reset whether the send succeeded or threw, so one
                        // item's rule result cannot leak into the next call.
                        request = null;
                        skipReason = string.Empty;
                        skipItem = false;
                    }
            }
        }

        /// <summary>
        /// Migrates one folder through FolderExportHandler with the MigrateFolders request type.
        /// Unlike the item methods, it has no ImportFolderStructureOnly check, so folders are still
        /// sent when only the structure is imported.
        /// </summary>
        internal void MigrateFolders(RemoteSiteModel.ExportItem source, string path, RemoteSiteModel.ExportItem target, Double progress)
        {
            if(dvy)
            {
                MigrationRequest<FolderExportHandler> request = null;
                    
                    dw = Strings.cgz();
                    XPmaEZ = source.GetFullUrl();
                    dy = source.GetList().GetFullUrl();
                    ea = target.GetFullUrl();
                    eb = target.GetList().GetFullUrl();

                    eaBt();

                    // The folder rule settings follow the same pattern as the item rules: one
                    // folder rule forces MigrateIfRuleSatisfied to true.
                    if (ExportConfig.FolderMetadataRules.Count == 1)
                    {
                        ExportConfig.FolderRuleSettings.MigrateIfRuleSatisfied = true;
                    }

                    if (ExportConfig.FolderRuleSettings.ApplyMigrationCondition == true && ExportConfig.FolderMetadataRules.Count > 0 && ExportConfig.FolderRuleSettings.MigrateIfRuleSatisfied == true)
                    {
                        List<MigrationRules> drRulData = ExpandSubRules(ExportConfig.FolderMetadataRules);
                        ApplyMigrationRules(drRulData, FieldMappingSource.GetListFields(), true, false);
                        if (isMigrationDisabled)
                        {
                            skipReason = string.Empty;
                        }
                        // The folder is skipped only when the rules left a non-empty reason in
                        // skipReason. The remote request is sent either way.
                        skipFolder = !string.IsNullOrEmpty(skipReason);
                        if (FieldMappingSource.GetWeb().GetObjectVersion().GetServerFamily() == SPVersionFamily.SharePoint2007 && FieldMappingSource.GetListTemplateId() != 101)
                        {
                            skipReason = string.Empty;
                            skipFolder = false;
                        }
                    }

                    try
                    {
                        request = new MigrationRequest<FolderExportHandler>(this, source, path, target, progress);
                        RequestType rqType = RequestType.MigrateFolders;
                        ClientContextFactory.SendRequest(rqType, request, false, "");
                    }
                    catch (System.Web.Services.Protocols.SoapException detail)
                    {
                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bhs(), Strings.cha(), detail.Detail != null ? detail.Detail.InnerText : detail.Message, FieldMappingSource.GetWeb().GetObjectUrl(), source.GetFullUrl(), target.GetFullUrl());
                    }
                    catch (Exception ex)
                    {
                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bhs(), Strings.cha(), ex.Message, FieldMappingSource.GetWeb().GetObjectUrl(), source.GetFullUrl(), target.GetFullUrl());
                    }
                    finally
                    {
                        // Only skipReason is cleared here, and skipFolder is left as it is.
                        request = null;
                        skipReason = string.Empty;
                    }
            }
        }

        /// <summary>
        /// Migrates one library item through ItemExportHandler. It uses the same ExportDocument
        /// request type and the same item rule settings as MigrateItems, but logs under a different
        /// message string.
        /// </summary>
        internal void MigrateLibraryItems(RemoteSiteModel.ExportItem source, string path, RemoteSiteModel.ExportItem target, Double progress)
        {
            if (!ExportConfig.FolderOptions.ImportFolderStructureOnly && dvy)
            {
                MigrationRequest<ItemExportHandler> request = null;
                    
                    dw = Strings.cgx();
                    XPmaEZ = source.GetFullUrl();
                    dy = source.GetList().GetFullUrl();
                    ea = target.GetFullUrl();
                    eb = target.GetList().GetFullUrl();

                    eaBt();

                    if(ExportConfig.ItemMetadataRules.Count == 1)
                    {
                        ExportConfig.ItemRuleSettings.MigrateIfRuleSatisfied = true;
                    }

                     if (ExportConfig.ItemRuleSettings.ApplyMigrationCondition == true && ExportConfig.ItemMetadataRules.Count > 0 && ExportConfig.ItemRuleSettings.MigrateIfRuleSatisfied == true)
                    {
                        List<MigrationRules> drRulData = ExpandSubRules(ExportConfig.ItemMetadataRules);
                        ApplyMigrationRules(drRulData, FieldMappingSource.GetListFields(), false, false);
                        if (isMigrationDisabled)
                        {
                            skipReason = string.Empty;
                        }
                        // The same rule result as in MigrateItems: a non-empty skipReason marks
                        // the item as skipped.
                        skipItem = !string.IsNullOrEmpty(skipReason);
                        if (FieldMappingSource.GetWeb().GetObjectVersion().GetServerFamily() == SPVersionFamily.SharePoint2007 && FieldMappingSource.GetListTemplateId() != 101)
                        {
                            skipReason = string.Empty;
                            skipItem = false;
                        }
                    }

                    try
                    {
                        request = new MigrationRequest<ItemExportHandler>(this, source, path, target, progress);
                        RequestType rqType = RequestType.ExportDocument;
                        ClientContextFactory.SendRequest(rqType, request, false, "");
                    }
                    catch (System.Web.Services.Protocols.SoapException detail)
                    {
                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bhs(), Strings.cgy(), detail.Detail != null ? detail.Detail.InnerText : detail.Message, FieldMappingSource.GetWeb().GetObjectUrl(), source.GetFullUrl(), target.GetFullUrl());
                    }
                    catch (Exception ex)
                    {
                        Logging.ExportLogger.GetErrorLogWriter().WriteToLog(Strings.bhs(), Strings.cgy(), ex.Message, FieldMappingSource.GetWeb().GetObjectUrl(), source.GetFullUrl(), target.GetFullUrl());
                    }
                    finally
                    {
                        request = null;
                        skipReason = string.Empty;
                        skipItem = false;
                    }
             }
        }

        /// <summary>
        /// Decides whether a document set ref is migrated, based on its template id, its hidden
        /// state and the site and web page options. Nothing runs when dvy is false.
        /// </summary>
        private void MigrateWebElements(RemoteSiteModel.DocumentSetRef element, RemoteSiteModel.ExportRequest source, RemoteSiteModel.ExportRequest target)
        {
            if (dvy)
            {
                // Template id 117 is never migrated by this method.
                if (element.GetListTemplateId() != 117)
                {
                    // && binds tighter than ||, so this passes when IsHidden() is false, or when the
                    // element is type 116 and master page import is set to all pages, or when it
                    // is type 123 and theme import is set to all pages. Type 117 was already
                    // turned away above.
                    if (!element.IsHidden() || element.GetListTemplateId() == 116 && ExportConfig.WebPageOption.MasterPageOption == WebPageOption.WebMasterPageOption.ImportAllPages || element.GetListTemplateId() == 123 && ExportConfig.WebPageOption.ThemeOption == WebPageOption.WebPageThemeOption.ImportAllPages)
                    {
                        // With list import on, every element that passed the filter reaches
                        // MigrateItem. Types 116 and 123 first go through te.
                        if(ExportConfig.SiteOptions.ImportList)
                        {
                            // The order matters for types 116 and 123, since te runs before
                            // MigrateItem for the same element.
                            if (element.GetListTemplateId() == 116 || element.GetListTemplateId() == 123)
                            {
                                te(element, source, target);
                            }
                            MigrateItem(element, target, source);
                        }
                        else
                        { 
                            // With list import off, only type 116 with master page import set to
                            // all pages, or type 123 with theme import set to all pages, is
                            // migrated. For example, a visible element of another type that passed
                            // the outer check is ignored here.
                            if (element.GetListTemplateId() == 116 && ExportConfig.WebPageOption.MasterPageOption == WebPageOption.WebMasterPageOption.ImportAllPages || element.GetListTemplateId() == 123 && ExportConfig.WebPageOption.ThemeOption == WebPageOption.WebPageThemeOption.ImportAllPages)
                            {
                                te(element, source, target);
                                MigrateItem(element, target, source);
                            }
                        }
                    }
                }
            }
        }

    }
}
