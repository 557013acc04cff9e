// Releasing the engine's list item (Added/Engine/ListItems.cs): TaskRunnerCore.ProcessFoldersAndItems disposes each item it has processed
// through IDisposable. Missing from the first commit. A second call does nothing more.
using System;

namespace Pelvera.Dockit.AllList.Updating.ListManagement
{
    public partial class ListItem : IDisposable
    {
        /// <summary>Drops the item's client-library item and its folder; the item is not read again after this.</summary>
        public void Dispose()
        {
            _item = null;
            _remoteFolder = null;
        }
    }
}
