using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Security;

namespace Pelvera.SharePoint.Core
{
    #region PUBLIC STRUCTS / CLASSES

    /// <summary>
    /// SearchRules structure holds the dependent on search rules.
    /// </summary>
    /// 
    [System.Xml.Serialization.XmlType("SearchRuleSettings")]
    public class SearchRules
    {
        /// <summary>
        /// Root settings saved to XML as SearchRuleSettings. Simple values are written as
        /// attributes and the lists as wrapped element arrays; fields with default values are
        /// restored to those defaults when missing from the XML.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public ScopeLevel searchScopeLevel;
        /// <summary>
        /// scope defines the scope of the search.
        /// </summary>
        /// 
        [System.Xml.Serialization.XmlAttribute]
        public string Scope=string.Empty;
        [System.Xml.Serialization.XmlAttribute]
        public bool EnableStemming;
        [System.Xml.Serialization.XmlAttribute]
        public string AnyKeyword=string.Empty;
        [System.Xml.Serialization.XmlAttribute]
        public string NoneOfTheseWords=string.Empty;
        [System.Xml.Serialization.XmlAttribute]
        public string AllKeywords=string.Empty;
        [System.Xml.Serialization.XmlAttribute]
        public string ExactPhrase=string.Empty;
        /// <summary>
        /// Element names in the XML come from these attributes, so renaming a field leaves saved
        /// files readable, but changing these names does not.
        /// </summary>
        [System.Xml.Serialization.XmlArray("ManagedProperties")]
        [System.Xml.Serialization.XmlArrayItem("ManagedProperty")]
        public List<ManagedProperties> CustomProperties=new List<ManagedProperties>();
        [System.Xml.Serialization.XmlArray("Rules")]
        [System.Xml.Serialization.XmlArrayItem("Rule")]
        public List<Rules> Rules=new List<Rules>();
        [System.Xml.Serialization.XmlArray("SearchFieldCollection")]
        [System.Xml.Serialization.XmlArrayItem("SearchField")]
        public List<FieldCollection> CustomFields=new List<FieldCollection>();
        /// <summary>
        /// Whole-set default is all results, while IncludeHighDefinitionResults defaults to false
        /// here though Query defaults it to true.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public SearchResultType SearchResultsType=SearchResultType.AllResults;
        /// <summary>
        /// Defaults to true, matching implicit AND in Query, so keywords combine unless set
        /// otherwise.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public bool AndFilter = true;
        [System.Xml.Serialization.XmlAttribute]
        public bool IgnoreAllNoiseQuery;
        [System.Xml.Serialization.XmlAttribute]
        public SearchEnumerationLevel SearchEnumeration = SearchEnumerationLevel.ItemsOnly;
        /// <summary>
        /// The XML serializer needs a public parameterless constructor on each list item type,
        /// which is why every item class below keeps one.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public bool TrimDuplicates = true;
        [System.Xml.Serialization.XmlAttribute]
        public bool IncludeRelevanceResults = true;
        [System.Xml.Serialization.XmlAttribute]
        public bool IncludeSpecialTermResults = true;
        [System.Xml.Serialization.XmlAttribute]
        public bool IncludeHighDefinitionResults;
        [System.Xml.Serialization.XmlAttribute]
        public bool KeywordSearch = true;
        /// <summary>
        /// SearchType specifies which search operation to perform.
        /// </summary>
        /// 
        [System.Xml.Serialization.XmlAttribute]
        public SearchMethod SearchType;
        /// <summary>
        /// start at specifies starting page of the result set.
        /// </summary>
        /// 
        [System.Xml.Serialization.XmlAttribute]
        public int startAt = 1;
        /// <summary>
        /// rowlimit specifies number of records to fetch at a time
        /// </summary>
        /// 
        [System.Xml.Serialization.XmlAttribute]
        public int rowLimit = 100;
        /// <summary>
        /// enabling this property results in storing the content in cache to speedup the search
        /// </summary>
        /// 
        [System.Xml.Serialization.XmlAttribute]
        public bool EnableSearchBuffering = true;
        /// <summary>
        /// webUrl holds the url of the search service.
        /// </summary>
        /// 
        [System.Xml.Serialization.XmlAttribute]
        public string WebUrl=string.Empty;
        /// <summary>
        /// Each entry pairs a property with an operator and value; the logical operator joins it to
        /// the entry before it.
        /// </summary>
        [System.Xml.Serialization.XmlArray("SearchPropertyCollection")]
        [System.Xml.Serialization.XmlArrayItem("SearchProperty")]
        public List<PropertyCollection> PropertyCollection=new List<PropertyCollection>();
    }

    /// <summary>
    /// Rules structure custom structure for binary comparison.
    /// </summary>
    /// 

    [System.Xml.Serialization.XmlType("Rules")]
    public class Rules
    {
        /// <summary>
        /// Constructor to initilize the fields of the structure.
        /// </summary>
        /// 
        public Rules(string displayRule, string internalRule)
        {
            // No checks are made, so null display or internal names are kept as given.
            this.DisplayRule = displayRule;
            this.InternalRule = internalRule;
        }

        /// <summary>
        /// DisplayRule holds the predefined names of the rules.
        /// </summary>
        /// 
        [System.Xml.Serialization.XmlAttribute]
        public string DisplayRule;
        /// <summary>
        /// intrenalRule holds the field/managed properties internal names.
        /// </summary>
        /// 
        [System.Xml.Serialization.XmlAttribute]
        public string InternalRule;
        /// <summary>
        /// subRules holds the sub rules.
        /// </summary>
        /// 
        [System.Xml.Serialization.XmlElement]
        public SubRules subRules;
        /// <summary>
        /// Default constructor.
        /// </summary>
        /// 
        public Rules()
        {
            // Used by the XML serializer; empty strings instead of null keep unset attributes out
            // of the output.
            DisplayRule = string.Empty;
            InternalRule = string.Empty;
        }
    }
    /// <summary>
    /// A single condition under a Rules entry; all parts are text, so the operator and relation are
    /// not checked against any fixed set.
    /// </summary>
    [System.Xml.Serialization.XmlType("SubRules")]
    public class SubRules
    {  
        [System.Xml.Serialization.XmlAttribute]
        public string DisplayName;
        [System.Xml.Serialization.XmlAttribute]
        public string InternalName;
        [System.Xml.Serialization.XmlAttribute]
        public string RuleOperator;
        [System.Xml.Serialization.XmlAttribute]
        public string Value;
        [System.Xml.Serialization.XmlAttribute]
        public string type;
        [System.Xml.Serialization.XmlAttribute]
        public string Relation;
        /// <summary>
        /// Creates new instance of SubRules with all the properties loaded.
        /// </summary>
        /// 
        public SubRules()
        {
            // Every field starts empty so an unset value writes nothing rather than failing.
            DisplayName = "";
            InternalName = "";
            RuleOperator = "";
            Value = "";
            Relation = "";
            type = "";
        }

        /// <summary>
        /// Creates new instance of SubRules with properties passed as parameters.
        /// </summary>
        /// 
        public SubRules(string displayName, string internalName,string ruleOperator,string value,string type,string relation)
        {
            DisplayName = displayName;
            InternalName = internalName;
            RuleOperator=ruleOperator;
            Value = value;
            this.type = type;
            Relation = relation;
        }
    }
    /// <summary>
    /// The XML type name is spelt as it stands; saved files depend on it, so it must not be
    /// corrected alone.
    /// </summary>
    [System.Xml.Serialization.XmlType("ManagedPropeties")]
    public class ManagedProperties
    {
        [System.Xml.Serialization.XmlAttribute]
        public string PropertyName = string.Empty;
        [System.Xml.Serialization.XmlAttribute]
        public string PropertyType;

        public ManagedProperties()
        {
            PropertyName = "";
            PropertyType = "";
        }
        public ManagedProperties(string propertyName, string propertyType)
        {
            PropertyName = propertyName;
            PropertyType = propertyType;
        }
    }

    /// <summary>
    /// First constructor argument is the logical operator, not a name, despite the parameter being
    /// called name.
    /// </summary>
    [System.Xml.Serialization.XmlType("PropertyCollection")]
    public class PropertyCollection
    {
        [System.Xml.Serialization.XmlAttribute]
        public string locgicalOpertor;
        [System.Xml.Serialization.XmlElement]
        public PropertyInfo propertyInfo;
        /// <summary>
        /// value holds the value of the field which we specify through combobox or textbox.
        /// </summary>
        /// 
        [System.Xml.Serialization.XmlAttribute]
        public string value;
        [System.Xml.Serialization.XmlAttribute]
        public string operatorName;

        public PropertyCollection()
        {
            locgicalOpertor = "";
            // No property info by default; the element is then left out of the XML and must be
            // checked for null after loading.
            propertyInfo = null;
            value = "";
            operatorName="";
        }
        public PropertyCollection(string name, PropertyInfo info, string uservalue,string opera)
        {
            locgicalOpertor = name;
            propertyInfo = info;
            value = uservalue;
            operatorName = opera;
        }
    }

    [System.Xml.Serialization.XmlType("FieldCollection")]
    public class FieldCollection
    {
        [System.Xml.Serialization.XmlAttribute]
        public string FieldName;
        [System.Xml.Serialization.XmlAttribute]
        public string FieldType;

        public FieldCollection()
        {
            FieldName = "";
            FieldType = "";
        }
        public FieldCollection(string propertyName, string propertyType)
        {
            FieldName = propertyName;
            FieldType = propertyType;
        }
    }

    /// <summary>
    /// Describes where a searchable property comes from; defaults to system fields when the XML
    /// omits PropertyFrom.
    /// </summary>
    [System.Xml.Serialization.XmlType("PropertyInfo")]
    public class PropertyInfo
    {
               
        [System.Xml.Serialization.XmlAttribute]
        public string PropertyDisplayName = string.Empty;
         /// <summary>
        /// property internal name specifies the name of the property.
        /// </summary>
        /// 
      
        [System.Xml.Serialization.XmlAttribute]
        public string PropertyInternalName = string.Empty;
        /// <summary>
        /// property type signifies the type of the property like field/managed property or preknown property type.
        /// </summary>
        /// 
      
        [System.Xml.Serialization.XmlAttribute]
        public string PropertyType= string.Empty;
        /// <summary>
        /// property from signifies the location of the property whether its from special type or managed type. 
        /// </summary>
        /// 
       
        [System.Xml.Serialization.XmlAttribute]
        public PropertyComeFrom PropertyFrom = PropertyComeFrom.SharePointSystemFields;
        /// <summary>
        /// Default constructor.
        /// </summary>
        /// 
        public PropertyInfo()
        {
            PropertyDisplayName = string.Empty;
            PropertyInternalName = string.Empty;
            PropertyType = string.Empty;
            PropertyFrom = PropertyComeFrom.SharePointSystemFields;
        }
        /// <summary>
        /// parameterized constructor to intialize all the field with the value specified.
        /// </summary>
        /// 
        public PropertyInfo(string propertyDisplayName, string propertyInternalName, string propertyType, PropertyComeFrom propertyComeFrom)
        {
            PropertyDisplayName = propertyDisplayName;
            PropertyInternalName = propertyInternalName;
            PropertyType = propertyType;
            PropertyFrom = propertyComeFrom;
        }

    }
    /// <summary>
    /// Not marked for XML; used in memory to build rules before they become Rules and SubRules.
    /// </summary>
    public partial class RuleInfo
    {
        public string DisplayRule;
        public string InternalRule;
        public string RuleOperator;
        public string FieldValue;
        public string FieldType;
        public string Relation;
        public string FieldName;
        public SubRuleInfo SubRule;
        /// <summary>
        /// This form leaves the operator, value and SubRule null.
        /// </summary>
        public RuleInfo(string displayName,string PropertyName)
        {
            DisplayRule = displayName;
            InternalRule=PropertyName;
        }
        public RuleInfo(string displayName, string internalName, string ruleOperator,string fieldValue,string fieldName,string fieldType,string relationalOperator)
        {
            DisplayRule = displayName;
            InternalRule=internalName;
            RuleOperator = ruleOperator;
            FieldValue = fieldValue;
            FieldType = fieldType;
            Relation=relationalOperator;
            FieldName=fieldName;
            // The sub rule copies the same values, taking Relation after it is assigned; FieldName
            // is not passed on.
            SubRule = new SubRuleInfo(displayName,internalName,ruleOperator,fieldValue,fieldType,Relation);
        }


    }

    public partial class SubRuleInfo
    {
        public string DisplayName;
        public string InternalName;
        public string RuleOperator;
        public string Value;
        public string Type;
        public string Relation;
        public SubRuleInfo(string displayName, string internalName, string ruleOperator, string fieldValue, string fieldType, string relationalOperator)
        {
            DisplayName = displayName;
            InternalName = internalName;
            RuleOperator = ruleOperator;
            Value = fieldValue;
            Type = fieldType;
            Relation = relationalOperator;
        }
    }
    #endregion
}
