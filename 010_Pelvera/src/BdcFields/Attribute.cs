/*
 * Builds a field description from an XML rule element and its column element, then serves it to
 * the import code through read-only properties. The constructor reads the kind attribute and,
 * depending on which group of kinds it matches, fills fill-in values, lookup name and overwrite
 * settings, managed-metadata service settings with a character replacement map, or entity label,
 * key and resolved id. Other properties read XML attributes on each call, while Id is computed
 * once and cached. ResolveValue queries the context's column mapper and caches results per input
 * value, and ResolveFromService calls a SOAP resolver, falling back to LookupSourceValue. Most
 * failures are logged and swallowed, so callers see empty or default values instead of exceptions.
 */
using System;
using System.Xml;
using System.Collections;
using System.Collections.Specialized;
using System.Collections.Generic;
using System.Web;

using Logging;
using ResourceStrings = Resources.ResourceStrings;

using BDCFieldsResolver = Pelvera.Dockit.Importing.BdcResolveManagement.BDCFieldsResolver;
using ResolveStatus = Pelvera.Dockit.Importing.BdcResolveManagement.ResolveStatus;
using ResolveResult = Pelvera.Dockit.Importing.BdcResolveManagement.ResolveResult;
#region "Attribute Processing"

namespace BdcFields {
    /// <summary>
    /// This class represents the  metadata and the value  of an SharePoint Attribute
    /// </summary>
    public partial class BdcField {

        /// <summary>
        /// Source for every GetAttributeValue read. It must be set before Kind is read in the
        /// constructor, because GetAttributeValue dereferences it.
        /// </summary>
        private XmlElement attributeElement;

        /// <summary>
        /// Created only for the two fill-in kinds, so AppendValues returns null for every other
        /// kind.
        /// </summary>
        private StringCollection values;
        /// <summary>
        /// Set only in the fill-in branch. The library-wide append setting takes priority over the
        /// element's own attribute.
        /// </summary>
        private bool appendsNewValues;
        /// <summary>
        /// Parsed only when the kind is the one that gets normalized at construction. It stays
        /// false when that attribute is absent or is not valid boolean text.
        /// </summary>
        private bool isOverwrite;
        /// <summary>
        /// Set only in the entity branch. A parsed element value is overridden by the library-wide
        /// append setting when that setting is one of the two fixed modes.
        /// </summary>
        private bool allowsAppend;
        /// <summary>
        /// Maps source text to replacement text for managed-metadata fields. It stays null unless
        /// both replacement attributes are present. The constructor may leave it empty when the
        /// helper methods reject the input.
        /// </summary>
        private Dictionary<string, string> filterMap;
        /// <summary>
        /// Library context passed in at construction. Resolution calls need its Site, ListId and
        /// SiteColumnMapper.
        /// </summary>
        private LibraryInfo fieldContext;
        /// <summary>
        /// Created lazily by ResolveValue and keyed by the untrimmed input value, so inputs that
        /// differ only in whitespace get separate entries.
        /// </summary>
        private Dictionary<string, ResolveCacheEntry> resolveCache;

        /// <summary>
        /// The whole body runs inside one try block. An exception part way through is logged, and
        /// the object keeps whatever fields were set before the failure, including the default
        /// value and parentName steps that come last.
        /// </summary>
        internal BdcField(LibraryInfo context, XmlElement element, XmlElement columnElement) {

            try {

                fieldContext = context;

                //Reading the value of the Extended Column Element from Rules
                attributeElement = element;

                // Every branch below compares Kind against fixed resource strings. A kind that
                // matches no group only gets the default-value and read-only handling at the end.
                kind = GetAttributeValue(ResourceStrings.aza());

                // If TextFillInLookuptype or a MultipleFillInLookuptype then read the values store in the values collection
                if ((Kind == ResourceStrings.ass()) || (Kind == ResourceStrings.ast())) {

                    values = new StringCollection();
                    appendsNewValues = false;

                    // The element's own append attribute is consulted only when the library
                    // setting is neither of the two fixed modes.
                    if (context.FillInAppendType == LibraryInfo.FillInFieldAppendType.JustAddNewValues) {
                        appendsNewValues = false;
                    } else if (context.FillInAppendType == LibraryInfo.FillInFieldAppendType.AlwaysAddNewValues) {
                        appendsNewValues = true;
                    } else if (element.HasAttribute(ResourceStrings.boi())) {
                        // Non-boolean text makes TryParse fail, and the value falls back to false.
                        if (!bool.TryParse(element.Attributes[ResourceStrings.boi()].Value, out appendsNewValues)) {
                            appendsNewValues = false;
                        } 
                    }

                    // Reads every child of the named values element. If that element is missing,
                    // the indexer yields null and the foreach throws into the outer catch, which
                    // also skips the default-value and read-only steps.
                    foreach (XmlElement columnValueElement in attributeElement[ResourceStrings.boj()]) {
                        try {
                            // Values are trimmed before storage, and TryMatchValue later compares
                            // against trimmed text. A failure on one child is logged and only that
                            // child is skipped.
                            values.Add(columnValueElement.InnerText.Trim());
                        } catch (Exception ex) {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bok(), ResourceStrings.bol(), ex.Message);
                        }
                    }
                } else if (Kind == ResourceStrings.asu() || Kind == ResourceStrings.asv() || Kind == ResourceStrings.bom()) {
                    // This separate try block means a failure while reading names does not skip
                    // the default-value and read-only handling after the if chain.
                    try {
                        fieldName = string.Empty;
                        fieldTypeName = string.Empty;

                        if (attributeElement.HasAttribute(ResourceStrings.bon())) {
                            fieldName = attributeElement.Attributes[ResourceStrings.bon()].Value;
                        }
                        // A special field name, matched case-insensitively, is replaced by the
                        // context's ListId.
                        if (String.Equals(fieldName, ResourceStrings.boo(), StringComparison.InvariantCultureIgnoreCase)) {
                            fieldName = context.ListId;
                        }
                        if (attributeElement.HasAttribute(ResourceStrings.bop())) {
                            fieldTypeName = attributeElement.Attributes[ResourceStrings.bop()].Value;
                        }

                        // This kind is normalized into one of the other two kinds in this group.
                        // It becomes the first kind by default and the second only when the
                        // overwrite attribute parses as true, so Kind never keeps this value after
                        // construction.
                        if (Kind == ResourceStrings.bom()) {
                            Kind = ResourceStrings.asu();
                            
                            if(attributeElement.HasAttribute(ResourceStrings.boq())){
                                if (!bool.TryParse(attributeElement.Attributes[ResourceStrings.boq()].Value, out isOverwrite))
                                    isOverwrite = false;
                                if (isOverwrite == true)
                                    Kind = ResourceStrings.asv();
                            }
                        }
                    } catch (Exception ex) {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bok(), ResourceStrings.bor(), ex.Message);
                    }
                    // If ManagedMetaData
                } else if (Kind == ResourceStrings.atd()) {
                    // Stays null when the context or its site is missing. That skips the
                    // replacement-map build at the check below, even when both replacement
                    // attributes are present.
                    SourceDefinition sourceDefinition = null;
                    try {
                        if (context != null && context.Site != null) {
                            sourceDefinition = context.Site.SiteInfo;
                        }

                        // Each optional attribute keeps its string.Empty default when absent.
                        // BdcName, BdcEntity and BdcParameter expose these values.
                        if (element.HasAttribute(ResourceStrings.bos())) {
                            mservicesurl = element.Attributes[ResourceStrings.bos()].Value;
                        }
                        if (element.HasAttribute(ResourceStrings.bot())) {
                            entityname = element.Attributes[ResourceStrings.bot()].Value;
                        }

                        if (element.HasAttribute(ResourceStrings.bou())) {
                            characterstoremove = element.Attributes[ResourceStrings.bou()].Value;
                        }                                  

                        // Both replacement attributes must be present. filterMap is then reset to
                        // an empty dictionary before either helper can fill it, so FilterMap is
                        // non-null but may be empty.
                        if (element.HasAttribute(ResourceStrings.bov()) && element.HasAttribute(ResourceStrings.bow())) {

                            string mmsMoveCharnsSrc = element.Attributes[ResourceStrings.bov()].Value;
                            string mmsMoveCharntChange = element.Attributes[ResourceStrings.bow()].Value;
                            filterMap = new Dictionary<string, string>();
                            if (!string.IsNullOrEmpty(mmsMoveCharnsSrc) && !string.IsNullOrEmpty(mmsMoveCharntChange) && sourceDefinition != null) {

                                // Sites with major version 12 use plain colon-separated lists.
                                // Every other version uses the length-prefixed encoding decoded by
                                // ParseEncodedValues.
                                if (sourceDefinition.VersionMajor == 12) {
                                    MoveCharactorGeter(mmsMoveCharnsSrc, mmsMoveCharntChange);
                                } else {
                                    CharactorMoveGeter(mmsMoveCharnsSrc, mmsMoveCharntChange);
                                }
                            }
                        }
                    } catch (Exception ex) {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bok(), ResourceStrings.box(), ResourceStrings.atd(), ex.Message);
                    }
                }
                    // If BDCFields
                else if (Kind == ResourceStrings.ate() || Kind == ResourceStrings.atf()) {
                    // The entity branch resets these fields so that a missing name/value pair
                    // yields empty strings rather than stale data.
                    entityinstance = string.Empty;
                    resolvedValue = string.Empty;
                    fieldName = string.Empty;

                    if (attributeElement.HasAttribute(ResourceStrings.bon())) {
                        fieldName = attributeElement.Attributes[ResourceStrings.bon()].Value;
                    }

                    allowsAppend = false;
                    // Each matching element must have a name child and a value child, otherwise
                    // the access below throws into the outer catch. When a name repeats, the last
                    // occurrence wins.
                    foreach (XmlElement bdcField in element.GetElementsByTagName(ResourceStrings.boy())) {
                        XmlElement nameElement = bdcField[ResourceStrings.avu()];
                        XmlElement valueElement = bdcField[ResourceStrings.boz()];
                        if (nameElement.InnerText == ResourceStrings.bpa()) {
                            labelText = valueElement.InnerText.Trim();
                        }
                        if (nameElement.InnerText == ResourceStrings.bpb()) {
                            keyField = valueElement.InnerText.Trim();
                        }
                        if (nameElement.InnerText == ResourceStrings.bpc()) {
                            entityinstance = valueElement.InnerText.Trim();
                        }
                        if (nameElement.InnerText == ResourceStrings.bpd()) {
                            if (!bool.TryParse(valueElement.InnerText, out allowsAppend))
                                allowsAppend = false;
                        }
                    }
                    // Applied after the loop so that the library-wide mode overrides any
                    // per-element value just parsed.
                    if (context.FillInAppendType == LibraryInfo.FillInFieldAppendType.JustAddNewValues) {
                        allowsAppend = false;
                    } else if (context.FillInAppendType == LibraryInfo.FillInFieldAppendType.AlwaysAddNewValues) {
                        allowsAppend = true;
                    }

                    // The id is looked up only when an entity instance was given. The lookup uses
                    // the separate column element, not the rule element.
                    if (!string.IsNullOrEmpty(entityinstance)) {
                        resolvedValue = GetIdFromEROverride(entityinstance, columnElement);
                    }
                }

                // If there is a Source Field Definition then set it
                if (element.HasAttribute(ResourceStrings.bpe()))
                    defaultValue = element.Attributes[ResourceStrings.bpe()].Value;

                // If there is a ReadOnlyDefinition with then set it
                XmlElement readOnlyElement = element[ResourceStrings.bpf()];
                // parentName stays empty when the child element is absent.
                if (readOnlyElement != null && readOnlyElement.Name == ResourceStrings.bpf()) {
                    parentName = readOnlyElement.InnerText;
                }

            } catch (Exception  ex) {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bok(), ex.Message);
            }
        }

        private System.Guid id = System.Guid.Empty;
        private string fieldName = String.Empty;
        private string fieldTypeName = String.Empty;
        private string parentName = string.Empty;
        private string sourceId = string.Empty;
        private string labelText = string.Empty;
        private string keyField = string.Empty;
        private string entityinstance = string.Empty;
        private string resolvedValue = string.Empty;

        private string kind = string.Empty;
        private string mservicesurl = string.Empty;
        private string entityname = string.Empty;
        private string defaultValue = String.Empty;
        private string characterstoremove = string.Empty;

        #region Private Function

        /// <summary>
        /// Scans the children of the first element with the given tag inside the column element and
        /// keeps the name of the last child whose type and id both match. It returns empty when
        /// nothing matches. If no such element exists, the indexer yields null and the foreach
        /// throws to the caller.
        /// </summary>
        private string GetIdFromEROverride(string LookupValue, XmlElement ParentElement) {
            string _lookupId = string.Empty;
            // Every child must carry the type and id attributes, because a missing one makes the
            // Value access throw.
            foreach (XmlElement bdcfieldvalue in ParentElement.GetElementsByTagName(ResourceStrings.avv())[0]) {
                string fieldType = bdcfieldvalue.Attributes[ResourceStrings.aza()].Value;
                string fieldId = bdcfieldvalue.Attributes[ResourceStrings.ђ()].Value;
                if (fieldType == ResourceStrings.asz() && fieldId == LookupValue) {
                    _lookupId = bdcfieldvalue.Attributes[ResourceStrings.avu()].Value;
                }
            }
            return _lookupId;
        }

        /// <summary>
        /// Decodes both length-prefixed strings with ParseEncodedValues and pairs the results by
        /// position, URL-encoding each source item to form the key. Because of that encoding,
        /// lookups against FilterMap must also use URL-encoded text on this path.
        /// </summary>
        private void CharactorMoveGeter(string studentstring, string studentreplacestring) {
            // These one-slot arrays hold a null entry until replaced. If an input were empty, a
            // count match would still add nothing, because null pairs are skipped.
            Array ma1rray = Array.CreateInstance(typeof(string), 1);
            Array ma2rray = Array.CreateInstance(typeof(string), 1);

            try {
                if (!string.IsNullOrEmpty(studentstring)) {
                    ma1rray = ParseEncodedValues(studentstring).ToArray(typeof(string));
                }
                if (!string.IsNullOrEmpty(studentreplacestring)) {
                    ma2rray = ParseEncodedValues(studentreplacestring).ToArray(typeof(string));
                }
                // Item counts must match. Otherwise filterMap is left as the constructor set it.
                if (ma1rray != null && ma2rray != null && ma1rray.Length > 0 && ma1rray.Length == ma2rray.Length) {
                    filterMap = new Dictionary<string, string>();
                    for (int i = 0; i <= ma1rray.Length - 1; i++) {
                        if (ma1rray.GetValue(i) != null && ma2rray.GetValue(i) != null) {
                            string encodeString = HttpUtility.UrlEncode(ma1rray.GetValue(i).ToString());
                            // A duplicate encoded key makes Add throw. The catch logs it, and the
                            // entries added before the duplicate remain.
                            filterMap.Add(encodeString, ma2rray.GetValue(i).ToString());
                        }
                    }
                }
            } catch (Exception ex) {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.boh(), ex.Message);
            }
        }

        /// <summary>
        /// Splits both lists on ':' and pairs them by position. For example, "a:b" with "x:y" gives
        /// a→x and b→y. Empty pieces are dropped, so "a::b" counts as two items. Unlike the other
        /// path, keys are not URL-encoded.
        /// </summary>
        private void MoveCharactorGeter(string studentpostiton, string studenteplaceCharlist) {
            string[] mozArray = null;
            string[] mtArray = null;

            try {
                if (!string.IsNullOrEmpty(studentpostiton)) {
                    mtArray = studentpostiton.Split(new char[] { ':' }, StringSplitOptions.RemoveEmptyEntries);
                }
                if (!string.IsNullOrEmpty(studenteplaceCharlist)) {
                    mozArray = studenteplaceCharlist.Split(new char[] { ':' }, StringSplitOptions.RemoveEmptyEntries);
                }
                // A count mismatch or an empty list leaves filterMap unchanged. A duplicate key
                // throws into the catch and leaves a partial map.
                if (mtArray != null && mozArray != null && mtArray.LongLength > 0 && mtArray.LongLength == mozArray.LongLength) {
                    filterMap = new Dictionary<string, string>();
                    for (int i = 0; i <= mtArray.LongLength - 1; i++) {
                        filterMap.Add(mtArray.GetValue(i).ToString(), mozArray.GetValue(i).ToString());
                    }
                }
            } catch (Exception ex) {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bog(), ex.Message);
            }
        }
        /// <summary>
        /// Decodes a URL-encoded string laid out as space-separated lengths, one skipped character,
        /// the data, then a marker followed by the data's start offset. Each length a takes a-1
        /// characters and then advances a, so one separator per item is dropped. For example, with
        /// a one-character marker, "4 3" + one character + "abc de" + marker + "4" gives ["abc",
        /// "de"]. A parse failure is logged, and the items read so far are returned.
        /// </summary>
        private ArrayList ParseEncodedValues(string studentstring) {
            ArrayList secArray = new ArrayList();
            try {
                string trimString = studentstring.Trim();
                string firststr = HttpUtility.UrlDecode(trimString);
                int abc = 0;
                int abcd = 0;
                int abcdf = 0;

                if (firststr.Contains(ResourceStrings.Ө())) {
                    // abc is the index just after the last marker. Without a marker it stays 0,
                    // and the whole string is parsed as the offset.
                    abc = firststr.LastIndexOf(ResourceStrings.Ө()) + 1;
                }
                abcd = firststr.Length;
                if (abcd >= abc)
                    abcdf = Int32.Parse(firststr.Substring(abc, abcd - abc));
                string firststring = string.Empty;
                if (abcdf >= 1)
                    firststring = firststr.Substring(0, abcdf - 1).Trim();
                string[] string_array = firststring.Split(' ');
                int place = 0;
                if (abc >= 1 && abc - 1 >= abcdf) {
                    // place is the data length: the characters from the offset up to the one just
                    // before the text after the marker.
                    place = abc - 1 - abcdf;
                }
                string secString = firststr.Substring(abcdf, place).Trim();
                int strPos = 0;
                int a = 0;
                for (int i = 0; i < string_array.Length; i++) {
                    // A non-numeric entry, including the empty string produced by double spaces,
                    // throws here and ends parsing.
                    a = Int32.Parse(string_array[i]);
                    if (a >= 1)
                        secArray.Add(secString.Substring(strPos, a - 1).Trim());
                    strPos = strPos + a;
                }
            } catch (Exception ex) {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bof(), ex.Message);
            } 
            return secArray;
        }
        #endregion

        #region Public Variables
        /// <summary>
        /// Returns the collection of values of the Data.
        /// </summary>
        public StringCollection AppendValues {
            // Null unless the kind was a fill-in kind, in which case it holds the trimmed child
            // values.
            get {
                return values;
            }
        }

        /// <summary>
        /// Returns the name of the SharePoint Attribute.
        /// </summary>
        public string Title {
            get {
                // Read from the XML on every call. It returns an empty string when the attribute
                // is absent.
                return GetAttributeValue(ResourceStrings.bmj());
            }
        }

        /// <summary>
        /// Returns the Internal Name of the SharePoint Attribute.
        /// </summary>
        public string Name {
            get {
                return GetAttributeValue(ResourceStrings.avu());
            }
        }

        /// <summary>
        /// Returns the type of the SharePoint Attributge.
        /// </summary>
        public string Kind {
            get {
                return kind;
            }
            // Publicly settable, so callers can change the kind after construction, but the
            // constructor's branching has already run by then.
            set {
                kind = value;
            }
        }

        /// <summary>
        /// Returns the description of the SharePoint Attribute.
        /// </summary>
        public string Description    {
            get {
                return GetAttributeValue(ResourceStrings.boe());
            }
        }

        /// <summary>
        /// Returns if the Attribute Column is SystemField.
        /// </summary>
        public bool IsHidden {
            // An absent attribute means false. Any other text goes to bool.Parse, which throws
            // FormatException for non-boolean text, and this getter does not catch it.
            get {
                string attributeValue;
                attributeValue = GetAttributeValue(ResourceStrings.bod());
                if (attributeValue == "") {
                    return false;
                } else {
                    return bool.Parse(attributeValue);
                }
            }
        }
        /// <summary>
        /// Returns if the Attribute Column is enabled
        /// </summary>
        public bool IsEnabled {
            // Same rule as IsHidden: an absent attribute gives false, and non-boolean text throws.
            get {
                string attributeValue = string.Empty;
                attributeValue = GetAttributeValue(ResourceStrings.bmy());
                if (attributeValue == string.Empty) {
                    return false;
                } else {
                    return bool.Parse(attributeValue);
                }
            }
        }

        /// <summary>
        /// Returns Attribute ID
        /// </summary>
        public Guid Id {
            // Computed on first access and then cached. A missing id attribute yields a fresh
            // random Guid, which then stays fixed for this object. Unparsable text is logged and
            // also replaced by a random Guid.
            get {
                try {
                    if (id.Equals(Guid.Empty)) {
                        string idValue = GetAttributeValue(ResourceStrings.ђ());
                        if (string.IsNullOrEmpty(idValue)) {
                            id = Guid.NewGuid();
                        } else {
                            id = new Guid(idValue);
                        }
                    } else {
                        return id;
                    }
                } catch (Exception ex) {
                    id = Guid.NewGuid();
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.ђ(), ex.Message);
                } 
                return id;
            }
        }
        /// <summary>
        /// Returns the XMLElement of the Attribute from Rule
        /// </summary>
        public XmlElement Element {
            get {
                return attributeElement;
            }
        }

        /// <summary>
        /// Returns the BDC InstanceID
        /// </summary>
        public string FieldName {
            // Empty for kinds outside the lookup and entity groups. For lookups it may hold the
            // context ListId instead of the attribute text.
            get {
                return fieldName;
            }
        }

        /// <summary>
        /// Returns the MMS TermSet ID
        /// </summary>
        public string FieldTypeName {
            get {
                return fieldTypeName;
            }
        }

        /// <summary>
        /// Returns whether new values are appended
        /// </summary>
        public bool AppendsNewValues {
            get {
                return appendsNewValues;
            }
        }

        /// <summary>
        /// Returns whether the lookup allows multiple values
        /// </summary>
        public bool IsOverwrite {
            get {
                return isOverwrite;
            }
        }

        /// <summary>
        /// Returns the boolean to True if AppendOption is AlwaysAddNewValue
        /// </summary>
        public bool AllowsAppend {
            get {
                return allowsAppend;
            }
        }

        /// <summary>
        /// Returns the ReadOnly Definition
        /// </summary>
        public string ParentName {
            get {
                return parentName;
            }
        }

        /// <summary>
        /// Returns if the Attribute Column is VisibleInWeb
        /// </summary>
        public bool IsVisible {
            // The first attribute, when present, must parse as a boolean. When it is absent, the
            // second attribute is compared case-insensitively to a fixed value. The field is
            // visible only if neither that result nor IsHidden is true, so a first attribute of
            // "true" always hides it.
            get {
                string attributeValue;
                bool isHidden = false;

                attributeValue = GetAttributeValue(ResourceStrings.boa());

                if (attributeValue == "") {
                    attributeValue = GetAttributeValue(ResourceStrings.bob());

                    isHidden = string.Equals(attributeValue, ResourceStrings.boc(), StringComparison.InvariantCultureIgnoreCase);
                } else {
                    isHidden = bool.Parse(attributeValue);
                }
                return !IsHidden && !isHidden;
            }
        }

        /// <summary>
        /// Returns ManagedMedataProxyUrl
        /// </summary>
        public string BdcName {
            get {
                return mservicesurl;
            }
        }
        /// <summary>
        /// Returns ManagedMedataEntity
        /// </summary>
        public string BdcEntity {
            get {
                return entityname;
            }

        }
        /// <summary>
        /// Returns SourceFieldDefinition
        /// </summary>
        public string DefaultValue {
            get {
                return defaultValue;
            }
        }

        /// <summary>
        /// Returns if the Attribute Column HasSourceFieldDefinition
        /// </summary>
        public bool HasDefaultValue {
            get {
                // A default value is ignored for the managed-metadata kind, even when the
                // attribute is set.
                return ((Kind != ResourceStrings.atd()) && (!string.IsNullOrEmpty(defaultValue)));
            }
        }

        /// <summary>
        /// Returns ReplaceCharactersDefinition
        /// </summary>
        public string BdcParameter {
            get {
                return characterstoremove;
            }

        }

        /// <summary>
        /// Returns the context of the Attribute
        /// </summary>
        public LibraryInfo Context {
            get {
                return fieldContext;
            }
        }
        /// <summary>
        /// Returns the character replacement map
        /// </summary>
        public Dictionary<string, string> FilterMap {
            // This is the live dictionary, not a copy, so callers that modify it change this
            // field's map.
            get {
                return filterMap;
            }
        }
        /// <summary>
        /// Returns the key field
        /// </summary>
        public string KeyField {
            get {
                return keyField;
            }
        }
        /// <summary>
        /// Returns the source ID
        /// </summary>
        public string SourceId {
            get {
                return sourceId;
            }
        }

        /// <summary>
        /// Returns the label text
        /// </summary>
        public string LabelText {
            get {
                return labelText;
            }
        }

        /// <summary>
        /// Returns the entity instance to resolve
        /// </summary>
        public string ResolveKey {
            get {
                return entityinstance;
            }
        }
        /// <summary>
        /// Returns the resolved ID of the entity instance
        /// </summary>
        public string ResolvedValue {
            get {
                return resolvedValue;
            }
        }

        /// <summary>
        /// Returns the resolver session
        /// </summary>
        public ResolverSession ResolverState {
            // The backing field is assigned only through SetResolverState, so this returns
            // whatever session was last set there.
            get {
                return resolverSession;
            }
        }

        #endregion

        #region Private Function

        // Gets the Attribute XML value
        private string GetAttributeValue(string Attribute) {
            // Returns an empty string, never null, when the attribute is missing, so callers
            // cannot tell an absent attribute from an empty one.
            if (!attributeElement.HasAttribute(Attribute)) {
                return "";
            }
            return attributeElement.Attributes[Attribute].Value;
        }

        // Returns the formatted lookup name
        internal static string FormatLookupName(string OldValue) {
            // Trims the value and wraps it in fixed prefix and suffix text with the value quoted,
            // unless it already starts (case-insensitively) with a given marker. Null or empty
            // input returns empty. A formatting failure is logged and the trimmed value is
            // returned.
            string RetValue = string.Empty;
            if (!string.IsNullOrEmpty(OldValue)) {
                RetValue = OldValue.Trim();
                try {
                    if (!(RetValue.StartsWith(ResourceStrings.bnw(), StringComparison.InvariantCultureIgnoreCase))) {
                        RetValue = ResourceStrings.bnx() + ListValueSplitter.CsvFormatter.Quotes(OldValue.Trim()) + ResourceStrings.bny();
                    }
                } catch (Exception ex) {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bnz(), OldValue, ex.Message);
                }
            }
            return RetValue;
        }

        // Returns the field formula for the value
        internal static string BuildFieldFormula(string value) {
            // Wraps the value unless it already both starts and ends with the fixed formula
            // markers. Failing either check triggers wrapping.
            string RetValue = string.Empty;
            if (!string.IsNullOrEmpty(value)) {
                RetValue = value.Trim();
                try {
                    if (!(RetValue.StartsWith(ResourceStrings.dgd(), StringComparison.InvariantCultureIgnoreCase)) || !(RetValue.EndsWith(ResourceStrings.bns(), StringComparison.InvariantCultureIgnoreCase))) {

                        string lastSegment = value.Trim();

                        // lastSegment is the text after the final separator. If the value ends
                        // with the separator, or contains none, the whole trimmed value is used.
                        if (!lastSegment.EndsWith(ResourceStrings.Ρ()) && lastSegment.LastIndexOf(ResourceStrings.Ρ()) > -1) {
                            lastSegment = lastSegment.Substring(lastSegment.LastIndexOf(ResourceStrings.Ρ()) + 1);
                        }
                        RetValue = ResourceStrings.bnt() + ListValueSplitter.CsvFormatter.Quotes(value.Trim()) + ResourceStrings.bnu() + lastSegment + ResourceStrings.bns();
                    }
                } catch (Exception ex) {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bnv(), value, ex.Message);
                }
            }
            return RetValue;
        }

        // Returns whether the value part of the SPExtendedColumn element adds to the Values 
        internal static bool TryMatchValue(StringCollection Values, string value, out string ColumnValue) {
            // Null input throws at Trim. Empty or whitespace input counts as a match with an empty
            // ColumnValue. Otherwise, comparison is invariant and case-insensitive on trimmed
            // text. For example, Values {" Red "} and value "red" return true with ColumnValue
            // "Red". With no match, ColumnValue is the trimmed input.
            bool RetValue = false;
            value = value.Trim();

            ColumnValue = value;

            if (String.IsNullOrEmpty(value)) {
                RetValue = true;
            } else {
                foreach (string columnValue in Values) {
                    if (String.Compare(columnValue.Trim(), value, true, System.Globalization.CultureInfo.InvariantCulture) == 0) {
                        RetValue = true;
                        ColumnValue = columnValue.Trim();
                        break;
                    }
                }
            }
            return RetValue;
        }

        // Parses the value which is populated from Column and Return whether the value is valid.
        internal static bool TrySplitQualifiedName(string value, out string InstanceId, out string valueName) {
            // Accepts two forms. A prefixed form skips seven characters at the start and seven
            // after the last separator occurrence. A plain form splits at the first ':', so
            // "12:Alpha" gives InstanceId "12" and valueName "Alpha". Text with no colon returns
            // false with both outputs empty.
            bool RetValue = false;
            InstanceId = string.Empty;
            valueName = string.Empty;
            int separatorIndex;
            if (value.StartsWith(ResourceStrings.bnn(), StringComparison.InvariantCultureIgnoreCase) && (value.LastIndexOf(ResourceStrings.bno(), StringComparison.InvariantCultureIgnoreCase) >= 0)) {
                try {
                    separatorIndex = value.LastIndexOf(ResourceStrings.bno(), StringComparison.InvariantCultureIgnoreCase);

                    valueName = value.Substring(separatorIndex + 7);
                    // If the separator starts before index 7, Substring throws. The catch returns
                    // false, though valueName may already be set.
                    InstanceId = value.Substring(7, separatorIndex - 7);
                    RetValue = true;
                } catch (Exception ex) {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bnp(), ResourceStrings.bnq(), ex.Message);
                }
            } else {
                try {
                    separatorIndex = value.IndexOf(':');
                    if (separatorIndex > -1) {
                        InstanceId = value.Substring(0, separatorIndex);
                        valueName = value.Substring(separatorIndex + 1);
                        RetValue = true;
                    }
                } catch (Exception ex) {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bnp(), ResourceStrings.bnr(), ex.Message);
                }
            }
            return RetValue;
        }
        // Get the Managed MetaData Target Value to be assigned based on the mapping managed Metadata field and the display name
        internal string ResolveValue(string value, out string CTermGUID, out ColumnMapper.FieldResolution MMSQuery) {
            // Returns an empty string on success and a message string on any failure, so callers
            // must inspect the text. On success, CTermGUID holds the encoded key and MMSQuery the
            // query result. Null or whitespace input returns empty outputs without querying.
            string RetValue = string.Empty;
            string InstanceId;
            string valueName;
            ResolveCacheEntry cacheEntry = null;

            CTermGUID = string.Empty;
            MMSQuery = null;

            try {
                if (value != null && value.Trim() != string.Empty) {
                    if (Context.SiteColumnMapper != null && Context.SiteColumnMapper.dbn) {

                        if (TrySplitQualifiedName(value, out InstanceId, out valueName)) {
                            // On a cache hit, both out values come from the cache, and the return
                            // stays empty regardless of what the first query returned.
                            if (resolveCache != null && (resolveCache.ContainsKey(value))) {
                                cacheEntry = resolveCache[value];
                                CTermGUID = cacheEntry.DisplayValue;
                                MMSQuery = cacheEntry.Resolution;
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bne(), ResourceStrings.bnf(), value);
                            } else {
                                // Make a Call to Query the List
                                MMSQuery = Context.SiteColumnMapper.GetPropertyID(Context.Site.SiteUrl, Context.ListId, Name, InstanceId, valueName, out RetValue);

                                // All three key properties must be non-null. Otherwise nothing is
                                // cached, and the mapper's text is embedded in an error message.
                                if (MMSQuery != null && MMSQuery.PropertyFieldName != null && MMSQuery.PropertyFieldKey != null && MMSQuery.EncodedPropertyFieldKey != null ) {

                                     CTermGUID=MMSQuery.EncodedPropertyFieldKey;

                                    if (resolveCache == null) {
                                        resolveCache = new Dictionary<string, ResolveCacheEntry>();
                                    }
                                    if (resolveCache != null && !(resolveCache.ContainsKey(value))) {
                                         resolveCache.Add(value, new ResolveCacheEntry(CTermGUID, MMSQuery));
                                    }
                                } else {
                                    RetValue = ResourceStrings.bng() + Title + ResourceStrings.bnh() + RetValue + ResourceStrings.bni();
                                }
                            }
                        } else {
                            // Reached when the value fits neither accepted form of
                            // TrySplitQualifiedName.
                            RetValue = ResourceStrings.bnj() + Title + ResourceStrings.bnk();
                        }
                    } else {
                        // Reached when the context has no column mapper or the mapper's flag is
                        // false.
                        RetValue = ResourceStrings.bnl() + Title + ResourceStrings.bnk();
                    }
                }
            } catch (Exception ex) {
                CTermGUID = string.Empty;
                // An exception's message becomes the return value, which callers read as a
                // failure.
                RetValue = ex.Message;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bne(), ResourceStrings.bnm(), ex.Message);
            }
            return RetValue;
        }

        /// <summary>
        /// Returns empty when the mapper is absent, its flag is false, or the call throws.
        /// </summary>
        internal string LookupSourceValue(string value) {
            string RetString = string.Empty;
            try {
                if (fieldContext.SiteColumnMapper != null && fieldContext.SiteColumnMapper.dbn) {
                    RetString = fieldContext.SiteColumnMapper.GetEncodedPropertyID(value);
                }
            } catch (Exception ex) {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bgc(), ResourceStrings.bnd(), ex.Message);
            }
            return RetString;
        }

        /// <summary>
        /// Creates a fresh SOAP resolver per call, pointed at the site URL plus a fixed path.
        /// Credentials and site authentication are applied before Resolve. A unique or multiple
        /// match returns the identifier. Any other status falls back to LookupSourceValue, which is
        /// given Attrid rather than Value.
        /// </summary>
        internal string ResolveFromService(string Value, string Attrid) {

            BDCFieldsResolver resolver = null;
            ResolveResult result = null;
            string resolvedId = string.Empty;
            try {
                resolver = new BDCFieldsResolver();
                resolver.Url = Context.Site.SiteUrl + ResourceStrings.bna();
                resolver.Credentials = Context.Site.Credentials;
                Context.Site.Authenticator.ApplyAuthToSoapClient(resolver);
                result = resolver.Resolve(BdcName, BdcEntity, Attrid, Value);
                if (result.Status == ResolveStatus.UniqueMatch || result.Status == ResolveStatus.MultipleMatch) {
                    resolvedId = result.Identifier.Value;
                } else {
                    resolvedId = LookupSourceValue(Attrid);
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bex(), ResourceStrings.bnc(), Attrid, resolvedId);
                }
            } catch (Exception ex) {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.bnb(), ResourceStrings.bex(), ex.Message);
            } finally {
                if (resolver != null) {
                    resolver.Dispose();
                    resolver = null;
                }
            }
            return resolvedId;
        }

        /// <summary>
        /// The only way to set the session that ResolverState returns.
        /// </summary>
        internal void SetResolverState(ResolverSession session) {
            resolverSession = session;
        }
        #endregion
        #region Internal Class

        //This class is used to hold the resolved value and the query result of a looked-up value.
        internal class ResolveCacheEntry {
            /// <summary>
            /// Holds the encoded key that ResolveValue returns through CTermGUID on a cache hit.
            /// </summary>
            public string DisplayValue;
            public ColumnMapper.FieldResolution Resolution;
            internal ResolveCacheEntry(string displayValue, ColumnMapper.FieldResolution resolution) {
                DisplayValue = displayValue;
                Resolution = resolution;
            }
        }

        #endregion
    }

    /// <summary>
    /// This class represents the definition and metadata of a column in a SharePoint library or content type
    /// </summary>
    public class FieldOption {
        public string Name;
        public string Label;
        public List<string> Values;
        /// <summary>
        /// Trims name and label, so null for either throws. Each option's enabled attribute
        /// defaults to a fixed resource value when absent, and bool.Parse throws on non-boolean
        /// text. Only enabled options' name attributes are collected.
        /// </summary>
        public FieldOption(string name, string label, XmlElement optionsElement) {

            Name = name.Trim();
            Label = label.Trim();
            Values = new List<string>();

            if (optionsElement != null) {
                foreach (XmlElement optionElement in optionsElement) {
                    bool isEnabled;
                    isEnabled = bool.Parse(optionElement.HasAttribute(ResourceStrings.bmy()) ? optionElement.Attributes[ResourceStrings.bmy()].Value : ResourceStrings.bmz());
                    if (isEnabled) {
                        Values.Add(optionElement.Attributes[ResourceStrings.avu()].Value);
                    }
                }
            }
        }

    }
}
#endregion
