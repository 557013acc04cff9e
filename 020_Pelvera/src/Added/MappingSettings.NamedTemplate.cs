// The template store under the names 022's mapping name dialog (App/CredentialPrompts/MappingDestinationDialog) calls,
// names of its version that only that version's build gave meaning: the saved template of that name (LoadTemplate) and
// whether one is saved (TemplateExists), as its twin SaveAsNewTemplete reads them.
namespace Pelvera.DocKIT.Controls
{
    public partial class MappingSettings
    {
        public static MappingSettings __n7c6805c69d6f2747d1d935f8(string templateName)
        {
            return LoadTemplate(templateName);
        }

        public static bool IsTemplateSaved(string templateName)
        {
            return TemplateExists(templateName);
        }

        // 022's lookup settings page (AllListUpdatingWizard/LookupSettingsView) creates its create-new template with
        // this: the template saved under its name (Save writes its file in a folder of that name).
        public void CreateMapping()
        {
            Save();
        }
    }
}
