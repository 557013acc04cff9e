/*
 * Licence types; ProductInfo and UsageCounter compare against Eval and NFRLicense.
 */
namespace Pelvera.SPListX {
    /// <summary>Different license types.</summary>
    public enum EvalTypeEnum : int {
        Expired = 0,
        
        /// <summary>
        /// The only type whose uses UsageCounter counts.
        /// </summary>
        Eval = 1,
        
        Full = 2,
        
        NFRLicense = 3,
        
        MultiServer = 4,
        
        Consulting = 5,
    }
}
