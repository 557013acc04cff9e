/*
 * Adds nothing to PayloadArgs; it only passes the payload on to the base constructor.
 */
namespace App.Serialization
{
    public class PayloadLoadedArgs : PayloadArgs
    {
        public PayloadLoadedArgs(PayloadData payload)
            : base(payload)
        {
        }
    }
}
