/*
 * Converts text values for two kinds of term-based fields into item values, and resets or fills
 * per-item instance fields from lists, files, export items and folders. ie chooses a single-value
 * or multi-value path by the field's type name. It resolves each label through _x64updater
 * (FindTerm, then CreateMissingTermPath) when that object is present and axc is set, and otherwise
 * through the field's own calls (GetTermAtPath, then ig). It writes the composed values through id
 * only when its error string is still empty. Both creation helpers walk a label path level by
 * level and create only the missing tail under the deepest parent that exists; they signal bad
 * characters with QqkTi and other failures with ApplicationException, which ie turns into the text
 * it returns.
 */
namespace ListUpdaterEngine {
    public partial class TaskRunnerCore : d, __nd696e69bc17857f94b8e2375.C0mct {
        /// <summary>
        /// Returns an empty string when nothing went wrong, or a message naming the failure;
        /// termValue receives the composed label-and-id text. A null type name, or one matching
        /// neither u.akx() nor u.aky(), returns at once with nothing written. Exceptions outside
        /// the inner handlers are logged and swallowed, so an empty result does not by itself prove
        /// that a value was written.
        /// </summary>
        internal string ie(RemoteConnection.__n9d3725be7786878e408922eb listItem, RemoteSiteModel.RemoteListField field, string value, out string termValue) {
            // lcid is overwritten from the owner list inside each branch before any lookup, so
            // this starting value never reaches FindTerm.
            int lcid = 100;
            string error = string.Empty;
            string lookupValue = string.Empty;
            termValue = string.Empty;
            string notFound = string.Empty;
            string invalid = string.Empty;
            string fieldType = field.GetFieldTypeName();
            if (fieldType == null) {
                return error;
            }
            // Single-value path: the whole trimmed text is one label path.
            if (fieldType == u.akx()) {
                // An empty value counts as success and leaves the item untouched.
                if (string.IsNullOrEmpty(value)) {
                    return error;
                }
                // Stays -1 unless a term found through _x64updater carries a numeric TermWssID.
                int wssId = -1;
                try {
                    lcid = field.GetOwnerList().__nc42249396cb3145d78cca72c();
                    string trimmed = value.Trim();
                    // A ';' after the first character means several values were given for a
                    // single-value field, so the value is rejected with no lookup.
                    if (trimmed.IndexOf(';') > 0) {
                        error = string.Concat(u.apm(), field.GetDisplayName(), u.ajk());
                    } else if (_x64updater != null && _x64updater.axc) {
                        Pelvera.DocKIT.AllList.Updating.DocKITListManagement14.TermDetails term = FindTerm(field, trimmed, lcid);
                        // Missing terms are created only when the field allows fill-in. QqkTi
                        // means the path held a forbidden character and gets its own message; any
                        // other failure passes its message through unchanged.
                        if (term == null && field.AllowsFillIn()) {
                            try {
                                term = CreateMissingTermPath(field, trimmed);
                            } catch (RemoteSiteModel.QqkTi) {
                                term = null;
                                error = string.Concat(u.apn(), trimmed, u.apo());
                            } catch (System.Exception ex) {
                                term = null;
                                error = ex.Message;
                            }
                        }
                        if (term != null) {
                            // TryParse leaves 0 in wssId when it fails, so the explicit reset is
                            // needed for a non-numeric id to be treated as -1 and recorded in fo
                            // below.
                            if (!int.TryParse(term.TermWssID, out wssId)) {
                                wssId = -1;
                            }
                            // For example, a term labelled North with id g and a TermWssID of 12
                            // gives termValue North + u.apc() + g and lookupValue 12 + u.ajs() +
                            // that termValue.
                            termValue = string.Concat(term.TermLabel, u.apc(), term.TermGUID);
                            lookupValue = string.Concat(wssId, u.ajs(), termValue);
                        } else if (string.IsNullOrEmpty(error)) {
                            notFound = trimmed;
                            error = string.Concat(new string[] { u.axw(), notFound, u.app(), field.GetDisplayName(), u.apq() });
                        }
                        if (string.IsNullOrEmpty(error) && !string.IsNullOrEmpty(lookupValue)) {
                            try {
                                // The field is added to fo at most once, whenever its stored id is
                                // -1.
                                if (wssId == -1 && !fo.Contains(field)) {
                                    fo.Add(field);
                                }
                                // The internal-name column takes the id-prefixed value and the
                                // field-ref column takes the plain label-and-id value. If the
                                // first call throws, the second is skipped, and the failure is
                                // only logged, so the returned error stays empty.
                                id(listItem, field.GetInternalName(), lookupValue);
                                id(listItem, field.GetFieldRef(), termValue);
                            } catch (System.Exception ex) {
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.apd(), u.apr(), new object[] { u.aps(), field.GetDisplayName(), ex.Message });
                            }
                        }
                    } else if ((object)field != null) {
                        // Fallback when _x64updater is absent or axc is false: the lookup and
                        // creation use the field's own calls.
                        RemoteSiteModel.RemoteListField.RfL7g.TermRecord term = field.GetTermAtPath(trimmed);
                        if ((object)term == null && field.AllowsFillIn()) {
                            try {
                                term = ig(field, trimmed);
                            } catch (RemoteSiteModel.QqkTi) {
                                term = null;
                                error = string.Concat(u.apn(), trimmed, u.apo());
                            } catch (System.Exception ex) {
                                term = null;
                                error = ex.Message;
                            }
                        }
                        // wssId is never assigned in this branch, so it is always -1 here, and
                        // every field written through this path ends up in fo.
                        if ((object)term != null) {
                            termValue = string.Concat(term.RecordLabel, u.apc(), term.RecordId);
                            lookupValue = string.Concat(wssId, u.ajs(), termValue);
                        } else if (string.IsNullOrEmpty(error)) {
                            notFound = trimmed;
                            error = string.Concat(new string[] { u.axw(), notFound, u.app(), field.GetDisplayName(), u.apq() });
                        }
                        if (string.IsNullOrEmpty(error) && !string.IsNullOrEmpty(lookupValue)) {
                            try {
                                if (wssId == -1 && !fo.Contains(field)) {
                                    fo.Add(field);
                                }
                                id(listItem, field.GetInternalName(), lookupValue);
                                id(listItem, field.GetFieldRef(), termValue);
                            } catch (System.Exception ex) {
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.apj(), u.apt(), new object[] { u.aps(), field.GetDisplayName(), ex.Message });
                            }
                        }
                    } else {
                        error = string.Concat(u.apu(), field.GetDisplayName(), u.ajk());
                    }
                } catch (System.Exception ex) {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.apd(), u.apr(), ex.Message);
                }
            } else if (fieldType == u.aky()) {
                if (string.IsNullOrEmpty(value)) {
                    return error;
                }
                int wssId = -1;
                try {
                    lcid = field.GetOwnerList().__nc42249396cb3145d78cca72c();
                    string trimmed = value.Trim();
                    // A field whose internal name matches u.apv() skips term resolution. The text
                    // goes to uqd8VZ with the u.alb() prefix, and error stays empty.
                    if (field.GetInternalName().Equals(u.apv(), System.StringComparison.InvariantCultureIgnoreCase)) {
                        uqd8VZ(listItem, u.apw(), string.Concat(u.alb(), trimmed));
                    } else if (_x64updater != null && _x64updater.axc) {
                        // Empty entries are dropped, so A;;B yields two labels. Labels are not
                        // trimmed here; FindTerm trims its own copy.
                        string[] labels = trimmed.Split(new char[] { ';' }, System.StringSplitOptions.RemoveEmptyEntries);
                        foreach (string label in labels) {
                            Pelvera.DocKIT.AllList.Updating.DocKITListManagement14.TermDetails term = FindTerm(field, label, lcid);
                            if (term == null && field.AllowsFillIn()) {
                                try {
                                    term = CreateMissingTermPath(field, label);
                                } catch (RemoteSiteModel.QqkTi) {
                                    term = null;
                                    // Labels with forbidden characters are collected and the loop
                                    // moves on to the rest.
                                    invalid = string.Concat(invalid, label, u.akt());
                                } catch (System.Exception ex) {
                                    term = null;
                                    // Any other creation failure sets error. That stops later
                                    // labels from being added to notFound and blocks the write
                                    // below.
                                    error = ex.Message;
                                }
                            }
                            if (term != null) {
                                if (!int.TryParse(term.TermWssID, out wssId)) {
                                    wssId = -1;
                                }
                                // Each found term appends its label, u.apc(), its GUID and a
                                // trailing u.akt(). wssId is overwritten for every found term, so
                                // the check on fo below sees only the last resolved term's id.
                                termValue = string.Concat(new string[] { termValue, term.TermLabel, u.apc(), term.TermGUID, u.akt() });
                                lookupValue = string.Concat(new object[] { lookupValue, wssId, u.ajs(), term.TermLabel, u.apc(), term.TermGUID, u.ajs() });
                            } else if (string.IsNullOrEmpty(error)) {
                                notFound = string.Concat(notFound, label, u.akt());
                            }
                        }
                        // Labels that were invalid or missing set error only after this write, so
                        // the labels that did resolve are still stored.
                        if (string.IsNullOrEmpty(error) && !string.IsNullOrEmpty(lookupValue)) {
                            try {
                                if (wssId == -1 && !fo.Contains(field)) {
                                    fo.Add(field);
                                }
                                id(listItem, field.GetInternalName(), lookupValue);
                                id(listItem, field.GetFieldRef(), termValue);
                            } catch (System.Exception ex) {
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.apd(), u.apr(), new object[] { u.apx(), field.GetDisplayName(), ex.Message });
                            }
                        }
                        // Invalid labels take precedence over missing ones, and either message
                        // replaces any exception text held in error. For example, with A invalid
                        // and B missing, only A is reported.
                        if (!string.IsNullOrEmpty(invalid)) {
                            error = string.Concat(u.apy(), field.GetDisplayName(), u.apz(), invalid);
                        } else if (!string.IsNullOrEmpty(notFound)) {
                            error = string.Concat(u.apy(), field.GetDisplayName(), u.aqa(), notFound);
                        }
                    } else if ((object)field != null) {
                        string[] labels = trimmed.Split(new char[] { ';' }, System.StringSplitOptions.RemoveEmptyEntries);
                        foreach (string label in labels) {
                            RemoteSiteModel.RemoteListField.RfL7g.TermRecord term = field.GetTermAtPath(label);
                            if ((object)term == null && field.AllowsFillIn()) {
                                try {
                                    term = ig(field, label);
                                } catch (RemoteSiteModel.QqkTi) {
                                    term = null;
                                    invalid = string.Concat(invalid, label, u.akt());
                                } catch (System.Exception ex) {
                                    term = null;
                                    error = ex.Message;
                                }
                            }
                            if ((object)term != null) {
                                // Unlike the branch above, the u.akt() separator is placed before
                                // every entry except the first, so there is no trailing separator.
                                termValue = string.Concat(termValue, string.Format(u.aqb(), (object)(string.IsNullOrWhiteSpace(termValue) ? "" : u.akt()), (object)term.RecordLabel, (object)term.RecordId));
                                // The id part is always -1 here, because this branch never assigns
                                // wssId.
                                lookupValue = string.Concat(lookupValue, string.Format(u.aqc(), new object[] { string.IsNullOrWhiteSpace(lookupValue) ? "" : u.ajs(), wssId, term.RecordLabel, term.RecordId }));
                            } else if (string.IsNullOrEmpty(error)) {
                                notFound = string.Concat(notFound, label, u.akt());
                            }
                        }
                        if (string.IsNullOrEmpty(error) && !string.IsNullOrEmpty(lookupValue)) {
                            try {
                                if (wssId == -1 && !fo.Contains(field)) {
                                    fo.Add(field);
                                }
                                id(listItem, field.GetInternalName(), lookupValue);
                                id(listItem, field.GetFieldRef(), termValue);
                            } catch (System.Exception ex) {
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.apj(), u.apt(), new object[] { u.apx(), field.GetDisplayName(), ex.Message });
                            }
                        }
                        if (!string.IsNullOrEmpty(invalid)) {
                            error = string.Concat(u.apy(), field.GetDisplayName(), u.apz(), invalid);
                        } else if (!string.IsNullOrEmpty(notFound)) {
                            error = string.Concat(u.apy(), field.GetDisplayName(), u.aqa(), notFound);
                        }
                    } else {
                        error = string.Concat(u.apu(), field.GetDisplayName(), u.ajk());
                    }
                } catch (System.Exception ex) {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.apd(), u.apr(), ex.Message);
                }
            }
            return error;
        }
        /// <summary>
        /// Resolves label text to a single term through _x64updater. It returns null when that
        /// object is absent, axc is false, nothing matches, or a lookup throws; those failures are
        /// logged, not rethrown.
        /// </summary>
        private Pelvera.DocKIT.AllList.Updating.DocKITListManagement14.TermDetails FindTerm(RemoteSiteModel.RemoteListField field, string termText, int lcid) {
            string text = string.Empty;
            bool hasPath = false;
            Pelvera.DocKIT.AllList.Updating.DocKITListManagement14.TermDetails match = null;
            string label = string.Empty;
            string parentPath = string.Empty;
            string candidatePath = string.Empty;
            try {
                if (_x64updater != null && _x64updater.axc) {
                    text = termText.Trim();
                    label = text;
                    // The text after the last separator is the label and the text before it is the
                    // parent path. With a one-character separator written here as S, the text
                    // Region S North gives the label North and the parent Region.
                    if (text.IndexOf(u.apc()) >= 0) {
                        hasPath = true;
                        int separatorIndex = text.LastIndexOf(u.apc());
                        if (separatorIndex > -1) {
                            label = text.Substring(separatorIndex + 1);
                            parentPath = text.Substring(0, separatorIndex).Trim();
                        }
                    }
                    // The query is by label only; the parent path is used afterwards to choose
                    // among same-named terms.
                    Pelvera.DocKIT.AllList.Updating.DocKITListManagement14.TermDetails[] terms = _x64updater.ra(field.GetOwnerList().GetObjectId(), field.GetInternalName(), label, lcid);
                    if (terms != null && terms.Length > 0) {
                        if (hasPath) {
                            foreach (Pelvera.DocKIT.AllList.Updating.DocKITListManagement14.TermDetails term in terms) {
                                candidatePath = string.Empty;
                                try {
                                    if (term != null) {
                                        // Separators in TermPath are converted from u.akt() to
                                        // u.apc() so the parent part can be compared with
                                        // parentPath directly.
                                        string termPath = term.TermPath.Replace(u.akt(), u.apc()).Trim();
                                        int lastSeparator = termPath.LastIndexOf(u.apc());
                                        if (lastSeparator > -1) {
                                            // When the caller's parent path is rooted at the
                                            // field's root id, as in the prefixes built by
                                            // CreateMissingTermPath, the candidate gets the same
                                            // root prefix so the two strings can match.
                                            if (parentPath.StartsWith(string.Concat(field.GetRootTermId(), u.apc()), System.StringComparison.InvariantCultureIgnoreCase)) {
                                                candidatePath = string.Concat(field.GetRootTermId(), u.apc(), termPath.Substring(0, lastSeparator).Trim());
                                            } else {
                                                candidatePath = termPath.Substring(0, lastSeparator).Trim();
                                            }
                                        } else {
                                            // A TermPath with no separator is a top-level term,
                                            // whose parent is the root itself. For example, the
                                            // prefix root S A yields the parent root, which
                                            // matches a top-level term A.
                                            candidatePath = field.GetRootTermId();
                                        }
                                    }
                                    if (candidatePath.Equals(parentPath, System.StringComparison.InvariantCultureIgnoreCase)) {
                                        match = term;
                                        break;
                                    }
                                } catch (System.Exception ex) {
                                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.apj(), u.apk(), new object[] { u.apl(), termText, ex.Message });
                                }
                            }
                        } else {
                            // Without a path, the first term in the order ra returned is taken.
                            match = terms[0];
                        }
                    }
                }
            } catch (System.Exception ex) {
                match = null;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.apj(), u.apk(), new object[] { termText, ex.Message });
            }
            return match;
        }
        /// <summary>
        /// Creates the missing part of a label path under the field's root value. It returns the
        /// created term, or null when the field is null, fill-in is off, or every level already
        /// exists. It throws QqkTi for forbidden characters and ApplicationException for other
        /// failures.
        /// </summary>
        internal Pelvera.DocKIT.AllList.Updating.DocKITListManagement14.TermDetails CreateMissingTermPath(RemoteSiteModel.RemoteListField field, string termPath) {
            Pelvera.DocKIT.AllList.Updating.DocKITListManagement14.TermDetails created = null;
            string failure = string.Empty;
            if ((object)field != null && field.AllowsFillIn()) {
                // RemoveEmptyEntries drops doubled or leading separators, so they do not produce
                // empty levels.
                string[] parts = termPath.Split(new string[] { u.apc() }, System.StringSplitOptions.RemoveEmptyEntries);
                string missingPath = string.Empty;
                // parentId starts at the root id and moves to each existing level's GUID as the
                // walk descends.
                string parentId = field.GetRootTermId();
                bool canCreate = true;
                bool hasInvalidChars = false;
                int lcid = field.GetList().__nc42249396cb3145d78cca72c();
                try {
                    foreach (string part in parts) {
                        // One forbidden character in any level rejects the whole path before
                        // anything is looked up or created.
                        if (part.IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1) {
                            hasInvalidChars = true;
                            canCreate = false;
                            break;
                        }
                    }
                } catch (System.Exception ex) {
                    canCreate = false;
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.apd(), u.api(), new object[] { u.apf(), ex.Message });
                }
                // The throw sits outside the try blocks, so QqkTi always reaches the caller, where
                // ie reports it separately.
                if (hasInvalidChars) {
                    throw new RemoteSiteModel.QqkTi(termPath);
                }
                // For the parts A, B, C with A present and B missing, the walk finds root S A,
                // sets parentId to A's GUID, fails to find root S A S B, and stops with B S C as
                // the tail to create.
                for (int index = 0; index < parts.Length; index++) {
                    try {
                        if (!canCreate) {
                            break;
                        }
                        // Each prefix is rooted at the field's root value, so level i is looked up
                        // as root/parts[0..i]. This must use the same separator as FindTerm splits
                        // on.
                        string partialPath = string.Concat(field.GetRootTermId(), u.apc(), string.Join(u.apc(), parts, 0, index + 1));
                        Pelvera.DocKIT.AllList.Updating.DocKITListManagement14.TermDetails existing = FindTerm(field, partialPath, lcid);
                        if (existing == null) {
                            // The tail keeps every level from the first missing one down, joined
                            // with the same separator.
                            missingPath = string.Join(u.apc(), parts, index, parts.Length - index);
                            break;
                        }
                        parentId = existing.TermGUID;
                    } catch (System.Exception ex) {
                        canCreate = false;
                        failure = u.apg();
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.apd(), u.api(), new object[] { u.aph(), ex.Message });
                    }
                }
                try {
                    // If every level was found, missingPath is empty and nothing is created;
                    // created stays null, and ie then reports the label as not found.
                    if (canCreate && !string.IsNullOrEmpty(missingPath)) {
                        // new Guid throws FormatException when parentId is not GUID text. That is
                        // caught below and turned into the ApplicationException.
                        created = _x64updater.rjzlR(field.GetOwnerList().GetObjectId(), field.GetInternalName(), new System.Guid(parentId), missingPath);
                    }
                } catch (System.Exception ex) {
                    failure = ex.Message;
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.apd(), u.api(), ex.Message);
                }
            }
            // Any recorded failure wins over a created result and is rethrown as
            // ApplicationException, which ie's general catch turns into its error text.
            if (!string.IsNullOrWhiteSpace(failure)) {
                throw new System.ApplicationException(failure);
            }
            return created;
        }
        /// <summary>
        /// Same walk as CreateMissingTermPath, but using the field's own lookup and create calls. The parent
        /// starts at Guid.Empty, so a fully missing path is created under that empty id.
        /// </summary>
        internal static RemoteSiteModel.RemoteListField.RfL7g.TermRecord ig(RemoteSiteModel.RemoteListField field, string termPath) {
            RemoteSiteModel.RemoteListField.RfL7g.TermRecord created = null;
            string failure = string.Empty;
            if ((object)field != null && field.AllowsFillIn()) {
                string[] parts = termPath.Split(new string[] { u.apc() }, System.StringSplitOptions.RemoveEmptyEntries);
                string missingPath = string.Empty;
                string parentId = System.Guid.Empty.ToString();
                bool canCreate = true;
                bool hasInvalidChars = false;
                try {
                    foreach (string part in parts) {
                        if (part.IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1) {
                            hasInvalidChars = true;
                            canCreate = false;
                            break;
                        }
                    }
                } catch (System.Exception ex) {
                    canCreate = false;
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.apd(), u.ape(), new object[] { u.apf(), ex.Message });
                }
                if (hasInvalidChars) {
                    throw new RemoteSiteModel.QqkTi(termPath);
                }
                for (int index = 0; index < parts.Length; index++) {
                    try {
                        if (!canCreate) {
                            break;
                        }
                        // The prefixes start with a bare separator instead of the root id, so for
                        // A, B the walk looks up S A and then S A S B through GetTermAtPath.
                        string partialPath = string.Concat(u.apc(), string.Join(u.apc(), parts, 0, index + 1));
                        RemoteSiteModel.RemoteListField.RfL7g.TermRecord existing = field.GetTermAtPath(partialPath);
                        if ((object)existing == null) {
                            missingPath = string.Join(u.apc(), parts, index, parts.Length - index);
                            break;
                        }
                        // As each level is found, parentId moves to that level's record id.
                        parentId = existing.RecordId;
                    } catch (System.Exception ex) {
                        canCreate = false;
                        failure = u.apg();
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.apd(), u.ape(), new object[] { u.aph(), ex.Message });
                    }
                }
                try {
                    if (canCreate && !string.IsNullOrEmpty(missingPath)) {
                        // The missing tail is created in one call under the deepest existing
                        // level.
                        created = field.CreateMissingTerms(parentId, missingPath);
                    }
                } catch (System.Exception ex) {
                    failure = ex.Message;
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.apd(), u.ape(), ex.Message);
                }
            }
            if (!string.IsNullOrWhiteSpace(failure)) {
                throw new System.ApplicationException(failure);
            }
            return created;
        }
        /// <summary>
        /// Clears the per-item flags, messages and status fields. fo gets a new empty list, so
        /// fields recorded by ie for an earlier item do not carry over.
        /// </summary>
        private void ih() {
            ef = false;
            dy = false;
            ea = false;
            dz = false;
            eb = false;
            ubryP = false;
            ec = false;
            ed = false;
            er = u.ahc();
            es = u.ahc();
            MetadataValidationMessage = "";
            fd = "";
            fe = null;
            fo = new System.Collections.Generic.List<RemoteSiteModel.RemoteListField>();
            // The approval status defaults to Pending and becomes Draft only when the destination
            // list check returns true.
            ff = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPContentApprovalStatusType.Pending;
            if (_destinationList.__n1c5b1d8e326d96069b1abf1a()) {
                ff = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPContentApprovalStatusType.Draft;
            }
            fg = "";
            approvalStatusError = "";
            hd = u.vr();
        }
        /// <summary>
        /// Stores the source list's template id and base type as strings. Both stay empty when
        /// source is null or a read throws.
        /// </summary>
        private void ii(RemoteSiteModel.SiteList source) {
            listTemplateId = string.Empty;
            listBaseType = string.Empty;
            try {
                if ((object)source != null) {
                    listTemplateId = source.GetListTemplateId().ToString();
                    listBaseType = source.__n44743630dc4ac83e8f128480().ToString();
                }
            } catch (System.Exception ex) {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.alc(), u.apb(), ex.Message);
            }
        }
        /// <summary>
        /// Fills the shared file fields from a document record. Every field is reset first, so a
        /// missing or failing record leaves defaults: dates set to now, size 0 and empty strings.
        /// </summary>
        private void MtVniZ(RemoteSiteModel.DocumentRecord file) {
            y0wycZ = "";
            eh = 0d;
            createdDate = System.DateTime.Now;
            ei = System.DateTime.Now;
            BP2AZ = string.Empty;
            PjDBl = string.Empty;
            ew = string.Empty;
            ex = string.Empty;
            eu = string.Empty;
            try {
                if (file.ObjectExists()) {
                    eh = file.GetObjectSize();
                    createdDate = file.GetTimeCreated();
                    ei = file.GetTimeModified();
                    ew = file.RpBinZ();
                    // The extension is the text after the last dot, so report.final.docx gives
                    // docx. With no dot, LastIndexOf returns -1 and the whole name is used, so
                    // README gives README.
                    y0wycZ = ew.Substring(ew.LastIndexOf('.') + 1, ew.Length - (ew.LastIndexOf('.') + 1));
                    ex = file.__na9ab47c819acd40444456dc7();
                    eu = file.__n4c7869d08b6753c8fb8f4e0c();
                    BP2AZ = __ne731725b715cfff53ae3cbb0.__n50b53c3f47d9ba6326c782b6.umsqI(file.nQbPw());
                    PjDBl = __ne731725b715cfff53ae3cbb0.__n50b53c3f47d9ba6326c782b6.umsqI(file.GetLastModifiedBy());
                }
            } catch (System.Exception error) {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.alc(), u.aoz(), error.Message);
            }
        }
        /// <summary>
        /// Same fields as MtVniZ but read from an export item, whose name comes from BYp5WZ.
        /// </summary>
        private void ZOFov(RemoteSiteModel.ExportItem item) {
            y0wycZ = "";
            eh = 0d;
            createdDate = System.DateTime.Now;
            ei = System.DateTime.Now;
            BP2AZ = string.Empty;
            PjDBl = string.Empty;
            ew = string.Empty;
            ex = string.Empty;
            eu = string.Empty;
            try {
                if (item.ObjectExists()) {
                    // Export items have no size read here, so eh stays 0 even when the item
                    // exists.
                    eh = 0d;
                    createdDate = item.GetTimeCreated();
                    ei = item.GetTimeModified();
                    ew = item.BYp5WZ();
                    y0wycZ = ew.Substring(ew.LastIndexOf('.') + 1, ew.Length - (ew.LastIndexOf('.') + 1));
                    ex = item.__na9ab47c819acd40444456dc7();
                    eu = item.__n4c7869d08b6753c8fb8f4e0c();
                    BP2AZ = __ne731725b715cfff53ae3cbb0.__n50b53c3f47d9ba6326c782b6.umsqI(item.nQbPw());
                    PjDBl = __ne731725b715cfff53ae3cbb0.__n50b53c3f47d9ba6326c782b6.umsqI(item.GetLastModifiedBy());
                }
            } catch (System.Exception error) {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.alc(), u.apa(), error.Message);
            }
        }
        /// <summary>
        /// Fills the item-level fields either from the folder's list item, when useListItem is
        /// true, or from the folder itself. A failing read is logged and the defaults set above are
        /// kept.
        /// </summary>
        private void ij(RemoteSiteModel.LibraryFolder source, bool useListItem) {
            itemCreatedDate = System.DateTime.Now;
            // The modified date defaults to DateTime.MinValue while the created date defaults to
            // now, so an item that was never read can be told apart by en.
            en = System.DateTime.MinValue;
            itemAuthor = string.Empty;
            ep = string.Empty;
            eo = string.Empty;
            Rvpqe = string.Empty;
            eq = string.Empty;
            RemoteSiteModel.ExportItem listItem = null;
            try {
                if (useListItem) {
                    listItem = source.GetListItems();
                    if (listItem.ObjectExists()) {
                        itemCreatedDate = listItem.GetTimeCreated();
                        en = listItem.GetTimeModified();
                        eo = listItem.BYp5WZ();
                        Rvpqe = listItem.__na9ab47c819acd40444456dc7();
                        eq = listItem.__n4c7869d08b6753c8fb8f4e0c();
                        itemAuthor = __ne731725b715cfff53ae3cbb0.__n50b53c3f47d9ba6326c782b6.umsqI(listItem.nQbPw());
                        ep = __ne731725b715cfff53ae3cbb0.__n50b53c3f47d9ba6326c782b6.umsqI(listItem.GetLastModifiedBy());
                    }
                } else if (source.ObjectExists()) {
                    itemCreatedDate = source.GetTimeCreated();
                    en = source.GetTimeModified();
                    eo = source.RpBinZ();
                    Rvpqe = source.__na9ab47c819acd40444456dc7();
                    eq = source.__n4c7869d08b6753c8fb8f4e0c();
                    itemAuthor = __ne731725b715cfff53ae3cbb0.__n50b53c3f47d9ba6326c782b6.umsqI(source.nQbPw());
                    ep = __ne731725b715cfff53ae3cbb0.__n50b53c3f47d9ba6326c782b6.umsqI(source.GetLastModifiedBy());
                }
            } catch (System.Exception error) {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.alc(), u.aoz(), error.Message);
            }
        }
        /// <summary>
        /// key is used only in the log entry; the returned array holds at most one row, or is null.
        /// </summary>
        private System.Data.DataRow[] ik(string key) {
            System.Data.DataRow[] rows = null;
            try {
                if (ImportedMetadataTable != null) {
                    // When ImportedMetadataTable exists but the batch-file-as-lookup setting is
                    // off, the result is null and _fileMetadataTable is not consulted.
                    if (_taskSettings.IsBatchFileUsedAsLookupFile) {
                        rows = new System.Data.DataRow[] { ImportedMetadataTable.Rows[0] };
                    }
                } else if (_taskType == u.º() && _fileMetadataTable != null && _fileMetadataTable.Rows.Count > 0) {
                    rows = new System.Data.DataRow[] { _fileMetadataTable.Rows[0] };
                }
            } catch (System.Exception error) {
                // An empty ImportedMetadataTable makes Rows[0] throw IndexOutOfRangeException;
                // that is logged here and null is returned.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.ud(), new object[] { error.Message, key });
            }
            return rows;
        }
    }
}
