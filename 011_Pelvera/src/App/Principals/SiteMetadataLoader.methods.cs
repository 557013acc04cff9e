using System.Threading.Tasks;

namespace App.Principals
{
    public partial class SiteMetadataLoader
    {
        /// <summary>
        /// Loads the properties of the Web.
        /// </summary>
        /// 
        public async Task MountAsync2()
        {
            // Must finish before the properties are read, since until then they hold defaults:
            // null strings and an empty Guid.
            await this.Retriever.MountAsync();
        }

        /// <summary>
        /// Creates a folder item for the Web.
        /// </summary>
        public FolderItem CreateOperation()
        {
            // The folder item gets this instance and not a snapshot of its values.
            return new FolderItem(this);
        }
    }
}
