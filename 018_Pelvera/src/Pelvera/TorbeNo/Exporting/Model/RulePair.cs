/*
 * Describes one source-to-target pairing for XML serialization: two attributes name the pair, four
 * lists hold migration rules for the web, list, folder and item levels, and field name lists,
 * settings objects and a basic-filter flag follow as elements. Every member starts non-null, so a
 * new pair serializes with empty lists and default settings.
 */
namespace Pelvera.TorbeNo.Exporting.Model
{
    using System.Collections.Generic;
    using System.Xml.Serialization;

    [XmlType("RulePair", Namespace = "http://schemas.pelvera.com/torbeno2010/rulepair/")]
    public class RulePair
        {
            [XmlAttribute]
            public string source = "";

            [XmlAttribute]
            public string target = "";
       
            /// <summary>
            /// The web, list and folder arrays reuse the array name for each entry, while item
            /// entries are named ItemMetadataRule; renaming any of these changes the XML layout.
            /// </summary>
            [XmlArray("WebMetadataRules"), XmlArrayItem("WebMetadataRules")]
            public List<MigrationRules> WebMetadataRules = new List<MigrationRules>();

            [XmlArray("ListMetadataRules"), XmlArrayItem("ListMetadataRules")]
            public List<MigrationRules> ListMetadataRules = new List<MigrationRules>();

            [XmlArray("FolderMetadataRules"), XmlArrayItem("FolderMetadataRules")]
            public List<MigrationRules> FolderMetadataRules = new List<MigrationRules>();

            [XmlArray("ItemMetadataRules"), XmlArrayItem("ItemMetadataRule")]
            public List<MigrationRules> ItemMetadataRules = new List<MigrationRules>();

			[XmlArray("FieldNameCollection"), XmlArrayItem("FieldName")]
			public List<FieldNameCollection> FieldNameCollection = new List<FieldNameCollection>();
            
            [XmlElement]
            public WebRuleSettings WebRuleSettings = new WebRuleSettings();

            [XmlElement]
            public ListRuleSettings ListRuleSettings = new ListRuleSettings();

            [XmlElement]
            public FolderRuleSettings FolderRuleSettings = new FolderRuleSettings();

            [XmlElement]
            public ItemRuleSettings ItemRuleSettings = new ItemRuleSettings();
            /// <summary>
            /// Defaults to true, so a document without this element deserializes with the flag set.
            /// </summary>
            [XmlElement]
            public bool IsBasicFilter = true;

            /// <summary>
            /// XmlSerializer needs this public parameterless constructor to build instances.
            /// </summary>
            public RulePair()
            {
                this.source = "";
                this.target = "";
            }

            public RulePair(string source, string target)
            {
                this.source = source;
                this.target = target;
            }
        }
    }
