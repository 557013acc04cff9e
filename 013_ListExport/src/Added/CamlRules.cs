// Missing CAML query nodes that CamlRuleBuilder composes (RuleExpression: one comparison on a field;
// RuleGroup: And/Or of two or more rules; CompositeRule: the result of a group). ToCaml() gives the node's
// CAML text, which the builder wraps in its Where element. The builder hands one kind where the other is
// declared, so each converts to the other.
using System.Text;
using System.Web;

namespace App.ExportFilters
{
    public class CompositeRule
    {
        private readonly string caml;

        public CompositeRule(string caml)
        {
            this.caml = caml ?? string.Empty;
        }

        /// <summary>The CAML text of the node.</summary>
        public string ToCaml()
        {
            return caml;
        }

        public override string ToString()
        {
            return caml;
        }

        /// <summary>Both rules (And), as the engine ListExporter joins two rule groups.</summary>
        public static CompositeRule AndRules(CompositeRule first, CompositeRule second) { return RuleGroup.JoinAnd(new[] { first, second }); }
        /// <summary>Either rule (Or).</summary>
        public static CompositeRule OrRules(CompositeRule first, CompositeRule second) { return RuleGroup.JoinOr(new[] { first, second }); }

        public static implicit operator RuleExpression(CompositeRule rule)
        {
            return rule == null ? null : new RuleExpression(rule.caml);
        }
    }

    public class RuleExpression
    {
        private readonly string caml;

        public RuleExpression(string caml)
        {
            this.caml = caml ?? string.Empty;
        }

        public string ToCaml()
        {
            return caml;
        }

        public override string ToString()
        {
            return caml;
        }

        public static implicit operator CompositeRule(RuleExpression rule)
        {
            return rule == null ? null : new CompositeRule(rule.caml);
        }

        private static RuleExpression Compare(string op, string fieldName, string fieldType, string value)
        {
            var sb = new StringBuilder();
            sb.Append('<').Append(op).Append('>');
            sb.Append("<FieldRef Name=\"").Append(HttpUtility.HtmlAttributeEncode(fieldName)).Append("\" />");
            sb.Append("<Value Type=\"").Append(HttpUtility.HtmlAttributeEncode(string.IsNullOrEmpty(fieldType) ? "Text" : fieldType)).Append("\">");
            sb.Append(value);
            sb.Append("</Value></").Append(op).Append('>');
            return new RuleExpression(sb.ToString());
        }

        private static RuleExpression Unary(string op, string fieldName)
        {
            return new RuleExpression("<" + op + "><FieldRef Name=\"" + HttpUtility.HtmlAttributeEncode(fieldName) + "\" /></" + op + ">");
        }

        /// <summary>Equal.</summary>
        public static RuleExpression Eq(string fieldName, string fieldType, string value) { return Compare("Eq", fieldName, fieldType, value); }
        /// <summary>Less than.</summary>
        public static RuleExpression Lt(string fieldName, string fieldType, string value) { return Compare("Lt", fieldName, fieldType, value); }
        /// <summary>Greater than.</summary>
        public static RuleExpression GreaterThan(string fieldName, string fieldType, string value) { return Compare("Gt", fieldName, fieldType, value); }
        /// <summary>Less than or equal (upper bound of a date range).</summary>
        public static RuleExpression bq(string fieldName, string fieldType, string value) { return Compare("Leq", fieldName, fieldType, value); }
        /// <summary>Greater than or equal (lower bound of a date range).</summary>
        public static RuleExpression bp(string fieldName, string fieldType, string value) { return Compare("Geq", fieldName, fieldType, value); }
        /// <summary>Not equal.</summary>
        public static RuleExpression bo(string fieldName, string fieldType, string value) { return Compare("Neq", fieldName, fieldType, value); }
        /// <summary>Contains.</summary>
        public static RuleExpression Contains(string fieldName, string fieldType, string value) { return Compare("Contains", fieldName, fieldType, value); }
        /// <summary>Begins with.</summary>
        public static RuleExpression bs(string fieldName, string fieldType, string value) { return Compare("BeginsWith", fieldName, fieldType, value); }
        /// <summary>Is null.</summary>
        public static RuleExpression br(string fieldName) { return Unary("IsNull", fieldName); }
        /// <summary>Is not null.</summary>
        public static RuleExpression IsNotNull(string fieldName) { return Unary("IsNotNull", fieldName); }
    }

    public static class RuleGroup
    {
        private static CompositeRule Join(string op, CompositeRule[] rules)
        {
            // CAML joins take two operands: more are nested from the left.
            string caml = rules[0] == null ? string.Empty : rules[0].ToCaml();
            for (int i = 1; i < rules.Length; i++)
            {
                string next = rules[i] == null ? string.Empty : rules[i].ToCaml();
                caml = caml.Length == 0 ? next : "<" + op + ">" + caml + next + "</" + op + ">";
            }
            return new CompositeRule(caml);
        }

        /// <summary>And.</summary>
        public static CompositeRule JoinAnd(CompositeRule[] rules) { return Join("And", rules); }
        /// <summary>Or.</summary>
        public static CompositeRule JoinOr(CompositeRule[] rules) { return Join("Or", rules); }
    }

    public partial class CamlRuleBuilder
    {
        private static RemoteSiteModel.ListNode currentWeb;
    }
}
