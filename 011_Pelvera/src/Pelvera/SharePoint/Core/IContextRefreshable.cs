using System.Threading.Tasks;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Defines an abstraction for class to implement the refresh function
    /// </summary>
    public interface IContextRefreshable
    {
        /// <summary>
        /// Gets a value indicating whether refresh is supported or not.
        /// </summary>
        bool IsRefreshSupported { get; }

        /// <summary>
        /// Gets the core context
        /// </summary>
        IContextCore CoreContext { get; }

        /// <summary>
        /// Asynchronous refresh method to implement refresh functionality
        /// </summary>
        /// <returns></returns>
        Task<bool> RefreshContextAsync();
    }
}
