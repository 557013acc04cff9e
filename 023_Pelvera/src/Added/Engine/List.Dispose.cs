// Releasing the engine's list (Added/Engine/RemotingField.cs): ListDetailsCache.Dispose disposes the lists it loaded,
// TaskRunnerCore.UpdateProcess the old destination list when a row names another one, and .ProcessFoldersAndItems the list at the run's end (through
// IDisposable). Missing from the first commit. A second call does nothing more.
using System;

namespace Pelvera.SharePoint.Remoting
{
    internal partial class List : IDisposable
    {
        /// <summary>Drops the list's fields and its web; the list is not read again after this.</summary>
        public void Dispose()
        {
            Fields.Clear();
            Web = null;
        }
    }
}
