/*
 * Opens one metadata writer per list and exports each item's versions and current file, writing
 * result rows as it goes. WriteListMetadataFile picks a writer class by file format and builds the
 * file name from the list. It then either resumes from a row that jo finds in attachmentTable,
 * appends, overwrites or creates, and afterwards has jn write site and list permission rows.
 * InitializeExport closes any open writer and rebuilds the column view and the gb lookup. jv
 * handles one item by walking its versions and then its current version, and jw writes the current
 * file. Both fill shared result fields (ResultNumber, ResultRemarks, ec, ei, eh, gu) that it() and
 * kl read when a row is logged.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Threading.Tasks;
using Model = Pelvera.SPListX.Exporting.Model;
using Log = LogAccess.ErrorLogAccess;
using ExportList = RemoteSiteModel.SiteList;
using ExportItem = RemoteSiteModel.DocumentRecord;
using ItemVersion = RemoteSiteModel.ExportFileVersion;
using VersionCollection = RemoteSiteModel.M6cBz;
using ListField = RemoteSiteModel.RemoteListField;
using ExportSession = __na963f81adc3205f5338c655e.__nb572e6d50f507556cf64d7e2;
using PathValidator = __na963f81adc3205f5338c655e.__n50b53c3f47d9ba6326c782b6;

namespace Pelvera.SPListX.Exporting
{
    public partial class ListExporter : g, IMetadataTracker, __na963f81adc3205f5338c655e.C0mct
    {
        #region "Metadata Export"

       /// <summary>
       /// Does nothing unless CreateMetadataFile is on. Any exception raised while checking the
       /// path or setting up the writer is caught and its message lands in gl, so the caller never
       /// sees an exception. Failures in the outer block are also logged together with the export
       /// path. On success gl ends up holding ds.
       /// </summary>
       private void WriteListMetadataFile(ExportList p_list)
        {
            // metadataFilePath is used only for the two File.Exists checks and the resume lookup
            // below.
            String metadataFilePath = "";
            if (this.fz.Metadata.CreateMetadataFile)
            {
                try
                {

                    if (this.fz.Metadata.UseListPathForMetadata)
                    {
                        // With UseListPathForMetadata the export path setting itself is
                        // overwritten with gc, so it keeps that value after this call and for any
                        // later list.
                        this.fz.Metadata.MetadataFileExportPath = gc;
                    }

                    // When a.u.pg is false for the path and CreateUnavailableFolder is on,
                    // a.u.lDpGfZ is called with the path. a.u.pg is then evaluated again, so the
                    // writer branch runs only if it now holds.
                    if (!a.u.pg(this.fz.Metadata.MetadataFileExportPath) && this.fz.Metadata.CreateUnavailableFolder)
                    {
                        a.u.lDpGfZ(this.fz.Metadata.MetadataFileExportPath);
                    }

                    if (a.u.pg(this.fz.Metadata.MetadataFileExportPath))
                    {
                        // A writer left open from an earlier list is closed and dropped before a
                        // new one is chosen, so two lists never share one writer instance.
                        if (this.MetadataFileWriter != null)
                        {
                            this.MetadataFileWriter.Close();
                            this.MetadataFileWriter = null;
                        }


                        try
                        {

                            // Each listed format gets its own writer class, and every one is
                            // constructed with this exporter.
                            switch (this.fz.Metadata.MetadataFileFormat)
                            {
                                case Model.MetadataOptions.MetadataFileType.CSV:
                                    this.MetadataFileWriter = new ab(this);
                                    break;
                                case Model.MetadataOptions.MetadataFileType.MDB:
                                    this.MetadataFileWriter = new AccessExporter(this);
                                    break;
                                case Model.MetadataOptions.MetadataFileType.XLSX:
                                    // XlsxMetadataWriter is used only when taskMode equals b.ar.bam() and search
                                    // buffering is off. Every other XLSX case uses Mou8UZ.
                                    if (this.taskMode == b.ar.bam() && !this.fz.SearchRuleSettings.EnableSearchBuffering)
                                    {
                                        this.MetadataFileWriter = new XlsxMetadataWriter(this);
                                    }
                                    else
                                    {
                                        this.MetadataFileWriter = new Mou8UZ(this);
                                    }
                                    break;
                                case Model.MetadataOptions.MetadataFileType.XML:
                                    this.MetadataFileWriter = new NaK7n(this);
                                    break;
                                default:
                                    break;

                            }

                            String metadataFileName = string.Empty;
                            // The folder and the MetadataFileFormat value are joined to this name
                            // only in metadataFilePath below. Open and the field definition writer
                            // receive the folder and this bare name as separate arguments.
                            metadataFileName = string.Format(b.ar.agl(), p_list.BYp5WZ(), p_list.GetObjectId());

                            if (this.fz.Metadata.TagTimeStampMetadataFile)
                            {
                                // With time-stamping on, the name is formatted again with the
                                // current local time. The existence checks below therefore look
                                // for a name that includes this moment's time.
                                metadataFileName = string.Format(b.ar.aeu(), metadataFileName, System.DateTime.Now.ToString(b.ar.adx()));
                            }

                            // Parallel.Invoke with a single action runs kK and waits for it to
                            // finish, so this step blocks before the path is built. It runs only
                            // when the currentWeb check, the membership-file option and permission
                            // export all hold and the list id is not yet in hb.
                            if (this.currentWeb.__n3bb7b983834f2523ff7a01f9() && fz.PermissionOptions.CreateMembersipFile && this.fz.PermissionOptions.ExportPermission)
                            {
                                if (!hb.Contains(p_list.GetObjectId().ToString()))
                                {
                                    Parallel.Invoke(() => kK());
                                }
                            }
                            // The format enum is passed to string.Format as an object, so its
                            // member name, such as CSV or XLSX, is what ends up in the path.
                            metadataFilePath = string.Format(b.ar.agm(), this.fz.Metadata.MetadataFileExportPath, metadataFileName, this.fz.Metadata.MetadataFileFormat);
                            // The && keeps jo from running unless the file exists. jo must run
                            // before Open because it fills fv, QjnIy and resumeRowNumber from the saved row.
                            // The writer is then reopened under the stored name fv rather than
                            // metadataFileName, and with QjnIy in place of taskMode.
                            if (File.Exists(metadataFilePath) && this.jo(p_list, Guid.Empty, metadataFilePath))
                            {
                                // Unlike the two branches below, this branch does not set em, call
                                // UpsertResultRow or write the field definition file.
                                this.MetadataFileWriter.azn = this.resumeRowNumber;
                                this.MetadataFileWriter.Open(this.fz.Metadata.MetadataFileExportPath, this.fv, p_list.BYp5WZ(), FileMode.Open, true, this.QjnIy);
                                this.ke(p_list);
                            }
                            else if (File.Exists(metadataFilePath))
                            {
                                // This branch is reached when the file exists but no resume row
                                // matched. AppendMetadataFile takes precedence over
                                // OverwriteMetadataFile. If neither is set, no Open call is made,
                                // yet the em, result-row and definition-file steps after this
                                // still run.
                                if (this.fz.Metadata.AppendMetadataFile)
                                {
                                    this.MetadataFileWriter.Open(this.fz.Metadata.MetadataFileExportPath, metadataFileName, p_list.BYp5WZ(), FileMode.Append, true, this.taskMode);
                                    this.ke(p_list);
                                }
                                else if (this.fz.Metadata.OverwriteMetadataFile)
                                {
                                    this.MetadataFileWriter.Open(this.fz.Metadata.MetadataFileExportPath, metadataFileName, p_list.BYp5WZ(), FileMode.CreateNew, true, this.taskMode);
                                    this.ke(p_list);
                                }
                                // sourceName keeps the part of listsettingspagelink_pp after the first b.ar.м() and
                                // before the last b.ar.agn() of what remains. When the first
                                // marker is absent, IndexOf gives -1 and the +1 starts the
                                // substring at 0, so the whole string is kept. When the second is
                                // absent, nothing is cut.
                                String sourceName = null;
                                // em takes the file name the writer reports rather than
                                // metadataFileName.
                                this.em = this.MetadataFileWriter.FileName;
                                if (!String.IsNullOrEmpty(this.listsettingspagelink_pp))
                                {
                                    sourceName = this.listsettingspagelink_pp.Substring(this.listsettingspagelink_pp.IndexOf(b.ar.м()) + 1);
                                    int separatorIndex = sourceName.LastIndexOf(b.ar.agn());
                                    if (separatorIndex > -1)
                                    {
                                        sourceName = sourceName.Remove(separatorIndex);
                                    }
                                }
                                // UpsertResultRow gets the list URL, the writer's FileName, the
                                // bare metadataFileName and the trimmed source name. Guid.Empty is
                                // the same id value that jo searches with above.
                                this.UpsertResultRow(p_list.GetFullUrl(), this.MetadataFileWriter.FileName, metadataFileName, Guid.Empty, sourceName);
                                if (this.fz.Metadata.ExportFieldDefinitionXmlFile)
                                {
                                    // The field definition file is built from ColumnSet.Vhpkg and
                                    // uses the same folder and base name as the metadata file.
                                    // ExportAll must run before SaveDocument so that the document
                                    // has content when it is saved.
                                    d definitionWriter = new d(this.ColumnSet.Vhpkg, this.fz.Metadata.MetadataFileExportPath, metadataFileName);
                                    definitionWriter.ExportAll();
                                    definitionWriter.SaveDocument();
                                }
                            }
                            else
                            {
                                // With no file at the path, a new one is created. The em,
                                // result-row and definition steps that follow repeat those of the
                                // append/overwrite branch.
                                this.MetadataFileWriter.Open(this.fz.Metadata.MetadataFileExportPath, metadataFileName, p_list.BYp5WZ(), FileMode.CreateNew, true, this.taskMode);
                                this.ke(p_list);
                                String newSourceName = null;
                                this.em = this.MetadataFileWriter.FileName;
                                if (!String.IsNullOrEmpty(this.listsettingspagelink_pp))
                                {
                                    // Traced with a one-character marker M for b.ar.м() and S for
                                    // b.ar.agn(): "pMqSrSt" becomes "qSrSt" after Substring and
                                    // "qSr" after Remove. "pqr", which has neither marker, stays
                                    // "pqr".
                                    newSourceName = this.listsettingspagelink_pp.Substring(this.listsettingspagelink_pp.IndexOf(b.ar.м()) + 1);
                                    int separatorIndex = newSourceName.LastIndexOf(b.ar.agn());
                                    if (separatorIndex > -1)
                                    {
                                        newSourceName = newSourceName.Remove(separatorIndex);
                                    }
                                }
                                this.UpsertResultRow(p_list.GetFullUrl(), this.MetadataFileWriter.FileName, metadataFileName, Guid.Empty, newSourceName);
                                if (this.fz.Metadata.ExportFieldDefinitionXmlFile)
                                {
                                    d definitionWriter = new d(this.ColumnSet.Vhpkg, this.fz.Metadata.MetadataFileExportPath, metadataFileName);
                                    definitionWriter.ExportAll();
                                    definitionWriter.SaveDocument();
                                }

                            }
                            // These steps run after whichever of the three open branches was
                            // taken: the written file name is recorded, en becomes a fresh list
                            // and ez rises by one for the list.
                            this.writtenFileName = this.MetadataFileWriter.FileName;
                            this.en = new List<Model.ListViewInformation>();
                            this.ez++;
                            // gl is set from ds here. The catch blocks and the missing-path branch
                            // overwrite gl instead, so after the call gl holds ds, an exception
                            // message or b.ar.agq().
                            this.gl = this.ds;
                            if (this.currentWeb.__n3bb7b983834f2523ff7a01f9() && this.fz.PermissionOptions.ExportPermission)
                            {
                                if (!hb.Contains(p_list.GetObjectId().ToString()))
                                {
                                    // jn writes its rows into the writer opened just above, so it
                                    // has to follow Open. It is skipped for lists whose id is
                                    // already in hb, the same test that guards kK.
                                    this.jn(p_list);
                                }

                            }
                            if (!this.currentWeb.__n3bb7b983834f2523ff7a01f9() && this.fz.PermissionOptions.ExportPermission)
                            {
                                // When the currentWeb check fails but permissions are wanted, no
                                // permission rows are written. Instead ee gets a text built around
                                // the server family of the web's version.
                                this.ee = string.Concat(b.ar.ago(), this.currentWeb.GetObjectVersion().GetServerFamily().ToString(), b.ar.agp());
                            }

                        }
                        catch (Exception ex)
                        {
                            this.gl = ex.Message;
                        }
                    }
                    else
                    {
                        // a.u.pg is still false for the path even after the optional lDpGfZ call,
                        // so no writer is made and gl gets b.ar.agq().
                        this.gl = b.ar.agq();
                    }
                }
                catch (Exception ex)
                {
                    this.gl = ex.Message;
                    Log.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.agf(), new object[] { b.ar.agr(), this.fz.Metadata.MetadataFileExportPath, ex.Message });
                }

            }

        }

       /// <summary>
       /// Writes up to two permission rows through the open writer. The first is for the list's
       /// web, when ExportSitePermissions is on, and the second is for the list, when
       /// ExportListPermissions is on. Both rows use ge, gg, gf and inheritedPermissionColumn as
       /// column keys, and the kv arguments (true, false) or (false, true) choose between site and
       /// list text. Errors are only logged. An exception in the site row also skips the list row,
       /// because both share one try.
       /// </summary>
       private void jn(ExportList p_list)
       {
           try
           {
               if (this.fz.PermissionOptions.ExportSitePermissions)
               {
                   this.MetadataFileWriter.SetValue(this.ge, p_list.GetWeb().GetObjectUrl().ToString());
                   this.MetadataFileWriter.SetValue(this.gg, this.gc);
                   this.MetadataFileWriter.SetValue(this.gf, this.kv(true, false, p_list));
                   if (this.fz.PermissionOptions.CreateInheritedColumn)
                   {
                       // uniqueRoleAssignment is not set in this method. Its value at this point
                       // picks which of two texts goes into the inherited column.
                       if (uniqueRoleAssignment)
                           this.MetadataFileWriter.SetValue(this.inheritedPermissionColumn, b.ar.abm());
                       else
                           this.MetadataFileWriter.SetValue(this.inheritedPermissionColumn, b.ar.abn());
                   }
                   // UpdateStartTag is called before SaveMetadata for each row, in both blocks.
                   this.MetadataFileWriter.UpdateStartTag();
                   this.MetadataFileWriter.SaveMetadata();
                   // gf and inheritedPermissionColumn are cleared after the row so later rows written through MetadataFileWriter
                   // do not carry this row's permission text. ge and gg are overwritten by the
                   // next row instead.
                   this.MetadataFileWriter.SetValue(this.gf, "");
                   this.MetadataFileWriter.SetValue(this.inheritedPermissionColumn, "");
               }
               if (this.fz.PermissionOptions.ExportListPermissions)
               {
                   // The list row stores the list's full URL where the site row stored the web
                   // URL. gg again gets gc.
                   this.MetadataFileWriter.SetValue(this.ge, p_list.GetFullUrl());
                   this.MetadataFileWriter.SetValue(this.gg, this.gc);
                   this.MetadataFileWriter.SetValue(this.gf, this.kv(false, true, p_list));
                   if (this.fz.PermissionOptions.CreateInheritedColumn)
                   {
                       if (uniqueRoleAssignment)
                           this.MetadataFileWriter.SetValue(this.inheritedPermissionColumn, b.ar.abm());
                       else
                           this.MetadataFileWriter.SetValue(this.inheritedPermissionColumn, b.ar.abn());
                   }
                   this.MetadataFileWriter.UpdateStartTag();
                   this.MetadataFileWriter.SaveMetadata();
                   this.MetadataFileWriter.SetValue(this.gf, "");
                   this.MetadataFileWriter.SetValue(this.inheritedPermissionColumn, "");

               }
           }
           catch (Exception ex)
           {
               // After a logged failure the writer stays open, and WriteListMetadataFile continues
               // with its remaining steps.
               Log.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.agk(), ex.Message);
           }
       }
       //loadOffsetMetaInformation
       private Boolean jo(ExportList p_list, Guid p_guid, String p_filePath)
        {
            // Returns true when attachmentTable holds a row keyed by list name, p_guid and file path, after
            // copying fv, QjnIy and resumeRowNumber from it. Returns false when the table is empty, no row
            // matches, or the lookup throws. Rows.Find needs a three-column primary key in that
            // order.
            Boolean result = false;
            try
            {
                if (this.attachmentTable.Rows.Count > 0 )
                {
                    // Rows.Find throws when the table has no primary key. That exception reaches
                    // the outer catch, is logged, and result stays false.
                    DataRow dr = this.attachmentTable.Rows.Find(new object[] { p_list.GetFullUrl(), p_guid, p_filePath });
                    if (dr != null) 
                    {
                        // fv and QjnIy are copied before the row number is parsed, so they keep
                        // the row's values even when the parse fails.
                        this.fv = dr[b.ar.zl()].ToString();
                        this.QjnIy = dr[b.ar.zn()].ToString();
                        try
                        {
                            // A value that is not an integer gives resumeRowNumber 1, and the row still
                            // counts as found.
                            if (!int.TryParse(dr[b.ar.zh()].ToString(), out this.resumeRowNumber))
                            {
                                this.resumeRowNumber = 1;
                            }
                        }
                        catch (Exception ex)
                        {
                            this.resumeRowNumber = 1;
                            Log.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.agi(), ex.Message);
                        }
                        // Once a row is found the method returns true, whichever resumeRowNumber
                        // was settled on.
                        result = true;
                    }
                    else
                    {
                        result = false;
                    }
                }
                else
                {
                    result = false;
                }
            }
            catch (Exception ex)
            {
                Log.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.agj(), ex.Message);
            }
            return result;
        }

       /// <summary>
       /// Resets per-list state before a list is exported. It optionally calls iw(), closes the
       /// metadata writer, and disposes both the caller's schema view and gy. It then stores a new
       /// ColumnCollectionView in the caller's variable through ref. Because the writer is closed
       /// here, no writer is open until WriteListMetadataFile opens one again. Any other reference
       /// the caller holds to the old view points at a disposed object.
       /// </summary>
       private void InitializeExport(ExportList p_list, ref ColumnCollectionView p_listSchema, Boolean p_flush)
       {
           if (p_flush)
           {
               iw();
           }
           
           if (this.MetadataFileWriter != null)
           {
               this.MetadataFileWriter.Close();
               this.MetadataFileWriter = null;
           }

           if (p_listSchema != null)
           {
               p_listSchema.Dispose();
               p_listSchema = null;
           }

           if (this.gy != null)
           {
               this.gy.Dispose();
               this.gy = null;
           }

           // The constructor's last flag is true when MetadataType is View. It is also true when
           // files are exported without a metadata file and the view option is not
           // GenerateAllListColumns. Example: ExportPhysicalFile on, CreateMetadataFile off and a
           // view option other than GenerateAllListColumns gives true even if MetadataType is not
           // View.
           if (this.fz.Metadata.MetadataType == Model.MetadataOptions.ExportMetadataType.View
                   || (this.fz.FileOptions.ExportPhysicalFile && !this.fz.Metadata.CreateMetadataFile && this.fz.ViewOptions.ViewOptionType != Model.ViewOptions.ExportViewOptionType.GenerateAllListColumns))
           {
               p_listSchema = new ColumnCollectionView(p_list, this.fz.Metadata.MetadataColumns.AsReadOnly(), this.fz.Metadata.ExportMetadataColumns, true);
           }
           else
           {
               p_listSchema = new ColumnCollectionView(p_list, this.fz.Metadata.MetadataColumns.AsReadOnly(), this.fz.Metadata.ExportMetadataColumns, false);
           }
           // ej takes the view's Eeava text. It is reported below only when read-only columns are
           // excluded, because the reporting sits inside that branch.
           this.ej = p_listSchema.Eeava;
           // gb is built only when read-only columns are excluded. It is keyed by GetInternalName(), and
           // for a duplicate key the first field wins.
           if (this.fz.Metadata.ExportMetadataColumns != Model.MetadataOptions.MetadataColumnOption.IncludeReadOnlyColumns) 
           {
               // The old gb is cleared and dropped first, so a failure while rebuilding leaves a
               // new, possibly partial table rather than the old one. When read-only columns are
               // included, this whole block is skipped and gb keeps whatever an earlier list left
               // in it.
               if (this.gb != null)
               {
                   this.gb.Clear();
                   this.gb = null;
               }
               try
               {
                   this.gb = new Hashtable();
                   foreach (ListField field in p_listSchema.azk)
                   {
                       // The ContainsKey test keeps Add from throwing ArgumentException on a
                       // repeated internal name.
                       if(!this.gb.ContainsKey(field.GetInternalName()))
                           this.gb.Add(field.GetInternalName(), new ac(field));
                   }
               }
               catch (Exception ex)
               {
                   Log.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.agf(), new object[] { b.ar.agg(), ex.Message });
               }
               finally
               {
                   // This sits in finally, so it runs even if building gb failed. A non-empty ej
                   // is reported as a list-level row with OOkLy and ResultNumber at 1.
                   if(!String.IsNullOrEmpty(this.ej))
                   {
                       this.ek = p_list.BYp5WZ();
                        this.OOkLy = 1;
                       this.dy = p_list.GetFullUrl();
                       this.LoggedObjectPath = p_list.GetFullUrl();
                       this.ResultNumber = 1;
                      this.ResultRemarks = this.ej;
                       this.eo = string.Concat(b.ar.agh(), p_list.GetFullUrl(), b.ar.љ());
                       // it() runs before kl, the same pairing jv uses after each version and
                       // after each item.
                       this.it();
                       // ResultRemarks is set again after it() so kl is given ej whatever it() left in the
                       // field.
                       this.ResultRemarks = this.ej;
                       // dz is not set in this method, so kl receives whatever dz held before. All
                       // four numbers are zero here, while jv passes 1, 1, 0, 0.
                       this.kl(this.LoggedObjectPath, this.dz, 0d, 0d, 0d, 0d);
                   }
               }
           }
       }
      
       /// <summary>
       /// True only when ExportSession.xc3OUZ() returns true, azp is set and azq is not. jv reads
       /// it before each version, before the current version and in its final block, and a false
       /// value ends the version loop.
       /// </summary>
       private Boolean azy
       {
           get
           {
               return (ExportSession.xc3OUZ() && this.azp && !this.azq);
           }
       }

        #endregion

       #region "Utilitiy Methods"

       /// <summary>
       /// Turns a byte count into a whole kilobyte count that is at least 1 for any positive input.
       /// Zero or negative gives 0, and anything up to 1024 gives 1, since 1024/1024 is 1 and not
       /// greater than 1. Math.Round rounds halves to even: 1536 gives round(1.5) = 2, 2560 gives
       /// round(2.5) = 2, and 3000 gives round(2.93) = 3.
       /// </summary>
       private double ToKilobyteCount(double e)
       {
           if (e <= 0)
           {
               return 0;
           }
           else
           {
               if ((e / 1024) > 1)
               {
                   return Math.Round(e / 1024);
               }
               else
               {
                   return 1;
               }
           }
       }

       /// <summary>
       /// Construct sub folder relative path string
       /// </summary>
        private string JoinPath(string p_RootFolder, string p_SubFolder)
        {

            // An empty root returns p_SubFolder unchanged. Otherwise b.ar.age() is appended to the
            // root only when the root does not already end with b.ar.agd(). The start of
            // p_SubFolder is never trimmed. A null root passes the empty test and throws at
            // EndsWith.
            string t_FolderPath = p_RootFolder;
            if (t_FolderPath != string.Empty)
            {
                if (!t_FolderPath.EndsWith(b.ar.agd()))
                {
                    t_FolderPath = t_FolderPath + b.ar.age();
                }
            }
            t_FolderPath = t_FolderPath + p_SubFolder;
            return t_FolderPath;
        }
       private string hk2WK()
       {
           System.Text.StringBuilder t_requestHeader = null;
           try
           {
               // The five lines are appended in the order shown, each ended by AppendLine's line
               // terminator.
               t_requestHeader = new System.Text.StringBuilder();

               t_requestHeader.AppendLine(b.ar.afx());
               t_requestHeader.AppendLine(b.ar.afy());
               t_requestHeader.AppendLine(b.ar.afz());
               t_requestHeader.AppendLine(b.ar.aga());
               t_requestHeader.AppendLine(b.ar.agb());
           }
           catch (Exception ex)
           {
               Log.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.agc(), ex.Message);
           }
           return t_requestHeader.ToString();
       }
       /// <summary>
       /// Decodes percent escapes with Uri.UnescapeDataString; for example, "a%20b" gives "a b". If
       /// that call throws, the failure is logged and HttpUtility.UrlDecode is tried, which also
       /// turns '+' into a space. An empty string comes back only when both calls throw. For null
       /// input the first call throws and UrlDecode returns null, so the result is null.
       /// </summary>
       private String js(string p_encodedValue)
       {
           string t_FileDirRef = string.Empty;
           try
           {
               t_FileDirRef = Uri.UnescapeDataString(p_encodedValue);
           }
           catch (Exception ex)
           {
               Log.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.afw(), new object[] { p_encodedValue, ex.Message });
               try
               {
                   t_FileDirRef = System.Web.HttpUtility.UrlDecode(p_encodedValue);
               }
               catch (Exception)
               {
                   t_FileDirRef = string.Empty;
               }
           }
           return t_FileDirRef;
       }
       /// <summary>
       /// Resets the per-item fields at the start of jv: gr goes to zero, gs and HxMKR to the
       /// current time, and dr and ds to empty.
       /// </summary>
       private void jt()
       {
           this.gr = 0;
           this.gs = DateTime.Now;
           this.HxMKR = DateTime.Now;
           this.dr = string.Empty;
           this.ds = string.Empty;
       }

       /// <summary>
       /// Clears dr and ds only, leaving gr and the timestamps that jt also sets.
       /// </summary>
       private void ju()
       {
           this.dr = string.Empty;
           this.ds = string.Empty;
       }
        
       /// <summary>
        /// Export the item with its versions and metadata
       /// </summary>
        private void jv(string p_itemExportPath, string p_fileName, double p_itemProgress, object p_itemObject, Guid p_uniqueId)
        {
                // isRevert starts true. It is cleared when a version or the current file is taken
                // for export, or on the ln-false paths that record -4 or set ec from b.ar.wi(). If
                // it is still true at the end and azy holds, the item counts as skipped. permTask,
                // when started, computes the item's permission text on the thread pool while
                // versions are processed.
                Boolean isRevert = true;
                System.Threading.Tasks.Task<String> permTask = null;

            try
            {
                ExportItem t_ItemSPListX = null;
                string exportedFileName = "";
                DateTime t_CreatedTimeVersion = DateTime.Now;
                DateTime t_ModifiedTimeVersion = DateTime.Now;
                this.ei = string.Empty;
                // jt resets the size, timing, dr and ds fields for this item before anything in
                // the inner block can throw.
                jt();

                try
                {
                    // The cast throws InvalidCastException if p_itemObject is not an ExportItem.
                    // The inner catch then records -7 with the exception message.
                    t_ItemSPListX = (ExportItem)p_itemObject;
                    // handledItemCount and ev rise for every item whose cast succeeds, before ln
                    // decides whether the item is exported.
                    this.handledItemCount++;
                    this.ev++;
                    this.dw = b.ar.afp();
                    this.dx = (this.fz.FileOptions.ExportPhysicalFile) ? b.ar.afq() : b.ar.aff();
                    this.LoggedObjectPath = t_ItemSPListX.GetFullUrl();
                    this.dy = t_ItemSPListX.__nd8854e557838932bfe799d76().GetFullUrl();
                    // exportedFileName is still empty here, and Path.Combine with an empty second
                    // part returns the first, so dz is p_itemExportPath itself.
                    this.dz = Path.Combine(p_itemExportPath, exportedFileName);
                    this.ek = t_ItemSPListX.BYp5WZ();
                    // These result fields are the per-row state that it() and kl read. They are
                    // reset here and again before each version and before the current version.
                    this.OOkLy = 0;
                    this.ResultNumber = 0;
                    this.ResultRemarks = "";
                    this.eo = "";
                    this.eb = "";
                    this.ec = "";
                    this.eh = b.ar.Ѕ();
                    this.ei = b.ar.Ѕ();
                    this.ef = DateTime.Now;
                    this.ea = "";

                    String versionFolderName = string.Empty;
                    // When ln returns false, control goes to the skip branch near the end, where
                    // fh counts the item.
                    if (this.ln(t_ItemSPListX, p_itemExportPath, p_fileName, 1d))
                    {
                        if (this.fz.PermissionOptions.ExportPermission && this.fz.PermissionOptions.ExportItemPermissions && this.currentWeb.__n3bb7b983834f2523ff7a01f9())
                        {
                            // The permission text is computed once per item and read through
                            // permTask.Result before each kh call. Result blocks until the task
                            // ends, and an exception inside the task surfaces there as an
                            // AggregateException, caught by the surrounding handler.
                            permTask = System.Threading.Tasks.Task<String>.Factory.StartNew(() => this.FFJ9wf_C());
                        }
                        // Every version type other than LatestVersion walks the older versions
                        // first. The current version follows after the loop.
                        if (this.fz.FileOptions.VersionType != Model.FileOptions.ExportVersionType.LatestVersion)
                        {
                            // gt is refreshed from ParseExportDate only when hz has text.
                            // Otherwise it keeps the time an earlier call's final block stored.
                            if (!String.IsNullOrEmpty(this.hz))
                            {
                                this.gt = ParseExportDate();
                            }

                            // The using block disposes the version collection when the loop ends,
                            // including on break and on return.
                            using (VersionCollection t_versionCollection = t_ItemSPListX.GetVersions())
                            {
                                foreach (ItemVersion t_versionItemSPListX in (CollectionBase)t_versionCollection)
                                {
                                    try
                                    {
                                        exportedFileName = p_fileName;
                                        // The version folder name is checked with CanBeFileName
                                        // even when VersionFolderOption is off and the name is
                                        // never used as a folder.
                                        versionFolderName = wJ3qdZ(t_ItemSPListX, t_versionItemSPListX.GetObjectId().ToString());
                                        if (PathValidator.CanBeFileName(versionFolderName))
                                        {
                                            // A false azy stops the whole version loop, not just
                                            // this version. The current-version block below checks
                                            // azy again.
                                            if (!this.azy)
                                            {
                                                break;
                                            }
                                            t_CreatedTimeVersion = t_versionItemSPListX.zer9I().GetTimeCreated();
                                            t_ModifiedTimeVersion = t_versionItemSPListX.zer9I().GetTimeModified();
                                            this.ResultNumber = 0;
                                            this.ResultRemarks = "";
                                            this.eo = "";
                                            this.eb = "";
                                            this.ec = "";
                                            this.eh = b.ar.Ѕ();
                                            this.ei = b.ar.Ѕ();
                                            this.ef = DateTime.Now;
                                            // gu marks that the per-version finally should log a
                                            // row. It becomes true only when the version passes
                                            // the filter or when its folder name is rejected.
                                            this.gu = false;
                                            String versionExportPath = "";
                                            // The four listed types go through lc with -1, the
                                            // version id and its created time. Any other type, or
                                            // a false result from lc, skips the version without a
                                            // log row because gu stays false.
                                            if ((this.fz.FileOptions.VersionType == Model.FileOptions.ExportVersionType.AllMinorVersions
                                                || this.fz.FileOptions.VersionType == Model.FileOptions.ExportVersionType.SpecificVersions
                                                || this.fz.FileOptions.VersionType == Model.FileOptions.ExportVersionType.SpecificDateVersions
                                                    || this.fz.FileOptions.VersionType == Model.FileOptions.ExportVersionType.MajorVersions)
                                                        && lc(-1, t_versionItemSPListX.GetObjectId(), t_versionItemSPListX.GetCreated()))
                                            {
                                                if (this.fz.FileOptions.VersionFolderOption)
                                                {
                                                    // With VersionFolderOption each version goes into
                                                    // its own subfolder named by wJ3qdZ. Otherwise every
                                                    // version targets the item folder, so without
                                                    // VersionFileOption or masking each version uses the
                                                    // same p_fileName path.
                                                    versionExportPath = Path.Combine(p_itemExportPath, versionFolderName);
                                                }
                                                else
                                                {
                                                    versionExportPath = p_itemExportPath;
                                                }
                                                this.ei = t_versionItemSPListX.GetObjectId().ToString();
                                                // fd and totalSize count the version as soon as it
                                                // is chosen, before any file is written or checked.
                                                this.gr = ToKilobyteCount(t_versionItemSPListX.GetObjectSize());
                                                this.eh = this.gr.ToString();
                                                fd++;
                                                this.totalSize = this.totalSize + this.gr;
                                                this.gu = true;
                                                isRevert = false;

                                                string versionFilePath = Path.Combine(versionExportPath, exportedFileName);
                                                if (this.fz.FileOptions.ExportPhysicalFile)
                                                {
                                                    // The version subfolder is created only when
                                                    // VersionFolderOption is on and a.u.pg is false for
                                                    // it.
                                                    if (this.fz.FileOptions.VersionFolderOption && !a.u.pg(versionExportPath))
                                                    {
                                                        a.u.lDpGfZ(versionExportPath);
                                                    }
                                                    // VersionFileOption applies only when
                                                    // VersionFolderOption is off. The name becomes jz's
                                                    // text for this item and version plus the extension
                                                    // taken from the item URL.
                                                    if (!this.fz.FileOptions.VersionFolderOption && this.fz.FileOptions.VersionFileOption)
                                                    {
                                                        String fileNameWithListColumnOptions = string.Empty;
                                                        String fileExtension;
                                                        fileExtension = Path.GetExtension(t_ItemSPListX.GetFullUrl());
                                                        fileNameWithListColumnOptions = jz(t_ItemSPListX, t_versionItemSPListX);
                                                        exportedFileName = fileNameWithListColumnOptions + fileExtension;
                                                        versionFilePath = Path.Combine(versionExportPath, exportedFileName);
                                                    }
                                                    // Masking runs only when a.t.pb is true for the
                                                    // current path and FileMaskingOption is on. cep2nZ
                                                    // then supplies the new base name, and the extension
                                                    // again comes from the item URL.
                                                    if (a.t.pb(versionFilePath) && this.fz.FileOptions.FileMaskingOption)
                                                    {
                                                        String maskedFileName = "";
                                                        String maskedExtension = Path.GetExtension(t_ItemSPListX.GetFullUrl());
                                                        maskedFileName = cep2nZ(t_ItemSPListX, t_versionItemSPListX, versionFilePath);
                                                        exportedFileName = maskedFileName + maskedExtension;
                                                        versionFilePath = Path.Combine(versionExportPath, exportedFileName);
                                                    }
                                                    // kc writes the version when a.t.pb is false for the
                                                    // final path or overwriting is allowed. Otherwise
                                                    // the version is counted in fh with ResultNumber 2.
                                                    // kc's return value is not kept here, unlike in jw.
                                                    if (!a.t.pb(versionFilePath) || this.fz.FileOptions.FileOverWriteOption == true)
                                                    {
                                                        kc(versionFilePath, t_versionItemSPListX, t_CreatedTimeVersion, t_ModifiedTimeVersion);
                                                    }
                                                    else
                                                    {
                                                        fh++;
                                                        this.ResultNumber = 2;
                                                        this.ec = b.ar.afm();
                                                    }
                                                }
                                                // A version's metadata row is written even when no
                                                // physical file is exported, and versionFilePath is
                                                // still passed as its path. The last kh argument is
                                                // false here and true for the current version.
                                                if (this.fz.Metadata.CreateMetadataFile)
                                                {
                                                    if (permTask != null)
                                                    {
                                                        this.gv = permTask.Result;
                                                    }
                                                    this.kh(t_versionItemSPListX.zer9I().GetList(), t_versionItemSPListX.zer9I().GetListItemProperties(), t_versionItemSPListX.GetItemProperties(), t_ItemSPListX.GetFullUrl(), versionFilePath, p_uniqueId, false);
                                                }
                                            }
                                        }
                                        else
                                        {
                                            // A rejected folder name ends the whole method with
                                            // -7. The return still passes through the per-version
                                            // finally, the item dispose and the outer finally.
                                            // Because gu is true, both the version row and the
                                            // item row are logged, and the current version is not
                                            // processed. If nothing was taken before, isRevert is
                                            // still true, so with azy the outer finally replaces
                                            // ec with b.ar.afk().
                                            this.gu = true;
                                            this.ResultNumber = -7;
                                            this.ResultRemarks = b.ar.afr();
                                            this.ec = b.ar.afn();
                                            Log.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.afs(), b.ar.afr());
                                            return;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // An exception in one version is logged and the loop moves
                                        // on to the next version. The finally still logs a row if
                                        // gu was set before the failure.
                                        Log.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.afs(), ex.Message);
                                    }
                                    finally
                                    {
                                        if (this.gu)
                                        {
                                            this.it();
                                            // The version row's path is the item URL with ei, the
                                            // version id set above, placed between b.ar.vp() and
                                            // b.ar.afd().
                                            this.kl(string.Concat(t_ItemSPListX.GetFullUrl(), b.ar.vp(), this.ei, b.ar.afd()), this.dz, 1d, 1d, 0d, 0d);
                                        }
                                    }

                                }
                            }
                        }
                        // The fields are reset again so values left by the last version do not
                        // carry into the current version's row.
                        this.ResultNumber = 0;
                        this.ResultRemarks = "";
                        this.eb = "";
                        this.eo = "";
                        this.ec = "";
                        this.eh = b.ar.Ѕ();
                        this.ei = b.ar.Ѕ();
                        this.ef = DateTime.Now;
                        this.gu = false;
                        // ei now holds the property stored under b.ar.acg(), and the cast throws
                        // if that value is not a string. gr comes from the property under
                        // b.ar.acu(). A null value there gives 0 through Convert.ToInt64, so gr is
                        // 0.
                        this.ei = (string)t_ItemSPListX.GetItemProperties()[b.ar.acg()];
                        this.gr = ToKilobyteCount(Convert.ToInt64(t_ItemSPListX.GetItemProperties()[b.ar.acu()]));
                        exportedFileName = t_ItemSPListX.BYp5WZ();
                        double versionNumber = 0;
                        // Text that does not parse after b.ar.acj() is removed leaves
                        // versionNumber at 0.
                        double.TryParse(this.ei.Replace(b.ar.acj(), ""), out versionNumber);
                        this.eh = this.gr.ToString();
                        // LatestVersion and AllMinorVersions always take the current version. The
                        // three filtered types take it only when lc accepts the item's version and
                        // modified time, because the && binds only to the parenthesised group.
                        if (this.fz.FileOptions.VersionType == Model.FileOptions.ExportVersionType.LatestVersion
                            || this.fz.FileOptions.VersionType == Model.FileOptions.ExportVersionType.AllMinorVersions
                            || (this.fz.FileOptions.VersionType == Model.FileOptions.ExportVersionType.SpecificVersions
                                        || this.fz.FileOptions.VersionType == Model.FileOptions.ExportVersionType.SpecificDateVersions
                                            || this.fz.FileOptions.VersionType == Model.FileOptions.ExportVersionType.MajorVersions)
                                                && lc(-1, t_ItemSPListX.GetObjectVersion(), t_ItemSPListX.GetTimeModified()))
                        {
                            try
                            {
                                // When azy is false, the current version is skipped here with gu
                                // left false. If isRevert is still true, the outer finally then
                                // takes its else branch rather than counting a skip.
                                if (this.azy)
                                {
                                    // Unlike a version, the current version adds gr to ey as well
                                    // as to totalSize.
                                    this.totalSize += this.gr;
                                    this.ey += this.gr;
                                    this.gu = true;
                                    isRevert = false;
                                    //Metadata

                                    if (this.fz.Metadata.CreateMetadataFile)
                                    {
                                        versionFolderName = wJ3qdZ(t_ItemSPListX, t_ItemSPListX.GetObjectVersion().ToString());
                                        String latestFilePath;
                                        String latestExportFolder = string.Empty;
                                        // The folder name here comes from GetObjectVersion(),
                                        // while the jw branch below builds it from ei with
                                        // b.ar.acj() removed.
                                        if (this.fz.FileOptions.CreateLatestVersionFolder && !this.fz.FileOptions.VersionFileOption)
                                        {
                                            latestExportFolder = Path.Combine(p_itemExportPath, versionFolderName);
                                        }
                                        else
                                        {
                                            latestExportFolder = p_itemExportPath;
                                        }
                                        latestFilePath = Path.Combine(latestExportFolder, exportedFileName);
                                        if (!this.fz.FileOptions.VersionFolderOption && this.fz.FileOptions.VersionFileOption)
                                        {
                                            //File name from filter
                                            String fileNameWithListColumnOptions = string.Empty;
                                            String fileExtension;
                                            fileExtension = Path.GetExtension(t_ItemSPListX.GetFullUrl());
                                            fileNameWithListColumnOptions = jz(t_ItemSPListX, null);
                                            exportedFileName = fileNameWithListColumnOptions + fileExtension;
                                            latestFilePath = Path.Combine(latestExportFolder, exportedFileName);
                                        }
                                        if (permTask != null)
                                        {
                                            this.gv = permTask.Result;
                                        }

                                        if (this.fz.FileOptions.ExportPhysicalFile && a.t.pb(latestFilePath) && this.fz.FileOptions.FileMaskingOption)
                                        {
                                            String maskedFileName = "";
                                            String maskedExtension = Path.GetExtension(t_ItemSPListX.GetFullUrl());
                                            maskedFileName = cep2nZ(t_ItemSPListX, null, latestFilePath);
                                            exportedFileName = maskedFileName + maskedExtension;
                                            latestFilePath = Path.Combine(latestExportFolder, exportedFileName);
                                        }
                                        this.kh(t_ItemSPListX.GetList(), t_ItemSPListX.GetListItemProperties(), t_ItemSPListX.GetItemProperties(), t_ItemSPListX.GetFullUrl(), latestFilePath, p_uniqueId, true);
                                        // kj runs only when kh leaves ResultNumber at 1.
                                        if (this.ResultNumber == 1)
                                            this.kj(t_ItemSPListX.GetFullUrl(), this.ef, this.df);
                                        // ew rises after kh for each current version that has a
                                        // metadata file, whatever ResultNumber kh left.
                                        this.ew += 1;
                                    }
                                    if (this.fz.FileOptions.CreateLatestVersionFolder && !this.fz.FileOptions.VersionFileOption)
                                    {
                                        String latestVersionFolder = p_itemExportPath;
                                        String latestVersionLabel = this.ei.Replace(b.ar.acj(), "");
                                        versionFolderName = wJ3qdZ(t_ItemSPListX, latestVersionLabel);
                                        this.fd += 1;
                                        this.totalSize = this.totalSize + this.gr;
                                        // If the label fails CanBeFileName, jw is not called and
                                        // no file is written for the current version, though fd
                                        // and totalSize have already been raised.
                                        if (PathValidator.CanBeFileName(versionFolderName))
                                        {
                                            latestVersionFolder = Path.Combine(p_itemExportPath, versionFolderName);
                                            jw(t_ItemSPListX, latestVersionFolder, exportedFileName, p_itemObject);
                                        }
                                    }
                                    else
                                    {
                                        // jw receives exportedFileName, which the metadata step
                                        // above may already have replaced. jw then applies the
                                        // naming and masking rules again itself.
                                        jw(t_ItemSPListX, p_itemExportPath, exportedFileName, p_itemObject);
                                    }

                                }
                            }
                            catch (Exception ex)
                            {
                                Log.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.aft(), ex.Message);
                            }

                        }
                    }
                    else
                    {
                        // ln returned false, so the item is counted in fh and logged. With ib set,
                        // the row gets -4 and ib as its remarks. Otherwise ec gets b.ar.wi() only
                        // if ln left it empty. If ec was already set and ib is empty, isRevert
                        // stays true, and with azy the outer finally raises fh a second time and
                        // replaces ec.
                        this.gu = true;
                        this.fh++;
                        if (!string.IsNullOrEmpty(this.ib))
                        {
                            isRevert = false;
                            this.ResultNumber = -4;
                            this.ec = b.ar.afg();
                            this.ResultRemarks = this.ib;
                        }
                        else
                        {
                            if (string.IsNullOrEmpty(this.ec))
                            {
                                isRevert = false;
                                this.ec = b.ar.wi();
                            }
                        }

                    }
                }
                catch (Exception ex)
                {
                    // An exception from the cast, ln or the setup marks the row -7 with the
                    // message. gu is not set here, so the outer finally logs the row only if an
                    // earlier step or the isRevert test sets gu.
                    this.ResultNumber = -7;
                    this.ResultRemarks = ex.Message;
                    this.ec = b.ar.afn();
                    Log.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.afu(), ex.Message);
                }
                finally
                {
                    // The item is disposed here, before the outer finally logs. That log call
                    // works from LoggedObjectPath and dz, the strings copied before disposal.
                    if (t_ItemSPListX != null)
                    {
                        t_ItemSPListX.Dispose();
                        t_ItemSPListX = null;
                        p_itemObject = null;
                    }
                }

            }
            catch (Exception ex)
            {
                this.ResultNumber = -7;
                this.ResultRemarks = ex.Message;
                this.ec = b.ar.afn();
                Log.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.afv(), ex.Message);
            }
            finally
            {
                // azs grows by p_itemProgress on every call, whether the item was exported,
                // skipped or failed.
                this.azs += p_itemProgress;
                // isRevert still true means no version or current file was taken. With azy the
                // item is counted as skipped with b.ar.afk(). Otherwise
                // ExportSession.__n7de03e01a18803236d03966f() is called.
                if (isRevert && this.azy)
                {
                    this.gu = true;
                    this.fh += 1;
                    this.ec = b.ar.afk();
                }
                else
                {
                    ExportSession.__n7de03e01a18803236d03966f();
                }
                if (this.gu)
                {
                    this.it();
                    this.kl(this.LoggedObjectPath, this.dz, 1d, 1d, 0d, 0d);
                }
                // Lrplb and the gt timestamp run after every item. The next call keeps this gt
                // unless hz makes it parse a date again.
                Lrplb();
                this.gt = DateTime.Now;
            }
            // permTask is disposed only when it finished normally, so a task that is still running
            // or has faulted is not disposed here. The return taken for a rejected version folder
            // name skips this step.
            if (permTask != null)
            {
                if (permTask.Status == TaskStatus.RanToCompletion)
                {
                    permTask.Dispose();
                    permTask = null;
                }
            }
        }

       /// <summary>
       /// Writes an item's current file into p_folderPath and returns kc's result. With
       /// ExportPhysicalFile off it writes nothing and returns true. The folder is created when
       /// a.u.pg is false for it. The name may then be replaced by jz's text, and after that by
       /// cep2nZ's masked name. A path that a.t.pb reports as taken, with overwriting off, gives
       /// false, raises fh and sets ResultNumber 2.
       /// </summary>
       private Boolean jw(ExportItem p_listItem, String p_folderPath, String fileName, Object p_itemObject)
       {
           bool result = false;
           try
           {
               if (fz.FileOptions.ExportPhysicalFile)
               {
                   // The created and modified times come from the item itself, not from a version,
                   // and are handed to kc with the file.
                   DateTime t_CreatedTimeVersion = p_listItem.GetTimeCreated();
                   DateTime t_ModifiedTimeVersion = p_listItem.GetTimeModified();

                   if (!a.u.pg(p_folderPath))
                       a.u.lDpGfZ(p_folderPath);
                   
                   String filePath = Path.Combine(p_folderPath, fileName);
                   // The same VersionFileOption rule as in jv: jz is called with a null version,
                   // and the extension comes from the item URL.
                   if (!this.fz.FileOptions.VersionFolderOption && this.fz.FileOptions.VersionFileOption)
                    {
                        //File name from filter
                        String fileNameWithListColumnOptions = string.Empty;
                        String fileExtension;
                        fileExtension = Path.GetExtension(p_listItem.GetFullUrl());
                        fileNameWithListColumnOptions = jz(p_listItem, null);
                        fileName = fileNameWithListColumnOptions + fileExtension;
                        filePath = Path.Combine(p_folderPath, fileName);
                    }
                   if (a.t.pb(filePath) && this.fz.FileOptions.FileMaskingOption)
                   {
                       String maskedFileName = "";
                       String maskedExtension = Path.GetExtension(p_listItem.GetFullUrl());
                       maskedFileName = cep2nZ(p_listItem, null, filePath);
                       fileName = maskedFileName + maskedExtension;
                       filePath = Path.Combine(p_folderPath, fileName);
                   }

                   if (!a.t.pb(filePath) || fz.FileOptions.FileOverWriteOption == true)
                   {
                       result = kc(filePath, p_itemObject, t_CreatedTimeVersion, t_ModifiedTimeVersion);
                   }
                   else
                   {
                       fh += 1;
                       ResultNumber = 2;
                       this.ec = b.ar.afm();
                   }
               }
               else
               {
                   result = true;
               }
           }
           catch (Exception ex)
           {
               // Any exception gives false, -7 and the message, the same marking jv uses for
               // item-level failures.
               result = false;
               ResultNumber = -7;
               ResultRemarks = ex.Message;
               ec = b.ar.afn();
               Log.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.afo(), ex.Message);
           }
           return result;
       }

        #endregion
    
    }
}
