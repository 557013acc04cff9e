using System;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Defines an abstraction to get ID.
    /// Most of the classes in Pelvera client object model has Context property that implements this interface.
    /// </summary>
    public interface IContextCore
    {
        /// <summary>
        /// Gets the id.
        /// </summary>
        Guid Id { get; }
    }
}
