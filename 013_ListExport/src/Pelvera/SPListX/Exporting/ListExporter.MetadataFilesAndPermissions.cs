/*
 * Resolves remote objects by address, opens the per-list metadata file through a writer chosen by
 * the configured format, records that file in the result tables and writes permission rows into
 * it. The two WriteListMetadataFile overloads share one flow. They first pick a writer, then build
 * a file name, then open the file in create, append or resume mode. After opening they call ph,
 * register the file and, where allowed, call op for the permission rows. They share instance
 * state: MetadataFileWriter, ColumnSet, the hy column map, the iq status text, the lu counter and
 * the resume fields that oq fills. InitializeExport closes the writer, disposes the column set and
 * rebuilds both; small helpers handle sizes, path joining, unescaping and counter resets.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using System.Web;
using System.Web.Services.Protocols;

using Pelvera.SPListX.Exporting.Model;

namespace Pelvera.SPListX.Exporting
{
    public partial class ListExporter : u, __na963f81adc3205f5338c655e.C0mct, IMetadataTracker
    {
        /// <summary>
        /// Resolves an address to a remote object. Returns null on any failure, and the failure
        /// text is left in ResultRemarks. objectType is reset first, so a caller that receives null still
        /// sees the reset value and not one left over from a previous call.
        /// </summary>
        private object WLqt4Z(string url, RemoteConnection.WebConnection session, ref Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType objectType)
        {
            // Starts as null, so each exception path returns null and the caller sees the failure
            // only through ResultRemarks and the log.
            object remoteObject = null;
            try
            {
                {
                    {
                        objectType = (Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType)(0);
                        string message = string.Empty;
                        // The connection goes into the currentWeb field rather than a local so
                        // that the finally block can dispose it whatever happens in between.
                        currentWeb = session.ConnectToWeb(url, ref message, (WizardViews.__nf8556c77ce787ead4d373311)null);
                        // The connected web is asked first; objectType is filled by reference and
                        // tells the caller what kind of object was found.
                        remoteObject = currentWeb.GetObjectAtUrl(url, ref objectType);
                        // A null from the web lookup is not treated as an error: the same address
                        // is retried through the object the session returns, and objectType is
                        // passed again by reference.
                        if (remoteObject == null)
                        {
                            remoteObject = session.__n54c1ce1ba6fc50634c15c081().GetObjectAtUrl(url, ref objectType);
                        }
                    }
                }
            }
            catch (SoapException soapException)
            {
                {
                    // For a SOAP fault the server's detail text, not the exception message,
                    // becomes ResultRemarks; the log receives the url, that detail and the
                    // exception message.
                    ResultRemarks = soapException.Detail.InnerText;
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.azs(), bg.azt(), new object[]
                    {
                        url,
                        ResultRemarks,
                        soapException.Message
                    });
                }
            }
            catch (Exception exception)
            {
                {
                    // Any other exception stores its plain message, and the log receives the url
                    // and the message only.
                    ResultRemarks = exception.Message;
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.azs(), bg.azt(), new object[]
                    {
                        url,
                        exception.Message
                    });
                }
            }
            finally
            {
                // The connection opened here is always disposed and cleared, even on failure, so
                // currentWeb is null once this method returns.
                if (currentWeb != null)
                {
                    {
                        currentWeb.Dispose();
                        currentWeb = null;
                    }
                }
            }
            // Null here means both lookups returned null or one of the catch blocks ran.
            return remoteObject;
        }

        /// <summary>
        /// Builds the column map hy and the list of metadata columns, either for the view
        /// identified by viewId or for the default column set. Then, if metadata files are enabled,
        /// it prepares the target folder, creates a writer for the configured format, derives the
        /// file name and opens the file, either appending or creating it. It registers the result
        /// and writes permission rows. Errors do not escape: the outcome is left as text in iq, and
        /// only failures in the outer block are logged.
        /// </summary>
        private void WriteListMetadataFile(RemoteSiteModel.SiteList list, System.Guid viewId, string path)
        {
            // Filled once the file name is known; it is used only for the append-mode existence
            // check.
            string metadataFilePath = "";
            // Collects one entry per view field, duplicates included, and ends up in
            // ListViewInformation.AvailableColumns.
            List<MetadataColumn> metadataColumns = new List<MetadataColumn>();
            ListViewInformation listViewInformation = new ListViewInformation();
            string viewName = null;
            // Guid.Empty means no view was requested, and the default column set from
            // InitializeExport is used instead.
            if (!viewId.Equals(System.Guid.Empty))
            {
                {
                    RemoteSiteModel.ListViewInfo view;
                    // Only a view that the list's view collection reports as present is read;
                    // otherwise the else branch below runs.
                    if (list.woNtw().ALLRTZ(viewId))
                    {
                        {
                            view = list.woNtw().GetByInternalNameOrTitle(viewId);
                            viewName = view.BYp5WZ();
                            var viewColumns = new List<RemoteSiteModel.RemoteListField>();
                            // hy is rebuilt from scratch and keyed by internal name, so the first
                            // field with a given name wins. For fields A, B, A, hy holds two
                            // entries while viewColumns and metadataColumns hold three.
                            hy = new Hashtable();
                            foreach (RemoteSiteModel.RemoteListField column in view.GetViewFields())
                            {
                                {
                                    viewColumns.Add(column);
                                    if (!hy.Contains(column.GetInternalName()))
                                    {
                                        {
                                            hy.Add(column.GetInternalName(), new ak(column));
                                        }
                                    }
                                    metadataColumns.Add(new MetadataColumn(column));
                                }
                            }
                            // ColumnSet is replaced by a set built over this view's fields, so the
                            // XML export and the writer that follow use the view's columns.
                            ColumnSet = new ColumnCollectionView(list, viewColumns.AsReadOnly());
                        }
                    }
                    else
                    {
                        {
                            // The requested view was not found. This switches the naming rule to
                            // the file-name mask and reuses the column set already held in ColumnSet.
                            // metadataColumns stays empty in this case.
                            hw.Metadata.MetadataFileNameMaskSelection = MetadataOptions.MetadataFileNameConventions.UseFileNameMask;
                            // An empty view name makes the view placeholder in a file-name mask be
                            // replaced with nothing, and ListViewInformation.ViewName ends up
                            // empty.
                            viewName = string.Empty;
                            hy = new Hashtable();
                            foreach (RemoteSiteModel.RemoteListField column in ColumnSet.bqy)
                            {
                                {
                                    if (!hy.Contains(column.GetInternalName()))
                                    {
                                        {
                                            hy.Add(column.GetInternalName(), new ak(column));
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                {
                    // Passes the currentList field, not the list argument, and passes reset as
                    // false, so re() is skipped. The call closes any open writer and rebuilds
                    // ColumnSet and possibly hy. hy is then rebuilt again just below.
                    InitializeExport(currentList, ref ColumnSet, false);
                    hy = new Hashtable();
                    foreach (RemoteSiteModel.RemoteListField column in ColumnSet.bqy)
                    {
                        {
                            if (!hy.Contains(column.GetInternalName()))
                            {
                                {
                                    hy.Add(column.GetInternalName(), new ak(column));
                                }
                            }
                            metadataColumns.Add(new MetadataColumn(column));
                        }
                    }
                }
            }
            // With metadata files off, the method ends here; hy, ColumnSet and the local column
            // list have still been rebuilt.
            if (hw.Metadata.CreateMetadataFile)
            {
                try
                {
                    {
                        if (hw.Metadata.UseListPathForMetadata)
                        {
                            {
                                // Overwrites the export path stored in the shared settings, so
                                // later calls see the changed value. For example, ia of C:\Out and
                                // a list named Docs give C:\Out\Docs.
                                hw.Metadata.MetadataFileExportPath = Path.Combine(ia, list.BYp5WZ());
                            }
                        }
                        // Folder creation is attempted only when the first check on the path fails
                        // and CreateUnavailableFolder is set; the same check is then repeated to
                        // decide whether to go on.
                        if (!a.l.dt(hw.Metadata.MetadataFileExportPath) && hw.Metadata.CreateUnavailableFolder)
                        {
                            {
                                a.l.lDpGfZ(hw.Metadata.MetadataFileExportPath);
                            }
                        }
                        if (a.l.dt(hw.Metadata.MetadataFileExportPath))
                        {
                            {
                                // Any writer from an earlier list is closed and cleared before a
                                // new one is assigned, so only one metadata file is open at a
                                // time.
                                if (MetadataFileWriter != null)
                                {
                                    {
                                        MetadataFileWriter.Close();
                                        MetadataFileWriter = null;
                                    }
                                }
                                try
                                {
                                    {
                                        // Any format not listed leaves MetadataFileWriter null. The later
                                        // calls on it would then throw and be caught, with the
                                        // message stored in iq.
                                        switch (hw.Metadata.MetadataFileFormat)
                                        {
                                            // Each listed format gets its own writer class, and
                                            // each is built with this exporter as its argument.
                                            case MetadataOptions.MetadataFileType.CSV:
                                                {
                                                    {
                                                        MetadataFileWriter = new aj(this);
                                                    }
                                                    break;
                                                }

                                            case MetadataOptions.MetadataFileType.MDB:
                                                {
                                                    {
                                                        MetadataFileWriter = new AccessExporter(this);
                                                    }
                                                    break;
                                                }

                                            case MetadataOptions.MetadataFileType.XLSX:
                                                {
                                                    {
                                                        // The first XLSX writer is used only for one
                                                        // particular taskMode mode and only when search
                                                        // buffering is off. Every other case uses the second
                                                        // writer.
                                                        if (taskMode == bg.aex() && !hw.SearchRuleSettings.EnableSearchBuffering)
                                                        {
                                                            {
                                                                MetadataFileWriter = new XlsxMetadataWriter(this);
                                                            }
                                                        }
                                                        else
                                                        {
                                                            {
                                                                MetadataFileWriter = new Mou8UZ(this);
                                                            }
                                                        }
                                                    }
                                                    break;
                                                }

                                            case MetadataOptions.MetadataFileType.XML:
                                                {
                                                    {
                                                        MetadataFileWriter = new jeeGe(this);
                                                    }
                                                    break;
                                                }

                                            case MetadataOptions.MetadataFileType.XMLDTD:
                                                {
                                                    {
                                                        MetadataFileWriter = new NaK7n(this);
                                                    }
                                                    break;
                                                }
                                        }

                                        // Stays empty only if the mask branch is skipped and the
                                        // fallback formats yield nothing; otherwise it is the bare
                                        // name, with no folder and no extension.
                                        var metadataFileName = string.Empty;
                                        // A non-empty name mask is expanded by plain string
                                        // replacement, one placeholder at a time: list title, list
                                        // id, view name and two date-time formats taken from the
                                        // current local time.
                                        if (!string.IsNullOrEmpty(hw.Metadata.MetadataFileName))
                                        {
                                            {
                                                metadataFileName = hw.Metadata.MetadataFileName;
                                                metadataFileName = metadataFileName.Replace(bg.abs(), list.BYp5WZ());
                                                metadataFileName = metadataFileName.Replace(bg.acj(), list.GetObjectId().ToString());
                                                if (!string.IsNullOrEmpty(viewName))
                                                {
                                                    {
                                                        // The view name goes through pe before it is
                                                        // inserted; without a view the placeholder is
                                                        // removed.
                                                        metadataFileName = metadataFileName.Replace(bg.azo(), pe(viewName));
                                                    }
                                                }
                                                else
                                                {
                                                    {
                                                        metadataFileName = metadataFileName.Replace(bg.azo(), string.Empty);
                                                    }
                                                }
                                                metadataFileName = metadataFileName.Replace(bg.azp(), System.DateTime.Now.ToString(bg.aby()));
                                                metadataFileName = metadataFileName.Replace(bg.azq(), System.DateTime.Now.ToString(bg.abv()));
                                                // A counter placeholder first becomes an
                                                // intermediate token, then numbers from 1 upward are
                                                // tried until a.k.dm returns false for the formatted
                                                // path. If it returns true for 1 and 2, the name
                                                // gets 3.
                                                if (metadataFileName.Contains(bg.azr()))
                                                {
                                                    {
                                                        var counter = 1;
                                                        metadataFileName = metadataFileName.Replace(bg.azr(), bg.acd());
                                                        var candidateName = metadataFileName.Replace(bg.acd(), counter.ToString());
                                                        // The candidate path uses the same format string and
                                                        // arguments as metadataFilePath below, so the value
                                                        // checked here matches the path that is opened
                                                        // later.
                                                        var candidatePath = string.Format(bg.aez(), hw.Metadata.MetadataFileExportPath, candidateName, hw.Metadata.MetadataFileFormat);
                                                        while (a.k.dm(candidatePath))
                                                        {
                                                            {
                                                                counter++;
                                                                candidateName = metadataFileName.Replace(bg.acd(), counter.ToString());
                                                                candidatePath = string.Format(bg.aez(), hw.Metadata.MetadataFileExportPath, candidateName, hw.Metadata.MetadataFileFormat);
                                                            }
                                                        }
                                                        metadataFileName = candidateName;
                                                    }
                                                }
                                            }
                                        }
                                        else
                                        {
                                            {
                                                // Without a mask, the name comes from the list title
                                                // alone, or from the title plus the pe-processed
                                                // view name when a view was found.
                                                if (!string.IsNullOrEmpty(viewName))
                                                {
                                                    {
                                                        metadataFileName = string.Format(bg.ҳ(), list.BYp5WZ(), pe(viewName));
                                                    }
                                                }
                                                else
                                                {
                                                    {
                                                        metadataFileName = string.Format(bg.azh(), list.BYp5WZ());
                                                    }
                                                }
                                            }
                                        }
                                        // Parallel.Invoke with a single delegate runs expqW and
                                        // returns only after it has finished, so the membership
                                        // step completes before the metadata file is opened.
                                        if (currentWeb.__n3bb7b983834f2523ff7a01f9() && hw.PermissionOptions.CreateMembersipFile && hw.PermissionOptions.ExportPermission && !jn.Contains(list.GetObjectId().ToString()))
                                        {
                                            {
                                                Parallel.Invoke
                                                (
                                                    new Action[]
                                                    {
                                                        delegate
                                                        {
                                                            expqW();
                                                        },
                                                    }
                                                );
                                            }
                                        }
                                        // Combines the export folder, the file name and the format
                                        // enum value into the full path used for the existence
                                        // check.
                                        metadataFilePath = string.Format(bg.aez(), hw.Metadata.MetadataFileExportPath, metadataFileName, hw.Metadata.MetadataFileFormat);
                                        // Append mode reopens an existing file without resetting
                                        // counters or recording the file through UpsertResultRow. Only a
                                        // newly created file gets those.
                                        if (hw.Metadata.AppendMetadataFile && System.IO.File.Exists(metadataFilePath))
                                        {
                                            {
                                                // The append branch passes hw.GetTaskType() as the
                                                // mode, whereas the per-file overload passes
                                                // taskMode.
                                                MetadataFileWriter.Open(hw.Metadata.MetadataFileExportPath, metadataFileName, list.BYp5WZ(), System.IO.FileMode.Append, true, hw.GetTaskType());
                                                // ph(list) runs straight after every Open in this
                                                // method, before any row is written.
                                                ph(list);
                                                if (hw.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XML || hw.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XMLDTD)
                                                {
                                                    {
                                                        // For both XML formats an am writer is built over
                                                        // ColumnSet.Vhpkg for the same folder and name and
                                                        // is saved at once, so ColumnSet must already match
                                                        // the columns chosen above.
                                                        var xmlFileWriter = new am(ColumnSet.Vhpkg, hw.Metadata.MetadataFileExportPath, metadataFileName);
                                                        xmlFileWriter.ExportAll();
                                                        xmlFileWriter.SaveDocument();
                                                    }
                                                }
                                            }
                                        }
                                        else
                                        {
                                            {
                                                MetadataFileWriter.Open(hw.Metadata.MetadataFileExportPath, metadataFileName, list.BYp5WZ(), System.IO.FileMode.CreateNew, true, hw.GetTaskType());
                                                // A new file starts numbering at 1, both on the
                                                // writer and in resumeRowNumber.
                                                MetadataFileWriter.bqx = 1;
                                                resumeRowNumber = 1;
                                                ph(list);
                                                var relativePath = null as string;
                                                // lh keeps the file name reported by the writer
                                                // after Open, which can differ from
                                                // metadataFileName.
                                                lh = MetadataFileWriter.FileName;
                                                if (!string.IsNullOrEmpty(listsettingspagelink_pp))
                                                {
                                                    {
                                                        // Takes the text after the first bg.adl() token and
                                                        // cuts it at the last bg.azj() token. If the first
                                                        // token is absent, IndexOf gives -1, and -1 + 1 = 0
                                                        // keeps the whole string.
                                                        relativePath = listsettingspagelink_pp.Substring(listsettingspagelink_pp.IndexOf(bg.adl()) + 1);
                                                        var index = relativePath.LastIndexOf(bg.azj());
                                                        if (index > -1)
                                                        {
                                                            {
                                                                relativePath = relativePath.Remove(index);
                                                            }
                                                        }
                                                    }
                                                }
                                                // Registers the created file against the list url
                                                // and viewId, and the relative path stays null when
                                                // no settings-page link is known.
                                                UpsertResultRow(list.GetFullUrl(), MetadataFileWriter.FileName, metadataFileName, viewId, relativePath);
                                                if (hw.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XML || hw.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XMLDTD)
                                                {
                                                    {
                                                        var xmlFileWriter = new am(ColumnSet.Vhpkg, hw.Metadata.MetadataFileExportPath, metadataFileName);
                                                        xmlFileWriter.ExportAll();
                                                        xmlFileWriter.SaveDocument();
                                                    }
                                                }
                                            }
                                        }
                                        // These steps run only when no exception was thrown above;
                                        // writtenFileName and the per-view record both take the
                                        // writer's reported file name.
                                        writtenFileName = MetadataFileWriter.FileName;
                                        listViewInformation.AvailableColumns = metadataColumns;
                                        listViewInformation.MetadataPath = MetadataFileWriter.FileName;
                                        listViewInformation.ViewName = viewName ?? string.Empty;
                                        // li gets at most one record per metadata path, while
                                        // metadataFileNames below gets a new entry on every call,
                                        // repeats included.
                                        if (!li.Exists((ListViewInformation item) => item.MetadataPath.Equals(MetadataFileWriter.FileName)))
                                        {
                                            {
                                                li.Add(listViewInformation);
                                            }
                                        }
                                        metadataFileNames.Add(MetadataFileWriter.FileName);
                                        // lu counts metadata files handled, in every open mode.
                                        lu++;
                                        // A successful pass replaces iq with kn, discarding any
                                        // earlier status text.
                                        iq = kn;
                                        // Permission rows are skipped when the web check is false,
                                        // permission export is off, the list id is in jn, or the
                                        // list url ends with the bg.ayn() suffix.
                                        if (currentWeb.__n3bb7b983834f2523ff7a01f9() && hw.PermissionOptions.ExportPermission && !jn.Contains(list.GetObjectId().ToString()) && !list.GetFullUrl().EndsWith(bg.ayn()))
                                        {
                                            {
                                                op(list);
                                            }
                                        }
                                        else
                                        {
                                            if (!currentWeb.__n3bb7b983834f2523ff7a01f9() && hw.PermissionOptions.ExportPermission)
                                            {
                                                {
                                                    // When the web check fails but permission export was
                                                    // requested, kz gets a message built around the
                                                    // server family of the connected web.
                                                    kz = bg.azk() + currentWeb.GetObjectVersion().GetServerFamily().ToString() + bg.azl();
                                                }
                                            }
                                        }
                                    }
                                }
                                catch (System.Exception ex)
                                {
                                    {
                                        // Failures while choosing, naming or opening the file only
                                        // set iq and are not logged; the outer catch logs, with
                                        // the export path.
                                        iq = ex.Message;
                                    }
                                }
                            }
                        }
                        else
                        {
                            {
                                // Reached when the folder is still unavailable after the optional
                                // creation step.
                                iq = bg.azm();
                            }
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    {
                        // Logs the export path as it stood at the failure, which can already
                        // reflect the UseListPathForMetadata change.
                        iq = ex.Message;
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.azb(), new object[]
                        {
                            bg.azn(),
                            hw.Metadata.MetadataFileExportPath,
                            ex.Message
                        });
                    }
                }
            }
        }

        /// <summary>
        /// Per-file variant of the metadata writer. When metadata is written for each file, the
        /// name comes from the file name; otherwise it comes from the list title and id. A file
        /// recorded in attachmentTable is resumed from its stored row number. This overload does
        /// not touch hy or ColumnSet, and it starts li as a new empty list on each successful pass.
        /// </summary>
        private void WriteListMetadataFile(RemoteSiteModel.SiteList list, string fileName)
        {
            // Holds the full path, used to decide between resume, append, overwrite and create.
            var metadataFilePath = "";
            if (hw.Metadata.CreateMetadataFile)
            {
                try
                {
                    {
                        if (hw.Metadata.UseListPathForMetadata)
                        {
                            {
                                // Here the export path becomes ia itself, not ia combined with the
                                // list title as in the view overload.
                                hw.Metadata.MetadataFileExportPath = ia;
                            }
                        }
                        if (!a.l.dt(hw.Metadata.MetadataFileExportPath) && hw.Metadata.CreateUnavailableFolder)
                        {
                            {
                                a.l.lDpGfZ(hw.Metadata.MetadataFileExportPath);
                            }
                        }
                        if (a.l.dt(hw.Metadata.MetadataFileExportPath))
                        {
                            {
                                // Closes the previous writer before a new one replaces it, as in
                                // the other overload.
                                if (MetadataFileWriter != null)
                                {
                                    {
                                        MetadataFileWriter.Close();
                                        MetadataFileWriter = null;
                                    }
                                }
                                try
                                {
                                    {
                                        // Same format-to-writer mapping as the view overload; an
                                        // unlisted format leaves the writer null, and the next
                                        // call on it throws into the inner catch.
                                        switch (hw.Metadata.MetadataFileFormat)
                                        {
                                            case MetadataOptions.MetadataFileType.CSV:
                                                {
                                                    {
                                                        MetadataFileWriter = new aj(this);
                                                    }
                                                    break;
                                                }

                                            case MetadataOptions.MetadataFileType.MDB:
                                                {
                                                    {
                                                        MetadataFileWriter = new AccessExporter(this);
                                                    }
                                                    break;
                                                }

                                            case MetadataOptions.MetadataFileType.XLSX:
                                                {
                                                    {
                                                        if (taskMode == bg.aex() && !hw.SearchRuleSettings.EnableSearchBuffering)
                                                        {
                                                            {
                                                                MetadataFileWriter = new XlsxMetadataWriter(this);
                                                            }
                                                        }
                                                        else
                                                        {
                                                            {
                                                                MetadataFileWriter = new Mou8UZ(this);
                                                            }
                                                        }
                                                    }
                                                    break;
                                                }

                                            case MetadataOptions.MetadataFileType.XML:
                                                {
                                                    {
                                                        MetadataFileWriter = new jeeGe(this);
                                                    }
                                                    break;
                                                }

                                            case MetadataOptions.MetadataFileType.XMLDTD:
                                                {
                                                    {
                                                        MetadataFileWriter = new NaK7n(this);
                                                    }
                                                    break;
                                                }
                                        }

                                        var metadataFileName = string.Empty;
                                        // A per-file name is used only when
                                        // CreateMetadataForEachFile is set and fileName is
                                        // non-empty; an empty fileName falls back to the list
                                        // title and id.
                                        if (hw.Metadata.CreateMetadataForEachFile && !string.IsNullOrEmpty(fileName))
                                        {
                                            {
                                                metadataFileName = string.Format(bg.azh(), pe(fileName));
                                            }
                                        }
                                        else
                                        {
                                            {
                                                metadataFileName = string.Format(bg.azi(), list.BYp5WZ(), list.GetObjectId());
                                            }
                                        }
                                        // Runs expqW to completion before the file is opened,
                                        // under the same conditions as in the view overload.
                                        if (currentWeb.__n3bb7b983834f2523ff7a01f9() && hw.PermissionOptions.CreateMembersipFile && hw.PermissionOptions.ExportPermission && !jn.Contains(list.GetObjectId().ToString()))
                                        {
                                            {
                                                Parallel.Invoke
                                                (
                                                    new Action[]
                                                    {
                                                        delegate
                                                        {
                                                            expqW();
                                                        },
                                                    }
                                                );
                                            }
                                        }
                                        metadataFilePath = string.Format(bg.aez(), hw.Metadata.MetadataFileExportPath, metadataFileName, hw.Metadata.MetadataFileFormat);
                                        // A file that exists and is known to oq is resumed. It is
                                        // opened under the stored name hu with the stored mode
                                        // QjnIy, and row numbering continues from resumeRowNumber.
                                        if (System.IO.File.Exists(metadataFilePath) && oq(list.GetFullUrl(), System.Guid.Empty, metadataFilePath))
                                        {
                                            {
                                                // Row numbering is set before Open so the resumed
                                                // writer continues from the stored row instead of 1.
                                                MetadataFileWriter.bqx = resumeRowNumber;
                                                // A resumed file is not registered again with
                                                // UpsertResultRow and does not get a fresh XML
                                                // export.
                                                MetadataFileWriter.Open(hw.Metadata.MetadataFileExportPath, hu, list.BYp5WZ(), System.IO.FileMode.Open, true, QjnIy);
                                                ph(list);
                                            }
                                        }
                                        else
                                        {
                                            {
                                                // The file exists but has no resume record, so the
                                                // settings choose between append and overwrite.
                                                if (System.IO.File.Exists(metadataFilePath))
                                                {
                                                    {
                                                        if (hw.Metadata.AppendMetadataFile)
                                                        {
                                                            {
                                                                // Append keeps the existing content and uses
                                                                // taskMode as the mode argument.
                                                                MetadataFileWriter.Open(hw.Metadata.MetadataFileExportPath, metadataFileName, list.BYp5WZ(), System.IO.FileMode.Append, true, taskMode);
                                                                ph(list);
                                                            }
                                                        }
                                                        else
                                                        {
                                                            if (hw.Metadata.OverwriteMetadataFile)
                                                            {
                                                                {
                                                                    // CreateNew with the overwrite flag set makes the
                                                                    // writer replace the existing file.
                                                                    MetadataFileWriter.Open(hw.Metadata.MetadataFileExportPath, metadataFileName, list.BYp5WZ(), System.IO.FileMode.CreateNew, true, taskMode);
                                                                    ph(list);
                                                                }
                                                            }
                                                        }
                                                        // Registration runs for the existing-file case
                                                        // whichever flag was applied, with Guid.Empty as the
                                                        // view id.
                                                        var relativePath = null as string;
                                                        lh = MetadataFileWriter.FileName;
                                                        if (!string.IsNullOrEmpty(listsettingspagelink_pp))
                                                        {
                                                            {
                                                                relativePath = listsettingspagelink_pp.Substring(listsettingspagelink_pp.IndexOf(bg.adl()) + 1);
                                                                var index = relativePath.LastIndexOf(bg.azj());
                                                                if (index > -1)
                                                                {
                                                                    {
                                                                        relativePath = relativePath.Remove(index);
                                                                    }
                                                                }
                                                            }
                                                        }
                                                        UpsertResultRow(list.GetFullUrl(), MetadataFileWriter.FileName, metadataFileName, System.Guid.Empty, relativePath);
                                                        // For XML formats the am writer rewrites the
                                                        // document for this name from ColumnSet.Vhpkg.
                                                        if (hw.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XML || hw.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XMLDTD)
                                                        {
                                                            {
                                                                var xmlFileWriter = new am(ColumnSet.Vhpkg, hw.Metadata.MetadataFileExportPath, metadataFileName);
                                                                xmlFileWriter.ExportAll();
                                                                xmlFileWriter.SaveDocument();
                                                            }
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    {
                                                        // No file at the path: a new one is created, and the
                                                        // same registration and XML steps follow.
                                                        MetadataFileWriter.Open(hw.Metadata.MetadataFileExportPath, metadataFileName, list.BYp5WZ(), System.IO.FileMode.CreateNew, true, taskMode);
                                                        ph(list);
                                                        var relativePath = null as string;
                                                        lh = MetadataFileWriter.FileName;
                                                        if (!string.IsNullOrEmpty(listsettingspagelink_pp))
                                                        {
                                                            {
                                                                relativePath = listsettingspagelink_pp.Substring(listsettingspagelink_pp.IndexOf(bg.adl()) + 1);
                                                                var index = relativePath.LastIndexOf(bg.azj());
                                                                if (index > -1)
                                                                {
                                                                    {
                                                                        relativePath = relativePath.Remove(index);
                                                                    }
                                                                }
                                                            }
                                                        }
                                                        UpsertResultRow(list.GetFullUrl(), MetadataFileWriter.FileName, metadataFileName, System.Guid.Empty, relativePath);
                                                        if (hw.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XML || hw.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XMLDTD)
                                                        {
                                                            {
                                                                var xmlFileWriter = new am(ColumnSet.Vhpkg, hw.Metadata.MetadataFileExportPath, metadataFileName);
                                                                xmlFileWriter.ExportAll();
                                                                xmlFileWriter.SaveDocument();
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        writtenFileName = MetadataFileWriter.FileName;
                                        // li is replaced by a new empty list here, so per-view
                                        // records gathered by the other overload are dropped after
                                        // this call.
                                        li = new List<ListViewInformation>();
                                        lu++;
                                        // Success status replaces iq; lu is incremented first, as
                                        // in the view overload.
                                        iq = kn;
                                        // Same permission gating as the view overload, including
                                        // the jn exclusion and the url suffix check.
                                        if (currentWeb.__n3bb7b983834f2523ff7a01f9() && hw.PermissionOptions.ExportPermission && !jn.Contains(list.GetObjectId().ToString()) && !list.GetFullUrl().EndsWith(bg.ayn()))
                                        {
                                            {
                                                op(list);
                                            }
                                        }
                                        else
                                        {
                                            if (!currentWeb.__n3bb7b983834f2523ff7a01f9() && hw.PermissionOptions.ExportPermission)
                                            {
                                                {
                                                    kz = bg.azk() + currentWeb.GetObjectVersion().GetServerFamily().ToString() + bg.azl();
                                                }
                                            }
                                        }
                                    }
                                }
                                catch (System.Exception ex)
                                {
                                    {
                                        iq = ex.Message;
                                    }
                                }
                            }
                        }
                        else
                        {
                            {
                                iq = bg.azm();
                            }
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    {
                        iq = ex.Message;
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.azb(), new object[]
                        {
                            bg.azn(),
                            hw.Metadata.MetadataFileExportPath,
                            ex.Message
                        });
                    }
                }
            }
        }

        /// <summary>
        /// Writes up to two permission rows: one for the site and one for the list. The id and
        /// inheritedPermissionColumn columns are cleared after each row so their values do not carry over into the
        /// next data row. Errors are logged and never rethrown.
        /// </summary>
        private void op(RemoteSiteModel.SiteList list)
        {
            try
            {
                {
                    if (hw.PermissionOptions.ExportSitePermissions)
                    {
                        {
                            // Site row: ic gets the web url, ie gets ia, and id gets the text that
                            // qa returns for the site.
                            MetadataFileWriter.SetValue(ic, list.GetWeb().GetObjectUrl().ToString());
                            MetadataFileWriter.SetValue(ie, ia);
                            MetadataFileWriter.SetValue(id, qa(true, false, list));
                            if (hw.PermissionOptions.CreateInheritedColumn)
                            {
                                {
                                    // The same siteandlistuniqueRoleAssignment flag decides the
                                    // inherited-column value for both the site row and the list
                                    // row.
                                    if (siteandlistuniqueRoleAssignment)
                                    {
                                        {
                                            MetadataFileWriter.SetValue(inheritedPermissionColumn, bg.aux());
                                        }
                                    }
                                    else
                                    {
                                        {
                                            MetadataFileWriter.SetValue(inheritedPermissionColumn, bg.auy());
                                        }
                                    }
                                }
                            }
                            // UpdateStartTag is called before SaveMetadata for each permission
                            // row.
                            MetadataFileWriter.UpdateStartTag();
                            MetadataFileWriter.SaveMetadata();
                            // ic and ie are not cleared because the list row overwrites them; id
                            // and inheritedPermissionColumn are cleared because later item rows
                            // might not set them.
                            MetadataFileWriter.SetValue(id, "");
                            MetadataFileWriter.SetValue(inheritedPermissionColumn, "");
                        }
                    }
                    if (hw.PermissionOptions.ExportListPermissions)
                    {
                        {
                            // List row: the same columns, but with the list's full url and qa
                            // asked for the list rather than the site.
                            MetadataFileWriter.SetValue(ic, list.GetFullUrl());
                            MetadataFileWriter.SetValue(ie, ia);
                            MetadataFileWriter.SetValue(id, qa(false, true, list));
                            if (hw.PermissionOptions.CreateInheritedColumn)
                            {
                                {
                                    if (siteandlistuniqueRoleAssignment)
                                    {
                                        {
                                            MetadataFileWriter.SetValue(inheritedPermissionColumn, bg.aux());
                                        }
                                    }
                                    else
                                    {
                                        {
                                            MetadataFileWriter.SetValue(inheritedPermissionColumn, bg.auy());
                                        }
                                    }
                                }
                            }
                            MetadataFileWriter.UpdateStartTag();
                            MetadataFileWriter.SaveMetadata();
                            MetadataFileWriter.SetValue(id, "");
                            MetadataFileWriter.SetValue(inheritedPermissionColumn, "");
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.azg(), ex.Message);
                }
            }
        }

        /// <summary>
        /// Looks up an earlier export record in attachmentTable by the key list name, view id and
        /// file path. On a match it stores the resume name in hu, the mode text in QjnIy and the
        /// row number in resumeRowNumber, and returns true. Any other outcome returns false.
        /// </summary>
        private bool oq(string listName, System.Guid viewId, string metadataFilePath)
        {
            bool result = false;
            try
            {
                {
                    // An empty table returns false without calling Find.
                    if (attachmentTable.Rows.Count > 0)
                    {
                        {
                            // DataRowCollection.Find matches against the table's primary key, so
                            // the key values must be given in the key columns' order. A table
                            // without a primary key throws, and the outer catch logs it and
                            // returns false.
                            var dataRow = attachmentTable.Rows.Find(new object[]
                            {
                                listName,
                                viewId,
                                metadataFilePath
                            });
                            if (dataRow != null)
                            {
                                {
                                    // hu and QjnIy are set before the row number is parsed, so
                                    // they keep these values even if the parse step fails.
                                    hu = dataRow[bg.ate()].ToString();
                                    QjnIy = dataRow[bg.atg()].ToString();
                                    try
                                    {
                                        {
                                            // A non-numeric stored value falls back to 1: "42"
                                            // resumes at 42, "abc" restarts at 1.
                                            if (!int.TryParse(dataRow[bg.ata()].ToString(), out resumeRowNumber))
                                            {
                                                {
                                                    resumeRowNumber = 1;
                                                }
                                            }
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        {
                                            resumeRowNumber = 1;
                                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.aze(), ex.Message);
                                        }
                                    }
                                    // A found row counts as resumable even when the row number had
                                    // to fall back to 1.
                                    result = true;
                                }
                            }
                            else
                            {
                                {
                                    result = false;
                                }
                            }
                        }
                    }
                    else
                    {
                        {
                            result = false;
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                {
                    // An exception here leaves result false, but hu or QjnIy may already have been
                    // overwritten.
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.azf(), ex.Message);
                }
            }
            return result;
        }

        /// <summary>
        /// Resets per-list export state. With reset set it first calls re(). It then closes the
        /// writer, disposes the column set through the ref argument so that the caller's field is
        /// cleared, and disposes jk. After that it builds a new column set and, when metadata
        /// columns are exported, a fresh hy map.
        /// </summary>
        private void InitializeExport(RemoteSiteModel.SiteList list, ref ColumnCollectionView columnSet, bool reset)
        {
            if (reset)
            {
                {
                    re();
                }
            }
            if (MetadataFileWriter != null)
            {
                {
                    MetadataFileWriter.Close();
                    MetadataFileWriter = null;
                }
            }
            if (columnSet != null)
            {
                {
                    // Disposing through the ref argument also nulls the caller's variable, so
                    // ColumnSet is never left pointing at a disposed set.
                    columnSet.Dispose();
                    columnSet = null;
                }
            }
            if (jk != null)
            {
                {
                    jk.Dispose();
                    jk = null;
                }
            }
            // The last constructor argument is true when the metadata type is View, or when
            // physical files are exported without a metadata file and the view option type is
            // non-zero.
            if (hw.Metadata.MetadataType == MetadataOptions.ExportMetadataType.View || (hw.FileOptions.ExportPhysicalFile && !hw.Metadata.CreateMetadataFile && hw.ViewOptions.ViewOptionType != 0))
            {
                {
                    columnSet = new ColumnCollectionView(list, hw.Metadata.MetadataColumns.AsReadOnly(), hw.Metadata.ExportMetadataColumns, true);
                }
            }
            else
            {
                {
                    columnSet = new ColumnCollectionView(list, hw.Metadata.MetadataColumns.AsReadOnly(), hw.Metadata.ExportMetadataColumns, false);
                }
            }
            // le takes the set's Eeava text; a non-empty value triggers the result-row logging in
            // the finally block below.
            le = columnSet.Eeava;
            // When ExportMetadataColumns is zero the map is not rebuilt, and hy keeps whatever it
            // held before this call.
            if (hw.Metadata.ExportMetadataColumns != 0)
            {
                {
                    if (hy != null)
                    {
                        {
                            hy.Clear();
                            hy = null;
                        }
                    }
                    try
                    {
                        {
                            hy = new Hashtable();
                            foreach (RemoteSiteModel.RemoteListField column in columnSet.bqy)
                            {
                                {
                                    // Duplicate internal names keep the first field's entry, as in
                                    // the other map-building loops.
                                    if (!hy.ContainsKey(column.GetInternalName()))
                                    {
                                        {
                                            hy.Add(column.GetInternalName(), new ak(column));
                                        }
                                    }
                                }
                            }
                        }
                    }
                    catch (System.Exception ex)
                    {
                        {
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.azb(), new object[]
                            {
                                bg.azc(),
                                ex.Message
                            });
                        }
                    }
                    finally
                    {
                        // This is in finally so that a non-empty Eeava message is recorded even if
                        // building the map failed. ResultRemarks is set again after rb, so the same text
                        // reaches AddOrUpdateItemRow.
                        if (!string.IsNullOrEmpty(le))
                        {
                            {
                                // These fields describe a single result entry for the list: the
                                // title, a count of 1, the list url as both path values and le as
                                // the remarks.
                                lf = list.BYp5WZ();
                                OOkLy = 1;
                                kt = list.GetFullUrl();
                                LoggedObjectPath = list.GetFullUrl();
                                ResultNumber = 1;
                                ResultRemarks = le;
                                lj = string.Concat(bg.azd(), list.GetFullUrl(), bg.ο());
                                // rb() runs between the two assignments of ResultRemarks, and the
                                // zeros passed to AddOrUpdateItemRow record no size or timing for
                                // this entry.
                                rb();
                                ResultRemarks = le;
                                AddOrUpdateItemRow(LoggedObjectPath, ku, 0.0, 0.0, 0.0, 0.0);
                            }
                        }
                    }
                }
            }
        }

        private bool bqj
        {
            get
            {
                // True only when the external check passes, bqm is set and bqn is not.
                return __na4e095aa78f13ad9dfa25156.__nb572e6d50f507556cf64d7e2.xc3OUZ() && bqm && !bqn;
            }
        }

        /// <summary>
        /// Converts a byte count to whole kilobytes for display. Zero or negative gives 0, anything
        /// up to 1024 gives 1, and larger sizes are divided by 1024 and rounded with Math.Round's
        /// default to-even rule: 1536 gives 2, 2560 gives 2, 3584 gives 4.
        /// </summary>
        private double ToKilobyteCount(double size)
        {
            double result;
            if (size <= 0.0)
            {
                {
                    result = 0.0;
                }
            }
            else
            {
                {
                    // Written as a negated comparison, so NaN also lands here and yields 1, since
                    // NaN is neither at most 0 nor greater than 1024.
                    if (!(size > 1024.0))
                    {
                        {
                            result = 1.0;
                        }
                    }
                    else
                    {
                        {
                            result = Math.Round(size / 1024.0);
                        }
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Appends name to basePath with one separator between them. The bg.aza() separator is
        /// added only when the base is non-empty and does not already end with the bg.ү() suffix,
        /// so an empty base returns name alone.
        /// </summary>
        private string JoinPath(string basePath, string name)
        {
            var text = basePath;
            if (text != string.Empty && !text.EndsWith(bg.ү()))
            {
                {
                    text += bg.aza();
                }
            }
            text += name;
            return text;
        }

        /// <summary>
        /// Builds a five-line text block from fixed bg strings; each AppendLine adds
        /// Environment.NewLine after its line, including the last one.
        /// </summary>
        private string hk2WK()
        {
            System.Text.StringBuilder stringBuilder = null as System.Text.StringBuilder;
            try
            {
                {
                    stringBuilder = new System.Text.StringBuilder();
                    stringBuilder.AppendLine(bg.ayu());
                    stringBuilder.AppendLine(bg.ayv());
                    stringBuilder.AppendLine(bg.ayw());
                    stringBuilder.AppendLine(bg.ayx());
                    stringBuilder.AppendLine(bg.ayy());
                }
            }
            catch (System.Exception ex)
            {
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.ayz(), ex.Message);
                }
            }
            return stringBuilder.ToString();
        }

        /// <summary>
        /// Decodes percent-escaped text. Uri.UnescapeDataString is tried first; if it throws, the
        /// value is logged and HttpUtility.UrlDecode is tried, which also turns '+' into a space.
        /// If the fallback throws as well, the result is an empty string.
        /// </summary>
        private string UnescapeValue(string value)
        {
            string result = string.Empty;
            try
            {
                {
                    result = Uri.UnescapeDataString(value);
                }
            }
            catch (System.Exception ex)
            {
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.ayt(), new object[]
                    {
                        value,
                        ex.Message
                    });
                    try
                    {
                        {
                            result = HttpUtility.UrlDecode(value);
                        }
                    }
                    catch (System.Exception)
                    {
                        {
                            result = string.Empty;
                        }
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Reads and writes the it field directly, with no checks or side effects.
        /// </summary>
        public bool bqk
        {
            get
            {
                return it;
            }
            set
            {
                it = value;
            }
        }

        /// <summary>
        /// Resets the elapsed-time counters, stamps jd and HxMKR with the current local time and
        /// clears both status strings; oy below clears only the strings.
        /// </summary>
        private void ox()
        {
            jc = 0.0;
            jd = System.DateTime.Now;
            HxMKR = System.DateTime.Now;
            jf = 0.0;
            km = string.Empty;
            kn = string.Empty;
        }

        /// <summary>
        /// Clears only the status texts km and kn, leaving the time counters running.
        /// </summary>
        private void oy()
        {
            km = string.Empty;
            kn = string.Empty;
        }
    }
}
