using System.Diagnostics.CodeAnalysis;
using System.Linq;
using Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Contain the information needed to pick a value from the property names.
    /// </summary>
    internal class MetadataSource
    {
        /// <summary>
        /// Names the property that the value is picked from.
        /// </summary>
        internal string SourceName { get; set; }
        internal MetadataSourceType SourceType { get; set; }
        /// <summary>
        /// Used when the named property has no value.
        /// </summary>
        internal string DefaultValue { get; set; }
    }
}
