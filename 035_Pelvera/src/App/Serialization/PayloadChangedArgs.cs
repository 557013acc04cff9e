/*
 * Adds nothing to PayloadArgs; it only passes the payload on to the base constructor.
 */
namespace App.Serialization
{
    public class PayloadChangedArgs : PayloadArgs
    {
        public PayloadChangedArgs(PayloadData payload)
            : base(payload)
        {
        }
    }
}
