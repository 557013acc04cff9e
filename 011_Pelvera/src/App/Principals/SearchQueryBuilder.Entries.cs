// SearchQueryBuilder (another version) builds and reads RuleInfo/SubRuleInfo under the names RuleEntry/UserFieldSubRule
// (aliases in the csproj) and reads their fields under hashed names: these are those names for the same fields.
namespace Pelvera.SharePoint.Core
{
    public partial class RuleInfo
    {
        internal SubRuleInfo xf { get => SubRule; set => SubRule = value; }
    }

    public partial class SubRuleInfo
    {
    }
}
