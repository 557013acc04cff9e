namespace DocumentTools {
  /// <summary>
  /// Raises wizard events through methods; each one throws a NullReferenceException if no handler
  /// is attached.
  /// </summary>
  public class WizardEvents {
    public event TaskStatusChangedHandler ItemsAdded;

    public event CancelAllowedHandler FirstFlagChanged;

    public event MarqueeChangedHandler SecondFlagChanged;

    public event ValidationEventHandler FieldSet;

    public void RaiseItemAdded(string sessionid, int transactionid, string sourcefield, string sourcefieldtype, string destinationfield, string destinationfieldtype, string sourceformula, int transactionsequence) {
      ItemsAdded(this, new MappingTransactionEventArgs(sessionid, transactionid, sourcefield, sourcefieldtype, destinationfield, destinationfieldtype, sourceformula, transactionsequence));
    }

    /// <summary>
    /// The argument order differs from the other overload, and it also carries an error message;
    /// match parameters by name, not position.
    /// </summary>
    public void RaiseItemAdded(string sessionid, string sourcefield, string sourcefieldtype, int transactionid, int transactionsequence, string destinationfield, string destinationfieldtype, string sourceformula, string error) {
      ItemsAdded(this, new MappingTransactionEventArgs(sessionid, sourcefield, sourcefieldtype, transactionid, transactionsequence, destinationfield, destinationfieldtype, sourceformula, error));
    }

    public void RaiseFirstFlagChanged(bool state) {
      // Passes the new state straight to the handlers, without comparing it with any earlier
      // value.
      FirstFlagChanged(this, state);
    }

    public void RaiseSecondFlagChanged(bool state) {
      SecondFlagChanged(this, state);
    }

    public void RaiseFieldSet(string transactionsequence, string sessionid) {
      FieldSet(this, new FieldSetEventArgs(transactionsequence, sessionid));
    }
  }
}
