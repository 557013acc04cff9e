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

        /// <summary>
        /// True when the last CreateInstance found the template saved (027's metadata column-mapping page,
        /// Wizard/Pages/ColumnMappingPage, copies only a saved template into the task).
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public static bool IsSavedExistingTemplate { get; set; }
    }
}
