// The task's item table under the name 039's export template wizard content page (ExportTemplateWizard
// ContentSelectionPage) reads it by after its item selection dialog: the items to export (ExportItems).
namespace Pelvera.XPlica.Exporting.Model
{
    public partial class TaskSettings
    {
        public ExportItemsDataFile GetMapping()
        {
            return ExportItems;
        }
    }
}
