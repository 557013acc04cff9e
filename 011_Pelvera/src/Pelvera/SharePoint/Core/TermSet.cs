using System;
using Pelvera.SharePoint.Core.Extensions;

namespace Pelvera.SharePoint.Core
{

    /// <summary>
    /// Represents an instance of a termset.
    /// </summary>
    public sealed class TermSet
    {
        /// <summary>
        /// Term Set Id.
        /// </summary>
        public Guid Id { get; private set; }
        public Guid TermStoreId { get; private set; }
        /// <summary>
        /// Holds only ids; nothing here checks that the term set belongs to the store.
        /// </summary>
        public TermSet(Guid id, Guid termStoreId)
        {
            this.Id = id;
            this.TermStoreId = termStoreId;

        }
    }
}
