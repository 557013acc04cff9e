namespace Pelvera.SPListX
{
    /// <summary>
	/// Task run result.
	/// </summary>
    public enum RunTaskResult
	{
        /// <summary>
		/// The task is completed.
		/// </summary>
		Completed,
		/// <summary>
		/// The task is incomplete.
		/// </summary>
		Incomplete,
		/// <summary>
		/// The task is evaluation Limit reached.
		/// </summary>
		ByEvalLimit,
		/// <summary>
		/// The task is cancelled.
		/// </summary>
		ByCancellation,
		InCompleteByException,
		Failed,
		Complete = Completed,
		CompletedWithSuccess = Completed,
		Successful = Completed,
		InCompleteByCancellation = ByCancellation,
		Cancelled = ByCancellation,
		InCompleteByEvalLimit = ByEvalLimit,
		Evaluation = ByEvalLimit,
		// The same members under the names that 014's SharePointListExporter returns.
		Success = Completed,
		FailedInPreExecution = Failed,
		CouldntCompleteExecution = ByEvalLimit
	}

}
