/*
 * Comparison operators a filter criterion can use: equality, ordering, null tests, text matches
 * and date-range overlap.
 */
namespace Pelvera.XPlica.Exporting.Model
{
    public enum CriteriaType
    {
        Eq,
        Neq,
        Gt,
        Geq,
        Lt,
        Leq,
        IsNull,
        IsNotNull,
        BeginsWith,
        Contains,
        DateRangesOverlap
    }
}
