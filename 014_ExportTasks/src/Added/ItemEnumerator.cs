// The contract of the engine's per-target walkers (App.Sharepoint.Export.ItemEnumerator, missing from the first
// commit), written from its two implementations and the engine's call: EnumerateAsync runs the walk.
using System.Threading.Tasks;

namespace App.Sharepoint.Export
{
    internal interface ItemEnumerator
    {
        Task EnumerateAsync();

        Task ExportSharePointListAsync();
    }
}
