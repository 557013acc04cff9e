/*
 * Event data with the same shape as CancelablePayloadArgs: it holds a PayloadData set once in the
 * constructor, and a handler can set the inherited Cancel flag to stop the action.
 */
using System.ComponentModel;

namespace App.Serialization
{
    public class CancelableSaveArgs : CancelEventArgs
    {
        private PayloadData payload;

        private CancelableSaveArgs()
        {
        }

        public CancelableSaveArgs(PayloadData payload)
        {
            this.payload = payload;
        }

        public PayloadData Payload
        {
            get { return payload; }
        }
    }
}
