// The engine's throttle limiter (ExportTasks.ThrottleLimiter, missing from the first commit). The engine makes one
// in its constructor and calls none of its members; the waiting while the server throttles is done by
// ExportApi.ExportHooks.BeforeExecution.
namespace ExportTasks
{
    internal sealed class ThrottleLimiter
    {
    }
}
