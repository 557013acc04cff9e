// The template store and the column manager under the names 022's third-version column mapping page
// (App/FieldMapping/ColumnMappingView) calls: load a template (LoadSettings, which also tells whether it was saved
// before, IsSavedExistingTemplate), save it (SaveSettings), name it (SetMappingName); the column manager's stored
// columns (LoadSettings).
namespace Pelvera.DocKIT
{
    public partial class MappingBase
    {
        public void SetMappingName(string templateName)
        {
            TemplateName = templateName;
        }
    }
}

namespace Pelvera.DocKIT.Controls
{
    public partial class MappingSettings
    {
        public static MappingSettings LoadSettings(string templateName)
        {
            IsSavedExistingTemplate = templateName != "" && TemplateExists(templateName);
            return LoadTemplate(templateName);
        }

        public void SaveSettings()
        {
            Save();
        }
    }

    public partial class ColumnManagerSettings
    {
        public static ColumnManagerSettings LoadSettings()
        {
            return LoadOrCreate();
        }
    }
}
