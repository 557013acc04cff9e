// The names under which the engine's other files queue work on a buffered processor (missing from the first
// commit): PostItemAsync (the list walkers and the site exporter) and RunAsync (the statistics calculator) post like PostAsync.
using System.Threading.Tasks;

namespace ExportTasks
{
    internal abstract partial class BufferedProcessor<T>
    {
        internal Task PostItemAsync(T data) => PostAsync(data);

        internal Task RunAsync(T data) => PostAsync(data);

        internal Task WriteAsync(T data) => PostAsync(data);
    }
}
