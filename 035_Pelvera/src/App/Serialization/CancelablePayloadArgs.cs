/*
 * Event data that carries a PayloadData fixed at construction and lets a handler cancel the action
 * by setting the inherited Cancel flag.
 */
using System.ComponentModel;

namespace App.Serialization
{
    public class CancelablePayloadArgs : CancelEventArgs
    {
        private PayloadData payload;

        private CancelablePayloadArgs()
        {
        }

        public CancelablePayloadArgs(PayloadData payload)
        {
            this.payload = payload;
        }

        public PayloadData Payload
        {
            get { return payload; }
        }
    }
}
