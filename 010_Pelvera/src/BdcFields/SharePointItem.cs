/*
 * Represents one file or folder in a document library, addressed by a server-relative path under
 * the site of a LibraryLocator. The locator supplies the site URL, credentials, authenticator and
 * user, group and audience resolvers. Imported column values pass through MapFieldValue, which
 * converts each one by field kind into a formatted string and collects it in a shared
 * NameValueCollection. ApplyTimestamp adds stamp entries to the same collection, and
 * LoadProperties sends the whole collection to the server in one call, so the mapping calls must
 * come before it. Existence, folder contents and list-item values are read from the server on
 * demand, and Dispose clears the collected state and drops the locator.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Globalization;
using System.Threading;
using System.Web;
using System.Xml;
using Logging;
using Lists = Pelvera.Dockit.Importing.ListManagement.Lists;
using UserGroup = Pelvera.Dockit.Importing.UserGroupManagement.UserGroup;
using TermDetails = Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails;
using Status = Pelvera.Dockit.Importing.Remoting.Status;
using UserIDQueryType = Pelvera.Dockit.Importing.Remoting.UserIDQueryType;
using ResourceStrings = Resources.ResourceStrings;
using FieldNameEncoder = ListValueSplitter.FieldNameEncoder;
using CsvFormatter = ListValueSplitter.CsvFormatter;
using FieldResolution = d.ColumnMapper.FieldResolution;
using LookupEntry = d.ColumnMapper.LookupEntry;
using InvalidTermPathException = RemoteSiteModel.InvalidTermPathException;
using TermRecord = RemoteSiteModel.ResolverSession.TermServiceClient.TermRecord;

namespace BdcFields
{
    /// <summary>
    /// Specifies an item of a document library
    /// </summary>
    public class SharePointItem : IDisposable
    {
        #region ########## Private variables ##########

        /// <summary>
        /// Source of site URL, credentials, the authenticator and the resolvers used below; Dispose
        /// sets it to null, so any member that reaches the server afterwards throws
        /// NullReferenceException.
        /// </summary>
        private LibraryLocator context;
        /// <summary>
        /// Cached outcome of VerifyExistence; Exists calls the server only while this is
        /// NotVerified, so NotFound and LicenseFeatureNotPurchased stay cached for the life of the
        /// object.
        /// </summary>
        private Status status;
        /// <summary>
        /// Path without one leading Ρ string; Rename replaces it on success.
        /// </summary>
        private string serverUrl;
        /// <summary>
        /// Part of the path after its last Ρ string, set only in the constructor and used by
        /// UpdateItem's batch.
        /// </summary>
        private string fileName;
        /// <summary>
        /// leafName and parentPath are filled by SplitPath, which GetFieldValue calls just before
        /// reading them.
        /// </summary>
        private string leafName;
        private string parentPath;
        /// <summary>
        /// Empty means dates are parsed freely with DateTime.Parse; otherwise the trimmed text is
        /// the exact pattern for ParseExact.
        /// </summary>
        private string dateFormat;
        private UserIDQueryType userIdQueryType;
        /// <summary>
        /// Shared lazy cache for ChildItems and FolderInfo; ClearFolderInfo and Dispose release it
        /// so the next access reloads.
        /// </summary>
        private FolderData folderInfo;
        /// <summary>
        /// Keyed by encoded property name; MapFieldValue and ApplyTimestamp write here and
        /// LoadProperties sends the whole collection, so entries pile up until the object is
        /// disposed.
        /// </summary>
        private NameValueCollection properties;
        /// <summary>
        /// Taxonomy fields stored with a WSS id of -1; each field is added at most once because
        /// every add is guarded by Contains.
        /// </summary>
        private List<BdcField> unresolvedFields;

        #endregion

        #region ######## Constructors ########

        internal SharePointItem(LibraryLocator locator, string path)
        {
            context = locator;

            status = Status.NotVerified;
            // Only one leading Ρ string is removed, so an input that starts with two still begins
            // with one afterwards.
            serverUrl = path.StartsWith(ResourceStrings.Ρ()) ? path.Substring(1) : path;

            // When the path holds no Ρ string, LastIndexOf gives -1, the start index becomes 0,
            // and the whole path is taken as the file name.
            fileName = serverUrl.Substring(serverUrl.LastIndexOf(ResourceStrings.Ρ()) + 1);

            properties = new NameValueCollection();
            unresolvedFields = new List<BdcField>();

            // Starts empty so the date branch of MapFieldValue can call Trim on it without a prior
            // assignment.
            dateFormat = "";
        }

        #endregion

        #region ########## Public properties ##########

        /// <summary>
        /// Use DateFormat while importing datetime
        /// </summary>
        public string DateFormat
        {
            get
            {
                return dateFormat;
            }
            set
            {
                dateFormat = value;
            }
        }

        /// <summary>
        /// Use UserIdQueryType while importing lookup user
        /// </summary>
        public UserIDQueryType UserIdQueryType
        {
            get
            {
                return userIdQueryType;
            }
            set
            {
                userIdQueryType = value;
            }
        }

        /// <summary>
        /// The item exists or not
        /// </summary>
        public bool Exists
        {
            get
            {
                if (status == Status.NotVerified)
                {
                    // Runs at most until a definite status is stored; if the request succeeds but
                    // returns no collection, status stays NotVerified and the next read tries
                    // again.
                    VerifyExistence();
                }

                return (status == Status.Exists);
            }
        }

        /// <summary>
        /// Gets the server relative path of the item
        /// </summary>
        public string ServerUrl
        {
            get
            {
                return serverUrl;
            }
        }

        /// <summary>
        /// Gets the URL of the item
        /// </summary>
        public string DisplayUrl
        {
            get
            {
                // Joins the site URL and the stored path through the avq format string; the
                // leading Ρ removed in the constructor is not put back here.
                return string.Format(ResourceStrings.avq(), context.SiteUrl, serverUrl);
            }
        }

        /// <summary>
        /// Returns the child items of the item
        /// </summary>
        public ReadOnlyCollection<SharePointItem> ChildItems
        {
            // ChildItems and FolderInfo share folderInfo. Whichever loads first decides what was
            // filled, since LoadChildItems fills only folders and neither property reloads while
            // folderInfo is set.
            get
            {
                if (folderInfo == null)
                {
                    LoadChildItems();
                }
                return folderInfo.SubFolders;
            }
        }

        /// <summary>
        /// Returns the folder information of the item
        /// </summary>
        public FolderData FolderInfo
        {
            get
            {
                if (folderInfo == null)
                {
                    // LoadFolders asks for both subfolders and files, unlike LoadChildItems, which
                    // fills only subfolders.
                    LoadFolders();
                }
                return folderInfo;
            }
        }

        /// <summary>
        /// Gets the taxonomy fields whose term was set without a resolved list item id
        /// </summary>
        public List<BdcField> UnresolvedFields
        {
            get
            {
                return unresolvedFields;
            }
        }

        /// <summary>
        /// Gets the context of the item
        /// </summary>
        public LibraryLocator Context
        {
            get
            {
                return context;
            }
        }

        /// <summary>
        /// Gets the file name of the item
        /// </summary>
        public string FileName
        {
            get
            {
                return fileName;
            }
        }
        #endregion

        #region ########## Public methods ##########

        /// <summary>
        /// Checks whether the item exists on the server
        /// </summary>
        /// <returns>true if it exists</returns>
        public bool ExistsOnServer()
        {
            // Asks the server on every call and neither reads nor updates the cached status used
            // by Exists.
            return context.Authenticator.SendEncodedRequest(serverUrl);
        }

        /// <summary>
        /// Updates the list item of the file in the given library
        /// </summary>
        /// <param name="library">Library holding the item</param>
        /// <param name="batchValue">Optional value set on the update batch</param>
        public bool UpdateItem(LibraryInfo library, string batchValue)
        {
            // Result has three outcomes: true when the response code equals avl, false when the
            // response cannot be read as code plus message, and an exception whenever an error
            // message was built.
            bool updated = false;

            Lists lists = null;
            XmlDocument document;
            XmlElement batch = null;
            XmlNode result;
            string errorMessage = string.Empty;

            try
            {
                document = new XmlDocument();

                // Batch element with two fixed attributes and an optional third one carrying
                // batchValue, which is added only when batchValue is not null or empty.
                batch = document.CreateElement(ResourceStrings.avd());
                batch.SetAttribute(ResourceStrings.ave(), ResourceStrings.avf());
                batch.SetAttribute(ResourceStrings.avg(), ResourceStrings.avh());
                if (!string.IsNullOrEmpty(batchValue))
                {
                    batch.SetAttribute(ResourceStrings.avi(), batchValue);
                }

                // The file name is HTML-encoded before being spliced between avj and avk, so
                // characters such as & or < in a name cannot break the inner XML.
                batch.InnerXml = ResourceStrings.avj() + HttpUtility.HtmlEncode(fileName) + ResourceStrings.avk();

                lists = new Lists();
                // Lists SOAP client aimed at the site URL plus ғ; credentials and the
                // authenticator's settings are applied before the call is made.
                lists.Url = context.SiteUrl + ResourceStrings.ғ();
                lists.Credentials = context.Credentials;
                context.Authenticator.ApplyAuthToSoapClient(lists);

                result = lists.UpdateListItems(library.ListId, batch);
                if (result != null)
                {
                    XmlNode resultNode = null, codeNode = null, messageNode = null, lastNode = null;
                    try
                    {
                        // Expected response: a result node whose first child is the code and whose
                        // last child is the message.
                        resultNode = result.FirstChild;
                        if (resultNode != null)
                        {
                            codeNode = resultNode.FirstChild;
                            lastNode = resultNode.LastChild;
                            if (codeNode != null)
                            {
                                // A code equal to avl is the only case that yields true.
                                if (codeNode.InnerText == ResourceStrings.avl())
                                {
                                    updated = true;
                                }
                                else
                                {
                                    messageNode = codeNode.NextSibling;
                                    // The error is built only when the message node is both the
                                    // code's next sibling and the last child, meaning exactly two
                                    // children; any other shape leaves errorMessage empty and the
                                    // method returns false.
                                    if (messageNode != null && messageNode.Equals(lastNode))
                                    {
                                        string errorCode = codeNode.InnerText;
                                        string errorText = messageNode.InnerText;

                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.avm(), ResourceStrings.avn(), codeNode.OuterXml);
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.avm(), ResourceStrings.avn(), messageNode.OuterXml);

                                        errorMessage = string.Format(ResourceStrings.avo(), errorCode, errorText);
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception parseError)
                    {
                        // Any failure while reading the response is replaced by the generic avp
                        // text, which is then thrown below after cleanup.
                        errorMessage = ResourceStrings.avp();
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.avm(), errorMessage, parseError.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                // Message combines the exception text with the list title and the item path so the
                // thrown exception names both.
                errorMessage = ex.Message + ResourceStrings.Ҝ() + library.ListTitle + ResourceStrings.є() + serverUrl + ResourceStrings.ѕ();

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.avm(), errorMessage);
            }
            finally
            {
                // The client is disposed whether the call succeeded, returned an error code or
                // threw.
                if (lists != null)
                {
                    lists.Dispose();
                    lists = null;
                }

                document = null;
                result = null;
            }

            if (!string.IsNullOrEmpty(errorMessage))
            {
                // Throwing happens only after the finally block, so the SOAP client is already
                // disposed when the caller sees the exception.
                throw new Exception(errorMessage);
            }

            return updated;
        }

        /// <summary>
        /// Converts an imported value into the stored property value of the field and keeps it for saving
        /// </summary>
        /// <param name="field">field to set</param>
        /// <param name="value">imported value</param>
        /// <param name="displayValue">value as it will be shown</param>
        /// <returns>error message, empty on success</returns>
        public string MapFieldValue(BdcField field, string value, out string displayValue)
        {
            // propertyName starts as the field name; four names, compared case-insensitively under
            // the invariant culture, are swapped for other internal names before encoding.
            string propertyName = field.Name;
            char valueType, access;
            string error = string.Empty;
            string originalValue = value;
            displayValue = string.Empty;
            string prefixedValue = string.Empty;
            string termValue = string.Empty;
            string invalidValues = string.Empty;
            string unmatchedTerms = string.Empty;
            string invalidTerms = string.Empty;
            int termOption = 100;

            if (string.Compare(ResourceStrings.asf(), propertyName, true, CultureInfo.InvariantCulture) == 0)
            {
                propertyName = ResourceStrings.asg();
            }
            else if (string.Compare(ResourceStrings.ash(), propertyName, true, CultureInfo.InvariantCulture) == 0)
            {
                propertyName = ResourceStrings.asi();
            }
            else if (string.Compare(ResourceStrings.asj(), propertyName, true, CultureInfo.InvariantCulture) == 0)
            {
                propertyName = ResourceStrings.ask();
            }
            else if (string.Compare(ResourceStrings.asl(), propertyName, true, CultureInfo.InvariantCulture) == 0)
            {
                propertyName = ResourceStrings.asm();
            }

            // Encoding runs after the remapping, so a swapped-in name is encoded the same way as
            // any other name.
            propertyName = FieldNameEncoder.EncodeFieldName(propertyName);

            // Hidden fields are marked 'R', all others 'W'; this letter and valueType are combined
            // with the value by the avc format near the end.
            access = field.IsHidden ? 'R' : 'W';

            // kind selects exactly one branch; each branch sets the valueType letter, converts
            // value and may set displayValue and error. The shared tail after the branches decides
            // what is stored.
            string kind = field.Kind;

            if (kind == ResourceStrings.asn())
            {
                valueType = 'B';
                // Lower-cased, trimmed input equal to atg becomes Җ and input equal to ath becomes
                // ati; anything else passes through as given, untrimmed, and displayValue stays
                // empty.
                string normalized = value.ToLower().Trim();
                if (normalized == ResourceStrings.atg())
                {
                    value = ResourceStrings.Җ();
                }
                else if (normalized == ResourceStrings.ath())
                {
                    value = ResourceStrings.ati();
                }
            }
            else if (kind == ResourceStrings.aso())
            {
                valueType = 'I';
                double number;
                // Parsing uses the current culture and the number is written back through
                // ToString, so for example "3.50" under a culture whose decimal mark is "."
                // becomes "3.5".
                if (double.TryParse(value, out number))
                {
                    value = number.ToString();
                    displayValue = value;
                }
                else
                {
                    // On a parse failure the stored value is ati and the error names the field, so
                    // something is still stored for this field.
                    value = ResourceStrings.ati();
                    displayValue = "";
                    error = ResourceStrings.atj() + field.Title + ResourceStrings.ς();
                }
            }
            else if (kind == ResourceStrings.asp() || kind == ResourceStrings.asq() || kind == ResourceStrings.asr())
            {
                valueType = 'T';
                // Empty input skips parsing and stays empty; the tail then falls back to
                // ParentName and switches the type letter to 'S'.
                if (value != null && value != string.Empty)
                {
                    try
                    {
                        DateTime date;
                        // This check sits inside the try, so a DateFormat set to null throws
                        // NullReferenceException here and is reported as a date error rather than
                        // escaping.
                        if (DateFormat.Trim() == "")
                        {
                            date = DateTime.Parse(value);
                            // ToUniversalTime treats a parsed time of unspecified kind as local
                            // time before FormatDate renders it.
                            value = FormatDate(date.ToUniversalTime());
                        }
                        else
                        {
                            date = DateTime.ParseExact(value, DateFormat.Trim(), CultureInfo.InvariantCulture);
                            value = FormatDate(date.ToUniversalTime());
                        }
                    }
                    catch (Exception ex)
                    {
                        value = string.Empty;
                        error = ResourceStrings.atk() + ex.Message + ResourceStrings.Ҝ() + field.Title + ResourceStrings.atl();
                    }
                }
                else
                {
                    value = string.Empty;
                }
                displayValue = value;
            }
            else if (kind == ResourceStrings.ass())
            {
                valueType = 'S';

                if (!string.IsNullOrEmpty(value))
                {
                    string rawValue = value;
                    value = string.Empty;
                    try
                    {
                        // Input wrapped in arw on both ends is split by disuv; exactly one part is
                        // accepted, and several parts are an error because a single choice allows
                        // one value.
                        if (rawValue.StartsWith(ResourceStrings.arw()) && rawValue.EndsWith(ResourceStrings.arw()))
                        {
                            string[] parts = FieldNameEncoder.disuv(rawValue);
                            if (parts != null && parts.Length > 0)
                            {
                                if (parts.Length == 1)
                                {
                                    value = parts[0].Trim();
                                }
                                else
                                {
                                    error = ResourceStrings.atm() + field.Title + ResourceStrings.atn();
                                }
                            }
                        }
                        else if (rawValue.IndexOf(';') > 0)
                        {
                            error = ResourceStrings.ato() + field.Title + ResourceStrings.atn();
                        }
                        else
                        {
                            value = rawValue.Trim();
                        }
                    }
                    catch (Exception ex)
                    {
                        // If splitting throws, the raw text is kept and still goes through
                        // matching below.
                        value = rawValue;
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.atp(), ResourceStrings.atq(), ex.Message);
                    }

                    if (value.Trim() != string.Empty)
                    {
                        string matchedValue = string.Empty;
                        // Finding the arw string still inside a single value is only logged;
                        // matching continues with the value unchanged.
                        if (value.IndexOf(ResourceStrings.arw(), StringComparison.InvariantCultureIgnoreCase) >= 0)
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.atp(), ResourceStrings.atr(), field.Title, value);
                        }
                        // A match against the allowed values replaces the text with the matched
                        // form; an unmatched value is kept only when the field accepts new values,
                        // otherwise it is cleared and an error names it.
                        if (BdcField.TryMatchValue(field.AppendValues, value, out matchedValue))
                        {
                            value = matchedValue;
                            displayValue = matchedValue;
                        }
                        else if (field.AppendsNewValues)
                        {
                            displayValue = value;
                        }
                        else
                        {
                            error = ResourceStrings.ats() + value + ResourceStrings.att() + field.Title + ResourceStrings.atu();
                            value = "";
                        }
                    }
                }
            }
            else if (kind == ResourceStrings.ast())
            {
                valueType = 'S';

                if (value != null && value != String.Empty)
                {
                    string[] choices = null;

                    // Wrapped input is split by disuv, plain input on ';'; each choice is matched,
                    // appended or rejected in turn.
                    if (value.StartsWith(ResourceStrings.arw()) && value.EndsWith(ResourceStrings.arw()))
                    {
                        choices = FieldNameEncoder.disuv(value);
                    }
                    else
                    {
                        choices = value.Split(';');
                    }
                    value = "";
                    if (choices != null)
                    {
                        foreach (string choice in choices)
                        {
                            string matchedChoice = string.Empty;
                            if (choice.IndexOf(ResourceStrings.arw(), StringComparison.InvariantCultureIgnoreCase) >= 0)
                            {
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.atp(), ResourceStrings.atv(), field.Title, choice);
                            }
                            if (BdcField.TryMatchValue(field.AppendValues, choice, out matchedChoice))
                            {
                                // Each accepted choice is followed by arw, so with both choices
                                // accepted "a;b" becomes a, arw, b, arw, and the check below then
                                // adds a leading arw.
                                value += matchedChoice.Trim() + ResourceStrings.arw();
                            }
                            else if (field.AppendsNewValues)
                            {
                                value += choice.Trim() + ResourceStrings.arw();
                            }
                            else
                            {
                                // Rejected non-empty choices are collected and joined by λ for the
                                // error; an empty piece such as the middle of "a;;b" that is
                                // neither matched nor appended is dropped without a message.
                                if (!string.IsNullOrEmpty(choice))
                                {
                                    invalidValues += choice + ResourceStrings.λ();
                                }
                            }
                        }
                    }
                    if (!string.IsNullOrEmpty(invalidValues))
                    {
                        error = ResourceStrings.atw() + field.Title + ResourceStrings.atx() + invalidValues;
                    }
                    if (value != null && value != String.Empty)
                    {
                        // Ensures the stored multi-choice value both starts and ends with arw
                        // whatever the input looked like.
                        if (!value.StartsWith(ResourceStrings.arw()))
                        {
                            value = ResourceStrings.arw() + value;
                        }
                        if (!value.EndsWith(ResourceStrings.arw()))
                        {
                            value = value + ResourceStrings.arw();
                        }
                    }
                    displayValue = value;
                }
            }
            else if (kind == ResourceStrings.asu())
            {
                valueType = 'I';
                // A field whose title equals aty, ignoring case, returns at once: nothing is
                // stored in properties and displayValue stays empty.
                if (String.Compare(ResourceStrings.aty(), field.Title, true) == 0) { return String.Empty; }
                string rawLookup = value;
                value = String.Empty;
                try
                {
                    // Same single-value unwrapping as the single-choice branch, with its own error
                    // texts.
                    if (rawLookup.StartsWith(ResourceStrings.arw()) && rawLookup.EndsWith(ResourceStrings.arw()))
                    {
                        string[] parts = FieldNameEncoder.disuv(rawLookup);
                        if (parts != null && parts.Length > 0)
                        {
                            if (parts.Length == 1)
                            {
                                value = parts[0];
                            }
                            else
                            {
                                error = ResourceStrings.atz() + field.Title + ResourceStrings.atn();
                            }
                        }
                    }
                    else if (rawLookup.IndexOf(';') > 0)
                    {
                        error = ResourceStrings.aua() + field.Title + ResourceStrings.atn();
                    }
                    else
                    {
                        value = rawLookup;
                    }
                }
                catch (Exception ex)
                {
                    value = rawLookup;
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.atp(), ResourceStrings.aub(), ex.Message);
                }
                if (value.Trim() != string.Empty)
                {
                    string lookupId = ResourceStrings.Щ();
                    // ResolveLookupId leaves the Щ marker in lookupId when nothing was found; in
                    // that case the text is kept as the value and the error gains a ϋ separator
                    // plus a message quoting the value.
                    error = ResolveLookupId(field, value, out lookupId);
                    if (lookupId != ResourceStrings.Щ())
                    {
                        value = lookupId;
                    }
                    else
                    {
                        if (error != string.Empty && !error.EndsWith(ResourceStrings.ϋ()))
                        {
                            error = error + ResourceStrings.ϋ();
                        }
                        error = error + ResourceStrings.auc() + CsvFormatter.Quotes(value) + ResourceStrings.aud() + field.Title + ResourceStrings.aue();
                    }
                }
                // displayValue is set only when the stored value differs from the input, so a
                // value that resolved to text identical to the input keeps an empty displayValue.
                if (originalValue != value)
                {
                    displayValue = value;
                }
            }
            else if (kind == ResourceStrings.asv())
            {
                valueType = 'S';
                string lookupIds = string.Empty;

                string[] lookups = null;

                if (value.StartsWith(ResourceStrings.arw()) && value.EndsWith(ResourceStrings.arw()))
                {
                    lookups = FieldNameEncoder.disuv(value);
                }
                else
                {
                    // Plain input is split on ';' with empty pieces kept; blank or whitespace-only
                    // pieces are skipped by the Trim check in the loop.
                    lookups = value.Split(';');
                }

                if (lookups != null)
                {
                    foreach (string lookup in lookups)
                    {
                        string lookupId = ResourceStrings.Щ();
                        if (lookup.Trim() != string.Empty)
                        {
                            // Errors from every entry are appended, each closed with ϋ, so one
                            // call can report several failed lookups.
                            error += ResolveLookupId(field, lookup.Trim(), out lookupId);
                            if (error != string.Empty && !error.EndsWith(ResourceStrings.ϋ()))
                            {
                                error = error + ResourceStrings.ϋ();
                            }

                            if (lookupId != ResourceStrings.Щ())
                            {
                                // Each id is wrapped in arw on both sides, so ids 4 and 9 give arw
                                // 4 arw arw 9 arw; unresolved entries add only a message, not a
                                // placeholder.
                                lookupIds = lookupIds + ResourceStrings.arw() + lookupId + ResourceStrings.arw();
                            }
                            else
                            {
                                error = error + ResourceStrings.auc() + CsvFormatter.Quotes(lookup) + ResourceStrings.aud() + field.Title + ResourceStrings.aue();
                            }
                        }
                    }
                }
                // value here holds only ids; when none resolve it is empty and the tail falls back
                // to ParentName.
                value = lookupIds;

                if (originalValue != value)
                {
                    displayValue = value;
                }
            }
            else if (kind == ResourceStrings.asw())
            {
                valueType = 'I';
                string rawUser = value;
                value = string.Empty;
                try
                {
                    if (rawUser.StartsWith(ResourceStrings.arw()) && rawUser.EndsWith(ResourceStrings.arw()))
                    {
                        string[] parts = FieldNameEncoder.disuv(rawUser);
                        if (parts != null && parts.Length > 0)
                        {
                            if (parts.Length == 1)
                            {
                                value = parts[0];
                            }
                            else
                            {
                                error = ResourceStrings.auf() + field.Title + ResourceStrings.atn();
                            }
                        }
                    }
                    else if (rawUser.IndexOf(';') > 0)
                    {
                        error = ResourceStrings.aug() + field.Title + ResourceStrings.atn();
                    }
                    else
                    {
                        value = rawUser;
                    }
                }
                catch (Exception ex)
                {
                    value = rawUser;
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.atp(), ResourceStrings.auh(), ex.Message);
                }
                if (value.Trim() != string.Empty)
                {
                    string userId = ResourceStrings.Щ();
                    // The trimmed text is resolved through up to three sources in ResolveUserId; a
                    // found id replaces the value.
                    error = ResolveUserId(field, value.Trim(), out userId);
                    if (userId != ResourceStrings.Щ())
                    {
                        value = userId;
                    }
                    else if (error != string.Empty && !error.EndsWith(ResourceStrings.ϋ()))
                    {
                        error = error + ResourceStrings.ϋ();
                    }
                }
                if (originalValue != value)
                {
                    displayValue = value;
                }
            }
            else if (kind == ResourceStrings.asx())
            {
                string userIds = string.Empty;
                valueType = 'S';
                string[] users = null;

                if (value.StartsWith(ResourceStrings.arw()) && value.EndsWith(ResourceStrings.arw()))
                {
                    users = FieldNameEncoder.disuv(value);
                }
                else
                {
                    users = value.Split(';');
                }

                if (users != null)
                {
                    foreach (string user in users)
                    {
                        string userId = ResourceStrings.Щ();
                        if (user.Trim() != string.Empty)
                        {
                            // Unresolved users are left out of the joined list; their only trace
                            // is whatever message ResolveUserId returned.
                            error += ResolveUserId(field, user.Trim(), out userId);

                            if (error != string.Empty && !error.EndsWith(ResourceStrings.ϋ()))
                            {
                                error = error + ResourceStrings.ϋ();
                            }
                            if (userId != ResourceStrings.Щ())
                            {
                                // Same arw wrapping per id as the multi-lookup branch.
                                userIds = userIds + ResourceStrings.arw() + userId + ResourceStrings.arw();
                            }
                        }
                    }
                }
                value = userIds;
                if (originalValue != value)
                {
                    displayValue = value;
                }
            }
            else if (kind == ResourceStrings.asy())
            {
                valueType = 'S';
                // context.ResolveAudiences both converts the value and produces displayValue, which then becomes
                // the stored value.
                error = context.ResolveAudiences(value, out displayValue);
                value = displayValue;
                if (!string.IsNullOrEmpty(error))
                {
                    // The aui suffix is added only when the resolver returned a non-empty error.
                    error += ResourceStrings.aui();
                }
            }
            else if (kind == ResourceStrings.asz())
            {
                valueType = 'S';
                // Every ό string in the value is replaced by ϋ.
                value = value.Replace(ResourceStrings.ό(), ResourceStrings.ϋ());
                displayValue = value;
            }
            else if (kind == ResourceStrings.ata())
            {
                valueType = 'S';
                value = BdcField.BuildFieldFormula(value);
                displayValue = value;
            }
            else if (kind == ResourceStrings.atb())
            {
                valueType = 'S';
                value = BdcField.FormatLookupName(value);
                displayValue = value;
            }
            else if (kind == ResourceStrings.ara())
            {
                valueType = 'S';
                // A blank value is cleared with no error; otherwise only values starting with auj
                // or auk, ignoring case, are kept, and any other value is cleared with the aul
                // error.
                if (string.IsNullOrEmpty(value.Trim()))
                {
                    displayValue = string.Empty;
                    value = string.Empty;
                    error = string.Empty;
                }
                else if (value.StartsWith(ResourceStrings.auj(), StringComparison.InvariantCultureIgnoreCase) || value.StartsWith(ResourceStrings.auk(), StringComparison.InvariantCultureIgnoreCase))
                {
                    displayValue = value;
                }
                else
                {
                    displayValue = string.Empty;
                    value = string.Empty;
                    error = ResourceStrings.aul();
                }
            }
            else if (kind == ResourceStrings.atc())
            {
                valueType = 'D';
                // Stored with type letter 'D' and passed through as given.
                displayValue = value;
            }
            else if (kind == ResourceStrings.atd())
            {
                valueType = 'S';

                FieldResolution resolution = null;
                // field.ResolveValue supplies the error, the display text and, when it found a
                // match, the resolution with secondary values; value is reset so it is stored only
                // if a secondary entry sets it.
                error = field.ResolveValue(value, out displayValue, out resolution);
                value = string.Empty;

                if (resolution != null)
                {
                    try
                    {
                        // The asb-prefixed display text goes under the encoded BdcParameter key,
                        // not under propertyName; value is then nulled so the tail stores nothing
                        // unless a secondary entry matches.
                        value = ResourceStrings.asb() + displayValue;

                        string parameterKey = FieldNameEncoder.EncodeFieldName(field.BdcParameter);

                        properties.Set(parameterKey, value);
                        value = null;

                        foreach (LookupEntry entry in resolution.SecondaryBdcValues)
                        {
                            // The secondary entry named like field.DefaultValue, ignoring case,
                            // supplies both the display and the stored value; when several entries
                            // match, the last one wins.
                            if (string.Equals(entry.SecondaryFieldName, field.DefaultValue, StringComparison.InvariantCultureIgnoreCase))
                            {
                                displayValue = entry.SecondaryFieldValue;
                                value = displayValue;
                            }

                            string encodedName = HttpUtility.UrlEncode(entry.SecondaryFieldName);
                            // FilterMap is keyed by URL-encoded secondary names and gives the name
                            // of a related column that should receive this secondary value.
                            if (field.FilterMap.ContainsKey(encodedName))
                            {
                                string relatedDisplayValue = string.Empty;
                                string relatedName = field.FilterMap[encodedName];

                                foreach (BdcField related in field.Context.ListColumns)
                                {
                                    try
                                    {
                                        if (!related.Equals(field) && string.Equals(relatedName, related.Name, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            // The first other column with that name is mapped
                                            // recursively into the same properties collection; its
                                            // error and display value are discarded, and the break
                                            // stops at that first column.
                                            MapFieldValue(related, entry.SecondaryFieldValue, out relatedDisplayValue);
                                            break;
                                        }
                                    }
                                    catch (Exception relatedError)
                                    {
                                        // A failure for one related column is logged and the scan
                                        // moves on to the next column.
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.atp(), ResourceStrings.aum(), relatedError.Message);
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.atp(), ex.Message);
                    }
                }
            }
            else if (kind == ResourceStrings.ate())
            {
                valueType = 'S';

                if (!string.IsNullOrEmpty(value))
                {
                    string termText = string.Empty;
                    int termWssId = -1;

                    try
                    {
                        // TermLimit is passed to FindTermDetails as the search option.
                        termOption = field.Context.TermLimit;

                        termText = value.Trim();
                        value = string.Empty;
                        // A ';' after the first character means several terms, which a single-term
                        // field rejects.
                        if (termText.IndexOf(';') > 0)
                        {
                            error = ResourceStrings.aun() + field.Title + ResourceStrings.atn();
                        }
                        else if (field.Context.SiteColumnMapper != null && field.Context.SiteColumnMapper.dbn)
                        {
                            TermDetails term = FindTermDetails(field, termText, termOption);
                            // Only when the local search finds nothing and the field allows new
                            // terms is the remote resolver tried; a bad path gives the auo/aup
                            // error, and any other failure passes its message on.
                            if (term == null && field.AllowsAppend)
                            {
                                try
                                {
                                    term = RemoteDocument.ResolveTermDetails(field, termText);
                                }
                                catch (InvalidTermPathException)
                                {
                                    term = null;
                                    error = ResourceStrings.auo() + termText + ResourceStrings.aup();
                                }
                                catch (Exception resolveError)
                                {
                                    term = null;
                                    error = resolveError.Message;
                                }
                            }

                            if (term != null)
                            {
                                // A non-numeric TermWssID becomes -1, which later puts the field
                                // into unresolvedFields.
                                if (!int.TryParse(term.TermWssID, out termWssId))
                                {
                                    termWssId = -1;
                                }
                                displayValue = string.Concat(term.TermLabel, ResourceStrings.ь(), term.TermGUID);
                                // For WSS id 12, label L and id G, displayValue is L, ь, G and
                                // termValue is 12, arw, then that display value.
                                termValue = string.Concat(termWssId, ResourceStrings.arw(), displayValue);
                                if (string.IsNullOrEmpty(termValue))
                                {
                                    value = termText;
                                }
                                else
                                {
                                    value = termValue;
                                }
                            }
                            else if (string.IsNullOrEmpty(error))
                            {
                                unmatchedTerms = termText;
                                error = ResourceStrings.auq() + unmatchedTerms + ResourceStrings.aur() + field.Title + ResourceStrings.aus();
                            }

                            if (string.IsNullOrEmpty(error) && !string.IsNullOrEmpty(termValue))
                            {
                                try
                                {
                                    prefixedValue = ResourceStrings.asb() + termValue;
                                    string labelValue = ResourceStrings.asb() + displayValue;
                                    // Both entries are written only with no error and a built term
                                    // value: the encoded field name receives the asb-prefixed term
                                    // value and the encoded ResolvedValue name the asb-prefixed
                                    // label.
                                    if (termWssId == -1 && !unresolvedFields.Contains(field))
                                    {
                                        unresolvedFields.Add(field);
                                    }
                                    // Unless propertyName was remapped, it equals this key, so the
                                    // tail later overwrites it with the avc-formatted value; only
                                    // the ResolvedValue entry keeps the asb form.
                                    properties.Set(FieldNameEncoder.EncodeFieldName(field.Name), prefixedValue);
                                    properties.Set(FieldNameEncoder.EncodeFieldName(field.ResolvedValue), labelValue);
                                }
                                catch (Exception setError)
                                {
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.atp(), ResourceStrings.aut(), field.Title, setError.Message);
                                }
                            }
                        }
                        else if (field.ResolverState != null)
                        {
                            TermRecord record = null;
                            // This source gives no WSS id, so termWssId stays -1: the stored value
                            // starts with -1 and each successful field is added to
                            // unresolvedFields.
                            record = field.ResolverState.GetTermAtPath(termText);
                            if (record == null && field.AllowsAppend)
                            {
                                try
                                {
                                    record = RemoteDocument.ResolveTermRecord(field, termText);
                                }
                                catch (InvalidTermPathException)
                                {
                                    record = null;
                                    error = ResourceStrings.auo() + termText + ResourceStrings.aup();
                                }
                                catch (Exception resolveError)
                                {
                                    record = null;
                                    error = resolveError.Message;
                                }
                            }

                            if (record != null)
                            {
                                displayValue = string.Concat(record.RecordLabel, ResourceStrings.ь(), record.RecordId);
                                termValue = string.Concat(termWssId, ResourceStrings.arw(), displayValue);
                                if (string.IsNullOrEmpty(termValue))
                                {
                                    value = termText;
                                }
                                else
                                {
                                    value = termValue;
                                }
                            }
                            else if (string.IsNullOrEmpty(error))
                            {
                                unmatchedTerms = termText;
                                error = ResourceStrings.auq() + unmatchedTerms + ResourceStrings.aur() + field.Title + ResourceStrings.aus();
                            }

                            if (string.IsNullOrEmpty(error) && !string.IsNullOrEmpty(termValue))
                            {
                                try
                                {
                                    prefixedValue = ResourceStrings.asb() + termValue;
                                    string labelValue = ResourceStrings.asb() + displayValue;
                                    if (termWssId == -1 && !unresolvedFields.Contains(field))
                                    {
                                        unresolvedFields.Add(field);
                                    }
                                    properties.Set(FieldNameEncoder.EncodeFieldName(field.Name), prefixedValue);
                                    properties.Set(FieldNameEncoder.EncodeFieldName(field.ResolvedValue), labelValue);
                                }
                                catch (Exception setError)
                                {
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ResourceStrings.auu(), field.Title, setError.Message);
                                }
                            }
                        }
                        else
                        {
                            error = ResourceStrings.auv() + field.Title + ResourceStrings.atn();
                        }
                    }
                    catch (Exception ex)
                    {
                        // If anything above throws, the trimmed input is kept as value and the
                        // tail stores it in the avc format.
                        value = termText;
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ex.Message);
                    }
                }
            }
            else if (kind == ResourceStrings.atf())
            {
                valueType = 'S';

                if (!string.IsNullOrEmpty(value))
                {
                    string termsText = string.Empty;
                    int termsWssId = -1;

                    try
                    {
                        termOption = field.Context.TermLimit;

                        termsText = value.Trim();
                        value = string.Empty;

                        // A field named auw, ignoring case, bypasses term lookup: the raw text is
                        // stored under the aux key with the asb prefix, and value stays empty so
                        // the tail stores nothing under the field's own name.
                        if (field.Name.Equals(ResourceStrings.auw(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            properties.Set(ResourceStrings.aux(), ResourceStrings.asb() + termsText);
                        }
                        else if (field.Context.SiteColumnMapper != null && field.Context.SiteColumnMapper.dbn)
                        {
                            // Labels are split on ';' with empty entries removed, so "A;;B" yields
                            // two labels.
                            string[] labels = termsText.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
                            if (labels != null)
                            {
                                foreach (string label in labels)
                                {
                                    TermDetails term = FindTermDetails(field, label, termOption);
                                    if (term == null && field.AllowsAppend)
                                    {
                                        try
                                        {
                                            term = RemoteDocument.ResolveTermDetails(field, label);
                                        }
                                        catch (InvalidTermPathException)
                                        {
                                            // A bad path only adds the label to invalidTerms and
                                            // the loop continues; any other failure sets error,
                                            // which blocks storing and keeps later misses out of
                                            // unmatchedTerms.
                                            term = null;
                                            invalidTerms += label + ResourceStrings.λ();
                                        }
                                        catch (Exception resolveError)
                                        {
                                            term = null;
                                            error = resolveError.Message;
                                        }
                                    }

                                    if (term != null)
                                    {
                                        // termsWssId keeps only the last parsed id, so the
                                        // unresolvedFields check below depends on the last found
                                        // term alone.
                                        if (!int.TryParse(term.TermWssID, out termsWssId))
                                        {
                                            termsWssId = -1;
                                        }
                                        displayValue += term.TermLabel + ResourceStrings.ь() + term.TermGUID + ResourceStrings.λ();
                                        // Terms accumulate in order: ids 3 and 5 give 3, arw, A ь
                                        // g1, arw, 5, arw, B ь g2, arw, while displayValue gathers
                                        // A ь g1 λ B ь g2 λ.
                                        termValue = termValue + termsWssId + ResourceStrings.arw() + term.TermLabel + ResourceStrings.ь() + term.TermGUID + ResourceStrings.arw();

                                        if (string.IsNullOrEmpty(termValue))
                                        {
                                            value = termsText;
                                        }
                                        else
                                        {
                                            value = termValue;
                                        }
                                    }
                                    else if (string.IsNullOrEmpty(error))
                                    {
                                        unmatchedTerms = unmatchedTerms + label + ResourceStrings.λ();
                                    }
                                }
                            }
                            // Found terms are stored even when other labels were missing; the
                            // missing ones are reported only through the error set afterwards.
                            if (string.IsNullOrEmpty(error) && !string.IsNullOrEmpty(termValue))
                            {
                                try
                                {
                                    prefixedValue = ResourceStrings.asb() + termValue;
                                    string labelValue = ResourceStrings.asb() + displayValue;
                                    if (termsWssId == -1 && !unresolvedFields.Contains(field))
                                    {
                                        unresolvedFields.Add(field);
                                    }
                                    properties.Set(FieldNameEncoder.EncodeFieldName(field.Name), prefixedValue);
                                    properties.Set(FieldNameEncoder.EncodeFieldName(field.ResolvedValue), labelValue);
                                }
                                catch (Exception setError)
                                {
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.atp(), ResourceStrings.auy(), field.Title, setError.Message);
                                }
                            }

                            // invalidTerms takes precedence over unmatchedTerms, and either one
                            // replaces any earlier error text.
                            if (!string.IsNullOrEmpty(invalidTerms))
                            {
                                error = ResourceStrings.auz() + field.Title + ResourceStrings.ava() + invalidTerms;
                            }
                            else if (!string.IsNullOrEmpty(unmatchedTerms))
                            {
                                error = ResourceStrings.auz() + field.Title + ResourceStrings.avb() + unmatchedTerms;
                            }
                        }
                        else if (field.ResolverState != null)
                        {
                            // Same per-label flow as above, but with ResolverState; termsWssId is
                            // never parsed here, so it stays -1 and a successful field always
                            // enters unresolvedFields.
                            string[] labels = termsText.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
                            if (labels != null)
                            {
                                foreach (string label in labels)
                                {
                                    TermRecord record = null;
                                    record = field.ResolverState.GetTermAtPath(label);
                                    if (record == null && field.AllowsAppend)
                                    {
                                        try
                                        {
                                            record = RemoteDocument.ResolveTermRecord(field, label);
                                        }
                                        catch (InvalidTermPathException)
                                        {
                                            record = null;
                                            invalidTerms += label + ResourceStrings.λ();
                                        }
                                        catch (Exception resolveError)
                                        {
                                            record = null;
                                            error = resolveError.Message;
                                        }
                                    }

                                    if (record != null)
                                    {
                                        displayValue += record.RecordLabel + ResourceStrings.ь() + record.RecordId + ResourceStrings.λ();
                                        termValue = termValue + termsWssId + ResourceStrings.arw() + record.RecordLabel + ResourceStrings.ь() + record.RecordId + ResourceStrings.arw();

                                        if (string.IsNullOrEmpty(termValue))
                                        {
                                            value = termsText;
                                        }
                                        else
                                        {
                                            value = termValue;
                                        }
                                    }
                                    else if (string.IsNullOrEmpty(error))
                                    {
                                        unmatchedTerms = unmatchedTerms + label + ResourceStrings.λ();
                                    }
                                }
                            }
                            if (string.IsNullOrEmpty(error) && !string.IsNullOrEmpty(termValue))
                            {
                                try
                                {
                                    prefixedValue = ResourceStrings.asb() + termValue;
                                    string labelValue = ResourceStrings.asb() + displayValue;
                                    if (termsWssId == -1 && !unresolvedFields.Contains(field))
                                    {
                                        unresolvedFields.Add(field);
                                    }
                                    properties.Set(FieldNameEncoder.EncodeFieldName(field.Name), prefixedValue);
                                    properties.Set(FieldNameEncoder.EncodeFieldName(field.ResolvedValue), labelValue);
                                }
                                catch (Exception setError)
                                {
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.atp(), ResourceStrings.auy(), field.Title, setError.Message);
                                }
                            }

                            if (!string.IsNullOrEmpty(invalidTerms))
                            {
                                error = ResourceStrings.auz() + field.Title + ResourceStrings.ava() + invalidTerms;
                            }
                            else if (!string.IsNullOrEmpty(unmatchedTerms))
                            {
                                error = ResourceStrings.auz() + field.Title + ResourceStrings.avb() + unmatchedTerms;
                            }
                        }
                        else
                        {
                            error = ResourceStrings.auv() + field.Title + ResourceStrings.atn();
                        }
                    }
                    catch (Exception ex)
                    {
                        value = termsText;
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ex.Message);
                    }
                }
            }
            else
            {
                // Any kind not listed above is stored as text, unchanged.
                valueType = 'S';
                displayValue = value;
            }

            // The audience resolver or field.ResolveValue may hand back null; callers always
            // receive a string.
            if (displayValue == null)
                displayValue = "";

            // An empty result falls back to field.ParentName; date kinds then switch to 'S' so the
            // fallback is tagged as text.
            if (value == null || value == string.Empty)
            {
                value = field.ParentName;
                if (field.Kind == ResourceStrings.asp() || field.Kind == ResourceStrings.asq() || field.Kind == ResourceStrings.asr())
                {
                    valueType = 'S';
                }

                // For these two cases null means that nothing is stored under propertyName, even
                // after the ParentName fallback.
                if (field.Kind == ResourceStrings.atd())
                {
                    value = null;
                }
                if (field.Name == ResourceStrings.auw())
                {
                    value = null;
                }
            }
            if (value != null)
            {
                // Final stored form is the avc format filled with the type letter, the access
                // letter and the converted value; the key ends up holding only this latest value.
                value = string.Format(ResourceStrings.avc(), valueType, access, value);

                if (Array.IndexOf(properties.AllKeys, propertyName) >= 0)
                {
                    properties.Set(propertyName, value);
                }
                else
                {
                    properties.Add(propertyName, value);
                }
            }
            // An empty string means success; a non-empty error can still come with a stored
            // fallback value.
            return error;
        }

        /// <summary>
        /// Sets the time stamp properties of the item
        /// </summary>
        public void ApplyTimestamp()
        {
            try
            {
                // Sets ary to the fixed arz value and asa to asb plus the current UTC time in
                // format asc followed by asd; both replace earlier values, and failures are only
                // logged.
                properties.Set(ResourceStrings.ary(), ResourceStrings.arz());
                properties.Set(ResourceStrings.asa(), ResourceStrings.asb() + DateTime.UtcNow.ToString(ResourceStrings.asc()) + ResourceStrings.asd());
            }
            catch (Exception e)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.ase(), e.Message);
            }
        }

        /// <summary>
        /// Saves the collected property values of the item on the server
        /// </summary>
        /// <returns>true on success</returns>
        public bool LoadProperties()
        {
            string resultCode = "";
            string resultMessage = "";
            // The server's result code and message are discarded; only the boolean reaches the
            // caller, and the collection is not cleared, so a second call sends the same entries
            // again.
            return context.Authenticator.SendAndReadPair(serverUrl, properties, out resultCode, out resultMessage);
        }

        /// <summary>
        /// Gets a value of the list item of this file.
        /// </summary>
        /// <param name="listName">Name of the list holding the item</param>
        /// <param name="valueKind">Kind of value requested</param>
        /// <returns>the requested value, empty if it cannot be found</returns>
        public string GetFieldValue(string listName, string valueKind)
        {
            string primaryValue, secondaryValue, lookupValue;

            Lists lists = new Lists();
            // This client uses the arm path, while UpdateItem and ResolveLookupId use ғ.
            lists.Url = context.SiteUrl + ResourceStrings.arm();
            lists.Credentials = context.Credentials;
            context.Authenticator.ApplyAuthToSoapClient(lists);

            XmlDocument document = new XmlDocument();
            XmlDocument resultDocument = new XmlDocument();

            XmlNode query = document.CreateNode(XmlNodeType.Element, ResourceStrings.њ(), "");
            XmlNode queryOptions = document.CreateNode(XmlNodeType.Element, ResourceStrings.ґ(), "");
            XmlNode viewFields = document.CreateNode(XmlNodeType.Element, ResourceStrings.џ(), "");

            try
            {
                // SplitPath must run before the two query strings below read parentPath and
                // leafName.
                SplitPath();
                viewFields.InnerXml = ResourceStrings.arn();
                // Query options scope the search to the parent folder and the query matches the
                // leaf name; both are HTML-encoded before being spliced into the XML.
                queryOptions.InnerXml = ResourceStrings.aro() + HttpUtility.HtmlEncode(parentPath) + ResourceStrings.arp();
                query.InnerXml = ResourceStrings.arq() + HttpUtility.HtmlEncode(leafName) + ResourceStrings.ў();
                XmlNode result = lists.GetListItems(listName, "", query, viewFields, ResourceStrings.arr(), queryOptions, null);

                // The response is wrapped with the җ prefix so it loads as a document; its Қ child
                // holds one element per row.
                resultDocument.LoadXml(ResourceStrings.җ() + result.OuterXml);
                XmlElement data = resultDocument.DocumentElement[ResourceStrings.Қ()];
                // Every branch returns from the first row except the last one, which moves to the
                // next row when the lookup text lacks arw; a missing attribute throws, is logged,
                // and the method returns "".
                foreach (XmlElement row in data.ChildNodes)
                {
                    primaryValue = row.Attributes[ResourceStrings.ars()].Value;
                    secondaryValue = row.Attributes[ResourceStrings.art()].Value;
                    lookupValue = row.Attributes[ResourceStrings.aru()].Value;

                    // arv and κ both return the primary value and ι the secondary one; any other
                    // kind returns the lookup text before its first arw, so 17, arw, name gives
                    // "17".
                    if (valueKind == ResourceStrings.arv())
                    {
                        return (primaryValue);
                    }
                    else if (valueKind == ResourceStrings.κ())
                    {
                        return (primaryValue);
                    }
                    else if (valueKind == ResourceStrings.ι())
                    {
                        return (secondaryValue);
                    }
                    else
                    {
                        int separatorIndex = lookupValue.IndexOf(ResourceStrings.arw());
                        if (separatorIndex > -1)
                        {
                            return (lookupValue.Substring(0, separatorIndex));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.arx(), ex.Message);
            }
            return ("");
        }

        /// <summary>
        /// Renames the item
        /// </summary>
        /// <param name="newName">the new name</param>
        /// <returns>true on success false on failure</returns>
        public bool Rename(string newName)
        {
            // Keeps everything up to and including the last Ρ string and appends the new name;
            // with no Ρ in the path the result is just newName.
            string newPath = serverUrl.Substring(0, serverUrl.LastIndexOf(ResourceStrings.Ρ()) + 1) + newName;
            if (context.Authenticator.SendCredentialsRequest(serverUrl, newPath))
            {
                // Only serverUrl changes on success; fileName, leafName and parentPath keep their
                // earlier values.
                serverUrl = newPath;
            }
            else
            {
                return false;
            }
            return true;
        }
        #endregion

        #region ########## Private methods ##########
        private void SplitPath()
        {
            try
            {
                // Splits on '/', so "Docs/Sub/a.txt" gives parent "Docs/Sub" and leaf "a.txt".
                int separatorIndex = serverUrl.LastIndexOf('/');
                if (separatorIndex > -1)
                {
                    parentPath = serverUrl.Substring(0, separatorIndex);
                    leafName = serverUrl.Substring(separatorIndex + 1);
                }
                else
                {
                    // A path without '/' is logged and treated as a leaf in the root, with an
                    // empty parent.
                    parentPath = string.Empty;
                    leafName = serverUrl;
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.ark(), ResourceStrings.arl(), serverUrl);
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.ark(), serverUrl, ex.Message);
            }
        }

        private void VerifyExistence()
        {
            NameValueCollection result = null;
            // Reset first so that a successful request with no result collection leaves the status
            // unverified instead of keeping an old value.
            status = Status.NotVerified;
            try
            {
                if (!context.Authenticator.RequestParameters(serverUrl, out result))
                {
                    status = Status.NotFound;
                    return;
                }
            }
            catch (Exception)
            {
                // A thrown request counts as not found; result stays null, so the check below is
                // skipped.
                status = Status.NotFound;
            }
            if (result != null)
            {
                // A response carrying the а key marks the feature as not purchased; any other
                // response means the item exists.
                status = (Array.IndexOf<string>(result.AllKeys, ResourceStrings.а()) == -1) ? Status.Exists : Status.LicenseFeatureNotPurchased;
                result.Clear();
                result = null;
            }
        }

        private void LoadFolders()
        {
            folderInfo = new FolderData();
            // The new FolderData is assigned before the call so its folder and file fields can be
            // filled in place as out arguments.
            context.Authenticator.ParseChildItemsWithRefs(this, out folderInfo.folders, out folderInfo.files);
        }

        private void LoadChildItems()
        {
            folderInfo = new FolderData();
            // Fills only subfolders; the file list of this FolderData is left as FolderData
            // creates it.
            context.Authenticator.ParseChildItems(this, out folderInfo.folders);
        }

        private string FormatDate(DateTime time)
        {
            // Index 0 is an empty placeholder so that time.Month, which runs from 1 to 12, indexes
            // the month names directly.
            string[] months = new string[] {
                "", ResourceStrings.ң(), ResourceStrings.Ү(), ResourceStrings.ү(), ResourceStrings.Ұ(), ResourceStrings.ұ(), ResourceStrings.Ҳ(), ResourceStrings.ҳ()
                , ResourceStrings.Ҹ(), ResourceStrings.ҹ(), ResourceStrings.Һ(), ResourceStrings.һ(), ResourceStrings.Ә() };
            // Day part, month name, year part and a time part are joined by Ө; the three time
            // pieces are joined by arf and closed by arj.
            return time.ToString(ResourceStrings.ә()) + ResourceStrings.Ө() + months[time.Month] + ResourceStrings.Ө() + time.ToString(ResourceStrings.ө()) + ResourceStrings.Ө() + time.ToString(ResourceStrings.are()) + ResourceStrings.arf() + time.ToString(ResourceStrings.arh()) + ResourceStrings.arf() + time.ToString(ResourceStrings.ari()) + ResourceStrings.arj();
        }

        private string ResolveLookupId(BdcField field, string value, out string lookupId)
        {
            Lists lists = null;

            XmlDocument document, resultDocument;
            XmlNode query = null, queryOptions, viewFields, result;
            string error = string.Empty;

            // The Щ marker tells callers that no id was found; it stays when the query returns no
            // rows.
            lookupId = ResourceStrings.Щ();

            try
            {
                // Without a list name or a field type name no request is made and only the ј/љ
                // error is returned.
                if (string.IsNullOrEmpty(field.FieldName) || string.IsNullOrEmpty(field.FieldTypeName))
                {
                    error = ResourceStrings.ј() + field.Title + ResourceStrings.љ();
                }
                else
                {
                    document = new XmlDocument();
                    resultDocument = new XmlDocument();
                    // The value is HTML-encoded so it can be spliced into the query XML; the error
                    // text in the catch below therefore shows the encoded form.
                    value = HttpUtility.HtmlEncode(value);
                    query = document.CreateElement(ResourceStrings.њ());
                    query.InnerXml = ResourceStrings.ћ() + field.FieldTypeName + ResourceStrings.ќ() + value + ResourceStrings.ў();
                    viewFields = document.CreateElement(ResourceStrings.џ());
                    viewFields.InnerXml = ResourceStrings.Ґ();
                    queryOptions = document.CreateElement(ResourceStrings.ґ());
                    queryOptions.InnerXml = ResourceStrings.Ғ();

                    lists = new Lists();

                    lists.Url = context.SiteUrl + ResourceStrings.ғ();
                    lists.Credentials = context.Credentials;
                    context.Authenticator.ApplyAuthToSoapClient(lists);
                    // Queries the list named by field.FieldName with the Җ row limit; the қ
                    // attribute of the first row becomes the id and later rows are ignored.
                    result = lists.GetListItems(field.FieldName, null, query, viewFields, ResourceStrings.Җ(), queryOptions, null);

                    resultDocument.LoadXml(ResourceStrings.җ() + result.OuterXml);
                    XmlElement data = resultDocument.DocumentElement[ResourceStrings.Қ()];
                    foreach (XmlElement row in data.ChildNodes)
                    {
                        lookupId = row.Attributes[ResourceStrings.қ()].Value;
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                error = ex.Message + ResourceStrings.Ҝ() + field.Title + ResourceStrings.є() + value + ResourceStrings.ѕ();
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.ҝ(), error);
                if (query != null)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.ҝ(), ResourceStrings.Ң(), query.OuterXml);
                }

                // After any failure the thread waits ten seconds before returning the error, which
                // slows every failed lookup, including each one inside a multi-lookup loop.
                Thread.Sleep(10000);
            }
            finally
            {
                if (lists != null)
                {
                    lists.Dispose();
                    lists = null;
                }
                document = null;
                resultDocument = null;
                viewFields = null;
                queryOptions = null;
                query = null;
                result = null;
            }
            return error;
        }

        /// <summary>
        /// Tries up to three sources in order, moving on only while userId is still the Щ marker:
        /// context.ResolveUser, then context.ResolveGroup, then the group service.
        /// </summary>
        private string ResolveUserId(BdcField field, string value, out string userId)
        {
            UserGroup userGroup = null;

            string error = String.Empty;
            userId = ResourceStrings.Щ();

            try
            {
                // Each later source overwrites error, so the message returned is the one from the
                // last source tried.
                error = context.ResolveUser(value, out userId);
                if (userId == ResourceStrings.Щ())
                {
                    error = context.ResolveGroup(value, out userId);
                }

                if (userId == ResourceStrings.Щ())
                {
                    userGroup = new UserGroup();
                    userGroup.Url = context.SiteUrl + ResourceStrings.ё();
                    userGroup.Credentials = context.Credentials;
                    context.Authenticator.ApplyAuthToSoapClient(userGroup);
                    // The resolver error is cleared before the group service call, so a successful
                    // group lookup returns no error.
                    error = "";
                    XmlNode groupInfo = userGroup.GetGroupInfo(value);
                    // A reply with no child node throws here and ends in the ѓ error; userId then
                    // keeps whatever the earlier resolvers left, normally the Щ marker.
                    userId = groupInfo.FirstChild.Attributes[ResourceStrings.ђ()].Value;
                }
            }
            catch (Exception ex)
            {
                error = ResourceStrings.ѓ() + field.Title + ResourceStrings.є() + value + ResourceStrings.ѕ();
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.і(), ResourceStrings.ї(), error, ex.Message);
            }
            finally
            {
                if (userGroup != null)
                {
                    userGroup.Dispose();
                    userGroup = null;
                }
            }

            return error;
        }

        private TermDetails FindTermDetails(BdcField field, string value, int termOption)
        {
            string trimmed = string.Empty;
            bool hasPath = false;
            TermDetails match = null;
            string label = string.Empty;
            string expectedParent = string.Empty;
            string termParent = string.Empty;
            try
            {
                // Returns null without searching unless the site column mapper exists and its dbn
                // flag is set.
                if (field.Context.SiteColumnMapper != null && field.Context.SiteColumnMapper.dbn)
                {
                    trimmed = value.Trim();
                    label = trimmed;
                    // Text holding ь is treated as a path: "A ь B ь C" searches for label "C" and
                    // requires parent "A ь B", trimmed.
                    if (trimmed.IndexOf(ResourceStrings.ь()) >= 0)
                    {
                        hasPath = true;
                        label = trimmed.Substring(trimmed.LastIndexOf(ResourceStrings.ь()) + 1);
                        expectedParent = trimmed.Substring(0, trimmed.LastIndexOf(ResourceStrings.ь())).Trim();
                    }
                    // A list id that is not a valid GUID makes the Guid constructor throw; the
                    // outer catch then returns null.
                    TermDetails[] candidates = field.Context.SiteColumnMapper.GetTermsByLabel(new Guid(field.Context.ListId), field.Name, label, termOption);
                    if (candidates != null && candidates.Length > 0)
                    {
                        if (hasPath)
                        {
                            foreach (TermDetails candidate in candidates)
                            {
                                string termPath = string.Empty;
                                termParent = string.Empty;
                                try
                                {
                                    if (candidate != null)
                                    {
                                        // Candidate paths use λ between levels; turning λ into ь
                                        // lets them be compared with the parent typed in the
                                        // input.
                                        termPath = candidate.TermPath.Replace(ResourceStrings.λ(), ResourceStrings.ь()).Trim();
                                        int separatorIndex = termPath.LastIndexOf(ResourceStrings.ь());
                                        if (separatorIndex > -1)
                                        {
                                            termParent = termPath.Substring(0, separatorIndex).Trim();
                                        }
                                        else
                                        {
                                            // A candidate path with no separator counts as its own
                                            // parent.
                                            termParent = termPath;
                                        }
                                    }
                                    // The comparison ignores case and the first matching candidate
                                    // wins; a null candidate leaves termParent empty and so
                                    // matches only an empty expected parent.
                                    if (termParent.Equals(expectedParent, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        match = candidate;
                                        break;
                                    }
                                }
                                catch (Exception candidateError)
                                {
                                    // A failure on one candidate is logged and the search moves on
                                    // to the next candidate.
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.ю(), ResourceStrings.я(), value, candidateError.Message);
                                }
                            }
                        }
                        else
                        {
                            // Without a path the first candidate is taken, whatever other terms
                            // share the label.
                            match = candidates[0];
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                match = null;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.ю(), value, ex.Message);
            }
            return match;
        }

        #endregion

        #region ####### IDisposable Implementation #######
        /// <summary>
        /// Releases all resources
        /// </summary>
        public void Dispose()
        {
            try
            {
                try
                {
                    // Only NotSupportedException is caught here; any other exception escapes, but
                    // the finally block still nulls the fields, and the null checks make a second
                    // Dispose call harmless.
                    if (properties != null)
                    {
                        properties.Clear();
                    }
                    if (folderInfo != null)
                    {
                        folderInfo.Dispose();
                    }
                }
                catch (NotSupportedException ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.ъ(), ResourceStrings.ы(), ex.Message);
                }
            }
            finally
            {
                properties = null;
                folderInfo = null;
                // After this, every member that reads context throws NullReferenceException.
                context = null;
            }
        }

        /// <summary>
        /// Releases the loaded folder information
        /// </summary>
        public void ClearFolderInfo()
        {
            try
            {
                // Lets the next ChildItems or FolderInfo access reload from the server.
                if (folderInfo != null)
                {
                    folderInfo.Dispose();
                }
                // If Dispose throws, this line is skipped and the old folderInfo stays cached; the
                // failure is only logged.
                folderInfo = null;
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ш(), ResourceStrings.щ(), ex.Message);
            }
        }
        #endregion

    }
}
