/*
 * Helpers for one import run that act on a FileItem and on path and user-name text. They share
 * instance state across this partial class: _x64updater, _mappingSettings, _userName,
 * ExportSubFolder, StartTime, ColumnMappings and IsTaskValidationRun. Check-out, undo, check-in
 * and overwrite check-in calls are wrapped so their exceptions are caught. A SOAP fault
 * contributes its Detail text and any other exception its Message, and the outcome becomes a
 * prefixed resource message. That message is either returned as a string that is empty on success
 * or sent through a ref argument beside a bool result. Path templates are filled from the run's
 * folder, user and start time. User names are rewritten between name layouts and matched to site
 * user IDs through the entries of xo and xp. The remaining helpers read a file or folder owner,
 * and build notes about created, modified and approval metadata, chosen by _mappingSettings, the
 * capabilities of _x64updater and whether this is a validation run.
 */
using System;
using System.IO;
using System.Linq;
using System.Security.AccessControl;
using System.Security.Principal;
using App.IO;
using Pelvera.DocKIT.Controls;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using RemoteSiteModel;
using sl = Pelvera.Dockit.Importing.DocKITListManagement12;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
    {
        #region Error Handling

        /// <summary>
        /// Returns "" when folderName is null or empty, or when __n751e1d710104b7dcb595cd24
        /// completes without throwing. Otherwise it returns cke followed by the quoted folderName.
        /// fileItem is passed by ref but is never reassigned here.
        /// </summary>
        private string ApplyQuotedValue(ref FileItem fileItem, string folderName)
        {
            string success_message = string.Empty;

            try
            {
                if (!string.IsNullOrEmpty(folderName))
                {
                    // A name containing the Й text is not handed to fileItem at all. It only sets
                    // a message, and the final check then replaces that message.
                    if (folderName.Contains(Resources.Messages.Й()))
                    {
                        success_message = Resources.Messages.cjz() + Pelvera.Windows.Application.Text.StringFormat.Quotes(folderName) + Resources.Messages.cka();
                    }
                    else
                    {
                        fileItem.__n751e1d710104b7dcb595cd24(folderName);
                    }
                }
            }
            catch (System.Web.Services.Protocols.SoapException e)
            {
                // The SOAP fault's Detail element carries the server text. It is logged together
                // with ckc and the item's full URL; the general catch below uses ckd in the same
                // place.
                success_message = e.Detail.InnerText;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.ckb(), new object[] { Resources.Messages.ckc(), fileItem.GetFullUrl(), success_message });
            }
            catch (Exception ex)
            {
                success_message = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.ckb(), new object[] { Resources.Messages.ckd(), fileItem.GetFullUrl(), success_message });
            }
            // Any non-empty message, whether from the Й check or from either catch, is replaced by
            // cke plus the quoted folderName. The exception text therefore reaches only the log
            // and never the caller.
            if (!string.IsNullOrEmpty(success_message))
            {
                success_message = Resources.Messages.cke() + Pelvera.Windows.Application.Text.StringFormat.Quotes(folderName);
            }
            return success_message;
        }

        /// <summary>
        /// Checks out fileItem and returns "" on success. A failed check-out gives cjx followed by
        /// the exception text, or cjy alone when CheckOut returned false without throwing.
        /// isCheckedOut is assigned only when CheckOut returns, so any exception leaves it false
        /// and takes the failure path.
        /// </summary>
        private string CheckConnection(FileItem fileItem)
        {
            bool isCheckedOut = false;
            string error_message = string.Empty;
            try
            {
                isCheckedOut = fileItem.CheckOut();
            }
            catch (System.Web.Services.Protocols.SoapException e)
            {
                error_message = e.Detail.InnerText;
            }
            catch (Exception ex)
            {
                error_message = ex.Message;
            }
            if (!isCheckedOut)
            {
                if (!string.IsNullOrEmpty(error_message))
                {
                    error_message = Resources.Messages.cjx() + error_message;
                }
                else
                {
                    error_message = Resources.Messages.cjy();
                }
            }
            return error_message;
        }

        /// <summary>
        /// Undoes the check-out of fileItem and returns whether that worked; an exception counts as
        /// false. error_messgae is written only on failure. On success the caller's value is left
        /// as it was, so the text is meaningful only after a false result.
        /// </summary>
        private bool VerifyAccount(FileItem fileItem, ref string error_messgae)
        {
            bool retValue = true;
            string underlyingMessage = string.Empty;
            try
            {
                retValue = fileItem.UndoCheckOut();
            }
            catch (System.Web.Services.Protocols.SoapException e)
            {
                underlyingMessage = e.Detail.InnerText;
                retValue = false;
            }
            catch (Exception ex)
            {
                underlyingMessage = ex.Message;
                retValue = false;
            }
            finally
            {
                // The finally block runs after either catch has set underlyingMessage. The
                // exception text, when there is one, follows cjw and cjj; a plain false return
                // from UndoCheckOut gives cjw alone.
                if (!retValue)
                {
                    error_messgae = Resources.Messages.cjw();

                    if (underlyingMessage != string.Empty)
                    {
                        error_messgae = error_messgae + Resources.Messages.cjj() + underlyingMessage;
                    }
                }
            }
            return retValue;
        }

        /// <summary>
        /// Checks in fileItem, passing the expanded template from error_messgae as the CheckIn
        /// argument, and returns "" on success. A failure returns cju plus the exception text, or
        /// cjv when CheckIn returned false. With the default empty template the expansion yields
        /// "", so CheckIn receives an empty string.
        /// </summary>
        private string ValidateUserName(FileItem fileItem, string error_messgae = "")
        {
            bool retValue = false;
            string underlyingMessage = string.Empty;

            string convertedPassword = string.Empty;
            try
            {
                // Expansion runs with getFileFolderName false, so separators are not rewritten and
                // the folder token is replaced with _userName as it stands.
                convertedPassword = ExpandPlaceholders(error_messgae, false);
                // ExpandPlaceholders catches its own exceptions and returns "", so a failed
                // expansion reaches CheckIn as an empty string rather than as an exception here.
                retValue = fileItem.CheckIn(convertedPassword);
            }
            catch (System.Web.Services.Protocols.SoapException e)
            {
                underlyingMessage = e.Detail.InnerText;
            }
            catch (Exception ex)
            {
                underlyingMessage = ex.Message;
            }
            if (!retValue)
            {
                if (!string.IsNullOrEmpty(underlyingMessage))
                {
                    underlyingMessage = Resources.Messages.cju() + underlyingMessage;
                }
                else
                {
                    underlyingMessage = Resources.Messages.cjv();
                }
            }
            return underlyingMessage;
        }


        /// <summary>
        /// Works like ValidateUserName but calls OverwriteCheckIn and reports failures as cjs plus
        /// text, or cjt without text. Only a non-SOAP exception tries TryRecoverName; a
        /// SoapException goes straight to the failure message. When recovery succeeds, "" is
        /// returned even though OverwriteCheckIn threw.
        /// </summary>
        private string ValidateGroupName(FileItem fileItem, string error_messgae)
        {
            bool retValue = false;
            string underlyingMessage = string.Empty;
            string convertedPassword = string.Empty;
            try
            {
                // The same expansion as ValidateUserName. A failed expansion hands
                // OverwriteCheckIn an empty string rather than throwing.
                convertedPassword = ExpandPlaceholders(error_messgae, false);
                retValue = fileItem.OverwriteCheckIn(convertedPassword);
            }
            catch (System.Web.Services.Protocols.SoapException e)
            {
                underlyingMessage = e.Detail.InnerText;
            }
            catch (Exception ex)
            {
                if (!retValue)
                {
                    // The exception text seeds the ref argument. Whatever TryRecoverName leaves in
                    // it becomes the reported message when recovery fails: the original text, or a
                    // value changed through the ref parameter of _x64updater.avi.
                    string filePath = ex.Message;
                    retValue = TryRecoverName(fileItem, convertedPassword, ref filePath);
                    if (!retValue)
                    {
                        underlyingMessage = filePath;
                    }
                }
            }
            if (!retValue)
            {
                if (!string.IsNullOrEmpty(underlyingMessage))
                {
                    underlyingMessage = Resources.Messages.cjs() + underlyingMessage;
                }
                else
                {
                    underlyingMessage = Resources.Messages.cjt();
                }
            }
            return underlyingMessage;
        }

        /// <summary>
        /// Returns false without any call when _x64updater is null or _x64updater.CanUpdateSystemMetadata is false. An exception from the
        /// recovery call is logged and treated as failure rather than passed to the caller.
        /// </summary>
        private bool TryRecoverName(FileItem fileItem, string convertedPassword, ref string strMessage)
        {
            bool returnValue = false;
            if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
            {
                try
                {
                    // strMessage goes on by ref, so ValidateGroupName sees any change avi makes to
                    // it. This also holds for changes made before avi throws.
                    returnValue = _x64updater.avi(fileItem.GetFullUrl(), convertedPassword, ref strMessage);
                }
                catch (Exception ex)
                {
                    returnValue = false;
                    // Logged with cim and cjr. strMessage keeps whatever value it had, and the
                    // false result sends ValidateGroupName to its failure message.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.cim(), Resources.Messages.cjr(), ex.Message);
                }
            }
            return returnValue;
        }

        #endregion

        #region Common Function

        /// <summary>
        /// Replaces the run's path tokens in a URL template. When getFileFolderName is true, the
        /// separator in bfd is first turned into the one in bop. The folder value _userName is then
        /// converted in the same way unless it already contains bop, so the whole result uses one
        /// separator style. Returns "" if any step throws, so callers cannot tell a failure from an
        /// empty template.
        /// </summary>
        private string ExpandPlaceholders(string psSelectedDocLibFolderURL, bool getFileFolderName)
        {
            string retValue = string.Empty;
            try
            {
                retValue = psSelectedDocLibFolderURL;
                if (getFileFolderName)
                {
                    // The separator swap runs before any token is filled in. Values inserted
                    // afterwards, such as ExportSubFolder and the StartTime text, keep their own
                    // separators; only _userName gets its own conversion below.
                    retValue = retValue.Replace(Resources.Messages.bfd(), Resources.Messages.bop());
                    retValue = retValue.Replace(Resources.Messages.cjm(), ExportSubFolder);
                    // The cjp and cjq tokens both receive the same StartTime text. cjo is not
                    // handled in either branch of this method, unlike in ReplaceTokens.
                    retValue = retValue.Replace(Resources.Messages.cjp(), StartTime.ToString());
                    retValue = retValue.Replace(Resources.Messages.cjq(), StartTime.ToString());
                    // A null _userName throws here, and the catch turns that into an empty result.
                    // A name that already contains bop is inserted unchanged; any other name has
                    // its bfd text turned into bop first.
                    if (_userName.Contains(Resources.Messages.bop()))
                    {
                        retValue = retValue.Replace(Resources.Messages.cjn(), _userName);
                    }
                    else
                    {
                        retValue = retValue.Replace(Resources.Messages.cjn(), _userName.Replace(Resources.Messages.bfd(), Resources.Messages.bop()));
                    }
                }
                else
                {
                    // This branch fills cjn before the time tokens, while the branch above fills
                    // it last. Each value is inserted as plain text, so a _userName holding cjp or
                    // cjq token text is rewritten here but not in the branch above.
                    retValue = retValue.Replace(Resources.Messages.cjm(), ExportSubFolder);
                    retValue = retValue.Replace(Resources.Messages.cjn(), _userName);
                    retValue = retValue.Replace(Resources.Messages.cjp(), StartTime.ToString());
                    retValue = retValue.Replace(Resources.Messages.cjq(), StartTime.ToString());
                }
            }
            catch (Exception ae)
            {
                // Logged with cim and cjk, the same pair that ReplaceTokens and ExtractPathPart
                // use.
                retValue = "";
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.cim(), Resources.Messages.cjk(), ae.Message);
            }
            return retValue;
        }

        /// <summary>
        /// Fills the path tokens of psTargetPath without any separator conversion: cjl with
        /// psSource, cjm with ExportSubFolder, cjn with _userName, and cjo, cjp and cjq all with
        /// the same StartTime text. If any step throws, the failure is logged and "" is returned; a
        /// null psTargetPath is one such case.
        /// </summary>
        private string ReplaceTokens(string psTargetPath, string psSource, bool blnIsDifferentialFolder)
        {
            string retValue = string.Empty;
            try
            {
                retValue = psTargetPath;
                // cjl is filled first. Any token text inside psSource, or inside the other
                // inserted values, is therefore itself replaced by the later steps.
                retValue = retValue.Replace(Resources.Messages.cjl(), psSource);
                retValue = retValue.Replace(Resources.Messages.cjm(), ExportSubFolder);
                retValue = retValue.Replace(Resources.Messages.cjn(), _userName);
                retValue = retValue.Replace(Resources.Messages.cjo(), StartTime.ToString());
                retValue = retValue.Replace(Resources.Messages.cjp(), StartTime.ToString());
                retValue = retValue.Replace(Resources.Messages.cjq(), StartTime.ToString());
            }
            catch (Exception ae)
            {
                retValue = string.Empty;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.cim(), Resources.Messages.cjk(), ae.Message);
            }
            return retValue;
        }

        /// <summary>
        /// Picks one segment out of the path in status, using the bfd text as the separator. For
        /// segments A, B and C joined by bfd, the file branch yields C and the folder branch yields
        /// B, the segment before the last. Any failure is logged and returns "".
        /// </summary>
        private string ExtractPathPart(bool isFile, string status)
        {
            string replaceString = string.Empty;
            string actualUrl = string.Empty;
            string trimmedPathInfo = string.Empty;
            string sourcePath = string.Empty;
            string retValue = string.Empty;
            try
            {
                if (isFile)
                {
                    // With no bfd in status, LastIndexOf gives -1 and the +1 makes the start 0, so
                    // the whole string is kept as the segment.
                    trimmedPathInfo = status.Substring(status.LastIndexOf(Resources.Messages.bfd()) + 1);
                    if (FileHelper.FileExists(status))
                    {
                        // For a file found on disk, the text from the last bkq onward is cut off.
                        // A name with no bkq gives Substring a length of -1, which throws and
                        // yields "". A path that does not exist keeps its full last segment.
                        actualUrl = trimmedPathInfo.Substring(0, trimmedPathInfo.LastIndexOf(Resources.Messages.bkq()));
                        retValue = actualUrl;
                    }
                    else
                    {
                        retValue = trimmedPathInfo;
                    }
                }
                else
                {
                    // The last segment is dropped first, so a path ending in a separator yields
                    // its last real segment. For A, then B, then an empty segment after a final
                    // bfd, the result is B. With no bfd at all, the length of -1 throws and the
                    // result is "".
                    replaceString = status.Substring(0, status.LastIndexOf(Resources.Messages.bfd()));
                    sourcePath = replaceString.Substring(replaceString.LastIndexOf(Resources.Messages.bfd()) + 1);
                    retValue = sourcePath;
                }
            }
            catch (Exception ae)
            {
                retValue = "";
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.cim(), Resources.Messages.cjk(), ae.Message);
            }
            return retValue;
        }

        /// <summary>
        /// Calls fileItem.JDuol and returns its result; an exception counts as false. On failure,
        /// error is set to cji, plus cjj and the exception text when there is one; on success,
        /// error is not touched. There is no separate SOAP catch here, so a SOAP fault reports its
        /// Message rather than its Detail text.
        /// </summary>
        private bool VerifyFileAccess(FileItem fileItem, ref string error)
        {
            bool retValue = true;
            string underlyingMessage = string.Empty;
            try
            {
                retValue = fileItem.JDuol();
            }
            catch (Exception ex)
            {
                underlyingMessage = ex.Message;
                retValue = false;
            }
            finally
            {
                if (!retValue)
                {
                    error = Resources.Messages.cji();

                    if (underlyingMessage != string.Empty)
                    {
                        error = error + Resources.Messages.cjj() + underlyingMessage;
                    }
                }
            }
            return retValue;
        }

        /// <summary>
        /// Returns the text that follows the first cit and runs up to the next cis, or "" unless
        /// value contains both cir and cis. A null value throws at Contains. If no cis follows the
        /// cit position, IndexOf gives -1 and Substring throws; nothing in this method catches it.
        /// </summary>
        private string ExtractBetweenMarkers(string value)
        {
            if (value.Contains(Resources.Messages.cir()) && value.Contains(Resources.Messages.cis()))
            {
                int start = value.IndexOf(Resources.Messages.cit()) + Resources.Messages.cit().Length;
                string remainder = value.Substring(start);
                return remainder.Substring(0, remainder.IndexOf(Resources.Messages.cis()));
            }
            return "";
        }

        /// <summary>
        /// Sends a created-by and modified-by update only when _x64updater.CanUpdateSystemMetadata is set and _mappingSettings is not null. It
        /// always returns true, whether or not an update was sent.
        /// </summary>
        private bool UpdateSystemUsers(FileItem fileItem, string createdBy, string modifiedBy)
        {
            bool retValue = true;
            if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
            {
                // This gate passes when at least one name is non-empty and differs from the doy
                // resource value.
                if ((!string.Equals(createdBy, Resources.Messages.doy(), StringComparison.InvariantCultureIgnoreCase) && !string.IsNullOrEmpty(createdBy)) || (!string.Equals(modifiedBy, Resources.Messages.doy(), StringComparison.InvariantCultureIgnoreCase) && !string.IsNullOrEmpty(modifiedBy)))
                {
                    if (_mappingSettings != null)
                    {
                        sl.SPMetadataUpdateDetails updateDetails = new sl.SPMetadataUpdateDetails();
                        updateDetails.UpdateType = sl.SPMetadataUpdateType.UpdateSystemUsers;
                        // The update type follows the import flags. Both flags set gives both
                        // system-user flags combined, and only ImportFileCreatedBy gives
                        // created-by. Any other case, including neither flag set, gives
                        // last-modified-by.
                        if (_mappingSettings.MetadataSettings.ImportFileCreatedBy && _mappingSettings.MetadataSettings.ImportFileModifiedBy)
                        {
                            updateDetails.SystemUserUpdateType = sl.SPSystemUserUpdateType.UpdateCreatedBy | sl.SPSystemUserUpdateType.UpdateLastModifiedBy;
                        }
                        else if (_mappingSettings.MetadataSettings.ImportFileCreatedBy)
                        {
                            updateDetails.SystemUserUpdateType = sl.SPSystemUserUpdateType.UpdateCreatedBy;
                        }
                        else
                        {
                            updateDetails.SystemUserUpdateType = sl.SPSystemUserUpdateType.UpdateLastModifiedBy;
                        }
                        // Both names are sent as given. This holds even when one of them is empty
                        // or equals doy and only the other passed the gate above.
                        updateDetails.CreatedBy = createdBy;
                        updateDetails.ModifiedBy = modifiedBy;
                        // The request targets the item's full URL, with _x64updater.doo as the
                        // last argument. An exception from uc8pi is not caught here and reaches
                        // the caller.
                        _x64updater.uc8pi(fileItem.GetFullUrl(), updateDetails, _x64updater.doo);
                    }
                }
            }
            return retValue;
        }

        /// <summary>
        /// Reads the owner account of the file or folder at source into owner, and returns "" when
        /// an owner was found. Otherwise it returns cip formatted with the error text, or ciq when
        /// no owner came back. owner is reset to "" first, so a value the caller passed in never
        /// survives.
        /// </summary>
        private string GetFileOwner(string source, ref string owner)
        {
            FileSystemSecurity fileSecurity = null;
            IdentityReference ownerNTAccount = null;
            string errorMessage = string.Empty;
            try
            {
                owner = string.Empty;
                try
                {
                    if (FileHelper.FileExists(source))
                    {
                        FileInfo fileInfo = new FileInfo(source);
                        if (fileInfo.Exists)
                        {
                            // Only the Owner section of the security descriptor is requested, and
                            // GetOwner translates the owner to an NTAccount. Any failure in these
                            // steps falls to the general catch below and leaves owner empty.
                            fileSecurity = fileInfo.GetAccessControl(AccessControlSections.Owner);
                            ownerNTAccount = fileSecurity.GetOwner(typeof(NTAccount));
                            owner = ownerNTAccount.Value;
                        }
                    }
                    else if (FileSystemHelper.DirectoryExists(source))
                    {
                        DirectoryInfo dirInfo = new DirectoryInfo(source);
                        if (dirInfo.Exists)
                        {
                            fileSecurity = dirInfo.GetAccessControl(AccessControlSections.Owner);
                            ownerNTAccount = fileSecurity.GetOwner(typeof(NTAccount));
                            owner = ownerNTAccount.Value;
                        }
                    }
                }
                catch (PathTooLongException)
                {
                    // A path too long for FileInfo takes its owner from shell properties instead.
                    // ColumnMappings is loaded from source only when it is null or empty, so a map
                    // already filled for an earlier item is reused as it stands.
                    if (ColumnMappings == null || ColumnMappings.Count == 0)
                    {
                        ColumnMappings = FileHelper.GetShellProperties(source);
                    }
                    // When the cil key is missing, owner ends up without a name, and the final
                    // check reports ciq.
                    ColumnMappings.TryGetValue(Resources.Messages.cil(), out owner);
                }
                catch (Exception ex)
                {
                    // Other failures are only logged, together with the path. errorMessage stays
                    // "", so the caller gets ciq rather than the exception text.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.cim(), Resources.Messages.cin(), new object[] { source, ex.Message });
                }
            }
            catch (Exception e)
            {
                // This outer catch sees only exceptions raised inside the inner catch blocks, such
                // as a failure of GetShellProperties or of the lookup after it. Its text is
                // returned through cip.
                errorMessage = e.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.cim(), Resources.Messages.cio(), new object[] { source, e.Message });
            }
            finally
            {
                fileSecurity = null;
                ownerNTAccount = null;
            }
            if (!string.IsNullOrEmpty(errorMessage))
            {
                errorMessage = string.Format(Resources.Messages.cip(), errorMessage);
            }
            else if (string.IsNullOrEmpty(owner))
            {
                errorMessage = Resources.Messages.ciq();
            }
            return errorMessage;
        }

        #endregion

        #region User Mapping Lookup

        /// <summary>
        /// Looks up loginName as a login name on the web of fieldSet. Both the result and
        /// errorMessage come from FindUserId, so the doy start value is replaced by whatever that
        /// call returns.
        /// </summary>
        private string ResolveUserId(FieldSet fieldSet, string loginName, ref string errorMessage)
        {
            string strUserInformation = Resources.Messages.doy();
            strUserInformation = fieldSet.GetWeb().FindUserId(loginName, UserIDQueryType.LoginName, ref errorMessage);
            return strUserInformation;
        }

        /// <summary>
        /// Joins the name parts in the order and with the joiner that format names. Each two-part
        /// key has a reversed twin: cht gives first, bgg, second, and chu gives second, bgg, first.
        /// cij, cik, bfy and bkq are the joiners of the other pairs. cid to cig place three parts
        /// with bgg between them, while cih and cii put cij after the first part. Any other format,
        /// null included, yields "".
        /// </summary>
        private string BuildUserName(string format, string firstValue, string secondValue, string middleValue)
        {
            string computeUserLookup = string.Empty;
            if (format == Resources.Messages.cht())
            {
                computeUserLookup = firstValue + Resources.Messages.bgg() + secondValue;
            }
            else if (format == Resources.Messages.chu())
            {
                computeUserLookup = secondValue + Resources.Messages.bgg() + firstValue;
            }
            else if (format == Resources.Messages.chv())
            {
                computeUserLookup = firstValue + Resources.Messages.cij() + secondValue;
            }
            else if (format == Resources.Messages.chw())
            {
                computeUserLookup = secondValue + Resources.Messages.cij() + firstValue;
            }
            else if (format == Resources.Messages.chx())
            {
                computeUserLookup = firstValue + Resources.Messages.cik() + secondValue;
            }
            else if (format == Resources.Messages.chy())
            {
                computeUserLookup = secondValue + Resources.Messages.cik() + firstValue;
            }
            else if (format == Resources.Messages.chz())
            {
                computeUserLookup = firstValue + Resources.Messages.bfy() + secondValue;
            }
            else if (format == Resources.Messages.cia())
            {
                computeUserLookup = secondValue + Resources.Messages.bfy() + firstValue;
            }
            else if (format == Resources.Messages.cib())
            {
                computeUserLookup = firstValue + Resources.Messages.bkq() + secondValue;
            }
            else if (format == Resources.Messages.cic())
            {
                computeUserLookup = secondValue + Resources.Messages.bkq() + firstValue;
            }
            else if (format == Resources.Messages.cid())
            {
                computeUserLookup = firstValue + Resources.Messages.bgg() + middleValue + Resources.Messages.bgg() + secondValue;
            }
            else if (format == Resources.Messages.cie())
            {
                computeUserLookup = secondValue + Resources.Messages.bgg() + middleValue + Resources.Messages.bgg() + firstValue;
            }
            else if (format == Resources.Messages.cif())
            {
                computeUserLookup = middleValue + Resources.Messages.bgg() + firstValue + Resources.Messages.bgg() + secondValue;
            }
            else if (format == Resources.Messages.cig())
            {
                computeUserLookup = middleValue + Resources.Messages.bgg() + secondValue + Resources.Messages.bgg() + firstValue;
            }
            else if (format == Resources.Messages.cih())
            {
                computeUserLookup = secondValue + Resources.Messages.cij() + middleValue + Resources.Messages.bgg() + firstValue;
            }
            else if (format == Resources.Messages.cii())
            {
                computeUserLookup = secondValue + Resources.Messages.cij() + firstValue + Resources.Messages.bgg() + middleValue;
            }
            else
            {
                computeUserLookup = "";
            }
            return computeUserLookup;
        }

        /// <summary>
        /// Splits source according to sourceFormat into first, second and middle parts, then
        /// rebuilds them with BuildUserName in destinationFormat, so the same keys describe both
        /// sides. The split uses fixed characters, independent of the joiner resources in
        /// BuildUserName. An unknown sourceFormat returns source unchanged, while an unknown
        /// destinationFormat gives "". Too few parts make the array index throw, uncaught here;
        /// extra parts are ignored.
        /// </summary>
        private string SplitAndBuildName(string source, string sourceFormat, string destinationFormat)
        {
            string computeUserLookup = string.Empty;
            string firstValue = string.Empty;
            string secondValue = string.Empty;
            string middleValue = string.Empty;
            string[] parts;

            if (sourceFormat == Resources.Messages.cht())
            {
                parts = source.Split(' ');
                firstValue = parts[0];
                secondValue = parts[1];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, "");
            }
            else if (sourceFormat == Resources.Messages.chu())
            {
                parts = source.Split(' ');
                firstValue = parts[1];
                secondValue = parts[0];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, "");
            }
            else if (sourceFormat == Resources.Messages.chv())
            {
                // Parts are not trimmed. Splitting "X, Y" on the comma gives "X" and " Y", so
                // secondValue carries its leading space into the rebuilt name.
                parts = source.Split(',');
                firstValue = parts[0];
                secondValue = parts[1];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, "");
            }
            else if (sourceFormat == Resources.Messages.chw())
            {
                parts = source.Split(',');
                firstValue = parts[1];
                secondValue = parts[0];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, "");
            }
            else if (sourceFormat == Resources.Messages.chx())
            {
                parts = source.Split('.');
                firstValue = parts[0];
                secondValue = parts[1];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, "");
            }
            else if (sourceFormat == Resources.Messages.chy())
            {
                parts = source.Split('.');
                firstValue = parts[1];
                secondValue = parts[0];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, "");
            }
            else if (sourceFormat == Resources.Messages.chz())
            {
                // chz and cia split on a comma just like chv and chw, though BuildUserName joins
                // them with bfy rather than cij.
                parts = source.Split(',');
                firstValue = parts[0];
                secondValue = parts[1];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, "");
            }
            else if (sourceFormat == Resources.Messages.cia())
            {
                parts = source.Split(',');
                firstValue = parts[1];
                secondValue = parts[0];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, "");
            }
            else if (sourceFormat == Resources.Messages.cib())
            {
                // cib and cic split on a dot like chx and chy, while BuildUserName joins them with
                // bkq instead of cik.
                parts = source.Split('.');
                firstValue = parts[0];
                secondValue = parts[1];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, "");
            }
            else if (sourceFormat == Resources.Messages.cic())
            {
                parts = source.Split('.');
                firstValue = parts[1];
                secondValue = parts[0];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, "");
            }
            else if (sourceFormat == Resources.Messages.cid())
            {
                // Three-part keys split on spaces. For "X Y Z" under cid, first is X, middle is Y
                // and second is Z.
                parts = source.Split(' ');
                firstValue = parts[0];
                middleValue = parts[1];
                secondValue = parts[2];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, middleValue);
            }
            else if (sourceFormat == Resources.Messages.cie())
            {
                parts = source.Split(' ');
                firstValue = parts[2];
                middleValue = parts[1];
                secondValue = parts[0];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, middleValue);
            }
            else if (sourceFormat == Resources.Messages.cif())
            {
                parts = source.Split(' ');
                firstValue = parts[1];
                middleValue = parts[0];
                secondValue = parts[2];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, middleValue);
            }
            else if (sourceFormat == Resources.Messages.cig())
            {
                parts = source.Split(' ');
                firstValue = parts[2];
                middleValue = parts[0];
                secondValue = parts[1];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, middleValue);
            }
            else if (sourceFormat == Resources.Messages.cih())
            {
                // For "X, Y Z" the space split gives "X,", "Y" and "Z". firstValue is Z,
                // middleValue is Y, and secondValue is X with the comma stripped.
                parts = source.Split(' ');
                firstValue = parts[2];
                // Substring ends before the last comma, so the comma is dropped from
                // secondValue. If there is no comma, LastIndexOf gives -1 and Substring throws.
                secondValue = parts[0].Substring(0, parts[0].LastIndexOf(','));
                middleValue = parts[1];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, middleValue);
            }
            else if (sourceFormat == Resources.Messages.cii())
            {
                // cii reads the same layout differently: for "X, Y Z", second is X, first is Y and
                // middle is Z.
                parts = source.Split(' ');
                middleValue = parts[2];
                secondValue = parts[0].Substring(0, parts[0].LastIndexOf(','));
                firstValue = parts[1];
                computeUserLookup = BuildUserName(destinationFormat, firstValue, secondValue, middleValue);
            }
            else
            {
                computeUserLookup = source;
            }
            return computeUserLookup;
        }

        /// <summary>
        /// Finds the destination user ID for userName, first through the entries of xo. If the
        /// result is still doy or cfz, it then tries the entries of xp by domain. mappingMessage
        /// describes the last lookup made and stays "" when none ran. Lookups write into
        /// lookupError, a local copy, so the caller's errorMessage keeps its incoming value.
        /// </summary>
        private string MapUserDestination(FieldSet fieldSet, out string mappingMessage, string userName, string fieldName, ref string errorMessage)
        {
            string strUserInformation = Resources.Messages.doy();
            string lookupError = errorMessage;
            mappingMessage = string.Empty;

            if (xo != null && xo.Count > 0 && !string.IsNullOrEmpty(userName))
            {
                foreach (MappingUsers userMapping in xo)
                {
                    // An exact, case-insensitive match on Source looks up Destination as given. A
                    // doy or a cfz result each sets its own message and leaves the result for the
                    // domain pass below.
                    if (string.Equals(userMapping.Source, userName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        strUserInformation = fieldSet.GetWeb().FindUserId(userMapping.Destination, UserIDQueryType.LoginName, ref lookupError);
                        if (strUserInformation == Resources.Messages.doy())
                        {
                            mappingMessage = Resources.Messages.chm() + userMapping.Destination + Resources.Messages.cdt();
                            break;
                        }
                        if (strUserInformation == Resources.Messages.cfz())
                        {
                            mappingMessage = Resources.Messages.dpd() + userMapping.Destination + Resources.Messages.cdt();
                            break;
                        }
                        // Any other result counts as found. The message names fieldName and
                        // ImportSettings.dks.dgq, and the break ends the search over xo.
                        mappingMessage = Resources.Messages.chn() + fieldName + Resources.Messages.cho() + ImportSettings.dks.dgq + Resources.Messages.chp();
                        break;
                    }
                    // An entry whose Source contains both the chq and bgh texts is treated as a
                    // layout key: Source is the sourceFormat and Destination the
                    // destinationFormat. Such an entry matches any userName and ends the loop, so
                    // entries after it are never tried and the order of xo matters. An exception
                    // from SplitAndBuildName, such as too few name parts, reaches the caller.
                    if (userMapping.Source.Contains(Resources.Messages.chq()) && userMapping.Source.Contains(Resources.Messages.bgh()))
                    {
                        string mappedName = SplitAndBuildName(userName, userMapping.Source, userMapping.Destination);
                        strUserInformation = fieldSet.GetWeb().FindUserId(mappedName, UserIDQueryType.LoginName, ref lookupError);
                        if (strUserInformation == Resources.Messages.doy())
                        {
                            // The failure messages name userMapping.Destination, the layout key,
                            // not the rebuilt mappedName that was actually looked up.
                            mappingMessage = Resources.Messages.chm() + userMapping.Destination + Resources.Messages.cdt();
                            break;
                        }
                        if (strUserInformation == Resources.Messages.cfz())
                        {
                            mappingMessage = Resources.Messages.dpd() + userMapping.Destination + Resources.Messages.cdt();
                            break;
                        }
                        mappingMessage = Resources.Messages.chn() + fieldName + Resources.Messages.cho() + ImportSettings.dks.dgq + Resources.Messages.chp();
                        break;
                    }
                }
            }

            // The domain pass also runs when the xo pass never ran, because doy is the start value
            // as well.
            if (strUserInformation == Resources.Messages.doy() || strUserInformation == Resources.Messages.cfz())
            {
                if (xp != null && xp.Count > 0 && !string.IsNullOrEmpty(userName))
                {
                    string domainUser = string.Empty;
                    // userName is split by ExportDb.GetDomainName and ExportDb.umsqI. The domain
                    // part is compared, trimmed and ignoring case, with each comma-separated entry
                    // of Source.
                    string domainName = ExportDb.GetDomainName(userName);
                    string accountName = ExportDb.umsqI(userName);
                    foreach (MappingDomains domainMapping in xp)
                    {
                        string[] sourceDomains = domainMapping.Source.Split(',');
                        foreach (string sourceDomain in sourceDomains)
                        {
                            if (string.Equals(sourceDomain.Trim(), domainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // A Destination that contains a dot puts the account first, joined
                                // by cgq. Otherwise Destination comes first, joined by the bfd
                                // text.
                                if (domainMapping.Destination.Contains('.'))
                                {
                                    domainUser = accountName + Resources.Messages.cgq() + domainMapping.Destination;
                                }
                                else
                                {
                                    domainUser = domainMapping.Destination + Resources.Messages.bfd() + accountName;
                                }
                                strUserInformation = fieldSet.GetWeb().FindUserId(domainUser, UserIDQueryType.LoginName, ref lookupError);
                                if (strUserInformation == Resources.Messages.doy())
                                {
                                    mappingMessage = Resources.Messages.chr() + domainUser + Resources.Messages.cdt();
                                    break;
                                }
                                if (strUserInformation == Resources.Messages.cfz())
                                {
                                    mappingMessage = Resources.Messages.chs() + domainUser + Resources.Messages.cdt();
                                    break;
                                }
                                mappingMessage = Resources.Messages.chn() + fieldName + Resources.Messages.cho() + ImportSettings.dks.dgo + Resources.Messages.chp();
                                // This break leaves only the loop over sourceDomains, and the loop
                                // over xp goes on. A later entry that also lists the domain
                                // repeats the lookup, and its result and message replace these.
                                break;
                            }
                        }
                    }
                }
            }
            return strUserInformation;
        }

        #endregion

        #region File Metadata Setting

        /// <summary>
        /// Returns the note for imported created and modified dates. It is added only when date
        /// import is enabled for this item kind and _x64updater is absent or has neither CanUpdateSystemMetadata nor CanUpdateSystemMetadataByCsom set.
        /// Otherwise it returns "". Whether the item runs under the system account chooses between
        /// chi and chj, and IsTaskValidationRun chooses the ending.
        /// </summary>
        private string BuildDateMetadataSuffix(bool IsFiles, bool isSystemAccount)
        {
            string fileMetadata = string.Empty;
            bool iFiles = false;
            bool isAccnt = false;

            try
            {
                iFiles = IsFiles;
                isAccnt = isSystemAccount;

                if (_mappingSettings != null)
                {
                    if (iFiles)
                    {
                        if (_mappingSettings.MetadataSettings.ImportFileCreatedDate || _mappingSettings.MetadataSettings.ImportFileModifiedDate)
                        {
                            if (_x64updater == null || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom))
                            {
                                if (isAccnt)
                                {
                                    fileMetadata = Resources.Messages.chi();
                                }
                                else
                                {
                                    fileMetadata = Resources.Messages.chj();
                                }
                                // For files the ending is chf on a validation run and chk
                                // otherwise. The folder branch below uses chg in place of chk.
                                if (IsTaskValidationRun)
                                {
                                    fileMetadata += (Resources.Messages.chf());
                                }
                                else
                                {
                                    fileMetadata += (Resources.Messages.chk());
                                }
                            }
                        }
                    }
                    else
                    {
                        if (_mappingSettings.MetadataSettings.ImportFolderCreatedDate || _mappingSettings.MetadataSettings.ImportFolderModifiedDate)
                        {
                            if (_x64updater == null || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom))
                            {
                                if (isAccnt)
                                {
                                    fileMetadata = Resources.Messages.chi();
                                }
                                else
                                {
                                    fileMetadata = Resources.Messages.chj();
                                }
                                if (IsTaskValidationRun)
                                {
                                    fileMetadata += (Resources.Messages.chf());
                                }
                                else
                                {
                                    fileMetadata += (Resources.Messages.chg());
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // On an exception the ending is appended to whatever text was built so far. That
                // ending is chg even for files, so a failed file run ends differently from the
                // normal chk path.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.chl(), ex.Message);
                if (IsTaskValidationRun)
                {
                    fileMetadata += (Resources.Messages.chf());
                }
                else
                {
                    fileMetadata += (Resources.Messages.chg());
                }
            }
            return fileMetadata;
        }

        /// <summary>
        /// Returns the note for imported created-by and modified-by values, built like
        /// BuildDateMetadataSuffix. The note is non-empty only when _mappingSettings exists, a
        /// by-flag for the item kind is set, and _x64updater is absent or has neither update
        /// capability. isSystemAccount picks chd or che. chf then follows on a validation run and
        /// chg otherwise, for files and folders alike.
        /// </summary>
        private string BuildByMetadataSuffix(bool IsFiles, bool isSystemAccount)
        {
            string fileAccount = string.Empty;
            bool iFiles = false;
            bool isAccnt = false;

            try
            {
                iFiles = IsFiles;
                isAccnt = isSystemAccount;

                if (_mappingSettings != null)
                {
                    if (iFiles)
                    {
                        if (_mappingSettings.MetadataSettings.ImportFileCreatedBy || _mappingSettings.MetadataSettings.ImportFileModifiedBy)
                        {
                            if (_x64updater == null || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom))
                            {
                                if (isAccnt)
                                {
                                    fileAccount = Resources.Messages.chd();
                                }
                                else
                                {
                                    fileAccount = Resources.Messages.che();
                                }
                                if (IsTaskValidationRun)
                                {
                                    fileAccount += (Resources.Messages.chf());
                                }
                                else
                                {
                                    fileAccount += (Resources.Messages.chg());
                                }
                            }
                        }
                    }
                    else
                    {
                        if (_mappingSettings.MetadataSettings.ImportFolderCreatedBy || _mappingSettings.MetadataSettings.ImportFolderModifiedBy)
                        {
                            if (_x64updater == null || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom))
                            {
                                if (isAccnt)
                                {
                                    fileAccount = Resources.Messages.chd();
                                }
                                else
                                {
                                    fileAccount = Resources.Messages.che();
                                }
                                if (IsTaskValidationRun)
                                {
                                    fileAccount += (Resources.Messages.chf());
                                }
                                else
                                {
                                    fileAccount += (Resources.Messages.chg());
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // On an exception only the ending, chf or chg, is appended, and any text built
                // before the failure stays in front of it.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.chh(), ex.Message);
                if (IsTaskValidationRun)
                {
                    fileAccount += (Resources.Messages.chf());
                }
                else
                {
                    fileAccount += (Resources.Messages.chg());
                }
            }
            return fileAccount;
        }

        /// <summary>
        /// Returns the approval-status note when the setting is not Unspecified. If the flag from
        /// connInfo is true, the note is added only when _x64updater is absent or has neither CanUpdateSystemMetadata nor CanUpdateSystemMetadataByCsom
        /// set. If that flag is false, the note is always added. connInfo must not be null, or the
        /// catch returns the chb or chc fallback.
        /// </summary>
        private string BuildApprovalSuffix(bool IsFiles, FieldSet connInfo)
        {
            string fileApprovalStatus = string.Empty;
            FieldSet connInfoTemp = null;
            bool iFiles = false;

            try
            {
                connInfoTemp = connInfo;
                iFiles = IsFiles;
                if (iFiles)
                {
                    if (_mappingSettings != null && _mappingSettings.MetadataSettings.FileContentApprovalStatus != MetadataContentApprovalStatusOptions.Unspecified)
                    {
                        // The note is wanted when the connInfo flag is false. When the flag is
                        // true, it is wanted only if _x64updater cannot update system metadata by
                        // either route. The flag is read again below to pick the text.
                        if (!connInfoTemp.__ne8c9393ff2519c6b3e0ef511() || (_x64updater == null || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom)))
                        {
                            // A true flag gives cgw or cgx, and a false flag gives cgy or cgz.
                            // IsTaskValidationRun picks the first text of each pair.
                            if (connInfoTemp.__ne8c9393ff2519c6b3e0ef511())
                            {
                                if (IsTaskValidationRun)
                                {
                                    fileApprovalStatus = Resources.Messages.cgw();
                                }
                                else
                                {
                                    fileApprovalStatus = Resources.Messages.cgx();
                                }
                            }
                            else
                            {
                                if (IsTaskValidationRun)
                                {
                                    fileApprovalStatus = Resources.Messages.cgy();
                                }
                                else
                                {
                                    fileApprovalStatus = Resources.Messages.cgz();
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Folders follow the same rules, keyed on FolderContentApprovalStatus instead
                    // of FileContentApprovalStatus.
                    if (_mappingSettings != null && _mappingSettings.MetadataSettings.FolderContentApprovalStatus != MetadataContentApprovalStatusOptions.Unspecified)
                    {
                        if (!connInfoTemp.__ne8c9393ff2519c6b3e0ef511() || (_x64updater == null || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom)))
                        {
                            if (connInfoTemp.__ne8c9393ff2519c6b3e0ef511())
                            {
                                if (IsTaskValidationRun)
                                {
                                    fileApprovalStatus = Resources.Messages.cgw();
                                }
                                else
                                {
                                    fileApprovalStatus = Resources.Messages.cgx();
                                }
                            }
                            else
                            {
                                if (IsTaskValidationRun)
                                {
                                    fileApprovalStatus = Resources.Messages.cgy();
                                }
                                else
                                {
                                    fileApprovalStatus = Resources.Messages.cgz();
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Logged with ben and cha. The fallback replaces any text already chosen rather
                // than appending to it, unlike the two suffix methods above.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.cha(), ex.Message);
                if (IsTaskValidationRun)
                {
                    fileApprovalStatus = Resources.Messages.chb();
                }
                else
                {
                    fileApprovalStatus = Resources.Messages.chc();
                }
            }
            return fileApprovalStatus;
        }

        #endregion
    }
}
