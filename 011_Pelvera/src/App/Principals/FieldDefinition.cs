/*
 * Wraps one SharePoint field definition, read from a REST response through an XPathNavigator or
 * from SOAP field XML through an XmlNode, behind one set of read-only properties. Each public
 * constructor chains to a private one that records the client and a list or web. It then builds
 * the source object matching the client's API handler type, throwing ApplicationException when the
 * input kind and handler type disagree. Most properties forward to that source, which rereads its
 * stored document on each call. Derived values such as the resolved name, choices, term set name
 * and related or dependent fields are computed once through Lazy instances.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Web;
using System.Xml;
using System.Xml.Linq;
using System.Xml.XPath;
using App.Helpers;
using Diagnostics2;
using Microsoft.BusinessData.Runtime;
using Pelvera.SharePoint.Core;

namespace App.Principals
{
    /// <summary>
    /// Provides access to a field.
    /// </summary>
    public sealed class FieldDefinition
    {
        /// <summary>
        /// Set only by the list-scoped constructors and null for web-scoped ones.
        /// LoadEntityInstance and the related and dependent field lookups go through it, so they
        /// need a list-scoped instance.
        /// </summary>
        private readonly ContentScanner internalListInstance;
        private readonly SharePointClient internalClientInstance;
        /// <summary>
        /// Backend that answers the field properties. It is assigned in the public constructors
        /// after the chained private constructor has stored the client, list and web, because the
        /// source's base constructor reads the client from this object.
        /// </summary>
        private readonly FieldSourceBase internalCore;
        private readonly SharePointWeb internalWebInstance;
        /// <summary>
        /// List or Web, fixed by which private constructor ran, and exposed through FieldScopeKind.
        /// </summary>
        private readonly FieldScope fieldScope;

        /// <summary>
        /// Shared setup for list-scoped instances. The web is taken from the list's ApiHandler, so
        /// WebContextProperty is filled in both scopes.
        /// </summary>
        private FieldDefinition(SharePointClient internalClientInstance, ContentScanner internalListInstance)
        {
            this.internalClientInstance = internalClientInstance;
            this.internalListInstance = internalListInstance;
            this.internalWebInstance = internalListInstance.ApiHandler;
            this.fieldScope = FieldScope.List;
        }

        /// <summary>
        /// Shared setup for web-scoped instances. The list reference is left null.
        /// </summary>
        private FieldDefinition(SharePointClient internalClientInstance, SharePointWeb internalWebInstance)
        {
            this.internalClientInstance = internalClientInstance;
            this.internalWebInstance = internalWebInstance;
            this.fieldScope = FieldScope.Web;
        }

        /// <summary>
        /// Builds a list-scoped field from a REST navigator. The chained constructor runs before
        /// this body, so the client is stored before RestFieldSource's base constructor reads it. A
        /// client whose handler type is not Rest makes this throw ApplicationException with no
        /// source assigned.
        /// </summary>
        internal FieldDefinition(SharePointClient internalClientInstance, ContentScanner internalListInstance, System.Xml.XPath.XPathNavigator xNavigator)
            : this(internalClientInstance, internalListInstance)
        {
            if (internalClientInstance.ApiHandlerType2 == WebApiHandlerType.Rest)
                this.internalCore = new RestFieldSource(this, xNavigator);
            else
                throw new System.ApplicationException(ResourceStrings.dzj());
        }

        /// <summary>
        /// SOAP counterpart of the list-scoped constructor. It accepts an XmlNode and requires the
        /// Soap handler type, throwing ApplicationException otherwise.
        /// </summary>
        internal FieldDefinition(SharePointClient internalClientInstance, ContentScanner internalListInstance, System.Xml.XmlNode xmlElement)
           : this(internalClientInstance, internalListInstance)
        {
            if (internalClientInstance.ApiHandlerType2 == WebApiHandlerType.Soap)
                this.internalCore = new SoapFieldSource(this, xmlElement);
            else
                throw new System.ApplicationException(ResourceStrings.dzj());
        }

        /// <summary>
        /// Web-scoped REST constructor with the same handler check as the list-scoped one.
        /// List-dependent members such as the related-field lookups have no list to query here.
        /// </summary>
        internal FieldDefinition(SharePointClient internalClientInstance, SharePointWeb internalWebInstance, System.Xml.XPath.XPathNavigator xNavigator)
           : this(internalClientInstance, internalWebInstance)
        {
            if (internalClientInstance.ApiHandlerType2 == WebApiHandlerType.Rest)
                this.internalCore = new RestFieldSource(this, xNavigator);
            else
                throw new System.ApplicationException(ResourceStrings.dzj());
        }

        /// <summary>
        /// Web-scoped SOAP constructor, requiring the Soap handler type.
        /// </summary>
        internal FieldDefinition(SharePointClient internalClientInstance, SharePointWeb internalWebInstance, System.Xml.XmlNode xmlElement)
          : this(internalClientInstance, internalWebInstance)
        {
            if (internalClientInstance.ApiHandlerType2 == WebApiHandlerType.Soap)
                this.internalCore = new SoapFieldSource(this, xmlElement);
            else
                throw new System.ApplicationException(ResourceStrings.dzj());
        }

        /// <summary>
        /// Exposes the source's stored document. T has to match the source's interface exactly,
        /// XPathNavigator for REST-built instances and XmlElement for SOAP-built ones, because
        /// IDocumentSource is not variant. Any other T makes the as cast yield null, and the call
        /// then throws NullReferenceException. The object returned is the source's own clone, not a
        /// fresh copy.
        /// </summary>
        internal T GetSourceDocument<T>() where T : class
        {
            return (internalCore as IDocumentSource<T>).GetDocument();
        }

        #region Internal methods

        /// <summary>
        /// Fetches a Business Data Connectivity entity instance by identifier through the client
        /// object model, using the entity namespace and name held by this field. Those two values
        /// are assigned only as a side effect of evaluating RelatedField for a field of the
        /// business data type. RelatedField must therefore have been read first, or GetEntity
        /// receives nulls.
        /// </summary>
        internal Microsoft.BusinessData.Runtime.EntityInstance LoadEntityInstance(object identifier)
        {
            Microsoft.BusinessData.Runtime.EntityInstance result = null;

            try
            {
                // The context comes from the list and is disposed when the block ends, including
                // when a query throws.
                using (var context = internalListInstance.Context.CreateClientContext())
                {
                    // GetEntity, GetLobSystem and GetLobSystemInstances only queue requests;
                    // nothing is sent until the first ExecuteQueryWithRetry.
                    var entity = context.Web.GetEntity(LobEntityNamespace2, LobEntityName2);
                    var lobSystem = entity.GetLobSystem();
                    var lobSystemInstances = lobSystem.GetLobSystemInstances();
                    context.Load(lobSystemInstances);

                    // The first round trip populates the instance collection, which has to happen
                    // before it is indexed. The retry helper gets the two numeric arguments as
                    // written.
                    ClientContextExtensions.ExecuteQueryWithRetry(context, 4, 80);

                    // Only the first LOB system instance is used. If the collection is empty, the
                    // indexer throws and the catch below logs it.
                    var lobSystemInstance = lobSystemInstances[0];

                    // The identity is built from an Int32. Convert.ToInt32 turns null into 0 and
                    // throws FormatException for non-numeric strings, so "42" works but "abc" ends
                    // in the catch block.
                    int id = Convert.ToInt32(identifier);
                    var entityIdentity = new EntityIdentity(context, new object[] { id });
                    // result is assigned here, before the second round trip. If that query fails,
                    // the method returns this unloaded object rather than null.
                    result = entity.FindSpecificDefault(entityIdentity, lobSystemInstance);
                    context.Load(result);

                    // The second round trip loads the entity instance queued by
                    // context.Load(result).
                    ClientContextExtensions.ExecuteQueryWithRetry(context, 4, 80);
                }
            }
            catch (Exception ex)
            {
                // Every failure is logged with a new Guid and the exception message, then
                // swallowed. Callers see null if the failure came before FindSpecificDefault.
                LogHost.GetInstance().WriteError(Guid.NewGuid(), ResourceStrings.dzh(), ResourceStrings.dzi(), new string[] { ex.Message });
            }
            return result;
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Gets a value which represents the field's internal name.
        /// </summary>
        public string InternalName2 => internalCore.InternalName;

        /// <summary>
        /// Gets a value that indicates the locale ID of the currency used in the field.
        /// </summary>
        public int CurrencyLocaleId2 => internalCore.CurrencyLocaleId;

        /// <summary>
        /// Gets a value which represents the display name of the field.
        /// </summary>
        public string DisplayName2 => internalCore.DisplayName;

        /// <summary>
        /// Gets a value which represents the field's static name.
        /// </summary>
        public string StaticName2 => internalCore.StaticName;

        /// <summary>
        /// Gets a value which represents the field's ID.
        /// </summary>
		public string Id => internalCore.ID;

        /// <summary>
        /// Gets a value which represents the field type.
        /// </summary>
        public string FieldType => internalCore.FieldType;

        /// <summary>
        /// Gets a value which represents the FieldTypeKind.
        /// </summary>
        public int FieldTypeKind2 => internalCore.FieldTypeKind;

        /// <summary>
        /// Gets a value which indicates the field come from base type.
        /// </summary>
        public bool FromBaseType2 => internalCore.FromBaseType;

        /// <summary>
        /// Gets a value which represents the Source ID.
        /// </summary>
        public string SourceId2 => internalCore.SourceId;

        /// <summary>
        /// Gets a value which indicates the field comes from base type based on the source id.
        /// </summary>
        public bool FromBaseTypeWithSourceId => internalCore.FromBaseTypeWithSourceID;

        /// <summary>
        /// Gets a value that indicates whether the field value is read-only.
        /// </summary>
        public bool ReadOnlyField2 => internalCore.ReadOnlyField;

        /// <summary>
        /// Gets a value that indicates whether the field value is writable.
        /// </summary>
        public bool IsEditable => internalCore.IsEditable;

        /// <summary>
        /// Gets a value that indicates the source field representing this Lookup field.
        /// </summary>
        public string LookupField2 => internalCore.LookupField;

        /// <summary>
        /// Gets a value that indicates the source list representing this lookup field.
        /// </summary>
        public string LookupList2 => internalCore.LookupList;

        /// <summary>
        /// Gets a value that indicates the source web representing this lookup field.
        /// </summary>
        public string LookupWebId2 => internalCore.LookupWebId;

        /// <summary>
        /// Gets the formatting information for the field
        /// </summary>
        public string Format2 => internalCore.Format;

        /// <summary>
        /// Gets a value that indicates whether this percentage field displays its data value as a whole number.
        /// </summary>
        public bool IsPercentage2 => internalCore.IsPercentage;

        /// <summary>
        /// Gets a value which indicates whether the field type is one of the recognised special types.
        /// </summary>
        public bool IsChoiceType
        {
            get
            {
                var fieldType = this.FieldType;

                // Ordinal comparison against three type names from ResourceStrings, so a FieldType
                // that differs only in case does not count.
                return fieldType == ResourceStrings.dze()
                    || fieldType == ResourceStrings.dzf() 
                    || fieldType == ResourceStrings.dzg();
            }
        }

        /// <summary>
        /// Gets a value that indicates whether the field is hidden.
        /// </summary>
        public bool Hidden2 => internalCore.Hidden;

        /// <summary>
        /// Gets a value that indicates the Term Store ID used by this field.
        /// </summary>
		public string TermStoreId2 => internalCore.TermStoreId;

        /// <summary>
        /// Gets a value that indicates the Term Set ID used by this field.
        /// </summary>
		public string TermSetId2 => internalCore.TermSetId;

        /// <summary>
        /// Gets a value that indicates the Term Set name.
        /// </summary>
        public string TermSetName2 => internalCore.TermSetName;

        /// <summary>
        /// Gets a value that indicates the ID of the related field that contains additional properties of this field.
        /// </summary>
		public string RelatedFieldId2 => internalCore.RelatedFieldId;

        /// <summary>
        /// Gets a value that indicates the ID of the site collection containing the Term Store used for this field
        /// </summary>
		public string Scope2 => internalCore.Scope;

        /// <summary>
        /// Gets a value that indicates the default value of a field.
        /// </summary>
        public string DefaultValue2 => internalCore.DefaultValue;

        /// <summary>
        /// Gets a value that indicates whether the field is required.
        /// </summary>
        public bool Required2 => internalCore.Required;

        /// <summary>
        /// Gets a value that indicates whether the field allows multiple values to be selected.
        /// </summary>
        public bool AllowMultipleValues2 => internalCore.AllowMultipleValues;

        /// <summary>
        /// Gets a value that indicates the lobEntity namespace tag attribute value.
        /// </summary>
        public string LobEntityNamespace2 => internalCore.LobEntityNamespace;

        /// <summary>
        /// Gets a value that indicates the bdcField value.
        /// </summary>
        public string BdcField2 => internalCore.BdcField;

        /// <summary>
        /// Gets a value that indicates the lobEntity name tag value.
        /// </summary>
        public string LobEntityName2 => internalCore.LobEntityName;

        /// <summary>
        /// Gets a value which indicates the BdcField's base rendering type.
        /// </summary>
        public string BaseRenderingType2 => internalCore.BaseRenderingType;

        /// <summary>
        /// Gets a value that indicates the group this field installs itself into.
        /// </summary>
        public string Group2 => internalCore.Group;

        /// <summary>
        /// Gets the related field.
        /// </summary>
        public FieldDefinition RelatedField
        {
            get
            {
                // The Lazy is assigned by the source constructors only for specific field types:
                // the two types checked in both source constructors, and the type checked in
                // CreateBusinessDataFieldInitializers. For the latter, evaluating it also sets the
                // LOB entity properties.
                return internalCore.lazyRelatedField.Value;
            }
        }

        /// <summary>
        /// Gets the dependent fields.
        /// </summary>
        public List<FieldDefinition> DependentFields
        {
            get
            {
                // Assigned only in CreateBusinessDataFieldInitializers for the type it checks. The
                // list is built on first read and then shared, so callers that modify it change
                // what later reads see.
                return internalCore.lazyDependentFields.Value;
            }
        }

        /// <summary>
        /// Gets a label resolved from the field's internal name.
        /// </summary>
        public string ResolvedName
        {
            get
            {
                // Computed once by ResolveName. Its evaluation also sets the source's
                // doesVersionAffect flag.
                return internalCore.lazyResolvedName.Value;
            }
        }

        /// <summary>
        /// Gets the choice values of the field.
        /// </summary>
        public List<string> ChoiceValues
        {
            get
            {
                // Computed once on first read. The REST source returns null when the choices node
                // is absent, and the SOAP source returns an empty list. Evaluating it also
                // rewrites the source's fill-in flag, so FillInChoice2 can differ before and after
                // this is read.
                return internalCore.lazyChoiceValues.Value;
            }
        }

        /// <summary>
        /// Gets a value that indicates whether this field can be rendered as a fill-in choice with a
        /// drop-down list. That is, the control has an Edit/Text box in which a user can enter any
        /// value. Valid only for MultiChoice and Choice fields.
        /// </summary>
        public bool FillInChoice2 => internalCore.FillInChoice;

        /// <summary>
        /// Gets a value that indicates whether the managed metadata field is an enterprise keyword field.
        /// </summary>
        public bool IsEnterpriseKeyword2 => internalCore.IsEnterpriseKeyword;

        /// <summary>
        /// Gets a value that indicates whether the field has a resolved name that is affected by the version.
        /// </summary>
        public bool HasVersionedName
        {
            get
            {
                // Order matters here. ResolvedName is evaluated first, which runs ResolveName and
                // sets doesVersionAffect, so the flag read on the right of && is already current.
                return !string.IsNullOrWhiteSpace(ResolvedName) && internalCore.DoesVersionAffect;
            }
        }

        /// <summary>
        /// Gets a value that indicates the collection of values that couldn't be resolved.
        /// </summary>
        public IEnumerable<string> UnresolvedChoices2
        {
            get
            {
                // Only the keys carry meaning; TryAddUnresolvedChoice stores 1 as every value.
                // ConcurrentDictionary.Keys returns a snapshot taken at the time of the call.
                return internalCore.unresolvedChoices.Keys;
            }
        }

        /// <summary>
        /// Gets a value that indicates the whether this field contains unresolved choices or not.
        /// </summary>
        public bool DoesContainUnresolvedChoiceLiterals2
        {
            get
            {
                return internalCore.unresolvedChoices.Count > 0;
            }
        }

        /// <summary>
        /// Gets the client.
        /// </summary>
        public SharePointClient ServiceContextProperty => internalClientInstance;

        /// <summary>
        /// Gets the list.
        /// </summary>
        public ContentScanner ListContextProperty => internalListInstance;

        /// <summary>
        /// Gets the web.
        /// </summary>
        public SharePointWeb WebContextProperty => internalWebInstance;

        /// <summary>
        /// Gets the scope.
        /// </summary>
        public FieldScope FieldScopeKind => fieldScope;


        /// <summary>
        /// Adds a unresolved choice.
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public bool TryAddUnresolvedChoice(string value)
        {
            // Records a value once. A duplicate returns false and leaves the dictionary unchanged,
            // and a null value throws ArgumentNullException from ConcurrentDictionary. Several
            // threads may add values at the same time because the store is a ConcurrentDictionary.
            return internalCore.unresolvedChoices.TryAdd(value, 1);
        }


        #endregion

        #region Public asynchronous methods

        /// <summary>
        /// Gets a value that indicates whether the field is a dependent field of any field of the list.
        /// </summary>
        /// <returns></returns>
        public async Task<bool> IsReferencedByAnyListAsync()
        {
            // Awaits the list's field collection; a web-scoped instance has no list here.
            var fields = await internalListInstance.Fields;

            // The type filter runs first, so DependentFields is read only on fields whose type
            // matches the one CreateBusinessDataFieldInitializers checks, which are the fields
            // given a dependent-fields Lazy. Contains compares by reference because
            // FieldDefinition does not override Equals. This instance must therefore be the very
            // object the dependent lookup returned.
            var results = fields
               .Where(field => string.Equals(field.FieldType, ResourceStrings.ffa(), StringComparison.InvariantCultureIgnoreCase))
               .Where(field => field.DependentFields.Contains(this));

            // Any stops at the first match, so the dependent lists of later fields are not
            // evaluated once one is found.
            return results.Any();
        }

        #endregion

        #region Public overridden methods

        /// <summary>
        /// Retrieves a string representing this instance of class FieldDefinition.
        /// </summary>
        /// <returns>A string that displays the DisplayName, InternalName, FieldType value.</returns>
        public override string ToString()
        {
            // The format string comes from ResourceStrings, with display name, internal name and
            // field type as arguments 0, 1 and 2.
            return string.Format(ResourceStrings.dzd(), DisplayName2, InternalName2, FieldType);
        }
        #endregion

        #region Private datastructures

        /// <summary>
        /// Common base for both document formats. Derived classes supply the raw attribute readers.
        /// This class holds the Lazy values, flags and unresolved-choice dictionary that
        /// FieldDefinition reads directly, and it computes derived values such as IsEditable and
        /// the resolved name.
        /// </summary>
        private abstract class FieldSourceBase
        {
            #region Protected fields

            /// <summary>
            /// Back reference to the wrapper. Its internalCore is still unassigned while a source
            /// constructor runs, so owner properties are only used inside Lazy bodies.
            /// </summary>
            protected readonly FieldDefinition owner;
            protected readonly SharePointClient serviceContextField;
            /// <summary>
            /// The resolved-name and term-set Lazies are created by this constructor, and the
            /// choices Lazy and unresolved-choice dictionary by the derived constructors. The
            /// related and dependent field Lazies are assigned only for particular field types and
            /// stay null otherwise.
            /// </summary>
            protected internal Lazy<string> lazyResolvedName;
            protected internal Lazy<List<string>> lazyChoiceValues;
            protected internal Lazy<FieldDefinition> lazyRelatedField;
            protected internal Lazy<List<FieldDefinition>> lazyDependentFields;
            protected internal ConcurrentDictionary<string, int> unresolvedChoices;
            protected internal Lazy<string> lazyTermSetName;
            /// <summary>
            /// These flags start false and are filled in by derived constructors or Lazy bodies.
            /// They are read through the virtual properties below.
            /// </summary>
            protected internal bool isEnterpriseKeyword = false;
            protected internal bool isFillInChoice = false;
            protected internal bool doesVersionAffect = false;

            #endregion

            #region Abstract properties

            protected internal abstract string InternalName { get; }

            protected internal abstract int CurrencyLocaleId { get; }

            protected internal abstract string DisplayName { get; }

            protected internal abstract string StaticName { get; }

            protected internal abstract string ID { get; }

            protected internal abstract string FieldType { get; }

            protected internal abstract int FieldTypeKind { get; }

            protected internal abstract bool FromBaseType { get; }

            protected internal abstract bool AllowMultipleValues { get; }

            protected internal abstract string SourceId { get; }

            protected internal abstract bool FromBaseTypeWithSourceID { get; }

            protected internal abstract bool ReadOnlyField { get; }

            protected internal abstract string LookupField { get; }

            protected internal abstract string LookupList { get; }

            protected internal abstract string LookupWebId { get; }

            protected internal abstract string Group { get; }

            protected internal abstract string Format { get; }

            protected internal abstract bool IsPercentage { get; }

            protected internal abstract bool Hidden { get; }

            protected internal abstract string TermStoreId { get; }

            protected internal abstract string TermSetId { get; }

            protected internal abstract string RelatedFieldId { get; }

            protected internal abstract string Scope { get; }

            protected internal abstract string BdcField { get; }

            protected internal abstract string DefaultValue { get; }

            protected internal abstract bool Required { get; }

            #endregion

            #region Constructors

            /// <summary>
            /// Runs before the derived constructor body. It therefore only creates Lazy instances
            /// and calls no abstract members, whose backing document is not yet stored.
            /// </summary>
            protected FieldSourceBase(FieldDefinition definition)
            {
                owner = definition;
                serviceContextField = definition.internalClientInstance;
                lazyResolvedName = new Lazy<string>(() => ResolveName());
                lazyTermSetName = new Lazy<string>(() => LoadTermSetName());
            }

            #endregion

            #region Internal Helper methods

            /// <summary>
            /// LobEntityNamespace, LobEntityName and BaseRenderingType stay null until the
            /// related-field Lazy built in CreateBusinessDataFieldInitializers assigns them.
            /// </summary>
            protected internal virtual string LobEntityNamespace { get; protected set; }

            protected internal virtual string LobEntityName { get; protected set; }

            protected internal virtual string BaseRenderingType { get; protected set; }

            /// <summary>
            /// A field is editable when it is not a base-type field by source ID and either has the
            /// type named by fij or is not read-only. A read-only field of that type still counts
            /// as editable. A field whose source ID matches is never editable.
            /// </summary>
            protected internal bool IsEditable => !FromBaseTypeWithSourceID && (FieldType == ResourceStrings.fij() || !ReadOnlyField);

            /// <summary>
            /// Reflects whichever write came last: the constructor's annotation or node parse, or a
            /// later ChoiceValues evaluation.
            /// </summary>
            protected internal virtual bool FillInChoice => isFillInChoice;

            /// <summary>
            /// Both the parsed keyword flag and a case-insensitive internal-name match are
            /// required; either one alone gives false.
            /// </summary>
            protected internal virtual bool IsEnterpriseKeyword => isEnterpriseKeyword && InternalName.Equals(ResourceStrings.fii(), StringComparison.InvariantCultureIgnoreCase);

            /// <summary>
            /// Meaningful only after ResolvedName has been evaluated, since ResolveName is what
            /// sets it.
            /// </summary>
            protected internal virtual bool DoesVersionAffect => doesVersionAffect;

            protected internal virtual IEnumerable<string> UnresolvedChoices => unresolvedChoices.Keys;

            protected internal virtual bool DoesContainUnresolvedChoiceLiterals => unresolvedChoices.Count > 0;

            /// <summary>
            /// The schema is loaded and searched only on first read. After that, the cached name is
            /// returned, or an empty string if loading failed.
            /// </summary>
            protected internal virtual string TermSetName => lazyTermSetName.Value;

            /// <summary>
            /// For fields whose type equals the one named by ffa, compared ordinally, sets up the
            /// related and dependent field Lazies from the given schema XML; other types leave both
            /// unchanged. Each Lazy parses the schema separately when first evaluated. Lazy caches
            /// an exception thrown by its factory, so a missing attribute fails every later read
            /// the same way.
            /// </summary>
            protected virtual void CreateBusinessDataFieldInitializers(string schemaXml)
            {
                if (FieldType.Equals(ResourceStrings.ffa()))
                {
                    lazyRelatedField = new Lazy<FieldDefinition>(
                        () =>
                        {
                            var schemaElement = XElement.Parse(schemaXml);
                            // Attribute(...).Value throws NullReferenceException if the attribute
                            // is missing. These assignments happen only when this Lazy runs, which
                            // is how the LOB entity properties get set.
                            string relatedName = schemaElement.Attribute(ResourceStrings.enq()).Value;
                            LobEntityNamespace = schemaElement.Attribute(ResourceStrings.enr()).Value;
                            LobEntityName = schemaElement.Attribute(ResourceStrings.ens()).Value;
                            BaseRenderingType = schemaElement.Attribute(ResourceStrings.ent()).Value;
                            // Resolves the related field by internal name in the owning list.
                            return owner.internalListInstance.GetFieldByInternalName(relatedName);
                        });

                    lazyDependentFields = new Lazy<List<FieldDefinition>>(()
                        =>
                        {
                            var schemaElement = XElement.Parse(schemaXml);
                            // All dependent names come from one attribute of the schema element.
                            string encodedNames = schemaElement.Attribute(ResourceStrings.enp()).Value;
                            // UrlDecode restores encoded characters and also turns '+' into a
                            // space, so an attribute like "Alpha+Beta%20Gamma" becomes three names
                            // after the split. RemoveEmptyEntries drops the gaps left by repeated
                            // spaces.
                            string decodedNames = HttpUtility.UrlDecode(encodedNames);
                            string[] names = decodedNames.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);

                            var dependentFields = new List<FieldDefinition>();
                            foreach (string name in names)
                            {
                                var field = owner.internalListInstance.GetFieldByInternalName(name);
                                // Names the list cannot resolve are skipped. The result may
                                // therefore be shorter than the name list, and it is empty rather
                                // than null when none resolve.
                                if (field != null)
                                    dependentFields.Add(field);
                            }

                            return dependentFields;
                        }
                    );
                }
            }
            #endregion

            #region Private Helper methods

            /// <summary>
            /// Maps the internal name to a label from ResourceStrings, using separate tables for
            /// editable and non-editable fields, and sets doesVersionAffect as a side effect.
            /// Comparisons ignore case. If no entry matches, the internal name itself is returned.
            /// </summary>
            private string ResolveName()
            {
                string name = InternalName;

                if (IsEditable)
                {
                    // Editable fields mark the name as version-affected whether or not a table
                    // entry matched.
                    doesVersionAffect = true;

                    if (name.Equals(ResourceStrings.enl(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.fhm();
                    else if (name.Equals(ResourceStrings.dyq(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.fhn();
                    else if (name.Equals(ResourceStrings.fho(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.fhp();
                    else
                        return name;
                }
                else
                {
                    // Set before matching and cleared again only when no non-editable entry
                    // matches.
                    doesVersionAffect = true;

                    // Several internal names can share one label; for example, a name matching
                    // either epr or esv returns fhq.
                    if (name.Equals(ResourceStrings.epr(), StringComparison.InvariantCultureIgnoreCase) ||
                        name.Equals(ResourceStrings.esv(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.fhq();
                    else if (name.Equals(ResourceStrings.epu(), StringComparison.InvariantCultureIgnoreCase) ||
                             name.Equals(ResourceStrings.fhr(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.fhs();
                    else if (name.Equals(ResourceStrings.epv(), StringComparison.InvariantCultureIgnoreCase) ||
                             name.Equals(ResourceStrings.fht(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.fhu();
                    else if (name.Equals(ResourceStrings.fhv(), StringComparison.InvariantCultureIgnoreCase) ||
                            name.Equals(ResourceStrings.fhw(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.fhx();
                    else if (name.Equals(ResourceStrings.esu(), StringComparison.InvariantCultureIgnoreCase) ||
                            name.Equals(ResourceStrings.eos(), StringComparison.InvariantCultureIgnoreCase) ||
                            name.Equals(ResourceStrings.fhy(), StringComparison.InvariantCultureIgnoreCase) ||
                            name.Equals(ResourceStrings.fhz(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.fia();
                    else if (name.Equals(ResourceStrings.fib(), StringComparison.InvariantCultureIgnoreCase) ||
                            name.Equals(ResourceStrings.fic(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.fid();
                    else if (name.Equals(ResourceStrings.eum(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.fie();
                    else if (name.Equals(ResourceStrings.fif(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.fig();
                    else if (name.Equals(ResourceStrings.eps(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.fih();
                    else if (name.Equals(ResourceStrings.eqi(), StringComparison.InvariantCultureIgnoreCase))
                        return ResourceStrings.eqi();
                    else
                    {
                        // Only unmatched non-editable names report that the version does not
                        // affect the name.
                        doesVersionAffect = false;
                        return name;
                    }
                }
            }

            /// <summary>
            /// Reads the field schema through FieldSchemaReader, selects the term set node
            /// identified through TermSetId2, and returns that node's attribute value. Any
            /// exception is logged with Guid.Empty, and an empty string is returned, as it also is
            /// for an empty schema or no match.
            /// </summary>
            private string LoadTermSetName()
            {
                try
                {
                    var schemaReader = new FieldSchemaReader(serviceContextField, owner);
                    var stringschemaXml = schemaReader.SchemaXml;

                    if (!string.IsNullOrEmpty(stringschemaXml))
                    {
                        using (var schemaXmlReader = new System.IO.StringReader(stringschemaXml))
                        {
                            var schemaXmlDocument = new System.Xml.XPath.XPathDocument(schemaXmlReader);
                            var navigator = schemaXmlDocument.CreateNavigator();

                            // The expression text is built by inserting TermSetId2 into a
                            // ResourceStrings template. Reading owner here works because this runs
                            // lazily, after owner's internalCore has been assigned.
                            var selectTermSet = string.Format(ResourceStrings.fhi(), owner.TermSetId2);
                            var namespaceManager = new Pelvera.SharePoint.Core.Utilities.FunctionXsltContext();
                            // The prefix registered here lets the compiled expression use
                            // namespace-qualified names, resolved through this
                            // FunctionXsltContext.
                            namespaceManager.AddNamespace(ResourceStrings.т(), ResourceStrings.у());

                            // The context has to be attached to the compiled expression before
                            // Select, or prefixed names in it cannot be resolved.
                            var expression = navigator.Compile(selectTermSet);
                            expression.SetContext(namespaceManager);

                            var iterator = navigator.Select(expression);

                            // Count evaluates the matches up front; with none, an empty string is
                            // returned early.
                            if (iterator.Count == 0)
                                return string.Empty;

                            // Only the first match is used, because the loop returns on its first
                            // iteration.
                            while (iterator.MoveNext())
                            {
                                var node = iterator.Current;
                                return node.GetAttribute(ResourceStrings.fhj(), "");
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Logged under Guid.Empty, unlike LoadEntityInstance, which uses a new Guid
                    // per failure; the method then falls through to the empty result.
                    LogHost.GetInstance().WriteError(Guid.Empty, ResourceStrings.fhk(), ResourceStrings.fhl(), new string[] { ex.Message });
                }

                return string.Empty;
            }

            #endregion
        }

        #region RestFieldSource
        /// <summary>
        /// REST-backed source. It keeps a clone of the navigator positioned on the field's node and
        /// evaluates ResourceStrings XPath expressions against it, with the client's default
        /// namespaces, each time a property is read.
        /// </summary>
        private sealed class RestFieldSource : FieldSourceBase, IDocumentSource<XPathNavigator>
        {
            private readonly XPathNavigator internalNavigatorInstance;

            internal RestFieldSource(FieldDefinition definition, XPathNavigator navigator)
                : base(definition)
            {
                // Cloned first because the FieldType and InternalName reads later in this
                // constructor select from it. Cloning also keeps later moves of the caller's
                // navigator from affecting this source.
                this.internalNavigatorInstance = navigator.Clone();
                this.unresolvedChoices = new ConcurrentDictionary<string, int>();
                // On first read, the fill-in flag is overwritten only if its node exists, then
                // each child matched under the choices node is collected. Returns null when the
                // choices node is absent.
                lazyChoiceValues = new Lazy<List<string>>(() =>
                {
                    var choicesElement = internalNavigatorInstance.SelectSingleNode(ResourceStrings.fge(), SharePointClient.DefaultNamespaces);
                    if (choicesElement != null)
                        isFillInChoice = choicesElement.ValueAsBoolean;

                    var singleChoiceElements = internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgf(), SharePointClient.DefaultNamespaces);
                    if (singleChoiceElements != null)
                    {
                        var choiceList = new List<string>();
                        foreach (XPathNavigator choice in singleChoiceElements.Select(ResourceStrings.emc(), SharePointClient.DefaultNamespaces))
                        {
                            choiceList.Add(choice.Value);
                        }

                        return choiceList;
                    }

                    return null;
                });

                // For the two types named by etl and etk, compared ordinally, both flags are read
                // eagerly and the related field is resolved by ID on demand. Other types never get
                // these values set here.
                if (FieldType.Equals(ResourceStrings.etl()) || FieldType.Equals(ResourceStrings.etk()))
                {
                    isFillInChoice = XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fhg(), SharePointClient.DefaultNamespaces), ResourceStrings.ffw()).ValueAsBoolean;
                    isEnterpriseKeyword = XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fhh(), SharePointClient.DefaultNamespaces), ResourceStrings.ffx()).ValueAsBoolean;

                    // Enterprise keyword fields are only logged here; the public
                    // IsEnterpriseKeyword also requires a matching internal name.
                    if (isEnterpriseKeyword)
                    {
                        LogHost.GetInstance().WriteLine(Guid.Empty, ResourceStrings.fga(), ResourceStrings.fgb(), new string[] { ResourceStrings.fgc(), InternalName, FieldType });
                    }

                    // RelatedFieldId is read inside the Lazy and looked up with GetFieldByName,
                    // unlike the internal-name lookup used by CreateBusinessDataFieldInitializers.
                    this.lazyRelatedField = new Lazy<FieldDefinition>(()
                       =>
                   {
                       String relatedFieldId = XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgd(), SharePointClient.DefaultNamespaces), ResourceStrings.ffv()));
                       return owner.internalListInstance.GetFieldByName(relatedFieldId);
                   }
                   );
                }

                // Runs for every type and passes the schema text, but does nothing unless the type
                // matches ffa. If SelectSingleNode returns null here, reading Value throws
                // NullReferenceException out of the constructor.
                CreateBusinessDataFieldInitializers(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgw(), SharePointClient.DefaultNamespaces).Value);
            }

            #region Private overridden properties

            /// <summary>
            /// Each property below runs its XPath again on every access and nothing is cached, so
            /// reading a property in a loop repeats the selection each time.
            /// </summary>
            protected internal override string InternalName => XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fcc(), SharePointClient.DefaultNamespaces), ResourceStrings.fcd()));

            protected internal override int CurrencyLocaleId
            {
                get
                {
                    // Defaults to 0 when the node is absent, and the node is selected twice, once
                    // to test and once to read. The SOAP source defaults to 1033 instead.
                    int localeid = 0;
                    if (internalNavigatorInstance.SelectSingleNode(ResourceStrings.fhe(), SharePointClient.DefaultNamespaces) != null)
                        localeid = XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fhe(), SharePointClient.DefaultNamespaces), ResourceStrings.fhf()).ValueAsInt;

                    return localeid;
                }
            }

            protected internal override string DisplayName => XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.dyw(), SharePointClient.DefaultNamespaces), ResourceStrings.enl()));

            protected internal override string StaticName
            {
                get
                {
                    return XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fhd(), SharePointClient.DefaultNamespaces), ResourceStrings.ffn()));
                }
            }

            /// <summary>
            /// ID returns the raw node value rather than passing it through GetValueOrEmpty like
            /// most string properties here.
            /// </summary>
            protected internal override string ID => XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.ҹ(), SharePointClient.DefaultNamespaces), ResourceStrings.Һ()).Value;

            protected internal override bool ReadOnlyField => XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgu(), SharePointClient.DefaultNamespaces), ResourceStrings.fgv()).ValueAsBoolean;

            protected internal override string FieldType => XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fhb(), SharePointClient.DefaultNamespaces), ResourceStrings.fhc()));

            protected internal override int FieldTypeKind => XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgz(), SharePointClient.DefaultNamespaces), ResourceStrings.fha()).ValueAsInt;

            protected internal override bool FromBaseType => XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgy(), SharePointClient.DefaultNamespaces), ResourceStrings.ffm()).ValueAsBoolean;

            protected internal override string SourceId => XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgw(), SharePointClient.DefaultNamespaces), ResourceStrings.fgx()).Value;

            /// <summary>
            /// Each node matched by the schema expression has its string value parsed as a separate
            /// XML document, and its root attribute is read. With several matches, the last one
            /// carrying the attribute wins; with none, the result is empty. Invalid XML in a node
            /// makes LoadXml throw XmlException to the caller.
            /// </summary>
            protected internal override string Format
            {
                get
                {
                    var formatValue = string.Empty;
                    XPathNodeIterator iterator = internalNavigatorInstance.Select(ResourceStrings.fgw(), SharePointClient.DefaultNamespaces);

                    foreach (XPathNavigator navigator in iterator)
                    {
                        XmlDocument doc = new XmlDocument();
                        doc.LoadXml(navigator.ToString());
                        XmlElement root = doc.DocumentElement;
                        if (root.HasAttribute(ResourceStrings.ffq()))
                            formatValue = root.Attributes[ResourceStrings.ffq()].Value;
                    }

                    return formatValue;
                }
            }

            protected internal override bool IsPercentage
            {
                get
                {
                    var result = false;
                    XPathNodeIterator iterator = internalNavigatorInstance.Select(ResourceStrings.fgw(), SharePointClient.DefaultNamespaces);

                    foreach (XPathNavigator navigator in iterator)
                    {
                        XmlDocument doc = new XmlDocument();
                        doc.LoadXml(navigator.ToString());
                        XmlElement root = doc.DocumentElement;
                        if (root.HasAttribute(ResourceStrings.ffp()))
                        {
                            string value = root.Attributes[ResourceStrings.ffp()].Value;
                            // TryParse sets result to false for text other than true or false in
                            // any letter case. Every parsed match, including a failed parse,
                            // overwrites the previous result.
                            bool.TryParse(value, out result);
                        }
                    }

                    return result;
                }
            }

            protected internal override bool FromBaseTypeWithSourceID
            {
                get
                {
                    var from = false;
                    XPathNodeIterator iterator = internalNavigatorInstance.Select(ResourceStrings.fgw(), SharePointClient.DefaultNamespaces);

                    foreach (XPathNavigator navigator in iterator)
                    {
                        XmlDocument doc = new XmlDocument();
                        doc.LoadXml(navigator.ToString());
                        XmlElement root = doc.DocumentElement;
                        string value = string.Empty;

                        if (root.HasAttribute(ResourceStrings.ffl()))
                            value = root.Attributes[ResourceStrings.ffl()].Value;

                        // Assigned for every matched node, not only those with the attribute, so
                        // the last node decides. If an earlier node matches ffk but the last lacks
                        // the attribute, the result is false.
                        from = string.Equals(value, ResourceStrings.ffk(), StringComparison.InvariantCultureIgnoreCase);
                    }

                    return from;
                }
            }

            protected internal override string LookupField => XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgs(), SharePointClient.DefaultNamespaces), ResourceStrings.fgt()));

            protected internal override string LookupList => XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgq(), SharePointClient.DefaultNamespaces), ResourceStrings.fgr()));

            protected internal override string LookupWebId => XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgo(), SharePointClient.DefaultNamespaces), ResourceStrings.fgp()));

            protected internal override bool Hidden => XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.һ(), SharePointClient.DefaultNamespaces), ResourceStrings.Ә()).ValueAsBoolean;

            protected internal override string TermStoreId => XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgn(), SharePointClient.DefaultNamespaces), ResourceStrings.fft()));

            protected internal override string TermSetId => XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgm(), SharePointClient.DefaultNamespaces), ResourceStrings.ffu()));

            protected internal override string RelatedFieldId => XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgd(), SharePointClient.DefaultNamespaces), ResourceStrings.ffv()));

            protected internal override string Scope => XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgl(), SharePointClient.DefaultNamespaces), ResourceStrings.eiw()));

            /// <summary>
            /// Unlike its neighbours, the node is not passed through RequireNavigator; the
            /// selection result goes straight to GetValueOrEmpty.
            /// </summary>
            protected internal override string DefaultValue => XPathExtensions.GetValueOrEmpty(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgk(), SharePointClient.DefaultNamespaces));

            /// <summary>
            /// Required and the next three properties pass the same ResourceStrings member both as
            /// the XPath and as the name given to RequireNavigator.
            /// </summary>
            protected internal override bool Required => XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgj(), SharePointClient.DefaultNamespaces), ResourceStrings.fgj()).ValueAsBoolean;

            protected internal override bool AllowMultipleValues => XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgi(), SharePointClient.DefaultNamespaces), ResourceStrings.fgi()).ValueAsBoolean;

            protected internal override string BdcField => XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgh(), SharePointClient.DefaultNamespaces), ResourceStrings.fgh()));

            protected internal override string Group => XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(internalNavigatorInstance.SelectSingleNode(ResourceStrings.fgg(), SharePointClient.DefaultNamespaces), ResourceStrings.fgg()));

            #endregion

            #region Public interface methods
            /// <summary>
            /// Returns the stored clone itself. Moving the returned navigator changes the position
            /// that later property queries start from.
            /// </summary>
            public XPathNavigator GetDocument()
            {
                return internalNavigatorInstance;
            }

            #endregion
        }
        #endregion

        #region SoapFieldSource
        /// <summary>
        /// SOAP-backed source. It keeps a cloned XmlElement and reads most values as attributes on
        /// it. Term store, term set and related field IDs are instead parsed once in the
        /// constructor from annotation elements.
        /// </summary>
        private sealed class SoapFieldSource : FieldSourceBase, IDocumentSource<XmlElement>
        {
            private readonly XmlElement internalXmlDocumentInstance;
            /// <summary>
            /// Parsed from annotations for the two types checked in the constructor, and left empty
            /// otherwise.
            /// </summary>
            private string termStoreId;
            private string termSetId;
            private string relatedFieldId;

            internal SoapFieldSource(FieldDefinition definition, XmlNode xmlElement)
                : base(definition)
            {
                this.termStoreId = string.Empty;
                this.termSetId = string.Empty;
                this.relatedFieldId = string.Empty;

                // XmlNode.Clone copies the node with its children, so later edits to the caller's
                // document do not reach this source. The clone has to exist before FieldType is
                // read below. A node that is not an XmlElement leaves the field null after the as
                // cast.
                this.internalXmlDocumentInstance = (xmlElement.Clone()) as XmlElement;
                this.unresolvedChoices = new ConcurrentDictionary<string, int>();
                // Evaluated on first read. The fill-in flag is always replaced by the attribute
                // value, overriding any value parsed from annotations. Each child element's
                // trimmed text then becomes a choice, and an empty list is returned when the
                // choices element is missing.
                lazyChoiceValues = new Lazy<List<string>>(() =>
                {
                    isFillInChoice = GetBooleanAttribute(ResourceStrings.ffb());

                    List<string> choiceList = new List<string>();

                    // The string indexer returns the first child element with that name, or null.
                    var choicesElement = internalXmlDocumentInstance[ResourceStrings.ffc()];

                    if (choicesElement != null)
                    {
                        // Check if CHOICE nodes are present
                        foreach (XmlElement node in choicesElement)
                        {
                            choiceList.Add(node.InnerText.Trim());
                        }
                    }
                    return choiceList;
                });


                // Annotations are scanned and a related-field Lazy created only for the two types
                // named by etl and etk, compared ordinally.
                if (FieldType.Equals(ResourceStrings.etl()) || FieldType.Equals(ResourceStrings.etk()))
                {
                    // GetElementsByTagName searches all descendants, not just direct children.
                    // Later annotations with the same key overwrite earlier values.
                    XmlNodeList annotations = internalXmlDocumentInstance.GetElementsByTagName(ResourceStrings.ffr());

                    foreach (XmlElement annotation in annotations)
                    {
                        // Each annotation is handled in its own try, so one with a missing name or
                        // value child is logged and the rest are still read.
                        try
                        {
                            XmlElement node = annotation[ResourceStrings.dyi()];
                            XmlElement nodeValue = annotation[ResourceStrings.ffs()];

                            // Keys are compared ordinally against ResourceStrings names, and the
                            // checks are independent ifs rather than else-if.
                            if (node.InnerText == ResourceStrings.fft())
                                termStoreId = nodeValue.InnerText.Trim();
                            if (node.InnerText == ResourceStrings.ffu())
                                termSetId = nodeValue.InnerText.Trim();
                            if (node.InnerText == ResourceStrings.ffv())
                                relatedFieldId = nodeValue.InnerText.Trim();
                            // Boolean.TryParse sets the flag to false when the text does not
                            // parse, replacing any earlier value.
                            if (node.InnerText == ResourceStrings.ffw())
                                Boolean.TryParse(nodeValue.InnerText.Trim(), out isFillInChoice);
                            if (node.InnerText == ResourceStrings.ffx())
                                Boolean.TryParse(nodeValue.InnerText.Trim(), out isEnterpriseKeyword);
                        }
                        catch (Exception ex)
                        {
                            LogHost.GetInstance().WriteError(Guid.Empty, ResourceStrings.ffy(), ResourceStrings.ffz(), new string[] { ex.Message });
                        }
                    }

                    if (isEnterpriseKeyword)
                    {
                        LogHost.GetInstance().WriteLine(Guid.Empty, ResourceStrings.fga(), ResourceStrings.fgb(), new string[] { ResourceStrings.fgc(), InternalName, FieldType });
                    }

                    // relatedFieldId is read when the Lazy runs, after the constructor has
                    // finished parsing annotations. An empty ID is passed to GetFieldByName
                    // unchanged.
                    this.lazyRelatedField = new Lazy<FieldDefinition>(()
                       => owner.internalListInstance.GetFieldByName(relatedFieldId)
                    );
                }

                // OuterXml gives the element's own markup, which
                // CreateBusinessDataFieldInitializers parses for its attributes.
                CreateBusinessDataFieldInitializers(internalXmlDocumentInstance.OuterXml);
            }

            #region Private overriden properties

            /// <summary>
            /// The attribute readers below go through GetAttributeOrWarn on every call; nothing is
            /// cached.
            /// </summary>
            protected internal override string InternalName => XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, ResourceStrings.dyi());

            protected internal override string Format => XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, ResourceStrings.ffq());

            protected internal override bool IsPercentage
            {
                get
                {
                    var value = XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, ResourceStrings.ffp());
                    bool boolValue = false;
                    return bool.TryParse(value, out boolValue) && boolValue;
                }
            }

            protected internal override int CurrencyLocaleId
            {
                get
                {
                    int localeId = 0;

                    var value = XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, ResourceStrings.ffo());

                    // Any value that int.TryParse rejects yields 1033, whereas the REST source
                    // falls back to 0.
                    if (int.TryParse(value, out localeId))
                        return localeId;
                    else
                        return /* default */ 1033;
                }
            }

            protected internal override string DisplayName => XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, ResourceStrings.fcm());

            protected internal override string StaticName => XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, ResourceStrings.ffn());

            protected internal override string ID => XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, ResourceStrings.dyp());

            protected internal override string FieldType => XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, ResourceStrings.fco());

            protected internal override int FieldTypeKind
            {
                get
                {
                    var fieldType = FieldType;
                    var fieldTypeKind = Microsoft.SharePoint.Client.FieldType.Error;
                    // Derived from the type name rather than read from the document. Enum.TryParse
                    // maps a name such as "Text" to the client FieldType member and returns its
                    // integer value. Matching is case-sensitive, numeric strings are also
                    // accepted, and anything else gives -1.
                    if (Enum.TryParse<Microsoft.SharePoint.Client.FieldType>(fieldType, out fieldTypeKind))
                        return (int)fieldTypeKind;
                    else /* default */
                        return -1;
                }
            }

            protected internal override bool FromBaseType => GetBooleanAttribute(ResourceStrings.ffm());

            protected internal override string SourceId => XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, ResourceStrings.ffl());

            /// <summary>
            /// Computed from SourceId with a case-insensitive comparison, whereas the REST source
            /// reads the attribute from the parsed schema.
            /// </summary>
            protected internal override bool FromBaseTypeWithSourceID => string.Equals(SourceId, ResourceStrings.ffk(), StringComparison.InvariantCultureIgnoreCase);

            protected internal override bool ReadOnlyField => GetBooleanAttribute(ResourceStrings.ffj());

            protected internal override string LookupField => XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, ResourceStrings.ffi());

            protected internal override string LookupList => XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, ResourceStrings.elf());

            protected internal override string LookupWebId => XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, ResourceStrings.ffh());

            protected internal override bool Hidden => GetBooleanAttribute(ResourceStrings.Ә());

            protected internal override string TermStoreId => termStoreId;

            protected internal override string TermSetId => termSetId;

            protected internal override string RelatedFieldId => relatedFieldId;

            /// <summary>
            /// This source has no scope value and always returns an empty string.
            /// </summary>
            protected internal override string Scope => string.Empty;

            protected internal override string DefaultValue
            {
                get
                {
                    // The indexer returns only an element with that name, so the name check passes
                    // whenever the element exists. InnerText is returned untrimmed.
                    XmlElement defaultValueElement = internalXmlDocumentInstance[ResourceStrings.eoc()];
                    if (defaultValueElement != null && defaultValueElement.Name == ResourceStrings.eoc())
                        return defaultValueElement.InnerText;
                    else /* default */
                        return string.Empty;
                }
            }

            protected internal override bool Required => GetBooleanAttribute(ResourceStrings.ffg());

            protected internal override bool AllowMultipleValues => GetBooleanAttribute(ResourceStrings.fff());

            protected internal override string BdcField => XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, ResourceStrings.ffe());

            protected internal override string Group => XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, ResourceStrings.ffd());

            #endregion

            #region Private helper properties - SoapFieldSource

            /// <summary>
            /// bool.TryParse accepts true or false in any letter case, with surrounding whitespace,
            /// so "TRUE" gives true while "1" or any other text gives false.
            /// </summary>
            private bool GetBooleanAttribute(string indicator)
            {
                var result = false;
                var value = XmlElementExtensions.GetAttributeOrWarn(internalXmlDocumentInstance, indicator);
                if (bool.TryParse(value, out result))
                    return result;
                else /* default */
                    return false;
            }
            #endregion

            #region Public interface methods

            /// <summary>
            /// Returns the stored clone itself, so edits made through it change what later property
            /// reads see.
            /// </summary>
            public XmlElement GetDocument()
            {
                return internalXmlDocumentInstance;
            }

            #endregion
        }
        #endregion

        /// <summary>
        /// Implemented with XPathNavigator by the REST source and with XmlElement by the SOAP
        /// source. GetSourceDocument chooses between them through its type argument.
        /// </summary>
        internal interface IDocumentSource<T> where T : class
        {
            T GetDocument();
        }
        #endregion
    }
}
