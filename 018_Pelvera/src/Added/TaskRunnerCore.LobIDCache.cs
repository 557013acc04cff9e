// The cache of resolved business data (BDC) values that TaskRunnerCore.BusinessDataValues's GetPropertyIDCompiledValue keeps, missing from
// the first commit: per text a column value was given as, the encoded key the server service resolved it to and the
// external system details it came with, so each text is looked up on the service once per run.
using System.Collections.Generic;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>A resolved business data value: its encoded property key and the external system details.</summary>
    public class LobIDCache
    {
        public LobIDCache(string compiledValue, LobSystemDetails details)
        {
            CompiledValue = compiledValue;
            Details = details;
        }

        public string CompiledValue { get; }

        public LobSystemDetails Details { get; }
    }

    public partial class TaskRunnerCore
    {
        // Keyed by the value's text as it stands (case-sensitive, untrimmed); made on the first resolved value.
        private Dictionary<string, LobIDCache> _lobIDCacheHandler;
    }
}
