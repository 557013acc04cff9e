/*
 * Produces ids by formatting a counter that Interlocked.Increment raises atomically on each call.
 */
using App.Resources;
using System.Threading;

namespace ExportTasks
{
	internal static class UniqueIdGenerator
	{
		internal static string GenerateUniqueId()
		{
			return string.Format(StringTable.DecodeAt3474Len6(), Interlocked.Increment(ref UniqueIdGenerator.counter));
		}

		/// <summary>
		/// Starts at 1 and is incremented before use, so the first id formats 2.
		/// </summary>
		private static int counter = 1;
	}
}
