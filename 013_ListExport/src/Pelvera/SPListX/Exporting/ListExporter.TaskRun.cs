/*
 * Exports one remote object named by a URL, and sets up, closes and reports the output of an
 * export run. ExportRemoteObject looks up the object at ObjectUrl and dispatches on its
 * RemoteObjectType to a list, folder, record or item export. It then turns the flags azp and azq
 * and the xc3OUZ check into the result fl, and picks the status text ec from fl. RunTask loads the
 * task settings into fz, copies the task files into cx, sets the name-length limits and maps fl to
 * a RunTaskResult. LogMetadata builds the field map gb and opens MetadataFileWriter, and
 * CloseExport later closes that writer, disposes currentList and lowers Complete to Incomplete
 * when taskErrorCount is above zero. Failures along the way are recorded in shared fields such as
 * gl, gk, ResultRemarks and taskErrorCount instead of being thrown.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using Pelvera.SharePoint.Remoting.RequestManagement;
using System.Linq;
using Pelvera.Common;
using Pelvera.Common.Exceptions;
using Pelvera.Common.Logging;
using Pelvera.SharePoint.Common;
using System.IO;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX;
using Pelvera.Common.Providers;
using System.Net;
using Pelvera.Common.Exceptions.SharePointExceptions;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting.ObjectManagement;
using System.Reflection;
using System.Threading.Tasks;
using System.Collections.Concurrent;
using __na963f81adc3205f5338c655e;
using RemoteSiteModel;
using ko;
using ks;
using __na125081a0ea7a5c88b26f709;
using a;
using __n56f779a0e9b78d8404703e29;
using __n5b033054c2f67ac72d56eae9;
using ___n0fed8bfc227b5fbc3746d93c;
using Pelvera.SPListX.Exporting;
using __n902e6cad8136d125afd41594;
using __n4a8d11b7e72f15473abe5737;
using __nc5b40f4aadf560ff967a4b8f;

namespace Pelvera.SPListX.Exporting
{
    public partial class ListExporter : g, IMetadataTracker, C0mct
    {
        /// <summary>
        /// Returns Break only when the final fl is InCompleteByEvalLimit or
        /// InCompleteByCancellation. Every other outcome returns None, including a caught
        /// exception. When taskMode is not b.ar.bam(), the lookup is skipped, fl keeps its earlier
        /// value, and only the closing status steps run.
        /// </summary>
        internal ProcessState ExportRemoteObject(string RootFolder)
        {
            try
            {
                iy(currentList);
                XqWYD();
                // er starts true for each call. Branches where lo(currentList) returns false set
                // it back to false, and that value later decides between b.ar.ahr() and b.ar.ahs()
                // for ec.
                er = true;
                // iw is re-run when TBRI1Z was never set or no longer matches currentList's current
                // value, so cached state follows the active connection.
                if (TBRI1Z == null || TBRI1Z != currentList.GetFullUrl())
                {
                    iw();
                }

                if (taskMode == b.ar.bam())
                {
                    // Resets the per-object state before the lookup. LoggedObjectPath and dy both
                    // start as ObjectUrl and dz starts as gc. The branches below overwrite these
                    // fields once the real object URL is known.
                    dw = b.ar.ahj();
                    dx = b.ar.ahk();
                    LoggedObjectPath = ObjectUrl;
                    dy = ObjectUrl;
                    ek = "";
                    OOkLy = 1;
                    dz = gc;
                    eh = b.ar.Ѕ();
                    ei = b.ar.Ѕ();

                    // Lrplb runs here with the freshly reset state, and again near the end after
                    // currentStepPercent is set to 100.
                    Lrplb();

                    // objectType is passed by ref, so GetObjectAtUrl both returns the object and
                    // reports its kind. The dispatch below depends only on that reported value.
                    RemoteObjectType objectType = (RemoteObjectType)0;
                    object requestObject = currentList.GetWeb().GetObjectAtUrl(ObjectUrl, ref objectType);

                    TaskRunnerEventSource.ShowServerBusy(false);

                    // ep gets b.ar.ahl() for method-based search enumeration or for types 0 and 1,
                    // and b.ar.ahm() otherwise. The type 4 and type 5 branches set ep to
                    // b.ar.ahl() again in every case.
                    if (fz.SearchRuleSettings.SearchEnumeration == SearchRuleSettings.SearchEnumerationType.SearchByMethod || objectType < (RemoteObjectType)2)
                        ep = b.ar.ahl();
                    else
                        ep = b.ar.ahm();

                    // The object type stays at the zero value it was set to above unless the
                    // lookup changes it. In that case, when failureRecorded is false, a failed status row is
                    // written and logged.
                    if (objectType == (RemoteObjectType)0)
                    {
                        // Type 1, and types 2 and 3 under any enumeration other than
                        // SearchByMethod, match no branch below. Nothing is exported for them, and
                        // fl is left as it was.
                        if (!failureRecorded)
                        {
                            // ResultNumber -700 and OOkLy 0 are set before it, kl, ja and jb run,
                            // so the row those calls write carries the failure values and the ec
                            // text from b.ar.ahn().
                            ResultNumber = -700;
                            OOkLy = 0;
                            ec = b.ar.ahn();
                            ResultRemarks = b.ar.aho();

                            it();
                            kl(LoggedObjectPath, dz, 0, 0, 0, 0);
                            ja();
                            jb();
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ahp(), objectType.ToString(), ObjectUrl);
                        }
                    }
                    else if (objectType == (RemoteObjectType)2 && fz.SearchRuleSettings.SearchEnumeration == SearchRuleSettings.SearchEnumerationType.SearchByMethod)
                    {
                        // azr and azs get the same values, 1 and 0, before the export in each of
                        // the type 2, 3, 4 and 5 branches.
                        azr = 1;
                        azs = 0;

                        // For type 2 the object must be a RemoteSiteModel.SiteList. ObjectUrl is
                        // replaced with that object's full URL, so the relative-path cut below
                        // works on the form returned by the server.
                        var eListManager = (RemoteSiteModel.SiteList)requestObject;
                        ObjectUrl = eListManager.GetFullUrl();

                        // The export runs only when lo(currentList) returns true. Otherwise dy
                        // becomes the list URL, dz is cleared, er turns false and ec becomes
                        // b.ar.wi() before it and kl write the row.
                        if (lo(currentList))
                        {
                            // The Substring removes the root prefix and the one separator
                            // character after it. With a prefix of length 20, the relative path
                            // starts at index 21. When ObjectUrl is no longer than the prefix, the
                            // relative path is empty.
                            sHOnLZ(ObjectUrl.Substring(Math.Min(ObjectUrl.Length, currentList.GetWeb().GetObjectUrl().Length + 1)),
                                gc, fz.FolderOptions.CreateRootFolder,
                                1, requestObject, RootFolder);
                        }
                        else
                        {
                            dy = currentList.GetFullUrl();
                            dz = "";
                            er = false;
                            ec = b.ar.wi();
                            it();
                            kl(LoggedObjectPath, dz, 0, 0, 0, 0);
                        }

                        // The order of the checks decides precedence. A false azp gives
                        // CouldntContinue even when azq is also true. Cancellation comes before
                        // the xc3OUZ check, and Complete is chosen only when all three checks
                        // pass.
                        if (!azp)
                            fl = ExportResult.CouldntContinue;
                        else if (azq)
                            fl = ExportResult.InCompleteByCancellation;
                        else if (!__nb572e6d50f507556cf64d7e2.xc3OUZ())
                            fl = ExportResult.InCompleteByEvalLimit;
                        else
                            fl = ExportResult.Complete;
                    }
                    else if (objectType == (RemoteObjectType)3 && fz.SearchRuleSettings.SearchEnumeration == SearchRuleSettings.SearchEnumerationType.SearchByMethod)
                    {
                        azr = 1;
                        azs = 0;

                        // For type 3 the object must be a RemoteSiteModel.LibraryFolder, and
                        // ObjectUrl is replaced with its full URL the same way as for a list.
                        var eListViewManager = (RemoteSiteModel.LibraryFolder)requestObject;
                        ObjectUrl = eListViewManager.GetFullUrl();

                        if (lo(currentList))
                        {
                            // The relative path starts one character past the length of the web
                            // URL, as in the list branch.
                            sHOnLZ(ObjectUrl.Substring(currentList.GetWeb().GetObjectUrl().Length + 1),
                                gc, fz.FolderOptions.CreateRootFolder,
                                1, requestObject, RootFolder);
                        }
                        else
                        {
                            dy = currentList.GetFullUrl();
                            dz = "";
                            er = false;
                            ec = b.ar.wi();
                            // On this path er is false, so a run with no failures later gets ec
                            // from b.ar.ahr().
                            it();
                        }

                        if (!azp)
                            fl = ExportResult.CouldntContinue;
                        else if (azq)
                            fl = ExportResult.InCompleteByCancellation;
                        else if (!__nb572e6d50f507556cf64d7e2.xc3OUZ())
                            fl = ExportResult.InCompleteByEvalLimit;
                        else
                            fl = ExportResult.Complete;
                    }
                    else if (objectType == (RemoteObjectType)4)
                    {
                        // For type 4 the object must be a RemoteSiteModel.DocumentRecord.
                        ep = b.ar.ahl();
                        var folderListItem = (RemoteSiteModel.DocumentRecord)requestObject;
                        ObjectUrl = folderListItem.GetFullUrl();

                        // et is set to true only in the type 4 and type 5 branches.
                        et = true;
                        // The name is taken from after the last b.ar.vp() separator. If the
                        // separator is absent, LastIndexOf gives -1 and the whole ObjectUrl is
                        // kept. If the last separator is at index 10, the name starts at index 11.
                        string enteredFolder = ObjectUrl.Substring(ObjectUrl.LastIndexOf(b.ar.vp()) + 1);
                        // The file-name length limit go is applied here even though the name is a
                        // folder segment, so a long folder name is cut the same way a file name
                        // would be.
                        enteredFolder = TrimFileNameIfExpected(enteredFolder);
                        // The output path is gc, then the separator, then the trimmed name. It is
                        // stored in dz as the logged target folder.
                        string rootFolder = gc + b.ar.vp() + enteredFolder;

                        azr = 1;
                        azs = 0;

                        LoggedObjectPath = ObjectUrl;
                        dy = currentList.GetFullUrl();
                        dz = rootFolder;
                        // The result fields are cleared so values left over from an earlier object
                        // do not appear in this object's row.
                        ResultNumber = 0;
                        ResultRemarks = "";
                        eb = "";
                        ec = "";

                        // When azy is false, nothing is exported and no row is written here, but
                        // fl is still worked out from azp, azq and xc3OUZ below.
                        if (azy)
                        {
                            if (lo(currentList))
                            {
                                // The call passes depth 1 and Guid.Empty as the view.
                                jv(gc, enteredFolder, 1, requestObject, System.Guid.Empty);
                            }
                            else
                            {
                                er = false;
                                dz = "";
                                ec = b.ar.wi();
                                it();
                                kl(LoggedObjectPath, dz, 0, 0, 0, 0);
                            }
                        }

                        // The reference to the looked-up object is dropped once the export has
                        // finished.
                        requestObject = null;
                        if (!azp)
                            fl = ExportResult.CouldntContinue;
                        else if (azq)
                            fl = ExportResult.InCompleteByCancellation;
                        else if (!__nb572e6d50f507556cf64d7e2.xc3OUZ())
                            fl = ExportResult.InCompleteByEvalLimit;
                        else
                            fl = ExportResult.Complete;
                    }
                    else if (objectType == (RemoteObjectType)5)
                    {
                        ep = b.ar.ahl();
                        // For type 5 the object must be a RemoteSiteModel.ExportItem. The steps
                        // that follow mirror the type 4 branch, with the file's own name used as
                        // the last path segment.
                        var fileListItem = (RemoteSiteModel.ExportItem)requestObject;
                        ObjectUrl = fileListItem.GetFullUrl();

                        et = true;
                        string enteredFile = ObjectUrl.Substring(ObjectUrl.LastIndexOf(b.ar.vp()) + 1);
                        enteredFile = TrimFileNameIfExpected(enteredFile);
                        string rootFolder = gc + b.ar.vp() + enteredFile;

                        azr = 1;
                        azs = 0;

                        LoggedObjectPath = ObjectUrl;
                        dy = currentList.GetFullUrl();
                        dz = rootFolder;
                        ResultNumber = 0;
                        ResultRemarks = "";
                        eb = "";
                        ec = "";

                        if (azy)
                        {
                            if (lo(currentList))
                            {
                                // The item is exported with its attachments, using depth 1, the
                                // flag false and Guid.Empty as the view.
                                ExportItemAndAttachments(gc, enteredFile, 1, requestObject, false, System.Guid.Empty);
                            }
                            else
                            {
                                er = false;
                                dz = "";
                                ec = b.ar.wi();
                                it();
                                kl(LoggedObjectPath, dz, 0, 0, 0, 0);
                            }
                        }

                        requestObject = null;
                        if (!azp)
                            fl = ExportResult.CouldntContinue;
                        else if (azq)
                            fl = ExportResult.InCompleteByCancellation;
                        else if (!__nb572e6d50f507556cf64d7e2.xc3OUZ())
                            fl = ExportResult.InCompleteByEvalLimit;
                        else
                            fl = ExportResult.Complete;
                    }
                }

                // Progress is published and the busy indicator cleared whether or not any branch
                // ran.
                PublishProgress();
                TaskRunnerEventSource.ShowServerBusy(false);

                // For Complete and Incomplete, any failed item (failedCount above zero) gives the
                // same text as CouldntContinue. Otherwise the text depends on er. For an fl value
                // not handled in this chain, ec is left unchanged.
                if (fl == ExportResult.Complete || fl == ExportResult.Incomplete)
                {
                    if (failedCount > 0)
                        ec = b.ar.ahq();
                    else if (!er)
                        ec = b.ar.ahr();
                    else
                        ec = b.ar.ahs();
                }
                else if (fl == ExportResult.CouldntContinue)
                {
                    ec = b.ar.ahq();
                }
                else if (fl == ExportResult.InCompleteByEvalLimit)
                {
                    ec = b.ar.aht();
                }
                else if (fl == ExportResult.InCompleteByCancellation)
                    ec = b.ar.ahu();

                // The step is shown as fully done before the final Lrplb, ja and jb calls, even
                // when the result is a break.
                currentStepPercent = 100;
                Lrplb();
                ja();
                jb();

                // Break tells the caller to stop after an evaluation limit or a cancellation. A
                // CouldntContinue result still returns None.
                if (fl == ExportResult.InCompleteByEvalLimit || fl == ExportResult.InCompleteByCancellation)
                    return ProcessState.Break;
            }
            catch (Exception ex)
            {
                // The exception is only logged. Any status step after the point of failure is
                // skipped, and the method falls through to return None.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                    b.ar.vl(), b.ar.ahp(), ex.Message);
            }

            return ProcessState.None;
        }

        /// <summary>
        /// Closes output files and connections, then downgrades the result when errors were
        /// counted. The metadata writer must be closed before currentList is disposed, because the
        /// recovery path in finally still reads currentList.
        /// </summary>
        internal override void CloseExport()
        {
            #region Logging data into output files

            try
            {
                if (MetadataFileWriter != null)
                {
                    // The flag starts true and is cleared only after every closing step has
                    // succeeded. That way the finally block runs its recovery calls whenever any
                    // of those steps threw.
                    bool isExceptionOccurred = true;
                    try
                    {
                        // The view list and the file-name list are replaced with new empty lists
                        // instead of being cleared.
                        writtenFileName = "";
                        en = new List<Pelvera.SPListX.Exporting.Model.ListViewInformation>();
                        metadataFileNames = new List<string>();
                        MetadataFileWriter.Close();
                        // The writer is set to null right after Close, so later null checks, such
                        // as the one in LogMetadata, do not close it a second time.
                        MetadataFileWriter = null;

                        gy = null;
                        // ga is cleared, disposed and set to null only when it exists. gy is set
                        // to null in every case.
                        if (ga != null)
                        {
                            ga.Clear();
                            ga.Dispose();
                            ga = null;
                        }

                        isExceptionOccurred = false;
                    }
                    catch (Exception ex)
                    {
                        // The error text is joined onto gl through JoinPath with the b.ar.ahf()
                        // prefix. Incrementing taskErrorCount makes the final check below lower a
                        // Complete result to Incomplete.
                        gl = JoinPath(gl, b.ar.ahf() + ex.Message);
                        taskErrorCount++;
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ahg(), ex.Message);
                    }
                    finally
                    {
                        if (isExceptionOccurred)
                        {
                            // These recovery calls use currentList, which is why it is disposed
                            // only later in this method.
                            iy(currentList);
                            XqWYD();
                            ja();
                            jb();
                        }
                    }
                }

                // ExportFileList(fp, fq) runs only when fr is set.
                if (fr != null)
                {
                    ExportFileList(fp, fq);
                }

                // kp runs only when fs is set.
                if (fs != null)
                {
                    kp();
                }

                // Casting to object makes this a plain reference check, so any == operator defined
                // on the list type is not used.
                if ((object)currentList != null)
                {
                    currentList.Dispose();
                    currentList = null;
                }
            }
            catch (Exception ex)
            {
                // This catch covers the whole output block. A throw from ExportFileList or kp
                // skips the remaining steps, including disposing currentList.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ahh(), b.ar.ahi(), ex.Message);
            }

            #endregion

            #region Close connections to Sources
            // Closing the connections has its own try block, so an error while writing output
            // files does not stop the source connections from being closed.
            try
            {
                // The else branch is reached only when useItemLevelSecurity is true and taskMode equals aap. There
                // it reduces to closing the search connection when taskMode differs from bam or the
                // search is not in browse mode.
                if (!useItemLevelSecurity || taskMode != b.ar.aap())
                    fz.ExportItems.CloseConnection();
                else if (!useItemLevelSecurity || taskMode != b.ar.bam() ||
                                                fz.SearchOptions.SearchBy != SearchOptions.SearchOptionsType.BrowseMode)
                    fz.SearchItems.CloseConnection();
            }
            catch (Exception ex)
            {
                // A failure to close a connection is only logged and is not counted in
                // taskErrorCount, so on its own it does not lower the result.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ahh(), ex.Message);
            }
            #endregion

            // A run that reached Complete but logged errors (taskErrorCount above zero) is reported as
            // Incomplete.
            if (fl == ExportResult.Complete && taskErrorCount > 0) fl = ExportResult.Incomplete;
        }

        /// <summary>
        /// runResult starts as InCompleteByException and keeps that value whenever an exception is
        /// caught. isScheduledRun is only read, even though it is passed by ref. The result is
        /// logged once more before it is returned.
        /// </summary>
        public RunTaskResult RunTask(string taskName, ref bool isScheduledRun)
        {
            // cw holds the task name for the whole run, and the settings lookup on the next lines
            // depends on it.
            cw = taskName;
            RunTaskResult runResult = RunTaskResult.InCompleteByException;
            #region Ensure temp directory
            try
            {
                TaskRunnerEventSource.OnTaskRunnerStatusUpdate(b.ar.ahb(), "", "", 0, 0);

                // a.u.lDpGfZ is called on cx only when a.u.pg returns false for it.
                if (!a.u.pg(cx)) a.u.lDpGfZ(cx);

                // fz is loaded from the task name and taskMode. Every later step reads its
                // settings from fz.
                fz = TaskSettings.oa(cw, taskMode);

                // Saved credentials are fetched only for scheduled runs whose source site has
                // SaveCredentials set. The same value is then stored in both da and cz.
                if (isScheduledRun && fz.SourceSite.SaveCredentials)
                {
                    da = Qen7jZ.GetProfileCredential(fz.SourceSite.DomainUserName);
                    cz = da;
                }

                // iv runs before the task files are copied into cx.
                iv();
                // File.Copy without the overwrite argument throws when the target already exists.
                // That exception is caught below and leaves runResult at InCompleteByException.
                System.IO.File.Copy(fz.GetTaskFilePath(), cx + b.ar.ahc());
                // The options file is optional and is copied only when it exists. The task file is
                // always copied.
                if (System.IO.File.Exists(fz.GetOptionsFilePath()))
                    System.IO.File.Copy(fz.GetOptionsFilePath(), cx + b.ar.ahd());
                #endregion

                #region Set Output File Name/Directory/Directory Name Convention

                // A limit of zero or less turns trimming off. For example,
                // MaxAllowedFileNameLength 0 makes gn false, so TrimFileNameIfExpected only trims
                // whitespace.
                go = fz.FileOptions.MaxAllowedFileNameLength;
                gn = go > 0;
                gq = fz.FolderOptions.MaxAllowedFolderNameLength;
                gp = gq > 0;

                #endregion
                // hb is cleared after beginExport returns. LogMetadata checks object ids against
                // hb, so each run starts with it empty.
                beginExport();
                hb.Clear();

                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ahe(), fl.ToString());

                // Incomplete maps to InCompleteByException, the same as CouldntContinue. An fl
                // value not listed here keeps the default InCompleteByException.
                if (fl == ExportResult.Complete) runResult = RunTaskResult.CompletedWithSuccess;
                else if (fl == ExportResult.CouldntContinue || fl == ExportResult.Incomplete) runResult = RunTaskResult.InCompleteByException;
                else if (fl == ExportResult.InCompleteByEvalLimit) runResult = RunTaskResult.InCompleteByEvalLimit;
                else if (fl == ExportResult.InCompleteByCancellation) runResult = RunTaskResult.InCompleteByCancellation;

                // es is set only when the run reaches this point without an exception.
                es = true;
                currentStepPercent = 100;
                Lrplb();
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ahe(), taskName, ex.Message);
            }

            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ahe(), runResult.ToString());
            return runResult;
        }

        /// <summary>
        /// Sets the cancel flag and signals _eventSource. The method returns false whether or not the
        /// signal succeeds.
        /// </summary>
        public bool CancelTask()
        {
            try
            {
                // dg is set before the signal, so the cancel flag stays set even when signalling
                // throws.
                dg = true;
                _eventSource.__nb06bdf2b71adef520bb5f375(false);
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message);
                return false;
            }
            return false;
        }

        /// <summary>
        /// The default is the current Windows domain and user joined by b.ar.μ(). Credentials that
        /// carry a user name replace it.
        /// </summary>
        private string GetNetworkPath(ICredentials networkCredentials)
        {
            string sharedNetworkPath = Environment.UserDomainName + b.ar.μ() + Environment.UserName;
            try
            {
                if (networkCredentials != null)
                {
                    // The cast throws for any ICredentials that is not a NetworkCredential. The
                    // catch then logs the error and the environment-based default is returned.
                    System.Net.NetworkCredential networkCredential = ((System.Net.NetworkCredential)networkCredentials);
                    // Domain and user name together come first. A user name alone is used as it
                    // is, whether or not it contains b.ar.xc(), so the two later branches give the
                    // same value.
                    if (!string.IsNullOrEmpty(networkCredential.Domain) && !string.IsNullOrEmpty(networkCredential.UserName))
                        sharedNetworkPath = networkCredential.Domain + b.ar.μ() + networkCredential.UserName;
                    else if (!string.IsNullOrEmpty(networkCredential.UserName) && networkCredential.UserName.Contains(b.ar.xc()))
                        sharedNetworkPath = networkCredential.UserName;
                    else if (!string.IsNullOrEmpty(networkCredential.UserName))
                        sharedNetworkPath = networkCredential.UserName;
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.aha(), ex.Message);
            }
            return sharedNetworkPath;
        }
    
        /// <summary>
        /// Splits at the last b.ar.aex() occurrence so only the base name is shortened and the
        /// extension is kept. For example, with go 10 and a 4-character extension, the base is cut
        /// to 6 characters. If go minus the extension length is zero or less, TrimValue leaves the
        /// base as it is.
        /// </summary>
        private string TrimFileNameIfExpected(string fileName)
        {
            string trimmedFileName = fileName;
            string extension = "";
            if (trimmedFileName.IndexOf(b.ar.aex()) >= 0)
            {
                extension = trimmedFileName.Substring(trimmedFileName.LastIndexOf(b.ar.aex()));
                trimmedFileName = trimmedFileName.Substring(0, trimmedFileName.LastIndexOf(b.ar.aex()));
            }

            if (gn)
                trimmedFileName = TrimValue(trimmedFileName, go - extension.Length);

            // The base is trimmed before the extension is added back, and the joined result is
            // trimmed again.
            trimmedFileName = trimmedFileName.Trim() + extension;
            return trimmedFileName.Trim();
        }
   
        /// <summary>
        /// Uses the folder limit gq only when gp is set. Whitespace is trimmed in every case.
        /// </summary>
        private string TrimFolderNameIfExpected(string folderName)
        {
            string trimmedFolderName = folderName;
            if (gp)
                trimmedFolderName = TrimValue(trimmedFolderName, gq);
            return trimmedFolderName.Trim();
        }

        /// <summary>
        /// Returns the value unchanged when it already fits or when length is zero or negative. For
        /// example, "abcdef" with length 4 gives "abcd".
        /// </summary>
        private string TrimValue(string value, int length)
        {
            if (value.Length <= length || length <= 0)
                return value;
            return value.Substring(0, length);
        }

        /// <summary>
        /// Opens the batch spreadsheet through ExportItems and returns true only on success. Every
        /// failure path leaves its reason in gk. A thrown exception also increments the error count
        /// taskErrorCount.
        /// </summary>
        private bool CreateSpreadsheet()
        {
            #region Create/open sheet

            try
            {
                // sg is given the batch file and sheet names and returns the opened sheet in fn. A
                // false return leads to gk being set to b.ar.agv() and a log entry, without
                // incrementing taskErrorCount.
                if (fz.ExportItems.sg(fz.BatchOptions.BatchFileName,
                    fz.BatchOptions.BatchSheetName, out fn))
                {
                    gk = b.ar.Ї();
                    return true;
                }
                gk = b.ar.agv();
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.agw(), b.ar.agx());
            }
            catch (Exception ex)
            {
                taskErrorCount++;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.agy(), ex.Message);
                // When the batch file does not exist, gk gets the fixed text from b.ar.agz().
                // Otherwise it gets the trimmed exception message.
                if (!System.IO.File.Exists(fz.BatchOptions.BatchFileName)) gk = b.ar.agz();
                else gk = ex.Message.Trim();
            }
            #endregion

            return false;
        }

        /// <summary>
        /// Looks up ListUrl first through the manager built for it. Only when that returns null
        /// does it fall back to the request manager's own lookup. On error it returns null and
        /// records the reason in ResultRemarks.
        /// </summary>
        private object GetRequestObject(String ListUrl, RemoteConnection.WebConnection requestManager, ref RemoteObjectType objectType)
        {
            object requestObject = null;
            try
            {
                // objectType is reset first, so any failure leaves it at 0, the value
                // ExportRemoteObject treats as not found.
                objectType = (RemoteObjectType)0;
                string eListManagersTempFileName = string.Empty;

                currentWeb = requestManager.ConnectToWeb(ListUrl, ref eListManagersTempFileName);

                requestObject = currentWeb.GetObjectAtUrl(ListUrl, ref objectType);

                if (requestObject == null)
                {
                    // The fallback lookup runs through the object returned by the request
                    // manager's __n54c1ce1ba6fc50634c15c081 call, with the same URL and the same
                    // objectType.
                    requestObject = requestManager.__n54c1ce1ba6fc50634c15c081().GetObjectAtUrl(ListUrl, ref objectType);
                }
            }
            catch (System.Web.Services.Protocols.SoapException ex)
            {
                // For a SOAP fault, the server's detail text is kept in ResultRemarks instead of
                // the general message.
                ResultRemarks = ex.Detail.InnerText;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.agt(), b.ar.agu(), ListUrl, ResultRemarks, ex.Message);
            }
            catch (Exception ex)
            {
                ResultRemarks = ex.Message;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.agt(), b.ar.agu(), ListUrl, ex.Message);
            }
            finally
            {
                // currentWeb is always disposed and set to null here, so it never outlives this call.
                if ((object)currentWeb != null)
                {
                    currentWeb.Dispose();
                    currentWeb = null;
                }
            }
            return requestObject;
        }

        /// <summary>
        /// Builds the field map gb for the given view, or for the whole list when ViewId is empty.
        /// When metadata output is enabled, it then opens the metadata writer MetadataFileWriter and records
        /// the file in en and metadataFileNames.
        /// </summary>
        private void LogMetadata(RemoteSiteModel.SiteList eListManager, System.Guid ViewId)
        {
            // viewScope.Bmtde starts as null and ends as the view's name when the view exists, or
            // as empty when it does not. When no view id is given it stays null. Null and empty
            // both lead to the name format without a view part, and both show as an empty
            // ViewName.
            ai viewScope = new ai();
            viewScope.parentExporter = this;
            viewScope.Bmtde = null;
            List<MetadataColumn> availableColumnsList = new List<MetadataColumn>();
            ListViewInformation listViewInformation = new ListViewInformation();
            if (!ViewId.Equals(System.Guid.Empty))
            {
                RemoteSiteModel.ListViewInfo eView = null;
                // The view is used only when the view collection reports that it holds ViewId.
                if (eListManager.woNtw().ALLRTZ(ViewId))
                {
                    eView = eListManager.woNtw().GetByInternalNameOrTitle(ViewId);
                    viewScope.Bmtde = eView.BYp5WZ();
                    List<RemoteSiteModel.RemoteListField> viewFields = new List<RemoteSiteModel.RemoteListField>();
                    gb = new Hashtable();
                    // gb keeps the first field for each internal name. viewFields and
                    // availableColumnsList add every field, duplicates included.
                    foreach (RemoteSiteModel.RemoteListField field in eView.GetViewFields())
                    {
                        viewFields.Add(field);
                        if (!gb.Contains(field.GetInternalName()))
                        {
                            gb.Add(field.GetInternalName(), new ac(field));
                        }
                        availableColumnsList.Add(new MetadataColumn(field));
                    }
                    // ColumnSet is rebuilt from the view's fields only, so later column reads
                    // follow this view.
                    ColumnSet = new ColumnCollectionView(eListManager, viewFields.AsReadOnly());
                }
                else
                {
                    // An unknown view id falls back to the fields already in ColumnSet and forces
                    // file-name-mask naming. No entries are added to availableColumnsList on this
                    // path.
                    fz.Metadata.MetadataFileNameMaskSelection = MetadataOptions.MetadataFileNameConventions.UseFileNameMask;
                    viewScope.Bmtde = string.Empty;

                    gb = new Hashtable();
                    foreach (RemoteSiteModel.RemoteListField field in ColumnSet.azk)
                    {
                        if (!gb.Contains(field.GetInternalName()))
                        {
                            gb.Add(field.GetInternalName(), new ac(field));
                        }
                    }
                }
            }
            else
            {
                // With no view, ColumnSet is refreshed from currentList before its fields are read.
                InitializeExport(currentList, ref ColumnSet, false);

                gb = new Hashtable();
                foreach (RemoteSiteModel.RemoteListField field in ColumnSet.azk)
                {
                    if (!gb.Contains(field.GetInternalName()))
                    {
                        gb.Add(field.GetInternalName(), new ac(field));
                    }
                    availableColumnsList.Add(new MetadataColumn(field));
                }
            }

            // The field map above is built whether or not a metadata file is wanted. Only the file
            // setup below depends on CreateMetadataFile.
            if (fz.Metadata.CreateMetadataFile)
            {
                try
                {
                    #region Creating Metadata File
                    // With UseListPathForMetadata, the export path in fz is overwritten with gc.
                    // That change stays in fz for the rest of the run.
                    if (fz.Metadata.UseListPathForMetadata)
                        fz.Metadata.MetadataFileExportPath = gc;

                    if (!a.u.pg(fz.Metadata.MetadataFileExportPath) && fz.Metadata.CreateUnavailableFolder)
                        a.u.lDpGfZ(fz.Metadata.MetadataFileExportPath);

                    // If the folder is still missing after the optional create, no writer is
                    // opened and gl gets the text from b.ar.agq().
                    if (a.u.pg(fz.Metadata.MetadataFileExportPath))
                    {
                        // Any writer left open from an earlier view is closed before a new one is
                        // made.
                        if (MetadataFileWriter != null) { MetadataFileWriter.Close(); MetadataFileWriter = null; }

                        try
                        {
                            aj fileScope = new aj();
                            fileScope.BtMNGZ = viewScope;

                            // CSV, MDB and XML each have a single writer type. XLSX chooses
                            // between two writers, as described below.
                            switch (fz.Metadata.MetadataFileFormat)
                            {
                                case MetadataOptions.MetadataFileType.CSV: MetadataFileWriter = new ab((IMetadataTracker)this); break;
                                case MetadataOptions.MetadataFileType.MDB: MetadataFileWriter = new AccessExporter((IMetadataTracker)this); break;
                                // The XLSX writer XlsxMetadataWriter is used only in the bam mode with search
                                // buffering off. Every other XLSX case uses Mou8UZ.
                                case MetadataOptions.MetadataFileType.XLSX: if (taskMode == b.ar.bam() && !fz.SearchRuleSettings.EnableSearchBuffering)
                                        MetadataFileWriter = new XlsxMetadataWriter((IMetadataTracker)this); else MetadataFileWriter = new Mou8UZ(this); break;
                                case MetadataOptions.MetadataFileType.XML: MetadataFileWriter = new NaK7n((IMetadataTracker)this); break;
                            }
                            // With a view, the name is formatted from the list name, the list id
                            // and kb of the view name. Without one, only the list name and id are
                            // used.
                            fileScope.metadataFileName = string.Empty;
                            if (!String.IsNullOrEmpty(viewScope.Bmtde))
                                fileScope.metadataFileName = String.Format(b.ar.ags(), eListManager.BYp5WZ(), eListManager.GetObjectId(), kb(viewScope.Bmtde));
                            else
                                fileScope.metadataFileName = String.Format(b.ar.agl(), eListManager.BYp5WZ(), eListManager.GetObjectId());

                            // The timestamp formatted with b.ar.adx() is added after the view
                            // part, so appended runs only reopen a file whose name matches
                            // exactly.
                            if (fz.Metadata.TagTimeStampMetadataFile)
                                fileScope.metadataFileName = String.Format(b.ar.aeu(), fileScope.metadataFileName, System.DateTime.Now.ToString(b.ar.adx()));

                            // currentWeb is read here, so it must be set at this point.
                            // GetRequestObject leaves it null when it returns. Parallel.Invoke
                            // with a single action runs fileScope.uh and waits for it to finish.
                            if (currentWeb.__n3bb7b983834f2523ff7a01f9() && fz.PermissionOptions.CreateMembersipFile &&
                                fz.PermissionOptions.ExportPermission)
                            {
                                if (!hb.Contains(eListManager.GetObjectId().ToString()))
                                {
                                    Parallel.Invoke(new System.Action(fileScope.uh));
                                }

                            }

                            // The full path is formatted from the export folder, the file name and
                            // the format enum value. It is used only to check whether the file
                            // already exists.
                            string metadataFileNameWithPath = string.Format(b.ar.agm(), fz.Metadata.MetadataFileExportPath, fileScope.metadataFileName, fz.Metadata.MetadataFileFormat);
                            // Appending needs both the AppendMetadataFile setting and an existing
                            // file. In that case the field definition file is rebuilt only for the
                            // XML format.
                            if (fz.Metadata.AppendMetadataFile && System.IO.File.Exists(metadataFileNameWithPath))
                            {
                                MetadataFileWriter.Open(fz.Metadata.MetadataFileExportPath, fileScope.metadataFileName, eListManager.BYp5WZ(), System.IO.FileMode.Append, true, fz.GetTaskType());
                                ke(eListManager);
                                if (fz.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XML)
                                {
                                    d xmlMgr = new d(ColumnSet.Vhpkg, fz.Metadata.MetadataFileExportPath, fileScope.metadataFileName);
                                    xmlMgr.ExportAll();
                                    xmlMgr.SaveDocument();
                                }
                            }
                            else
                            {
                                // FileMode.CreateNew starts a new file. The writer's azn and
                                // resumeRowNumber both restart at 1.
                                MetadataFileWriter.Open(fz.Metadata.MetadataFileExportPath, fileScope.metadataFileName, eListManager.BYp5WZ(), System.IO.FileMode.CreateNew, true, fz.GetTaskType());
                                MetadataFileWriter.azn = 1;
                                resumeRowNumber = 1;
                                ke(eListManager);
                                string metadataFileTitle = null;
                                em = MetadataFileWriter.FileName;
                                if (!string.IsNullOrEmpty(listsettingspagelink_pp))
                                {
                                    // When the м separator is absent, IndexOf gives -1 and the +1
                                    // keeps the whole listsettingspagelink_pp string. The part from the last agn
                                    // occurrence onward is then removed.
                                    metadataFileTitle = listsettingspagelink_pp.Substring(listsettingspagelink_pp.IndexOf(b.ar.м()) + 1);
                                    var indexOfExtension = metadataFileTitle.LastIndexOf(b.ar.agn());
                                    if (indexOfExtension > -1)
                                    {
                                        metadataFileTitle = metadataFileTitle.Remove(indexOfExtension);
                                    }
                                }
                                // The row records the list URL, the writer's file name, the base
                                // name, the view id and the title. The title stays null when
                                // listsettingspagelink_pp is empty.
                                UpsertResultRow(eListManager.GetFullUrl(), MetadataFileWriter.FileName, fileScope.metadataFileName, ViewId, metadataFileTitle);
                                // In this new-file path, the field definition XML is written only
                                // when ExportFieldDefinitionXmlFile is set, whatever the metadata
                                // format.
                                if (fz.Metadata.ExportFieldDefinitionXmlFile)
                                {
                                    d xmlMgr = new d(ColumnSet.Vhpkg, fz.Metadata.MetadataFileExportPath, fileScope.metadataFileName);
                                    xmlMgr.ExportAll();
                                    xmlMgr.SaveDocument();
                                }

                            }
                            // writtenFileName, the view entry in en and metadataFileNames all use
                            // the writer's FileName rather than the formatted base name.
                            writtenFileName = MetadataFileWriter.FileName;

                            listViewInformation.AvailableColumns = availableColumnsList;
                            listViewInformation.MetadataPath = MetadataFileWriter.FileName;
                            listViewInformation.ViewName = (viewScope.Bmtde == null) ? string.Empty : viewScope.Bmtde;
                            // A view entry is added only when no entry already in en matches
                            // viewScope.ug. metadataFileNames gets the name every time, so it can
                            // hold repeats.
                            if (!en.Exists(viewScope.ug))
                            {
                                en.Add(listViewInformation);
                            }
                            metadataFileNames.Add(MetadataFileWriter.FileName);
                            // ez is incremented once for each writer opened successfully, and gl
                            // is then set to ds.
                            ez++;
                            gl = ds;

                            // jn runs for the list only when permission export is on and hb does
                            // not yet hold the list's id.
                            if (currentWeb.__n3bb7b983834f2523ff7a01f9() && fz.PermissionOptions.ExportPermission)
                            {
                                 if (!hb.Contains(eListManager.GetObjectId().ToString()))
                                {
                                    jn(eListManager);
                                }
                            }
                            // When permission export is requested but currentWeb reports false, ee
                            // records a notice built from the currentWeb value instead.
                            if (!currentWeb.__n3bb7b983834f2523ff7a01f9() && fz.PermissionOptions.ExportPermission)
                            {
                                ee = b.ar.ago() +
                                    currentWeb.GetObjectVersion().GetServerFamily().ToString()
                                    + b.ar.agp();
                            }
                        }
                        catch (Exception ex)
                        {
                            // This inner catch only stores the message in gl. Errors from the
                            // folder steps outside it are also logged by the outer catch.
                            gl = ex.Message;
                        }
                    }
                    else gl = b.ar.agq();
                    #endregion
                }
                catch (Exception ex)
                {
                    gl = ex.Message;
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.agf(), b.ar.agr(),
                                                    fz.Metadata.MetadataFileExportPath, ex.Message);
                }
            }
        }
    }
}
