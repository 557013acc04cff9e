// The source site's members that 015's items editor (ItemImport.ItemImportForm) reads and writes back with the
// task and the model does not hold: the user name of a SAML sign-in and the favorite the site was chosen from.
namespace Pelvera.SPListX.Exporting.Model
{
    public partial class SiteDetails
    {
        /// <summary>The account of a SAML sign-in (kept with the task; the editor falls back to it for the user shown).</summary>
        public string SamlUserName = "";

        /// <summary>The favorite the source site was chosen from.</summary>
        public string FavoriteName = "";
    }
}
