/*
 * Each Raise method builds its argument object and fires the matching event synchronously on the
 * calling thread. The MessageLogged overloads differ only in how much progress detail they pass to
 * LogMessageArgs. The smallest passes a message and log path; the largest adds iteration counts
 * and success, fail, skip and retry totals. KeyValueEntry is a separate struct that pairs a key
 * with a value.
 */
using System;
namespace  App.Serialization
{
    public class ImportEvents
    {
        public event ActivityEntryHandler MessageLogged;
        public void RaiseMessageLogged(System.String _message, string _fullLogPath)
        {
            // A handler must be subscribed before any Raise call, because each event is invoked
            // directly.
            MessageLogged(this, new LogMessageArgs(_message, _fullLogPath));
        }

        public void RaiseMessageLogged(System.String _message, string _fullLogPath, System.Int32 _currentCount)
        {
            MessageLogged(this, new LogMessageArgs(_message, _fullLogPath, _currentCount));
        }

        public void RaiseMessageLogged(System.String _message, string _fullLogPath, System.String _requestKey, System.Int32 _currentSize)
        {
            MessageLogged(this, new LogMessageArgs(_message, _fullLogPath, _requestKey, _currentSize));
        }

        public void RaiseMessageLogged(System.String _message, string _fullLogPath, System.String _requestKey, System.Int32 _totalIterations,
        System.Int32 _completedIterations, System.UInt64 _totalCount, System.UInt64 _successCount, System.UInt64 _failCount, System.UInt64 _skippedCount, System.UInt64 _retryCount)
        {
            MessageLogged(this, new LogMessageArgs(_message, _fullLogPath, _requestKey, _totalIterations, _completedIterations, _totalCount, _successCount, _failCount, _skippedCount, _retryCount));
        }

        public void RaiseMessageLogged(System.String _message, string _fullLogPath, System.String _requestKey, System.String _eventtype, System.Int32 _totalCount, System.Int32 _currentCount)
        {
            MessageLogged(this, new LogMessageArgs(_message, _fullLogPath, _requestKey, _eventtype, _totalCount, _currentCount));
        }



        public event CancelAllowedChangedHandler ProcessingChanged;
        public void RaiseProcessingChanged(bool _controlState)
        {
            // Handlers receive the bare bool rather than an argument object.
            ProcessingChanged(this, _controlState);
        }


        public event MarqueeChangedHandler ValidationChanged;
        public void RaiseValidationChanged(bool _controlState)
        {
            ValidationChanged(this, _controlState);
        }


        public event TaskWizardEventHandler ErrorRaised;
        public void RaiseError(System.String _requestKey, System.String _pdfid, System.String _xRefId)
        {
            ErrorRaised(this, new ErrorArgs(_requestKey, _pdfid, _xRefId));
        }
    }

    public struct KeyValueEntry
    {
        public string Key;
        public string Value;

        public KeyValueEntry(string __metaDataColumnName, string __disDestinationRootLocation)
        {
            // The first argument is stored as Key and the second as Value.
            Key = __metaDataColumnName; Value = __disDestinationRootLocation;
        }
    }

}
