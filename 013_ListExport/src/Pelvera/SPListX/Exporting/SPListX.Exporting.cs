/*
 * Keeps in-memory DataTables of per-list and per-folder export counts, an export log keyed by list
 * title, and content-type column templates, and writes the first two out as delimited Unicode text
 * files. Count rows are found by the composite key (list URL, folder path): UpdateExportList can
 * fall back to a parent or grandparent path, and RollUpTotalCount adds totals to each ancestor row
 * in turn by cutting the last segment from both URL and path. Each change to a table is followed
 * at once by AcceptChanges, so no row is left in a pending state. Most methods catch their own
 * exceptions and write them to the shared exception log, so callers never see a failure. Further
 * helpers pick view columns from the export options, find requested view names that do not exist,
 * strip file-name characters, and build permission strings from role assignments.
 */
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Text;
using Pelvera.Common.Logging;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX.Exporting.Model.FilterOptions;
using Pelvera.SPListX.Exporting.Model.ViewOptions;
using Pelvera.SPListX.Exporting.Utility;
using Pelvera.Web.SharePoint.Client;
using Pelvera.Web.Utility;
using Microsoft.SharePoint.Client;
using Pelvera.Web.SharePoint.NetClient;
using ClientSearchQuery = Pelvera.Web.SharePoint.NetClient.SearchQuery;
using ClientSearchResult = Pelvera.Web.SharePoint.NetClient.SearchResult;
using System.IO;
using Pelvera.SPListX.Exporting.Properties;
using Pelvera.SPListX.Exporting.ExportIndex;
using Microsoft.SharePoint.Client.Taxonomy;
namespace Pelvera.SPListX.Exporting
{
    using System;

    public partial class SPListXExportUtility : ExportAccessUtility, IExportCountLog, ISPListXExport
    {
        #region Pelvera.SPListX.Exporting.SPListXExportUtility.ExportLog
        /// <summary>
        /// Adds or refreshes the log row for a list title, with the export time stored as a UTC
        /// string in the configured format. DataRowCollection.Find needs _dtExportLog to have a
        /// one-column primary key; without one, Find throws and the exception is only logged.
        /// </summary>
        public void ExportLog(string listTitle, DateTime exportDT, string filepath)
        {
            #region Pelvera.SPListX.Exporting.SPListXExportUtility.ExportLog.Locals
            DataRow logRows = null;
            #endregion

            try
            {
                 // Find returns null when no row has this title, which selects the insert branch.
                 logRows = _dtExportLog.Rows.Find(new object[] { listTitle });
                 if (logRows == null)
                 {
                     newrow = _dtExportLog.NewRow();
                     // The title goes into the column named by ExportColumnCol_ListUrl, which
                     // WriteExportLogBcp later writes as the first field of each line.
                     newrow[_Strings.ExportColumnCol_ListUrl] = listTitle;
                     // ToUniversalTime treats a Local or Unspecified DateTime as local time and
                     // shifts it to UTC before formatting, so stored times do not depend on the
                     // machine's time zone.
                     newrow[_Strings.ExportLogCol_ExportDT] = exportDT.ToUniversalTime().ToString(_Strings.ExportDTStringFormat);
                     newrow[_Strings.ExportLogCol_Filepath] = filepath;
                     _dtExportLog.Rows.Add(newrow);
                     _dtExportLog.AcceptChanges();
                 }
                else
                {
                    // For an existing row only the time and file path are overwritten; the key
                    // column keeps its value.
                    newrow = logRows;
                    newrow[_Strings.ExportLogCol_ExportDT] = exportDT.ToUniversalTime().ToString(_Strings.ExportDTStringFormat);
                    newrow[_Strings.ExportLogCol_Filepath] = filepath;
                    _dtExportLog.AcceptChanges();
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged; the method returns normally and the caller
                // cannot tell that the log row was not written.
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportColumnModuleName, _Strings.ExportLogExceptionTitle, ex.Message);
            }
        }
        #endregion
        #region Pelvera.SPListX.Exporting.SPListXExportUtility.FindCountAcrossParent
        /// <summary>
        /// Looks for a count row at the parent of folderPath and, failing that, at the grandparent,
        /// cutting the path at its last MetadataSeparator each time. For a path of segments A, B, C
        /// it tries A+B first, then A alone. Only these two levels are tried, so a row further up
        /// is never returned.
        /// </summary>
        private DataRow FindCountAcrossParent(string listUrl, string folderPath)
        {
            #region Pelvera.SPListX.Exporting.SPListXExportUtility.FindCountAcrossParent.Locals
            DataRow countRows = null;
            #endregion
            try
            {
                int metadataseperatorindex = folderPath.LastIndexOf(_Strings.MetadataSeparator);
                // If the path holds no separator, LastIndexOf returns -1 and Substring throws; the
                // exception is logged and null is returned.
                folderPath = folderPath.Substring(0, metadataseperatorindex);
          countRows = _dtlist.Rows.Find(new object[] { listUrl, folderPath });
          if (countRows == null)
          {
              metadataseperatorindex = folderPath.LastIndexOf(_Strings.MetadataSeparator);
              folderPath = folderPath.Substring(0, metadataseperatorindex);
              countRows = _dtlist.Rows.Find(new object[] { listUrl, folderPath });
          }
            
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportColumnModuleName, _Strings.ExportColumnFindExceptionTitle, ex.Message);
            }
            // Null means neither ancestor level matched, or the path ran out of separators.
            return countRows;
           

        }
        #endregion

        #region Pelvera.SPListX.Exporting.SPListXExportUtility.UpdateExportList
        /// <summary>
        /// Overwrites the counts, log id and template fields on an existing row for (listUrl,
        /// folderPath), or on a parent or grandparent row found by FindCountAcrossParent, and then
        /// adds the new totals to the rows above it. No row is ever created here; if no row is
        /// found, nothing changes.
        /// </summary>
        public void UpdateExportList(string listUrl, string folderPath, double folderCount, double itemCount, double totalFolderCount, double totalItemCount)
        {
            #region Pelvera.SPListX.Exporting.SPListXExportUtility.UpdateExportList.Locals
            DataRow columnRows = null;
            #endregion
            try
            {
                // The lookup order must match the table's primary key: list URL first, then folder
                // path.
                columnRows = _dtlist.Rows.Find(new object[] { listUrl, folderPath });

                if (columnRows == null)
                {
                    columnRows = FindCountAcrossParent(listUrl, folderPath);
                }

                if (columnRows != null)
                {
                    newrow = columnRows;
                    newrow[_Strings.ExportColumnCol_ListUrl] = listUrl;
                    newrow[_Strings.ExportColumnCol_LogId] = listLogId;
                    newrow[_Strings.ExportColumnCol_FolderCount] = folderCount;
                    newrow[_Strings.ExportColumnCol_ItemCount] = itemCount;
                    newrow[_Strings.ExportColumnCol_TotalFolderCount] = totalFolderCount;
                    newrow[_Strings.ExportColumnCol_TotalItemCount] = totalItemCount;
                    newrow[_Strings.TemplateId] = templateId;
                    newrow[_Strings.TemplateName] = templateName;
                    // A zero folder count marks the row as having no items, except when the
                    // SharePoint version is the 2013 value; in every other case the Status column
                    // keeps its earlier value.
                    if (folderCount == 0d && sharePointVersion != _Strings.SharePointVersion2013)
                    {
                        newrow[_Strings.ExportColumnCol_Status] = _Strings.ExportStatus_NoItems;
                    }
                    _dtlist.AcceptChanges();

                    int childIndex = 0;
                    // Before the roll-up, listUrl is moved to its parent only when the export is
                    // not view-only (or uses the advanced view) and the metadata type is not View.
                    // Trailing slashes are removed, and the URL is cut just after its last
                    // GroupParentSeparator, keeping that separator. If the separator were '/',
                    // then "x/y/z/" would become "x/y/z" and then "x/y/".
                    if (!exportOptions.ViewOptions.IsViewOnly || exportOptions.ViewOptions.ViewOptionType == ExportViewOption.AdvancedView)
                    {
                        if (exportOptions.Metadata.MetadataType != Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.View)
                        {
                            listUrl = listUrl.TrimEnd('/');
                            childIndex = listUrl.LastIndexOf(_Strings.GroupParentSeparator);
                            listUrl = listUrl.Substring(0, childIndex + 1);
                        }
                    }

                    // When the row's stored URL equals the possibly trimmed listUrl, the roll-up
                    // starts from the row's own stored folder path. After a fallback match, that
                    // is the ancestor path rather than the path the caller passed.
                    if (string.Equals(Convert.ToString(columnRows[_Strings.ExportColumnCol_ListUrl]), listUrl))
                    {
                        folderPath = Convert.ToString(columnRows[_Strings.ExportColumnCol_FolderPath]);
                    }
                    // Moves folderPath up one level for the roll-up; a path with no separator
                    // throws here, and no totals are rolled up.
                    childIndex = folderPath.LastIndexOf(_Strings.MetadataSeparator);
                    folderPath = folderPath.Substring(0, childIndex);

                    // Adds this call's totals to the row one level up and keeps going upward until
                    // no row is found.
                    RollUpTotalCount(listUrl, folderPath, totalFolderCount, totalItemCount);
                }
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportColumnModuleName, _Strings.ExportColumnDBUpdateExceptionTitle, ex.Message);
            }
        }
        #endregion
        #region Pelvera.SPListX.Exporting.SPListXExportUtility.InsertExportList
        /// <summary>
        /// Adds a count row for (listUrl, folderPath) when none exists, and otherwise passes all
        /// arguments to UpdateExportList. Most columns of a new row come from shared fields
        /// (slogId, listLogId, the ps fields, siteUrl and others), so callers must set those before
        /// calling. The folderPath argument only serves the lookup: the stored path is
        /// psFolderFilePath, and both totals come from psItemCount.
        /// </summary>
        public void InsertExportList(string listUrl, string folderPath, double folderCount, double itemCount, double totalFolderCount, double totalItemCount)
        {
            #region Pelvera.SPListX.Exporting.SPListXExportUtility.InsertExportList.Locals
            DataRow countRows = null;
            #endregion

            try
            {
                countRows = _dtlist.Rows.Find(new object[] { listUrl, folderPath });
                if (countRows == null)
                {
                    // listRowCount counts only rows added by this method and UpdateExportCount.
                    listRowCount++;
                    newListRow = _dtlist.NewRow();
                    newListRow[_Strings.ExportColumnCol_ProductId] = slogId;
                    newListRow[_Strings.ExportColumnCol_LogId] = listLogId;
                    newListRow[_Strings.ExportColumnCol_ListUrl] = listUrl;
                    newListRow[_Strings.ExportColumnCol_ListName] = exportListTitle;
                    newListRow[_Strings.ExportColumnCol_FolderCount] = folderCount;
                    newListRow[_Strings.ExportColumnCol_ItemCount] = itemCount;
                    newListRow[_Strings.TemplateId] = templateId;
                    newListRow[_Strings.TemplateName] = templateName;
                    newListRow[_Strings.ExportColumnCol_FolderPath] = psFolderFilePath;
                    newListRow[_Strings.ExportColumnCol_ExportedFolderCount] = 0;
                    newListRow[_Strings.ExportColumnCol_ExportedItemCount] = 0;
                    // A null or empty psItemCount gives zero; a non-numeric value throws
                    // FormatException, which is logged, and no row is added.
                    newListRow[_Strings.ExportColumnCol_TotalFolderCount] = string.IsNullOrEmpty(psItemCount) ? 0d : Convert.ToDouble(psItemCount);
                    newListRow[_Strings.ExportColumnCol_TotalItemCount] = string.IsNullOrEmpty(psItemCount) ? 0d : Convert.ToDouble(psItemCount);
                    newListRow[_Strings.ExportColumnCol_ExportDT] = psExportDT;
                    newListRow[_Strings.ExportColumnCol_ExportType] = psLastColumnOrder;
                    newListRow[_Strings.ExportColumnCol_ExportedCount] = psItemCount;
                    newListRow[_Strings.ExportColumnCol_LastColumnOrder] = psLastColumnOrder;
                    newListRow[_Strings.ExportColumnCol_LookupColumns] = psLookupColumns;
                    newListRow[_Strings.ExportColumnCol_Message] = psMessage;
                    newListRow[_Strings.ExportColumnCol_Status] = nullStatus;
                    newListRow[_Strings.ExportColumnCol_ExportLevel] = psExportLevel;
                    newListRow[_Strings.ContentTypeColModuleCol_ContentTypeName] = scontentTypeName;
                    newListRow[_Strings.ExportColumnCol_SiteUrl] = siteUrl;
                    // When the export level is not zero, or isWeb is set, the SPFX path is siteUrl
                    // cut before its last backslash (its parent directory); otherwise it is
                    // siteUrl unchanged. If siteUrl has no backslash, Substring(0, -1) throws and
                    // the row is not added. A null or empty siteUrl leaves the column unset.
                    if (!string.IsNullOrEmpty(siteUrl))
                    {
                        if (psExportLevel != 0 || isWeb)
                        {
                            newListRow[_Strings.ExportColumnCol_SPFXPath] = siteUrl.Substring(0, siteUrl.LastIndexOf('\\'));
                        }
                        else
                        {
                            newListRow[_Strings.ExportColumnCol_SPFXPath] = siteUrl;
                        }
                    }
                    _dtlist.Rows.Add(newListRow);
                    _dtlist.AcceptChanges();
                }
                else
                {
                    // For an existing row, updating keeps the composite key unique, so Rows.Add
                    // cannot hit a duplicate-key error.
                    UpdateExportList(listUrl, folderPath, folderCount, itemCount, totalFolderCount, totalItemCount);
                }
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportColumnModuleName, _Strings.ExportColumnDBInsertExceptionTitle, ex.Message);
            }
        }
        #endregion

        #region Pelvera.SPListX.Exporting.SPListXExportUtility.UpdateExportCount
        /// <summary>
        /// Adds this pass's exported folder and item counts to the matching row. When there is no
        /// row, a new one is created with zero folder and item counts, the given totals, and the
        /// caller's folderPath as its stored path. For example, a row holding ExportedItemCount 5
        /// that receives itemCount 3 ends with 8.
        /// </summary>
        private void UpdateExportCount(string listUrl, string folderPath, int folderCount, int itemCount, double totalFolderCount, double totalItemCount)
        {
            #region Pelvera.SPListX.Exporting.SPListXExportUtility.UpdateExportCount.Locals
            DataRow sourceRow = null;
            DataRow insertRow = null;
            DataRow targetRow = null;
            #endregion
            try
            {
                sourceRow = _dtlist.Rows.Find(new object[] { listUrl, folderPath });

                if (sourceRow == null)
                {
                    listRowCount++;
                    insertRow = _dtlist.NewRow();
                    insertRow[_Strings.ExportColumnCol_ProductId] = slogId;
                    insertRow[_Strings.ExportColumnCol_LogId] = listLogId;
                    insertRow[_Strings.ExportColumnCol_ListUrl] = listUrl;
                    insertRow[_Strings.ExportColumnCol_ListName] = exportListTitle;
                    // A new row starts with zero counts, and the exported counts stay zero, so
                    // this call's folderCount and itemCount are not recorded when the row is first
                    // created.
                    insertRow[_Strings.ExportColumnCol_FolderCount] = 0;
                    insertRow[_Strings.ExportColumnCol_ItemCount] = 0;
                    insertRow[_Strings.ExportColumnCol_ExportedFolderCount] = 0;
                    insertRow[_Strings.ExportColumnCol_ExportedItemCount] = 0;
                    insertRow[_Strings.ExportColumnCol_TotalFolderCount] = totalFolderCount;
                    insertRow[_Strings.ExportColumnCol_TotalItemCount] = totalItemCount;
                    insertRow[_Strings.ExportColumnCol_FolderPath] = folderPath;
                    insertRow[_Strings.ExportColumnCol_ExportDT] = psExportDT;
                    insertRow[_Strings.ExportColumnCol_ExportType] = psLastColumnOrder;
                    insertRow[_Strings.ExportColumnCol_ExportedCount] = psItemCount;
                    insertRow[_Strings.ExportColumnCol_LastColumnOrder] = psLastColumnOrder;
                    insertRow[_Strings.ExportColumnCol_LookupColumns] = psLookupColumns;
                    insertRow[_Strings.ExportColumnCol_Message] = psMessage;
                    insertRow[_Strings.ExportColumnCol_Status] = nullStatus;
                    insertRow[_Strings.ExportColumnCol_ExportLevel] = psExportLevel;
                    insertRow[_Strings.ContentTypeColModuleCol_ContentTypeName] = scontentTypeName;
                    insertRow[_Strings.ExportColumnCol_SiteUrl] = siteUrl;
                    insertRow[_Strings.TemplateName] = templateName;
                    if (!string.IsNullOrEmpty(siteUrl))
                    {
                        if (psExportLevel != 0 || isWeb)
                        {
                            insertRow[_Strings.ExportColumnCol_SPFXPath] = siteUrl.Substring(0, siteUrl.LastIndexOf('\\'));
                        }
                        else
                        {
                            insertRow[_Strings.ExportColumnCol_SPFXPath] = siteUrl;
                        }
                    }
                    // The content type name is cleared once it has been copied into this row, so
                    // the next new row does not inherit it unless the field is set again.
                    scontentTypeName = "";
                    _dtlist.Rows.Add(insertRow);
                    _dtlist.AcceptChanges();
                }
                else
                {
                    object exportedFolderCountObj = sourceRow[_Strings.ExportColumnCol_ExportedFolderCount];
                    object exportedItemCountObj = sourceRow[_Strings.ExportColumnCol_ExportedItemCount];
                    // Convert.ToInt32 on a null object returns 0, so a missing stored count adds
                    // as zero.
                    if (exportedFolderCountObj != null && exportedFolderCountObj != DBNull.Value)
                    {
                        exportedFolderCountObj = Convert.ToInt32(exportedFolderCountObj);
                    }
                    if (exportedItemCountObj != null && exportedItemCountObj != DBNull.Value)
                    {
                        exportedItemCountObj = Convert.ToInt32(exportedItemCountObj);
                    }
                    targetRow = sourceRow;
                    targetRow[_Strings.ExportColumnCol_ListUrl] = listUrl;
                    // The new stored value is the earlier exported count plus this call's count.
                    targetRow[_Strings.ExportColumnCol_ExportedFolderCount] = folderCount + Convert.ToInt32(exportedFolderCountObj);
                    targetRow[_Strings.ExportColumnCol_ExportedItemCount] = itemCount + Convert.ToInt32(exportedItemCountObj);
                    // Every update resets Status to nullStatus, which replaces any earlier value
                    // such as the no-items marker set by UpdateExportList.
                    targetRow[_Strings.ExportColumnCol_Status] = nullStatus;
                    _dtlist.AcceptChanges();
                }
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportColumnModuleName, _Strings.ExportColumnCountExceptionTitle, ex.Message);
            }
        }
        #endregion
        #region Pelvera.SPListX.Exporting.SPListXExportUtility.UpdateTrimmedExportCount
        private void UpdateTrimmedExportCount(string listUrl, string folderPath, int folderCount, int itemCount, double totalFolderCount, double totalItemCount)
        {
            // TrimEnd removes every trailing '/', so "u/" and "u" reach the same key in
            // UpdateExportCount.
            UpdateExportCount(listUrl.TrimEnd('/'), folderPath, folderCount, itemCount, totalFolderCount, totalItemCount);
        }
        #endregion
        #region Pelvera.SPListX.Exporting.SPListXExportUtility.RollUpTotalCount
        /// <summary>
        /// Adds totalFolderCount and totalItemCount to the row at (listUrl, filepath), then moves
        /// both one level up and calls itself again. Recursion stops at the first level with no
        /// row, or when the path has no separator left, in which case the thrown exception is
        /// logged. For example, adding 2 folders and 10 items to a row holding 5 and 40 leaves 7
        /// and 50, and the same 2 and 10 are then added to its parent row.
        /// </summary>
        private void RollUpTotalCount(string listUrl, string filepath, double totalFolderCount, double totalItemCount)
        {
            try
            {
                #region Pelvera.SPListX.Exporting.SPListXExportUtility.RollUpTotalCount.Locals
                DataRow targetRow = null;
                DataRow tempRow = null;
                bool isContinue = false;
                #endregion

                targetRow = _dtlist.Rows.Find(new object[] { listUrl, filepath });

                if (targetRow != null)
                {
                    object totalFolderCountObj = targetRow[_Strings.ExportColumnCol_TotalFolderCount];
                    object totalItemCountObj = targetRow[_Strings.ExportColumnCol_TotalItemCount];
                    if (totalFolderCountObj != null && totalFolderCountObj != DBNull.Value)
                    {
                        totalFolderCountObj = Convert.ToDouble(totalFolderCountObj);
                    }
                    if (totalItemCountObj != null && totalItemCountObj != DBNull.Value)
                    {
                        totalItemCountObj = Convert.ToDouble(totalItemCountObj);
                    }
                    tempRow = targetRow;
                    tempRow[_Strings.ExportColumnCol_ListUrl] = listUrl;
                    tempRow[_Strings.ExportColumnCol_LogId] = listLogId;
                    tempRow[_Strings.ExportColumnCol_TotalFolderCount] = totalFolderCount + Convert.ToDouble(totalFolderCountObj);
                    tempRow[_Strings.ExportColumnCol_TotalItemCount] = totalItemCount + Convert.ToDouble(totalItemCountObj);
                    _dtlist.AcceptChanges();
                    isContinue = true;
                }

                // isContinue is true only when a row was updated at this level, so the depth of
                // recursion equals the number of ancestor levels that have rows.
                if (isContinue)
                {
                    isContinue = false;
                    listUrl = listUrl.TrimEnd('/');
                    int childIndex = listUrl.LastIndexOf(_Strings.GroupParentSeparator);
                    // The cut keeps the trailing GroupParentSeparator, matching how
                    // UpdateExportList derives the parent URL. A URL with no separator becomes the
                    // empty string.
                    listUrl = listUrl.Substring(0, childIndex + 1);

                    childIndex = filepath.LastIndexOf(_Strings.MetadataSeparator);
                    // A filepath without MetadataSeparator makes Substring throw here, which ends
                    // the recursion through the catch block.
                    filepath = filepath.Substring(0, childIndex);
                    RollUpTotalCount(listUrl, filepath, totalFolderCount, totalItemCount);
                }
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportColumnModuleName, _Strings.ExportColumnDBUpdateTitle, ex.Message);
            }
        }
        #endregion

        #region Pelvera.SPListX.Exporting.SPListXExportUtility.DeleteListCount
        /// <summary>
        /// Removes the count row for listUrl at the current psFolderFilePath (not a path argument);
        /// if no such row exists, nothing happens.
        /// </summary>
        private void DeleteListCount(string listUrl)
        {
            try
            {
                DataRow countRows = null;
                countRows = _dtlist.Rows.Find(new object[] { listUrl, psFolderFilePath });

                if (countRows != null)
                {
                    _dtlist.Rows.Remove(countRows);
                    _dtlist.AcceptChanges();

                }
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportColumnModuleName, _Strings.ExportColumnDBDeleteTitle, ex.Message);
            }
        }
        #endregion


        #region  Pelvera.SPListX.Exporting.SPListXExportUtility.UpdateExportLog
        /// <returns>status</returns>
        private bool UpdateExportLog(string filePath)
        {
            // Loads a spreadsheet file into _dtExportLog through OleDb. The connection string
            // joins the configured start value, the field value and the mid value with the
            // merge-field mode, and the query is formatted with the file name. The method returns
            // false only when the file is missing, and true even when the load fails and is only
            // logged.
            OleDbDataAdapter sqlAdapter = null;
            if (!FileHelper.Exists(filePath))
            {
                return false;
            }
            string modeVal = _Strings.ExcelReadModuleCol_MergeField;
            string excelConStr = _Strings.ExportColumnOleDbConnectionString_StartValue + field + _Strings.ExportColumnOleDbConnectionString_MidValue + modeVal;
            string excelQry = _Strings.ExportColumnExexlSqlQuery;

            // The file name is the text after the last MetadataSeparator; with no separator,
            // LastIndexOf + 1 is 0 and the whole path is used.
            string filename = filePath.Substring(filePath.LastIndexOf(_Strings.MetadataSeparator) + 1);
            try
            {
                    sqlAdapter = new OleDbDataAdapter(string.Format(excelQry, filename), excelConStr);
                    // When the table has a primary key, DataAdapter.Fill updates rows with
                    // matching keys instead of adding duplicates, so entries already in the table
                    // are merged with the file's rows.
                    sqlAdapter.Fill(_dtExportLog);
                    _dtExportLog.AcceptChanges();
                
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportColumnModuleName, _Strings.ExportColumnExportPersistExceptionTitle, ex.Message);
            }
            finally
            {
                // The adapter is disposed whether or not Fill succeeded.
                if (sqlAdapter != null)
                {
                    sqlAdapter.Dispose();
                    sqlAdapter = null;
                }
            }
            return true;
        }
        #endregion
        #region  Pelvera.SPListX.Exporting.SPListXExportUtility.UpdateExportFieldLog
        /// <returns>status</returns>
        private bool UpdateExportFieldLog(string filePath)
        {
            // Same load as UpdateExportLog, with the same connection string and query shape, but
            // the rows go into _dtFieldExportLog; it returns false only when the file does not
            // exist.
            OleDbDataAdapter sqlAdapter = null;
            if (!FileHelper.Exists(filePath))
            {
                return false;
            }
            string modeVal = _Strings.ExcelReadModuleCol_MergeField;
            string excelConStr = _Strings.ExportColumnOleDbConnectionString_StartValue + field + _Strings.ExportColumnOleDbConnectionString_MidValue + modeVal;
            string excelQry = _Strings.ExportColumnExexlSqlQuery;

            string filename = filePath.Substring(filePath.LastIndexOf(_Strings.MetadataSeparator) + 1);
            try
            {
                sqlAdapter = new OleDbDataAdapter(string.Format(excelQry, filename), excelConStr);
                sqlAdapter.Fill(_dtFieldExportLog);
                _dtFieldExportLog.AcceptChanges();

            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportColumnModuleName, _Strings.ExportColumnExportPersistExceptionTitle, ex.Message);
            }
            finally
            {
                if (sqlAdapter != null)
                {
                    sqlAdapter.Dispose();
                    sqlAdapter = null;
                }
            }
            return true;
        }
        #endregion

        #region Pelvera.SPListX.Exporting.SPListXExportUtility.WriteExportLogBcp
        /// <summary>
        /// Writes _dtExportLog to schemaPath as UTF-16 text: a header line of column names, then
        /// one line per row, with fields separated by a delimiter taken from GetCultureInfo. Only
        /// the 2007, 2010 and 2013 version values are handled; for any other version the method
        /// returns without writing anything. The directory created is modelPath, not the folder
        /// that contains schemaPath.
        /// </summary>
        public void WriteExportLogBcp(string modelPath, string schemaPath)
        {
            ExportIndex.SearchResult result = null;
            
            try
            {   
                if (sharePointVersion != _Strings.SharePointVersion2007 && sharePointVersion != _Strings.SharePointVersion2010 && sharePointVersion != _Strings.SharePointVersion2013)
                {
                    return;
                }
                if (!System.IO.Directory.Exists(modelPath)) {
                    System.IO.Directory.CreateDirectory(modelPath);
                }
               result = new ExportIndex.SearchResult();
				// An empty culture value falls back to CommaSymbol as the field delimiter.
				string cultureInfo = result.GetCultureInfo();
				if (cultureInfo == string.Empty)
				{
					cultureInfo = _Strings.CommaSymbol;
				}
				// FileMode.Create truncates an existing file, so each call replaces the previous
				// output.
				using (FileStream fStream = new FileStream(schemaPath, FileMode.Create)){
				using (StreamWriter sw = new StreamWriter(fStream, Encoding.Unicode)) {
				   // The header uses the same format string as the data lines, so column names and
				   // values line up field by field.
				   sw.WriteLine(string.Format(_Strings.ExportFieldBCPName_Format, _Strings.ExportColumnCol_ListUrl, cultureInfo,_Strings.ExportLogCol_ExportDT,cultureInfo,_Strings.ExportLogCol_Filepath));
                    foreach(DataRow dr in _dtExportLog.Rows){
					   sw.WriteLine(string.Format(_Strings.ExportFieldBCPName_Format,dr[_Strings.ExportColumnCol_ListUrl].ToString(),cultureInfo,dr[_Strings.ExportLogCol_ExportDT].ToString(),cultureInfo,dr[_Strings.ExportLogCol_Filepath].ToString()));
                    }
					   sw.Flush();
					   sw.Close();
				}
				    fStream.Close();
			    }
				
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportColumnModuleName, _Strings.ExportFieldBCPExceptionTitle, ex.Message);
            }
        }
        #endregion



        #region Pelvera.SPListX.Exporting.SPListXExportUtility.WriteExportColumnLogBcp
        /// <summary>
        /// Writes every count row in _dtlist to a fixed file name under slogPath: a header of 23
        /// column names, then one line per row, with the delimiter placed between fields. The
        /// TemplateId column is held in the table but not written.
        /// </summary>
        public void WriteExportColumnLogBcp()
        {
            ExportIndex.SearchResult result = null;
            
            try
            {
                if (!System.IO.Directory.Exists(slogPath))
                {
                    System.IO.Directory.CreateDirectory(slogPath);
                }
                result = new ExportIndex.SearchResult();
                string cultureInfo = result.GetCultureInfo();
                if (cultureInfo == string.Empty)
                {
                    cultureInfo = _Strings.CommaSymbol;
                }
				
				// slogPath is joined to the file name with no separator, so it must already end
				// with a path separator. FileMode.CreateNew throws IOException when the file
				// already exists; that exception is logged and nothing is written.
				using (FileStream fStream = new FileStream(string.Concat(slogPath, _Strings.ExportLogColumnTextFileName), FileMode.CreateNew, FileAccess.Write)){
				using (StreamWriter sw = new StreamWriter(fStream, Encoding.Unicode)) {
				   sw.WriteLine(string.Format(_Strings.ExportLogColumnBCPName_Format, new object[] {
           _Strings.ExportColumnCol_ProductId, cultureInfo,
           _Strings.ExportColumnCol_LogId, cultureInfo,
           _Strings.ExportColumnCol_ListUrl, cultureInfo,
           _Strings.ExportColumnCol_ListName, cultureInfo,
           _Strings.ExportColumnCol_ExportedFolderCount, cultureInfo,
           _Strings.ExportColumnCol_ExportedItemCount, cultureInfo,
           _Strings.ExportColumnCol_FolderCount, cultureInfo,
           _Strings.ExportColumnCol_ItemCount, cultureInfo,
           _Strings.ExportColumnCol_TotalFolderCount, cultureInfo,
           _Strings.ExportColumnCol_TotalItemCount, cultureInfo,
           _Strings.ExportColumnCol_FolderPath, cultureInfo,
           _Strings.ExportColumnCol_ExportDT, cultureInfo,
           _Strings.ExportColumnCol_ExportType, cultureInfo,
           _Strings.ExportColumnCol_ExportedCount, cultureInfo,
           _Strings.ExportColumnCol_LastColumnOrder, cultureInfo,
           _Strings.ExportColumnCol_LookupColumns, cultureInfo,
           _Strings.ExportColumnCol_Message, cultureInfo,
           _Strings.ExportColumnCol_Status, cultureInfo,
           _Strings.ExportColumnCol_ExportLevel, cultureInfo,
           _Strings.ContentTypeColModuleCol_ContentTypeName, cultureInfo,
           _Strings.ExportColumnCol_SiteUrl, cultureInfo,
           _Strings.ExportColumnCol_SPFXPath, cultureInfo,
           _Strings.TemplateName }));
                   // An unset column holds DBNull, and DBNull.ToString() returns an empty string,
                   // so such fields come out empty rather than failing.
                   foreach (DataRow dr in _dtlist.Rows)
                   {
                       sw.WriteLine(string.Format(_Strings.ExportLogColumnBCPName_Format, new object[] {
dr[_Strings.ExportColumnCol_ProductId].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_LogId].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_ListUrl].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_ListName].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_ExportedFolderCount].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_ExportedItemCount].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_FolderCount].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_ItemCount].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_TotalFolderCount].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_TotalItemCount].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_FolderPath].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_ExportDT].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_ExportType].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_ExportedCount].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_LastColumnOrder].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_LookupColumns].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_Message].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_Status].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_ExportLevel].ToString(), cultureInfo,
dr[_Strings.ContentTypeColModuleCol_ContentTypeName].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_SiteUrl].ToString(), cultureInfo,
dr[_Strings.ExportColumnCol_SPFXPath].ToString(), cultureInfo,
dr[_Strings.TemplateName].ToString() }));
                    }
                    sw.Flush();
                    sw.Close();
				}
				    fStream.Close();
			    }
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportColumnModuleName, _Strings.ExportColumnBCPExceptionTitle, ex.Message);
            }
        }
        #endregion

        #region Pelvera.SPListX.Exporting.SPListXExportUtility.InsertControlTemplateId
        /// <summary>
        /// Builds a fresh, empty template table, discarding any earlier rows. Its primary key is
        /// content type name, content type ID and internal field name, in that order. This method
        /// must run before the overload below, because that overload reads the table.
        /// </summary>
        private void InsertControlTemplateId()
        {
            try
            {
                _dtContentTypeMobColumn = new DataTable();
                _dtContentTypeMobColumn.Columns.Add(new DataColumn(_Strings.ContentTypeMobColumnContentTypeName, typeof(string)));
                _dtContentTypeMobColumn.Columns.Add(new DataColumn(_Strings.ContentTypeMobColumnInternalFieldName, typeof(string)));
                _dtContentTypeMobColumn.Columns.Add(new DataColumn(_Strings.ContentTypeMobColumnDisplayName, typeof(string)));
                _dtContentTypeMobColumn.Columns.Add(new DataColumn(_Strings.ContentTypeMobColumnColumnType, typeof(string)));
                _dtContentTypeMobColumn.Columns.Add(new DataColumn(_Strings.ContentTypeMobColumnColumnOrder, typeof(int)));
                _dtContentTypeMobColumn.Columns.Add(new DataColumn(_Strings.ContentTypeMobColumnContentTypeID, typeof(Guid)));
                _dtContentTypeMobColumn.PrimaryKey = new DataColumn[] {_dtContentTypeMobColumn.Columns[_Strings.ContentTypeMobColumnContentTypeName],
           _dtContentTypeMobColumn.Columns[_Strings.ContentTypeMobColumnContentTypeID], _dtContentTypeMobColumn.Columns[_Strings.ContentTypeMobColumnInternalFieldName]};
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog("ControlTemplateId", "Control Template Column DB Insert", ex.Message);
            }      
        }

        /// <summary>
        /// Adds or updates a template row. The values passed to Find follow the primary-key order:
        /// name, Guid, internal field name. New rows get ColumnOrder 1; existing rows keep their
        /// order. An empty table skips Find and goes straight to the insert, which has the same
        /// result as a failed lookup.
        /// </summary>
        public void InsertControlTemplateId(string ContentTypeName, string InternalFieldName, string DisplayName, Guid ControlTemplateId, string colType)
        {
            DataRow dr = null;

            try
            {
                if (_dtContentTypeMobColumn.Rows.Count > 0)
                {
                    dr = _dtContentTypeMobColumn.Rows.Find(new object[] { ContentTypeName, ControlTemplateId, InternalFieldName });

                    if (dr == null)
                    {
                        templateRow = _dtContentTypeMobColumn.NewRow();

                        templateRow[_Strings.ContentTypeMobColumnContentTypeName] = ContentTypeName;
                        templateRow[_Strings.ContentTypeMobColumnInternalFieldName] = InternalFieldName;
                        templateRow[_Strings.ContentTypeMobColumnDisplayName] = DisplayName;
                        templateRow[_Strings.ContentTypeMobColumnContentTypeID] = ControlTemplateId;
                        templateRow[_Strings.ContentTypeMobColumnColumnType] = colType;
                        templateRow[_Strings.ContentTypeMobColumnColumnOrder] = 1;
                        _dtContentTypeMobColumn.Rows.Add(templateRow);
                        _dtContentTypeMobColumn.AcceptChanges();
                    }
                    else
                    {
                        templateRow = dr;
                        // The key columns are written back with the values used to find the row,
                        // so only DisplayName and ColumnType actually change.
                        templateRow[_Strings.ContentTypeMobColumnInternalFieldName] = InternalFieldName;
                        templateRow[_Strings.ContentTypeMobColumnDisplayName] = DisplayName;
                        templateRow[_Strings.ContentTypeMobColumnContentTypeID] = ControlTemplateId;
                        templateRow[_Strings.ContentTypeMobColumnColumnType] = colType;
                        _dtContentTypeMobColumn.AcceptChanges();
                    }
                }
                else
                {
                    templateRow = _dtContentTypeMobColumn.NewRow();

                    templateRow[_Strings.ContentTypeMobColumnContentTypeName] = ContentTypeName;
                    templateRow[_Strings.ContentTypeMobColumnInternalFieldName] = InternalFieldName;
                    templateRow[_Strings.ContentTypeMobColumnDisplayName] = DisplayName;
                    templateRow[_Strings.ContentTypeMobColumnContentTypeID] = ControlTemplateId;
                    templateRow[_Strings.ContentTypeMobColumnColumnType] = colType;
                    templateRow[_Strings.ContentTypeMobColumnColumnOrder] = 1;
                    _dtContentTypeMobColumn.Rows.Add(templateRow);
                    _dtContentTypeMobColumn.AcceptChanges();
                }

            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog("ControlTemplateId", _Strings.ControlTemplateDBInsertExceptionTitle, ex.Message);
            }
        }

        /// <summary>
        /// Sets ColumnOrder on every row whose content type name equals ContentTypeName.
        /// string.Equals here is ordinal and case-sensitive, and if no row matches, nothing
        /// changes.
        /// </summary>
        public void UpdateControlTemplateCounter(string ContentTypeName, int ColumnOrder)
        {
            DataRow dr = null;
            try
            {
                if (_dtContentTypeMobColumn.Rows.Count > 0)
                {
                    foreach (DataRow row in _dtContentTypeMobColumn.Rows)
                    {
                        if (!string.Equals(Convert.ToString(row[_Strings.ContentTypeMobColumnContentTypeName]), ContentTypeName))
                        {
                            continue;
                        }
                        dr = row;
                        if (dr != null)
                        {
                            templateRow = dr;
                            templateRow[_Strings.ContentTypeMobColumnColumnOrder] = ColumnOrder;
                            _dtContentTypeMobColumn.AcceptChanges();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog("ControlTemplateId", _Strings.ListTemplateExceptionTitle, ex.Message);
            }
        }
        #endregion

        /// <summary>
        /// Chooses between a single metadata insert with no view and one insert per view. Not
        /// view-only with metadata type View uses the views from ViewColumnOptionType; not
        /// view-only with any other type runs a single insert. View-only with a non-advanced view
        /// uses the views from ViewOptionType; view-only with the advanced view runs a single
        /// insert. The result is that of the last insert that ran, or false if none ran.
        /// </summary>
        private bool InsertMetadataColumn(string listUrl, string listTitle, bool isFolder, double itemId, object listItem, string propertiesPath)
        {
            bool result = false;
            List<ViewColumn> viewColumnOptionType = new List<ViewColumn>();
            try
            {
                if (!exportOptions.ViewOptions.IsViewOnly)
                {
                    if (exportOptions.Metadata.MetadataType == Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.View)
                    {
                        viewColumnOptionType = GetViewColumns(exportOptions.ViewOptions.ViewColumnOptionType);
                        
                    }
                    else
                    {
                        result = InsertMetadataColumn(listUrl, listTitle, isFolder, itemId, listItem, null,
                            new MetadataColumnInformationLog(propertiesPath));
                    }
                }
                else if (exportOptions.ViewOptions.IsViewOnly && exportOptions.ViewOptions.ViewOptionType != ExportViewOption.AdvancedView)
                {
                    viewColumnOptionType = GetViewColumns(exportOptions.ViewOptions.ViewOptionType);    
                }
                else
                {
                    result = InsertMetadataColumn(listUrl, listTitle, isFolder, itemId, listItem, null,
                        new MetadataColumnInformationLog(propertiesPath));
                }

                if (viewColumnOptionType.Count > 0)
                {
                    int advancedViewCount = 0;
                    foreach (ViewColumn column in viewColumnOptionType)
                    {
                        // viewColumnCount is reset before each view, so counts from one view do
                        // not carry into the next.
                        viewColumnCount = 0;
                        result = InsertMetadataColumn(listUrl, listTitle, isFolder, itemId, listItem, column,
                            new MetadataColumnInformationLog(advancedViewCount = advancedViewCount + 1, propertiesPath));
                        // The resolver is closed and cleared after each view, so the next view
                        // starts without it.
                        if (csResolver != null)
                        {
                            csResolver.Close();
                            csResolver = null;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog("ControlTemplateId", _Strings.ExportColumnDBViewInsertExceptionTitle, ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Returns the views to export for the chosen option: the default view alone, all
        /// non-hidden views, or the non-hidden views whose titles match the requested names
        /// ignoring case. Any other option value returns an empty list, as does an exception, which
        /// is logged.
        /// </summary>
        private List<ViewColumn> GetViewColumns(ExportViewOption viewColumnOptionType)
        {
            List<ViewColumn> ViewColumns = new List<ViewColumn>();
            try
            {
                string viewColumnsOperator;
                List<string> viewTitles, missingViews;
                StringBuilder missingBuilder;
                switch (viewColumnOptionType)
                {
                    case ExportViewOption.ExportDefaultView:
                        ViewColumns.Add(_slistX.GetViews().GetDefaultView());
                        break;
                    case ExportViewOption.ExportAllViews:
                        foreach (ViewColumn column in _slistX.GetViews())
                        {
                            if (!column.IsHidden())
                            {
                                ViewColumns.Add(column);
                            }
                        }
                        break;
                    case ExportViewOption.ExportSelectedViews:

                        viewColumnsOperator = string.Empty;
                        viewTitles = new List<string>();
                        foreach (ViewColumn viewName in _slistX.GetViews())
                        {
                            if (!viewName.IsHidden())
                            {
                                viewTitles.Add(viewName.GetTitle());
                                // A view is added once for each requested name that matches it, so
                                // a name repeated in ViewNames adds the same view more than once.
                                foreach (string viewCaption in exportOptions.ViewOptions.ViewNames)
                                {
                                    if (string.Equals(viewName.GetTitle(), viewCaption, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        ViewColumns.Add(viewName);
                                    }
                                }
                            }
                        }
                        // Lists the requested names that match no visible view title.
                        missingViews = GetEqualities(viewTitles, exportOptions.ViewOptions.ViewNames);

                        if (missingViews.Count > 0)
                        {
                            viewColumnsOperator = _Strings.ExportColumnExportViewException;
                            missingBuilder = new StringBuilder();
                            foreach (string viewCaption in missingViews)
                            {
                                missingBuilder.Append(viewCaption + _Strings.CommaSymbol);
                            }
                            // The message joins the missing names, separated by CommaSymbol, with
                            // trailing commas trimmed, between single quotes, followed by the "not
                            // exist" suffix.
                            viewColumnsOperator = viewColumnsOperator + _Strings.SingleQuoteSymbol + missingBuilder.ToString().TrimEnd(',') + _Strings.SingleQuoteSymbol;
                            viewColumnsOperator += _Strings.ExportColumnException_NotExist;
                            viewErrorMessage = viewColumnsOperator;

                        }
                        // viewErrorMessage is a field, so a message set by an earlier call or
                        // through GetFinalSchema also triggers the error rows even when no view is
                        // missing this time.
                        if (!string.IsNullOrEmpty(viewErrorMessage))
                        {
                            // Sets the shared fields that the two InsertExportList calls below
                            // read: export level 1, the list's title and URL, column order 1, and
                            // the message text.
                            exportListTitle = _slistX.GetTitle();
                            psExportLevel = 1;
                            currentListUrl = _slistX.GetUrl();
                            currentItemUrl = _slistX.GetUrl();
                            psLastColumnOrder = 1;
                            psLookupColumns = viewErrorMessage;
                            psMessage = string.Concat(_Strings.ExportColumnExceptionType, _slistX.GetUrl(), _Strings.SingleQuoteSymbol);
                            InsertExportList();
                            // psLookupColumns is set again before the second insert, so the
                            // counted row also carries the view message; that row is stored with
                            // all four counts at zero.
                            psLookupColumns = viewErrorMessage;
                            InsertExportList(currentItemUrl, psFolderFilePath, 0d, 0d, 0d, 0d);
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportUtilityModuleName, _Strings.ExportColumnDataSetViewTitle, ex.Message);
            }

            return ViewColumns;
        }

        /// <summary>
        /// Reads and writes viewErrorMessage, the text GetViewColumns builds when requested views
        /// are missing.
        /// </summary>
        public string GetFinalSchema
        {
            get
            {
                return viewErrorMessage;
            }
            set
            {
                viewErrorMessage = value;
            }
        }

        /// <summary>
        /// Returns each entry of filteredList that has no match in selectedList after trimming,
        /// ignoring case, keeping its order and any duplicates. For example, selected {"All Items"}
        /// and filtered {" all items", "Mine"} give {"Mine"}.
        /// </summary>
        private List<string> GetEqualities(List<string> selectedList, List<string> filteredList)
        {
            List<string> result = new List<string>();
            try
            {
                bool matched;
                foreach (string actualName in filteredList)
                {
                    matched = false;
                    foreach (string viewName in selectedList)
                    {
                        if (string.Equals(viewName.Trim(), actualName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            matched = true;
                        }
                    }
                    if (!matched)
                    {
                        result.Add(actualName);
                    }
                }

            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportUtilityModuleName, _Strings.ExportColumnMessageEnrichmentTitle, ex.Message);
            }
            return result;
        }

        /// <returns>string of removed special characters</returns>
        public static string GetLabelFormat(string input)
        {
            // Removes every character that Path.GetInvalidFileNameChars lists for the current
            // platform; on Windows, "a:b?c" becomes "abc". A null input gives an empty string,
            // because the StringBuilder starts empty.
            string returnval = string.Empty;
            try
            {
                StringBuilder sb = new StringBuilder(input);
                foreach (char c in  System.IO.Path.GetInvalidFileNameChars())
                    sb.Replace(c.ToString(), "");
                returnval = sb.ToString();
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportUtilityModuleName, _Strings.ExportColumnStripSpecialCharacter, ex.Message);
            }
            return returnval;
        }

        /// <summary>
        /// Builds one entry per role name listing the logins that hold it, with roles in the order
        /// they are first seen. Member and RoleDefinitionBindings must already be loaded by the
        /// client context, or reading them throws and an empty string is returned.
        /// </summary>
        private string GetAllPerm(RoleAssignmentCollection ra)
        {
            Dictionary<string, List<string>> memberRoles = new Dictionary<string, List<string>>();
            List<string> roleNames = new List<string>();
            string members = string.Empty;
            string permissions = string.Empty;
            try
            {
                foreach (RoleAssignment assignment in ra)
                {
                    List<string> roles = new List<string>();
                    foreach (RoleDefinition definition in assignment.RoleDefinitionBindings)
                    {
                        if (!roleNames.Contains(definition.Name))
                            roleNames.Add(definition.Name);
                        roles.Add(definition.Name);
                    }
                    // Dictionary.Add throws on a login seen twice, which ends the method with an
                    // empty result.
                    memberRoles.Add(assignment.Member.LoginName, roles);
                }
                foreach (string perm in roleNames)
                {
                    foreach (KeyValuePair<string, List<string>> entry in memberRoles)
                    {
                        if (entry.Value.Contains(perm))
                        {
                            // Adds each login holding this role to the member list through the
                            // configured format string.
                            members = string.Format(_Strings.PermissionMemberFormat,
                                members, entry.Key);
                        }
                    }
                    // Leading commas are trimmed from the member list before the role entry is
                    // appended.
                    permissions = string.Format(_Strings.PermissionEntryFormat, permissions, perm, members.TrimStart(','));
                    // The member list is cleared before the next role.
                    members = string.Empty;
                }
            }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportUtilityModuleName, _Strings.ExportColumnPermissionMessageEnrichmentTitle, ex.Message);
            }
            finally
            {
                // The working collections are cleared whether or not building the string
                // succeeded.
                memberRoles.Clear();
                roleNames.Clear();
            }
            // Trailing semicolons are removed, so the last entry ends without one.
            return permissions.TrimEnd(';');
        }

        /// <summary>
        /// Builds one entry per role assignment: the member's login followed by a backslash, and
        /// its role names in square brackets joined by commas. For example, roles Read and Edit
        /// give "[Read],[Edit]".
        /// </summary>
        private string GetAllGroupPerm(RoleAssignmentCollection ra) 
        {
            StringBuilder buidler = new StringBuilder();
            try
            {
                foreach (RoleAssignment roleAssignment in ra)
                {                    
                    string groupName = string.Format("{0}\\", roleAssignment.Member.LoginName);
                    string permission = string.Empty;
                    foreach (RoleDefinition definition in roleAssignment.RoleDefinitionBindings)
                    {
                        permission = string.Format("{0}[{1}],", permission, definition.Name);
                    }
                       buidler.AppendFormat(_Strings.GroupPermission, groupName, permission.TrimEnd(','));
                }
               
               }
            catch (Exception ex)
            {
                ExceptionManager.GetCurrent().WriteToLog(_Strings.ExportUtilityModuleName, _Strings.ExportColumnPermissionMessageEnrichmentTitle, ex.Message);
            }
           
            // Trailing semicolons are trimmed, so the last entry has no separator after it.
            return buidler.ToString().TrimEnd(';');
        }
    }
}
