/*
 * Represents one document at a path on a remote site and turns raw imported values into the
 * encoded form fields that the site's upload calls send. Status (existence, check-out state,
 * author and stored comment) is loaded lazily through site.Authenticator.RequestParameters the
 * first time Exists, or a property that reads it, is used, and is then cached until ResetStatus or
 * Remove changes it. ApplyFieldValue does most of the work: for each BdcField it normalises,
 * validates or resolves the value according to the field kind, sometimes calling list, user-group
 * or term services, and writes the result into the shared metadata collection. UploadFile and
 * UploadFileUpdatingMetadata then send that collection with the content. Dispose clears the
 * metadata and sets it to null, so fields must be applied and the upload made before disposing.
 */
using System;
using System.Web;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Xml;
using System.Globalization;
using System.Web.Services.Protocols;
using System.Net.Sockets;
using System.Xml.Schema;
using System.Threading;
using RemoteSiteModel;
using Logging;
using Resources;
using TermRecord = RemoteSiteModel.ResolverSession.TermServiceClient.TermRecord;

namespace BdcFields
{
    public class RemoteDocument : IDisposable
    {
        /// <summary>
        /// Shared site context that supplies the site URL, the credentials, the Authenticator and
        /// the check-in, check-out and resolve calls; every remote operation in this class goes
        /// through it.
        /// </summary>
        private SiteContext site;

        /// <summary>
        /// Cached existence state. While it is NotVerified, the next Exists read calls LoadStatus.
        /// Only LoadStatus, Remove and ResetStatus change it.
        /// </summary>
        private Pelvera.Dockit.Importing.Remoting.Status status;
        private string path;
        /// <summary>
        /// Filled only by LoadStatus when the document exists, and read back through IsCheckedOut
        /// and CheckedOutBy.
        /// </summary>
        private bool isCheckedOut;
        private string checkedOutBy;
        /// <summary>
        /// Callers can set this through CheckInComment, but LoadStatus also overwrites it with the
        /// site's stored comment or with an empty string.
        /// </summary>
        private string checkInComment;
        /// <summary>
        /// Exact parse pattern for the date kinds in ApplyFieldValue. A blank value (after
        /// trimming) means DateTime.Parse with the current culture is used instead.
        /// </summary>
        private string dateFormat;
        private Pelvera.Dockit.Importing.Remoting.UserIDQueryType userIdQuery;
        /// <summary>
        /// Display value of the most recent field named ara() that was passed to ApplyFieldValue.
        /// It starts empty.
        /// </summary>
        private string lastResult = string.Empty;
        /// <summary>
        /// Starts as Щ() and is replaced by LoadStatus. The Author property returns Щ() when the
        /// document does not exist.
        /// </summary>
        private string author;
        /// <summary>
        /// Working values that SplitPath sets from path; only GetListItemValue's query reads them.
        /// </summary>
        private string fileName;
        private string folderPath;
        /// <summary>
        /// Form fields sent with uploads. ApplyFieldValue, SetMetadata and the date setters write
        /// into it, and Dispose clears it and sets it to null.
        /// </summary>
        private NameValueCollection metadata;
        /// <summary>
        /// Fields whose resolved term had no integer ID. A field is added at most once, and no
        /// method in this class removes entries.
        /// </summary>
        private List<BdcField> unresolvedFields;

        public string LastResult
        {
            get { return lastResult; }
        }

        /// <summary>
        /// Makes no remote call. Status starts as NotVerified, so the first Exists read fetches it
        /// from the site.
        /// </summary>
        internal RemoteDocument(SiteContext siteContext, String documentPath)
            : base()
        {
            site = siteContext;
            status = Pelvera.Dockit.Importing.Remoting.Status.NotVerified;
            path = documentPath;
            unresolvedFields = new List<BdcField>();
            metadata = new NameValueCollection();
            isCheckedOut = false;
            checkedOutBy = "";
            checkInComment = "";
            dateFormat = "";
            author = ResourceStrings.Щ();
        }

        public string DateFormat
        {
            get { return dateFormat; }
            set { dateFormat = value; }
        }

        public Pelvera.Dockit.Importing.Remoting.UserIDQueryType UserIdQuery
        {
            get { return userIdQuery; }
            set { userIdQuery = value; }
        }

        /// <summary>
        /// LoadStatus runs only while status is NotVerified. LoadStatus leaves it NotVerified when
        /// the request returns no properties and throws nothing, so in that case every read repeats
        /// the request and returns false.
        /// </summary>
        public bool Exists
        {
            get
            {
                if (status == Pelvera.Dockit.Importing.Remoting.Status.NotVerified)
                    LoadStatus();
                return (status == Pelvera.Dockit.Importing.Remoting.Status.Exists);
            }
        }
        public string Path
        {
            get
            {
                return path;
            }
        }

        /// <summary>
        /// Builds the absolute address by joining SiteUrl, the Ρ() string and path with plain
        /// concatenation. A path changed by a successful Rename shows up here at once.
        /// </summary>
        public string FullUrl
        {
            get
            {
                return (site.SiteUrl + ResourceStrings.Ρ() + path);
            }
        }

        /// <summary>
        /// Exposes the live collection. The setter replaces it, and the replacement is what later
        /// uploads send and what Dispose clears.
        /// </summary>
        public NameValueCollection Metadata
        {
            get { return metadata; }
            set { metadata = value; }
        }

        /// <summary>
        /// The first Exists read runs LoadStatus, which overwrites this value with the comment
        /// stored on the site, so set it after status has been loaded.
        /// </summary>
        public string CheckInComment
        {
            get { return checkInComment; }
            set { checkInComment = value; }
        }

        /// <summary>
        /// Returns the live list, so callers also see fields that later ApplyFieldValue calls add.
        /// </summary>
        public List<BdcField> UnresolvedFields
        {
            get { return unresolvedFields; }
        }

        /// <summary>
        /// Reading this can start the remote status request through Exists. Any exception is logged
        /// and false is returned, the same answer as for a document that does not exist.
        /// </summary>
        public bool IsCheckedOut
        {
            get
            {
                try
                {
                    if (Exists == true)
                        return isCheckedOut;
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.bpz(), ex.Message);
                }
                return false;
            }
        }

        /// <summary>
        /// Same pattern as IsCheckedOut: an empty string when the document is missing or the read
        /// fails.
        /// </summary>
        public string CheckedOutBy
        {
            get
            {
                try
                {
                    if (Exists == true)
                        return checkedOutBy;
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.bpy(), ex.Message);
                }
                return "";
            }
        }

        /// <summary>
        /// Returns Щ(), the same value the constructor and LoadStatus use when no author is known,
        /// whenever the document is missing or the status read throws.
        /// </summary>
        public string Author
        {
            get
            {
                try
                {
                    if (Exists == true)
                        return author;
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.bpx(), ex.Message);
                }
                return ResourceStrings.Щ();
            }
        }

        /// <summary>
        /// Sends the current metadata with the content, so ApplyFieldValue and the date setters
        /// should fill it first. The outcome comes back as the bool and errorMessage.
        /// </summary>
        public bool UploadFile(System.IO.Stream content, bool overwrite, out string errorMessage, string comment, bool keepVersions)
        {
            return site.Authenticator.PostFormWithResult(path, metadata, content, overwrite, out errorMessage, comment, keepVersions);
        }

        /// <summary>
        /// Works like UploadFile but passes metadata by ref, so the Authenticator call can replace
        /// the collection this document holds from then on.
        /// </summary>
        public bool UploadFileUpdatingMetadata(System.IO.Stream content, bool overwrite, out string errorMessage, string comment, bool keepVersions)
        {
            return site.Authenticator.PostFormWithRefParams(path, ref metadata, content, overwrite, out errorMessage, comment, keepVersions);
        }

        /// <summary>
        /// Sends the path and metadata and returns the version text through the out parameter, with
        /// the bool telling whether the call succeeded.
        /// </summary>
        public bool GetVersionInfo(out string version, out string errorMessage)
        {
            return site.Authenticator.SendAndReadPair(path, metadata, out version, out errorMessage);
        }

        /// <summary>
        /// With directCheckIn the Authenticator is called directly with the path and comment.
        /// Otherwise a minor check-in goes through SiteContext.
        /// </summary>
        public bool CheckIn(string comment, bool directCheckIn)
        {
            if (directCheckIn == true)
                return site.Authenticator.SendTwoParamRequest(path, comment);
            else
                return site.CheckIn(path, comment, Pelvera.Dockit.Importing.Remoting.CheckInType.MinorCheckin);
        }

        public bool CheckInOverwrite(string comment)
        {
            return site.CheckIn(path, comment, Pelvera.Dockit.Importing.Remoting.CheckInType.OverwriteCheckin);
        }

        /// <summary>
        /// Sends the delete for the current path through the Authenticator and returns its result.
        /// Unlike Remove, it does not change the cached status.
        /// </summary>
        public bool Delete()
        {
            return site.Authenticator.SendDeleteRequest(path);
        }

        /// <summary>
        /// Keeps everything up to and including the last Ρ() string and appends newName. For a path
        /// X Ρ Y Ρ old and newName new, newPath is X Ρ Y Ρ new. With no Ρ() in the path,
        /// LastIndexOf gives -1, the substring is empty and newPath is newName alone.
        /// </summary>
        public bool Rename(string newName)
        {
            string newPath = path.Substring(0, path.LastIndexOf(ResourceStrings.Ρ()) + 1) + newName;
            // path is replaced only when the remote rename succeeds, so on failure FullUrl and
            // later calls still use the old path. Cached status is not reset either way.
            if (site.Authenticator.SendCredentialsRequest(path, newPath) == true)
                path = newPath;
            else
                return false;
            return true;
        }

        /// <summary>
        /// Major check-in through the site, as opposed to the minor one CheckIn makes when
        /// directCheckIn is false.
        /// </summary>
        public bool CheckInMajor(string comment)
        {
            return site.CheckIn(path, comment, Pelvera.Dockit.Importing.Remoting.CheckInType.MajorCheckin);
        }

        public bool CheckOut()
        {
            return site.CheckOut(path);
        }

        /// <summary>
        /// Goes straight to the Authenticator with only the path, not through SiteContext as
        /// CheckOut does.
        /// </summary>
        public bool UndoCheckOut()
        {
            return site.Authenticator.SendOneParamRequest(path);
        }

        /// <summary>
        /// Does nothing once Dispose has set metadata to null. Set replaces any earlier values
        /// under the key.
        /// </summary>
        internal void SetMetadata(string key, string value)
        {
            if (metadata != null)
                metadata.Set(key, value);
        }

        /// <summary>
        /// Converts one raw value for field into its encoded form entry, writes it into metadata
        /// and returns error text, which is empty when nothing went wrong. displayValue receives
        /// the readable result. The branch is chosen by comparing field.Kind with resource strings;
        /// each branch sets valueType, may rewrite value and may write extra metadata keys itself.
        /// After the branch, an empty value falls back to field.ParentName, and the final value is
        /// formatted with valueType and accessMode and stored under the encoded field name.
        /// </summary>
        internal string ApplyFieldValue(BdcField field, string value, out string displayValue)
        {
            string fieldKey = field.Name;
            char valueType, accessMode;
            string error = string.Empty;
            String originalValue = value;
            displayValue = string.Empty;
            string prefixedValue = string.Empty;
            string termValue = string.Empty;
            string unmatchedValues = string.Empty;
            string unresolvedTerms = string.Empty;
            string invalidTerms = string.Empty;
            // Default cap on term lookups. The term branches replace it with
            // field.Context.TermLimit before any lookup.
            int termLimit = 100;
            string kind = field.Kind;

            // Four field names are swapped for other keys, compared case-insensitively, before
            // encoding. Every other field keeps its own name as the key.
            if (String.Compare(ResourceStrings.asf(), fieldKey, true, CultureInfo.InvariantCulture) == 0)
                fieldKey = ResourceStrings.asg();
            else if (String.Compare(ResourceStrings.ash(), fieldKey, true, CultureInfo.InvariantCulture) == 0)
                fieldKey = ResourceStrings.asi();
            else if (String.Compare(ResourceStrings.asj(), fieldKey, true, CultureInfo.InvariantCulture) == 0)
                fieldKey = ResourceStrings.ask();
            else if (String.Compare(ResourceStrings.asl(), fieldKey, true, CultureInfo.InvariantCulture) == 0)
                fieldKey = ResourceStrings.asm();

            // The metadata key is the encoded name. Branches that write extra keys encode those
            // names with the same encoder.
            fieldKey = ListValueSplitter.FieldNameEncoder.EncodeFieldName(fieldKey);
            // Hidden fields get access mode 'R' and all others 'W'. This letter becomes part of
            // the final formatted value.
            accessMode = (field.IsHidden == true) ? 'R' : 'W';

            if (kind == ResourceStrings.asn())
            {
                valueType = 'B';

                // The input is lowered and trimmed only for the comparison. A value that matches
                // neither atg() nor ath() is kept exactly as given, and displayValue stays empty
                // in this branch.
                string flag = value.ToLower().Trim();
                if (flag == ResourceStrings.atg())
                    value = ResourceStrings.Җ();
                else if (flag == ResourceStrings.ath())
                    value = ResourceStrings.ati();
            }
            else if (kind == ResourceStrings.aso())
            {
                double number;

                valueType = 'I';

                // Parses with the current culture and writes the number back with ToString, which
                // normalises the text: 12.50 becomes 12.5 under a culture using '.' as decimal
                // separator. On failure value becomes ati(), and the returned error names the
                // field title.
                if (Double.TryParse(value, out number))
                {
                    value = number.ToString();
                    displayValue = value;
                }
                else
                {
                    value = ResourceStrings.ati();
                    displayValue = "";
                    error = ResourceStrings.atj() + field.Title + ResourceStrings.ς();
                }
            }
            else if (kind == ResourceStrings.asp() || kind == ResourceStrings.asq() || kind == ResourceStrings.asr())
            {
                DateTime date;

                valueType = 'T';

                // Null or empty input skips parsing and falls back to ParentName at the end of the
                // method.
                if (value != null && value != String.Empty)
                {
                    try
                    {
                        // With a DateFormat set, ParseExact uses the invariant culture; without
                        // one, DateTime.Parse uses the current culture. In both cases
                        // ToUniversalTime runs before FormatDate, and it treats a value with no
                        // zone as local time.
                        if (DateFormat.Trim() == "")
                        {
                            date = DateTime.Parse(value);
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
                        // A parse failure clears the value, so the end of the method falls back to
                        // ParentName and switches the type to 'S'.
                        value = String.Empty;
                        error = ResourceStrings.atk() + ex.Message + ResourceStrings.Ҝ() + field.Title + ResourceStrings.atl();
                    }
                }
                else
                    value = String.Empty;
                displayValue = value;
            }
            else if (kind == ResourceStrings.ass())
            {
                valueType = 'S';

                // Single choice. Two inputs are accepted: an arw()-wrapped encoded list with
                // exactly one entry, or plain text with no ';' after its first character. More
                // than one value is an error and leaves value empty.
                if (String.IsNullOrEmpty(value) == false)
                {
                    string rawValue = value;
                    value = String.Empty;
                    try
                    {
                        if (rawValue.StartsWith(ResourceStrings.arw()) == true && rawValue.EndsWith(ResourceStrings.arw()) == true)
                        {
                            // disuv splits the wrapped form. A null or empty result leaves value
                            // empty without an error.
                            string[] parts = ListValueSplitter.FieldNameEncoder.disuv(rawValue);
                            if (parts != null && parts.Length > 0)
                            {
                                if (parts.Length == 1)
                                    value = parts[0].Trim();
                                else
                                    error = ResourceStrings.atm() + field.Title + ResourceStrings.atn();
                            }
                        }
                        else if (rawValue.IndexOf(';') > 0)
                            error = ResourceStrings.ato() + field.Title + ResourceStrings.atn();
                        else
                            value = rawValue.Trim();
                    }
                    catch (Exception ex)
                    {
                        // If the extraction throws, the untrimmed raw text is kept and the problem
                        // is only logged, not returned.
                        value = rawValue;
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ResourceStrings.atq(), ex.Message);
                    }

                    if (value.Trim() != String.Empty)
                    {
                        string matched = string.Empty;

                        // An arw() left inside the extracted value is logged for diagnosis but
                        // does not stop the matching below.
                        if (value.IndexOf(ResourceStrings.arw(), StringComparison.InvariantCultureIgnoreCase) >= 0)
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ResourceStrings.atr(), field.Title, value);
                        }

                        // TryMatchValue maps the input onto one of field.AppendValues, and the
                        // matched form replaces the input. Text with no match is kept only when
                        // the field accepts new values; otherwise value is cleared and the error
                        // names both the text and the field.
                        if (BdcField.TryMatchValue(field.AppendValues, value, out matched) == true)
                        {
                            value = matched;
                            displayValue = matched;
                        }
                        else
                        {
                            if (field.AppendsNewValues == true)
                                displayValue = value;
                            else
                            {
                                error = ResourceStrings.ats() + value + ResourceStrings.att() + field.Title + ResourceStrings.atu();
                                value = "";
                            }
                        }
                    }
                }
            }
            else if (kind == ResourceStrings.ast())
            {
                valueType = 'S';

                // Multi choice. The input is split with disuv when it is wrapped in arw(), and on
                // ';' otherwise. Each part is matched as in the single-choice branch. Matched or
                // accepted parts are appended, each followed by arw(), and rejected non-empty
                // parts are gathered into unmatchedValues for one combined error.
                if (value != null && value != String.Empty)
                {
                    string[] choices = null;
                    if (value.StartsWith(ResourceStrings.arw()) == true && value.EndsWith(ResourceStrings.arw()) == true)
                        choices = ListValueSplitter.FieldNameEncoder.disuv(value);
                    else
                        choices = value.Split(';');

                    value = "";

                    if (choices != null)
                    {
                        foreach (String choice in choices)
                        {
                            string matched = string.Empty;
                            if (choice.IndexOf(ResourceStrings.arw(), StringComparison.InvariantCultureIgnoreCase) >= 0)
                            {
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ResourceStrings.atv(), field.Title, choice);
                            }

                            if (BdcField.TryMatchValue(field.AppendValues, choice, out matched) == true)
                                value += matched.Trim() + ResourceStrings.arw();
                            else
                            {
                                if (field.AppendsNewValues == true)
                                    value += choice.Trim() + ResourceStrings.arw();
                                else
                                {
                                    // Empty parts produced by adjacent separators are dropped here
                                    // without an error.
                                    if (!String.IsNullOrEmpty(choice))
                                        unmatchedValues += choice + ResourceStrings.bps();
                                }
                            }
                        }
                    }
                    if (!String.IsNullOrEmpty(unmatchedValues))
                        error = ResourceStrings.atw() + field.Title + ResourceStrings.atx() + unmatchedValues;

                    // Wraps the joined list in arw() at both ends. For the input a;b matching A
                    // and B, the loop builds A arw B arw, and the prefix turns it into arw A arw B
                    // arw. If no part was kept, value stays empty and later falls back to
                    // ParentName.
                    if (value != null && value != String.Empty)
                    {
                        if (value.StartsWith(ResourceStrings.arw()) == false)
                            value = ResourceStrings.arw() + value;

                        if (value.EndsWith(ResourceStrings.arw()) == false)
                            value = value + ResourceStrings.arw();
                    }
                    displayValue = value;
                }
            }
            else if (kind == ResourceStrings.asu())
            {
                valueType = 'I';

                // A field whose title equals aty() (compared without case) returns at once, so
                // nothing is written to metadata and displayValue stays empty.
                if (String.Compare(ResourceStrings.aty(), field.Title, true) == 0)
                    return String.Empty;

                // Same single-value extraction as the single-choice branch: either one wrapped
                // entry or plain text with no ';' after its first character.
                string rawValue = value;
                value = string.Empty;
                try
                {
                    if (rawValue.StartsWith(ResourceStrings.arw()) == true && rawValue.EndsWith(ResourceStrings.arw()) == true)
                    {
                        string[] parts = ListValueSplitter.FieldNameEncoder.disuv(rawValue);
                        if (parts != null && parts.Length > 0)
                        {
                            if (parts.Length == 1)
                                value = parts[0];
                            else
                                error = ResourceStrings.atz() + field.Title + ResourceStrings.atn();
                        }
                    }
                    else if (rawValue.IndexOf(';') > 0)
                        error = ResourceStrings.aua() + field.Title + ResourceStrings.atn();
                    else
                        value = rawValue;
                }
                catch (Exception ex)
                {
                    value = rawValue;
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ResourceStrings.aub(), ex.Message);
                }

                if (value.Trim() != String.Empty)
                {
                    string itemId = ResourceStrings.Щ();
                    // LookupListItemId returns the item ID through itemId, or leaves itemId at Щ()
                    // when nothing is found. In that second case the lookup's error text gets a
                    // ϋ() separator, followed by a not-found message naming the quoted value and
                    // the field.
                    error = LookupListItemId(field, value, out itemId);
                    if (itemId != ResourceStrings.Щ())
                        value = itemId;
                    else
                    {
                        if (error != String.Empty && error.EndsWith(ResourceStrings.ϋ()) == false)
                            error = error + ResourceStrings.ϋ();
                        error = error + ResourceStrings.auc() + ListValueSplitter.CsvFormatter.Quotes(value) + ResourceStrings.aud() + field.Title + ResourceStrings.aue();
                    }
                }

                // displayValue is set only when the value changed, that is, when an ID replaced
                // the text; otherwise it stays empty.
                if (originalValue != value)
                    displayValue = value;
            }
            else if (kind == ResourceStrings.asv())
            {
                // Multi lookup. Every non-blank part is trimmed and looked up on its own. The
                // errors from each lookup are joined with ϋ() between them, and each ID found is
                // added as arw ID arw, so IDs 3 and 7 give arw 3 arw arw 7 arw. Parts that are not
                // found are left out of the value and reported in the error.
                string itemIds = string.Empty;
                valueType = 'S';
                string[] lookupValues = null;
                if (value.StartsWith(ResourceStrings.arw()) == true && value.EndsWith(ResourceStrings.arw()) == true)
                    lookupValues = ListValueSplitter.FieldNameEncoder.disuv(value);
                else
                    lookupValues = value.Split(';');
                if (lookupValues != null)
                {
                    foreach (String lookupValue in lookupValues)
                    {
                        String itemId = ResourceStrings.Щ();
                        if (lookupValue.Trim() != String.Empty)
                        {
                            error = error + LookupListItemId(field, lookupValue.Trim(), out itemId);
                            if (error != String.Empty && error.EndsWith(ResourceStrings.ϋ()) == false)
                                error = error + ResourceStrings.ϋ();
                            if (itemId != ResourceStrings.Щ())
                                itemIds += ResourceStrings.arw() + itemId + ResourceStrings.arw();
                            else
                                error = error + ResourceStrings.auc() + ListValueSplitter.CsvFormatter.Quotes(lookupValue) + ResourceStrings.aud() + field.Title + ResourceStrings.aue();
                        }
                    }
                }
                value = itemIds;
                if (originalValue != value)
                    displayValue = value;
            }
            else if (kind == ResourceStrings.asw())
            {
                // Single person or group. After the usual single-value extraction,
                // ResolveUserOrGroup supplies the principal ID, which replaces the text. If no ID
                // is found the text itself is kept, and any error gets a ϋ() terminator.
                valueType = 'I';

                string rawValue = value;
                value = string.Empty;
                try
                {
                    if (rawValue.StartsWith(ResourceStrings.arw()) == true && rawValue.EndsWith(ResourceStrings.arw()) == true)
                    {
                        string[] parts = ListValueSplitter.FieldNameEncoder.disuv(rawValue);
                        if (parts != null && parts.Length > 0)
                        {
                            if (parts.Length == 1)
                                value = parts[0];
                            else
                                error = ResourceStrings.auf() + field.Title + ResourceStrings.atn();
                        }
                    }
                    else if (rawValue.IndexOf(';') > 0)
                        error = ResourceStrings.aug() + field.Title + ResourceStrings.atn();
                    else
                        value = rawValue;
                }
                catch (Exception ex)
                {
                    value = rawValue;
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ResourceStrings.auh(), ex.Message);
                }

                if (value.Trim() != String.Empty)
                {
                    string principalId = ResourceStrings.Щ();

                    error = ResolveUserOrGroup(field, value.Trim(), out principalId);
                    if (principalId != ResourceStrings.Щ())
                        value = principalId;
                    else if (error != String.Empty && error.EndsWith(ResourceStrings.ϋ()) == false)
                        error = error + ResourceStrings.ϋ();
                }

                if (originalValue != value)
                    displayValue = value;
            }
            else if (kind == ResourceStrings.asx())
            {
                // Multi person or group. Each trimmed part is resolved, and the IDs are joined as
                // arw ID arw pairs, as in the multi lookup. Parts that do not resolve are dropped
                // from the value; only the resolver's error text records them.
                string principalIds = string.Empty;
                valueType = 'S';
                string[] principals = null;
                if (value.StartsWith(ResourceStrings.arw()) == true && value.EndsWith(ResourceStrings.arw()) == true)
                    principals = ListValueSplitter.FieldNameEncoder.disuv(value);
                else
                    principals = value.Split(';');
                if (principals != null)
                {
                    foreach (String principal in principals)
                    {
                        string principalId = ResourceStrings.Щ();

                        if (principal.Trim() != String.Empty)
                        {
                            error = error + ResolveUserOrGroup(field, principal.Trim(), out principalId);
                            if (error != String.Empty && error.EndsWith(ResourceStrings.ϋ()) == false)
                                error = error + ResourceStrings.ϋ();
                            if (principalId != ResourceStrings.Щ())
                                principalIds += ResourceStrings.arw() + principalId + ResourceStrings.arw();
                        }
                    }
                }
                value = principalIds;
                if (originalValue != value)
                    displayValue = value;
            }
            else if (kind == ResourceStrings.asy())
            {
                valueType = 'S';
                // ResolveAudiences returns the error and the resolved form through displayValue.
                // That form becomes both value and displayValue, and a non-empty error gets bpt()
                // appended.
                error = site.ResolveAudiences(value, out displayValue);
                value = displayValue;
                if (String.IsNullOrEmpty(error) == false)
                    error = error + ResourceStrings.bpt();
            }
            else if (kind == ResourceStrings.asz())
            {
                valueType = 'S';
                // Every ό() in the text is replaced with ϋ() before the value is stored and shown.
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
                // Blank input clears value and error. Input starting with auj() or auk() (in any
                // case) is kept. Anything else is cleared and reported with bpu().
                valueType = 'S';

                if (string.IsNullOrEmpty(value.Trim()) == true)
                {
                    displayValue = string.Empty;
                    value = string.Empty;
                    error = string.Empty;
                }
                else if (value.StartsWith(ResourceStrings.auj(), StringComparison.InvariantCultureIgnoreCase) == true || value.StartsWith(ResourceStrings.auk(), StringComparison.InvariantCultureIgnoreCase) == true)
                    displayValue = value;
                else
                {
                    displayValue = string.Empty;
                    value = string.Empty;
                    error = ResourceStrings.bpu();
                }
            }
            else if (kind == ResourceStrings.atc())
            {
                // Passed through unchanged with type 'D'.
                valueType = 'D';
                displayValue = value;
            }
            else if (kind == ResourceStrings.atd())
            {
                // External-data branch. field.ResolveValue returns an error, a display value and a
                // FieldResolution. When a resolution exists, the BdcParameter column gets asb()
                // plus the display value directly in metadata. value is then set to null, so this
                // field's own key is written only if a secondary entry matches field.DefaultValue.
                d.ColumnMapper.FieldResolution resolution = null;

                valueType = 'S';

                error = field.ResolveValue(value, out displayValue, out resolution);
                value = string.Empty;
                if (resolution != null)
                {
                    try
                    {
                        value = ResourceStrings.asb() + displayValue;

                        string parameterKey = ListValueSplitter.FieldNameEncoder.EncodeFieldName(field.BdcParameter);
                        metadata.Set(parameterKey, value);
                        value = null;

                        // For each secondary value: the entry whose name equals DefaultValue (in
                        // any case) becomes this field's value and display value, and any entry
                        // whose URL-encoded name appears in FilterMap is passed on to the related
                        // column it maps to.
                        foreach (d.ColumnMapper.LookupEntry entry in resolution.SecondaryBdcValues)
                        {
                            if (string.Equals(entry.SecondaryFieldName, field.DefaultValue, StringComparison.InvariantCultureIgnoreCase))
                            {
                                displayValue = entry.SecondaryFieldValue;
                                value = displayValue;
                            }

                            string encodedName = HttpUtility.UrlEncode(entry.SecondaryFieldName);
                            if (field.FilterMap.ContainsKey(encodedName) == true)
                            {
                                string relatedDisplayValue = string.Empty;
                                string relatedFieldName = string.Empty;

                                relatedFieldName = field.FilterMap[encodedName];
                                // Finds the related column by name among the context's list
                                // columns, skipping this field, and applies the secondary value to
                                // it with a recursive ApplyFieldValue call. That call writes the
                                // related column's own metadata; its returned error and display
                                // value are not used here. Only the first column that matches is
                                // updated.
                                foreach (BdcField relatedField in field.Context.ListColumns)
                                {
                                    try
                                    {
                                        if (relatedField.Equals(field) == false && string.Equals(relatedFieldName, relatedField.Name, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            ApplyFieldValue(relatedField, entry.SecondaryFieldValue, out relatedDisplayValue);
                                            break;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // A failure on one column is logged, and the search goes
                                        // on with the next column.
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ResourceStrings.aum(), ex.Message);
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any failure in the resolution handling is only logged. The error from
                        // ResolveValue is still the one returned.
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ex.Message);
                    }
                }
            }
            else if (kind == ResourceStrings.ate())
            {
                // Single managed term. An empty value is itself an error. Otherwise the trimmed
                // text is looked up and, when the field allows appending, created if missing.
                valueType = 'S';

                if (String.IsNullOrEmpty(value) == false)
                {
                    string termText = String.Empty;
                    int termId = -1;

                    try
                    {
                        termLimit = field.Context.TermLimit;

                        termText = value.Trim();
                        value = String.Empty;
                        // Only one term is allowed; a ';' after the first character means several
                        // were given.
                        if (termText.IndexOf(';') > 0)
                            error = ResourceStrings.aun() + field.Title + ResourceStrings.atn();
                        else
                        {
                            // Two resolution paths exist: the SiteColumnMapper service when its dbn flag is
                            // set, and the field's ResolverState otherwise. If neither is
                            // available, the value is reported as unsupported.
                            if (field.Context.SiteColumnMapper != null && field.Context.SiteColumnMapper.dbn == true)
                            {
                                Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails termDetails;

                                // FindTerm returns null both for a missing term and for a service
                                // failure, and either case leads to creation when AllowsAppend is
                                // set.
                                termDetails = FindTerm(field, termText, termLimit);
                                if (termDetails == null && field.AllowsAppend)
                                {
                                    try
                                    {
                                        // ResolveTermDetails throws InvalidTermPathException for
                                        // forbidden characters, which becomes a specific message,
                                        // and ApplicationException for other failures, whose
                                        // message becomes the error as it stands.
                                        termDetails = ResolveTermDetails(field, termText);
                                    }
                                    catch (InvalidTermPathException)
                                    {
                                        termDetails = null;
                                        error = ResourceStrings.auo() + termText + ResourceStrings.aup();
                                    }
                                    catch (Exception ex)
                                    {
                                        termDetails = null;
                                        error = ex.Message;
                                    }
                                }

                                if (termDetails != null)
                                {
                                    // A TermWssID that is not an integer gives -1. The term is
                                    // still used, but the field is then added to unresolvedFields
                                    // below.
                                    if (int.TryParse(termDetails.TermWssID, out termId) == false)
                                        termId = -1;

                                    // For TermWssID 12, label Red and GUID g, displayValue is Red
                                    // ь g and termValue is 12 arw Red ь g.
                                    displayValue = termDetails.TermLabel + ResourceStrings.ь() + termDetails.TermGUID;
                                    termValue = termId + ResourceStrings.arw() + displayValue;
                                    if (String.IsNullOrEmpty(termValue))
                                        value = termText;
                                    else
                                        value = termValue;
                                }
                                else
                                {
                                    // The term is reported as unresolved only when no earlier step
                                    // has already set an error explaining the failure.
                                    if (String.IsNullOrEmpty(error))
                                    {
                                        unresolvedTerms = termText;
                                        error = ResourceStrings.auq() + unresolvedTerms + ResourceStrings.aur() + field.Title + ResourceStrings.aus();
                                    }
                                }

                                // On success two extra keys are written: the field's own name gets
                                // asb() plus termValue, and field.ResolvedValue gets asb() plus
                                // displayValue. When field.Name is not one of the four remapped
                                // names, the first key equals fieldKey, so the formatted write at
                                // the end of the method replaces that entry.
                                if (String.IsNullOrEmpty(error) && !String.IsNullOrEmpty(termValue))
                                {
                                    try
                                    {
                                        prefixedValue = ResourceStrings.asb() + termValue;

                                        string resolvedEntry = ResourceStrings.asb() + displayValue;

                                        if (termId == -1 && !unresolvedFields.Contains(field))
                                            unresolvedFields.Add(field);

                                        metadata.Set(ListValueSplitter.FieldNameEncoder.EncodeFieldName(field.Name), prefixedValue);
                                        metadata.Set(ListValueSplitter.FieldNameEncoder.EncodeFieldName(field.ResolvedValue), resolvedEntry);
                                    }
                                    catch (Exception ex)
                                    {
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ResourceStrings.auu(), field.Title, ex.Message);
                                    }
                                }
                            }
                            else if (field.ResolverState != null)
                            {
                                // Same flow against field.ResolverState: GetTermAtPath finds the
                                // term, ResolveTermRecord creates it when allowed, and
                                // displayValue is the record label, then ь, then RecordId.
                                TermRecord termRecord;

                                termRecord = null;
                                termRecord = field.ResolverState.GetTermAtPath(termText);
                                if (termRecord == null && field.AllowsAppend)
                                {
                                    try
                                    {
                                        termRecord = ResolveTermRecord(field, termText);
                                    }
                                    catch (InvalidTermPathException)
                                    {
                                        termRecord = null;
                                        error = ResourceStrings.auo() + termText + ResourceStrings.aup();
                                    }
                                    catch (Exception ex)
                                    {
                                        termRecord = null;
                                        error = ex.Message;
                                    }
                                }

                                if (termRecord != null)
                                {
                                    displayValue = termRecord.RecordLabel + ResourceStrings.ь() + termRecord.RecordId;
                                    termValue = termId + ResourceStrings.arw() + displayValue;
                                    if (String.IsNullOrEmpty(termValue))
                                        value = termText;
                                    else
                                        value = termValue;
                                }
                                else
                                {
                                    if (String.IsNullOrEmpty(error))
                                    {
                                        unresolvedTerms = termText;
                                        error = ResourceStrings.auq() + unresolvedTerms + ResourceStrings.aur() + field.Title + ResourceStrings.aus();
                                    }
                                }

                                if (String.IsNullOrEmpty(error) && !String.IsNullOrEmpty(termValue))
                                {
                                    try
                                    {
                                        prefixedValue = ResourceStrings.asb() + termValue;

                                        string resolvedEntry = ResourceStrings.asb() + displayValue;

                                        if (termId == -1 && !unresolvedFields.Contains(field))
                                            unresolvedFields.Add(field);

                                        metadata.Set(ListValueSplitter.FieldNameEncoder.EncodeFieldName(field.Name), prefixedValue);
                                        metadata.Set(ListValueSplitter.FieldNameEncoder.EncodeFieldName(field.ResolvedValue), resolvedEntry);
                                    }
                                    catch (Exception ex)
                                    {
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ResourceStrings.auu(), field.Title, ex.Message);
                                    }
                                }
                            }
                            else
                            {
                                // With neither a SiteColumnMapper whose dbn is set nor a
                                // ResolverState, the field is reported with auv().
                                error = ResourceStrings.auv() + field.Title + ResourceStrings.atn();
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // An unexpected failure puts the trimmed input back as value and logs it;
                        // any error text set so far is returned unchanged.
                        value = termText;
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ex.Message);
                    }
                }
                else
                    error = ResourceStrings.bpv() + field.Title + ResourceStrings.atn();
            }
            else if (kind == ResourceStrings.atf())
            {
                // Multiple managed terms. The field named auw() is handled apart: its trimmed raw
                // text goes under the aux() key behind asb(), and nothing is written under its own
                // key.
                valueType = 'S';
                if (String.IsNullOrEmpty(value) == false)
                {
                    string termsText = String.Empty;
                    int termId = -1;

                    try
                    {
                        termLimit = field.Context.TermLimit;

                        termsText = value.Trim();
                        value = String.Empty;
                        if (field.Name.Equals(ResourceStrings.auw(), StringComparison.InvariantCultureIgnoreCase) == true)
                        {
                            metadata.Set(ResourceStrings.aux(), ResourceStrings.asb() + termsText);
                        }
                        else
                        {
                            if (field.Context.SiteColumnMapper != null && field.Context.SiteColumnMapper.dbn == true)
                            {
                                string[] terms;

                                terms = null;

                                // Splits on ';' and drops empty entries, so a;;b gives two terms.
                                terms = termsText.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
                                if (terms != null)
                                {
                                    foreach (string term in terms)
                                    {
                                        Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails termDetails;

                                        termDetails = FindTerm(field, term, termLimit);
                                        if (termDetails == null && field.AllowsAppend)
                                        {
                                            try
                                            {
                                                termDetails = ResolveTermDetails(field, term);
                                            }
                                            catch (InvalidTermPathException)
                                            {
                                                termDetails = null;
                                                // Terms with forbidden characters are gathered in
                                                // invalidTerms, separated by λ(), instead of setting
                                                // error. This keeps the other terms eligible for the
                                                // write below.
                                                invalidTerms = invalidTerms + term + ResourceStrings.λ();
                                            }
                                            catch (Exception ex)
                                            {
                                                termDetails = null;
                                                // Any other creation failure sets error to its
                                                // message. That blocks the metadata write below and
                                                // stops later unresolved terms from being listed.
                                                error = ex.Message;
                                            }
                                        }

                                        if (termDetails != null)
                                        {
                                            if (int.TryParse(termDetails.TermWssID, out termId) == false)
                                                termId = -1;

                                            // Each resolved term adds label ь GUID λ to
                                            // displayValue and termId arw label ь GUID arw to
                                            // termValue. Terms 12 Red g1 and 15 Blue g2 give 12
                                            // arw Red ь g1 arw 15 arw Blue ь g2 arw.
                                            displayValue += termDetails.TermLabel + ResourceStrings.ь() + termDetails.TermGUID + ResourceStrings.λ();
                                            termValue = termValue + termId + ResourceStrings.arw() + termDetails.TermLabel + ResourceStrings.ь() + termDetails.TermGUID + ResourceStrings.arw();
                                            if (String.IsNullOrEmpty(termValue))
                                                value = termsText;
                                            else
                                                value = termValue;
                                        }
                                        else
                                        {
                                            if (String.IsNullOrEmpty(error))
                                                unresolvedTerms = unresolvedTerms + term + ResourceStrings.λ();
                                        }
                                    }
                                }

                                // The resolved terms are written even when some terms were invalid
                                // or unresolved, because those are held in their own lists until
                                // after this step.
                                if (String.IsNullOrEmpty(error) && !String.IsNullOrEmpty(termValue))
                                {
                                    try
                                    {
                                        prefixedValue = ResourceStrings.asb() + termValue;

                                        string resolvedEntries = ResourceStrings.asb() + displayValue;

                                        if (termId == -1 && !unresolvedFields.Contains(field))
                                            unresolvedFields.Add(field);
                                        metadata.Set(ListValueSplitter.FieldNameEncoder.EncodeFieldName(field.Name), prefixedValue);
                                        metadata.Set(ListValueSplitter.FieldNameEncoder.EncodeFieldName(field.ResolvedValue), resolvedEntries);
                                    }
                                    catch (Exception ex)
                                    {
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ResourceStrings.auy(), field.Title, ex.Message);
                                    }
                                }

                                // Invalid terms take priority in the final message, then
                                // unresolved ones. Either message replaces any error set earlier.
                                if (!String.IsNullOrEmpty(invalidTerms))
                                    error = ResourceStrings.auz() + field.Title + ResourceStrings.ava() + invalidTerms;
                                else
                                {
                                    if (!String.IsNullOrEmpty(unresolvedTerms))
                                        error = ResourceStrings.auz() + field.Title + ResourceStrings.avb() + unresolvedTerms;
                                }
                            }
                            else if (field.ResolverState != null)
                            {
                                string[] terms;

                                // Same per-term loop as above, using ResolverState lookups and
                                // ResolveTermRecord for creation.
                                terms = null;

                                terms = termsText.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
                                if (terms != null)
                                {
                                    foreach (string term in terms)
                                    {
                                        TermRecord termRecord;

                                        termRecord = null;
                                        termRecord = field.ResolverState.GetTermAtPath(term);
                                        if (termRecord == null && field.AllowsAppend)
                                        {
                                            try
                                            {
                                                termRecord = ResolveTermRecord(field, term);
                                            }
                                            catch (InvalidTermPathException)
                                            {
                                                termRecord = null;
                                                invalidTerms = invalidTerms + term + ResourceStrings.λ();
                                            }
                                            catch (Exception ex)
                                            {
                                                termRecord = null;
                                                error = ex.Message;
                                            }
                                        }

                                        if (termRecord != null)
                                        {
                                            displayValue += termRecord.RecordLabel + ResourceStrings.ь() + termRecord.RecordId + ResourceStrings.λ();
                                            termValue = termValue + termId + ResourceStrings.arw() + termRecord.RecordLabel + ResourceStrings.ь() + termRecord.RecordId + ResourceStrings.arw();
                                            if (String.IsNullOrEmpty(termValue))
                                                value = termsText;
                                            else
                                                value = termValue;
                                        }
                                        else
                                        {
                                            if (String.IsNullOrEmpty(error))
                                                unresolvedTerms = unresolvedTerms + term + ResourceStrings.λ();
                                        }
                                    }
                                }

                                if (String.IsNullOrEmpty(error) && !String.IsNullOrEmpty(termValue))
                                {
                                    try
                                    {
                                        prefixedValue = ResourceStrings.asb() + termValue;

                                        string resolvedEntries = ResourceStrings.asb() + displayValue;

                                        if (termId == -1 && !unresolvedFields.Contains(field))
                                            unresolvedFields.Add(field);
                                        metadata.Set(ListValueSplitter.FieldNameEncoder.EncodeFieldName(field.Name), prefixedValue);
                                        metadata.Set(ListValueSplitter.FieldNameEncoder.EncodeFieldName(field.ResolvedValue), resolvedEntries);
                                    }
                                    catch (Exception ex)
                                    {
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ResourceStrings.auy(), field.Title, ex.Message);
                                    }
                                }

                                if (!String.IsNullOrEmpty(invalidTerms))
                                    error = ResourceStrings.auz() + field.Title + ResourceStrings.ava() + invalidTerms;
                                else
                                {
                                    if (!String.IsNullOrEmpty(unresolvedTerms))
                                        error = ResourceStrings.auz() + field.Title + ResourceStrings.avb() + unresolvedTerms;
                                }
                            }
                            else
                            {
                                error = ResourceStrings.auv() + field.Title + ResourceStrings.atn();
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // An unexpected failure puts the trimmed input text back as value and only
                        // logs the exception.
                        value = termsText;
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.atp(), ex.Message);
                    }
                }
                else
                    error = ResourceStrings.bpw() + field.Title + ResourceStrings.atn();
            }
            else
            {
                // Any other kind is sent unchanged as text with type 'S'.
                valueType = 'S';
                displayValue = value;
            }

            // Any branch that left displayValue null hands back an empty string instead.
            if (displayValue == null)
                displayValue = "";

            // lastResult follows the field whose name equals ara(), the same resource string that
            // is compared as a kind above.
            if (String.Equals(field.Name, ResourceStrings.ara(), StringComparison.InvariantCultureIgnoreCase) == true)
                lastResult = displayValue;

            // Empty results fall back to field.ParentName. For atd fields and the auw() field,
            // value is then set to null so nothing is written under fieldKey; their branches have
            // already written what they need.
            if (value == null || value == string.Empty)
            {
                value = field.ParentName;
                // The date kinds switch to type 'S' when they fall back, so the fallback
                // text is not sent typed as a date.
                if (field.Kind == ResourceStrings.asp() || field.Kind == ResourceStrings.asq() || field.Kind == ResourceStrings.asr())
                    valueType = 'S';
                if (field.Kind == ResourceStrings.atd())
                    value = null;
                if (field.Name == ResourceStrings.auw())
                    value = null;
            }

            if (value != null)
            {
                // Formats valueType, accessMode and the value with avc(). For a hidden numeric
                // field holding 12.5, the arguments are 'I', 'R' and 12.5.
                value = String.Format(ResourceStrings.avc(), valueType, accessMode, value);

                // Whether or not the key existed, it ends up holding only this one value; Add is
                // used only for a new key.
                if (System.Array.IndexOf<string>(metadata.AllKeys, fieldKey) >= 0)
                    metadata.Set(fieldKey, value);
                else
                    metadata.Add(fieldKey, value);
            }
            return error;
        }

        /// <summary>
        /// Looks a term up by path through the SiteColumnMapper service. With no ь separator, the first
        /// candidate found by label is returned. With a separator, a candidate is returned only
        /// when its parent path, with λ turned into ь and KeyField prefixed when the input was,
        /// matches case-insensitively. Any failure returns null.
        /// </summary>
        private static Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails FindTerm(BdcField field, string termPath, int limit)
        {
            string trimmedPath = string.Empty;
            bool hasParent = false;
            Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails found = null;
            string termName = string.Empty;
            string parentPath = string.Empty;
            string candidateParent = string.Empty;

            try
            {
                if (field.Context.SiteColumnMapper != null && field.Context.SiteColumnMapper.dbn == true)
                {
                    // A path such as A ь B ь C is split at its last ь: termName is C and
                    // parentPath is A ь B, and parentPath is what each candidate's parent is
                    // compared against.
                    trimmedPath = termPath.Trim();
                    termName = trimmedPath;
                    if (trimmedPath.IndexOf(ResourceStrings.ь()) >= 0)
                    {
                        hasParent = true;
                        int separator = trimmedPath.LastIndexOf(ResourceStrings.ь());
                        if (separator > -1)
                        {
                            termName = trimmedPath.Substring(separator + 1);
                            parentPath = trimmedPath.Substring(0, separator).Trim();
                        }
                    }

                    // Candidates are fetched by label alone, at most limit of them. ListId must
                    // parse as a GUID, or the outer catch returns null.
                    Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails[] candidates = field.Context.SiteColumnMapper.GetTermsByLabel(new Guid(field.Context.ListId), field.Name, termName, limit);

                    if (candidates != null && candidates.Length > 0)
                    {
                        if (hasParent == true)
                        {
                            foreach (Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails candidate in candidates)
                            {
                                string candidatePath = string.Empty;
                                candidateParent = string.Empty;
                                try
                                {
                                    if (candidate != null)
                                    {
                                        // With KeyField K, input K ь A ь C and a candidate
                                        // TermPath of A λ C, candidatePath is A ь C and its parent
                                        // is A. Because the input starts with K ь, the comparison
                                        // value becomes K ь A, which matches.
                                        candidatePath = candidate.TermPath.Replace(ResourceStrings.λ(), ResourceStrings.ь()).Trim();

                                        int parentSeparator = candidatePath.LastIndexOf(ResourceStrings.ь());
                                        // A candidate path with no separator is a top-level term,
                                        // so its parent is taken to be KeyField itself.
                                        if (parentSeparator > -1)
                                        {
                                            if (parentPath.StartsWith(field.KeyField + ResourceStrings.ь(), StringComparison.InvariantCultureIgnoreCase) == true)
                                                candidateParent = field.KeyField + ResourceStrings.ь() + candidatePath.Substring(0, parentSeparator).Trim();
                                            else
                                                candidateParent = candidatePath.Substring(0, parentSeparator).Trim();
                                        }
                                        else
                                            candidateParent = field.KeyField;
                                    }
                                    if (candidateParent.Equals(parentPath, StringComparison.InvariantCultureIgnoreCase) == true)
                                    {
                                        found = candidate;
                                        break;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A failure on one candidate is logged, and the next candidate
                                    // is tried.
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.ю(), ResourceStrings.я(), termPath, ex.Message);
                                }
                            }
                        }
                        else
                            found = candidates[0];
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure, a bad ListId included, yields null, which callers treat as not
                // found.
                found = null;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.ю(), termPath, ex.Message);
            }

            return found;
        }

        /// <summary>
        /// Creates the missing tail of a term path. It walks down from KeyField, finds the deepest
        /// existing level, and asks the service to create the remainder under that level's GUID. It
        /// throws InvalidTermPathException for any part containing " ; &lt; &gt; |, and
        /// ApplicationException for any other failure. When the whole path already exists, nothing
        /// is created and the deepest existing term is returned.
        /// </summary>
        internal static Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails ResolveTermDetails(BdcField field, string termPath)
        {
            Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails result = null;
            string errorMessage = string.Empty;

            if (field != null && field.AllowsAppend == true)
            {
                string[] parts;
                string remainingPath, currentPath, parentId;
                bool canCreate, hasInvalidCharacters;

                // Empty segments are dropped, so leading or doubled ь separators do not produce
                // empty levels.
                parts = termPath.Split(new string[] { ResourceStrings.ь() }, StringSplitOptions.RemoveEmptyEntries);
                remainingPath = string.Empty;
                currentPath = string.Empty;
                // KeyField is the parent used when the very first level is missing. It is then
                // passed to new Guid, so in that case it must be GUID text.
                parentId = field.KeyField;
                canCreate = true;
                hasInvalidCharacters = false;

                int termLimit = field.Context.TermLimit;

                try
                {
                    // Every part is checked for forbidden characters before any lookup, so nothing
                    // is created when one part is invalid.
                    for (int index = 0; index < parts.Length; ++index)
                    {
                        string part = parts[index];
                        if (part.IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1)
                        {
                            hasInvalidCharacters = true;
                            canCreate = false;
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    canCreate = false;
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.bpr(), ResourceStrings.bpo(), ex.Message);
                }

                if (hasInvalidCharacters == true)
                {
                    throw new InvalidTermPathException(termPath);
                }
                // For parts A, B and C where A and B exist, levels 0 and 1 find them and move
                // parentId to B's GUID; level 2 misses, so remainingPath is C and only C is
                // created. If A is missing, remainingPath is A ь B ь C under KeyField.
                for (int level = 0; level < parts.LongLength; level++)
                {
                    try
                    {
                        if (canCreate == false)
                            break;

                        currentPath = field.KeyField + ResourceStrings.ь() + String.Join(ResourceStrings.ь(), parts, 0, level + 1);

                        // FindTerm catches its own errors and returns null, so a lookup failure
                        // here is treated as a missing level.
                        Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails existing = FindTerm(field, currentPath, termLimit);
                        if (existing == null)
                        {
                            remainingPath = String.Join(ResourceStrings.ь(), parts, level, parts.Length - level);
                            break;
                        }
                        parentId = existing.TermGUID;
                        result = existing;
                    }
                    catch (Exception ex)
                    {
                        // An exception at one level stops both the walk and the later creation,
                        // and the stored message is thrown at the end.
                        canCreate = false;
                        errorMessage = ResourceStrings.bpp();

                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.bpr(), ResourceStrings.bpq(), ex.Message);
                    }
                }

                try
                {
                    if (canCreate == true && !String.IsNullOrEmpty(remainingPath))
                    {
                        // AddTerms reports problems through errorMessage. A non-blank message is
                        // thrown even when a result came back.
                        result = field.Context.SiteColumnMapper.AddTerms(new Guid(field.Context.ListId), field.Name, new Guid(parentId), remainingPath, out errorMessage);
                    }
                }
                catch (Exception ex)
                {
                    errorMessage = ex.Message;
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.bpr(), ex.Message);
                }
            }

            // Returns null without throwing when field is null, when it does not allow appending,
            // or when termPath has no non-empty parts.
            if (!String.IsNullOrWhiteSpace(errorMessage))
                throw new ApplicationException(errorMessage);

            return result;
        }

        /// <summary>
        /// Same walk and creation as ResolveTermDetails, but over field.ResolverState. Paths are
        /// built as ь plus the parts, with no KeyField in front, and missing levels are created
        /// with CreateMissingTerms under the deepest existing RecordId. Forbidden characters throw
        /// InvalidTermPathException, and other failures throw ApplicationException.
        /// </summary>
        internal static TermRecord ResolveTermRecord(BdcField field, string termPath)
        {
            TermRecord result = null;
            string errorMessage = string.Empty;

            if (field != null && field.AllowsAppend == true)
            {
                string[] parts;
                string remainingPath, currentPath, parentId;
                bool canCreate, hasInvalidCharacters;

                parts = termPath.Split(new string[] { ResourceStrings.ь() }, StringSplitOptions.RemoveEmptyEntries);
                remainingPath = string.Empty;
                currentPath = string.Empty;
                parentId = Guid.Empty.ToString();
                canCreate = true;
                hasInvalidCharacters = false;

                try
                {
                    for (int index = 0; index < parts.Length; ++index)
                    {
                        string part = parts[index];
                        if (part.IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1)
                        {
                            hasInvalidCharacters = true;
                            canCreate = false;
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    canCreate = false;
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.bpn(), ResourceStrings.bpo(), ex.Message);
                }

                if (hasInvalidCharacters == true)
                {
                    throw new InvalidTermPathException(termPath);
                }
                for (int level = 0; level < parts.LongLength; level++)
                {
                    try
                    {
                        if (canCreate == false)
                            break;

                        // For parts A and B, level 0 looks up ь A and level 1 looks up ь A ь B.
                        currentPath = ResourceStrings.ь() + String.Join(ResourceStrings.ь(), parts, 0, level + 1);

                        TermRecord existing = field.ResolverState.GetTermAtPath(currentPath);
                        if (existing == null)
                        {
                            remainingPath = String.Join(ResourceStrings.ь(), parts, level, parts.Length - level);
                            break;
                        }
                        parentId = existing.RecordId;
                        result = existing;
                    }
                    catch (Exception ex)
                    {
                        canCreate = false;
                        errorMessage = ResourceStrings.bpp();

                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.bpn(), ResourceStrings.bpq(), ex.Message);
                    }
                }

                try
                {
                    if (canCreate == true && !String.IsNullOrEmpty(remainingPath))
                    {
                        // parentId is the RecordId of the deepest level found, or its starting
                        // value when level 0 was already missing.
                        result = field.ResolverState.CreateMissingTerms(parentId, remainingPath);
                    }
                }
                catch (Exception ex)
                {
                    errorMessage = ex.Message;
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.bpn(), ex.Message);
                }
            }

            if (!String.IsNullOrWhiteSpace(errorMessage))
                throw new ApplicationException(errorMessage);

            return result;
        }

        /// <summary>
        /// Uses Add, so a second call puts a second value under the same key, and
        /// NameValueCollection then returns both joined by a comma. The date is converted to UTC,
        /// formatted with FormatDate and URL-encoded behind the bpl() prefix. The method always
        /// returns true.
        /// </summary>
        public bool SetCreatedDate(DateTime date)
        {
            metadata.Add(ResourceStrings.bpm(), ResourceStrings.bpl() + HttpUtility.UrlEncode(FormatDate(date.ToUniversalTime())));
            return true;
        }

        /// <summary>
        /// Same as SetCreatedDate, but for the bpk() key.
        /// </summary>
        public bool SetModifiedDate(DateTime date)
        {
            metadata.Add(ResourceStrings.bpk(), ResourceStrings.bpl() + HttpUtility.UrlEncode(FormatDate(date.ToUniversalTime())));
            return true;
        }

        /// <summary>
        /// Builds the date text piece by piece from resource-supplied format patterns and
        /// separators. months is indexed by DateTime.Month, which runs from 1 to 12, so slot 0 is
        /// an empty placeholder.
        /// </summary>
        private string FormatDate(DateTime date)
        {
            string[] months = new string[13] { "", ResourceStrings.ң(), ResourceStrings.Ү(), ResourceStrings.ү(), ResourceStrings.Ұ(), ResourceStrings.ұ(), ResourceStrings.Ҳ(), ResourceStrings.ҳ(), ResourceStrings.Ҹ(), ResourceStrings.ҹ(), ResourceStrings.Һ(), ResourceStrings.һ(), ResourceStrings.Ә(), };

            // Callers pass a UTC value, so the time parts are UTC. The month name comes from the
            // table rather than from the current culture.
            return date.ToString(ResourceStrings.ә()) + ResourceStrings.Ө() + months[date.Month] + ResourceStrings.Ө() + date.ToString(ResourceStrings.ө()) + ResourceStrings.Ө() + date.ToString(ResourceStrings.are()) + ResourceStrings.arf() + date.ToString(ResourceStrings.arh()) + ResourceStrings.arf() + date.ToString(ResourceStrings.ari()) + ResourceStrings.arj();
        }

        /// <summary>
        /// On success status becomes NotFound, so Exists then answers false without another
        /// request.
        /// </summary>
        public bool Remove()
        {
            if (site.Authenticator.SendUrlCommand(path) == true)
            {
                status = Pelvera.Dockit.Importing.Remoting.Status.NotFound;
                return true;
            }

            return false;
        }

        /// <summary>
        /// Makes the next read of Exists, IsCheckedOut, CheckedOutBy or Author query the site
        /// again.
        /// </summary>
        public void ResetStatus()
        {
            status = Pelvera.Dockit.Importing.Remoting.Status.NotVerified;
        }

        /// <summary>
        /// Queries listName for the item matching this document's file name in its folder and
        /// returns one value from the first row: the ars() attribute for valueName arv() or κ(),
        /// the art() attribute for ι(), and otherwise the aru() attribute up to its first arw(). It
        /// returns an empty string when no row gives a value or anything fails.
        /// </summary>
        public string GetListItemValue(string listName, string valueName)
        {
            string itemRef, itemId, itemUniqueId;
            Pelvera.Dockit.Importing.ListManagement.Lists listService;

            listService = new Pelvera.Dockit.Importing.ListManagement.Lists();
            listService.Url = site.SiteUrl + ResourceStrings.arm();
            listService.Credentials = site.Credentials;
            site.Authenticator.ApplyAuthToSoapClient(listService);

            XmlDocument requestDocument = new XmlDocument();
            XmlDocument responseDocument = new XmlDocument();
            XmlNode query = requestDocument.CreateNode(XmlNodeType.Element, ResourceStrings.њ(), "");
            XmlNode queryOptions = requestDocument.CreateNode(XmlNodeType.Element, ResourceStrings.ґ(), "");
            XmlNode viewFields = requestDocument.CreateNode(XmlNodeType.Element, ResourceStrings.џ(), "");

            try
            {
                XmlNode result;

                // SplitPath must run first. It sets folderPath and fileName from the current path,
                // and both are HTML-encoded into the query XML.
                SplitPath();
                viewFields.InnerXml = ResourceStrings.arn();
                queryOptions.InnerXml = ResourceStrings.aro() + HttpUtility.HtmlEncode(folderPath) + ResourceStrings.arp();
                query.InnerXml = ResourceStrings.arq() + HttpUtility.HtmlEncode(fileName) + ResourceStrings.ў();
                result = listService.GetListItems(listName, "", query, viewFields, ResourceStrings.arr(), queryOptions, null);
                // The returned node is parsed with җ() placed in front, and the rows are read from
                // the Қ() child of the root element.
                responseDocument.LoadXml(ResourceStrings.җ() + result.OuterXml);

                XmlElement data = responseDocument.DocumentElement[ResourceStrings.Қ()];
                foreach (XmlElement row in data.ChildNodes)
                {
                    itemId = row.Attributes[ResourceStrings.ars()].Value;
                    itemUniqueId = row.Attributes[ResourceStrings.art()].Value;
                    itemRef = row.Attributes[ResourceStrings.aru()].Value;

                    if (valueName == ResourceStrings.arv())
                    {
                        return itemId;
                    }
                    else if (valueName == ResourceStrings.κ())
                    {
                        return itemId;
                    }
                    else if (valueName == ResourceStrings.ι())
                    {
                        return itemUniqueId;
                    }
                    else
                    {
                        // In the default case, a row whose aru() value has no arw() gives nothing,
                        // and the next row is tried.
                        int separator = itemRef.IndexOf(ResourceStrings.arw());
                        if (separator > -1)
                            return (itemRef.Substring(0, separator));
                    }
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.bpj(), ex.Message);
            }

            return "";
        }

        /// <summary>
        /// Splits path at its last '/': a/b/c.docx gives the folder a/b and the file c.docx. With
        /// no '/', the folder is empty, the file is the whole path, and the case is logged.
        /// </summary>
        private void SplitPath()
        {
            try
            {
                int separator = path.LastIndexOf('/');
                if (separator > -1)
                {
                    folderPath = path.Substring(0, separator);
                    fileName = path.Substring(separator + 1);
                }
                else
                {
                    folderPath = string.Empty;
                    fileName = path;
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.ark(), ResourceStrings.arl(), path);
                }
            }
            catch (Exception ex)
            {
                // On failure, folderPath and fileName keep whatever values they held before.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.ark(), path, ex.Message);
            }
        }

        internal NameValueCollection GetRequestHeaders()
        {
            return null;
        }

        /// <summary>
        /// Asks the Authenticator for the document's properties and sets every cached status field
        /// from the keys present. A request that throws marks the document NotFound; a null result
        /// with no exception leaves it NotVerified.
        /// </summary>
        private void LoadStatus()
        {
            NameValueCollection properties = null;

            status = Pelvera.Dockit.Importing.Remoting.Status.NotVerified;
            try
            {
                site.Authenticator.RequestParameters(path, out properties);
            }
            catch (Exception ex)
            {
                status = Pelvera.Dockit.Importing.Remoting.Status.NotFound;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.bhk(), ex.Message);
            }

            if (properties != null)
            {
                // The а() key decides existence. The other fields are refreshed only when it is
                // present.
                if (Array.IndexOf(properties.AllKeys, ResourceStrings.а()) == -1)
                    status = Pelvera.Dockit.Importing.Remoting.Status.NotFound;
                else
                {
                    status = Pelvera.Dockit.Importing.Remoting.Status.Exists;

                    // The presence of bph() means checked out, and its value is stored as the user
                    // holding the check-out.
                    if (Array.IndexOf(properties.AllKeys, ResourceStrings.bph()) == -1)
                    {
                        isCheckedOut = false;
                        checkedOutBy = "";
                    }
                    else
                    {
                        isCheckedOut = true;
                        checkedOutBy = properties[ResourceStrings.bph()];
                    }

                    if (Array.IndexOf(properties.AllKeys, ResourceStrings.Ш()) != -1)
                        author = properties[ResourceStrings.Ш()];
                    else
                        author = ResourceStrings.Щ();


                    // This overwrites any CheckInComment a caller set before the first status
                    // load.
                    if (Array.IndexOf(properties.AllKeys, ResourceStrings.bpi()) != -1)
                    {
                        checkInComment = properties[ResourceStrings.bpi()];
                    }
                    else
                        checkInComment = "";

                }
                // The collection is cleared after it has been read. A read-only collection throws
                // NotSupportedException, which is logged.
                try
                {
                    if (properties != null)
                        properties.Clear();
                }
                catch (NotSupportedException ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.bhk(), ResourceStrings.ы(), ex.Message);
                }
                finally
                {
                    properties = null;
                }
            }
        }

        /// <summary>
        /// Finds a list item ID for value in the list named by field.FieldName. A missing FieldName
        /// or FieldTypeName is an error. A ResolverState that is a lookup answers from its own
        /// data. Otherwise the Lists web service is queried with XML built from FieldTypeName and
        /// the HTML-encoded value, and the first row's қ() attribute is taken. itemId stays Щ()
        /// when nothing is found, and the returned text is the error.
        /// </summary>
        private string LookupListItemId(BdcField field, string value, out string itemId)
        {
            Pelvera.Dockit.Importing.ListManagement.Lists listService = null;
            XmlDocument requestDocument, responseDocument;
            XmlNode query = null, queryOptions, viewFields, result;
            string error = string.Empty;


            itemId = ResourceStrings.Щ();
            try
            {
                if (String.IsNullOrEmpty(field.FieldName) || String.IsNullOrEmpty(field.FieldTypeName))
                    error = ResourceStrings.ј() + field.Title + ResourceStrings.љ();
                else if (field.ResolverState != null && field.ResolverState.IsLookup() == true)
                {
                    error = field.ResolverState.FindLookupItemId(value, ref itemId);
                }
                else
                {
                    requestDocument = new XmlDocument();
                    responseDocument = new XmlDocument();
                    // Encoding keeps characters such as < and & from breaking the query XML. The
                    // encoded text is also what the error messages show.
                    value = HttpUtility.HtmlEncode(value);

                    query = requestDocument.CreateElement(ResourceStrings.њ());
                    query.InnerXml = ResourceStrings.ћ() + field.FieldTypeName + ResourceStrings.ќ() + value + ResourceStrings.ў();
                    viewFields = requestDocument.CreateElement(ResourceStrings.џ());
                    viewFields.InnerXml = ResourceStrings.Ґ();
                    queryOptions = requestDocument.CreateElement(ResourceStrings.ґ());
                    queryOptions.InnerXml = ResourceStrings.Ғ();

                    listService = new Pelvera.Dockit.Importing.ListManagement.Lists();
                    listService.Url = site.SiteUrl + ResourceStrings.ғ();
                    listService.Credentials = site.Credentials;
                    site.Authenticator.ApplyAuthToSoapClient(listService);

                    result = listService.GetListItems(field.FieldName, null, query, viewFields, ResourceStrings.Җ(), queryOptions, null);
                    responseDocument.LoadXml(ResourceStrings.җ() + result.OuterXml);

                    XmlElement data = responseDocument.DocumentElement[ResourceStrings.Қ()];
                    foreach (XmlElement row in data.ChildNodes)
                    {
                        // Only the first row is used; any further matches are ignored.
                        itemId = row.Attributes[ResourceStrings.қ()].Value;
                        break;
                    }
                }
            }
            catch (SoapException ex)
            {
                // SOAP faults report their detail text. Both catch blocks log the query XML when
                // it was built, then pause the calling thread for ten seconds before returning the
                // error.
                error = ex.Detail.InnerText + ResourceStrings.Ҝ() + field.Title + ResourceStrings.є() + value + ResourceStrings.ѕ();
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.ҝ(), error);
                if (query != null)
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.ҝ(), ResourceStrings.Ң(), query.OuterXml);
                Thread.Sleep(10000);
            }
            catch (Exception ex)
            {
                error = ex.Message + ResourceStrings.Ҝ() + field.Title + ResourceStrings.є() + value + ResourceStrings.ѕ();
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.ҝ(), error);
                if (query != null)
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.ҝ(), ResourceStrings.Ң(), query.OuterXml);
                Thread.Sleep(10000);
            }
            finally
            {
                // The web-service client is disposed whichever path was taken.
                if (listService != null)
                {
                    listService.Dispose();
                    listService = null;
                }
                requestDocument = null;
                responseDocument = null;
                viewFields = null;
                queryOptions = null;
                query = null;
                result = null;
            }


            return error;
        }

        /// <summary>
        /// Tries site.ResolveUser, then site.ResolveGroup, then the UserGroup web service's
        /// GetGroupInfo, stopping at the first that yields an ID other than Щ(). Reaching the web
        /// service discards the earlier error text. If that call fails, principalId stays Щ() and a
        /// message naming the field and value is returned.
        /// </summary>
        private string ResolveUserOrGroup(BdcField field, string value, out string principalId)
        {
            Pelvera.Dockit.Importing.UserGroupManagement.UserGroup userGroupService = null;
            string error = string.Empty;

            principalId = ResourceStrings.Щ();
            try
            {
                error = site.ResolveUser(value, out principalId);
                // ResolveGroup's error replaces ResolveUser's, so only the error from the last
                // resolver tried is returned.
                if (principalId == ResourceStrings.Щ())
                    error = site.ResolveGroup(value, out principalId);
                if (principalId == ResourceStrings.Щ())
                {
                    userGroupService = new Pelvera.Dockit.Importing.UserGroupManagement.UserGroup();
                    userGroupService.Url = site.SiteUrl + ResourceStrings.ё();
                    userGroupService.Credentials = site.Credentials;
                    site.Authenticator.ApplyAuthToSoapClient(userGroupService);
                    error = "";
                    XmlNode groupInfo = userGroupService.GetGroupInfo(value);
                    // The ID is the ђ() attribute of the response's first child.
                    principalId = groupInfo.FirstChild.Attributes[ResourceStrings.ђ()].Value;
                }
            }
            catch (SoapException ex)
            {
                error = ResourceStrings.ѓ() + field.Title + ResourceStrings.є() + value + ResourceStrings.ѕ();
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.і(), error, ex.Detail.InnerText);
            }
            catch (Exception ex)
            {
                error = ResourceStrings.ѓ() + field.Title + ResourceStrings.є() + value + ResourceStrings.ѕ();
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.і(), ResourceStrings.bpg(), error, ex.Message);
            }
            finally
            {
                if (userGroupService != null)
                {
                    userGroupService.Dispose();
                    userGroupService = null;
                }
            }

            return error;
        }

        /// <summary>
        /// Clears and drops metadata. Afterwards SetMetadata does nothing, ApplyFieldValue and the
        /// date setters would dereference null, and uploads would send null. Status, path and the
        /// site are left as they are.
        /// </summary>
        public void Dispose()
        {
            try
            {
                if (metadata != null)
                    metadata.Clear();
            }
            catch (NotSupportedException ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.э(), ResourceStrings.ъ(), ResourceStrings.ы(), ex.Message);
            }
            finally
            {
                metadata = null;
            }
        }
    }
}
