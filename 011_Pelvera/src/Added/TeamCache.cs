// Missing class of the Teams reader (Graph, a sign-in service that is not rebuilt): a team as
// TeamContext lists it, written from its callers.
using System;

namespace Pelvera.SharePoint.Core.Teams
{
    /// <summary>A team read from Graph (groups provisioned as teams).</summary>
    public class TeamCache
    {
        private readonly TeamContext _context;

        internal TeamCache(TeamContext context, dynamic team)
        {
            _context = context;
            ID = (string)team["id"];
            DisplayName = (string)team["displayName"];
            Description = (string)team["description"];
        }

        public TeamContext Context => _context;
        public string ID { get; private set; }
        public string DisplayName { get; private set; }
        public string Description { get; private set; }
    }
}
