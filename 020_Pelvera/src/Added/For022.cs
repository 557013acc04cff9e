// The template store as 022's mapping destination dialog (App.CredentialPrompts.MappingDestinationDialog) calls it,
// by the program's hashed member names: __n7c6805c69d6f2747d1d935f8 is the factory that 023's nxZDiZ twin and 027 also
// call under that name (here LoadTemplate: the saved template of that name, or a new one), __nd39fa7d206e9ddfb1a64164c
// the "template already saved" check before the dialog asks to replace it (TemplateExists).
namespace Pelvera.DocKIT.Controls
{
    public partial class MappingSettings
    {
        public static MappingSettings __n7c6805c69d6f2747d1d935f8(string templateName)
        {
            return LoadTemplate(templateName);
        }

        public static bool __nd39fa7d206e9ddfb1a64164c(string templateName)
        {
            return TemplateExists(templateName);
        }
    }
}
