/*
 * Base event data that holds a PayloadData, set once in the constructor and exposed read-only; it
 * has no cancel flag.
 */
namespace App.Serialization
{
    public class PayloadArgs
    {
        private PayloadData payload;

        public PayloadArgs(PayloadData payload)
        {
            this.payload = payload;
        }

        public PayloadData Payload
        {
            get { return payload; }
        }
    }
}
