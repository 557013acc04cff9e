// Missing from the first commit: the two holders SearchQueryBuilder builds and reads, written from
// its calls (member names as it uses them). A RuleEntry carries one rule's display and internal
// text, and the sub-rule of a user-defined field that becomes the rule's SubRules.
namespace App.Principals
{
    public sealed class RuleEntry
    {
        /// <summary>Display text of the rule.</summary>
        internal readonly string xa;

        /// <summary>Internal (query) text of the rule.</summary>
        internal readonly string vTVfa;

        /// <summary>Sub-rule of a user-defined field, or null.</summary>
        internal UserFieldSubRule xf;

        internal RuleEntry(string displayRule, string internalRule)
        {
            xa = displayRule;
            vTVfa = internalRule;
        }
    }

    public sealed class UserFieldSubRule
    {
        internal readonly string xg;      // display name
        internal readonly string V5SPPZ;  // internal name
        internal readonly string xh;      // operator
        internal readonly string wcGBFZ;  // value
        internal readonly string xi;      // field type
        internal readonly string xj;      // logical operator joining it

        internal UserFieldSubRule(string displayName, string internalName, string ruleOperator, string value, string type, string relation)
        {
            xg = displayName;
            V5SPPZ = internalName;
            xh = ruleOperator;
            wcGBFZ = value;
            xi = type;
            xj = relation;
        }
    }
}
