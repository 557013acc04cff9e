namespace Pelvera.DocKIT
{
    /// <summary>
    /// Licence type of the product (<see cref="Product.EvalType"/>) and the evaluation limits that callers test.
    /// </summary>
    public enum EvalTypeEnum
    {
        Expired = 0,
        Eval = 1,
        Full = 2,
        NFRLicense = 3,
        MultiServer = 4,
        Consulting = 5,
        DatesAndContentType = 6,
        AllMetadata = 7
    }
}
