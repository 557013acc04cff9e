using System;

namespace DocumentTools
{
    /// <summary>
    /// Event data of <see cref="TaskStatusChangedHandler"/>.
    /// </summary>
    public class DataReadFailEventArgs : EventArgs
    {
    }

    /// <summary>
    /// One field mapping step of a mapping session, raised by <see cref="WizardEvents.RaiseItemAdded(string, int, string, string, string, string, string, int)"/>.
    /// </summary>
    public class MappingTransactionEventArgs : DataReadFailEventArgs
    {
        public MappingTransactionEventArgs(string sessionId, int transactionId, string sourceField, string sourceFieldType, string destinationField, string destinationFieldType, string sourceFormula, int transactionSequence)
            : this(sessionId, sourceField, sourceFieldType, transactionId, transactionSequence, destinationField, destinationFieldType, sourceFormula, string.Empty)
        {
        }

        public MappingTransactionEventArgs(string sessionId, string sourceField, string sourceFieldType, int transactionId, int transactionSequence, string destinationField, string destinationFieldType, string sourceFormula, string error)
        {
            SessionId = sessionId;
            TransactionId = transactionId;
            SourceField = sourceField;
            SourceFieldType = sourceFieldType;
            DestinationField = destinationField;
            DestinationFieldType = destinationFieldType;
            SourceFormula = sourceFormula;
            TransactionSequence = transactionSequence;
            Error = error;
        }

        public string SessionId { get; }
        public int TransactionId { get; }
        public string SourceField { get; }
        public string SourceFieldType { get; }
        public string DestinationField { get; }
        public string DestinationFieldType { get; }
        public string SourceFormula { get; }
        public int TransactionSequence { get; }
        public string Error { get; }
    }

    /// <summary>
    /// Event data of <see cref="ValidationEventHandler"/>.
    /// </summary>
    public class RemoveAttachmentEventArgs : EventArgs
    {
    }

    /// <summary>
    /// A field set during a mapping session, raised by <see cref="WizardEvents.RaiseFieldSet"/>.
    /// </summary>
    public class FieldSetEventArgs : RemoveAttachmentEventArgs
    {
        public FieldSetEventArgs(string transactionSequence, string sessionId)
        {
            TransactionSequence = transactionSequence;
            SessionId = sessionId;
        }

        public string TransactionSequence { get; }
        public string SessionId { get; }
    }

    /// <summary>
    /// One named property of a task, as listed by <see cref="ITaskSettings.TaskPropertyList"/>.
    /// </summary>
    public class TaskDialogProperty
    {
        public TaskDialogProperty(string name, string value)
        {
            Name = name;
            Value = value;
        }

        public string Name { get; }
        public string Value { get; }
    }
}
