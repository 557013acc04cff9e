/*
 * Owns two concurrent string-to-string maps and hands out the same instances through read-only
 * properties, so every holder of one ResolutionCaches object reads and writes shared maps.
 */
using System.Collections.Concurrent;

namespace ExportTasks
{
    /// <summary>
    /// Holds the resolved path maps
    /// </summary>
    internal class ResolutionCaches
    {
        internal ConcurrentDictionary<string, string> UrlNameMap
        {
            get
            {
                return this.urlNameMap;
            }
        }

        internal ConcurrentDictionary<string, string> ReferrerNameMap
        {
            get
            {
                return this.referrerNameMap;
            }
        }

        /// <summary>
        /// Readonly fixes which map instance each property returns; the contents of the map can
        /// still change.
        /// </summary>
        private readonly ConcurrentDictionary<string, string> urlNameMap = new ConcurrentDictionary<string, string>();
        private readonly ConcurrentDictionary<string, string> referrerNameMap = new ConcurrentDictionary<string, string>();
    }
}
