/*
 * Wraps four events behind Raise methods so callers can fire them with plain values. The message
 * overloads build a MessageEventArgs, the pair raise builds a PairEventArgs, and the flag and
 * loaded raises pass a bool straight through. Each raise invokes its event field directly, so at
 * least one handler must be subscribed before calling; otherwise the field is null and the call
 * throws NullReferenceException. Handlers run synchronously on the calling thread.
 */
namespace App.Core
{
    /// <summary>
    /// Class:          EventPublisher
    /// Description:    Raises the message, flag, loaded and pair events
    /// </summary>
    public class EventPublisher
    {
        public event TaskStatusEventHandler MessageReceived;

        public event CancelAllowedChangedHandler FlagChanged;

        public event MarqueeChangedHandler LoadedChanged;

        public event ActivityLogEventHandler PairReceived;

        public void RaiseMessageReceived(string strName, string strValue)
        {
            MessageReceived(this, new MessageEventArgs(strName, strValue));
        }

        public void RaiseMessageReceived(string strName, string strValue, int nCode)
        {
            MessageReceived(this, new MessageEventArgs(strName, strValue, nCode));
        }

        public void RaiseMessageReceived(string strCategory, string strName, string strValue, int nCode)
        {
            MessageReceived(this, new MessageEventArgs(strCategory, strName, strValue, nCode));
        }

        public void RaiseMessageReceived(string strCategory, string strName, string strValue, int nCode, int nFlags,
                                         ulong lValue1, ulong lValue2, ulong lValue3, ulong lValue4, ulong lValue5)
        {
            // Passes the values in order, so subscribers read FourthValue=lValue1,
            // ThirdValue=lValue2, FirstValue=lValue3, SecondValue=lValue4 and
            // SeventhValue=lValue5.
            MessageReceived(this, new MessageEventArgs(strCategory, strName, strValue, nCode, nFlags,
                                                       lValue1, lValue2, lValue3, lValue4, lValue5));
        }

        public void RaiseMessageReceived(string strCategory, string strName, string strValue, int nCode, int nFlags,
                                         ulong lValue1, ulong lValue2, ulong lValue3, ulong lValue4, ulong lValue5,
                                         ulong lValue6, ulong lValue7)
        {
            // The constructor receives lValue3, lValue4, lValue1, lValue2 and then lValue5 to
            // lValue7, so subscribers read FirstValue=lValue5, SecondValue=lValue6,
            // ThirdValue=lValue2, FourthValue=lValue1, FifthValue=lValue3, SixthValue=lValue4 and
            // SeventhValue=lValue7.
            MessageReceived(this, new MessageEventArgs(strCategory, strName, strValue, nCode, nFlags,
                                                       lValue3, lValue4, lValue1, lValue2, lValue5,
                                                       lValue6, lValue7));
        }

        public void RaiseFlagChanged(bool bValue)
        {
            FlagChanged(this, bValue);
        }

        public void RaiseLoadedChanged(bool bValue)
        {
            LoadedChanged(this, bValue);
        }

        public void RaisePairReceived(string strKey, string strText)
        {
            PairReceived(this, new PairEventArgs(strKey, strText));
        }
    }
}
