// The mapping template store as 027's wizard mapping page (App/Filters/ColumnMappingPage) opens a task's template.
namespace Pelvera.DocKIT.Controls
{
    public partial class MappingSettings
    {
        /// <summary>The mapping template of that name (LoadTemplate).</summary>
        public static MappingSettings Load(string templateName)
        {
            return LoadTemplate(templateName);
        }
    }
}
