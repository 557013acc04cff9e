/*
 * One sub-condition of a rule: display and internal column names, an operator, a value, a type and
 * a relation, all stored as plain-text XML attributes with no check on their content. DeleteRules
 * and UpdateRules each hold one of these as their SubRules element.
 */
using System;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [XmlType(TypeName = "MetadataSubRule",
             Namespace = "http://schemas.docs.example/DocKIT2010/subrule/")]
    public class MetadataSubRules
    {
        [XmlAttribute]
        public string DisplayName = "";

        [XmlAttribute]
        public string InternalName = "";

        [XmlAttribute]
        public string Operator = "";

        [XmlAttribute]
        public string Value = "";

        [XmlAttribute]
        public string Type = "";

        [XmlAttribute]
        public string Relation = "";


        public MetadataSubRules()
        {
            this.DisplayName = "";
            this.InternalName = "";
            this.Operator = "";
            this.Value = "";
            this.Type = "";
            this.Relation = "";
        }

        /// <summary>
        /// Stores each argument as given, with no trimming or validation; oper, val and rel map to
        /// Operator, Value and Relation.
        /// </summary>
        public MetadataSubRules(string displayname, string internalname,
            string oper, string val, string type, string rel)
        {
            this.DisplayName = displayname;
            this.InternalName = internalname;
            this.Operator = oper;
            this.Value = val;
            this.Type = type;
            this.Relation = rel;
        }
    }
}
