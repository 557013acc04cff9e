namespace Pelvera.DocKIT.AllList.Updating
{
    /// <summary>How an update run ended; the runners map it to the RunTaskResult they return.</summary>
    public enum UpdateResult
    {
        None,
        Processing,
        Complete,
        Incomplete,
        CouldntContinue,
        CouldntAssignContext,
        InCompleteByEvalLimit,
        InCompleteByCancellation,
        DoneWithoutReport
    }
}
