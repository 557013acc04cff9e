using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Web;
using System.Xml;
using System.Xml.Linq;
using System.Xml.XPath;

using Microsoft.BusinessData.MetadataModel;
using Microsoft.BusinessData.MetadataModel.Collections;
using Microsoft.BusinessData.Runtime;
using Microsoft.SharePoint.Client;

using Pelvera.SharePoint.Core.Extensions;
using Pelvera.Windows.Logging;

namespace Pelvera.SharePoint.Core {
    /// <summary>
    /// Defines column structure (field) of a list.
    /// </summary>
    public sealed partial class SPFieldCache {

        private string _displayName = string.Empty;
        private readonly Lazy<string> _propertyNameInitializer;
        private readonly Lazy<List<string>> _choicesInitializer;
        private bool _doesVersionAffect = default(bool);
        private bool _fillInChoice = default(bool);
        private bool _isKeyword = default(bool);
        private readonly Lazy<SPFieldCache> _relatedFieldInitializer;
        private readonly XPathNavigator _navigator;
        private readonly SPListCache _parentList;

        private readonly ConcurrentDictionary<string, int> _unresolvedChoiceLiterals;

        private readonly Lazy<List<SPFieldCache>> _secondaryFieldInitializer;

        internal SPFieldCache(SPListCache parentList, XPathNavigator iterator) {
            _parentList = parentList;
            // Every property and lazy initializer reads from this private copy, so moving the
            // caller's iterator to the next field afterwards does not change which field node this
            // instance reads.
            _navigator = iterator.Clone(); // To ensure thread-safety to lazy initialization.
            _unresolvedChoiceLiterals = new ConcurrentDictionary<string, int>();

            #region _propertyNameInitializer
            // Maps known internal names to the property name used against list items.
            // _doesVersionAffect is set as a side effect: true for every user-defined field and
            // for built-in fields that match a name, false only for unmatched built-in fields.
            _propertyNameInitializer = new Lazy<string>(() => {
                string internalName = InternalName;
                if(IsUserDefined) {
                    _doesVersionAffect = true;
                    if(internalName.Equals(ResourceStrings.ReadWorkflowVersionName(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.ReadStringResource235();
                    else if(internalName.Equals(ResourceStrings.ReadStringResource236(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.ReadStringResource237();
                    else if(internalName.Equals(ResourceStrings.ReadStringResource238(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.ReadStringResource239();
                    return internalName;
                }
                else {
                    _doesVersionAffect = true;
                    if(internalName.Equals(ResourceStrings.ReadStringResource240(), StringComparison.InvariantCultureIgnoreCase) || internalName.Equals(ResourceStrings.ReadContentTypeNodeName(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.ReadStringResource241();
                    else if(internalName.Equals(ResourceStrings.ReadStringResource242(), StringComparison.InvariantCultureIgnoreCase) || internalName.Equals(ResourceStrings.ReadStringResource243(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.ReadStringResource244();
                    else if(internalName.Equals(ResourceStrings.ReadStringResource245(), StringComparison.InvariantCultureIgnoreCase) || internalName.Equals(ResourceStrings.ReadStringResource246(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.ReadStringResource247();
                    else if(internalName.Equals(ResourceStrings.ReadStringResource248(), StringComparison.InvariantCultureIgnoreCase) || internalName.Equals(ResourceStrings.ReadStringResource249(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.ReadStringResource250();
                    else if(internalName.Equals(ResourceStrings.ReadStringResource251(), StringComparison.InvariantCultureIgnoreCase) || internalName.Equals(ResourceStrings.ReadStringResource252(), StringComparison.InvariantCultureIgnoreCase) ||
                        internalName.Equals(ResourceStrings.ReadStringResource253(), StringComparison.InvariantCultureIgnoreCase) || internalName.Equals(ResourceStrings.ReadStringResource254(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.ReadStringResource255();
                    else if(internalName.Equals(ResourceStrings.ReadStringResource256(), StringComparison.InvariantCultureIgnoreCase) || internalName.Equals(ResourceStrings.ReadStringResource257(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.ReadStringResource258();
                    else if(internalName.Equals(ResourceStrings.ReadStringResource259(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.ReadStringResource260();
                    else if(internalName.Equals(ResourceStrings.ReadStringResource261(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.ReadStringResource262();
                    else if(internalName.Equals(ResourceStrings.ReadStringResource263(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.ReadStringResource264();
                    else if(internalName.Equals(ResourceStrings.ReadStringResource265(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.ReadStringResource265();
                    else {
                        _doesVersionAffect = false;
                        return internalName;
                    }
                }
            });
            #endregion

            #region _choicesInitializer
            // Returns null, not an empty list, when the field has no choices node. A choices node
            // with no entries gives an empty list. Reading Choices also refreshes _fillInChoice.
            _choicesInitializer = new Lazy<List<string>>(() => {
                // Load choice elements
                XPathNavigator fillInChoice = _navigator.SelectSingleNode(ResourceStrings.ReadStringResource232(), SPClaimsContext.DefaultNamespaces);
                if(fillInChoice != null)
                    _fillInChoice = fillInChoice.ValueAsBoolean;
                XPathNavigator choiceAttributes = _navigator.SelectSingleNode(ResourceStrings.ReadStringResource233(), SPClaimsContext.DefaultNamespaces);
                if(choiceAttributes != null) {
                    List<string> choices = new List<string>();
                    foreach(XPathNavigator choiceElement in choiceAttributes.Select(ResourceStrings.ReadStringResource234(), SPClaimsContext.DefaultNamespaces)) {
                        choices.Add(choiceElement.Value);
                    }
                    return choices;
                }
                else
                    return null;
            });
            #endregion

            #region RelatedField
            // For these two types the fill-in flag is read right away. A later first read of
            // Choices can still overwrite it if the fill-in node is present there too.
            if(FieldType.Equals(ResourceStrings.ReadStringResource305()) || FieldType.Equals(ResourceStrings.ReadStringResource306())) {
                _fillInChoice = _navigator.SelectSingleNode(ResourceStrings.ReadStringResource307(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource308()).ValueAsBoolean;
                _isKeyword = _navigator.SelectSingleNode(ResourceStrings.ReadStringResource309(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource310()).ValueAsBoolean;
                if(_isKeyword) {
                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, ResourceStrings.ReadStringResource311(), ResourceStrings.ReadStringResource312(), ResourceStrings.ReadStringResource313(), InternalName, FieldType);
                }
                // The related field is resolved on first access, not during construction. The
                // lookup by id runs against the parent list as it stands at that time.
                _relatedFieldInitializer = new Lazy<SPFieldCache>(() => {
                    string relatedFieldId = _navigator.SelectSingleNode(ResourceStrings.ReadStringResource230(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource231()).GetNodeValueOrEmpty();
                    return _parentList.GetFieldById(relatedFieldId);
                });
            }
            #endregion

            #region LookupLOB
            if(FieldType.Equals(ResourceStrings.ReadStringResource314())) {
                // LobEntityNamespace and LobEntityName are set only when this initializer runs.
                // RelatedSPFieldCache must therefore be read before
                // GetSecondaryFieldValuesByIdentifier, or both names are still null when the
                // entity is looked up.
                _relatedFieldInitializer = new Lazy<SPFieldCache>(() => {
                    // The selected node's text is itself XML and is parsed again here. Attribute
                    // returns null for a missing attribute, so a missing name makes the .Value
                    // read throw inside the lazy initializer.
                    XElement propertyElement = XElement.Parse(_navigator.SelectSingleNode(ResourceStrings.ReadStringResource225(), SPClaimsContext.DefaultNamespaces).Value);

                    string relatedFieldName = propertyElement.Attribute(ResourceStrings.ReadStringResource227()).Value;

                    LobEntityNamespace = propertyElement.Attribute(ResourceStrings.ReadStringResource228()).Value;

                    LobEntityName = propertyElement.Attribute(ResourceStrings.ReadStringResource229()).Value;

                    return _parentList.GetFieldByInternalName(relatedFieldName);
                });

                _secondaryFieldInitializer = new Lazy<List<SPFieldCache>>(() => {
                    XElement propertyElement = XElement.Parse(_navigator.SelectSingleNode(ResourceStrings.ReadStringResource225(), SPClaimsContext.DefaultNamespaces).Value);

                    string secondaryNameGroup = propertyElement.Attribute(ResourceStrings.ReadStringResource226()).Value;

                    // The group is URL-decoded and then split on spaces, dropping empty entries.
                    // For example, "Title%20%20Code" decodes to "Title  Code" and yields ["Title",
                    // "Code"]. UrlDecode also turns '+' into a space.
                    string secondaryFieldNames = HttpUtility.UrlDecode(secondaryNameGroup);

                    string[] secondaryNames = secondaryFieldNames.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                    
                    List<SPFieldCache> secondaries = new List<SPFieldCache>();
                    foreach(string secondaryName in secondaryNames) {
                        // Names are matched ordinally and case-sensitively against the cached
                        // fields. Names with no match are skipped, and repeated names add the same
                        // field more than once.
                        SPFieldCache fieldCache = this._parentList.CachedFields.FirstOrDefault(m => m.InternalName == secondaryName);

                        if(fieldCache != null)
                            secondaries.Add(fieldCache);
                    }

                    return secondaries;
                });
            }
            #endregion

            // The display name is read once here. After that the setter can replace it, and the
            // XML is not consulted again.
            _displayName = _navigator.SelectSingleNode(ResourceStrings.ReadDisplayNameXPath(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadWorkflowVersionName()).GetNodeValueOrEmpty();

        }

        internal EntityInstance GetSecondaryFieldValuesByIdentifier(object identifierValue) {
            EntityInstance entityInstance = null;

            try {
                using(ClientContext context = this._parentList.Context.CreateClientContext()) {
                    Entity entity = context.Web.GetEntity(this.LobEntityNamespace, this.LobEntityName);

                    LobSystem system = entity.GetLobSystem();
                    LobSystemInstanceCollection lobSystemInstances = system.GetLobSystemInstances();
                    // The instance collection has to be loaded and executed before it can be
                    // indexed. The entity instance needs a second round trip below.
                    context.Load(lobSystemInstances);
                    context.ExecuteQuery();

                    // Only the first instance of the external system is used.
                    LobSystemInstance systemInstance = lobSystemInstances[0];

                    // The identifier must convert to an int. A null identifier becomes 0, and a
                    // non-numeric string throws FormatException, which is caught below.
                    int id = Convert.ToInt32(identifierValue);
                    EntityIdentity entityId = new EntityIdentity(context, new object[] { id });

                    entityInstance = entity.FindSpecificDefault(entityId, systemInstance);

                    context.Load(entityInstance);
                    context.ExecuteQuery();
                }
            }
            catch(Exception exception) {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), ResourceStrings.ReadStringResource303(), ResourceStrings.ReadStringResource304(), exception.Message);
            }

            return entityInstance;
        }

        #region Public Properties
        /// <summary>
        /// Gets the internal name of the Field.
        /// </summary>
        public string InternalName {
            // Like most properties below, this runs an XPath query on every access. Nothing is
            // cached, so repeated reads in loops repeat the query.
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource301(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource302()).GetNodeValueOrEmpty();
            }
        }

        /// <summary>
        /// Gets the currency locale.
        /// </summary>
        public int CurrencyLocaleId {
            get {
                int currencyLocaleID = 0;
                // A missing locale node yields 0 instead of going through EnsureAvailability.
                if(_navigator.SelectSingleNode(ResourceStrings.ReadStringResource299(), SPClaimsContext.DefaultNamespaces) != null)
                    currencyLocaleID = _navigator.SelectSingleNode(ResourceStrings.ReadStringResource299(),
                SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource300()).ValueAsInt;
                return currencyLocaleID;
            }
        }

        /// <summary>
        /// Gets the display name of the Field.
        /// </summary>
        public string DisplayName {
            get {
                return _displayName;
            }
            set {
                _displayName = value;
            }
        }

        /// <summary>
        /// Gets the name of the Field as used by SharePoint services that deal with this field.
        /// </summary>
        public string StaticName {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource297(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource298()).GetNodeValueOrEmpty();
            }
        }

        /// <summary>
        /// Gets the identifier (GUID) of the field.
        /// </summary>
        public string ID {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource004(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadFieldIdNotFoundError()).Value;
            }
        }

        /// <summary>
        /// Gets the type of the field.
        /// </summary>
        public string FieldType {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource295(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource296()).GetNodeValueOrEmpty();
            }
        }

        /// <summary>
        /// Gets the field type code of the field.
        /// </summary>
        public int FieldTypeKind {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource293(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource294()).ValueAsInt;
            }
        }

        /// <summary>
        /// Gets whether the current Field is from base type.
        /// </summary>
        public bool FromBaseType {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource291(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource292()).ValueAsBoolean;
            }
        }

        public string SourceId {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource225(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource290()).Value;
            }
        }

        /// <summary>
        /// Gets whether the current Field is from base type with source id  ie modified after original creation.
        /// </summary>
        public bool FromBaseTypeWithSourceID {
            // Each matching node's text is loaded as its own XML document. Only the last node
            // decides the result, and with no matching nodes the result is false.
            get {
                bool isSuccess = false;
                XPathNodeIterator nodes = _navigator.Select(ResourceStrings.ReadStringResource225(), SPClaimsContext.DefaultNamespaces);
                foreach(XPathNavigator node in nodes) {
                    XmlDocument xmlDoc = new XmlDocument();
                    xmlDoc.LoadXml(node.ToString());
                    XmlElement xEle = xmlDoc.DocumentElement;
                    XmlAttributeCollection xAttribute = xEle.Attributes;
                    string attributeValue = xAttribute[ResourceStrings.ReadStringResource288()].Value;
                    if(String.Equals(attributeValue, ResourceStrings.ReadStringResource289(), StringComparison.InvariantCultureIgnoreCase)) {
                        isSuccess = true;
                    }
                    else {
                        isSuccess = false;
                    }
                }
                return isSuccess;
            }
        }

        /// <summary>
        /// Gets a Boolean value that indicates whether the value of the Field can be changed in the user interface (UI).
        /// </summary>
        public bool ReadOnlyField {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource286(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource287()).ValueAsBoolean;
            }
        }

        /// <summary>
        /// Gets whether the current Field is user defined.
        /// </summary>
        public bool IsUserDefined {
            get {
                // True only when the field is not derived from a base type with a source id, and
                // it is either of the listed type or not read-only. For example, an editable field
                // with no such source id counts as user-defined.
                return (!FromBaseTypeWithSourceID && ((this.FieldType == ResourceStrings.ReadStringResource285() || !this.ReadOnlyField)));
            }
        }

        /// <summary>
        /// Gets the field name of the Lookup target.
        /// </summary>
        internal string LookupField {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource283(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource284()).GetNodeValueOrEmpty();
            }
        }

        /// <summary>
        /// Gets the related list identifier derived from a Lookup field.
        /// </summary>
        internal string LookupList {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource281(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource282()).GetNodeValueOrEmpty();
            }
        }

        /// <summary>
        /// Gets the related list's parent web's identifier derived from a Lookup field.
        /// </summary>
        internal string LookupWebId {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource279(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource280()).GetNodeValueOrEmpty();
            }
        }

        /// <summary>
        /// Gets whether the field is part of the Lookup family.
        /// </summary>
        internal bool BelongsToLookupFamily {
            get {
                string fieldType = this.FieldType;
                return fieldType == ResourceStrings.ReadStringResource276() || fieldType == ResourceStrings.ReadStringResource277() || fieldType == ResourceStrings.ReadStringResource278();
            }
        }

        /// <summary>
        /// Gets whether this field is hidden.
        /// </summary>
        public bool Hidden {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadHiddenXPath(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadHiddenNotFoundError()).ValueAsBoolean;
            }
        }

        /// <summary>
        /// Gets the ID of the Term Store used by current field.
        /// </summary>
        internal string TermStoreId {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource274(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource275()).GetNodeValueOrEmpty();
            }
        }

        /// <summary>
        /// Gets the ID of the Term set used by current field.
        /// </summary>
        internal string TermSetId {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource272(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource273()).GetNodeValueOrEmpty();
            }
        }

        /// <summary>
        /// Gets the ID of the related field
        /// </summary>
        internal string RelatedFieldId {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource230(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource231()).GetNodeValueOrEmpty();
            }
        }

        /// <summary>
        /// Gets the ID of the list scope
        /// </summary>
        internal string Scope {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource270(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource271()).GetNodeValueOrEmpty();
            }
        }

        /// <summary>
        /// Gets the default value of the field
        /// </summary>
        internal string DefaultValue {
            get {
                // This is the only property read without EnsureAvailability, so a missing
                // default-value node is accepted.
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource269(), SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            }
        }

        /// <summary>
        /// Gets the isRequired value of the field
        /// </summary>
        internal bool Required {
            get {
                return _navigator.SelectSingleNode(ResourceStrings.ReadStringResource268(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadStringResource268()).ValueAsBoolean;
            }
        }

        /// <summary>
        /// Gets the Lob entity Namespace of the field.
        /// </summary>
        internal string LobEntityNamespace {
            get;
            private set;
        }

        /// <summary>
        /// Gets the Lob entity name of the field.
        /// </summary>
        internal string LobEntityName {
            get;
            private set;
        }

        /// <summary>
        /// Gets the related field of the current field.
        /// </summary>
        internal SPFieldCache RelatedSPFieldCache {
            get {
                return _relatedFieldInitializer.Value;
            }
        }

        /// <summary>
        /// Gets the internal name of the field presented in the current field's properties.
        /// </summary>
        internal List<SPFieldCache> SecondarySPFieldsCache {
            get {
                return _secondaryFieldInitializer.Value;
            }
        }

        /// <summary>
        /// Gets the name of the field identity that should be used in this API to identify the field for reading and writing operations against a ListItem object.
        /// </summary>
        internal string PropertyName {
            get {
                return _propertyNameInitializer.Value;
            }
        }

        /// <summary>
        /// Gets the choices provided for fields of types Choice, MultiChoice and so on.
        /// </summary>
        public List<string> Choices {
            get {
                return _choicesInitializer.Value;
            }
        }

        /// <summary>
        /// Gets whether custom choices can be entered for Choice fields.
        /// </summary>
        internal bool FillInChoice {
            get {
                return _fillInChoice;
            }
        }

        /// <summary>
        /// Gets if the this field is a keyword of Enterprise keyword field.
        /// </summary>
        internal bool IsEnterpriseKeyword {
            get {
                // Both conditions are required: the keyword flag set in the constructor and a
                // matching internal name.
                return _isKeyword && InternalName.Equals(ResourceStrings.ReadStringResource267(), StringComparison.InvariantCultureIgnoreCase);
            }
        }

        /// <summary>
        /// Gets if this field is one of editable fields whose version info doe snot change.
        /// </summary>
        internal bool DoesVersionAffect {
            // PropertyName is evaluated first because reading it runs the initializer that assigns
            // _doesVersionAffect. Swapping the operands would read the flag before it is set.
            get {
                return !string.IsNullOrWhiteSpace(PropertyName) && _doesVersionAffect;
            }
        }

        /// <summary>
        /// Gets the collection of unresolved choice properties that are in the Owner field's choices but not in the column's choices
        /// </summary>
        internal IEnumerable<string> UnresolvedChoices {
            get {
                // Provide lockless read-only access. 
                return _unresolvedChoiceLiterals.Keys;
            }
        }

        /// <summary>
        /// Gets value indicates whether the current field accepts unresolved (miss-spelled) choices.
        /// </summary>
        internal bool DoesContainUnresolvedChoiceLiterals {
            get {
                // Provide lockless read-only access.
                return _unresolvedChoiceLiterals.Count > 0;
            }
        }

        /// <summary>
        /// Gets the parent list cache that contains the current field.
        /// </summary>
        internal SPListCache ParentList {
            get {
                return _parentList;
            }
        }
        #endregion

        internal bool TryAddUnresolvedChoiceLiteral(string literal) {
            // Keys are compared case-sensitively. A literal that is already present is not added
            // again and returns false. A null literal throws ArgumentNullException.
            return _unresolvedChoiceLiterals.TryAdd(literal, 1);
        }

        public override string ToString() {
            return string.Format(ResourceStrings.ReadStringResource266(), this.DisplayName, this.InternalName, this.FieldType);
        }
    }
}
