/*
 * Imports rows from a source listing into a destination library, one row at a time, by reading
 * each row into a FolderQuery and walking the local path it names. RunImport opens the source
 * before any row is read. If the path in FormatSource.cwx matches the ImportMessages.щ() suffix,
 * it uses an OpenXmlManager; otherwise it uses a FileStream and StreamReader. It then loads
 * optional lookup data, reads rows 1 to fj, and passes each accepted query to ImportFolder or
 * ImportPath, reporting progress after each. ImportPath dispatches on whether the query's Title is
 * an existing file, an existing directory, blank, or none of these. It builds parent folders from
 * slash-separated segments and calls itself once per child file and subfolder. Instance state such
 * as dy, libraryIdentity and _isTaskValidationRun is shared across these calls. The static
 * FormatSource readers opened here are closed in RunImport's finally, and FormatSource.MXdFNZ runs
 * last.
 */
namespace App.Importing
{
    using Export.Data;
    using Microsoft.SharePoint.Client;
    using Microsoft.Win32;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Drawing;
    using System.IO;
    using System.Linq;
    using System.Runtime.CompilerServices;
    using System.Security;
    using System.Web;
    using System.Windows.Forms;
    using System.Windows.Forms.VisualStyles;
    using Pelvera.Dockit.Importing.ProcessManagement;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.Windows.Application.Data;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.Windows.Parser;

    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, IImportStatus, IFolderImporter
    {
      // Methods
      private void RunImport()
      {
          // The outer try covers opening the source and the lookup load, so a failure there ends
          // the whole run after one log line. The finally still closes whatever was opened. Errors
          // inside a single row are caught inside the loop, so one bad row does not stop the rows
          // after it.
          try
          {
              // The suffix test is case-insensitive under the invariant culture. The
              // OpenXmlManager is stored both in this.er and in FormatSource.cwv, and the finally
              // closes it through this.er.
              if (FormatSource.cwx.EndsWith(ImportMessages.щ(), StringComparison.InvariantCultureIgnoreCase))
              {
                  this.er = new OpenXmlManager();
                  this.er.Initialize(FormatSource.cwx, FormatSource.cwy);
                  this.er.IsPreparation = false;
                  FormatSource.cwv = this.er;
              }
              else
              {
                  // FileShare.ReadWrite allows the file to be opened even while another process
                  // holds it open for writing. The StreamReader wraps this stream, so both are set
                  // up before any row is read.
                  FormatSource.cww = new FileStream(FormatSource.cwx, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                  FormatSource.UtKj0Z = new StreamReader(FormatSource.cww);
              }
              // When bOaGt is set, the lookup data used later in the row loop (Aq6Ff and aju) is
              // loaded once here from a source name chosen by _isTaskValidationRun, before any row is read.
              if (this.bOaGt)
              {
                  // Both branches below overwrite this value, so the empty start value never
                  // reaches Ueyee.
                  string sourceName = string.Empty;
                  if (this._isTaskValidationRun)
                  {
                      sourceName = FormatSource.bhgXsZ;
                  }
                  else
                  {
                      sourceName = FormatSource.__n7ed042d174f5ea195d900c1f();
                  }
                  FormatSource.Ueyee(sourceName);
              }
              this.cy = 0;
              // Row indexes are one-based and inclusive, so rows 1 to fj are read, and no row runs
              // when fj is zero or less. For example, fj = 3 reads rows 1, 2 and 3. The index i
              // also becomes query.MaxItems, which ImportPath later reads as the row number, and
              // for the boa method it selects entry i - 1 of Aq6Ff.
              for (int i = 1; i <= this.fj; i++)
              {
                  // These are reset on every iteration so a previous row's flag or count never
                  // carries over. When bOaGt is off they keep these defaults, and versionsCount 0
                  // is what aju would receive if it were called.
                  bool useAuthor = false;
                  int versionsCount = 0;
                  this.fv = DateTime.Now;
                  this.RXeRw = string.Empty;
                  DataRow sourceRow = null;
                  FolderQuery query = null;
                  try
                  {
                      // A new query is made for each row. MaxItems carries the row index and
                      // IncludeHidden starts true before ReadRowIntoState fills the remaining
                      // fields by ref.
                      query = new FolderQuery();
                      query.MaxItems = i;
                      query.IncludeHidden = true;
                      // CanImportFiles is checked before every row. When it is false the loop
                      // breaks rather than continuing, so all remaining rows are skipped after a
                      // single log line naming the current index.
                      if (!this.CanImportFiles)
                      {
                          ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsy(), new object[] { ImportMessages.bov(), i });
                          break;
                      }
                      // If reading the row throws, the error is logged with the index and message.
                      // sourceRow stays null, so the null check below skips the row with no
                      // further log or progress report.
                      try
                      {
                          sourceRow = this.ReadRowByIndex(i);
                      }
                      catch (Exception exception)
                      {
                          ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsy(), new object[] { ImportMessages.bsz(), i, exception.Message });
                      }
                      if (sourceRow != null)
                      {
                          if (this.bOaGt)
                          {
                              // The author/version filter runs only when bOaGt is set and Method
                              // is ң or boa. For ң, both values come from columns of the row
                              // itself. For boa, they come by position from the Aq6Ff data that
                              // Ueyee loaded before the loop.
                              if ((this.Method == ImportMessages.ң()) || (this.Method == ImportMessages.boa()))
                              {
                                  try
                                  {
                                      if (this.Method == ImportMessages.ң())
                                      {
                                          // An empty bco cell counts as true; otherwise bool.Parse
                                          // must see "true" or "false" in any case. For example,
                                          // "" gives true, "False" gives false and the row is
                                          // skipped, while "yes" throws. In that case the catch
                                          // below logs it and useAuthor stays false, but the skip
                                          // check inside the try is never reached, so the row is
                                          // still imported.
                                          useAuthor = string.IsNullOrEmpty(sourceRow[ImportMessages.bco()].ToString()) || bool.Parse(sourceRow[ImportMessages.bco()].ToString());
                                          // TryParse leaves versionsCount at 0 when the cell is
                                          // not an integer, and that 0 is later passed to aju.
                                          int.TryParse(sourceRow[ImportMessages.φ()].ToString(), out versionsCount);
                                      }
                                      else if (this.Method == ImportMessages.boa())
                                      {
                                          // ElementAt walks Aq6Ff in its enumeration order, so row
                                          // 1 takes the first entry. The key becomes the version
                                          // count and the first string of the value is parsed as
                                          // the flag. A failed TryParse yields false, which skips
                                          // the row. If Aq6Ff has fewer than i entries, ElementAt
                                          // throws; the catch logs it and the row continues to
                                          // import with the defaults.
                                          KeyValuePair<int, string[]> versionEntry = FormatSource.Aq6Ff.ElementAt(i - 1);
                                          versionsCount = versionEntry.Key;
                                          bool.TryParse(versionEntry.Value[0], out useAuthor);
                                      }
                                      // A false flag logs the row number between the brr and brs
                                      // texts and reports progress with 0 in the Migration state.
                                      // It then continues to the next row without reading this one
                                      // into the query.
                                      if (!useAuthor)
                                      {
                                          ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsy(), ImportMessages.brr() + i + ImportMessages.brs());
                                          if (this._isTaskValidationRun)
                                          {
                                              this.ReportProgress(ImportMessages.bpa(), 0L, UIUpdateState.Migration);
                                          }
                                          else
                                          {
                                              this.ReportProgress(ImportMessages.bpb(), 0L, UIUpdateState.Migration);
                                          }
                                          continue;
                                      }
                                  }
                                  catch (Exception exception2)
                                  {
                                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsy(), new object[] { ImportMessages.bru(), i, exception2.Message });
                                  }
                              }
                          }
                          // The order matters. ReadRowIntoState fills the query from the row
                          // first, then ImportLibraryLocation works on the same query, both by
                          // ref. The && means ImportLibraryLocation is not called when the first
                          // step fails, and a row failing either step gets no progress report.
                          if (this.ReadRowIntoState(sourceRow, ref query) && this.ImportLibraryLocation(ref query))
                          {
                              if (this.Method == ImportMessages.һ())
                              {
                                  this.ImportFolder(query);
                              }
                              else
                              {
                                  if (this.bOaGt)
                                  {
                                      // dy is refreshed from aju with this row's version count
                                      // just before ImportPath, which looks paths up in it to skip
                                      // files or suppress folder record lines. Without bOaGt it
                                      // keeps whatever value it had before.
                                      this.dy = FormatSource.aju(versionsCount);
                                  }
                                  this.ImportPath(query);
                              }
                              // When GetTaskType equals һ, progress reports the row index i in the
                              // Updating state. Otherwise it reports 0 in the Migration state.
                              // _isTaskValidationRun picks which message text is sent in each
                              // case.
                              if (FormatSource.GetTaskType() == ImportMessages.һ())
                              {
                                  if (this._isTaskValidationRun)
                                  {
                                      this.ReportProgress(ImportMessages.bpa(), (long) i, UIUpdateState.Updating);
                                  }
                                  else
                                  {
                                      this.ReportProgress(ImportMessages.bta(), (long) i, UIUpdateState.Updating);
                                  }
                              }
                              else if (this._isTaskValidationRun)
                              {
                                  this.ReportProgress(ImportMessages.bpa(), 0L, UIUpdateState.Migration);
                              }
                              else
                              {
                                  this.ReportProgress(ImportMessages.bpb(), 0L, UIUpdateState.Migration);
                              }
                          }
                      }
                  }
                  catch (Exception exception3)
                  {
                      // Any uncaught error in this row, including one from ImportFolder or
                      // ImportPath, is logged here and the loop moves on to row i + 1.
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsy(), new object[] { ImportMessages.btb(), exception3.Message });
                  }
              }
          }
          catch (Exception exception4)
          {
              ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsy(), exception4.Message);
          }
          finally
          {
              // Each handle is closed only if it was created. The reader is closed before the
              // stream; closing a StreamReader made with this constructor also closes the
              // FileStream under it.
              if (this.er != null)
              {
                  this.er.Close();
              }
              if (FormatSource.UtKj0Z != null)
              {
                  FormatSource.UtKj0Z.Close();
              }
              if (FormatSource.cww != null)
              {
                  FormatSource.cww.Close();
              }
              // MXdFNZ runs on every exit path, after the source handles are closed.
              FormatSource.MXdFNZ();
          }
      }

      /// <summary>
      /// Imports the single local path named by query.Title, unpacking the query into locals and
      /// then taking one of four branches. An existing file is named, placed under any Suffix
      /// folders, and passed to ProcessFile and iatfD. An existing directory gets its folder item,
      /// then one child query per file and subfolder, each passed back to this method. A blank path
      /// only creates the Suffix folders. Any other path is logged as an entry with priority -100.
      /// Each stage has its own try, so most failures are logged and the method either returns or
      /// carries on with the values it has.
      /// </summary>
      private void ImportPath(FolderQuery query)
      {
          bool createFoldersRecursive = false;
          bool flag2 = true;
          bool nameValid = false;
          bool isSecurityChanged = false;
          int num3 = 0;
          string path = string.Empty;
          string folderName = string.Empty;
          string str3 = string.Empty;
          string directoryRelativeUrl = string.Empty;
          string str5 = string.Empty;
          string destinationRelativeUrl = string.Empty;
          string str7 = string.Empty;
          string msg = string.Empty;
          string property = string.Empty;
          string str50 = string.Empty;
          string str51 = string.Empty;
          CallContext context = null;
          FolderQuery current = null;
          ItemInfo entry = null;
          ContentItem e = null;
          FolderTraversalOption defaultValue = FolderTraversalOption.AllFilesAndFolders;
          Dictionary<string, object> migrationProperties = null;
          try
          {
              // Title is the local path, Pattern seeds the parent URL that names are appended to,
              // and Suffix holds slash-separated extra folder segments. Options is the parent
              // item, MaxItems is the row number, IsRecursive decides whether a directory's own
              // folder is created, and IncludeHidden is passed on as the security flag.
              current = query;
              path = current.Filter;
              folderName = current.Title;
              str3 = current.Folder;
              createFoldersRecursive = current.IsRecursive;
              num3 = current.MaxItems;
              directoryRelativeUrl = current.Pattern;
              defaultValue = current.Traversal;
              isSecurityChanged = current.IncludeHidden;
              e = current.Options;
              str5 = current.Prefix;
              destinationRelativeUrl = current.Suffix;
              str7 = current.SortField;
              property = current.Summary;
              // entry is the error line written by WriteEntryLine when a stage fails. Priority
              // holds a negative code for each failure: -41 for an invalid file name, -31 or -32
              // when a parent segment cannot be imported for a file or folder, and -100 for a path
              // that is neither a file nor a directory.
              entry = new ItemInfo();
              entry.Modified = DateTime.Now;
              entry.Name = folderName;
              entry.Description = str3;
              entry.Size = num3;
              migrationProperties = new Dictionary<string, object>();
              this.fv = DateTime.Now;
              string str10;
              string str11;
              string str12;
              double fileRecordSize;
              ContentFile filePath;
              int num5;
              ContentItem functionMM;
              ContentItem functionMinFile;
              DirectoryInfo folder;
              string str37;
              string str38;
              string str39;
              FileInfo[] files;
              FolderQuery fileQuery;
              DirectoryInfo[] directories;
              FolderQuery folderQuery;
              string directoryUrl;
              if (System.IO.File.Exists(folderName))
              {
                  // A file whose path maps to a value above zero in dy is skipped with no record
                  // line or log. For example, dy[path] = 2 skips it, while 0 or a missing key lets
                  // it import.
                  if (this.bOaGt && (this.dy != null))
                  {
                      if (this.dy.ContainsKey(folderName))
                      {
                          num5 = this.dy[folderName];
                          if (num5 > 0)
                          {
                              return;
                          }
                      }
                  }
                  // The record line is written before the system-file check, so a file that is
                  // then skipped as a system file still has a record line.
                  this.WriteRecordLine(num3, folderName, str3, DateTime.Now);
                  str10 = string.Empty;
                  str11 = string.Empty;
                  str12 = string.Empty;
                  fileRecordSize = 0.0;
                  filePath = null;
                  try
                  {
                      // The size is taken first because both the system-file count and the failure
                      // counts need it. If FileInfo or IsSystemFile throws, the size stays 0.0 and
                      // the file is treated as not a system file and continues.
                      fileRecordSize = this.BytesToKilobytes(new FileInfo(folderName).Length);
                      if (this.IsSystemFile(folderName))
                      {
                          this.CountFolderItem(num3, this.libraryIdentity.GetFullUrl(), fileRecordSize);
                          ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { num3, folderName, ImportMessages.bsb() });
                          return;
                      }
                  }     
                  catch (Exception exception)
                  {
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bsc(), folderName, exception.Message });
                  }
                  // CanImportFiles is checked again for every path, so clearing it stops a
                  // recursive walk at the next file or folder reached.
                  if (!this.CanImportFiles)
                  {
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bsd(), ImportMessages.bov(), num3 });
                      return;
                  }
                  try
                  {
                      context = new CallContext();
                      // The short name is the text after the last occurrence of bdq(). When bdq()
                      // is absent, LastIndexOf returns -1 and the + 1 gives 0, so the whole path
                      // is kept.
                      str10 = folderName.Substring(folderName.LastIndexOf(ImportMessages.bdq()) + 1);
                      migrationProperties = this.GetDataRowValues(folderName, path, num3, false);
                      // BuildFileName reports validity and a message through nameValid and msg. An
                      // invalid name writes a -41 entry and returns before any folder is created.
                      // If this block throws, the catch only logs it, so the method carries on
                      // with whatever str11 holds.
                      str11 = this.BuildFileName(folderName, str10, str5, str7, migrationProperties, ref nameValid, ref msg);
                      if (!nameValid)
                      {
                          entry.Priority = -41;
                          if (this._isTaskValidationRun)
                          {
                              entry.Tag = ImportMessages.boy();
                          }
                          else
                          {
                              entry.Tag = ImportMessages.boz();
                          }
                          entry.Category = msg;
                          this.CountFileItem(num3, this.libraryIdentity.GetFullUrl(), fileRecordSize);
                          this.WriteEntryLine(entry);
                          return;
                      }
                  }    
                  catch (Exception exception2)
                  {
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bse(), folderName, exception2.Message });
                  }
                  try
                  {
                      // For methods ю and boa, each Suffix segment is located under the current
                      // parent and passed to ImportItem. For example, with Suffix "A/B" and
                      // Pattern "/lib", A is looked up at "/lib" + bow() + its built name, and
                      // then B is looked up under A's RelativeUrl. A failed segment writes a -31
                      // entry, counts the file, and returns.
                      if ((this.Method == ImportMessages.ю()) || (this.Method == ImportMessages.boa()))
                      {
                          if (!string.IsNullOrEmpty(destinationRelativeUrl))
                          {
                              int num6 = 1;
                              bool flag3 = false;
                              string[] segments = destinationRelativeUrl.Split(new char[] { '/' });
                              foreach (string str32 in segments)
                              {
                                  // num6 counts segments from 1, so flag3, passed as HasBody, is
                                  // true only for the last segment. For "A/B" that is B.
                                  if (num6 == segments.Count<string>())
                                  {
                                      flag3 = true;
                                  }
                                  string str33 = this.BuildFolderName(folderName, str32, string.Empty, true, null, ref nameValid, ref msg);
                                  string str34 = directoryRelativeUrl + ImportMessages.bow() + str33;
                                  functionMM = this.libraryIdentity.GetItemAtUrl(str32, str34);
                                  ResponseState state = new ResponseState();
                                  state.Title = folderName;
                                  state.Message = path;
                                  state.Options = e;
                                  state.Body = this.libraryIdentity;
                                  state.Request = functionMM;
                                  state.StatusCode = num3;
                                  state.HasBody = flag3;
                                  state.IsComplete = true;
                                  state.IsSuccess = false;
                                  if (!this.ImportItem(state))
                                  {
                                      entry.Priority = -31;
                                      entry.Category = ImportMessages.bsf();
                                      if (this._isTaskValidationRun)
                                      {
                                          entry.Tag = ImportMessages.boy();
                                      }
                                      else
                                      {
                                          entry.Tag = ImportMessages.boz();
                                      }
                                      this.CountFileItem(num3, this.libraryIdentity.GetFullUrl(), fileRecordSize);
                                      this.WriteEntryLine(entry);
                                      return;
                                  }
                                  // Both the parent item and the parent URL move down to the
                                  // segment just handled, so the file ends up in the deepest
                                  // segment.
                                  e = functionMM;
                                  directoryRelativeUrl = functionMM.RelativeUrl;
                                  num6++;
                              }
                          }
                      }
                  }    
                  catch (Exception exception3)
                  {
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bsg(), folderName, exception3.Message });
                  }
                  try
                  {
                      // The destination URL is the current parent URL plus bow() plus the built
                      // file name, and r0cFN gives the file object at that place. The CallContext
                      // gathers everything iatfD needs, including the row's properties and the
                      // security flag.
                      str12 = directoryRelativeUrl + ImportMessages.bow() + str11;
                      filePath = this.libraryIdentity.r0cFN(str11, str12);
                      context.Title = folderName;
                      context.Source = str3;
                      context.Mode = str12;
                      context.Target = path;
                      context.Count = num3;
                      context.Request = filePath;
                      context.Response = entry;
                      context.Weight = fileRecordSize;
                      context.Parameters = migrationProperties;
                      context.IsAsync = this.isAsync;
                      context.Options = e;
                      context.IsEncrypted = isSecurityChanged;
                      context.Summary = property;
                  }    
                  catch (Exception exception4)
                  {
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bsh(), folderName, exception4.Message });
                  }
                  try
                  {
                      // iatfD runs only when ProcessFile returns true for this file and row.
                      if (this.ProcessFile(filePath, folderName, path, num3))
                      {
                          this.iatfD(context);
                      }
                  }      
                  catch (Exception exception5)
                  {
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bsi(), folderName, exception5.Message });
                  }
                  // Returning here keeps an existing file from also reaching the directory and
                  // not-found branches below.
                  return;
              }
              if (System.IO.Directory.Exists(folderName))
              {
                  // A positive dy value does not skip a directory. flag2 becomes false, which
                  // suppresses its record line, its system-directory check and the creation of its
                  // own folder. ProcessFolderItem still gets the flag, and its children are still
                  // walked and checked against dy one by one.
                  if (this.bOaGt && (this.dy != null))
                  {
                      if (this.dy.ContainsKey(folderName))
                      {
                          num5 = this.dy[folderName];
                          if (num5 > 0)
                          {
                              flag2 = false;
                          }
                      }
                  }
                  if (!this.CanImportFiles)
                  {
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bsj(), ImportMessages.bov(), num3 });
                      return;
                  }
                  if (flag2)
                  {
                      this.WriteRecordLine(num3, folderName, str3, DateTime.Now);
                  }
                  str37 = string.Empty;
                  str38 = string.Empty;
                  str39 = string.Empty;
                  folder = null;
                  functionMinFile = null;
                  try
                  {
                      folder = new DirectoryInfo(folderName);
                      // The system-directory check runs only when flag2 is true. A system
                      // directory is counted through ProcessFileItem and returns, so none of its
                      // children are visited.
                      if (flag2 && this.IsSystemDirectory(folderName))
                      {
                          this.ProcessFileItem(num3, this.libraryIdentity.GetFullUrl(), folderName, string.Empty, string.Empty);
                          ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { num3, folderName, ImportMessages.bsk() });
                          return;
                      }
                  }    
                  catch (Exception exception6)
                  {
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bsl(), folderName, exception6.Message });
                  }
                  try
                  {
                      // GetDataRowValues gets true here and false for files. BuildFolderName
                      // applies the query's Prefix to the directory's own name and sets nameValid
                      // and msg, but the folder path does not stop on an invalid name.
                      str37 = folder.Name;
                      migrationProperties = this.GetDataRowValues(folderName, path, num3, true);
                      str38 = this.BuildFolderName(folderName, str37, str5, true, migrationProperties, ref nameValid, ref msg);
                  }    
                  catch (Exception exception7)
                  {
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bsm(), folderName, exception7.Message });
                  }
                  try
                  {
                      // This walks the Suffix segments in the same way as the file branch, with
                      // two differences. HasBody is always false here, and a failure writes a -32
                      // entry after calling ProcessFolderItem with the failing segment's URL.
                      if ((this.Method == ImportMessages.ю()) || (this.Method == ImportMessages.boa()))
                      {
                          if (!string.IsNullOrEmpty(destinationRelativeUrl))
                          {
                              num5 = 1;
                              foreach (string segment in destinationRelativeUrl.Split(new char[] { '/' }))
                              {
                                  string str40 = this.BuildFolderName(folderName, segment, string.Empty, true, null, ref nameValid, ref msg);
                                  str39 = directoryRelativeUrl + ImportMessages.bow() + str40;
                                  functionMM = this.libraryIdentity.GetItemAtUrl(segment, str39);
                                  ResponseState state = new ResponseState();
                                  state.Title = folderName;
                                  state.Message = path;
                                  state.Options = e;
                                  state.Body = this.libraryIdentity;
                                  state.Request = functionMM;
                                  state.StatusCode = num3;
                                  state.HasBody = false;
                                  state.IsComplete = true;
                                  state.IsSuccess = false;
                                  if (!this.ImportItem(state))
                                  {
                                      entry.Priority = -32;
                                      entry.Category = ImportMessages.bsf();
                                      if (this._isTaskValidationRun)
                                      {
                                          entry.Tag = ImportMessages.bsn();
                                      }
                                      else
                                      {
                                          entry.Tag = ImportMessages.bso();
                                      }
                                      this.ProcessFolderItem(num3, this.libraryIdentity.GetFullUrl(), folderName, functionMM.GetFullUrl(), string.Empty);
                                      this.WriteEntryLine(entry);
                                      return;
                                  }
                                  // The parent only moves down into the new folder when _isTaskValidationRun is
                                  // set, or when the folder has no GetContentType
                                  // value, or that value's Id does not start with bpe.
                                  // Otherwise later segments and the folder itself stay under the
                                  // previous parent.
                                  if (this._isTaskValidationRun || (functionMM.GetContentType() == null) || !functionMM.GetContentType().Id.StartsWith(ImportMessages.bpe(), StringComparison.InvariantCultureIgnoreCase))
                                  {
                                      e = functionMM;
                                      directoryRelativeUrl = functionMM.RelativeUrl;
                                  }
                                  num5++;
                              }
                          }
                      }
                  }  
                  catch (Exception exception8)
                  {
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bsg(), folderName, exception8.Message });
                  }
                  try
                  {
                      // The folder's own URL uses directoryRelativeUrl after the segment walk,
                      // which may or may not have moved down, following the content-type rule
                      // above.
                      str39 = directoryRelativeUrl + ImportMessages.bow() + str38;
                      functionMinFile = this.libraryIdentity.GetItemAtUrl(str38, str39);
                  }    
                  catch (Exception exception9)
                  {
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bsp(), folderName, exception9.Message });
                  }
                  try
                  {
                      // ProcessFolderItem gates everything after it. When it returns false, the
                      // folder is neither created nor walked.
                      if (this.ProcessFolderItem(functionMinFile, folderName, path, num3, flag2))
                      {
                          try
                          {
                              // The folder itself is created only when flag2 and IsRecursive are
                              // both true. Unlike the segment states, IsComplete is false and
                              // IsSuccess is true, Headers carries the row's properties, and
                              // IsRedirect carries the IncludeHidden value. If ImportItem fails,
                              // the method returns before any child is visited.
                              if (flag2 && createFoldersRecursive)
                              {
                                  ResponseState folderState = new ResponseState();
                                  folderState.Title = folderName;
                                  folderState.Message = path;
                                  folderState.Options = e;
                                  folderState.Body = this.libraryIdentity;
                                  folderState.Request = functionMinFile;
                                  folderState.StatusCode = num3;
                                  folderState.HasBody = true;
                                  folderState.IsComplete = false;
                                  folderState.IsSuccess = true;
                                  folderState.Headers = migrationProperties;
                                  folderState.IsRedirect = isSecurityChanged;
                                  if (!this.ImportItem(folderState))
                                  {
                                      return;
                                  }
                              }
                          }   
                          catch (Exception exception10)
                          {
                              ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bsq(), folderName, exception10.Message });
                          }
                          try
                          {
                              // Files are walked for AllFilesAndFolders, FilesOnly and
                              // TopLevelFilesOnly, but not FoldersOnly. When the folder was
                              // created (IsRecursive), its files go into it. Otherwise they go
                              // straight into the current parent URL.
                              if ((defaultValue == FolderTraversalOption.AllFilesAndFolders) || (defaultValue == FolderTraversalOption.FilesOnly) || (defaultValue == FolderTraversalOption.TopLevelFilesOnly))
                              {
                                  directoryUrl = string.Empty;
                                  files = folder.GetFiles();
                                  if (createFoldersRecursive)
                                  {
                                      directoryUrl = functionMinFile.RelativeUrl;
                                  }
                                  else
                                  {
                                      directoryUrl = directoryRelativeUrl;
                                  }
                                  foreach (FileInfo info in files)
                                  {
                                      fileQuery = new FolderQuery();
                                      fileQuery.Title = info.FullName;
                                      fileQuery.Folder = str3;
                                      fileQuery.Filter = path;
                                      // A child's IsRecursive is false only under FilesOnly, so
                                      // its subfolders are not created and their files are placed
                                      // in the current parent. Child queries get IncludeHidden
                                      // false and leave Prefix, Suffix, SortField and Summary
                                      // unset. They keep Traversal, so under TopLevelFilesOnly a
                                      // child query is never used for subfolders.
                                      fileQuery.IsRecursive = defaultValue != FolderTraversalOption.FilesOnly;
                                      fileQuery.MaxItems = num3;
                                      fileQuery.Pattern = directoryUrl;
                                      fileQuery.Traversal = defaultValue;
                                      fileQuery.Options = e;
                                      fileQuery.IncludeHidden = false;
                                      this.ImportPath(fileQuery);
                                  }
                              }
                          }   
                          catch (Exception exception11)
                          {
                              ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bsr(), folderName, exception11.Message });
                          }
                          try
                          {
                              // Subfolders are walked for FoldersOnly, FilesOnly and
                              // AllFilesAndFolders, but not TopLevelFilesOnly. Under FoldersOnly,
                              // each child query keeps FoldersOnly, so files are skipped at every
                              // depth.
                              if ((defaultValue == FolderTraversalOption.FoldersOnly) || (defaultValue == FolderTraversalOption.FilesOnly) || (defaultValue == FolderTraversalOption.AllFilesAndFolders))
                              {
                                  directoryUrl = string.Empty;
                                  directories = folder.GetDirectories();
                                  // On a validation run, the subfolders' parent is the created
                                  // folder, or the current parent when no folder was created.
                                  // Otherwise, a created folder whose content type Id starts with
                                  // bpe is not used as the parent, and its subfolders go beside it
                                  // under the current parent URL.
                                  if (this._isTaskValidationRun)
                                  {
                                      if (createFoldersRecursive)
                                      {
                                          directoryUrl = functionMinFile.RelativeUrl;
                                      }
                                      else
                                      {
                                          directoryUrl = directoryRelativeUrl;
                                      }
                                  }
                                  else if (createFoldersRecursive)
                                  {
                                      if (functionMinFile.GetContentType() == null)
                                      {
                                          directoryUrl = functionMinFile.RelativeUrl;
                                      }
                                      else if (!functionMinFile.GetContentType().Id.StartsWith(ImportMessages.bpe(), StringComparison.InvariantCultureIgnoreCase))
                                      {
                                          directoryUrl = functionMinFile.RelativeUrl;
                                      }
                                      else
                                      {
                                          directoryUrl = directoryRelativeUrl;
                                      }
                                  }
                                  else
                                  {
                                      directoryUrl = directoryRelativeUrl;
                                  }
                                  foreach (DirectoryInfo info2 in directories)
                                  {
                                      folderQuery = new FolderQuery();
                                      folderQuery.Title = info2.FullName;
                                      folderQuery.Folder = str3;
                                      folderQuery.Filter = path;
                                      folderQuery.IsRecursive = defaultValue != FolderTraversalOption.FilesOnly;
                                      folderQuery.MaxItems = num3;
                                      folderQuery.Pattern = directoryUrl;
                                      folderQuery.Traversal = defaultValue;
                                      folderQuery.Options = e;
                                      folderQuery.IncludeHidden = false;
                                      this.ImportPath(folderQuery);
                                  }
                              }
                          }   
                          catch (Exception exception12)
                          {
                              ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bss(), folderName, exception12.Message });
                          }
                      }
                  }  
                  catch (Exception exception13)
                  {
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bst(), folderName, exception13.Message });
                  }
              }
              else if (string.IsNullOrEmpty(folderName.Trim()))
              {
                  try
                  {
                      if ((this.Method == ImportMessages.ю()) || (this.Method == ImportMessages.boa()))
                      {
                          if (!string.IsNullOrEmpty(destinationRelativeUrl))
                          {
                              string[] segments = destinationRelativeUrl.Split(new char[] { '/' });
                              bool flag4 = false;
                              bool flag5 = false;
                              int num10 = 1;
                              foreach (string str47 in segments)
                              {
                                  flag4 = false;
                                  flag5 = true;
                                  // flag4, sent as HasBody, is set when num10 equals the segment
                                  // count. num10 starts at 1 and advances only after a segment is
                                  // created, not when an existing one is reused.
                                  if (num10 == segments.Count<string>())
                                  {
                                      flag4 = true;
                                  }
                                  string str46 = this.BuildFolderName(folderName, str47, string.Empty, true, null, ref nameValid, ref msg);
                                  string str48 = directoryRelativeUrl + ImportMessages.bow() + str46;
                                  ContentItem functionMM3 = this.libraryIdentity.GetItemAtUrl(str47, str48);
                                  // The row's properties are read again for each segment with the
                                  // folder flag set, and they go to ImportItem as Headers.
                                  migrationProperties = this.GetDataRowValues(folderName, path, num3, true);
                                  if (!functionMM3.ObjectExists())
                                  {
                                      ResponseState segmentState = new ResponseState();
                                      segmentState.Title = folderName;
                                      segmentState.Message = path;
                                      segmentState.Options = e;
                                      segmentState.Body = this.libraryIdentity;
                                      segmentState.Request = functionMM3;
                                      segmentState.StatusCode = num3;
                                      segmentState.HasBody = flag4;
                                      segmentState.IsComplete = true;
                                      segmentState.IsSuccess = flag5;
                                      segmentState.Headers = migrationProperties;
                                      // A failed segment here returns with no entry line or count,
                                      // unlike the file and directory branches.
                                      if (!this.ImportItem(segmentState))
                                      {
                                          return;
                                      }
                                      directoryRelativeUrl = functionMM3.RelativeUrl;
                                      num10++;
                                  }
                                  else
                                  {
                                      directoryRelativeUrl = functionMM3.RelativeUrl;
                                  }
                              }
                          }
                      }
                  }      
                  catch (Exception exception14)
                  {
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { ImportMessages.bsu(), folderName, exception14.Message });
                  }
              }
              else
              {
                  // Reached when the path is not blank but is neither an existing file nor an
                  // existing directory. The entry gets priority -100, a tag chosen by
                  // _isTaskValidationRun and the same bsw category in both cases, and fg is
                  // incremented once for each such path.
                  entry.Size = num3;
                  entry.Name = folderName;
                  entry.Description = str3;
                  entry.Priority = -100;
                  if (this._isTaskValidationRun)
                  {
                      str50 = ImportMessages.bsv();
                      str51 = ImportMessages.bsw();
                  }
                  else
                  {
                      str50 = ImportMessages.bsx();
                      str51 = ImportMessages.bsw();
                  }
                  entry.Tag = str50;
                  entry.Category = str51;
                  entry.Modified = DateTime.Now;
                  this.fg++;
                  this.WriteEntryLine(entry);
              }
          }    
          catch (Exception exception15)
          {
              // Errors from steps that have no try of their own, such as the dy lookups or the
              // branch tests, end the method here with the path and message logged.
              ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.bsa(), new object[] { folderName, exception15.Message });
          }
      }
    }
}
