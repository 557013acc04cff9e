/*
 * Comparison operators for query criteria, numbered explicitly from 0 (Eq) to 10
 * (DateRangesOverlap).
 */
namespace Pelvera.SPListX.Exporting.Model
{
    public enum CriteriaType
    {
        Eq = 0,
        Neq = 1,
        Gt = 2,
        Geq = 3,
        Lt = 4,
        Leq = 5,
        IsNull = 6,
        IsNotNull = 7,
        BeginsWith = 8,
        Contains = 9,
        DateRangesOverlap = 10,
    }
}
