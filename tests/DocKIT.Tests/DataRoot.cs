using System;
using System.IO;

namespace DocKIT.Tests
{
    /// <summary>
    /// Points the task manager's data folders at a fresh temporary folder for one test.
    /// </summary>
    internal sealed class DataRoot : IDisposable
    {
        public DataRoot()
        {
            Path = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "dockit_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path);
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path);
        }

        public string Path { get; }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", null);
            try { Directory.Delete(Path, true); } catch { }
        }
    }
}
