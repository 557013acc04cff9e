/*
 * Exports SharePoint content one object at a time: one method handles a document and its version
 * history, another a list item with its version metadata and attachments, and a third packages one
 * item's attachments. All three work through shared instance fields: each resets the per-item
 * status fields, fills them while it works, then calls rb followed by AddOrUpdateItemRow to log a
 * result row. Files go through a writer: OpenOrCreate, then PrepareExport or
 * PrepareAttachmentExport, then WriteStream or WriteAttachmentStream, then ZipExportedFiles when a
 * package folder is used, and Dispose last. Permission text is fetched on a background task whose
 * Result is read just before metadata rows are written by pl. Every call advances the progress
 * value bqp, even on failure.
 */
using System;
using System.Linq;
using System.IO;
using System.Net.Mail;
using System.Resources;
using System.Windows.Forms;
using System.Threading.Tasks;
using System.Web;
using System.Security;
using System.Security.Principal;
using System.DirectoryServices;
using System.DirectoryServices.AccountManagement;



using Pelvera.SPListX;
using Pelvera.SPListX.Exporting;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX.Exporting.Model.FileOptions;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

using System.Web.Services.Protocols;
using System.Security.Cryptography.X509Certificates;
using Microsoft.SharePoint.Client;


using System.Data.Sql;
using System.Data.SqlClient;
using System.Runtime.InteropServices;

namespace Pelvera.SPListX.Exporting
{
    public partial class ListExporter: u, __na963f81adc3205f5338c655e.C0mct, IMetadataTracker
    
    {

            /// <summary>
            /// Exports one document, and its versions when the version option asks for them, into
            /// folderPath. The per-item status fields set here are read by rb and AddOrUpdateItemRow when the
            /// result row is logged. Failures are caught and recorded in those fields rather than
            /// thrown to the caller.
            /// </summary>
            internal void oz(string folderPath, string fileName, double progressStep, object remoteObject, System.Guid jobId, string parentPath)
            {
                // isSkipped starts true and is cleared only when a version or the current copy is
                // accepted, or when a filtered item gets a recorded reason. The outer finally
                // reads it together with bqj to choose between logging a skip reason and pushing
                // jf through the persistence chain.
                bool isWritten = false;
                bool isSkipped = true;
                // permissionTask is created only for documents that pass the filter with
                // permission export on. Its Result is read just before each pl call, so the
                // permission lookup runs while file content is being written.
                System.Threading.Tasks.Task<string> permissionTask = null;
                // writer stays null when ExportPhysicalFile is off. Every use of it below sits
                // under the same ExportPhysicalFile check, and the finally disposes it only when
                // it was set.
                ac writer = null;

                // The incoming folder is kept so that per-version and current-copy subfolders
                // built from hz are siblings rather than nested. For example, with "C:\out" and
                // version folder names "A" then "B", folderPath becomes "C:\out" + bg.acq() + "A",
                // and then "C:\out" + bg.acq() + "B".
                string originalFolderPath = folderPath;


                try
                {

                    DateTime createdDate;
                    DateTime modifiedDate;
                    string packagePath;
                    string versionKey;
                    string folderName;
                    RemoteSiteModel.DocumentRecord file = null;

                    // These defaults are replaced by the version's or the document's own
                    // timestamps before each WriteStream call that uses them.
                    createdDate = DateTime.Now;
                    modifiedDate = DateTime.Now;
                    packagePath = string.Empty;

                    // ld is cleared before the cast below. A failing cast therefore leaves the
                    // logged row with an empty ld rather than the previous document's value.
                    ld = string.Empty;
                    ox();

                    try
                    {

                        try
                        {

                            // If remoteObject is not a DocumentRecord, the cast throws into the
                            // inner catch, which records -7. file then stays null, so the finally
                            // skips Dispose.
                            file = (RemoteSiteModel.DocumentRecord)remoteObject;   

                            // Both counters rise before filtering, so every document handed in is
                            // counted, including filtered documents and documents that fail later.
                            handledItemCount++;  
                            lq++;  
                              
                            kr = bg.ayk();
                            // ks depends on whether file content is written (bg.ayl()) or only
                            // metadata (bg.ayc()).
                            ks = hw.FileOptions.ExportPhysicalFile ? bg.ayl() : bg.ayc();
                            // LoggedObjectPath, kt and ku are what the final AddOrUpdateItemRow
                            // logs. They are set before any step that can throw, so even failure
                            // rows name the right document. ku is built from folderPath before any
                            // subfolder is appended below.
                            LoggedObjectPath = file.GetFullUrl();
                            kt = file.__nd8854e557838932bfe799d76().GetFullUrl();
                            ku = System.IO.Path.Combine(folderPath, fileName);
                            
                            // The status fields are reset here because they are instance fields
                            // shared with the previous item; without the reset, a row could carry
                            // an earlier document's codes or remarks.
                            lf = file.BYp5WZ();
                            OOkLy = 0;
                            ResultNumber = 0;
                            ResultRemarks = "";
                            lj = "";
                            kw = "";
                            kx = "";
                            lc = bg.aek();
                            ld = bg.aek();
                            la = System.DateTime.Now;
                            kv = "";
                            // lt starts as the document's full size in kilobytes. The history loop
                            // and the current-copy branch overwrite it with the size of the object
                            // actually written.
                            lt = ToKilobyteCount(file.GetObjectSize());
                            
                            versionKey = "";

                            
                            // When ShouldExportItem returns false, the item is filtered out. It then goes to the
                            // else branch below, which counts it in mc and records why.
                            if (ShouldExportItem(file, folderPath, fileName, 1.0))
                            {


                                // Placement of the target folder: when a folder-structure option
                                // is on, Yre5a handles it using parentPath and jobId. Otherwise a
                                // non-blank hz appends a subfolder whose name qEIljZ derives from
                                // the list item properties.
                                if (hw.FileOptions.ExportPhysicalFile)
                                {
                                    
                                    if (hw.FolderOptions.ImportTopLevelOnly || hw.FolderOptions.ImportWithFolderStructure)  
                                        Yre5a(file, folderPath, parentPath, jobId);
                                    else if (!string.IsNullOrEmpty(hz.Trim()))
                                    {
                                        folderName = qEIljZ(file.GetListItemProperties(), hz.Trim());
                                        folderPath += bg.acq() + folderName;
                                        if (!a.l.dt(folderPath))
                                            a.l.lDpGfZ(folderPath);
                                    }

                                    OOkLy = 0;
                                    lf = file.BYp5WZ();

                                    // Writer choice, in order: document-set packaging needs both
                                    // packaging flags and an iy that starts with bg.apd()
                                    // (case-insensitive); then per-file version packaging;
                                    // otherwise a plain FileExportWriter. Only the two packaging
                                    // cases set packagePath, and a non-empty packagePath later
                                    // redirects every WriteStream to that folder and triggers
                                    // ZipExportedFiles.
                                    if (hw.CompressionSettings.EnablePackaging && hw.CompressionSettings.EnableDocumentSetPackaging && iy.StartsWith(bg.apd(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        writer = new ad(this);

                                        // For document sets, the package target iz is formatted
                                        // from bg.aym() with folderPath and gp, not with this
                                        // document's fileName.
                                        iz = string.Format(bg.aym(), folderPath, gp);

                                        writer.OpenOrCreate(iz);

                                        packagePath = folderPath + bg.axw();
                                    }
                                    else if (hw.CompressionSettings.EnablePackaging && hw.CompressionSettings.EnableFileVersionPackaging)
                                    {
                                        writer = new ad(this);

                                        // Per-document package: fileName + bg.adk() inside
                                        // folderPath. The bytes themselves are staged in
                                        // folderPath + bg.axw() until zipping.
                                        writer.OpenOrCreate(System.IO.Path.Combine(folderPath, fileName + bg.adk()));

                                        packagePath = folderPath + bg.axw();
                                    }
                                    else
                                    {
                                        writer = new FileExportWriter(this);

                                        writer.OpenOrCreate(System.IO.Path.Combine(folderPath, fileName));
                                    }
                                }

                                // Documents whose URL ends with bg.ayn() get no permission lookup.
                                // StartNew runs ekRSi4z on a thread-pool thread. Any exception
                                // from it surfaces only when Result is read, wrapped in an
                                // AggregateException, and is then caught by the surrounding catch.
                                if (hw.PermissionOptions.ExportPermission && hw.PermissionOptions.ExportItemPermissions && currentWeb.__n3bb7b983834f2523ff7a01f9() && !file.GetFullUrl().EndsWith(bg.ayn()))
                                {
                                    permissionTask = System.Threading.Tasks.Task<string>.Factory.StartNew(() =>
                                                                {
                                                                    return ekRSi4z();
                                                                });
                                }
                                

                                // With one metadata file per document, a MetadataFileWriter still
                                // open from earlier work is closed and released before this
                                // document's metadata rows are written.
                                if (hw.Metadata.CreateMetadataForEachFile && MetadataFileWriter != null)
                                {
                                    MetadataFileWriter.Close();
                                    MetadataFileWriter = null;
                                }

                                // LatestVersion skips the history loop entirely; only the
                                // current-copy branch below runs. je is re-parsed from hj before
                                // each document's history loop.
                                if (hw.FileOptions.VersionType != ExportVersionType.LatestVersion)
                                {
                                    if (!string.IsNullOrEmpty(hj))
                                        je = ParseExportDate();

                                    // The using block disposes the version collection when the
                                    // loop ends, including on the return from the invalid-name
                                    // branch.
                                    using (RemoteSiteModel.M6cBz versions = file.GetVersions())
                                    {
                                        foreach (RemoteSiteModel.ExportFileVersion version in versions)
                                        {

                                            try
                                            {

                                                // If CanBeFileName rejects versionKey, the else
                                                // branch records -7 and returns from oz. The finally
                                                // blocks still run, but the remaining versions, the
                                                // current copy and ZipExportedFiles are all skipped.
                                                versionKey = wJ3qdZ(file, version.GetObjectId().ToString());

                                                if (__na963f81adc3205f5338c655e.__n50b53c3f47d9ba6326c782b6.CanBeFileName(versionKey))
                                                {
                                                    // Once bqj is false, the history loop stops. The
                                                    // current-copy branch below checks bqj again before
                                                    // it writes anything.
                                                    if (!bqj)
                                                    {
                                                        break; 
                                                    }

                                                    createdDate = version.zer9I().GetTimeCreated(); 
                                                    modifiedDate = version.zer9I().GetTimeModified(); 

                                                    // This per-version reset includes jg = false. A
                                                    // version that IsVersionIncluded rejects therefore
                                                    // writes no row in this iteration's finally.
                                                    ResultNumber = 0;
                                                    ResultRemarks = "";
                                                    lj = "";
                                                    kw = "";
                                                    kx = "";
                                                    lc = bg.aek();
                                                    ld = bg.aek();
                                                    la = System.DateTime.Now;
                                                    jg = false;

                                                    // The parentheses put the IsVersionIncluded date and version filter
                                                    // over every listed type, including type 0.
                                                    if (((int)hw.FileOptions.VersionType == 0 ||
                                                            hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.SpecificVersions ||    
                                                              hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.SpecificDateVersions ||     
                                                              hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.MajorVersions) &&

                                                          IsVersionIncluded(-1, version.GetObjectId(), version.GetCreated()))
                                                    {
                                                        // ld becomes the version id, so the per-version row
                                                        // key is file URL + bg.җ() + ld + bg.aya().
                                                        ld = version.GetObjectId().ToString();
                                                        // jc is the version size in kilobytes. It feeds
                                                        // totalSize, lc and lt, while ly counts accepted
                                                        // versions.
                                                        jc = ToKilobyteCount(version.GetObjectSize());
                                                        lc = jc.ToString();

                                                        ly++;  
                                                        totalSize += jc; 
                                                        jg = true;
                                                        isSkipped = false;


                                                        lt = jc;



                                                        // versionPath defaults to folderPath + fileName.
                                                        // When no physical file is written, this default is
                                                        // what pl receives as the exported path.
                                                        string versionPath = string.Empty;
                                                        versionPath = System.IO.Path.Combine(folderPath, fileName);


                                                        if (hw.FileOptions.ExportPhysicalFile)
                                                        {
                                                            
                                                            // The subfolder is derived from the version's own
                                                            // item properties, so different versions of one
                                                            // document can land in different folders under
                                                            // originalFolderPath.
                                                            if (!string.IsNullOrEmpty(hz.Trim()))
                                                            {
                                                                string versionFolderName = qEIljZ(version.GetItemProperties(), hz.Trim());
                                                                folderPath = originalFolderPath + bg.acq() + versionFolderName;
                                                                if (!a.l.dt(folderPath))
                                                                    a.l.lDpGfZ(folderPath);
                                                            }

                                                            // PrepareExport returns the target path for this
                                                            // version according to VersionFolderOption. In
                                                            // packaged mode the bytes go to packagePath instead,
                                                            // but this returned path is still what pl records.
                                                            versionPath = writer.PrepareExport(folderPath, file, version, hw.FileOptions.VersionFolderOption);

                                                            if (string.IsNullOrEmpty(packagePath))
                                                            {
                                                                isWritten = writer.WriteStream(versionPath, version, out isWritten, createdDate, modifiedDate);
                                                            }
                                                            else
                                                            {
                                                                // The package folder is created on demand before
                                                                // each write, since nothing earlier in this method
                                                                // creates it.
                                                                if (!a.l.dt(packagePath))
                                                                   a.l.lDpGfZ(packagePath);

                                                                isWritten = writer.WriteStream(packagePath, version, out isWritten, createdDate, modifiedDate);
                                                            }

                                                            // E0Sjd grows by the document's size for every
                                                            // version reached here, whether or not the write
                                                            // succeeded. jf grows only when isWritten is true.
                                                            E0Sjd += (ulong)file.GetObjectSize();
                                                            
                                                            if (isWritten)
                                                                jf += version.GetObjectSize();
                                                        }



                                                        if (hw.Metadata.CreateMetadataFile)
                                                        {
                                                            // Result blocks until the permission task finishes.
                                                            // After the first read, later versions get the
                                                            // stored value at once.
                                                            if (permissionTask != null)
                                                                jh = permissionTask.Result;

                                                            // pl's return value is added to jf. This call passes
                                                            // false in the position where the current-copy call
                                                            // passes true, and it passes version-level
                                                            // properties for the version's item.
                                                            jf += pl(version.zer9I().GetList(), version.zer9I().GetListItemProperties(),
                                                                    version.GetItemProperties(), file.GetFullUrl(),
                                                                    versionPath, jobId, false, null);
                                                        }
                                                    }
                                                  }
                                                else
                                                { 
                                                    // jg is set before the return so that this
                                                    // iteration's finally logs the -7 row. The outer
                                                    // finally then logs the document row with the same
                                                    // status.
                                                    jg = true;
                                                    ResultNumber = -7;
                                                    ResultRemarks = bg.ayo();
                                                    kx = bg.adh();
                                                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.ayp(), bg.ayo());
                                                    return;
                                                }
                                            }
                                            catch (System.Exception ex)
                                            {
                                                // Exceptions from a single version are only logged,
                                                // so the loop moves on to the next version. The
                                                // status fields keep whatever was set before the
                                                // failure, and the finally still writes a row if jg
                                                // is true.
                                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.ayp(), ex.Message);
                                            }
                                            finally
                                            {
                                                // Each accepted version gets its own row, written
                                                // before the next iteration resets the fields.
                                                if (jg)
                                                {
                                                    rb();
                                                    AddOrUpdateItemRow(file.GetFullUrl() + bg.җ() + ld + bg.aya(), ku, 1, 1, 0, 0);
                                                }

                                            }
                                        }
                                    }
                                }
                                



                                // Reset before the current copy, so the codes from the last
                                // version do not leak into the current-copy row.
                                ResultNumber = 0;
                                ResultRemarks = "";
                                kw = "";
                                lj = "";
                                kx = "";
                                lc = bg.aek();
                                ld = bg.aek();
                                la = System.DateTime.Now;
                                jg = false;

                                // The cast to string throws if the property holds another type.
                                // Convert.ToInt64 turns a null size into 0, giving a size of zero
                                // kilobytes.
                                ld = (string)file.GetItemProperties()[bg.б()];
                                jc = ToKilobyteCount(System.Convert.ToInt64(file.GetItemProperties()[bg.Щ()]));
                                double versionNumber = 0;

                                // TryParse leaves versionNumber at 0 when the text, once bg.aki()
                                // is removed, is not numeric.
                                double.TryParse(ld.Replace(bg.aki(), ""), out versionNumber);

                                lc = jc.ToString();

                                // latestHandled records whether IsVersionIncluded accepted the
                                // current copy. When it stays false, the fallback below may record
                                // a skip reason.
                                bool latestHandled = false;

                                // Unlike the history loop, LatestVersion is also accepted here, so
                                // the current copy is exported in every listed mode that passes
                                // IsVersionIncluded.
                                if (hw.FileOptions.VersionType == ExportVersionType.LatestVersion ||
                                    (int)hw.FileOptions.VersionType == 0 || 
                                    hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.SpecificVersions ||     
                                    hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.SpecificDateVersions ||     
                                    hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.MajorVersions)
                                {

                                    if (IsVersionIncluded(-1, file.GetObjectVersion(), file.GetTimeModified()))
                                    {
                                        latestHandled = true;

                                        try
                                        {

                                            // When bqj is false, nothing is written, but
                                            // latestHandled is already true, so the skip fallback
                                            // below does not apply to this document.
                                            if (bqj)
                                            {
                                                totalSize += jc;
                                                lt = jc;
                                                jg = true;
                                                isSkipped = false;

                                                createdDate = file.GetTimeCreated();
                                                modifiedDate = file.GetTimeModified();

                                                string latestPath = string.Empty;
                                                // latestPath defaults to folderPath + RpBinZ().
                                                // useLatestFolder is true only when
                                                // VersionFileOption is off and
                                                // CreateLatestVersionFolder is on.
                                                latestPath = System.IO.Path.Combine(folderPath, file.RpBinZ());
                                                bool useLatestFolder = !hw.FileOptions.VersionFileOption && hw.FileOptions.CreateLatestVersionFolder;


                                                if (hw.FileOptions.ExportPhysicalFile)
                                                {

                                                    if (!string.IsNullOrEmpty(hz.Trim()))
                                                    {
                                                        string latestFolderName = qEIljZ(file.GetListItemProperties(), hz.Trim());
                                                        folderPath = originalFolderPath + bg.acq() + latestFolderName;
                                                        if (!a.l.dt(folderPath))
                                                            a.l.lDpGfZ(folderPath);
                                                    }

                                                    // Passing null as the version makes PrepareExport
                                                    // work on the current copy. WriteStream then
                                                    // receives remoteObject, the same object as file.
                                                    latestPath = writer.PrepareExport(folderPath, file, null, useLatestFolder);               
                                                

                                                    if (string.IsNullOrEmpty(packagePath))
                                                    {
                                                        isWritten = writer.WriteStream(latestPath, remoteObject, out isWritten, createdDate, modifiedDate);
                                                    }
                                                    else
                                                    {
                                                        if (!a.l.dt(packagePath))
                                                            a.l.lDpGfZ(packagePath);

                                                        isWritten = writer.WriteStream(packagePath, remoteObject, out isWritten, createdDate, modifiedDate);
                                                    }


                                                    // As in the history loop, E0Sjd counts the
                                                    // document's size whether or not the write
                                                    // succeeded, and jf counts it only on success.
                                                    E0Sjd += (ulong)file.GetObjectSize();

                                                    if (isWritten)
                                                        jf += file.GetObjectSize();
                                                }


                                                if (hw.Metadata.CreateMetadataFile)
                                                {
                                                    if (permissionTask != null)
                                                        jh = permissionTask.Result;

                                                jf+= pl(file.GetList(), file.GetListItemProperties(),
                                                            file.GetItemProperties(), file.GetFullUrl(), latestPath, jobId, true, null);

                                                      // With per-document metadata files, the writer is
                                                      // closed right after this document's current-copy
                                                      // metadata, so the next document starts without it.
                                                      if (hw.Metadata.CreateMetadataForEachFile && MetadataFileWriter != null)
                                                      {
                                                        MetadataFileWriter.Close();
                                                        MetadataFileWriter = null;
                                                      }
                                                }
                                                

                                                // UpsertFileRow runs only when the status code is 1 at this
                                                // point, which depends on what the writers set.
                                                if (ResultNumber == 1)
                                                {
                                                    // Unlike ExportItemAndAttachments, which upserts
                                                    // unconditionally, UpsertFileRow here depends on
                                                    // ResultNumber being 1 after the writes and pl.
                                                    UpsertFileRow(file.GetFullUrl(), la, kb, file.GetObjectVersion().ToString());
                                                }



                                                // lr and XTG6kZ rise once per document whose current
                                                // copy reached this point, not once per version.
                                                lr++;
                                                XTG6kZ++;

                                            }
                                        }
                                        catch (System.Exception ex)
                                        {
                                            // A failure here is only logged. jg and isSkipped keep
                                            // the values set before the failure, so the outer
                                            // finally still logs the document.
                                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.ayq(), ex.Message);
                                        }
                                        
                                    }
                                }
                                
                                // Fallback for a current copy that IsVersionIncluded rejected:
                                // only when no reason was recorded yet and hg contains bg.anz(),
                                // the document is counted in mc and given bg.ape().
                                if (!latestHandled && string.IsNullOrEmpty(kx) && hg.Contains(bg.anz()) )
                                {
                                    jg = true;
                                    mc += 1;
                                    isSkipped = false;
                                    kx = bg.ape();
                                }
                            }
                            else
                            {
                                // isSkipped is cleared in both sub-branches so that the outer
                                // finally keeps this reason instead of replacing it with bg.ayi().
                                // A reason already set by ShouldExportItem is kept.
                                jg = true;
                                mc += 1;
                                if (!string.IsNullOrEmpty(hl))
                                {
                                    isSkipped = false;
                                    ResultNumber = -4;
                                    kx = bg.ayf();
                                    ResultRemarks = hl;
                                }
                                else if (string.IsNullOrEmpty(kx))
                                {
                                    isSkipped = false;
                                    kx = bg.ape();
                                }
                            }


                            // Zipping happens once, after every version and the current copy are
                            // written into the package folder. An exception that jumps to the
                            // catch, or the invalid-name return, skips it.
                            if (!string.IsNullOrEmpty(packagePath))
                            {
                                writer.ZipExportedFiles(packagePath);
                            }
                        }
                        catch (System.Exception ex)
                        {
                            // Any uncaught failure in this document's export ends with
                            // ResultNumber -7, the exception message as remarks, and kx from
                            // bg.adh().
                            isWritten = false;
                            ResultNumber = -7;
                            ResultRemarks = ex.Message;
                            kx = bg.adh();
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.ayr(), ex.Message);
                        }
                    }
                    finally
                    {
                        // Setting remoteObject to null affects only this method's parameter, not
                        // the caller's reference.
                        if (file != null)
                        {
                            file.Dispose();
                            file = null;
                            remoteObject = null;
                        }

                        // The writer is disposed only after ZipExportedFiles has run on the normal
                        // path.
                        if (writer != null)
                        {
                            writer.Dispose();
                        }


                    }
                }
                catch (System.Exception ex)
                {
                    // This outer catch also receives exceptions thrown by the Dispose calls in the
                    // inner finally.
                    isWritten = false;
                    ResultNumber = -7;
                    ResultRemarks = ex.Message;
                    kx = bg.adh();
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.ays(), ex.Message);
                }
                finally
                {

                        // Progress advances for every document, whether it was exported, filtered
                        // or failed.
                        bqp += progressStep;

                        // A document with nothing accepted is logged as skipped with bg.ayi() only
                        // while bqj is true. Otherwise the accumulated jf is pushed through the
                        // persistence chain and saved with Persist.
                        if (isSkipped && bqj)
                        {
                            jg = true;
                            mc += 1;
                            kx = bg.ayi();
                        }
                        else
                        {
                    
                            __na4e095aa78f13ad9dfa25156.__nb572e6d50f507556cf64d7e2.U8RgD(jf);
                            __na4e095aa78f13ad9dfa25156.__ne6f69c6e598b9249d3fb4eca.__n7c6805c69d6f2747d1d935f8();
                            __na4e095aa78f13ad9dfa25156.__ne6f69c6e598b9249d3fb4eca.__nf02b3a0fc59f4ae3d5e1dd83(gc, taskMode, jf, 1.0, hw.__n48427b9fcbd9ec5c6fe2d22f());
                            __na4e095aa78f13ad9dfa25156.__ne6f69c6e598b9249d3fb4eca.Persist();
                        }

                        // This document-level row uses LoggedObjectPath and ku as set at the
                        // start; the version rows were already written inside the loop.
                        if (jg)
                        { 
                            rb();
                            AddOrUpdateItemRow(LoggedObjectPath, ku, 1, 1, 0, 0);
                        }
                        Lrplb();

                        // je is overwritten with the current time. The next document's history
                        // loop re-parses it from hj when hj is set.
                        je = System.DateTime.Now;

                }

                // Task.Dispose throws for a task that has not finished, so only a completed task
                // is disposed here. A faulted or still-running task is left as it is.
                if (permissionTask != null && permissionTask.Status == System.Threading.Tasks.TaskStatus.RanToCompletion)
                {
                    permissionTask.Dispose();
                    permissionTask = null;
                }
            }




            /// <summary>
            /// Exports one list item: version metadata rows, the attachments, the item's own
            /// metadata row, and finally a result row, using the same shared status fields as oz.
            /// Exceptions are caught and stored as ResultNumber -700 rather than thrown.
            /// </summary>
            private void ExportItemAndAttachments(string folderPath, string fileName, double progressStep, object remoteObject, bool isNested, System.Guid jobId)
            {
                // jg starts true, so a failure before any branch sets it still produces a result
                // row in the finally.
                jg = true;


                bool isSkipped = true;
                RemoteSiteModel.ExportItem item = (RemoteSiteModel.ExportItem)remoteObject;
                Task<string> permissionTask = null;
                // attachmentCount is passed by ref to the attachment writers. It later extends kx
                // and is passed to the persistence chain.
                int attachmentCount = 0;

                try
                {

                    handledItemCount++;  
                    lq++;  


                    // Unlike oz, the permission lookup starts before filtering and has no URL
                    // suffix check, so it also runs for items that ShouldExportFile rejects.
                    if (hw.PermissionOptions.ExportPermission && hw.PermissionOptions.ExportItemPermissions && currentWeb.__n3bb7b983834f2523ff7a01f9())
                    {
                        permissionTask = System.Threading.Tasks.Task<string>.Factory.StartNew(() =>
                                                                {
                                                                    return bR7nw1u();
                                                                });
                    }




                    ks = bg.apk();
                    LoggedObjectPath = item.GetFullUrl();
                    kt = item.__nd8854e557838932bfe799d76().GetFullUrl();
                    lf = pj(item);

                    
                    // OOkLy is 1 only when the object type is WebApplication or Web.
                    if (item.__ned2b111c61deca5e44c02db2()==RemoteObjectType.WebApplication || item.__ned2b111c61deca5e44c02db2() == RemoteObjectType.Web)
                    {  
                        OOkLy = 1;
                    }
                    else
                    {
                        OOkLy = 0;
                    }


                    ResultNumber = 0;
                    ResultRemarks = "";
                    kw = "";
                    kx = "";
                    la = System.DateTime.Now;
                    ld = pi(item);
                    lc = "";
                    lj = "";
                    kv = "";
                    // jf starts at zero for each item; pl results and written attachment sizes are
                    // then added to it.
                    jf = 0;

                    // A list item subfolder is added only when taskMode equals the aex value. In
                    // other cases ku keeps its earlier value.
                    if (taskMode == bg.aex())
                    {

                        string subFolder = og(item, RemoteObjectType.ListItem); 
                        if (!string.IsNullOrEmpty(subFolder))
                            folderPath = System.IO.Path.Combine(folderPath, subFolder);

                        ku = System.IO.Path.Combine(folderPath, fileName);

                    }


                    if (ShouldExportFile(item, folderPath, fileName, 1.0, isNested))
                    {

                        // Version metadata rows need a metadata file and a server family of at
                        // least 1, compared as an int.
                        if (hw.Metadata.CreateMetadataFile && (int)item.GetList().GetWeb().GetObjectVersion().GetServerFamily() >= 1)
                        {
                            
                            // History rows are skipped for LatestVersion and for lists whose
                            // template id is 112.
                            if (hw.FileOptions.VersionType != ExportVersionType.LatestVersion && (int)item.GetList().GetListTemplateId() != 112)
                            {
                            
                                using (RemoteSiteModel.pFFjOZ versions = item.SLiTX())
                                {
                                    foreach (RemoteSiteModel.ExportItemVersion version in versions)
                                    {
                                        try
                                        {   
                                            if (!bqj)
                                            {
                                                break;
                                            }

                                            // LoggedObjectPath and kt now point at the version's
                                            // item. They stay that way after the loop until they
                                            // are reset before the item's own metadata row.
                                            ks = bg.axy();
                                            LoggedObjectPath = version.GetByInternalNameOrTitle().GetFullUrl();
                                            kt = version.GetByInternalNameOrTitle().__nd8854e557838932bfe799d76().GetFullUrl();
                                            lf = pj(item);
                                            OOkLy = 0;
                                            ResultNumber = 0;
                                            ResultRemarks = "";
                                            kw = "";
                                            kx = "";
                                            lc = bg.aek();
                                            ld = bg.aek();
                                            la = System.DateTime.Now;



                                            // By C# precedence, && binds before ||. Type 0
                                            // therefore passes without the IsVersionIncluded filter, and only the
                                            // grouped types are filtered by IsVersionIncluded.
                                            if ((int)hw.FileOptions.VersionType == 0 ||
                                                    (hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.SpecificVersions ||   
                                                   hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.SpecificDateVersions ||    
                                                   hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.MajorVersions) &&

                                                IsVersionIncluded(-1, version.GetObjectId(), version.GetCreated()))
                                            {

                                                isSkipped = false;

                                            
                                            // ld becomes the version id, and it is part of this
                                            // version's row key below.
                                            ld = version.GetObjectId().ToString();

                                            ly += 1;  


                                            // pl runs only when ExportMetadataColumns is non-zero.
                                            // The version's properties fill both property
                                            // arguments, and the exported path is empty.
                                            if ((int)hw.Metadata.ExportMetadataColumns != 0)
                                            {
                                                if (permissionTask != null)
                                                    jh = permissionTask.Result;

                                                jf += pl(version.GetByInternalNameOrTitle().GetList(), version.GetItemProperties(),
                                                        version.GetItemProperties(), item.GetFullUrl(),
                                                        "", jobId, false, null);
                                            }



                                            // The version row points at the metadata file: the
                                            // open writer's file name, or the configured export
                                            // path when no writer is open.
                                            if (MetadataFileWriter != null)
                                                ku = MetadataFileWriter.FileName;
                                            else
                                                ku = hw.Metadata.MetadataFileExportPath;
                                           
                                            }
                                        }
                                        catch (System.Exception ex)
                                        {
                                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.abe(), bg.axz(), ex.Message);
                                        }
                                        finally
                                        {
                                            // jg is not cleared inside this loop, so versions that
                                            // IsVersionIncluded rejects are logged too, with ld
                                            // left at bg.aek(). These rows use flags 0,0,0,0,
                                            // where oz's version rows use 1,1,0,0.
                                            if (jg)
                                            {
                                                rb();
                                                AddOrUpdateItemRow(LoggedObjectPath + bg.җ() + ld + bg.aya(), ku, 0, 0, 0, 0);
                                            }
                                        }
                                    }
                                }
                            }
                            else
                            {

                                // When history rows are not exported, an extra row is logged only
                                // for the SP2013 server family.
                                if ( item.GetList().GetWeb().GetObjectVersion().GetServerFamily()==SPVersionFamily.SP2013)
                                {
                                   rb();
                                 AddOrUpdateItemRow(LoggedObjectPath, ku, 1, 1, 0, 0);   
                                }
                            }
                        }
                        

                        // exportedPath starts as the item folder and is replaced by the path that
                        // the attachment writer returns.
                        string exportedPath = folderPath;


                        // The same precedence applies: LatestVersion and type 0 bypass IsVersionIncluded, and
                        // only the grouped types must pass it.
                        if (hw.FileOptions.VersionType ==
                                ExportVersionType.LatestVersion ||
                                (int)hw.FileOptions.VersionType == 0 ||
                                (hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.SpecificVersions ||     
                            hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.SpecificDateVersions ||     
                            hw.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.MajorVersions) &&

                            IsVersionIncluded(-1, item.GetObjectVersion(), item.GetTimeModified())) 
                        {

                                isSkipped = false;


                                if (hw.FileOptions.ExportPhysicalFile)
                                {

                                // Attachments are written only when currentList's flag differs
                                // from 1.
                                if (currentList.__n44743630dc4ac83e8f128480() != 1)
                                {


                                    ks = bg.ayb();

                                    // With CreateFolderForAttachments, pd gives a per-item
                                    // subfolder under folderPath.
                                    if (hw.FolderOptions.CreateFolderForAttachments)
                                    {
                                        string attachmentFolder = pd(item);
                                        folderPath = System.IO.Path.Combine(folderPath, attachmentFolder);
                                    }


                                    if (hw.CompressionSettings.EnablePackaging && hw.CompressionSettings.EnableAttachmentPackaging)
                                    {
                                        exportedPath = ExportAttachments(item, folderPath, ref attachmentCount);
                                    }
                                    else
                                    {
                                        exportedPath = pa(item, folderPath, ref attachmentCount);
                                    }


                                    // jg is cleared after the attachments are written, since
                                    // ExportAttachments already logs one row per attachment. The
                                    // metadata block below sets it again when a metadata file is
                                    // produced.
                                    jg = false;
                                }

                              }

                                // These fields are restored because the version loop pointed them
                                // at version objects.
                                lc = "";
                                ld = pi(item);
                                LoggedObjectPath = item.GetFullUrl();
                                kt = item.__nd8854e557838932bfe799d76().GetFullUrl();
                                la = System.DateTime.Now;
                              
                                if (hw.Metadata.CreateMetadataFile)
                                {
                                    ks = bg.ayc();


                                    if (permissionTask != null)
                                        jh = permissionTask.Result;


                                    // Unlike the version calls, this pl call also receives the
                                    // item itself and the attachment export path.
                                    jf += pl(item.GetList(), item.GetListItemProperties(),
                                            item.GetItemProperties(), item.GetFullUrl(), exportedPath, jobId, true, item);

                                    if (MetadataFileWriter != null)
                                        ku = MetadataFileWriter.FileName;
                                    else
                                        ku = hw.Metadata.MetadataFileExportPath;


                                    // The attachment count is appended only when kx equals
                                    // bg.aev() (case-insensitive). For example, 3 attachments give
                                    // kx + bg.ayd() + "3" + bg.aye().
                                    if (kx.Equals(bg.aev(), StringComparison.InvariantCultureIgnoreCase) && attachmentCount > 0)
                                    {
                                        kx = kx + bg.ayd() + attachmentCount + bg.aye();
                                    }

                                    jg = true;
                                }


                                // UpsertFileRow here does not depend on ResultNumber.
                                UpsertFileRow(item.GetFullUrl(), la, kb, item.GetObjectVersion().ToString());


                                lr += 1;
                                XTG6kZ++;

                        }

                    }
                    else
                    {
                        // Filtered items get bg.ayg() as the default reason, where oz uses
                        // bg.ape(). An hl value overrides it with -4 and hl as the remarks.
                        isSkipped = false;
                        mc += 1;
                        if (!string.IsNullOrEmpty(hl))
                        {
                            ResultNumber = -4;
                            kx = bg.ayf();
                            ResultRemarks = hl;
                        }
                        else if (string.IsNullOrEmpty(kx))
                        {
                            kx = bg.ayg();
                        }
                    }



                  }
                    catch (System.Exception ex)
                    {
                        // kx is left unchanged here, so the row carries whatever reason was set
                        // before the failure.
                        jg = true;
                        ResultNumber = -700;
                        ResultRemarks = ex.Message;
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.ayh(), ex.Message);
                    }
                    finally
                    {

                        bqp += progressStep;



                    // Row suppression for nested calls: jg is cleared for nested items in every
                    // case except one, when the first condition fails and currentList's flag is 0.
                    // For non-nested items, a null kx becomes empty when the item has no
                    // attachments and ResultNumber is 1.
                    if (hw.Metadata.CreateMetadataFile && hw.FileOptions.ExportPhysicalFile && currentList.__n44743630dc4ac83e8f128480() != 1)    
                         {

                            if (item.GetAttachmentList() != null && item.GetAttachmentList().GetNames().Count == 0 && ResultNumber == 1)
                            {
                             
                                if (isNested == false)
                                    kx = kx ?? "";
                                else
                                    jg = false;
                            }

                            else if (isNested == true)
                                jg = false;
                         }
                         else if (currentList.__n44743630dc4ac83e8f128480() != 0)
                         {

                                if (isNested == true)
                                    jg = false;
                         }

                    // A skipped item is given bg.ayi() when metadata is on, or bg.ayj() when only
                    // files are on. Every other case, including a skipped item with both options
                    // off, goes through the persistence chain with jf and attachmentCount.
                    if (isSkipped && hw.Metadata.CreateMetadataFile)
                        {
                                kx = bg.ayi();
                        }
                        else if (isSkipped && hw.FileOptions.ExportPhysicalFile)
                        {
                                kx = bg.ayj();
                        }
                        else
                        {
                       
                            __na4e095aa78f13ad9dfa25156.__nb572e6d50f507556cf64d7e2.U8RgD(jf);
                            __na4e095aa78f13ad9dfa25156.__ne6f69c6e598b9249d3fb4eca.__n7c6805c69d6f2747d1d935f8();
                            __na4e095aa78f13ad9dfa25156.__ne6f69c6e598b9249d3fb4eca.__nf02b3a0fc59f4ae3d5e1dd83(gc, taskMode, jf, attachmentCount, hw.__n48427b9fcbd9ec5c6fe2d22f());
                            __na4e095aa78f13ad9dfa25156.__ne6f69c6e598b9249d3fb4eca.Persist();
                    }


                        if (jg)
                        {
                            // lt is zeroed before the final row, so the item row carries no size.
                            // Attachment sizes were logged in their own rows.
                            lt = 0;

                            rb();
                            AddOrUpdateItemRow(LoggedObjectPath, ku, 1, 1, 0, 0);
                        }

                        Lrplb();
                        


                    // As in oz, only a completed task is disposed, because Task.Dispose throws on
                    // a task that is still running.
                    if (permissionTask != null && permissionTask.Status == System.Threading.Tasks.TaskStatus.RanToCompletion)
                    {
                        permissionTask.Dispose();
                        permissionTask = null;
                    }
                }


            }



            /// <summary>
            /// Writes every attachment of item into one per-item package and zips it. It returns ku
            /// as it stood when the last attachment was written, or an empty string when none was
            /// written. attachmentCount rises once per written attachment, and each attachment gets
            /// its own row.
            /// </summary>
            private string ExportAttachments(RemoteSiteModel.ExportItem item, string folderPath, ref int attachmentCount)
            {
                string exportedPath = string.Empty;
                bool isWritten = false;
                bool alreadyExists = false;

                RemoteSiteModel.DocumentRecord attachment = null;

                ac writer = null;
                
                DateTime createdDate = DateTime.Now;
                DateTime modifiedDate = DateTime.Now;

                // jf is reset here, so after this call it holds only the attachment sizes added
                // below.
                jf = 0;


                try
                {


                    // The attachment work runs only when the attachment list exists and has at
                    // least one name. Otherwise, and only without a metadata file, a row with
                    // reason bg.axv() is logged.
                    if (item.GetAttachmentList() != null && item.GetAttachmentList().GetNames().Count > 0)
                    {
                        createdDate = item.GetTimeCreated();
                        modifiedDate = item.GetTimeModified();

                        // A list template id of 108 forces OOkLy to 0 for the rows logged below.
                        if ((int)item.GetList().GetListTemplateId() == 108)
                        {
                            OOkLy = 0;

                        }



                        if (!a.l.dt(folderPath))
                            a.l.lDpGfZ(folderPath);

                        // As in oz, a non-blank hz adds a subfolder whose name qEIljZ derives from
                        // the item's properties.
                        if (!string.IsNullOrEmpty(hz.Trim()))
                        {
                            string folderName = qEIljZ(item.GetItemProperties(), hz.Trim());
                            folderPath = folderPath + bg.acq() + folderName;
                            if (!a.l.dt(folderPath))
                                a.l.lDpGfZ(folderPath);
                        }

                        // The package is named after the item id plus bg.adk(). Attachments are
                        // staged in folderPath + bg.axw(), the same suffix oz uses for its package
                        // folder.
                        writer = new ad(this);
                        writer.OpenOrCreate(System.IO.Path.Combine(folderPath, item.GetObjectId().ToString() + bg.adk()));


                        string stagingPath = folderPath + bg.axw();


                        foreach (string attachmentName in item.GetAttachmentList().GetNames())
                        {

                            try
                            {

                                attachment = item.GetAttachmentList().GetAttachment(attachmentName);
                                LoggedObjectPath = attachment.GetFullUrl();
                                // The size property is read directly from the attachment's item
                                // properties. A null value converts to 0 kilobytes.
                                jc = ToKilobyteCount(System.Convert.ToInt64(attachment.GetItemProperties()[bg.Щ()]));
                                lc = jc.ToString();

                                totalSize += jc;
                                lt = jc;
                                



                                // PrepareAttachmentExport gets the value of attachment.BYp5WZ()
                                // for this attachment before its bytes are written.
                                writer.PrepareAttachmentExport(folderPath, item, attachment.BYp5WZ());

                                if (!a.l.dt(stagingPath))
                                    a.l.lDpGfZ(stagingPath);



                                // alreadyExists is the writer's out flag. Together with isWritten,
                                // it decides which row flags the finally uses.
                                isWritten = writer.WriteAttachmentStream(stagingPath, attachment, out alreadyExists, createdDate, modifiedDate);



                        
                                // E0Sjd counts every attachment reached here, written or not.
                                E0Sjd += (ulong)attachment.GetObjectSize();
                                

                                if (isWritten)
                                {
                                    if ((int)currentList.GetWeb().GetObjectVersion().GetServerFamily()>1)
                                    {
                                        lc = jc.ToString();

                                        totalSize += jc;
                                        lt = jc;

                                        E0Sjd += (ulong)jc;                                    
                                    }

                                    // jf adds the raw size property value, not the kilobyte count
                                    // held in jc.
                                    jf += System.Convert.ToInt64(attachment.GetItemProperties()[bg.Щ()]);
                                    exportedPath = ku;
                                    attachmentCount += 1;
                                }

                            }
                            catch (System.Exception ex)
                            {
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.axx(), ex.Message);
                            }
                            finally
                            {
                                // One row per attachment: 0,0,0,0 when the target already existed
                                // and nothing was written, and 0,0,1,1 in every other case,
                                // including failures.
                                rb();
                                if (alreadyExists == true && isWritten == false)
                                {
                                    AddOrUpdateItemRow(LoggedObjectPath, ku, 0, 0, 0, 0);
                                }
                                else
                                {
                                    AddOrUpdateItemRow(LoggedObjectPath, ku, 0, 0, 1, 1);
                                }
                            }
                        }
                        // Zipping runs once, after the loop. A failure in it is caught below, and
                        // the finally still disposes the writer.
                        writer.ZipExportedFiles(stagingPath);
                    }
                    else
                    {

                        if (hw.Metadata.CreateMetadataFile == false)
                        {
                            kx = bg.axv();
                            rb();
                            AddOrUpdateItemRow(LoggedObjectPath, ku, 1, 1, 0, 0);
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.axx(), ex.Message);
                }
                finally
                {
                    if (writer != null)
                        writer.Dispose();
                }

                // exportedPath is empty unless at least one attachment was written.
                return exportedPath;
            }

        }
    }
